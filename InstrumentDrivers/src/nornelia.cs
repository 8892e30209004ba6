/*
 * Wraps one native instrument-driver session handle in a managed object and exposes each driver
 * operation as an instance method. A session handle comes from one of two places: a constructor
 * that adopts an existing handle, or a constructor that opens a session through PInvoke.init from
 * a resource name and two flags. Every operation method follows the same sequence. It passes
 * _handle and its arguments to the PInvoke function of the same name, hands the returned status
 * and the handle to PInvoke.TestForError, and then returns that status unchanged. Results come
 * back through out parameters or caller-supplied StringBuilder buffers. The only shared state is
 * the handle pair _handle and instrHandle, plus the _disposed flag that a finalizer routes through
 * Dispose(false).
 */
namespace InstrumentDrivers {
	using System;
	using System.Runtime.InteropServices;
	using System.Text;
	[Serializable()]
	public partial class nornelia : IDisposable {

		/// <summary>
		/// Serialization skips this field. HandleRef keeps this wrapper reachable for the whole
		/// length of each native call, so the finalizer cannot run while the driver is still using
		/// the handle. After deserialization the field holds a default HandleRef with a zero handle
		/// until InitializeHandle rebuilds it.
		/// </summary>
		[NonSerialized()]
		private HandleRef _handle;
		/// <summary>
		/// Raw copy of the session handle, assigned only in the resource-name constructor. It is
		/// not marked NonSerialized, so it survives serialization and is the value InitializeHandle
		/// reads back into _handle.
		/// </summary>
		IntPtr instrHandle;
		
		/// <summary>
		/// Runs only when the object is collected without having been disposed. It passes false,
		/// which is the conventional flag for the finalizer path of a Dispose(bool) pattern.
		/// </summary>
		~nornelia()  {
			Dispose(false);
		}

		/// <summary>
		/// Starts as true, and each constructor clears it only as its last statement. If any
		/// earlier step of a constructor throws, the object stays marked as disposed.
		/// </summary>
		private Boolean _disposed = true;

		//constructor
		public nornelia(IntPtr Instrument_Handle) {
			// Takes the caller's handle exactly as given. No init call and no status check happen
			// here, and instrHandle is left untouched.
			this._handle = new HandleRef(this, Instrument_Handle);
			_disposed=false;
		}

		/// <summary>
		/// Opens a new session. Convert.ToUInt16 turns a Boolean into 1 for true and 0 for false.
		/// For example, I_DQuery = true with Reset_Device = false reaches init as 1 and 0.
		/// </summary>
		public nornelia(string Resource_Name, Boolean I_DQuery, Boolean Reset_Device) {
			IntPtr Instrument_Handle;
			// init writes the new session handle to the out variable and returns its status in b.
			// The handle is read only after the call.
			int b = PInvoke.init(Resource_Name, Convert.ToUInt16(I_DQuery), Convert.ToUInt16(Reset_Device), out Instrument_Handle);

			// Both handle copies are stored before the status check, so TestForError receives the
			// handle that init produced even when b reports a failure.
			instrHandle = Instrument_Handle;
			this._handle = new HandleRef(this, Instrument_Handle);
			// Whatever TestForError does with a failing status takes place before _disposed is
			// cleared on the next line.
			PInvoke.TestForError(this._handle, b);
			_disposed=false;
		}

		/// <summary>
		/// This is the value that every operation method passes to native code. It reflects
		/// whatever the constructor or InitializeHandle last placed in _handle.
		/// </summary>
		public IntPtr Handle {
			get { return _handle.Handle; }
		}

		/// <summary>
		/// Returns the copy taken from init. For an object built with the handle-adopting
		/// constructor, this can differ from Handle.
		/// </summary>
		public IntPtr InstrumentHandle {
			get { return instrHandle; }
		}

		/// <summary>
		/// Rebuilds _handle from instrHandle, which is the only handle copy that serialization
		/// keeps. Call it after deserialization, before any operation method, or the native calls
		/// receive a zero handle.
		/// </summary>
		public void InitializeHandle()
		{
			this._handle = new HandleRef(this, instrHandle);
		}

