using System;
using System.Text;

namespace InstrumentDrivers
{
	public partial class nornelia : IDisposable
	{
		/// <summary>
		/// Sets the reference extension distance of the specified port.
		/// </summary>
		public int SetRefExtensionInDistance(int Channel, int Port, double Distance)
		{

			// Channel and Port together select the port setting. Both are forwarded without range
			// checks.
			int  Result           = PInvoke.SetRefExtensionInDistance(_handle, Channel, Port, Distance);
			// The status is handed to TestForError right after the native call, before any other
			// call on the same handle. The same code is then returned to the caller unchanged.
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the reference extension line type of the specified channel.
		/// </summary>
		public int GetRefExtensionLineType(int Channel, out int Line_Type)
		{

			// Line_Type is an out parameter, so it is always assigned once the native call
			// returns, even when Result reports an error. Check Result before relying on the
			// value.
			int Result            = PInvoke.GetRefExtensionLineType(_handle, Channel, out Line_Type);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the reference extension line type of the specified channel.
		/// </summary>
		public int SetRefExtensionLineType(int Channel, int Line_Type)
		{

			int  Result           = PInvoke.SetRefExtensionLineType(_handle, Channel, Line_Type);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the reference extension loss of the specified port.
		/// </summary>
		public int GetRefExtensionLoss(int Channel, int Port, out double Loss)
		{

			// Loss is per port, so both Channel and Port are required.
			int Result            = PInvoke.GetRefExtensionLoss(_handle, Channel, Port, out Loss);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the reference extension loss of the specified port.
		/// </summary>
		public int SetRefExtensionLoss(int Channel, int Port, double Loss)
		{

			int  Result           = PInvoke.SetRefExtensionLoss(_handle, Channel, Port, Loss);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the microstrip dielectric value of the reference extension.
		/// </summary>
		public int GetRefExtensionMicrostripDielectricValue(int Channel, out double Dielectric_Value)
		{

			int Result            = PInvoke.GetRefExtensionMicrostripDielectricValue(_handle, Channel, out Dielectric_Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the microstrip dielectric value of the reference extension.
		/// </summary>
		public int SetRefExtensionMicrostripDielectricValue(int Channel, double Dielectric_Value)
		{

			int  Result           = PInvoke.SetRefExtensionMicrostripDielectricValue(_handle, Channel, Dielectric_Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the microstrip effective dielectric value of the reference extension.
		/// </summary>
		public int GetRefExtensionMicrostripEffectiveDielectricValue(int Channel, out double Dielectric_Value)
		{

			int Result            = PInvoke.GetRefExtensionMicrostripEffectiveDielectricValue(_handle, Channel, out Dielectric_Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the microstrip effective dielectric value of the reference extension.
		/// </summary>
		public int SetRefExtensionMicrostripEffectiveDielectricValue(int Channel, double Dielectric_Value)
		{

			int  Result           = PInvoke.SetRefExtensionMicrostripEffectiveDielectricValue(_handle, Channel, Dielectric_Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the microstrip thickness of the reference extension.
		/// </summary>
		public int GetRefExtensionMicrostripThickness(int Channel, out double Thickness)
		{

			int Result            = PInvoke.GetRefExtensionMicrostripThickness(_handle, Channel, out Thickness);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the microstrip thickness of the reference extension.
		/// </summary>
		public int SetRefExtensionMicrostripThickness(int Channel, double Thickness)
		{

			int  Result           = PInvoke.SetRefExtensionMicrostripThickness(_handle, Channel, Thickness);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the microstrip width of the reference extension.
		/// </summary>
		public int GetRefExtensionMicrostripWidth(int Channel, out double Width)
		{

			int Result            = PInvoke.GetRefExtensionMicrostripWidth(_handle, Channel, out Width);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the microstrip width of the reference extension.
		/// </summary>
		public int SetRefExtensionMicrostripWidth(int Channel, double Width)
		{

			int  Result           = PInvoke.SetRefExtensionMicrostripWidth(_handle, Channel, Width);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the microstrip impedance of the reference extension.
		/// </summary>
		public int GetRefExtensionMicrostripZ0(int Channel, out double Impedance)
		{

			int Result            = PInvoke.GetRefExtensionMicrostripZ0(_handle, Channel, out Impedance);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the microstrip impedance of the reference extension.
		/// </summary>
		public int SetRefExtensionMicrostripZ0(int Channel, double Impedance)
		{

			int  Result           = PInvoke.SetRefExtensionMicrostripZ0(_handle, Channel, Impedance);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the reference extension phase of the specified port.
		/// </summary>
		public int GetRefExtensionPhase(int Channel, int Port, out double Phase)
		{

			// Phase is per port and is selected by both Channel and Port.
			int Result            = PInvoke.GetRefExtensionPhase(_handle, Channel, Port, out Phase);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the reference extension phase of the specified port.
		/// </summary>
		public int SetRefExtensionPhase(int Channel, int Port, double Phase)
		{

			int  Result           = PInvoke.SetRefExtensionPhase(_handle, Channel, Port, Phase);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the reference extension time of the specified port.
		/// </summary>
		public int GetRefExtensionTime(int Channel, int Port, out double Time)
		{

			// Time is per port and is selected by both Channel and Port.
			int Result            = PInvoke.GetRefExtensionTime(_handle, Channel, Port, out Time);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the reference extension time of the specified port.
		/// </summary>
		public int SetRefExtensionTime(int Channel, int Port, double Time)
		{

			int  Result           = PInvoke.SetRefExtensionTime(_handle, Channel, Port, Time);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the waveguide dielectric value of the reference extension.
		/// </summary>
		public int GetRefExtensionWaveguideDielectricValue(int Channel, out double Dielectric_Value)
		{

			int Result            = PInvoke.GetRefExtensionWaveguideDielectricValue(_handle, Channel, out Dielectric_Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the waveguide dielectric value of the reference extension.
		/// </summary>
		public int SetRefExtensionWaveguideDielectricValue(int Channel, double Dielectric_Value)
		{

			int  Result           = PInvoke.SetRefExtensionWaveguideDielectricValue(_handle, Channel, Dielectric_Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the waveguide frequency of the reference extension.
		/// </summary>
		public int GetRefExtensionWaveguideFrequency(int Channel, out double Frequency)
		{

			int Result            = PInvoke.GetRefExtensionWaveguideFrequency(_handle, Channel, out Frequency);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the waveguide frequency of the reference extension.
		/// </summary>
		public int SetRefExtensionWaveguideFrequency(int Channel, double Frequency)
		{

			int  Result           = PInvoke.SetRefExtensionWaveguideFrequency(_handle, Channel, Frequency);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the smoothing aperture of the specified channel.
		/// </summary>
		public int GetSmoothingAperture(int Channel, out double Value)
		{

			// Value is assigned even on failure, so check Result before using it.
			int Result            = PInvoke.GetSmoothingAperture(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the smoothing aperture of the specified channel.
		/// </summary>
		public int SetSmoothingAperture(int Channel, double Value)
		{

			int  Result           = PInvoke.SetSmoothingAperture(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the smoothing state of the specified channel.
		/// </summary>
		public int GetSmoothingState(int Channel, out int State)
		{

			int Result            = PInvoke.GetSmoothingState(_handle, Channel, out State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the smoothing state of the specified channel.
		/// </summary>
		public int SetSmoothingState(int Channel, int State)
		{

			int  Result           = PInvoke.SetSmoothingState(_handle, Channel, State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain anti-gating state of the specified channel.
		/// </summary>
		public int GetTimeDomainAntiGatingState(int Channel, out int State)
		{

			int Result            = PInvoke.GetTimeDomainAntiGatingState(_handle, Channel, out State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain anti-gating state of the specified channel.
		/// </summary>
		public int SetTimeDomainAntiGatingState(int Channel, int State)
		{

			int  Result           = PInvoke.SetTimeDomainAntiGatingState(_handle, Channel, State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain DC gamma of the specified channel.
		/// </summary>
		public int GetTimeDomainDCFGamma(int Channel, out double Value)
		{

			// The native entry point has this name, while its setter is named
			// SetTimeDomainDCGamma. Keep both names as they are so each maps to its own native
			// call.
			int Result            = PInvoke.GetTimeDomainDCFGamma(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain DC gamma of the specified channel.
		/// </summary>
		public int SetTimeDomainDCGamma(int Channel, double Value)
		{

			// This is the setter paired with GetTimeDomainDCFGamma.
			int  Result           = PInvoke.SetTimeDomainDCGamma(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain DC term of the specified channel.
		/// </summary>
		public int GetTimeDomainDCTerm(int Channel, out int Dc_Auto)
		{

			// The DC term is exchanged as an int. The value set here is the one
			// GetTimeDomainDCTerm returns.
			int Result            = PInvoke.GetTimeDomainDCTerm(_handle, Channel, out Dc_Auto);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain DC term of the specified channel.
		/// </summary>
		public int SetTimeDomainDCTerm(int Channel, int Dc_Auto)
		{

			int  Result           = PInvoke.SetTimeDomainDCTerm(_handle, Channel, Dc_Auto);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the other time domain DC term value of the specified channel.
		/// </summary>
		public int GetTimeDomainDCTermOther(int Channel, out double Value)
		{

			// This is a double companion to the int DC term, and it is read through its own native
			// call.
			int Result            = PInvoke.GetTimeDomainDCTermOther(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the other time domain DC term value of the specified channel.
		/// </summary>
		public int SetTimeDomainDCTermOther(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainDCTermOther(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain distance list of the specified channel.
		/// </summary>
		public int GetTimeDomainDistanceList(int Channel, double[] Data, int Count, out int Return_Count)
		{

			// Count is the capacity of Data, and Return_Count is the number of distances actually
			// written. Entries beyond Return_Count keep whatever they held before the call.
			int Result            = PInvoke.GetTimeDomainDistanceList(_handle, Channel, Data, Count, out Return_Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain exploration method of the specified channel.
		/// </summary>
		public int GetTimeDomainExplorationMethod(int Channel, out int Method)
		{

			int Result            = PInvoke.GetTimeDomainExplorationMethod(_handle, Channel, out Method);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain exploration method of the specified channel.
		/// </summary>
		public int SetTimeDomainExplorationMethod(int Channel, int Method)
		{

			int  Result           = PInvoke.SetTimeDomainExplorationMethod(_handle, Channel, Method);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain gate center of the specified channel.
		/// </summary>
		public int GetTimeDomainGateCenter(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainGateCenter(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain gate center of the specified channel.
		/// </summary>
		public int SetTimeDomainGateCenter(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainGateCenter(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain gate DC gamma of the specified channel.
		/// </summary>
		public int GetTimeDomainGateDCGamma(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainGateDCGamma(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain gate DC gamma of the specified channel.
		/// </summary>
		public int SetTimeDomainGateDCGamma(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainGateDCGamma(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain gate Kaiser-Bessel beta of the specified channel.
		/// </summary>
		public int GetTimeDomainGateKBBeta(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainGateKBBeta(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain gate Kaiser-Bessel beta of the specified channel.
		/// </summary>
		public int SetTimeDomainGateKBBeta(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainGateKBBeta(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain gate shape of the specified channel.
		/// </summary>
		public int GetTimeDomainGateShape(int Channel, out int Shape)
		{

			int Result            = PInvoke.GetTimeDomainGateShape(_handle, Channel, out Shape);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain gate shape of the specified channel.
		/// </summary>
		public int SetTimeDomainGateShape(int Channel, int Shape)
		{

			int  Result           = PInvoke.SetTimeDomainGateShape(_handle, Channel, Shape);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain gate span of the specified channel.
		/// </summary>
		public int GetTimeDomainGateSpan(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainGateSpan(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain gate span of the specified channel.
		/// </summary>
		public int SetTimeDomainGateSpan(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainGateSpan(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain gate start of the specified channel.
		/// </summary>
		public int GetTimeDomainGateStart(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainGateStart(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain gate start of the specified channel.
		/// </summary>
		public int SetTimeDomainGateStart(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainGateStart(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain gate state of the specified channel.
		/// </summary>
		public int GetTimeDomainGateState(int Channel, out int State)
		{

			int Result            = PInvoke.GetTimeDomainGateState(_handle, Channel, out State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain gate state of the specified channel.
		/// </summary>
		public int SetTimeDomainGateState(int Channel, int State)
		{

			int  Result           = PInvoke.SetTimeDomainGateState(_handle, Channel, State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain gate stop of the specified channel.
		/// </summary>
		public int GetTimeDomainGateStop(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainGateStop(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain gate stop of the specified channel.
		/// </summary>
		public int SetTimeDomainGateStop(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainGateStop(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain impulse width of the specified channel.
		/// </summary>
		public int GetTimeDomainImpulseWidth(int Channel, out double Value)
		{

			// There is no matching setter in this class for the impulse width, so it is read only.
			int Result            = PInvoke.GetTimeDomainImpulseWidth(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain Kaiser-Bessel beta of the specified channel.
		/// </summary>
		public int GetTimeDomainKBBeta(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainKBBeta(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain Kaiser-Bessel beta of the specified channel.
		/// </summary>
		public int SetTimeDomainKBBeta(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainKBBeta(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain zoom impulse number of the specified channel.
		/// </summary>
		public int GetTimeDomainNbZoomImpulse(int Channel, out int Value)
		{

			int Result            = PInvoke.GetTimeDomainNbZoomImpulse(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain zoom impulse number of the specified channel.
		/// </summary>
		public int SetTimeDomainNbZoomImpulse(int Channel, int Value)
		{

			int  Result           = PInvoke.SetTimeDomainNbZoomImpulse(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain response of the specified channel.
		/// </summary>
		public int GetTimeDomainResponse(int Channel, out int Response)
		{

			int Result            = PInvoke.GetTimeDomainResponse(_handle, Channel, out Response);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain response of the specified channel.
		/// </summary>
		public int SetTimeDomainResponse(int Channel, int Response)
		{

			int  Result           = PInvoke.SetTimeDomainResponse(_handle, Channel, Response);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain span of the specified channel.
		/// </summary>
		public int GetTimeDomainSpan(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainSpan(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain span of the specified channel.
		/// </summary>
		public int SetTimeDomainSpan(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainSpan(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain start of the specified channel.
		/// </summary>
		public int GetTimeDomainStart(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainStart(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain start of the specified channel.
		/// </summary>
		public int SetTimeDomainStart(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainStart(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain stop of the specified channel.
		/// </summary>
		public int GetTimeDomainStop(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainStop(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain stop of the specified channel.
		/// </summary>
		public int SetTimeDomainStop(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainStop(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain time list of the specified channel.
		/// </summary>
		public int GetTimeDomainTimeList(int Channel, double[] Data, int Count, out int Return_Count)
		{

			// This uses the same buffer contract as GetTimeDomainDistanceList. Count bounds the
			// write, and Return_Count says how many entries are valid.
			int Result            = PInvoke.GetTimeDomainTimeList(_handle, Channel, Data, Count, out Return_Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain transform alias free range of the specified channel.
		/// </summary>
		public int GetTimeDomainTransformAliasFreeRange(int Channel, out double Value)
		{

			// Only a getter exists in this class for the alias free range.
			int Result            = PInvoke.GetTimeDomainTransformAliasFreeRange(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain transform center of the specified channel.
		/// </summary>
		public int GetTimeDomainTransformCenter(int Channel, out double Value)
		{

			int Result            = PInvoke.GetTimeDomainTransformCenter(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain transform center of the specified channel.
		/// </summary>
		public int SetTimeDomainTransformCenter(int Channel, double Value)
		{

			int  Result           = PInvoke.SetTimeDomainTransformCenter(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain trip length of the specified channel.
		/// </summary>
		public int GetTimeDomainTripLength(int Channel, out int Trip)
		{

			int Result            = PInvoke.GetTimeDomainTripLength(_handle, Channel, out Trip);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain trip length of the specified channel.
		/// </summary>
		public int SetTimeDomainTripLength(int Channel, int Trip)
		{

			int  Result           = PInvoke.SetTimeDomainTripLength(_handle, Channel, Trip);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain type of the specified channel.
		/// </summary>
		public int GetTimeDomainType(int Channel, out int Tdtype)
		{

			int Result            = PInvoke.GetTimeDomainType(_handle, Channel, out Tdtype);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain type of the specified channel.
		/// </summary>
		public int SetTimeDomainType(int Channel, int Tdtype)
		{

			int  Result           = PInvoke.SetTimeDomainType(_handle, Channel, Tdtype);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain unit of the specified channel.
		/// </summary>
		public int GetTimeDomainUnit(int Channel, out int Tdunit)
		{

			int Result            = PInvoke.GetTimeDomainUnit(_handle, Channel, out Tdunit);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain unit of the specified channel.
		/// </summary>
		public int SetTimeDomainUnit(int Channel, int Tdunit)
		{

			int  Result           = PInvoke.SetTimeDomainUnit(_handle, Channel, Tdunit);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain window shape of the specified channel.
		/// </summary>
		public int GetTimeDomainWindowShape(int Channel, out int Wnd_Shape)
		{

			int Result            = PInvoke.GetTimeDomainWindowShape(_handle, Channel, out Wnd_Shape);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain window shape of the specified channel.
		/// </summary>
		public int SetTimeDomainWindowShape(int Channel, int Wnd_Shape)
		{

			int  Result           = PInvoke.SetTimeDomainWindowShape(_handle, Channel, Wnd_Shape);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the time domain zoom state of the specified channel.
		/// </summary>
		public int GetTimeDomainZoomState(int Channel, out int State)
		{

			int Result            = PInvoke.GetTimeDomainZoomState(_handle, Channel, out State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the time domain zoom state of the specified channel.
		/// </summary>
		public int SetTimeDomainZoomState(int Channel, int State)
		{

			int  Result           = PInvoke.SetTimeDomainZoomState(_handle, Channel, State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the active channel.
		/// </summary>
		public int GetActiveChannel(out int Channel)
		{

			// A channel number returned here can be passed as the Channel argument of the
			// per-channel methods.
			int Result            = PInvoke.GetActiveChannel(_handle, out Channel);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the active channel.
		/// </summary>
		public int SetActiveChannel(int Channel)
		{

			// Channel-less methods such as GetChannelYNDivisions take no channel argument, so they
			// act on whatever the driver treats as the current channel.
			int  Result           = PInvoke.SetActiveChannel(_handle, Channel);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the number of available channels.
		/// </summary>
		/// <param name="Count">Returns the channel count.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This QUERY command returns the available number of channels.
		/// </remarks>
		public int GetChannelsCount(out int Count)
		{

			// Count is assigned even when the call fails, so check Result first.
			int Result            = PInvoke.GetChannelsCount(_handle, out Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the available number of channels. (DEV)
		/// </summary>
		/// <param name="Count">Specifies the channel count.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This SET command changes the number of available channels.
		/// </remarks>
		public int SetChannelsCount(int Count)
		{

			// Changing the channel count may change which Channel values the other methods accept.
			// That range is enforced by the driver, not here.
			int  Result           = PInvoke.SetChannelsCount(_handle, Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets all channels Y-axis number of divisions.
		/// </summary>
		/// <param name="Divisions">Specifies the number of Y-axis divisions available.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This SET command changes all channels Y-axis number of divisions on the
		/// screen.
		/// </remarks>
		public int SetAllYNDivisions(int Divisions)
		{

			// This applies to every channel at once, unlike SetChannelYNDivisions, which takes no
			// channel argument.
			int  Result           = PInvoke.SetAllYNDivisions(_handle, Divisions);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the title currently displayed in the specified channel.
		/// </summary>
		/// <param name="Channel">Specifies the channel being acted upon.
		/// </param>
		/// <param name="Title">Returns the GPIB title string.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This QUERY command returns the title currently displayed in the channel.
		/// </remarks>
		public int GetChannelTitle(int Channel, System.Text.StringBuilder Title)
		{

			// Title is filled in place, so its Capacity must be set before the call. Under
			// Platform Invoke marshaling the native side cannot enlarge it.
			int Result            = PInvoke.GetChannelTitle(_handle, Channel, Title);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets title currently displayed in the specified channel. (DEV)
		/// </summary>
		/// <param name="Channel">Specifies the channel being acted upon.
		/// </param>
		/// <param name="Title">Specifies the GPIB title string.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This SET command sets an ASCII title for the specified channel. The GPIB
		/// title will be displayed if state is enabled.
		/// </remarks>
		public int SetChannelTitle(int Channel, string Title)
		{

			// The string is passed to the native call unchanged. Any limit on its length or on the
			// characters allowed is enforced by the driver.
			int  Result           = PInvoke.SetChannelTitle(_handle, Channel, Title);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the title state of the specified channel.
		/// </summary>
		/// <param name="Channel">Specifies the channel being acted upon.
		/// </param>
		/// <param name="State">Returns the state of each channel. 0=Not Displayed. 1=Displayed.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This QUERY command returns the displayed status of the titles of each
		/// channel.
		/// </remarks>
		public int GetChannelTitleState(int Channel, out int State)
		{

			// According to the parameter notes, 0 means not displayed and 1 means displayed.
			int Result            = PInvoke.GetChannelTitleState(_handle, Channel, out State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the title state of the specified channel. (DEV)
		/// </summary>
		/// <param name="Channel">Specifies the channel being acted upon.
		/// </param>
		/// <param name="State">Specifies the state of each channel. 0=Not Displayed. 1=Displayed.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This SET command sets the displayed status of the titles of each channel.
		/// </remarks>
		public int SetChannelTitleState(int Channel, int State)
		{

			// Per the parameter notes, 0 hides the title and 1 shows it. Other values are passed
			// through for the driver to accept or reject.
			int  Result           = PInvoke.SetChannelTitleState(_handle, Channel, State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the Y-axis number of divisions associated with the channel.
		/// </summary>
		/// <param name="Divisions">Returns the number of Y-axis divisions.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This QUERY command returns the Y-axis number of divisions currently
		/// associated with the channel.
		/// </remarks>
		public int GetChannelYNDivisions(out int Divisions)
		{

			// No channel argument is passed, so the driver decides which channel's divisions are
			// reported.
			int Result            = PInvoke.GetChannelYNDivisions(_handle, out Divisions);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the Y-axis number of divisions associated with the channel. (DEV)
		/// </summary>
		/// <param name="Divisions">Specifies the number of Y-axis divisions.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This SET command changes the Y-axis number of divisions associated with the
		/// channel.
		/// </remarks>
		public int SetChannelYNDivisions(int Divisions)
		{

			// No channel is given here, unlike SetAllYNDivisions, which affects every channel.
			int  Result           = PInvoke.SetChannelYNDivisions(_handle, Divisions);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the layout of the channels on the display.
		/// </summary>
		/// <param name="Layout">Returns the type of layout of the channels.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This QUERY command returns the configuration of the channels on the display.
		/// </remarks>
		public int GetChannelsLayout(out int Layout)
		{

			int Result            = PInvoke.GetChannelsLayout(_handle, out Layout);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Defines the layout of the channels on the display. (DEV)
		/// </summary>
		/// <param name="Layout">Specifies the type of layout of the channels.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This SET command sets the configuration of the channels on the display.
		/// </remarks>
		public int SetChannelsLayout(int Layout)
		{

			int  Result           = PInvoke.SetChannelsLayout(_handle, Layout);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the layout of the traces in the specified channel.
		/// </summary>
		/// <param name="Channel">Specifies the channel being acted upon.
		/// </param>
		/// <param name="Layout">Returns the channel trace layout.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This QUERY command returns the arrangement of the traces in a channel.
		/// </remarks>
		public int GetTracesLayout(int Channel, out int Layout)
		{

			// The trace layout is per channel, while GetChannelsLayout covers the whole display.
			int Result            = PInvoke.GetTracesLayout(_handle, Channel, out Layout);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Defines the layout of the traces in the specified channel. (DEV)
		/// </summary>
		/// <param name="Channel">Specifies the channel being acted upon.
		/// </param>
		/// <param name="Layout">Specifies the channel trace layout.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This SET command defines the way the traces are arranged in a channel.
		/// </remarks>
		public int SetTracesLayout(int Channel, int Layout)
		{

			int  Result           = PInvoke.SetTracesLayout(_handle, Channel, Layout);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the analog output mode of the specified channel.
		/// </summary>
		public int GetAnalogOutputMode(int Channel, out int Polarity)
		{

			// The out parameter is named Polarity even though the method reports a mode. It
			// carries the same int that SetAnalogOutputMode sends.
			int Result            = PInvoke.GetAnalogOutputMode(_handle, Channel, out Polarity);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the analog output mode of the specified channel.
		/// </summary>
		public int SetAnalogOutputMode(int Channel, int Polarity)
		{

			// Polarity is the mode value, passed unchanged to the native call.
			int  Result           = PInvoke.SetAnalogOutputMode(_handle, Channel, Polarity);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the type of the specified analog output.
		/// </summary>
		public int GetAnalogOutputOutputType(int Channel, int Output, out int Ttl_Type)
		{

			// The output is selected by both Channel and Output. Ttl_Type is assigned whether or
			// not the call succeeds.
			int Result            = PInvoke.GetAnalogOutputOutputType(_handle, Channel, Output, out Ttl_Type);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the type of the specified analog output.
		/// </summary>
		public int SetAnalogOutputOutputType(int Channel, int Output, int Ttl_Type)
		{

			int  Result           = PInvoke.SetAnalogOutputOutputType(_handle, Channel, Output, Ttl_Type);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the voltage level of the specified analog output.
		/// </summary>
		public int GetAnalogOutputPortVoltageLevel(int Channel, int Output, out double Value)
		{

			// The voltage is selected by both Channel and Output, so the two indices together
			// identify one port.
			int Result            = PInvoke.GetAnalogOutputPortVoltageLevel(_handle, Channel, Output, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the voltage level of the specified analog output.
		/// </summary>
		public int SetAnalogOutputPortVoltageLevel(int Channel, int Output, double Value)
		{

			int  Result           = PInvoke.SetAnalogOutputPortVoltageLevel(_handle, Channel, Output, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the analog output pulse width of the specified channel.
		/// </summary>
		public int GetAnalogOutputPulseWidth(int Channel, out double Value)
		{

			int Result            = PInvoke.GetAnalogOutputPulseWidth(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the analog output pulse width of the specified channel.
		/// </summary>
		public int SetAnalogOutputPulseWidth(int Channel, double Value)
		{

			int  Result           = PInvoke.SetAnalogOutputPulseWidth(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the analog output start voltage of the specified channel.
		/// </summary>
		public int GetAnalogOutputVoltageStart(int Channel, out double Value)
		{

			int Result            = PInvoke.GetAnalogOutputVoltageStart(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the analog output start voltage of the specified channel.
		/// </summary>
		public int SetAnalogOutputVoltageStart(int Channel, double Value)
		{

			int  Result           = PInvoke.SetAnalogOutputVoltageStart(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the analog output voltage state of the specified channel.
		/// </summary>
		public int GetAnalogOutputVoltageState(int Channel, out int State)
		{

			int Result            = PInvoke.GetAnalogOutputVoltageState(_handle, Channel, out State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the analog output voltage state of the specified channel.
		/// </summary>
		public int SetAnalogOutputVoltageState(int Channel, int State)
		{

			int  Result           = PInvoke.SetAnalogOutputVoltageState(_handle, Channel, State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the analog output stop voltage of the specified channel.
		/// </summary>
		public int GetAnalogOutputVoltageStop(int Channel, out double Value)
		{

			int Result            = PInvoke.GetAnalogOutputVoltageStop(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the analog output stop voltage of the specified channel.
		/// </summary>
		public int SetAnalogOutputVoltageStop(int Channel, double Value)
		{

			int  Result           = PInvoke.SetAnalogOutputVoltageStop(_handle, Channel, Value);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the polarity of the auxiliary fail limit connector.
		/// </summary>
		/// <param name="Polarity">Returns the polarity of the auxiliary fail limit connector.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This QUERY command returns the polarity of the auxiliary fail limit
		/// connector.
		/// </remarks>
		public int GetAuxiliaryFailLimitPolarity(out int Polarity)
		{

			// This is a single instrument-wide setting, so no channel argument is passed.
			int Result            = PInvoke.GetAuxiliaryFailLimitPolarity(_handle, out Polarity);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the polarity of the auxiliary fail limit connector. (DEV)
		/// </summary>
		/// <param name="Polarity">Specifies the polarity of the auxiliary fail limit connector.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This SET command sets the polarity of the auxiliary fail limit connector.
		/// </remarks>
		public int SetAuxiliaryFailLimitPolarity(int Polarity)
		{

			int  Result           = PInvoke.SetAuxiliaryFailLimitPolarity(_handle, Polarity);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the state of the auxiliary fail limit connector.
		/// </summary>
		/// <param name="State">Returns the state of the auxiliary fail limit connector.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This QUERY command returns the state of the auxiliary fail limit connector.
		/// </remarks>
		public int GetAuxiliaryFailLimitState(out int State)
		{

			// This is instrument-wide, like the polarity, with no channel argument.
			int Result            = PInvoke.GetAuxiliaryFailLimitState(_handle, out State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the state of the auxiliary fail limit connector. (DEV)
		/// </summary>
		/// <param name="State">Specifies the state of the auxiliary fail limit connector.
		/// </param>
		/// <remarks>
		/// Available in IVI release: 1.x
		/// 
		/// This SET command defines the state of the auxiliary fail limit connector.
		/// </remarks>
		public int SetAuxiliaryFailLimitState(int State)
		{

			int  Result           = PInvoke.SetAuxiliaryFailLimitState(_handle, State);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the formatted data of the specified channel.
		/// </summary>
		public int GetFormattedData(int Channel, double[] Data, int Count, out int Return_Count)
		{

			// Count is passed to the driver unchanged and is not checked against Data.Length here,
			// so keep it no larger than the array you supply. Return_Count reports how many values
			// the driver filled; use that count, not Data.Length, when reading the results.
			int Result            = PInvoke.GetFormattedData(_handle, Channel, Data, Count, out Return_Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the formatted data of the specified channel.
		/// </summary>
		public int SetFormattedData(int Channel, double[] Data, int Count)
		{

			// Count tells the driver how many leading elements of Data to send, so it must not
			// exceed Data.Length. Passing a shorter count sends only that prefix.
			int  Result           = PInvoke.SetFormattedData(_handle, Channel, Data, Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the formatted data of the specified channel as XML.
		/// </summary>
		public int GetFormattedDataAsXml(int Channel, System.Text.StringBuilder Xml)
		{

			// Under Platform Invoke a StringBuilder is marshaled as a writable buffer sized by its
			// Capacity, so size it before the call. The wrapper does not grow it or retry if the
			// XML is longer.
			int Result            = PInvoke.GetFormattedDataAsXml(_handle, Channel, Xml);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the formatted data of the specified channel from XML.
		/// </summary>
		public int SetFormattedDataAsXml(int Channel, string Xml)
		{

			// The XML string is passed as given, and any parsing or validation happens on the
			// native side.
			int  Result           = PInvoke.SetFormattedDataAsXml(_handle, Channel, Xml);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the formatted memory of the specified channel.
		/// </summary>
		public int GetFormattedMemory(int Channel, double[] Data, int Count, out int Return_Count)
		{

			// This follows the same buffer contract as GetFormattedData. Count is the caller's
			// capacity and Return_Count is how many values were actually written.
			int Result            = PInvoke.GetFormattedMemory(_handle, Channel, Data, Count, out Return_Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the formatted memory of the specified channel.
		/// </summary>
		public int SetFormattedMemory(int Channel, double[] Data, int Count)
		{

			// Count must not exceed Data.Length, because only the first Count values are written
			// to memory.
			int  Result           = PInvoke.SetFormattedMemory(_handle, Channel, Data, Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the formatted memory of the specified channel as XML.
		/// </summary>
		public int GetFormattedMemoryAsXml(int Channel, System.Text.StringBuilder Xml)
		{

			// As with the other XML getters, the result is bounded by the StringBuilder's Capacity
			// at the time of the call.
			int Result            = PInvoke.GetFormattedMemoryAsXml(_handle, Channel, Xml);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the formatted memory of the specified channel from XML.
		/// </summary>
		public int SetFormattedMemoryAsXml(int Channel, string Xml)
		{

			int  Result           = PInvoke.SetFormattedMemoryAsXml(_handle, Channel, Xml);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the S-parameter data of the specified channel.
		/// </summary>
		public int GetSParamData(int Channel, double[] Data, int Count, out int Return_Count)
		{

			// Count is the room available in Data, and Return_Count is the number of values the
			// driver wrote. Read only the first Return_Count entries.
			int Result            = PInvoke.GetSParamData(_handle, Channel, Data, Count, out Return_Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the S-parameter data of the specified channel.
		/// </summary>
		public int SetSParamData(int Channel, double[] Data, int Count)
		{

			// Only the first Count elements of Data are sent, so Count must not exceed
			// Data.Length.
			int  Result           = PInvoke.SetSParamData(_handle, Channel, Data, Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the S-parameter data of the specified channel as XML.
		/// </summary>
		public int GetSParamDataAsXml(int Channel, System.Text.StringBuilder Xml)
		{

			// The caller must give the StringBuilder enough Capacity before the call, since the
			// native side writes into that fixed buffer.
			int Result            = PInvoke.GetSParamDataAsXml(_handle, Channel, Xml);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the S-parameter data of the specified channel from XML.
		/// </summary>
		public int SetSParamDataAsXml(int Channel, string Xml)
		{

			// The XML text is forwarded unchanged to the driver.
			int  Result           = PInvoke.SetSParamDataAsXml(_handle, Channel, Xml);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the S-parameter memory of the specified channel.
		/// </summary>
		public int GetSParamMemory(int Channel, double[] Data, int Count, out int Return_Count)
		{

			// This uses the same capacity and returned-count contract as GetSParamData.
			int Result            = PInvoke.GetSParamMemory(_handle, Channel, Data, Count, out Return_Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Sets the S-parameter memory of the specified channel.
		/// </summary>
		public int SetSParamMemory(int Channel, double[] Data, int Count)
		{

			// Count must not exceed Data.Length, because only that many leading values are stored
			// in memory.
			int  Result           = PInvoke.SetSParamMemory(_handle, Channel, Data, Count);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

		/// <summary>
		/// Returns the S-parameter memory of the specified channel as XML.
		/// </summary>
		public int GetSParamMemoryAsXml(int Channel, System.Text.StringBuilder Xml)
		{

			// The StringBuilder's Capacity limits how much XML can be returned.
			int Result            = PInvoke.GetSParamMemoryAsXml(_handle, Channel, Xml);
			PInvoke.TestForError(_handle, Result);
			return Result;
		}

	}


}
