/*
 * Forwards channel-level sweep, receiver, display and segment-table settings from managed callers
 * to the PInvoke layer, with one instance method per operation. Every method takes the same three
 * steps. It calls the like-named PInvoke function with the stored _handle first and the caller's
 * arguments after it, in declared order. It hands the resulting status and the same handle to
 * PInvoke.TestForError, then returns that status unchanged. Readings come back through out
 * parameters or a caller-supplied StringBuilder, never through the return value. The methods read
 * no field except _handle and keep no state between calls, so this class enforces no rule about
 * call order.
 */
using System;
using System.Text;
using System.Security;
using System.Runtime.InteropServices;
namespace InstrumentDrivers
{
	public partial class nornelia : System.IDisposable
	{
		//======================================================================
		public int GetPowerSweepSingleModeEffectivePower(
			int Channel,				/* In: Channel number */
			int Port,						/* In: Port number */
			out double Effective       			/* Out: Effective output power */
			)
		{
			// The int returned here is the PInvoke status, not the power. The effective power
			// reaches the caller only through Effective, which the wrapper never assigns itself
			// and which the PInvoke call fills in.
			int returnValue = PInvoke.GetPowerSweepSingleModeEffectivePower (_handle, Channel, Port, out Effective);
			// TestForError gets the status before the caller does, and it gets the same _handle,
			// so both calls work on one handle. Moving this below the return would skip the check
			// entirely.
			PInvoke.TestForError (_handle, returnValue);
			// The status is returned after the check exactly as the PInvoke call produced it, with
			// no remapping, so callers that continue past TestForError can still inspect the raw
			// code.
			return returnValue;

		}
		
