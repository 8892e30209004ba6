/*
 * Exposes trace definition and display scaling, trace statistics, trigger settings, raw instrument
 * I/O, timeout, reset, self-test and query operations of a native instrument driver as methods on
 * nornelia. Every wrapper apart from Dispose passes a handle as the first argument to the matching
 * PInvoke function, then hands the returned status code to PInvoke.TestForError, and finally
 * returns that same code unchanged. Instance wrappers use the shared _handle field, while the
 * static GettingStarted uses a zero handle. Results other than the status code come back through
 * out parameters or through StringBuilder and byte[] buffers supplied by the caller. Dispose
 * closes _handle once and replaces it with a zero handle, so wrappers called after disposal pass
 * IntPtr.Zero to the native side.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace InstrumentDrivers
{
	public partial class nornelia : System.IDisposable
	{
		/// <summary>
		/// Channel and Trace reach the native call without any range check in this method, so an
		/// out-of-range value is reported only through rc, which TestForError sees before the
		/// caller does.
		/// </summary>
		public int SetD1S1Topology(int Channel, int Trace, int Topology)
		{
			int rc = PInvoke.SetD1S1Topology(_handle, Channel, Trace, Topology);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}

		/// <summary>
		/// Format is assigned only through the native call's out argument; this wrapper neither
		/// reads nor checks it.
		/// </summary>
		public int GetD1S2MixedModeFormat(int Channel, int Trace, out int Format)
		{
			int rc = PInvoke.GetD1S2MixedModeFormat(_handle, Channel, Trace, out Format);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// Each Get and Set pair for the same setting uses the same Channel, Trace and value types,
		/// so a value read with the getter can be written back unchanged with the setter.
		/// </summary>
		public int SetD1S2MixedModeFormat(int Channel, int Trace, int Format)
		{
			int rc = PInvoke.SetD1S2MixedModeFormat(_handle, Channel, Trace, Format);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetD1S2Topology(int Channel, int Trace, out int Topology)
		{
			int rc = PInvoke.GetD1S2Topology(_handle, Channel, Trace, out Topology);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetD1S2Topology(int Channel, int Trace, int Topology)
		{
			int rc = PInvoke.SetD1S2Topology(_handle, Channel, Trace, Topology);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetD2S0MixedModeFormat(int Channel, int Trace, out int Format)
		{
			int rc = PInvoke.GetD2S0MixedModeFormat(_handle, Channel, Trace, out Format);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetD2S0MixedModeFormat(int Channel, int Trace, int Format)
		{
			int rc = PInvoke.SetD2S0MixedModeFormat(_handle, Channel, Trace, Format);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetD2S0Topology(int Channel, int Trace, out int Topology)
		{
			int rc = PInvoke.GetD2S0Topology(_handle, Channel, Trace, out Topology);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetD2S0Topology(int Channel, int Trace, int Topology)
		{
			int rc = PInvoke.SetD2S0Topology(_handle, Channel, Trace, Topology);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// Ext and Port are both int and go to the native call in this order after Channel and
		/// Trace, so swapping them still compiles.
		/// </summary>
		public int DefineExternalAnalogTrace(int Channel, int Trace, int Ext, int Port)
		{
			int rc = PInvoke.DefineExternalAnalogTrace(_handle, Channel, Trace, Ext, Port);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int DefineSParameterTrace(int Channel, int Trace, int Param)
		{
			int rc = PInvoke.DefineSParameterTrace(_handle, Channel, Trace, Param);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// The method returns only the status code, so any configuration text comes back through
		/// the caller-supplied Config builder.
		/// </summary>
		public int GetTraceConfiguration(int Channel, int Trace, StringBuilder Config)
		{
			int rc = PInvoke.GetTraceConfiguration(_handle, Channel, Trace, Config);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// Only Channel is passed here, with no Trace, because the count belongs to the channel as
		/// a whole.
		/// </summary>
		public int GetTraceCount(int Channel, out int Count)
		{
			int rc = PInvoke.GetTraceCount(_handle, Channel, out Count);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTraceCount(int Channel, int Count)
		{
			int rc = PInvoke.SetTraceCount(_handle, Channel, Count);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetTraceFormat(int Channel, int Trace, out int Format)
		{
			int rc = PInvoke.GetTraceFormat(_handle, Channel, Trace, out Format);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTraceFormat(int Channel, int Trace, int Format)
		{
			int rc = PInvoke.SetTraceFormat(_handle, Channel, Trace, Format);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// Numerator, Denominator and Port are all int, so their order is the only thing keeping
		/// them apart; they are forwarded in the declared order.
		/// </summary>
		public int DefineUserCoefficientTrace(int Channel, int Trace, int Numerator, int Denominator, int Port)
		{
			int rc = PInvoke.DefineUserCoefficientTrace(_handle, Channel, Trace, Numerator, Denominator, Port);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// The three auto-scale wrappers differ only in scope by argument: a Channel and Trace
		/// pair, just a Channel, or only the handle for all channels.
		/// </summary>
		public int AutoScaleAllTrace(int Channel)
		{
			int rc = PInvoke.AutoScaleAllTrace(_handle, Channel);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int AutoScaleAllTraceAllChannels()
		{
			int rc = PInvoke.AutoScaleAllTraceAllChannels(_handle);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int AutoScaleTrace(int Channel, int Trace)
		{
			int rc = PInvoke.AutoScaleTrace(_handle, Channel, Trace);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// GetTrace2PerDivScale and GetTracePerDivScale share a signature but call different
		/// PInvoke functions, so choosing the wrong name still compiles and acts on a different
		/// native entry.
		/// </summary>
		public int GetTrace2PerDivScale(int Channel, int Trace, out double Scale)
		{
			int rc = PInvoke.GetTrace2PerDivScale(_handle, Channel, Trace, out Scale);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTrace2PerDivScale(int Channel, int Trace, double Scale)
		{
			int rc = PInvoke.SetTrace2PerDivScale(_handle, Channel, Trace, Scale);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetTrace2ReferenceLevel(int Channel, int Trace, out double Level)
		{
			int rc = PInvoke.GetTrace2ReferenceLevel(_handle, Channel, Trace, out Level);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTrace2ReferenceLevel(int Channel, int Trace, double Level)
		{
			int rc = PInvoke.SetTrace2ReferenceLevel(_handle, Channel, Trace, Level);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// Reference position is an int line position, while reference level is a double, so the
		/// two setters cannot be swapped without a type change.
		/// </summary>
		public int GetTrace2ReferencePosition(int Channel, int Trace, out int Linepos)
		{
			int rc = PInvoke.GetTrace2ReferencePosition(_handle, Channel, Trace, out Linepos);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTrace2ReferencePosition(int Channel, int Trace, int Linepos)
		{
			int rc = PInvoke.SetTrace2ReferencePosition(_handle, Channel, Trace, Linepos);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetTraceDisplaySize(int Channel, int Trace, out int Size)
		{
			int rc = PInvoke.GetTraceDisplaySize(_handle, Channel, Trace, out Size);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTraceDisplaySize(int Channel, int Trace, int Size)
		{
			int rc = PInvoke.SetTraceDisplaySize(_handle, Channel, Trace, Size);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetTracePerDivScale(int Channel, int Trace, out double Scale)
		{
			int rc = PInvoke.GetTracePerDivScale(_handle, Channel, Trace, out Scale);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTracePerDivScale(int Channel, int Trace, double Scale)
		{
			int rc = PInvoke.SetTracePerDivScale(_handle, Channel, Trace, Scale);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetTracePhaseOffset(int Channel, int Trace, out double Offset)
		{
			int rc = PInvoke.GetTracePhaseOffset(_handle, Channel, Trace, out Offset);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTracePhaseOffset(int Channel, int Trace, double Offset)
		{
			int rc = PInvoke.SetTracePhaseOffset(_handle, Channel, Trace, Offset);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetTraceReferenceLevel(int Channel, int Trace, out double Level)
		{
			int rc = PInvoke.GetTraceReferenceLevel(_handle, Channel, Trace, out Level);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTraceReferenceLevel(int Channel, int Trace, double Level)
		{
			int rc = PInvoke.SetTraceReferenceLevel(_handle, Channel, Trace, Level);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetTraceReferencePosition(int Channel, int Trace, out int Linepos)
		{
			int rc = PInvoke.GetTraceReferencePosition(_handle, Channel, Trace, out Linepos);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTraceReferencePosition(int Channel, int Trace, int Linepos)
		{
			int rc = PInvoke.SetTraceReferencePosition(_handle, Channel, Trace, Linepos);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetTraceYOffsetPhase(int Channel, int Trace, out double Offset)
		{
			int rc = PInvoke.GetTraceYOffsetPhase(_handle, Channel, Trace, out Offset);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTraceYOffsetPhase(int Channel, int Trace, double Offset)
		{
			int rc = PInvoke.SetTraceYOffsetPhase(_handle, Channel, Trace, Offset);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// State is a raw int here rather than a bool, unlike the Ascii flags further down, which
		/// go through Convert.ToUInt16.
		/// </summary>
		public int GetTraceYPhaseWrapping(int Channel, int Trace, out int State)
		{
			int rc = PInvoke.GetTraceYPhaseWrapping(_handle, Channel, Trace, out State);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTraceYPhaseWrapping(int Channel, int Trace, int State)
		{
			int rc = PInvoke.SetTraceYPhaseWrapping(_handle, Channel, Trace, State);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// Mean, Stddev and Ptop are all filled by one native call, so the three values come from
		/// the same statistics read.
		/// </summary>
		public int GetTraceStatisticsData(int Channel, int Trace, out double Mean, out double Stddev, out double Ptop)
		{
			int rc = PInvoke.GetTraceStatisticsData(_handle, Channel, Trace, out Mean, out Stddev, out Ptop);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// Same shape as GetTraceStatisticsData but bound to a separate native function, so the two
		/// are not interchangeable by signature alone.
		/// </summary>
		public int GetTraceStatisticsData2(int Channel, int Trace, out double Mean, out double Stddev, out double Ptop)
		{
			int rc = PInvoke.GetTraceStatisticsData2(_handle, Channel, Trace, out Mean, out Stddev, out Ptop);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetTraceStatisticsState(int Channel, int Trace, out int State)
		{
			int rc = PInvoke.GetTraceStatisticsState(_handle, Channel, Trace, out State);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTraceStatisticsState(int Channel, int Trace, int State)
		{
			int rc = PInvoke.SetTraceStatisticsState(_handle, Channel, Trace, State);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// The trigger wrappers take no Channel or Trace, only the handle, so none of them is
		/// scoped to a channel in this API.
		/// </summary>
		public int GetExternalTriggerDelay(out double Delay)
		{
			int rc = PInvoke.GetExternalTriggerDelay(_handle, out Delay);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetExternalTriggerDelay(double Delay)
		{
			int rc = PInvoke.SetExternalTriggerDelay(_handle, Delay);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetExternalTriggerEdge(out int Edge)
		{
			int rc = PInvoke.GetExternalTriggerEdge(_handle, out Edge);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetExternalTriggerEdge(int Edge)
		{
			int rc = PInvoke.SetExternalTriggerEdge(_handle, Edge);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetExternalTriggerHandshake(out int State)
		{
			int rc = PInvoke.GetExternalTriggerHandshake(_handle, out State);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetExternalTriggerHandshake(int State)
		{
			int rc = PInvoke.SetExternalTriggerHandshake(_handle, State);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetExternalTriggerType(out int Type)
		{
			int rc = PInvoke.GetExternalTriggerType(_handle, out Type);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetExternalTriggerType(int Type)
		{
			int rc = PInvoke.SetExternalTriggerType(_handle, Type);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetManualTriggerType(out int Type)
		{
			int rc = PInvoke.GetManualTriggerType(_handle, out Type);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetManualTriggerType(int Type)
		{
			int rc = PInvoke.SetManualTriggerType(_handle, Type);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetRemoteTriggerType(out int Type)
		{
			int rc = PInvoke.GetRemoteTriggerType(_handle, out Type);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetRemoteTriggerType(int Type)
		{
			int rc = PInvoke.SetRemoteTriggerType(_handle, Type);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// Trig and TrigSingle take only the handle and return nothing but the status code.
		/// </summary>
		public int Trig()
		{
			int rc = PInvoke.Trig(_handle);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int TrigSingle()
		{
			int rc = PInvoke.TrigSingle(_handle);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int GetTriggerSource(out int Source)
		{
			int rc = PInvoke.GetTriggerSource(_handle, out Source);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int SetTriggerSource(int Source)
		{
			int rc = PInvoke.SetTriggerSource(_handle, Source);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}



		/// <summary>
		/// Write_Buffer is forwarded as given; this method adds nothing to it and reports no byte
		/// count, unlike the block writers below.
		/// </summary>
		public int writeInstrData(string Write_Buffer)
		{
			int rc = PInvoke.writeInstrData(_handle, Write_Buffer);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// Read_Buffer is the caller's StringBuilder and Num_Bytes_Read reports the count returned,
		/// so the caller should size the buffer for at least Number_Bytes_To_Read.
		/// </summary>
		public int readInstrData(int Number_Bytes_To_Read, StringBuilder Read_Buffer, out int Num_Bytes_Read)
		{
			int rc = PInvoke.readInstrData(_handle, Number_Bytes_To_Read, Read_Buffer, out Num_Bytes_Read);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int writeArbitraryBlock(string Cmd, string Buf, int Element_Size, int Count, bool Ascii, out int Num_Bytes_Written)
		{
			// Convert.ToUInt16 turns Ascii into 1 for true and 0 for false, so Ascii = true
			// reaches the native call as the integer flag 1.
			int rc = PInvoke.writeArbitraryBlock(_handle, Cmd, Buf, Element_Size, Count, Convert.ToUInt16(Ascii), out Num_Bytes_Written);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}

		/// <summary>
		/// Buf must already hold at least Element_Size * Count bytes; the native call writes the
		/// block into it, and Num_Bytes_Read says how many bytes it wrote.
		/// </summary>
		public int readArbitraryBlock(byte[] Buf, int Element_Size, int Count, bool Ascii, out int Num_Bytes_Read)
		{
			// Ascii goes through the same bool-to-UInt16 conversion as in writeArbitraryBlock.
			int rc = PInvoke.readArbitraryBlock(_handle, Buf, Element_Size, Count, Convert.ToUInt16(Ascii), out Num_Bytes_Read);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		public int writeArbitraryBlockFromFile(string Cmd, string Filename, bool Ascii, out int Num_Bytes_Written)
		{
			// The data comes from the file named by Filename, so no Element_Size or Count is
			// passed, and Num_Bytes_Written is the only size information returned.
			int rc = PInvoke.writeArbitraryBlockFromFile(_handle, Cmd, Filename, Convert.ToUInt16(Ascii), out Num_Bytes_Written);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}

		/// <summary>
		/// Unlike both write variants, this takes no Cmd argument, and Num_Bytes_Read is the only
		/// record of how much was stored in Filename.
		/// </summary>
		public int readArbitraryBlockToFile(string Filename, bool Ascii, out int Num_Bytes_Read)
		{
			int rc = PInvoke.readArbitraryBlockToFile(_handle, Filename, Convert.ToUInt16(Ascii), out Num_Bytes_Read);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// Tmo is unsigned, so negative timeouts cannot be expressed, and getTimeout returns the
		/// same uint type, so a value that was read can be restored unchanged.
		/// </summary>
		public int setTimeout(uint Tmo)
		{
			int rc = PInvoke.setTimeout(_handle, Tmo);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}

		public int getTimeout(out uint Tmo)
		{
			int rc = PInvoke.getTimeout(_handle, out Tmo);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// reset takes only the handle and returns only the status code.
		/// </summary>
		public int reset()
		{
			int rc = PInvoke.reset(_handle);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}

		/// <summary>
		/// The numeric result comes back as a short and the text goes into the caller's
		/// Self_Test_Message, both from one native call.
		/// </summary>
		public int selfTest(out short Self_Test_Result, StringBuilder Self_Test_Message)
		{
			int rc = PInvoke.selfTest(_handle, out Self_Test_Result, Self_Test_Message);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}

		/// <summary>
		/// rc is the status of the query call itself and is separate from Error_Code, the
		/// instrument's reported error, so a successful rc can still carry a nonzero Error_Code.
		/// </summary>
		public int errorQuery(out int Error_Code, StringBuilder Error_Message)
		{
			int rc = PInvoke.errorQuery(_handle, out Error_Code, Error_Message);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}

		/// <summary>
		/// Both revision strings are written by a single native call into two separate
		/// caller-supplied builders.
		/// </summary>
		public int revisionQuery(StringBuilder Driver_Rev, StringBuilder Instr_Rev)
		{
			int rc = PInvoke.revisionQuery(_handle, Driver_Rev, Instr_Rev);
			PInvoke.TestForError(_handle, rc);
			return rc;
		}


		/// <summary>
		/// A static method has no instance handle, so this is the one wrapper that never touches
		/// _handle.
		/// </summary>
		public static int GettingStarted()
		{
			int rc = PInvoke.GettingStarted();
			// TestForError still needs a HandleRef, so it gets one with a null wrapper and
			// IntPtr.Zero in place of _handle.
			PInvoke.TestForError(new HandleRef(null, System.IntPtr.Zero), rc);
			return rc;
		}


		/// <summary>
		/// Runs the shared cleanup with disposing set to true, then tells the runtime not to
		/// finalize this object, since its handle has already been released.
		/// </summary>
		public void Dispose()
		{
			Dispose(true);
			GC.SuppressFinalize(this);
		}

		private void Dispose(bool disposing)
		{
			// The _disposed guard makes PInvoke.close run at most once, so calling Dispose a
			// second time does not close the handle again.
			if (!_disposed)
			{
				PInvoke.close(_handle);
				// Replacing the handle with IntPtr.Zero means later wrapper calls pass a zero
				// handle rather than the handle that was just closed.
				_handle = new HandleRef(null, IntPtr.Zero);
			}
			// _disposed is set whether or not the guarded block ran, and afterwards it stays true
			// for the rest of the object's life.
			_disposed = true;
		}

	}
}
