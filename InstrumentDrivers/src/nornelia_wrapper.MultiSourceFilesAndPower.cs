/*
 * Exposes instrument settings as thin instance methods over native entry points on PInvoke:
 * multi-source frequency terms, band-module states and delays, file and directory operations, port
 * power and attenuation, flat-power and power-linearity corrections, and power sweeps. Every
 * method follows the same path. It forwards its arguments, led by the shared _handle, to the
 * PInvoke function of the same name, passes the returned int status to PInvoke.TestForError with
 * _handle, and then returns that same status. The wrapper keeps no state beyond _handle, so each
 * Get or Set is its own round trip and nothing is cached between calls.
 */
using System;

namespace InstrumentDrivers
{
  public partial class nornelia : System.IDisposable
  {
    /// <summary>
    /// The Internal family is keyed by three values: Channel, Source_Band and Source. The Receiver
    /// and ReceiverSource families further down drop Source and are keyed by Channel and
    /// Source_Band only. State is passed through as an int exactly as given.
    /// </summary>
    public int SetSelMultiSOurceLastDefinedInternalCWState(int Channel, int Source_Band, int Source, int State)
    {
      // _handle comes first, followed by the caller's arguments in their declared order; the same
      // ordering holds for every native call in this class.
      int _result = PInvoke.SetSelMultiSOurceLastDefinedInternalCWState(_handle, Channel, Source_Band, Source, State);
      // The status reaches PInvoke.TestForError before the return statement, so anything that
      // check does with a failing status happens before the caller receives the value.
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Divisor is an out parameter written by the native call. Its value is only meaningful
    /// together with the returned status that has just gone through the error check.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedInternalDivisor(int Channel, int Source_Band, int Source, out int Divisor)
    {
      // The out argument is handed straight to the native function, so the wrapper never assigns
      // Divisor itself.
      int _result = PInvoke.GetSelMultiSOurceLastDefinedInternalDivisor(_handle, Channel, Source_Band, Source, out Divisor);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Divisor, Multiplier and Offset are three separate terms, each with its own Get/Set pair.
    /// Changing two of them for one source therefore takes two native calls and two status checks,
    /// and the second call runs even if nothing inspects the first status.
    /// </summary>
    public int SetSelMultiSOurceLastDefinedInternalDivisor(int Channel, int Source_Band, int Source, int Divisor)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedInternalDivisor(_handle, Channel, Source_Band, Source, Divisor);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Offset is a double, while Divisor and Multiplier are ints. Each is forwarded with its
    /// declared type and no conversion or rounding happens here.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedInternalFrequencyOffset(int Channel, int Source_Band, int Source, out double Offset)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedInternalFrequencyOffset(_handle, Channel, Source_Band, Source, out Offset);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The Offset value is passed as given; no unit scaling is applied in the wrapper.
    /// </summary>
    public int SetSelMultiSOurceLastDefinedInternalFrequencyOffset(int Channel, int Source_Band, int Source, double Offset)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedInternalFrequencyOffset(_handle, Channel, Source_Band, Source, Offset);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Mirrors the divisor getter, but for the multiplier term of the same Channel, Source_Band and
    /// Source triple.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedInternalMultiplier(int Channel, int Source_Band, int Source, out int Multiplier)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedInternalMultiplier(_handle, Channel, Source_Band, Source, out Multiplier);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// A Set followed by the matching Get makes two independent native calls, because the wrapper
    /// keeps no copy of the written value.
    /// </summary>
    public int SetSelMultiSOurceLastDefinedInternalMultiplier(int Channel, int Source_Band, int Source, int Multiplier)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedInternalMultiplier(_handle, Channel, Source_Band, Source, Multiplier);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The Receiver family has the same CW state, divisor, multiplier and offset settings as the
    /// Internal family, but it is selected by Channel and Source_Band alone.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedReceiverCWState(int Channel, int Source_Band, out int State)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedReceiverCWState(_handle, Channel, Source_Band, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// State goes through as an int with no mapping, so the caller supplies the exact value the
    /// native function expects.
    /// </summary>
    public int SetSelMultiSOurceLastDefinedReceiverCWState(int Channel, int Source_Band, int State)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedReceiverCWState(_handle, Channel, Source_Band, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Returns the receiver divisor through an out int that the native call fills.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedReceiverDivisor(int Channel, int Source_Band, out int Divisor)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedReceiverDivisor(_handle, Channel, Source_Band, out Divisor);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Each Receiver setter is a single native call that writes one term. Nothing here couples a
    /// divisor change to the multiplier or the offset.
    /// </summary>
    public int SetSelMultiSOurceLastDefinedReceiverDivisor(int Channel, int Source_Band, int Divisor)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedReceiverDivisor(_handle, Channel, Source_Band, Divisor);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The receiver offset is a double, like the internal one, and it is returned through the out
    /// parameter.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedReceiverFrequencyOffset(int Channel, int Source_Band, out double Offset)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedReceiverFrequencyOffset(_handle, Channel, Source_Band, out Offset);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetSelMultiSOurceLastDefinedReceiverFrequencyOffset(int Channel, int Source_Band, double Offset)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedReceiverFrequencyOffset(_handle, Channel, Source_Band, Offset);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Reads the receiver multiplier for the given Channel and Source_Band pair.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedReceiverMultiplier(int Channel, int Source_Band, out int Multiplier)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedReceiverMultiplier(_handle, Channel, Source_Band, out Multiplier);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetSelMultiSOurceLastDefinedReceiverMultiplier(int Channel, int Source_Band, int Multiplier)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedReceiverMultiplier(_handle, Channel, Source_Band, Multiplier);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// ReceiverSource uses the same Channel and Source_Band keys as Receiver but calls its own
    /// distinct native entry points. The two families are read and written independently.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedReceiverSourceCWState(int Channel, int Source_Band, out int State)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedReceiverSourceCWState(_handle, Channel, Source_Band, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetSelMultiSOurceLastDefinedReceiverSourceCWState(int Channel, int Source_Band, int State)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedReceiverSourceCWState(_handle, Channel, Source_Band, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Returns the ReceiverSource divisor through an out int; the wrapper does not inspect or
    /// change it.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedReceiverSourceDivisor(int Channel, int Source_Band, out int Divisor)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedReceiverSourceDivisor(_handle, Channel, Source_Band, out Divisor);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetSelMultiSOurceLastDefinedReceiverSourceDivisor(int Channel, int Source_Band, int Divisor)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedReceiverSourceDivisor(_handle, Channel, Source_Band, Divisor);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The ReceiverSource offset is read as a double and comes back unchanged from the native call.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedReceiverSourceFrequencyOffset(int Channel, int Source_Band, out double Offset)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedReceiverSourceFrequencyOffset(_handle, Channel, Source_Band, out Offset);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetSelMultiSOurceLastDefinedReceiverSourceFrequencyOffset(int Channel, int Source_Band, double Offset)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedReceiverSourceFrequencyOffset(_handle, Channel, Source_Band, Offset);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Mirrors the Receiver multiplier getter, using the ReceiverSource entry point.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedReceiverSourceMultiplier(int Channel, int Source_Band, out int Multiplier)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedReceiverSourceMultiplier(_handle, Channel, Source_Band, out Multiplier);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetSelMultiSOurceLastDefinedReceiverSourceMultiplier(int Channel, int Source_Band, int Multiplier)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedReceiverSourceMultiplier(_handle, Channel, Source_Band, Multiplier);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Start and stop frequencies are doubles keyed by Channel and Source_Band. They are read and
    /// written by separate calls, and nothing here compares one with the other.
    /// </summary>
    public int GetSelMultiSOurceLastDefinedStartFrequency(int Channel, int Source_Band, out double Frequency)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedStartFrequency(_handle, Channel, Source_Band, out Frequency);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Writes only the start value. Setting a start above the current stop is not checked in the
    /// wrapper, so any result comes back through the status.
    /// </summary>
    public int SetSelMultiSOurceLastDefinedStartFrequency(int Channel, int Source_Band, double Frequency)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedStartFrequency(_handle, Channel, Source_Band, Frequency);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int GetSelMultiSOurceLastDefinedStopFrequency(int Channel, int Source_Band, out double Frequency)
    {
      int _result = PInvoke.GetSelMultiSOurceLastDefinedStopFrequency(_handle, Channel, Source_Band, out Frequency);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Writes only the stop value, as a separate native call from the start setter.
    /// </summary>
    public int SetSelMultiSOurceLastDefinedStopFrequency(int Channel, int Source_Band, double Frequency)
    {
      int _result = PInvoke.SetSelMultiSOurceLastDefinedStopFrequency(_handle, Channel, Source_Band, Frequency);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The BBModule band calls select a band explicitly with Source_Band. The CurrentBand variants
    /// below take only Channel and do not name a band.
    /// </summary>
    public int GetBBModuleBandLeveling(int Channel, int Source_Band, out int Type)
    {
      int _result = PInvoke.GetBBModuleBandLeveling(_handle, Channel, Source_Band, out Type);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Type is forwarded as an int with no mapping in the wrapper.
    /// </summary>
    public int SetBBModuleBandLeveling(int Channel, int Source_Band, int Type)
    {
      int _result = PInvoke.SetBBModuleBandLeveling(_handle, Channel, Source_Band, Type);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The receiver state and the source state of a band are separate settings, each with its own
    /// Get/Set pair.
    /// </summary>
    public int GetBBModuleBandReceiverState(int Channel, int Source_Band, out int State)
    {
      int _result = PInvoke.GetBBModuleBandReceiverState(_handle, Channel, Source_Band, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetBBModuleBandReceiverState(int Channel, int Source_Band, int State)
    {
      int _result = PInvoke.SetBBModuleBandReceiverState(_handle, Channel, Source_Band, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int GetBBModuleBandSourceState(int Channel, int Source_Band, out int State)
    {
      int _result = PInvoke.GetBBModuleBandSourceState(_handle, Channel, Source_Band, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetBBModuleBandSourceState(int Channel, int Source_Band, int State)
    {
      int _result = PInvoke.SetBBModuleBandSourceState(_handle, Channel, Source_Band, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The start-delay on/off state and the delay time are separate settings. Setting a time here
    /// does not change the state, and the reverse is also true.
    /// </summary>
    public int GetBBModuleBandStartDelayState(int Channel, int Source_Band, out int State)
    {
      int _result = PInvoke.GetBBModuleBandStartDelayState(_handle, Channel, Source_Band, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetBBModuleBandStartDelayState(int Channel, int Source_Band, int State)
    {
      int _result = PInvoke.SetBBModuleBandStartDelayState(_handle, Channel, Source_Band, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Time is a double and is returned unchanged through the out parameter.
    /// </summary>
    public int GetBBModuleBandStartDelayTime(int Channel, int Source_Band, out double Time)
    {
      int _result = PInvoke.GetBBModuleBandStartDelayTime(_handle, Channel, Source_Band, out Time);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Writes the delay time for the named band only.
    /// </summary>
    public int SetBBModuleBandStartDelayTime(int Channel, int Source_Band, double Time)
    {
      int _result = PInvoke.SetBBModuleBandStartDelayTime(_handle, Channel, Source_Band, Time);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The CurrentBand group has the same five settings as the band-specific group: leveling,
    /// receiver state, source state, delay state and delay time. Channel is the only selector.
    /// </summary>
    public int GetBBModuleCurrentBandLeveling(int Channel, out int Type)
    {
      int _result = PInvoke.GetBBModuleCurrentBandLeveling(_handle, Channel, out Type);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Type is forwarded unchanged, in the same way as the band-specific leveling setter.
    /// </summary>
    public int SetBBModuleCurrentBandLeveling(int Channel, int Type)
    {
      int _result = PInvoke.SetBBModuleCurrentBandLeveling(_handle, Channel, Type);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int GetBBModuleCurrentBandReceiverState(int Channel, out int State)
    {
      int _result = PInvoke.GetBBModuleCurrentBandReceiverState(_handle, Channel, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Writes the receiver state without naming a band, so the caller cannot choose a band through
    /// this call.
    /// </summary>
    public int SetBBModuleCurrentBandReceiverState(int Channel, int State)
    {
      int _result = PInvoke.SetBBModuleCurrentBandReceiverState(_handle, Channel, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int GetBBModuleCurrentBandSourceState(int Channel, out int State)
    {
      int _result = PInvoke.GetBBModuleCurrentBandSourceState(_handle, Channel, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetBBModuleCurrentBandSourceState(int Channel, int State)
    {
      int _result = PInvoke.SetBBModuleCurrentBandSourceState(_handle, Channel, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Reads the start-delay state for the current band of Channel.
    /// </summary>
    public int GetBBModuleCurrentBandStartDelayState(int Channel, out int State)
    {
      int _result = PInvoke.GetBBModuleCurrentBandStartDelayState(_handle, Channel, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetBBModuleCurrentBandStartDelayState(int Channel, int State)
    {
      int _result = PInvoke.SetBBModuleCurrentBandStartDelayState(_handle, Channel, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int GetBBModuleCurrentBandStartDelayTime(int Channel, out double Time)
    {
      int _result = PInvoke.GetBBModuleCurrentBandStartDelayTime(_handle, Channel, out Time);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Writes the delay time for the current band; the value is forwarded as a double.
    /// </summary>
    public int SetBBModuleCurrentBandStartDelayTime(int Channel, double Time)
    {
      int _result = PInvoke.SetBBModuleCurrentBandStartDelayTime(_handle, Channel, Time);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The file operations take file names as strings and pass them to the native call unchanged.
    /// The wrapper does no path joining, trimming or existence check.
    /// </summary>
    public int LoadCalKitFile(string Source_FName)
    {
      int _result = PInvoke.LoadCalKitFile(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Data is a caller-owned StringBuilder that the native call fills in place, Count is forwarded
    /// unchanged beside it, and Return_Count is an out int written by the native call.
    /// </summary>
    public int GetCatalog(string Path, System.Text.StringBuilder Data, int Count, out int Return_Count)
    {
      int _result = PInvoke.GetCatalog(_handle, Path, Data, Count, out Return_Count);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The argument order is source name, then destination name, the same order the native function
    /// receives.
    /// </summary>
    public int CopyFile(string Source_FName, string Dest_FName)
    {
      int _result = PInvoke.CopyFile(_handle, Source_FName, Dest_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Receives a directory name in a parameter named Source_FName, which is passed through as it
    /// stands.
    /// </summary>
    public int CreateDir(string Source_FName)
    {
      int _result = PInvoke.CreateDir(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int LoadDataFile(string Source_FName)
    {
      int _result = PInvoke.LoadDataFile(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Load and Store of data files are separate native calls. Storing and then loading the same
    /// name takes two round trips.
    /// </summary>
    public int StoreDataFile(string Source_FName)
    {
      int _result = PInvoke.StoreDataFile(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Deleting a directory and deleting a file use separate entry points, so the caller picks the
    /// one that matches the target.
    /// </summary>
    public int DeleteDir(string Source_FName)
    {
      int _result = PInvoke.DeleteDir(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int DeleteFile(string Source_FName)
    {
      int _result = PInvoke.DeleteFile(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The display image is written to the name in F_Name; no extension or folder is added here.
    /// </summary>
    public int SaveDisplayToDisk(string F_Name)
    {
      int _result = PInvoke.SaveDisplayToDisk(_handle, F_Name);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// LoadFlatCoeff takes only a file name, while StoreFlatCoeff below also takes a Port. The two
    /// calls are not symmetric.
    /// </summary>
    public int LoadFlatCoeff(string Source_FName)
    {
      int _result = PInvoke.LoadFlatCoeff(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Port comes before the file name, matching the native argument order.
    /// </summary>
    public int StoreFlatCoeff(int Port, string Source_FName)
    {
      int _result = PInvoke.StoreFlatCoeff(_handle, Port, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The frequency-based and indexed segment sweep tables have separate Load and Store pairs with
    /// separate entry points.
    /// </summary>
    public int LoadFreqBasedSegmentSweepTable(string Source_FName)
    {
      int _result = PInvoke.LoadFreqBasedSegmentSweepTable(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int StoreFreqBasedSegmentSweepTable(string F_Name)
    {
      int _result = PInvoke.StoreFreqBasedSegmentSweepTable(_handle, F_Name);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int LoadIndexedSegmentSweepTable(string Source_FName)
    {
      int _result = PInvoke.LoadIndexedSegmentSweepTable(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int StoreIndexedSegmentSweepTable(string F_Name)
    {
      int _result = PInvoke.StoreIndexedSegmentSweepTable(_handle, F_Name);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The limit table is loaded from Source_FName and stored to F_Name; both names are forwarded
    /// as given.
    /// </summary>
    public int LoadLimitTable(string Source_FName)
    {
      int _result = PInvoke.LoadLimitTable(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int StoreLimitTable(string F_Name)
    {
      int _result = PInvoke.StoreLimitTable(_handle, F_Name);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The two M4P store calls differ only in which native function is called; each takes just a
    /// file name.
    /// </summary>
    public int StoreM4P1DData(string F_Name)
    {
      int _result = PInvoke.StoreM4P1DData(_handle, F_Name);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int StoreM4P2DData(string F_Name)
    {
      int _result = PInvoke.StoreM4P2DData(_handle, F_Name);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// As with the flat coefficients, the linearity coefficients load by name only and store by
    /// Port plus name.
    /// </summary>
    public int LoadPwrSweepLinearityCoeff(string Source_FName)
    {
      int _result = PInvoke.LoadPwrSweepLinearityCoeff(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int StorePwrSweepLinearityCoeff(int Port, string F_Name)
    {
      int _result = PInvoke.StorePwrSweepLinearityCoeff(_handle, Port, F_Name);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Uses the same buffer pattern as GetCatalog: a StringBuilder filled in place, a forwarded
    /// Count, and a Return_Count written by the native call.
    /// </summary>
    public int SendDiskFileToGPIB(string F_Name, System.Text.StringBuilder Data, int Count, out int Return_Count)
    {
      int _result = PInvoke.SendDiskFileToGPIB(_handle, F_Name, Data, Count, out Return_Count);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int LoadTraceData(string Source_FName)
    {
      int _result = PInvoke.LoadTraceData(_handle, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int StoreTraceData(string F_Name)
    {
      int _result = PInvoke.StoreTraceData(_handle, F_Name);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The three int arguments and the file name are forwarded in declared order, with no checking
    /// of combinations here.
    /// </summary>
    public int WriteCalKit(int Line_Type, int Cal_Mode, int Connectors, string Source_FName)
    {
      int _result = PInvoke.WriteCalKit(_handle, Line_Type, Cal_Mode, Connectors, Source_FName);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Count is passed separately and is not derived from Data.Length, so the caller supplies both
    /// values and the wrapper forwards them as given.
    /// </summary>
    public int WriteGPIBDataToDiskFile(string F_Name, string Data, int Count)
    {
      int _result = PInvoke.WriteGPIBDataToDiskFile(_handle, F_Name, Data, Count);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Port coupling is keyed by Channel alone. Most of the power calls that follow take both
    /// Channel and Port.
    /// </summary>
    public int GetPortCoupling(int Channel, out int State)
    {
      int _result = PInvoke.GetPortCoupling(_handle, Channel, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPortCoupling(int Channel, int State)
    {
      int _result = PInvoke.SetPortCoupling(_handle, Channel, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Power is a double per Channel and Port and is returned unchanged through the out parameter.
    /// </summary>
    public int GetPowerLevel(int Channel, int Port, out double Power)
    {
      int _result = PInvoke.GetPowerLevel(_handle, Channel, Port, out Power);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerLevel(int Channel, int Port, double Power)
    {
      int _result = PInvoke.SetPowerLevel(_handle, Channel, Port, Power);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Port attenuation, reference attenuation and test attenuation are three distinct settings,
    /// each with its own Get/Set pair and native entry point.
    /// </summary>
    public int GetPortAttenuation(int Channel, int Port, out double Atten)
    {
      int _result = PInvoke.GetPortAttenuation(_handle, Channel, Port, out Atten);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPortAttenuation(int Channel, int Port, double Atten)
    {
      int _result = PInvoke.SetPortAttenuation(_handle, Channel, Port, Atten);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Reads the reference attenuation for the Channel and Port pair as a double.
    /// </summary>
    public int GetPowerReferenceAttenuation(int Channel, int Port, out double Atten)
    {
      int _result = PInvoke.GetPowerReferenceAttenuation(_handle, Channel, Port, out Atten);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerReferenceAttenuation(int Channel, int Port, double Atten)
    {
      int _result = PInvoke.SetPowerReferenceAttenuation(_handle, Channel, Port, Atten);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Reads the test attenuation through a separate entry point from the reference attenuation.
    /// </summary>
    public int GetPowerTestAttenuation(int Channel, int Port, out double Atten)
    {
      int _result = PInvoke.GetPowerTestAttenuation(_handle, Channel, Port, out Atten);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerTestAttenuation(int Channel, int Port, double Atten)
    {
      int _result = PInvoke.SetPowerTestAttenuation(_handle, Channel, Port, Atten);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Two values come back from this call. The return value is the call status that has passed
    /// through TestForError, and Status is a separate out int written by the native call, so a
    /// caller may need to check both.
    /// </summary>
    public int PerformFlatPower(int Channel, int Port, out int Status)
    {
      int _result = PInvoke.PerformFlatPower(_handle, Channel, Port, out Status);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Xml is a caller-owned StringBuilder filled in place. Its text can be passed back through
    /// SetFlatPowerData, which takes a string.
    /// </summary>
    public int GetFlatPowerData(int Channel, int Port, System.Text.StringBuilder Xml)
    {
      int _result = PInvoke.GetFlatPowerData(_handle, Channel, Port, Xml);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Xml is forwarded as a string unchanged, with no parsing or checking in the wrapper.
    /// </summary>
    public int SetFlatPowerData(int Channel, int Port, string Xml)
    {
      int _result = PInvoke.SetFlatPowerData(_handle, Channel, Port, Xml);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The flat-power on/off state is separate from the stored data and the target; setting it does
    /// not run PerformFlatPower.
    /// </summary>
    public int GetFlatPowerState(int Channel, int Port, out int State)
    {
      int _result = PInvoke.GetFlatPowerState(_handle, Channel, Port, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetFlatPowerState(int Channel, int Port, int State)
    {
      int _result = PInvoke.SetFlatPowerState(_handle, Channel, Port, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Target is a double per Channel and Port.
    /// </summary>
    public int GetFlatPowerTarget(int Channel, int Port, out double Target)
    {
      int _result = PInvoke.GetFlatPowerTarget(_handle, Channel, Port, out Target);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetFlatPowerTarget(int Channel, int Port, double Target)
    {
      int _result = PInvoke.SetFlatPowerTarget(_handle, Channel, Port, Target);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Follows the same pattern as PerformFlatPower: the int return is the call status and the out
    /// Status is a separate result from the native side.
    /// </summary>
    public int PerformPowerLinearity(int Channel, int Port, out int Status)
    {
      int _result = PInvoke.PerformPowerLinearity(_handle, Channel, Port, out Status);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The linearity data uses the same pattern as the flat-power data: a StringBuilder to read and
    /// a string to write back.
    /// </summary>
    public int GetPowerLinearityData(int Channel, int Port, System.Text.StringBuilder Xml)
    {
      int _result = PInvoke.GetPowerLinearityData(_handle, Channel, Port, Xml);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerLinearityData(int Channel, int Port, string Xml)
    {
      int _result = PInvoke.SetPowerLinearityData(_handle, Channel, Port, Xml);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The start value is carried in a parameter named Target and is forwarded as a double.
    /// </summary>
    public int GetPowerLinearityStart(int Channel, int Port, out double Target)
    {
      int _result = PInvoke.GetPowerLinearityStart(_handle, Channel, Port, out Target);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerLinearityStart(int Channel, int Port, double Target)
    {
      int _result = PInvoke.SetPowerLinearityStart(_handle, Channel, Port, Target);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The linearity on/off state is read and written separately from the start value and the
    /// stored data.
    /// </summary>
    public int GetPowerLinearityState(int Channel, int Port, out int State)
    {
      int _result = PInvoke.GetPowerLinearityState(_handle, Channel, Port, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerLinearityState(int Channel, int Port, int State)
    {
      int _result = PInvoke.SetPowerLinearityState(_handle, Channel, Port, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Returns the stop value through an out double named Target, matching the start getter.
    /// </summary>
    public int GetPowerLinearityStop(int Channel, int Port, out double Target)
    {
      int _result = PInvoke.GetPowerLinearityStop(_handle, Channel, Port, out Target);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Slope is set per Channel and Port, but the slope on/off state below takes Channel only, so
    /// one state value governs all ports of a channel.
    /// </summary>
    public int GetPowerSlope(int Channel, int Port, out double Slope)
    {
      int _result = PInvoke.GetPowerSlope(_handle, Channel, Port, out Slope);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerSlope(int Channel, int Port, double Slope)
    {
      int _result = PInvoke.SetPowerSlope(_handle, Channel, Port, Slope);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int GetPowerSlopeState(int Channel, out int State)
    {
      int _result = PInvoke.GetPowerSlopeState(_handle, Channel, out State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerSlopeState(int Channel, int State)
    {
      int _result = PInvoke.SetPowerSlopeState(_handle, Channel, State);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The effective start and stop powers are read through their own entry points, separate from
    /// the power-sweep start and stop settings below.
    /// </summary>
    public int GetEffectiveStartPower(int Channel, int Port, out double Effective)
    {
      int _result = PInvoke.GetEffectiveStartPower(_handle, Channel, Port, out Effective);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int GetEffectiveStopPower(int Channel, int Port, out double Effective)
    {
      int _result = PInvoke.GetEffectiveStopPower(_handle, Channel, Port, out Effective);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The sweep offset is a double per Channel and Port, separate from the frequency offsets
    /// above.
    /// </summary>
    public int GetPowerSweepOffset(int Channel, int Port, out double Offset)
    {
      int _result = PInvoke.GetPowerSweepOffset(_handle, Channel, Port, out Offset);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerSweepOffset(int Channel, int Port, double Offset)
    {
      int _result = PInvoke.SetPowerSweepOffset(_handle, Channel, Port, Offset);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Points is an int and is forwarded unchanged; the wrapper does not relate it to the start,
    /// stop or step values.
    /// </summary>
    public int GetPowerSweepPoints(int Channel, int Port, out int Points)
    {
      int _result = PInvoke.GetPowerSweepPoints(_handle, Channel, Port, out Points);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerSweepPoints(int Channel, int Port, int Points)
    {
      int _result = PInvoke.SetPowerSweepPoints(_handle, Channel, Port, Points);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int GetPowerSweepStart(int Channel, int Port, out double Power)
    {
      int _result = PInvoke.GetPowerSweepStart(_handle, Channel, Port, out Power);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Sweep start and stop are written by separate calls, and nothing here checks their order
    /// against each other.
    /// </summary>
    public int SetPowerSweepStart(int Channel, int Port, double Power)
    {
      int _result = PInvoke.SetPowerSweepStart(_handle, Channel, Port, Power);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Reads the step size as a double in an out parameter named Stepsize.
    /// </summary>
    public int GetPowerSweepStep(int Channel, int Port, out double Stepsize)
    {
      int _result = PInvoke.GetPowerSweepStep(_handle, Channel, Port, out Stepsize);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int GetPowerSweepStop(int Channel, int Port, out double Power)
    {
      int _result = PInvoke.GetPowerSweepStop(_handle, Channel, Port, out Power);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerSweepStop(int Channel, int Port, double Power)
    {
      int _result = PInvoke.SetPowerSweepStop(_handle, Channel, Port, Power);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// The power-sweep reference and test attenuations use different entry points from the
    /// fixed-power attenuations above, so the two sets are read and written independently.
    /// </summary>
    public int GetPowerSweepReferenceAttenuation(int Channel, int Port, out double Atten)
    {
      int _result = PInvoke.GetPowerSweepReferenceAttenuation(_handle, Channel, Port, out Atten);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int SetPowerSweepReferenceAttenuation(int Channel, int Port, double Atten)
    {
      int _result = PInvoke.SetPowerSweepReferenceAttenuation(_handle, Channel, Port, Atten);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    public int GetPowerSweepTestAttenuation(int Channel, int Port, out double Atten)
    {
      int _result = PInvoke.GetPowerSweepTestAttenuation(_handle, Channel, Port, out Atten);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
    /// <summary>
    /// Writes the test attenuation used by the power sweep for this Channel and Port.
    /// </summary>
    public int SetPowerSweepTestAttenuation(int Channel, int Port, double Atten)
    {
      int _result = PInvoke.SetPowerSweepTestAttenuation(_handle, Channel, Port, Atten);
      PInvoke.TestForError(_handle, _result);
      return _result;
    }
  } //end of class
} //end of namespace