		/// <summary>
		/// Takes the most arguments of any method here. A double[] is blittable, so the marshaller
		/// pins Data and native code works on the caller's array itself rather than on a copy. The
		/// array must exist before the call, and Data and Count travel together, while Return_Count
		/// is written back by the native side.
		/// </summary>
		public int ApplicationExample(int Action, int Sparameter, int Numberof_Points, double Start_Frequency, double Stop_Frequency, double[] Data, int Count, out int Return_Count) {
			int b = 0;
			b = PInvoke.ApplicationExample(this._handle, Action, Sparameter, Numberof_Points, Start_Frequency, Stop_Frequency, Data, Count, out Return_Count);
			// Returning b after the check lets the caller still inspect the exact status code the
			// driver reported, including any non-error code that the check lets through.
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// This is the form of every command that takes only a channel. The channel number goes to
		/// native code without any range check in managed code, so the driver alone decides what
		/// counts as a valid channel.
		/// </summary>
		public int ClearAverage(int Channel)  {
			int b = 0;
			b = PInvoke.ClearAverage(this._handle, Channel);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Getters declare out parameters, and the native call assigns them through marshalling,
		/// which satisfies the C# rule that out values are assigned before return. The caller sees
		/// the value only after TestForError has run on the status.
		/// </summary>
		public int GetAverageCount(int Channel, out int Count)  {
			int b = 0;
			b = PInvoke.GetAverageCount(this._handle, Channel, out Count);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Setters pass plain values. The matching getter returns the setting the driver reports,
		/// so a Set followed by a Get round-trips through the instrument instead of through any
		/// managed cache.
		/// </summary>
		public int SetAverageCount(int Channel, int Count)  {
			int b = 0;
			b = PInvoke.SetAverageCount(this._handle, Channel, Count);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetAverageState(int Channel, out int State)  {
			int b = 0;
			b = PInvoke.GetAverageState(this._handle, Channel, out State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetAverageState(int Channel, int State)  {
			int b = 0;
			b = PInvoke.SetAverageState(this._handle, Channel, State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Read-only: this group has no setter for the sweep value.
		/// </summary>
		public int GetAverageSweep(int Channel, out int Sweep)  {
			int b = 0;
			b = PInvoke.GetAverageSweep(this._handle, Channel, out Sweep);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetAverageType(int Channel, out int Type)  {
			int b = 0;
			b = PInvoke.GetAverageType(this._handle, Channel, out Type);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetAverageType(int Channel, int Type)  {
			int b = 0;
			b = PInvoke.SetAverageType(this._handle, Channel, Type);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Command with no value. It acts on the channel's current adapter-removal settings, which
		/// the length and file methods that follow configure.
		/// </summary>
		public int PerformAdapterRemoval(int Channel)  {
			int b = 0;
			b = PInvoke.PerformAdapterRemoval(this._handle, Channel);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The length travels as a double in both directions, with no unit conversion in managed
		/// code.
		/// </summary>
		public int GetAdapterRemovalLength(int Channel, out double Length)  {
			int b = 0;
			b = PInvoke.GetAdapterRemovalLength(this._handle, Channel, out Length);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetAdapterRemovalLength(int Channel, double Length)  {
			int b = 0;
			b = PInvoke.SetAdapterRemovalLength(this._handle, Channel, Length);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// StringBuilder is marshalled as a writable buffer that native code fills. The caller must
		/// give it enough Capacity for the text before the call, because the native side receives
		/// only that buffer.
		/// </summary>
		public int GetAdapterRemovalXCal(int Channel, StringBuilder Chxfile)  {
			int b = 0;
			b = PInvoke.GetAdapterRemovalXCal(this._handle, Channel, Chxfile);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The setter takes an immutable String, which is marshalled as input only. Only the
		/// getters in this class use StringBuilder.
		/// </summary>
		public int SetAdapterRemovalXCal(int Channel, String Chxfile)  {
			int b = 0;
			b = PInvoke.SetAdapterRemovalXCal(this._handle, Channel, Chxfile);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Same buffer rule as the X getter, applied through the Y functions.
		/// </summary>
		public int GetAdapterRemovalYCal(int Channel, StringBuilder Chxfile)  {
			int b = 0;
			b = PInvoke.GetAdapterRemovalYCal(this._handle, Channel, Chxfile);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetAdapterRemovalYCal(int Channel, String Chxfile)  {
			int b = 0;
			b = PInvoke.SetAdapterRemovalYCal(this._handle, Channel, Chxfile);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The conversion function and its state are separate settings. Choosing a function through
		/// SetConversionFunction and turning it on through SetConversionState are two different
		/// calls.
		/// </summary>
		public int GetConversionFunction(int Channel, out int Conversion_Type)  {
			int b = 0;
			b = PInvoke.GetConversionFunction(this._handle, Channel, out Conversion_Type);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetConversionFunction(int Channel, int Conversion_Type)  {
			int b = 0;
			b = PInvoke.SetConversionFunction(this._handle, Channel, Conversion_Type);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetConversionState(int Channel, out int State)  {
			int b = 0;
			b = PInvoke.GetConversionState(this._handle, Channel, out State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetConversionState(int Channel, int State)  {
			int b = 0;
			b = PInvoke.SetConversionState(this._handle, Channel, State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The gain compression group is made of six Get/Set pairs that each carry one setting: the
		/// S-parameter index, the compression point, the reference kind, the reference level,
		/// self-normalization and the on/off state.
		/// </summary>
		public int GetGainCompressionParam(int Channel, out int Trace_SParam)  {
			int b = 0;
			b = PInvoke.GetGainCompressionParam(this._handle, Channel, out Trace_SParam);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetGainCompressionParam(int Channel, int Trace_SParam)  {
			int b = 0;
			b = PInvoke.SetGainCompressionParam(this._handle, Channel, Trace_SParam);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The compression point is a double, so fractional values reach the driver unchanged.
		/// </summary>
		public int GetGainCompressionPoint(int Channel, out double Gcompress)  {
			int b = 0;
			b = PInvoke.GetGainCompressionPoint(this._handle, Channel, out Gcompress);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetGainCompressionPoint(int Channel, double Gcompress)  {
			int b = 0;
			b = PInvoke.SetGainCompressionPoint(this._handle, Channel, Gcompress);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetGainCompressionReference(int Channel, out int Compress_Ref)  {
			int b = 0;
			b = PInvoke.GetGainCompressionReference(this._handle, Channel, out Compress_Ref);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetGainCompressionReference(int Channel, int Compress_Ref)  {
			int b = 0;
			b = PInvoke.SetGainCompressionReference(this._handle, Channel, Compress_Ref);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The reference level is a double that goes with the int reference kind set through
		/// SetGainCompressionReference. Which one is applied is left to the driver.
		/// </summary>
		public int GetGainCompressionReferenceValue(int Channel, out double Ref_Level)  {
			int b = 0;
			b = PInvoke.GetGainCompressionReferenceValue(this._handle, Channel, out Ref_Level);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetGainCompressionReferenceValue(int Channel, double Ref_Level)  {
			int b = 0;
			b = PInvoke.SetGainCompressionReferenceValue(this._handle, Channel, Ref_Level);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetGainCompressionSelfNormalization(int Channel, out int State)  {
			int b = 0;
			b = PInvoke.GetGainCompressionSelfNormalization(this._handle, Channel, out State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetGainCompressionSelfNormalization(int Channel, int State)  {
			int b = 0;
			b = PInvoke.SetGainCompressionSelfNormalization(this._handle, Channel, State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The state is an int flag. The meaning of each value is left to the driver.
		/// </summary>
		public int GetGainCompressionState(int Channel, out int State)  {
			int b = 0;
			b = PInvoke.GetGainCompressionState(this._handle, Channel, out State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetGainCompressionState(int Channel, int State)  {
			int b = 0;
			b = PInvoke.SetGainCompressionState(this._handle, Channel, State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The aperture is a double passed straight through in both directions.
		/// </summary>
		public int GetGroupDelayAperture(int Channel, out double Gdel_Aperture)  {
			int b = 0;
			b = PInvoke.GetGroupDelayAperture(this._handle, Channel, out Gdel_Aperture);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetGroupDelayAperture(int Channel, double Gdel_Aperture)  {
			int b = 0;
			b = PInvoke.SetGroupDelayAperture(this._handle, Channel, Gdel_Aperture);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Ports is an int whose encoding is left to the driver. The same parameter name recurs in
		/// the hybrid Perform methods below.
		/// </summary>
		public int CollectHybridThru(int Channel, int Ports)  {
			int b = 0;
			b = PInvoke.CollectHybridThru(this._handle, Channel, Ports);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Index picks which calibration file entry is read. The StringBuilder must already have
		/// enough capacity for the file name.
		/// </summary>
		public int GetHybridCalFile(int Channel, int Index, StringBuilder File_Name)  {
			int b = 0;
			b = PInvoke.GetHybridCalFile(this._handle, Channel, Index, File_Name);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Writes the file name at position Index. Pair it with GetHybridCalFile using the same
		/// Index to read the value back.
		/// </summary>
		public int SetHybridCalFile(int Channel, int Index, String File_Name)  {
			int b = 0;
			b = PInvoke.SetHybridCalFile(this._handle, Channel, Index, File_Name);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The thru list comes back as text in the caller's buffer, and SetHybridCalThrus sends it
		/// back as a String.
		/// </summary>
		public int GetHybridCalThrus(int Channel, StringBuilder Thrus)  {
			int b = 0;
			b = PInvoke.GetHybridCalThrus(this._handle, Channel, Thrus);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetHybridCalThrus(int Channel, String Thrus)  {
			int b = 0;
			b = PInvoke.SetHybridCalThrus(this._handle, Channel, Thrus);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The 2-port and 3-port variants take Ports to choose the ports involved.
		/// </summary>
		public int PerformHybridFull2CalFromFull1(int Channel, int Ports)  {
			int b = 0;
			b = PInvoke.PerformHybridFull2CalFromFull1(this._handle, Channel, Ports);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int PerformHybridFull3CalFromFull1(int Channel, int Ports)  {
			int b = 0;
			b = PInvoke.PerformHybridFull3CalFromFull1(this._handle, Channel, Ports);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The only hybrid Perform method without a Ports argument.
		/// </summary>
		public int PerformHybridFull4CalFromFull1(int Channel)  {
			int b = 0;
			b = PInvoke.PerformHybridFull4CalFromFull1(this._handle, Channel);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Builds from a 2-port base and takes Ports, unlike the 4-port variant above it.
		/// </summary>
		public int PerformHybridFull4CalFromFull2(int Channel, int Ports)  {
			int b = 0;
			b = PInvoke.PerformHybridFull4CalFromFull2(this._handle, Channel, Ports);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Reactive and resistive values are set per port, so these take both Channel and Port. The
		/// state that turns the transformation on is per channel only.
		/// </summary>
		public int GetImpedenceTransformationReactiveValue(int Channel, int Port, out double X_0)  {
			int b = 0;
			b = PInvoke.GetImpedenceTransformationReactiveValue(this._handle, Channel, Port, out X_0);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetImpedenceTransformationReactiveValue(int Channel, int Port, double X_0)  {
			int b = 0;
			b = PInvoke.SetImpedenceTransformationReactiveValue(this._handle, Channel, Port, X_0);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Read R_0 and X_0 with the same Channel and Port to get both parts of one port's setting.
		/// </summary>
		public int GetImpedenceTransformationResistiveValue(int Channel, int Port, out double R_0)  {
			int b = 0;
			b = PInvoke.GetImpedenceTransformationResistiveValue(this._handle, Channel, Port, out R_0);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetImpedenceTransformationResistiveValue(int Channel, int Port, double R_0)  {
			int b = 0;
			b = PInvoke.SetImpedenceTransformationResistiveValue(this._handle, Channel, Port, R_0);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// A channel-wide switch with no Port argument, covering every port's values together.
		/// </summary>
		public int GetImpedenceTransformationState(int Channel, out int State)  {
			int b = 0;
			b = PInvoke.GetImpedenceTransformationState(this._handle, Channel, out State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetImpedenceTransformationState(int Channel, int State)  {
			int b = 0;
			b = PInvoke.SetImpedenceTransformationState(this._handle, Channel, State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The limit group mixes display, state, segment editing, tables and results.
		/// </summary>
		public int GetLimitDisplay(int Channel, out int State)  {
			int b = 0;
			b = PInvoke.GetLimitDisplay(this._handle, Channel, out State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetLimitDisplay(int Channel, int State)  {
			int b = 0;
			b = PInvoke.SetLimitDisplay(this._handle, Channel, State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Returns the number of failing points as an int. It can be used to judge how much
		/// Capacity to give the StringBuilder passed to GetLimitFailuresTable.
		/// </summary>
		public int GetLimitFailingListNbPoint(int Channel, out int Nb_Points)  {
			int b = 0;
			b = PInvoke.GetLimitFailingListNbPoint(this._handle, Channel, out Nb_Points);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The native side writes the failures table as text into Csv. A buffer that is too small
		/// cannot receive the whole table.
		/// </summary>
		public int GetLimitFailuresTable(int Channel, StringBuilder Csv)  {
			int b = 0;
			b = PInvoke.GetLimitFailuresTable(this._handle, Channel, Csv);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Unlike the Index variant below it, this one takes no Segment number, so the target
		/// segment is chosen by the driver.
		/// </summary>
		public int DefineLimitLineHorizontalSegment(int Channel, double Y_1)  {
			int b = 0;
			b = PInvoke.DefineLimitLineHorizontalSegment(this._handle, Channel, Y_1);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Segment picks which limit segment gets the single Y_1 value.
		/// </summary>
		public int DefineLimitLineIndexHorizontalSegment(int Channel, int Segment, double Y_1)  {
			int b = 0;
			b = PInvoke.DefineLimitLineIndexHorizontalSegment(this._handle, Channel, Segment, Y_1);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Sends four Y values for one numbered segment in a single call. DefineLimitLineSegment is
		/// the same without Segment.
		/// </summary>
		public int DefineLimitLineIndexSegment(int Channel, int Segment, double Y_1, double Y_2, double Y_1sub, double Y_2sub)  {
			int b = 0;
			b = PInvoke.DefineLimitLineIndexSegment(this._handle, Channel, Segment, Y_1, Y_2, Y_1sub, Y_2sub);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetLimitLineIndexSegmentDefinition(int Channel, int Segment, StringBuilder Definition)  {
			int b = 0;
			b = PInvoke.GetLimitLineIndexSegmentDefinition(this._handle, Channel, Segment, Definition);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Pos, Start and Stop go to native code as given, with no ordering check between Start and
		/// Stop in managed code.
		/// </summary>
		public int AddLimitLineSegment(int Channel, int Pos, double Start, double Stop)  {
			int b = 0;
			b = PInvoke.AddLimitLineSegment(this._handle, Channel, Pos, Start, Stop);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int DefineLimitLineSegment(int Channel, double Y_1, double Y_2, double Y_1sub, double Y_2sub)  {
			int b = 0;
			b = PInvoke.DefineLimitLineSegment(this._handle, Channel, Y_1, Y_2, Y_1sub, Y_2sub);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The definition comes back as text in the caller's buffer.
		/// </summary>
		public int GetLimitLineSegmentDefinition(int Channel, StringBuilder Definition)  {
			int b = 0;
			b = PInvoke.GetLimitLineSegmentDefinition(this._handle, Channel, Definition);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The table is read as XML text into the buffer, and SetLimitLineTable writes it back as a
		/// String, so one call of each copies a whole table.
		/// </summary>
		public int GetLimitLineTable(int Channel, StringBuilder Xml)  {
			int b = 0;
			b = PInvoke.GetLimitLineTable(this._handle, Channel, Xml);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetLimitLineTable(int Channel, String Xml)  {
			int b = 0;
			b = PInvoke.SetLimitLineTable(this._handle, Channel, Xml);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// A separate command from SetLimitState. It takes only the channel and sends no state
		/// value.
		/// </summary>
		public int SetLimitOFF(int Channel)  {
			int b = 0;
			b = PInvoke.SetLimitOFF(this._handle, Channel);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Clears the channel's segments. GetLimitSegmentCount can confirm the result afterwards.
		/// </summary>
		public int ClearLimitSegment(int Channel)  {
			int b = 0;
			b = PInvoke.ClearLimitSegment(this._handle, Channel);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetLimitSegmentCount(int Channel, out int Nb_Segment)  {
			int b = 0;
			b = PInvoke.GetLimitSegmentCount(this._handle, Channel, out Nb_Segment);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetLimitState(int Channel, out int State)  {
			int b = 0;
			b = PInvoke.GetLimitState(this._handle, Channel, out State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetLimitState(int Channel, int State)  {
			int b = 0;
			b = PInvoke.SetLimitState(this._handle, Channel, State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The result comes back as an int code that this class does not interpret.
		/// </summary>
		public int GetLimitTestingResult(int Channel, out int Result)  {
			int b = 0;
			b = PInvoke.GetLimitTestingResult(this._handle, Channel, out Result);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The parameter named Math hides the System.Math class inside this method body, so calling
		/// a Math member here would reach the int instead.
		/// </summary>
		public int GetMathDisplay(int Channel, out int Math)  {
			int b = 0;
			b = PInvoke.GetMathDisplay(this._handle, Channel, out Math);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The same name hiding as in GetMathDisplay applies to this method's Math parameter.
		/// </summary>
		public int SetMathDisplay(int Channel, int Math)  {
			int b = 0;
			b = PInvoke.SetMathDisplay(this._handle, Channel, Math);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetMathFunction(int Channel, out int Math_Func)  {
			int b = 0;
			b = PInvoke.GetMathFunction(this._handle, Channel, out Math_Func);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetMathFunction(int Channel, int Math_Func)  {
			int b = 0;
			b = PInvoke.SetMathFunction(this._handle, Channel, Math_Func);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// One call returns two values for the operand chosen by Operand: the trace number and the
		/// data type.
		/// </summary>
		public int GetMathIntertraceDefine(int Channel, int Operand, out int Tracenumber, out int Data_Type)  {
			int b = 0;
			b = PInvoke.GetMathIntertraceDefine(this._handle, Channel, Operand, out Tracenumber, out Data_Type);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Write Tracenumber and Data_Type together for one Operand. The getter returns the same
		/// pair.
		/// </summary>
		public int SetMathIntertraceDefine(int Channel, int Operand, int Tracenumber, int Data_Type)  {
			int b = 0;
			b = PInvoke.SetMathIntertraceDefine(this._handle, Channel, Operand, Tracenumber, Data_Type);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The intertrace function, definition and state are separate calls, each with its own
		/// Get/Set pair.
		/// </summary>
		public int GetMathIntertraceFunction(int Channel, out int Math_Func)  {
			int b = 0;
			b = PInvoke.GetMathIntertraceFunction(this._handle, Channel, out Math_Func);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetMathIntertraceFunction(int Channel, int Math_Func)  {
			int b = 0;
			b = PInvoke.SetMathIntertraceFunction(this._handle, Channel, Math_Func);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetMathIntertraceState(int Channel, out int State)  {
			int b = 0;
			b = PInvoke.GetMathIntertraceState(this._handle, Channel, out State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetMathIntertraceState(int Channel, int State)  {
			int b = 0;
			b = PInvoke.SetMathIntertraceState(this._handle, Channel, State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// A channel-only command with no value passed.
		/// </summary>
		public int MemorizeActiveTrace(int Channel)  {
			int b = 0;
			b = PInvoke.MemorizeActiveTrace(this._handle, Channel);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Cal_Index picks the calibration file entry. The buffer rule for StringBuilder applies
		/// here too.
		/// </summary>
		public int GetMergeCalibration(int Channel, int Cal_Index, StringBuilder Chxfile)  {
			int b = 0;
			b = PInvoke.GetMergeCalibration(this._handle, Channel, Cal_Index, Chxfile);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Runs the merge for the channel, using the entries configured through
		/// SetMergeCalibration.
		/// </summary>
		public int PerformMergeCalibration(int Channel)  {
			int b = 0;
			b = PInvoke.PerformMergeCalibration(this._handle, Channel);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Writes the file name for the entry at Cal_Index.
		/// </summary>
		public int SetMergeCalibration(int Channel, int Cal_Index, String Chxfile)  {
			int b = 0;
			b = PInvoke.SetMergeCalibration(this._handle, Channel, Cal_Index, Chxfile);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The NXN IF path settings are all per channel: de-embedding state, direction, and the S2P
		/// file names.
		/// </summary>
		public int GetNXNDeviceIFPathDeembedding(int Channel, out int State)  {
			int b = 0;
			b = PInvoke.GetNXNDeviceIFPathDeembedding(this._handle, Channel, out State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetNXNDeviceIFPathDeembedding(int Channel, int State)  {
			int b = 0;
			b = PInvoke.SetNXNDeviceIFPathDeembedding(this._handle, Channel, State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetNXNDeviceIFPathDirection(int Channel, out int Direction)  {
			int b = 0;
			b = PInvoke.GetNXNDeviceIFPathDirection(this._handle, Channel, out Direction);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetNXNDeviceIFPathDirection(int Channel, int Direction)  {
			int b = 0;
			b = PInvoke.SetNXNDeviceIFPathDirection(this._handle, Channel, Direction);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Reads the modified S2P file name into the caller's buffer.
		/// SaveNXNDeviceIFPathModifiedS2P below takes only the channel.
		/// </summary>
		public int GetNXNDeviceIFPathModifiedS2P(int Channel, StringBuilder File_Name)  {
			int b = 0;
			b = PInvoke.GetNXNDeviceIFPathModifiedS2P(this._handle, Channel, File_Name);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Takes no file name. It acts on the channel's current settings.
		/// </summary>
		public int SaveNXNDeviceIFPathModifiedS2P(int Channel)  {
			int b = 0;
			b = PInvoke.SaveNXNDeviceIFPathModifiedS2P(this._handle, Channel);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetNXNDeviceIFPathModifiedS2P(int Channel, String File_Name)  {
			int b = 0;
			b = PInvoke.SetNXNDeviceIFPathModifiedS2P(this._handle, Channel, File_Name);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Reads the plain S2P file name, as opposed to the modified one above.
		/// </summary>
		public int GetNXNDeviceIFPathS2P(int Channel, StringBuilder File_Name)  {
			int b = 0;
			b = PInvoke.GetNXNDeviceIFPathS2P(this._handle, Channel, File_Name);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetNXNDeviceIFPathS2P(int Channel, String File_Name)  {
			int b = 0;
			b = PInvoke.SetNXNDeviceIFPathS2P(this._handle, Channel, File_Name);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Device picks which NXN device's length is read. The same index is used by the S2P and
		/// Solve methods.
		/// </summary>
		public int GetNXNDeviceLength(int Channel, int Device, out double Length)  {
			int b = 0;
			b = PInvoke.GetNXNDeviceLength(this._handle, Channel, Device, out Length);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetNXNDeviceLength(int Channel, int Device, double Length)  {
			int b = 0;
			b = PInvoke.SetNXNDeviceLength(this._handle, Channel, Device, Length);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Reads into the buffer the S2P file name for one device.
		/// </summary>
		public int GetNXNDeviceS2P(int Channel, int Device, StringBuilder File_Name)  {
			int b = 0;
			b = PInvoke.GetNXNDeviceS2P(this._handle, Channel, Device, File_Name);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetNXNDeviceS2P(int Channel, int Device, String File_Name)  {
			int b = 0;
			b = PInvoke.SetNXNDeviceS2P(this._handle, Channel, Device, File_Name);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Takes Channel and Device and sends no other value.
		/// </summary>
		public int SolveNXNDevice(int Channel, int Device)  {
			int b = 0;
			b = PInvoke.SolveNXNDevice(this._handle, Channel, Device);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Network picks which network is deleted, while Add and Clear take only the channel.
		/// GetEmbDeembNetworkCount reports how many networks there are after each change.
		/// </summary>
		public int DeleteEmbDeembNetwork(int Channel, int Network)  {
			int b = 0;
			b = PInvoke.DeleteEmbDeembNetwork(this._handle, Channel, Network);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// Adds a network with no settings passed in. Its properties are written afterwards through
		/// the active-network setters below.
		/// </summary>
		public int AddEmbDeembNetwork(int Channel)  {
			int b = 0;
			b = PInvoke.AddEmbDeembNetwork(this._handle, Channel);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int ClearEmbDeembNetwork(int Channel)  {
			int b = 0;
			b = PInvoke.ClearEmbDeembNetwork(this._handle, Channel);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetEmbDeembNetworkCount(int Channel, out int Count)  {
			int b = 0;
			b = PInvoke.GetEmbDeembNetworkCount(this._handle, Channel, out Count);
			PInvoke.TestForError(this._handle, b);
			return b;
		}


		/// <summary>
		/// A per-channel state flag, separate from adding or removing networks.
		/// </summary>
		public int GetEmbDeembNetworkState(int Channel, out int State)  {
			int b = 0;
			b = PInvoke.GetEmbDeembNetworkState(this._handle, Channel, out State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetEmbDeembNetworkState(int Channel, int State)  {
			int b = 0;
			b = PInvoke.SetEmbDeembNetworkState(this._handle, Channel, State);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// None of the active-network property methods takes a network index. They act on whichever
		/// network the driver treats as active.
		/// </summary>
		public int GetEmbDeembActiveNetworkCapacitance(int Channel, out double Capacitance)  {
			int b = 0;
			b = PInvoke.GetEmbDeembActiveNetworkCapacitance(this._handle, Channel, out Capacitance);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetEmbDeembActiveNetworkCapacitance(int Channel, double Capacitance)  {
			int b = 0;
			b = PInvoke.SetEmbDeembActiveNetworkCapacitance(this._handle, Channel, Capacitance);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The dielectric value has three variants: plain, even-mode and odd-mode. Each has its own
		/// Get/Set pair and passes a double straight through.
		/// </summary>
		public int GetEmbDeembActiveNetworkDielectric(int Channel, out double Dielectric)  {
			int b = 0;
			b = PInvoke.GetEmbDeembActiveNetworkDielectric(this._handle, Channel, out Dielectric);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetEmbDeembActiveNetworkDielectric(int Channel, double Dielectric)  {
			int b = 0;
			b = PInvoke.SetEmbDeembActiveNetworkDielectric(this._handle, Channel, Dielectric);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetEmbDeembActiveNetworkDielectricEven(int Channel, out double Dielectric)  {
			int b = 0;
			b = PInvoke.GetEmbDeembActiveNetworkDielectricEven(this._handle, Channel, out Dielectric);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetEmbDeembActiveNetworkDielectricEven(int Channel, double Dielectric)  {
			int b = 0;
			b = PInvoke.SetEmbDeembActiveNetworkDielectricEven(this._handle, Channel, Dielectric);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetEmbDeembActiveNetworkDielectricOdd(int Channel, out double Dielectric)  {
			int b = 0;
			b = PInvoke.GetEmbDeembActiveNetworkDielectricOdd(this._handle, Channel, out Dielectric);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetEmbDeembActiveNetworkDielectricOdd(int Channel, double Dielectric)  {
			int b = 0;
			b = PInvoke.SetEmbDeembActiveNetworkDielectricOdd(this._handle, Channel, Dielectric);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The frequency is a double passed without conversion.
		/// </summary>
		public int GetEmbDeembActiveNetworkFrequency(int Channel, out double Frequency)  {
			int b = 0;
			b = PInvoke.GetEmbDeembActiveNetworkFrequency(this._handle, Channel, out Frequency);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetEmbDeembActiveNetworkFrequency(int Channel, double Frequency)  {
			int b = 0;
			b = PInvoke.SetEmbDeembActiveNetworkFrequency(this._handle, Channel, Frequency);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The impedance also has plain, even-mode and odd-mode variants, following the same
		/// pattern as the dielectric values.
		/// </summary>
		public int GetEmbDeembActiveNetworkImpedance(int Channel, out double Z_0)  {
			int b = 0;
			b = PInvoke.GetEmbDeembActiveNetworkImpedance(this._handle, Channel, out Z_0);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetEmbDeembActiveNetworkImpedance(int Channel, double Z_0)  {
			int b = 0;
			b = PInvoke.SetEmbDeembActiveNetworkImpedance(this._handle, Channel, Z_0);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetEmbDeembActiveNetworkImpedanceEven(int Channel, out double Z_0)  {
			int b = 0;
			b = PInvoke.GetEmbDeembActiveNetworkImpedanceEven(this._handle, Channel, out Z_0);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetEmbDeembActiveNetworkImpedanceEven(int Channel, double Z_0)  {
			int b = 0;
			b = PInvoke.SetEmbDeembActiveNetworkImpedanceEven(this._handle, Channel, Z_0);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int GetEmbDeembActiveNetworkImpedanceOdd(int Channel, out double Z_0)  {
			int b = 0;
			b = PInvoke.GetEmbDeembActiveNetworkImpedanceOdd(this._handle, Channel, out Z_0);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		public int SetEmbDeembActiveNetworkImpedanceOdd(int Channel, double Z_0)  {
			int b = 0;
			b = PInvoke.SetEmbDeembActiveNetworkImpedanceOdd(this._handle, Channel, Z_0);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The out parameter named Impedance is passed straight through from the inductance
		/// function.
		/// </summary>
		public int GetEmbDeembActiveNetworkInductance(int Channel, out double Impedance)  {
			int b = 0;
			b = PInvoke.GetEmbDeembActiveNetworkInductance(this._handle, Channel, out Impedance);
			PInvoke.TestForError(this._handle, b);
			return b;
		}

		/// <summary>
		/// The last setter, with the same order as every other method here: native call, then
		/// TestForError, then return of the raw status.
		/// </summary>
		public int SetEmbDeembActiveNetworkInductance(int Channel, double Impedance)  {
			int b = 0;
			b = PInvoke.SetEmbDeembActiveNetworkInductance(this._handle, Channel, Impedance);
			PInvoke.TestForError(this._handle, b);
			return b;
		}


	}
}
