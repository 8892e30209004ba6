/*
 * Exposes settings of an instrument session as instance methods of the partial class nornelia,
 * covering data formats, display layout and colors, polar and Smith charts, data ports, sweep
 * frequencies, hardcopy, topologies, markers and marker search. Each method passes the instance's
 * _handle and its own arguments to the PInvoke method of the same name, hands the returned status
 * to PInvoke.TestForError, and then returns that status unchanged. Getters deliver their values
 * through out parameters or caller-supplied buffers, and setters take plain ints and doubles. The
 * only state the methods share is _handle, and none of them keeps a value between calls.
 */
namespace InstrumentDrivers
{
	using System;

	#pragma warning disable 1591
	public partial class nornelia
		: System.IDisposable
	{

		/// <summary>
		/// Xml is forwarded as given, with no parsing or validation here, so an empty or malformed
		/// string reaches the native call unchanged and only the returned status can show how it
		/// was received.
		/// </summary>
		public int SetSParamMemoryAsXml(int Channel, string Xml)
		{
			// The status is held in rtn so that the same value can be both checked and returned.
			int rtn = PInvoke.SetSParamMemoryAsXml(_handle, Channel, Xml);
			// TestForError gets the same _handle that the call used, along with its status, and it
			// runs before the return, so every status this method returns has first passed through
			// it.
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The native call writes Format directly through the out parameter, and the code comes
		/// back as a raw int with no mapping to an enum, so the caller has to read the number
		/// itself.
		/// </summary>
		public int GetDataFormat(out int Format)
		{
			int rtn = PInvoke.GetDataFormat(_handle, out Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The wrapper does no range check, so an unsupported format code goes to the native call
		/// unchanged, and only the returned status reflects how it was handled.
		/// </summary>
		public int SetDataFormat(int Format)
		{
			int rtn = PInvoke.SetDataFormat(_handle, Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The border format has its own native getter and setter, separate from the main data
		/// format above, so changing one pair does not pass through the other here.
		/// </summary>
		public int GetDataFormatBorder(out int Format)
		{
			int rtn = PInvoke.GetDataFormatBorder(_handle, out Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDataFormatBorder(int Format)
		{
			int rtn = PInvoke.SetDataFormatBorder(_handle, Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The numeric data format is also an instrument-wide value with no Channel argument, like
		/// the two format pairs above it.
		/// </summary>
		public int GetDataFormatForNumeric(out int Format)
		{
			int rtn = PInvoke.GetDataFormatForNumeric(_handle, out Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDataFormatForNumeric(int Format)
		{
			int rtn = PInvoke.SetDataFormatForNumeric(_handle, Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// State is an int rather than a bool, so which numbers mean on and off is decided by the
		/// native side and not by this wrapper.
		/// </summary>
		public int GetDataFormatIncludeHeadingState(out int State)
		{
			int rtn = PInvoke.GetDataFormatIncludeHeadingState(_handle, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDataFormatIncludeHeadingState(int State)
		{
			int rtn = PInvoke.SetDataFormatIncludeHeadingState(_handle, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The SNP frequency and parameter formats below are read and written as independent int
		/// codes, each through its own native call and status check.
		/// </summary>
		public int GetDataFormatSNPFrequency(out int Format)
		{
			int rtn = PInvoke.GetDataFormatSNPFrequency(_handle, out Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDataFormatSNPFrequency(int Format)
		{
			int rtn = PInvoke.SetDataFormatSNPFrequency(_handle, Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetDataFormatSNPParameter(out int Format)
		{
			int rtn = PInvoke.GetDataFormatSNPParameter(_handle, out Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDataFormatSNPParameter(int Format)
		{
			int rtn = PInvoke.SetDataFormatSNPParameter(_handle, Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Data heading uses a different native pair from the include-heading state above, even
		/// though both exchange a single int State.
		/// </summary>
		public int GetDataHeading(out int State)
		{
			int rtn = PInvoke.GetDataHeading(_handle, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDataHeading(int State)
		{
			int rtn = PInvoke.SetDataHeading(_handle, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The display annotation and failure-sign flags below are instrument-wide, since no
		/// Channel is passed to them.
		/// </summary>
		public int GetDisplayAnnotationFrequency(out int State)
		{
			int rtn = PInvoke.GetDisplayAnnotationFrequency(_handle, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayAnnotationFrequency(int State)
		{
			int rtn = PInvoke.SetDisplayAnnotationFrequency(_handle, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetDisplayFailureSignState(out int State)
		{
			int rtn = PInvoke.GetDisplayFailureSignState(_handle, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayFailureSignState(int State)
		{
			int rtn = PInvoke.SetDisplayFailureSignState(_handle, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Unlike the data-format getters, the display format is kept per channel, so Channel is
		/// forwarded first and selects whose format is read.
		/// </summary>
		public int GetDisplayFormat(int Channel, out int Format)
		{
			int rtn = PInvoke.GetDisplayFormat(_handle, Channel, out Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayFormat(int Channel, int Format)
		{
			int rtn = PInvoke.SetDisplayFormat(_handle, Channel, Format);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Display size has no Channel argument and is read and written for the instrument as a
		/// whole.
		/// </summary>
		public int GetDisplaySize(out int Size)
		{
			int rtn = PInvoke.GetDisplaySize(_handle, out Size);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplaySize(int Size)
		{
			int rtn = PInvoke.SetDisplaySize(_handle, Size);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Takes only the handle. After this call, the color getters below report whatever values
		/// the native reset leaves behind.
		/// </summary>
		public int SetDisplayAllColorReset()
		{
			int rtn = PInvoke.SetDisplayAllColorReset(_handle);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// All three components are filled through out parameters in a single native call, so they
		/// come from one read and one status check rather than three separate queries.
		/// </summary>
		public int GetDisplayColorBackGround(out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayColorBackGround(_handle, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Each component is passed as a separate int without clamping, so a triple such as (300,
		/// 0, 0) reaches the native call exactly as given.
		/// </summary>
		public int SetDisplayColorBackGround(int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayColorBackGround(_handle, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetDisplayColorGraticuleMain(out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayColorGraticuleMain(_handle, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayColorGraticuleMain(int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayColorGraticuleMain(_handle, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetDisplayColorGraticuleSub(out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayColorGraticuleSub(_handle, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayColorGraticuleSub(int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayColorGraticuleSub(_handle, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetDisplayColorLimitLine(out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayColorLimitLine(_handle, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayColorLimitLine(int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayColorLimitLine(_handle, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Trace colors are addressed by a Trace index and not by Channel, so trace 2 has its own
		/// triple, separate from trace 1.
		/// </summary>
		public int GetDisplayColorTraceData(int Trace, out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayColorTraceData(_handle, Trace, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayColorTraceData(int Trace, int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayColorTraceData(_handle, Trace, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Memory-trace colors use the same Trace-indexed shape as data-trace colors but go through
		/// a different native pair, so setting one does not change the other here.
		/// </summary>
		public int GetDisplayColorTraceMemory(int Trace, out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayColorTraceMemory(_handle, Trace, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayColorTraceMemory(int Trace, int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayColorTraceMemory(_handle, Trace, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The inverted-color family mirrors the normal color methods through separate native
		/// functions, so writing a normal color never updates its inverted counterpart in this
		/// code.
		/// </summary>
		public int GetDisplayInvertedColorBackGround(out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayInvertedColorBackGround(_handle, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayInvertedColorBackGround(int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayInvertedColorBackGround(_handle, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetDisplayInvertedColorGraticuleMain(out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayInvertedColorGraticuleMain(_handle, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayInvertedColorGraticuleMain(int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayInvertedColorGraticuleMain(_handle, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetDisplayInvertedColorGraticuleSub(out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayInvertedColorGraticuleSub(_handle, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayInvertedColorGraticuleSub(int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayInvertedColorGraticuleSub(_handle, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetDisplayInvertedColorLimitLine(out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayInvertedColorLimitLine(_handle, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayInvertedColorLimitLine(int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayInvertedColorLimitLine(_handle, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The inverted-color state is a single instrument-wide int that is read and written apart
		/// from the inverted color values themselves.
		/// </summary>
		public int GetDisplayInvertedColorState(out int State)
		{
			int rtn = PInvoke.GetDisplayInvertedColorState(_handle, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayInvertedColorState(int State)
		{
			int rtn = PInvoke.SetDisplayInvertedColorState(_handle, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// As with the normal trace colors, the inverted trace-data and trace-memory colors are
		/// looked up by Trace and return all three components from one call.
		/// </summary>
		public int GetDisplayInvertedColorTraceData(int Trace, out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayInvertedColorTraceData(_handle, Trace, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayInvertedColorTraceData(int Trace, int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayInvertedColorTraceData(_handle, Trace, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetDisplayInvertedColorTraceMemory(int Trace, out int Red, out int Green, out int Blue)
		{
			int rtn = PInvoke.GetDisplayInvertedColorTraceMemory(_handle, Trace, out Red, out Green, out Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetDisplayInvertedColorTraceMemory(int Trace, int Red, int Green, int Blue)
		{
			int rtn = PInvoke.SetDisplayInvertedColorTraceMemory(_handle, Trace, Red, Green, Blue);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The polar chart mode is kept per channel and exchanged as a raw int code that is not
		/// translated here.
		/// </summary>
		public int GetPolarChartMode(int Channel, out int Chart_Mode)
		{
			int rtn = PInvoke.GetPolarChartMode(_handle, Channel, out Chart_Mode);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetPolarChartMode(int Channel, int Chart_Mode)
		{
			int rtn = PInvoke.SetPolarChartMode(_handle, Channel, Chart_Mode);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The start and stop angles are doubles set through separate calls, so changing both takes
		/// two calls, and each one gets its own status check.
		/// </summary>
		public int GetPolarChartStart(int Channel, out double Angle)
		{
			int rtn = PInvoke.GetPolarChartStart(_handle, Channel, out Angle);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetPolarChartStart(int Channel, double Angle)
		{
			int rtn = PInvoke.SetPolarChartStart(_handle, Channel, Angle);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetPolarChartStop(int Channel, out double Angle)
		{
			int rtn = PInvoke.GetPolarChartStop(_handle, Channel, out Angle);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetPolarChartStop(int Channel, double Angle)
		{
			int rtn = PInvoke.SetPolarChartStop(_handle, Channel, Angle);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The Smith impedance value and wrap offset below are per-channel doubles, forwarded
		/// without any unit conversion in this wrapper.
		/// </summary>
		public int GetSmithImpedance(int Channel, out double Value)
		{
			int rtn = PInvoke.GetSmithImpedance(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetSmithImpedance(int Channel, double Value)
		{
			int rtn = PInvoke.SetSmithImpedance(_handle, Channel, Value);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetSmithWrapOffset(int Channel, out double Value)
		{
			int rtn = PInvoke.GetSmithWrapOffset(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetSmithWrapOffset(int Channel, double Value)
		{
			int rtn = PInvoke.SetSmithWrapOffset(_handle, Channel, Value);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The getter fills a caller-owned StringBuilder, while the matching setter takes an int. A
		/// value read back therefore arrives as text and has to be parsed before it can be compared
		/// with what was written.
		/// </summary>
		public int GetS1PDataPort(int Channel, System.Text.StringBuilder Port)
		{
			int rtn = PInvoke.GetS1PDataPort(_handle, Channel, Port);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Port is an int here, the mirror of the text form that GetS1PDataPort returns.
		/// </summary>
		public int SetS1PDataPort(int Channel, int Port)
		{
			int rtn = PInvoke.SetS1PDataPort(_handle, Channel, Port);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The S2P and S3P port pairs follow the same shape: the getter writes text into the
		/// caller's StringBuilder and the setter takes an int.
		/// </summary>
		public int GetS2PDataPort(int Channel, System.Text.StringBuilder Port)
		{
			int rtn = PInvoke.GetS2PDataPort(_handle, Channel, Port);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetS2PDataPort(int Channel, int Port)
		{
			int rtn = PInvoke.SetS2PDataPort(_handle, Channel, Port);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetS3PDataPort(int Channel, System.Text.StringBuilder Port)
		{
			int rtn = PInvoke.GetS3PDataPort(_handle, Channel, Port);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetS3PDataPort(int Channel, int Port)
		{
			int rtn = PInvoke.SetS3PDataPort(_handle, Channel, Port);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The CW frequency is a per-channel double, and each frequency pair below uses the same
		/// Channel-plus-double form.
		/// </summary>
		public int GetCWFrequency(int Channel, out double Frequency)
		{
			int rtn = PInvoke.GetCWFrequency(_handle, Channel, out Frequency);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetCWFrequency(int Channel, double Frequency)
		{
			int rtn = PInvoke.SetCWFrequency(_handle, Channel, Frequency);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetCenterFrequency(int Channel, out double Frequency)
		{
			int rtn = PInvoke.GetCenterFrequency(_handle, Channel, out Frequency);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetCenterFrequency(int Channel, double Frequency)
		{
			int rtn = PInvoke.SetCenterFrequency(_handle, Channel, Frequency);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Data and Count come from the caller, and the native side reports Return_Count separately
		/// from Count. Read Return_Count to find how many values came back, rather than assuming
		/// the whole of Count or Data.Length was used.
		/// </summary>
		public int GetFrequencyList(int Channel, double[] Data, int Count, out int Return_Count)
		{
			// Data is passed as the array itself, so the values read land in the caller's array
			// and not in a copy made by this method.
			int rtn = PInvoke.GetFrequencyList(_handle, Channel, Data, Count, out Return_Count);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Count is not derived from Data.Length. For example, a 10-element array sent with Count 5
		/// forwards both numbers as given, so keeping Count no larger than the array is the
		/// caller's duty.
		/// </summary>
		public int SetFrequencyList(int Channel, double[] Data, int Count)
		{
			int rtn = PInvoke.SetFrequencyList(_handle, Channel, Data, Count);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Span, start and stop frequencies each have their own native pair, and this code never
		/// works one out from the others.
		/// </summary>
		public int GetSpanFrequency(int Channel, out double Frequency)
		{
			int rtn = PInvoke.GetSpanFrequency(_handle, Channel, out Frequency);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetSpanFrequency(int Channel, double Frequency)
		{
			int rtn = PInvoke.SetSpanFrequency(_handle, Channel, Frequency);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetStartFrequency(int Channel, out double Frequency)
		{
			int rtn = PInvoke.GetStartFrequency(_handle, Channel, out Frequency);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetStartFrequency(int Channel, double Frequency)
		{
			int rtn = PInvoke.SetStartFrequency(_handle, Channel, Frequency);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetStopFrequency(int Channel, out double Frequency)
		{
			int rtn = PInvoke.GetStopFrequency(_handle, Channel, out Frequency);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetStopFrequency(int Channel, double Frequency)
		{
			int rtn = PInvoke.SetStopFrequency(_handle, Channel, Frequency);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The hardcopy color setting is an instrument-wide int used together with PrintDisplay
		/// below.
		/// </summary>
		public int GetHardcopyColor(out int Color)
		{
			int rtn = PInvoke.GetHardcopyColor(_handle, out Color);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetHardcopyColor(int Color)
		{
			int rtn = PInvoke.SetHardcopyColor(_handle, Color);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Takes only the handle and no arguments, so whatever is printed depends on the state
		/// already set through the other methods.
		/// </summary>
		public int PrintDisplay()
		{
			int rtn = PInvoke.PrintDisplay(_handle);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The number of topology values grows with the variant: 1S0 carries one, 1S1 and 2S0 carry
		/// two, and 1S2 carries three. Each getter returns exactly as many values as its setter
		/// takes.
		/// </summary>
		public int GetMXPD1S0Topology(int Channel, out int Topology)
		{
			int rtn = PInvoke.GetMXPD1S0Topology(_handle, Channel, out Topology);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMXPD1S0Topology(int Channel, int Topology)
		{
			int rtn = PInvoke.SetMXPD1S0Topology(_handle, Channel, Topology);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Topology and Topology_2 are filled by one native call, so both values come from the same
		/// read.
		/// </summary>
		public int GetMXPD1S1Topology(int Channel, out int Topology, out int Topology_2)
		{
			int rtn = PInvoke.GetMXPD1S1Topology(_handle, Channel, out Topology, out Topology_2);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMXPD1S1Topology(int Channel, int Topology, int Topology_2)
		{
			int rtn = PInvoke.SetMXPD1S1Topology(_handle, Channel, Topology, Topology_2);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The three-value variant returns all of its values through out parameters in a single
		/// call and a single status check.
		/// </summary>
		public int GetMXPD1S2Topology(int Channel, out int Topology, out int Topology_2, out int Topology_3)
		{
			int rtn = PInvoke.GetMXPD1S2Topology(_handle, Channel, out Topology, out Topology_2, out Topology_3);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMXPD1S2Topology(int Channel, int Topology, int Topology_2, int Topology_3)
		{
			int rtn = PInvoke.SetMXPD1S2Topology(_handle, Channel, Topology, Topology_2, Topology_3);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// 2S0 has the same two-value signature as 1S1, but it goes through its own native pair.
		/// </summary>
		public int GetMXPD2S0Topology(int Channel, out int Topology, out int Topology_2)
		{
			int rtn = PInvoke.GetMXPD2S0Topology(_handle, Channel, out Topology, out Topology_2);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMXPD2S0Topology(int Channel, int Topology, int Topology_2)
		{
			int rtn = PInvoke.SetMXPD2S0Topology(_handle, Channel, Topology, Topology_2);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Each SetActiveMarker method takes only a Channel and chooses no marker.
		/// SetParamMarkerActive is the method here that selects one by Channel, Trace and Marker.
		/// </summary>
		public int SetActiveMarkerCenter(int Channel)
		{
			int rtn = PInvoke.SetActiveMarkerCenter(_handle, Channel);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetActiveMarkerMoveCenter(int Channel)
		{
			int rtn = PInvoke.SetActiveMarkerMoveCenter(_handle, Channel);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The move-to variants below have the same one-argument shape as the other SetActiveMarker
		/// methods and differ only in which native function they call.
		/// </summary>
		public int SetActiveMarkerMoveToReference(int Channel)
		{
			int rtn = PInvoke.SetActiveMarkerMoveToReference(_handle, Channel);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetActiveMarkerMoveToStart(int Channel)
		{
			int rtn = PInvoke.SetActiveMarkerMoveToStart(_handle, Channel);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetActiveMarkerMoveToStop(int Channel)
		{
			int rtn = PInvoke.SetActiveMarkerMoveToStop(_handle, Channel);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetActiveMarkerReference(int Channel)
		{
			int rtn = PInvoke.SetActiveMarkerReference(_handle, Channel);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetActiveMarkerStart(int Channel)
		{
			int rtn = PInvoke.SetActiveMarkerStart(_handle, Channel);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetActiveMarkerStop(int Channel)
		{
			int rtn = PInvoke.SetActiveMarkerStop(_handle, Channel);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The all-display marker state is per channel and comes with both a getter and a setter.
		/// </summary>
		public int GetAllDisplayMarkerState(int Channel, out int State)
		{
			int rtn = PInvoke.GetAllDisplayMarkerState(_handle, Channel, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetAllDisplayMarkerState(int Channel, int State)
		{
			int rtn = PInvoke.SetAllDisplayMarkerState(_handle, Channel, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}

		/// <summary>
		/// SetMarkerAll is write-only here, since no matching getter is defined in this class.
		/// </summary>
		public int SetMarkerAll(int Channel, int State)
		{
			int rtn = PInvoke.SetMarkerAll(_handle, Channel, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The marker coupling state is a per-channel int that is exchanged without translation.
		/// </summary>
		public int GetMarkerCouple(int Channel, out int State)
		{
			int rtn = PInvoke.GetMarkerCouple(_handle, Channel, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMarkerCouple(int Channel, int State)
		{
			int rtn = PInvoke.SetMarkerCouple(_handle, Channel, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The marker count is read-only here, and unlike GetParamMarkerNumber it is addressed by
		/// Channel alone, without a Trace.
		/// </summary>
		public int GetMarkerNumber(int Channel, out int Nb_Marker)
		{
			int rtn = PInvoke.GetMarkerNumber(_handle, Channel, out Nb_Marker);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Takes only Channel and no state value, so it acts on the whole channel in one native
		/// call.
		/// </summary>
		public int SetMarkerOff(int Channel)
		{
			int rtn = PInvoke.SetMarkerOff(_handle, Channel);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The marker table state is instrument-wide, since no Channel is passed.
		/// </summary>
		public int GetMarkerTable(out int State)
		{
			int rtn = PInvoke.GetMarkerTable(_handle, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMarkerTable(int State)
		{
			int rtn = PInvoke.SetMarkerTable(_handle, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Channel, Trace and Marker are forwarded in that order, and this is the one method here
		/// that names a specific marker to make active.
		/// </summary>
		public int SetParamMarkerActive(int Channel, int Trace, int Marker)
		{
			int rtn = PInvoke.SetParamMarkerActive(_handle, Channel, Trace, Marker);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The discrete mode is kept per trace within a channel, so both indices are needed to read
		/// or write it.
		/// </summary>
		public int GetParamMarkerDiscreteMode(int Channel, int Trace, out int State)
		{
			int rtn = PInvoke.GetParamMarkerDiscreteMode(_handle, Channel, Trace, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetParamMarkerDiscreteMode(int Channel, int Trace, int State)
		{
			int rtn = PInvoke.SetParamMarkerDiscreteMode(_handle, Channel, Trace, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The count is addressed by both Channel and Trace, so it is scoped more narrowly than
		/// GetMarkerNumber.
		/// </summary>
		public int GetParamMarkerNumber(int Channel, int Trace, out int Nb_Marker)
		{
			int rtn = PInvoke.GetParamMarkerNumber(_handle, Channel, Trace, out Nb_Marker);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// Marker state needs all three indices, and the same triple is used by the position
		/// methods below.
		/// </summary>
		public int GetParamMarkerState(int Channel, int Trace, int Marker, out int State)
		{
			int rtn = PInvoke.GetParamMarkerState(_handle, Channel, Trace, Marker, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetParamMarkerState(int Channel, int Trace, int Marker, int State)
		{
			int rtn = PInvoke.SetParamMarkerState(_handle, Channel, Trace, Marker, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The X position is a double that can be both read and written for a given marker.
		/// </summary>
		public int GetParamMarkerXPosition(int Channel, int Trace, int Marker, out double Position)
		{
			int rtn = PInvoke.GetParamMarkerXPosition(_handle, Channel, Trace, Marker, out Position);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetParamMarkerXPosition(int Channel, int Trace, int Marker, double Position)
		{
			int rtn = PInvoke.SetParamMarkerXPosition(_handle, Channel, Trace, Marker, Position);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The Y position has only a getter here, so a marker's vertical value can be read but not
		/// set through this class.
		/// </summary>
		public int GetParamMarkerYPosition(int Channel, int Trace, int Marker, out double Position)
		{
			int rtn = PInvoke.GetParamMarkerYPosition(_handle, Channel, Trace, Marker, out Position);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The search type is exchanged as a raw int code per channel.
		/// </summary>
		public int GetMarkerSearch(int Channel, out int Search)
		{
			int rtn = PInvoke.GetMarkerSearch(_handle, Channel, out Search);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMarkerSearch(int Channel, int Search)
		{
			int rtn = PInvoke.SetMarkerSearch(_handle, Channel, Search);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The tracking state is a per-channel int, separate from the search type code above.
		/// </summary>
		public int GetMarkerSearchTrackingState(int Channel, out int State)
		{
			int rtn = PInvoke.GetMarkerSearchTrackingState(_handle, Channel, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMarkerSearchTrackingState(int Channel, int State)
		{
			int rtn = PInvoke.SetMarkerSearchTrackingState(_handle, Channel, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// All four doubles come from one native call, so they share a single status check.
		/// </summary>
		public int GetMarkerSearchBandwidthData(int Channel, out double First, out double Second, out double Third, out double Fourth)
		{
			int rtn = PInvoke.GetMarkerSearchBandwidthData(_handle, Channel, out First, out Second, out Third, out Fourth);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The five-value variant uses its own native call and is not built on the four-value one,
		/// so a caller needing both makes two calls.
		/// </summary>
		public int GetMarkerSearchBandwidthDataOpt(int Channel, out double First, out double Second, out double Third, out double Fourth, out double Fifth)
		{
			int rtn = PInvoke.GetMarkerSearchBandwidthDataOpt(_handle, Channel, out First, out Second, out Third, out Fourth, out Fifth);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The bandwidth definition is a per-channel double that is forwarded as given.
		/// </summary>
		public int GetMarkerSearchBandwidthDefine(int Channel, out double Define)
		{
			int rtn = PInvoke.GetMarkerSearchBandwidthDefine(_handle, Channel, out Define);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMarkerSearchBandwidthDefine(int Channel, double Define)
		{
			int rtn = PInvoke.SetMarkerSearchBandwidthDefine(_handle, Channel, Define);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The shape high and low values below are separate per-channel doubles, each with its own
		/// native pair.
		/// </summary>
		public int GetMarkerSearchBandwidthShapeHigh(int Channel, out double Value)
		{
			int rtn = PInvoke.GetMarkerSearchBandwidthShapeHigh(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMarkerSearchBandwidthShapeHigh(int Channel, double Value)
		{
			int rtn = PInvoke.SetMarkerSearchBandwidthShapeHigh(_handle, Channel, Value);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetMarkerSearchBandwidthShapeLow(int Channel, out double Value)
		{
			int rtn = PInvoke.GetMarkerSearchBandwidthShapeLow(_handle, Channel, out Value);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMarkerSearchBandwidthShapeLow(int Channel, double Value)
		{
			int rtn = PInvoke.SetMarkerSearchBandwidthShapeLow(_handle, Channel, Value);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// The shape state and the bandwidth state below are independent per-channel ints, so
		/// turning on one does not set the other here.
		/// </summary>
		public int GetMarkerSearchBandwidthShapeState(int Channel, out int State)
		{
			int rtn = PInvoke.GetMarkerSearchBandwidthShapeState(_handle, Channel, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int SetMarkerSearchBandwidthShapeState(int Channel, int State)
		{
			int rtn = PInvoke.SetMarkerSearchBandwidthShapeState(_handle, Channel, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		public int GetMarkerSearchBandwidthState(int Channel, out int State)
		{
			int rtn = PInvoke.GetMarkerSearchBandwidthState(_handle, Channel, out State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
		/// <summary>
		/// This last setter follows the same forward, check and return sequence as every other
		/// method in the class.
		/// </summary>
		public int SetMarkerSearchBandwidthState(int Channel, int State)
		{
			int rtn = PInvoke.SetMarkerSearchBandwidthState(_handle, Channel, State);
			PInvoke.TestForError(_handle, rtn);
			return rtn;
		}
	}
	#pragma warning restore 1591
}