		//======================================================================
		public int GetPowerSweepSingleModePower(
			int Channel,				/* In: Channel number */
			int Port,						/* In: Port number */
			out double Power       			/* Out: Power */
			)
		{
			// Channel and Port pass through untouched. For example, Channel 2 and Port 1 reach
			// PInvoke as (_handle, 2, 1, out Power). The wrapper has no range check on either.
			int returnValue = PInvoke.GetPowerSweepSingleModePower (_handle, Channel, Port, out Power);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
//======================================================================
		public int SetPowerSweepSingleModePower(
			int Channel,				/* In: Channel number */
			int Port,						/* In: Port number */
			double Power							/* In: Power */
			)
		{
			// Power is forwarded as the same double, with no rounding or unit conversion, so a
			// caller passing -10.5 sends exactly -10.5. Any limit on the value can only show up
			// through returnValue or TestForError.
			int returnValue = PInvoke.SetPowerSweepSingleModePower (_handle, Channel, Port, Power);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetPowerSweepSingleModeState(
			int Channel,				/* In: Channel number */
			int Port,						/* In: Port number */
			out int State       			/* Out: Off or On State */
			)
		{
			// State comes back as a plain int rather than a bool or enum, so the caller must
			// interpret it. The wrapper maps no values.
			int returnValue = PInvoke.GetPowerSweepSingleModeState (_handle, Channel, Port, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetPowerSweepSingleModeState(
			int Channel,				/* In: Channel number */
			int Port,						/* In: Port number */
			int State							/* In: Off or On State */
			)
		{
			// Any int is accepted for State, including values other than 0 and 1. The wrapper
			// neither restricts nor translates it before forwarding.
			int returnValue = PInvoke.SetPowerSweepSingleModeState (_handle, Channel, Port, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetReceiverConfiguration(
			int Channel,				/* In: Channel number */
			out int Receive_Config       			/* Out: Receiver Configuration */
			)
		{
			// Unlike the power-sweep calls above, this one takes no Port, so the configuration
			// read is addressed by Channel alone.
			int returnValue = PInvoke.GetReceiverConfiguration (_handle, Channel, out Receive_Config);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetReceiverConfiguration(
			int Channel,				/* In: Channel number */
			int Receive_Config							/* In: Receiver Configuration */
			)
		{
			// Receive_Config is sent as a raw int code. Nothing here validates or translates it,
			// so the caller must use codes the PInvoke layer accepts.
			int returnValue = PInvoke.SetReceiverConfiguration (_handle, Channel, Receive_Config);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSegmentSweepType(
			int Channel,				/* In: Channel number */
			out int Segment_Sweep_Type       			/* Out: Sweep Type */
			)
		{
			// The status and Segment_Sweep_Type are two separate results of one call. The sweep
			// type arrives as an int through the out parameter, and the status comes back as the
			// return value.
			int returnValue = PInvoke.GetSegmentSweepType (_handle, Channel, out Segment_Sweep_Type);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int ClearAllFrequencySegment(
			int Channel				/* In: Channel number */
			)
		{
			// Only Channel is sent, so the whole clear is one PInvoke call. Nothing is cached
			// here, so repeated calls each reach PInvoke and there is no local segment count to
			// reset.
			int returnValue = PInvoke.ClearAllFrequencySegment (_handle, Channel);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencyDisplayAveraging(
			int Channel,				/* In: Channel number */
			out int State       			/* Out: Averaging State */
			)
		{
			// The averaging flag comes back through State as an int. This getter and the setter
			// below take matching Channel arguments, so a value read here can be written back
			// unchanged.
			int returnValue = PInvoke.GetFrequencyDisplayAveraging (_handle, Channel, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencyDisplayAveraging(
			int Channel,				/* In: Channel number */
			int State							/* In: Averaging State */
			)
		{
			// State is forwarded exactly as given. The wrapper does not read the current setting
			// first, so writing the value already in place still issues a full call.
			int returnValue = PInvoke.SetFrequencyDisplayAveraging (_handle, Channel, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencyDisplayIFBandwidth(
			int Channel,				/* In: Channel number */
			out int State       			/* Out: Bandwidth State */
			)
		{
			// State here is an int, while GetFrequencySegmentIFBandwidth further down returns a
			// double Bandwidth. The two reads give different kinds of value and must not be mixed
			// up.
			int returnValue = PInvoke.GetFrequencyDisplayIFBandwidth (_handle, Channel, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencyDisplayIFBandwidth(
			int Channel,				/* In: Channel number */
			int State							/* In: Bandwidth State */
			)
		{
			// This setter only carries the int State. A bandwidth figure such as 1000.0 needs
			// SetFrequencySegmentIFBandwidth, which takes a double.
			int returnValue = PInvoke.SetFrequencyDisplayIFBandwidth (_handle, Channel, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencyDisplayMode(
			int Channel,				/* In: Channel number */
			out int Display_Mode       			/* Out: Display Mode */
			)
		{
			// Display_Mode is an opaque int code to this wrapper and is passed back without
			// interpretation.
			int returnValue = PInvoke.GetFrequencyDisplayMode (_handle, Channel, out Display_Mode);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencyDisplayMode(
			int Channel,				/* In: Channel number */
			int Display_Mode							/* In: Display Mode */
			)
		{
			// The mode code is sent as is. Whether an unknown code is rejected can only be seen
			// through the returned status or TestForError.
			int returnValue = PInvoke.SetFrequencyDisplayMode (_handle, Channel, Display_Mode);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencyDisplayPower(
			int Channel,				/* In: Channel number */
			out int State       			/* Out: Power State */
			)
		{
			// This is an int State, not a double power level. Compare
			// GetFrequencySegmentLastDefinedPower, which returns a double and also needs a Port.
			int returnValue = PInvoke.GetFrequencyDisplayPower (_handle, Channel, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencyDisplayPower(
			int Channel,				/* In: Channel number */
			int State							/* In: Power State */
			)
		{
			// Only Channel and the int flag are sent. No port is involved, unlike the per-port
			// power setters.
			int returnValue = PInvoke.SetFrequencyDisplayPower (_handle, Channel, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int AddFrequencySegment(
			int Channel				/* In: Channel number */
			)
		{
			// The wrapper returns only the status, not the index of the new segment. To learn how
			// many segments exist afterwards, a caller can follow up with
			// GetFrequencySegmentCount.
			int returnValue = PInvoke.AddFrequencySegment (_handle, Channel);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentCWState(
			int Channel,				/* In: Channel number */
			out int State       			/* Out: CW State */
			)
		{
			// The CW State is read by Channel alone with no Segment argument. The per-segment
			// counterpart, GetSelFreqSegmentCWModeState, also takes a Segment number.
			int returnValue = PInvoke.GetFrequencySegmentCWState (_handle, Channel, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentCWState(
			int Channel,				/* In: Channel number */
			int State							/* In: CW State */
			)
		{
			// The int flag is forwarded as is. This call and the per-segment CW setter are
			// separate PInvoke functions, so changing one does nothing in this class to the other.
			int returnValue = PInvoke.SetFrequencySegmentCWState (_handle, Channel, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentCount(
			int Channel,				/* In: Channel number */
			out int Count       			/* Out: Frequency Segment Count */
			)
		{
			// Count is written through the out parameter and not kept here, so each call asks the
			// PInvoke layer again rather than reusing an earlier answer.
			int returnValue = PInvoke.GetFrequencySegmentCount (_handle, Channel, out Count);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentDisplayedPoint(
			int Channel,				/* In: Channel number */
			out int Nb_Point       			/* Out: Number of Points */
			)
		{
			// Nb_Point is an int count returned via out. Nothing in this wrapper relates it to
			// GetFrequencySegmentMaxPoint or to the per-segment sweep points.
			int returnValue = PInvoke.GetFrequencySegmentDisplayedPoint (_handle, Channel, out Nb_Point);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentFirstActiveSegmentStartFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Start Frequency */
			)
		{
			// Frequency is a double passed back directly. The wrapper has no special case for an
			// empty segment table, so what comes back then is left to the PInvoke call.
			int returnValue = PInvoke.GetFrequencySegmentFirstActiveSegmentStartFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentFrequencyTable(
			int Channel,				/* In: Channel number */
			StringBuilder Frequency_Table       			/* Out: Frequency Table */
			)
		{
			// Frequency_Table is a StringBuilder that the caller owns and passes in as is. The
			// wrapper neither allocates, clears nor sizes it, so any sizing is the caller's job,
			// and a null builder is forwarded unchanged.
			int returnValue = PInvoke.GetFrequencySegmentFrequencyTable (_handle, Channel, Frequency_Table);
			// The StringBuilder contents are not checked before TestForError runs, so callers
			// should look at the status rather than the builder's length to judge success.
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentIFBandwidth(
			int Channel,				/* In: Channel number */
			out double Bandwidth       			/* Out: IF Bandwidth */
			)
		{
			// The bandwidth comes back as a double value through the out parameter, not as the int
			// flag used by the display IF bandwidth pair.
			int returnValue = PInvoke.GetFrequencySegmentIFBandwidth (_handle, Channel, out Bandwidth);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentIFBandwidth(
			int Channel,				/* In: Channel number */
			double Bandwidth							/* In: IF Bandwidth */
			)
		{
			// The double Bandwidth is forwarded unchanged. Only Channel selects the target, with
			// no Segment argument.
			int returnValue = PInvoke.SetFrequencySegmentIFBandwidth (_handle, Channel, Bandwidth);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentLastActiveSegmentStopFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Stop Frequency */
			)
		{
			// This mirrors GetFrequencySegmentFirstActiveSegmentStartFreq: the same Channel-only
			// input and double output, differing only in the PInvoke function called.
			int returnValue = PInvoke.GetFrequencySegmentLastActiveSegmentStopFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentLastDefinedCWFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: CW Frequency */
			)
		{
			// The LastDefined methods take no Segment argument, so which segment they address is
			// decided wholly inside the PInvoke call. To target a numbered segment, use the
			// SelFreqSegment methods.
			int returnValue = PInvoke.GetFrequencySegmentLastDefinedCWFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentLastDefinedCWFreq(
			int Channel,				/* In: Channel number */
			double Frequency							/* In: CW Frequency */
			)
		{
			// The CW frequency double is passed unchanged. Calling this after AddFrequencySegment
			// or without it makes no difference to the wrapper, which tracks nothing.
			int returnValue = PInvoke.SetFrequencySegmentLastDefinedCWFreq (_handle, Channel, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentLastDefinedPower(
			int Channel,				/* In: Channel number */
			int Port,						/* In: Port number */
			out double Power       			/* Out: Segment Power */
			)
		{
			// Port is the only extra argument in the LastDefined group. Channel 1 with Port 2
			// reads the power through (_handle, 1, 2, out Power).
			int returnValue = PInvoke.GetFrequencySegmentLastDefinedPower (_handle, Channel, Port, out Power);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentLastDefinedPower(
			int Channel,				/* In: Channel number */
			int Port,						/* In: Port number */
			double Power							/* In: Segment Power */
			)
		{
			// Channel comes before Port and both are ints, so swapping them compiles but sends a
			// different pair. The double Power follows them as given.
			int returnValue = PInvoke.SetFrequencySegmentLastDefinedPower (_handle, Channel, Port, Power);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentLastDefinedSpanType(
			int Channel,				/* In: Channel number */
			out int Span_Type       			/* Out: Segment Span Type */
			)
		{
			// Span_Type is an int code returned through out, and the wrapper does not map it to
			// any named type.
			int returnValue = PInvoke.GetFrequencySegmentLastDefinedSpanType (_handle, Channel, out Span_Type);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentLastDefinedSpanType(
			int Channel,				/* In: Channel number */
			int Span_Type							/* In: Segment Span Type */
			)
		{
			// The span type code is forwarded without checks. If a code is not accepted, that
			// shows only in the status handed to TestForError.
			int returnValue = PInvoke.SetFrequencySegmentLastDefinedSpanType (_handle, Channel, Span_Type);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentLastDefinedStartFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Start Frequency */
			)
		{
			// The start frequency double comes straight from the PInvoke call, with no conversion
			// or clamping here.
			int returnValue = PInvoke.GetFrequencySegmentLastDefinedStartFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentLastDefinedStartFreq(
			int Channel,				/* In: Channel number */
			double Frequency							/* In: Start Frequency */
			)
		{
			// The start and stop frequencies are set by separate calls, each checked on its own.
			// If the second call fails, the first has already been sent and is not undone.
			int returnValue = PInvoke.SetFrequencySegmentLastDefinedStartFreq (_handle, Channel, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentLastDefinedState(
			int Channel,				/* In: Channel number */
			out int State       			/* Out: Segment Status */
			)
		{
			// State here is the segment status as an int. It is a different setting from the CW
			// State read by GetFrequencySegmentCWState.
			int returnValue = PInvoke.GetFrequencySegmentLastDefinedState (_handle, Channel, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentLastDefinedState(
			int Channel,				/* In: Channel number */
			int State							/* In: Segment Status */
			)
		{
			// The segment status int is sent as is. The wrapper does not confirm the change by
			// reading it back.
			int returnValue = PInvoke.SetFrequencySegmentLastDefinedState (_handle, Channel, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentLastDefinedStepFreq(
			int Channel,				/* In: Channel number */
			out double Step_Size       			/* Out: Step Size */
			)
		{
			// Step_Size is a double returned through out. The wrapper does not derive it from the
			// start, stop or point values.
			int returnValue = PInvoke.GetFrequencySegmentLastDefinedStepFreq (_handle, Channel, out Step_Size);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentLastDefinedStepFreq(
			int Channel,				/* In: Channel number */
			double Step_Size							/* In: Step Size */
			)
		{
			// The step size is forwarded alone. Nothing here recomputes the sweep points or the
			// stop frequency to match, so keeping those settings consistent is left to the caller
			// or the PInvoke layer.
			int returnValue = PInvoke.SetFrequencySegmentLastDefinedStepFreq (_handle, Channel, Step_Size);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentLastDefinedStopFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Stop Frequency */
			)
		{
			// The stop frequency double is returned as given by the PInvoke call.
			int returnValue = PInvoke.GetFrequencySegmentLastDefinedStopFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentLastDefinedStopFreq(
			int Channel,				/* In: Channel number */
			double Frequency							/* In: Stop Frequency */
			)
		{
			// The double Frequency is sent unchanged. The wrapper does not compare it with the
			// start frequency, so a stop value below the start value still reaches PInvoke.
			int returnValue = PInvoke.SetFrequencySegmentLastDefinedStopFreq (_handle, Channel, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentLastDefinedSweepPoints(
			int Channel,				/* In: Channel number */
			out int Nb_Point       			/* Out: Sweep Points */
			)
		{
			// Nb_Point returns the point count as an int through out.
			int returnValue = PInvoke.GetFrequencySegmentLastDefinedSweepPoints (_handle, Channel, out Nb_Point);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentLastDefinedSweepPoints(
			int Channel,				/* In: Channel number */
			int Nb_Point							/* In: Sweep Points */
			)
		{
			// Any int is accepted for Nb_Point, including zero or a negative number. The wrapper
			// forwards it, and any rejection can only surface via the status.
			int returnValue = PInvoke.SetFrequencySegmentLastDefinedSweepPoints (_handle, Channel, Nb_Point);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentMaxPoint(
			int Channel,				/* In: Channel number */
			out int Nb_Point       			/* Out: Number of Points */
			)
		{
			// The returned Nb_Point is not used anywhere in this class to bound
			// SetFrequencySegmentLastDefinedSweepPoints, so limits are not checked before setting.
			int returnValue = PInvoke.GetFrequencySegmentMaxPoint (_handle, Channel, out Nb_Point);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentSweepAverage(
			int Channel,				/* In: Channel number */
			out int Average       			/* Out: Average */
			)
		{
			// Average comes back as an int through out and is kept separate from the averaging
			// on/off flag read by GetFrequencyDisplayAveraging.
			int returnValue = PInvoke.GetFrequencySegmentSweepAverage (_handle, Channel, out Average);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentSweepAverage(
			int Channel,				/* In: Channel number */
			int Average							/* In: Average */
			)
		{
			// The int Average is forwarded as is, with no lower or upper bound applied here.
			int returnValue = PInvoke.SetFrequencySegmentSweepAverage (_handle, Channel, Average);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentSweepMaxFreqRange(
			int Channel				/* In: Channel number */
			)
		{
			// Channel is the only input, so the range it sets is chosen entirely beyond the
			// PInvoke call. The caller has nothing to supply or check except the returned status.
			int returnValue = PInvoke.SetFrequencySegmentSweepMaxFreqRange (_handle, Channel);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentSweepStartFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Start Frequency */
			)
		{
			// The sweep start frequency is returned as a double. It is read with a different
			// PInvoke function from the first-active-segment start, and the wrapper does not link
			// the two values.
			int returnValue = PInvoke.GetFrequencySegmentSweepStartFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentSweepStartFreq(
			int Channel,				/* In: Channel number */
			double Frequency							/* In: Start Frequency */
			)
		{
			// The double is passed unchanged. As with the LastDefined setters, the start and stop
			// frequencies travel in separate calls.
			int returnValue = PInvoke.SetFrequencySegmentSweepStartFreq (_handle, Channel, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetFrequencySegmentSweepStopFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Stop Frequency */
			)
		{
			// The sweep stop frequency comes back via out as a double, with no post-processing.
			int returnValue = PInvoke.GetFrequencySegmentSweepStopFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetFrequencySegmentSweepStopFreq(
			int Channel,				/* In: Channel number */
			double Frequency							/* In: Stop Frequency */
			)
		{
			// Like its start counterpart, this setter does not compare its value with the current
			// start frequency before sending it.
			int returnValue = PInvoke.SetFrequencySegmentSweepStopFreq (_handle, Channel, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentAverage(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out int Average       			/* Out: Average */
			)
		{
			// In the Sel group, Segment sits between Channel and the value. All of these are ints,
			// so swapping Channel and Segment compiles but addresses a different target.
			int returnValue = PInvoke.GetSelFreqSegmentAverage (_handle, Channel, Segment, out Average);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentAverage(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			int Average							/* In: Average */
			)
		{
			// Channel 1, Segment 3 and Average 16 go out as (_handle, 1, 3, 16). The wrapper does
			// not check whether segment 3 exists.
			int returnValue = PInvoke.SetSelFreqSegmentAverage (_handle, Channel, Segment, Average);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentCWFreq(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out double Frequency       			/* Out: CW Frequency */
			)
		{
			// Frequency is returned for the one segment named by Segment, unlike
			// GetFrequencySegmentLastDefinedCWFreq, which takes no segment number.
			int returnValue = PInvoke.GetSelFreqSegmentCWFreq (_handle, Channel, Segment, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentCWFreq(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			double Frequency							/* In: CW Frequency */
			)
		{
			// The CW frequency double is sent for the numbered segment, with no bounds check on
			// Segment or on the frequency.
			int returnValue = PInvoke.SetSelFreqSegmentCWFreq (_handle, Channel, Segment, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentCWModeState(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out int State       			/* Out: CW Mode State */
			)
		{
			// The per-segment CW mode flag comes back as an int through State.
			int returnValue = PInvoke.GetSelFreqSegmentCWModeState (_handle, Channel, Segment, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentCWModeState(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			int State							/* In: CW Mode State */
			)
		{
			// The State int is forwarded for the given segment. It is a separate call from the
			// channel-wide SetFrequencySegmentCWState.
			int returnValue = PInvoke.SetSelFreqSegmentCWModeState (_handle, Channel, Segment, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentIFBandwidth(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out double Bandwidth       			/* Out: IF Bandwidth */
			)
		{
			// The per-segment bandwidth returns as a double, matching the type used by the
			// channel-wide segment IF bandwidth pair.
			int returnValue = PInvoke.GetSelFreqSegmentIFBandwidth (_handle, Channel, Segment, out Bandwidth);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentIFBandwidth(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			double Bandwidth						/* In: IF Bandwidth */
			)
		{
			// Segment and Bandwidth are passed in declared order after Channel. No conversion is
			// applied to the double.
			int returnValue = PInvoke.SetSelFreqSegmentIFBandwidth (_handle, Channel, Segment, Bandwidth);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentPower(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			int Port,						/* In: Port number */
			out double Power       			/* Out: Segment Power */
			)
		{
			// Channel, Segment and Port are three int arguments in that order. For example, (1, 3,
			// 2) asks for segment 3 of channel 1 on port 2, according to the parameter comments.
			int returnValue = PInvoke.GetSelFreqSegmentPower (_handle, Channel, Segment, Port, out Power);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentPower(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			int Port,						/* In: Port number */
			double Power							/* In: Segment Power */
			)
		{
			// Power follows the three int selectors as a double. Putting the arguments in another
			// order would still compile but would address a different segment or port.
			int returnValue = PInvoke.SetSelFreqSegmentPower (_handle, Channel, Segment, Port, Power);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentSpanType(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out int Span_Type       			/* Out: Segment Span Type */
			)
		{
			// The span type code is read for one numbered segment and returned as a raw int.
			int returnValue = PInvoke.GetSelFreqSegmentSpanType (_handle, Channel, Segment, out Span_Type);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentSpanType(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			int Span_Type							/* In: Segment Span Type */
			)
		{
			// The int Span_Type is sent for the chosen segment without translation.
			int returnValue = PInvoke.SetSelFreqSegmentSpanType (_handle, Channel, Segment, Span_Type);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentStartFreq(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out double Frequency       			/* Out: Start Frequency */
			)
		{
			// The start frequency double for the numbered segment is returned directly through
			// out.
			int returnValue = PInvoke.GetSelFreqSegmentStartFreq (_handle, Channel, Segment, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentStartFreq(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			double Frequency							/* In: Start Frequency */
			)
		{
			// Only this segment's start value is sent. Its stop value and those of neighbouring
			// segments are not read or adjusted here.
			int returnValue = PInvoke.SetSelFreqSegmentStartFreq (_handle, Channel, Segment, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentState(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out int State       			/* Out: Segment Status */
			)
		{
			// The segment status comes back as an int. The wrapper does not turn it into a bool.
			int returnValue = PInvoke.GetSelFreqSegmentState (_handle, Channel, Segment, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentState(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			int State							/* In: Segment Status */
			)
		{
			// The status int is forwarded for the given segment, and the outcome is known only
			// from the return value or TestForError.
			int returnValue = PInvoke.SetSelFreqSegmentState (_handle, Channel, Segment, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentStepFreq(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out double Step_Size       			/* Out: Step Size */
			)
		{
			// Step_Size for the chosen segment is returned as a double and is not recomputed from
			// other values.
			int returnValue = PInvoke.GetSelFreqSegmentStepFreq (_handle, Channel, Segment, out Step_Size);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentStepFreq(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			double Step_Size						/* In: Step Size */
			)
		{
			// The step size is forwarded for this segment only, and the sweep points of that
			// segment are not updated by this wrapper.
			int returnValue = PInvoke.SetSelFreqSegmentStepFreq (_handle, Channel, Segment, Step_Size);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentStopFreq(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out double Frequency       			/* Out: Stop Frequency */
			)
		{
			// The stop frequency double of the numbered segment comes back unchanged.
			int returnValue = PInvoke.GetSelFreqSegmentStopFreq (_handle, Channel, Segment, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentStopFreq(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			double Frequency						/* In: Stop Frequency */
			)
		{
			// The wrapper does not check the value against the segment's start frequency, so any
			// double, including one below the start, is sent.
			int returnValue = PInvoke.SetSelFreqSegmentStopFreq (_handle, Channel, Segment, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelFreqSegmentSweepPoints(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out int Nb_Point       			/* Out: Sweep Points */
			)
		{
			// The sweep point count of one segment is returned as an int through Nb_Point.
			int returnValue = PInvoke.GetSelFreqSegmentSweepPoints (_handle, Channel, Segment, out Nb_Point);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelFreqSegmentSweepPoints(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			int Nb_Point							/* In: Sweep Points */
			)
		{
			// The int point count is passed as is. A value of zero is not intercepted here.
			int returnValue = PInvoke.SetSelFreqSegmentSweepPoints (_handle, Channel, Segment, Nb_Point);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int ClearAllIndexSegment(
			int Channel				/* In: Channel number */
			)
		{
			// This is the index-segment counterpart of ClearAllFrequencySegment: same single
			// Channel argument, separate PInvoke function, no local state to reset.
			int returnValue = PInvoke.ClearAllIndexSegment (_handle, Channel);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int AddIndexSegment(
			int Channel				/* In: Channel number */
			)
		{
			// Only the status is returned. To see how many index segments exist after adding, call
			// GetIndexSegmentCount.
			int returnValue = PInvoke.AddIndexSegment (_handle, Channel);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentCWState(
			int Channel,				/* In: Channel number */
			out int State       			/* Out: CW State */
			)
		{
			// The index-segment CW flag is read by Channel alone and returned as an int.
			int returnValue = PInvoke.GetIndexSegmentCWState (_handle, Channel, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentCWState(
			int Channel,				/* In: Channel number */
			int State							/* In: CW State */
			)
		{
			// The State int is forwarded unchanged to the index-segment CW setting.
			int returnValue = PInvoke.SetIndexSegmentCWState (_handle, Channel, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentCount(
			int Channel,				/* In: Channel number */
			out int Count       			/* Out: Index Segment Count */
			)
		{
			// Count comes from the PInvoke call each time and is not cached, so it reflects the
			// latest adds and clears made through any path.
			int returnValue = PInvoke.GetIndexSegmentCount (_handle, Channel, out Count);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentDisplayAveraging(
			int Channel,				/* In: Channel number */
			out int State       			/* Out: Averaging State */
			)
		{
			// The averaging flag for index segments returns as an int through State.
			int returnValue = PInvoke.GetIndexSegmentDisplayAveraging (_handle, Channel, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentDisplayAveraging(
			int Channel,				/* In: Channel number */
			int State							/* In: Averaging State */
			)
		{
			// The int flag is sent without checks and without reading the current value first.
			int returnValue = PInvoke.SetIndexSegmentDisplayAveraging (_handle, Channel, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentDisplayIFBandwidth(
			int Channel,				/* In: Channel number */
			out int State       			/* Out: Bandwidth State */
			)
		{
			// As in the frequency group, this bandwidth read is an int State.
			// GetIndexSegmentIFBandwidth returns the double value instead.
			int returnValue = PInvoke.GetIndexSegmentDisplayIFBandwidth (_handle, Channel, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentDisplayIFBandwidth(
			int Channel,				/* In: Channel number */
			int State							/* In: Bandwidth State */
			)
		{
			// Only the int flag is carried. Setting a bandwidth value needs
			// SetIndexSegmentIFBandwidth with its double argument.
			int returnValue = PInvoke.SetIndexSegmentDisplayIFBandwidth (_handle, Channel, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentDisplayPower(
			int Channel,				/* In: Channel number */
			out int State       			/* Out: Power State */
			)
		{
			// The display power flag comes back as an int, not as a power level.
			int returnValue = PInvoke.GetIndexSegmentDisplayPower (_handle, Channel, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentDisplayPower(
			int Channel,				/* In: Channel number */
			int State							/* In: Power State */
			)
		{
			// The int State is forwarded with no port selector, unlike the per-port power setters.
			int returnValue = PInvoke.SetIndexSegmentDisplayPower (_handle, Channel, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentDisplayedPoint(
			int Channel,				/* In: Channel number */
			out int Nb_Point       			/* Out: Number of Points */
			)
		{
			// The displayed point count of index segments is returned via out as an int.
			int returnValue = PInvoke.GetIndexSegmentDisplayedPoint (_handle, Channel, out Nb_Point);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentFirstActiveSegmentStartFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Start Frequency */
			)
		{
			// The start frequency double is passed back directly, with no empty-table special case
			// in the wrapper.
			int returnValue = PInvoke.GetIndexSegmentFirstActiveSegmentStartFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentFrequencyTable(
			int Channel,				/* In: Channel number */
			StringBuilder Frequency_Table       			/* Out: Frequency Table */
			)
		{
			// As with the frequency table, the caller owns Frequency_Table. The wrapper does not
			// allocate, size or clear the builder, and it passes null through.
			int returnValue = PInvoke.GetIndexSegmentFrequencyTable (_handle, Channel, Frequency_Table);
			// The builder's contents are not inspected before the status check. Success is judged
			// only from returnValue and TestForError.
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentIFBandwidth(
			int Channel,				/* In: Channel number */
			out double Bandwidth       			/* Out: IF Bandwidth */
			)
		{
			// The index-segment bandwidth comes back as a double through the out parameter.
			int returnValue = PInvoke.GetIndexSegmentIFBandwidth (_handle, Channel, out Bandwidth);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentIFBandwidth(
			int Channel,				/* In: Channel number */
			double Bandwidth							/* In: IF Bandwidth */
			)
		{
			// The double Bandwidth is sent unchanged for the whole channel, with no Segment
			// argument.
			int returnValue = PInvoke.SetIndexSegmentIFBandwidth (_handle, Channel, Bandwidth);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentLastActiveSegmentStopFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Stop Frequency */
			)
		{
			// This has the same shape as GetIndexSegmentFirstActiveSegmentStartFreq: Channel in,
			// double out, with only the PInvoke function differing.
			int returnValue = PInvoke.GetIndexSegmentLastActiveSegmentStopFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentLastDefinedCWFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: CW Frequency */
			)
		{
			// Like the other LastDefined calls, this passes no segment number, so the segment
			// addressed is chosen beyond the PInvoke call.
			int returnValue = PInvoke.GetIndexSegmentLastDefinedCWFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentLastDefinedCWFreq(
			int Channel,				/* In: Channel number */
			double Frequency							/* In: CW Frequency */
			)
		{
			// The CW frequency double is forwarded unchanged. The wrapper tracks no added
			// segments, so it cannot check that one exists.
			int returnValue = PInvoke.SetIndexSegmentLastDefinedCWFreq (_handle, Channel, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentLastDefinedPower(
			int Channel,				/* In: Channel number */
			int Port,						/* In: Port number */
			out double Power       			/* Out: Segment Power */
			)
		{
			// Port follows Channel as an int. For example, Channel 2 and Port 1 reach PInvoke as
			// (_handle, 2, 1, out Power).
			int returnValue = PInvoke.GetIndexSegmentLastDefinedPower (_handle, Channel, Port, out Power);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentLastDefinedPower(
			int Channel,				/* In: Channel number */
			int Port,						/* In: Port number */
			double Power							/* In: Segment Power */
			)
		{
			// The power double goes out after Channel and Port with no rounding. Limits show only
			// through the status.
			int returnValue = PInvoke.SetIndexSegmentLastDefinedPower (_handle, Channel, Port, Power);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentLastDefinedSpanType(
			int Channel,				/* In: Channel number */
			out int Span_Type       			/* Out: Segment Span Type */
			)
		{
			// Span_Type returns as a raw int code with no mapping here.
			int returnValue = PInvoke.GetIndexSegmentLastDefinedSpanType (_handle, Channel, out Span_Type);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentLastDefinedSpanType(
			int Channel,				/* In: Channel number */
			int Span_Type							/* In: Segment Span Type */
			)
		{
			// The span type int is sent as given, and an unaccepted code is visible only via the
			// returned status.
			int returnValue = PInvoke.SetIndexSegmentLastDefinedSpanType (_handle, Channel, Span_Type);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentLastDefinedStartFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Start Frequency */
			)
		{
			// The start frequency is read as a double and returned without conversion.
			int returnValue = PInvoke.GetIndexSegmentLastDefinedStartFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentLastDefinedStartFreq(
			int Channel,				/* In: Channel number */
			double Frequency							/* In: Start Frequency */
			)
		{
			// The start frequency is set alone. A matching stop value needs its own call, checked
			// separately, and a failure there does not undo this one.
			int returnValue = PInvoke.SetIndexSegmentLastDefinedStartFreq (_handle, Channel, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentLastDefinedState(
			int Channel,				/* In: Channel number */
			out int State       			/* Out: Segment Status */
			)
		{
			// The segment status returns as an int, distinct from the CW State of
			// GetIndexSegmentCWState.
			int returnValue = PInvoke.GetIndexSegmentLastDefinedState (_handle, Channel, out State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentLastDefinedState(
			int Channel,				/* In: Channel number */
			int State							/* In: Segment Status */
			)
		{
			// The status int is forwarded without a read-back to confirm it.
			int returnValue = PInvoke.SetIndexSegmentLastDefinedState (_handle, Channel, State);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentLastDefinedStepFreq(
			int Channel,				/* In: Channel number */
			out double Step_Size       			/* Out: Step Size */
			)
		{
			// Step_Size comes back as a double and is not derived here from start, stop or point
			// values.
			int returnValue = PInvoke.GetIndexSegmentLastDefinedStepFreq (_handle, Channel, out Step_Size);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentLastDefinedStepFreq(
			int Channel,				/* In: Channel number */
			double Step_Size						/* In: Step Size */
			)
		{
			// Only the step size is sent. Related points and frequencies are not recomputed by
			// this wrapper.
			int returnValue = PInvoke.SetIndexSegmentLastDefinedStepFreq (_handle, Channel, Step_Size);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentLastDefinedStopFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Stop Frequency */
			)
		{
			// The stop frequency double is returned exactly as the PInvoke call gives it.
			int returnValue = PInvoke.GetIndexSegmentLastDefinedStopFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentLastDefinedStopFreq(
			int Channel,				/* In: Channel number */
			double Frequency							/* In: Stop Frequency */
			)
		{
			// The stop value is not compared with the start value before sending.
			int returnValue = PInvoke.SetIndexSegmentLastDefinedStopFreq (_handle, Channel, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentLastDefinedSweepPoints(
			int Channel,				/* In: Channel number */
			out int Nb_Point       			/* Out: Sweep Points */
			)
		{
			// The point count returns as an int through Nb_Point.
			int returnValue = PInvoke.GetIndexSegmentLastDefinedSweepPoints (_handle, Channel, out Nb_Point);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentLastDefinedSweepPoints(
			int Channel,				/* In: Channel number */
			int Nb_Point							/* In: Sweep Points */
			)
		{
			// Any int, including zero or a negative value, reaches PInvoke unchanged.
			int returnValue = PInvoke.SetIndexSegmentLastDefinedSweepPoints (_handle, Channel, Nb_Point);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentMaxPoint(
			int Channel,				/* In: Channel number */
			out int Nb_Point       			/* Out: Number of Points */
			)
		{
			// The maximum returned here is not used by this class to limit the point setters, so
			// callers must compare values themselves if needed.
			int returnValue = PInvoke.GetIndexSegmentMaxPoint (_handle, Channel, out Nb_Point);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentSweepAverage(
			int Channel,				/* In: Channel number */
			out int Average       			/* Out: Average */
			)
		{
			// Average returns as an int, separate from the index display averaging flag.
			int returnValue = PInvoke.GetIndexSegmentSweepAverage (_handle, Channel, out Average);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentSweepAverage(
			int Channel,				/* In: Channel number */
			int Average							/* In: Average */
			)
		{
			// The average count is forwarded with no bounds applied.
			int returnValue = PInvoke.SetIndexSegmentSweepAverage (_handle, Channel, Average);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentSweepMaxFreqRange(
			int Channel				/* In: Channel number */
			)
		{
			// Channel is the only input. The range chosen is decided entirely past the PInvoke
			// call, and the caller sees just the status.
			int returnValue = PInvoke.SetIndexSegmentSweepMaxFreqRange (_handle, Channel);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentSweepStartFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Start Frequency */
			)
		{
			// The sweep start frequency returns as a double, read independently of the
			// first-active-segment start.
			int returnValue = PInvoke.GetIndexSegmentSweepStartFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentSweepStartFreq(
			int Channel,				/* In: Channel number */
			double Frequency							/* In: Start Frequency */
			)
		{
			// The double is sent unchanged. Start and stop are separate calls, so the pair is not
			// set atomically.
			int returnValue = PInvoke.SetIndexSegmentSweepStartFreq (_handle, Channel, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetIndexSegmentSweepStopFreq(
			int Channel,				/* In: Channel number */
			out double Frequency       			/* Out: Stop Frequency */
			)
		{
			// The stop frequency comes back through out without post-processing.
			int returnValue = PInvoke.GetIndexSegmentSweepStopFreq (_handle, Channel, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetIndexSegmentSweepStopFreq(
			int Channel,				/* In: Channel number */
			double Frequency							/* In: Stop Frequency */
			)
		{
			// The stop value is forwarded without checking it against the start frequency.
			int returnValue = PInvoke.SetIndexSegmentSweepStopFreq (_handle, Channel, Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelIndexSegmentAverage(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out int Average       			/* Out: Average */
			)
		{
			// As in the frequency Sel group, Segment sits between Channel and the out value, and
			// swapping the two int selectors would still compile but address another segment.
			int returnValue = PInvoke.GetSelIndexSegmentAverage (_handle, Channel, Segment, out Average);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int SetSelIndexSegmentAverage(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			int Average							/* In: Average */
			)
		{
			// Channel 2, Segment 1 and Average 8 go out as (_handle, 2, 1, 8), with no check that
			// the segment exists.
			int returnValue = PInvoke.SetSelIndexSegmentAverage (_handle, Channel, Segment, Average);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
		
		//======================================================================
		public int GetSelIndexSegmentCWFreq(
			int Channel,				/* In: Channel number */
			int Segment,				/* In: Segment number */
			out double Frequency       			/* Out: CW Frequency */
			)
		{
			// The CW frequency is read for the one segment named by Segment and returned as a
			// double through Frequency, while the return value stays the status.
			int returnValue = PInvoke.GetSelIndexSegmentCWFreq (_handle, Channel, Segment, out Frequency);
			PInvoke.TestForError (_handle, returnValue);
			return returnValue;

		}
	}
}
