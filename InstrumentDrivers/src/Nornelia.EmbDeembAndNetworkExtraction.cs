/*
 * Exposes getters and setters for EmbDeemb networks, network extraction, port processing order and
 * reference extension, each method a thin pass-through to the static PInvoke member of the same
 * name. Every method hands that member the instance's _handle followed by its own arguments in
 * declaration order. It then passes the resulting status code and the handle to
 * PInvoke.TestForError and returns that same status. The only state the methods share is _handle.
 * No argument is range-checked, so channel, network, port and index numbers and mode codes reach
 * PInvoke exactly as the caller wrote them. Nothing here enforces an order of calls, such as
 * setting files before an extraction is started.
 */
using System;
using System.Runtime.CompilerServices;
using System.Text;

namespace InstrumentDrivers
{
	public partial class nornelia : IDisposable
	{
		//
		// Driver interface methods.
		//

		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkLineLength ( int Channel, out double Line_Length )

		{

			// The ActiveNetwork methods address a setting by Channel alone, while the
			// EmbDeembNetwork methods further down add a Network argument. The length comes back
			// through the out parameter rather than the return value, which carries only the
			// status.
			int error = PInvoke.GetEmbDeembActiveNetworkLineLength ( this._handle, Channel, out Line_Length  );

			// The status and the handle go to TestForError before anything is returned. Whatever
			// TestForError does with a failing code therefore happens before the caller sees the
			// number.
			PInvoke.TestForError(_handle, error);
			// If TestForError returns normally, this is the untouched int from the PInvoke call.
			// Callers can compare it themselves instead of relying only on TestForError.
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkLineLength ( int Channel, double Line_Length )

		{

			// The double is forwarded as given. A zero, negative or non-finite length is not
			// rejected here and reaches PInvoke unchanged.
			int error = PInvoke.SetEmbDeembActiveNetworkLineLength ( this._handle, Channel, Line_Length  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkLineLoss ( int Channel, out double Line_Loss )

		{

			// The compiler treats Line_Loss as assigned after this call even when error is
			// nonzero. Definite assignment alone does not show that the read succeeded; the
			// returned status is the signal.
			int error = PInvoke.GetEmbDeembActiveNetworkLineLoss ( this._handle, Channel, out Line_Loss  );

			// Like every method in this class, the check uses the same handle that made the call,
			// so the error is tested in the context of this instance.
			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkLineLoss ( int Channel, double Line_Loss )

		{

			// Mirrors the getter above: same Channel addressing, with the loss passed by value
			// instead of by out reference.
			int error = PInvoke.SetEmbDeembActiveNetworkLineLoss ( this._handle, Channel, Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkLineLossEven ( int Channel, out double Line_Loss )

		{

			// The Even and Odd losses are separate calls, so reading both costs two PInvoke round
			// trips, each with its own status and its own TestForError pass.
			int error = PInvoke.GetEmbDeembActiveNetworkLineLossEven ( this._handle, Channel, out Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkLineLossEven ( int Channel, double Line_Loss )

		{

			// Sets only the even loss. The odd loss at the setter below is independent, so
			// changing one leaves the other as it was.
			int error = PInvoke.SetEmbDeembActiveNetworkLineLossEven ( this._handle, Channel, Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkLineLossOdd ( int Channel, out double Line_Loss )

		{

			// Same shape as the Even getter. Only the PInvoke member name differs, so swapping the
			// two methods by mistake would compile without complaint.
			int error = PInvoke.GetEmbDeembActiveNetworkLineLossOdd ( this._handle, Channel, out Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkLineLossOdd ( int Channel, double Line_Loss )

		{

			// Writes the odd loss for Channel. As with all setters here, the only feedback is the
			// returned status.
			int error = PInvoke.SetEmbDeembActiveNetworkLineLossOdd ( this._handle, Channel, Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkMode ( int Channel, out int Mode )

		{

			// Mode arrives as a plain int. Nothing in this wrapper maps codes to meanings or
			// limits which values are accepted.
			int error = PInvoke.GetEmbDeembActiveNetworkMode ( this._handle, Channel, out Mode  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkMode ( int Channel, int Mode )

		{

			// Any int is forwarded as the mode. For example, a caller passing 7 sends 7; rejection
			// of unsupported codes can only show up in the returned status.
			int error = PInvoke.SetEmbDeembActiveNetworkMode ( this._handle, Channel, Mode  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkPort ( int Channel, out int Port )

		{

			// Port is read into an int out parameter on Channel. Port numbering is whatever
			// PInvoke reports, not renumbered here.
			int error = PInvoke.GetEmbDeembActiveNetworkPort ( this._handle, Channel, out Port  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkPort ( int Channel, int Port )

		{

			// The port number is forwarded without translation, so 1-based or 0-based numbering
			// must match what PInvoke expects.
			int error = PInvoke.SetEmbDeembActiveNetworkPort ( this._handle, Channel, Port  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkResistance ( int Channel, out double Resistance )

		{

			// Resistance is a double read through an out parameter. It is the first of the scalar
			// getters in the ActiveNetwork group that is not a line property.
			int error = PInvoke.GetEmbDeembActiveNetworkResistance ( this._handle, Channel, out Resistance  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkResistance ( int Channel, double Resistance )

		{

			// Forwards the resistance unchanged. Units are not converted here, so the caller's
			// value is the one PInvoke receives.
			int error = PInvoke.SetEmbDeembActiveNetworkResistance ( this._handle, Channel, Resistance  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkS2P ( int Channel, StringBuilder File_Name )

		{

			// File_Name is a caller-owned StringBuilder. The wrapper neither creates nor resizes
			// it, so the room for the returned text is whatever capacity the caller gave it before
			// the call.
			int error = PInvoke.GetEmbDeembActiveNetworkS2P ( this._handle, Channel, File_Name  );

			// The buffer may already hold text when TestForError runs, but only the status tells
			// whether that text is a valid result.
			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkS2P ( int Channel, string File_Name )

		{

			// File_Name is an ordinary string passed straight through. A null or empty name is not
			// checked here.
			int error = PInvoke.SetEmbDeembActiveNetworkS2P ( this._handle, Channel, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkS4P ( int Channel, StringBuilder File_Name )

		{

			// Same buffer contract as the S2P getter: the caller allocates and sizes the
			// StringBuilder, and the S4P file name is written into it.
			int error = PInvoke.GetEmbDeembActiveNetworkS4P ( this._handle, Channel, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkS4P ( int Channel, string File_Name )

		{

			// Sets the S4P file name for the active network on Channel. The string is forwarded as
			// is, with no path normalisation.
			int error = PInvoke.SetEmbDeembActiveNetworkS4P ( this._handle, Channel, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkS4PPorts ( int Channel, out int Port_1, out int Port_2, out int Port_3, out int Port_4 )

		{

			// All four ports are filled by one call and covered by one status code. A single
			// failure leaves the caller unable to tell which port was at fault.
			int error = PInvoke.GetEmbDeembActiveNetworkS4PPorts ( this._handle, Channel, out Port_1, out Port_2, out Port_3, out Port_4  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkS4PPorts ( int Channel, int Port_1, int Port_2, int Port_3, int Port_4 )

		{

			// Order matters: SetEmbDeembActiveNetworkS4PPorts(1, 2, 1, 4, 3) sends the handle,
			// then 1 for Channel, then 2, 1, 4 and 3 as Port_1 to Port_4. Swapping two ints would
			// still compile.
			int error = PInvoke.SetEmbDeembActiveNetworkS4PPorts ( this._handle, Channel, Port_1, Port_2, Port_3, Port_4  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkS4PTermIgnore ( int Channel, StringBuilder Terms )

		{

			// Terms comes back as text in the caller's StringBuilder rather than as numbers, so
			// any parsing of the term list is left to the caller.
			int error = PInvoke.GetEmbDeembActiveNetworkS4PTermIgnore ( this._handle, Channel, Terms  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkS4PTermIgnore ( int Channel, string Terms )

		{

			// The term list is sent as a single string. Its format is not validated or split by
			// this wrapper.
			int error = PInvoke.SetEmbDeembActiveNetworkS4PTermIgnore ( this._handle, Channel, Terms  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkS4PTransmissionTerm ( int Channel, out int Term )

		{

			// Term is an int out value, unlike the TermIgnore pair, which uses text.
			int error = PInvoke.GetEmbDeembActiveNetworkS4PTransmissionTerm ( this._handle, Channel, out Term  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkS4PTransmissionTerm ( int Channel, int Term )

		{

			// Forwards the transmission term code unchanged for Channel.
			int error = PInvoke.SetEmbDeembActiveNetworkS4PTransmissionTerm ( this._handle, Channel, Term  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkSwapS2P ( int Channel, out int Swap )

		{

			// Swap is an int, not a bool. The caller receives whatever integer PInvoke writes, not
			// a value coerced to 0 or 1.
			int error = PInvoke.GetEmbDeembActiveNetworkSwapS2P ( this._handle, Channel, out Swap  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkSwapS2P ( int Channel, int Swap )

		{

			// Because Swap is an int, values other than 0 and 1 are not blocked here and go to
			// PInvoke as given.
			int error = PInvoke.SetEmbDeembActiveNetworkSwapS2P ( this._handle, Channel, Swap  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembActiveNetworkType ( int Channel, out int Type )

		{

			// The out parameter is named Type; it is an int and is unrelated to System.Type
			// despite the name.
			int error = PInvoke.GetEmbDeembActiveNetworkType ( this._handle, Channel, out Type  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembActiveNetworkType ( int Channel, int Type )

		{

			// Sets the active network's Type code for Channel. It is the last ActiveNetwork setter
			// in this class.
			int error = PInvoke.SetEmbDeembActiveNetworkType ( this._handle, Channel, Type  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkCapacitance ( int Channel, int Network, out double Capacitance )

		{

			// Starts the Network-indexed group. Channel and Network are both ints and are
			// forwarded in that order, so exchanging them would address a different setting
			// without any compile error.
			int error = PInvoke.GetEmbDeembNetworkCapacitance ( this._handle, Channel, Network, out Capacitance  );

			// Status handling is the same as in the ActiveNetwork group; the extra Network
			// argument does not change how errors are surfaced.
			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkCapacitance ( int Channel, int Network, double Capacitance )

		{

			// Capacitance is forwarded as a double for the given Channel and Network. No range or
			// sign check is made.
			int error = PInvoke.SetEmbDeembNetworkCapacitance ( this._handle, Channel, Network, Capacitance  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkDielectric ( int Channel, int Network, out double Dielectric )

		{

			// Reads the dielectric value for one network. The Even and Odd variants that follow
			// are separate settings with their own calls.
			int error = PInvoke.GetEmbDeembNetworkDielectric ( this._handle, Channel, Network, out Dielectric  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkDielectric ( int Channel, int Network, double Dielectric )

		{

			// Sets only the plain dielectric value; the Even and Odd values are left untouched.
			int error = PInvoke.SetEmbDeembNetworkDielectric ( this._handle, Channel, Network, Dielectric  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkDielectricEven ( int Channel, int Network, out double Dielectric )

		{

			// Even-mode counterpart of the dielectric getter, with the same Channel and Network
			// addressing.
			int error = PInvoke.GetEmbDeembNetworkDielectricEven ( this._handle, Channel, Network, out Dielectric  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkDielectricEven ( int Channel, int Network, double Dielectric )

		{

			// The double goes through unchanged. A value such as 1.0 is sent as 1.0, with no
			// clamping.
			int error = PInvoke.SetEmbDeembNetworkDielectricEven ( this._handle, Channel, Network, Dielectric  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkDielectricOdd ( int Channel, int Network, out double Dielectric )

		{

			// Odd-mode dielectric getter. Its argument list is identical to the Even version, so
			// only the method name selects which one is read.
			int error = PInvoke.GetEmbDeembNetworkDielectricOdd ( this._handle, Channel, Network, out Dielectric  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkDielectricOdd ( int Channel, int Network, double Dielectric )

		{

			// Writes the odd dielectric value for one network on one channel.
			int error = PInvoke.SetEmbDeembNetworkDielectricOdd ( this._handle, Channel, Network, Dielectric  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkFrequency ( int Channel, int Network, out double Frequency )

		{

			// Frequency is read as a double through an out parameter for the chosen network.
			int error = PInvoke.GetEmbDeembNetworkFrequency ( this._handle, Channel, Network, out Frequency  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkFrequency ( int Channel, int Network, double Frequency )

		{

			// No unit scaling happens here. A caller who means 1 GHz must pass the number in
			// whatever unit PInvoke expects.
			int error = PInvoke.SetEmbDeembNetworkFrequency ( this._handle, Channel, Network, Frequency  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkImpedance ( int Channel, int Network, out double Z_0 )

		{

			// The out parameter is Z_0, a double, read for one Channel and Network pair.
			int error = PInvoke.GetEmbDeembNetworkImpedance ( this._handle, Channel, Network, out Z_0  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkImpedance ( int Channel, int Network, double Z_0 )

		{

			// Sets Z_0 for one network; any value, including zero, is forwarded.
			int error = PInvoke.SetEmbDeembNetworkImpedance ( this._handle, Channel, Network, Z_0  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkImpedanceEven ( int Channel, int Network, out double Z_0 )

		{

			// Even-mode Z_0 getter, separate from the plain Z_0 read above.
			int error = PInvoke.GetEmbDeembNetworkImpedanceEven ( this._handle, Channel, Network, out Z_0  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkImpedanceEven ( int Channel, int Network, double Z_0 )

		{

			// Writes only the even-mode Z_0. The plain and odd values need their own setters.
			int error = PInvoke.SetEmbDeembNetworkImpedanceEven ( this._handle, Channel, Network, Z_0  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkImpedanceOdd ( int Channel, int Network, out double Z_0 )

		{

			// Odd-mode Z_0 getter, sharing the argument pattern of the Even version.
			int error = PInvoke.GetEmbDeembNetworkImpedanceOdd ( this._handle, Channel, Network, out Z_0  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkImpedanceOdd ( int Channel, int Network, double Z_0 )

		{

			// Forwards the odd-mode Z_0 for the given network.
			int error = PInvoke.SetEmbDeembNetworkImpedanceOdd ( this._handle, Channel, Network, Z_0  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkInductance ( int Channel, int Network, out double Impedance )

		{

			// The double parameter here is named Impedance. It is forwarded to
			// PInvoke.GetEmbDeembNetworkInductance as its out argument.
			int error = PInvoke.GetEmbDeembNetworkInductance ( this._handle, Channel, Network, out Impedance  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkInductance ( int Channel, int Network, double Impedance )

		{

			// Sets the value named Impedance through the Inductance member. The wrapper passes it
			// through without conversion.
			int error = PInvoke.SetEmbDeembNetworkInductance ( this._handle, Channel, Network, Impedance  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkLineLength ( int Channel, int Network, out double Line_Length )

		{

			// Network-indexed version of the line length getter; it adds Network after Channel.
			int error = PInvoke.GetEmbDeembNetworkLineLength ( this._handle, Channel, Network, out Line_Length  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkLineLength ( int Channel, int Network, double Line_Length )

		{

			// For example, SetEmbDeembNetworkLineLength(1, 2, 0.05) sends the handle, then 1, 2
			// and 0.05 in that order.
			int error = PInvoke.SetEmbDeembNetworkLineLength ( this._handle, Channel, Network, Line_Length  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkLineLoss ( int Channel, int Network, out double Line_Loss )

		{

			// Reads the plain line loss for one network. The Even and Odd losses are read
			// separately below.
			int error = PInvoke.GetEmbDeembNetworkLineLoss ( this._handle, Channel, Network, out Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkLineLoss ( int Channel, int Network, double Line_Loss )

		{

			// Sets the plain line loss for the network addressed by Channel and Network.
			int error = PInvoke.SetEmbDeembNetworkLineLoss ( this._handle, Channel, Network, Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkLineLossEven ( int Channel, int Network, out double Line_Loss )

		{

			// Even-mode line loss getter for one network.
			int error = PInvoke.GetEmbDeembNetworkLineLossEven ( this._handle, Channel, Network, out Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkLineLossEven ( int Channel, int Network, double Line_Loss )

		{

			// Writes only the even-mode loss for the chosen network.
			int error = PInvoke.SetEmbDeembNetworkLineLossEven ( this._handle, Channel, Network, Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkLineLossOdd ( int Channel, int Network, out double Line_Loss )

		{

			// Odd-mode line loss getter; same arguments as the Even version.
			int error = PInvoke.GetEmbDeembNetworkLineLossOdd ( this._handle, Channel, Network, out Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkLineLossOdd ( int Channel, int Network, double Line_Loss )

		{

			// Writes the odd-mode loss; the even-mode loss is not affected by this call.
			int error = PInvoke.SetEmbDeembNetworkLineLossOdd ( this._handle, Channel, Network, Line_Loss  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkMode ( int Channel, int Network, out int Mode )

		{

			// Mode is an int read per network, independent of the active network's mode read
			// earlier.
			int error = PInvoke.GetEmbDeembNetworkMode ( this._handle, Channel, Network, out Mode  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkMode ( int Channel, int Network, int Mode )

		{

			// Any int mode is sent as is for the given network.
			int error = PInvoke.SetEmbDeembNetworkMode ( this._handle, Channel, Network, Mode  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkPort ( int Channel, int Network, out int Port )

		{

			// Reads the port assigned to one network as an int.
			int error = PInvoke.GetEmbDeembNetworkPort ( this._handle, Channel, Network, out Port  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkPort ( int Channel, int Network, int Port )

		{

			// Port is forwarded without remapping, so numbering must match PInvoke's expectation.
			int error = PInvoke.SetEmbDeembNetworkPort ( this._handle, Channel, Network, Port  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkResistance ( int Channel, int Network, out double Resistance )

		{

			// Resistance for one network, returned through the out parameter.
			int error = PInvoke.GetEmbDeembNetworkResistance ( this._handle, Channel, Network, out Resistance  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkResistance ( int Channel, int Network, double Resistance )

		{

			// Sets resistance per network; no range check is applied.
			int error = PInvoke.SetEmbDeembNetworkResistance ( this._handle, Channel, Network, Resistance  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkS2P ( int Channel, int Network, StringBuilder File_Name )

		{

			// The caller's StringBuilder receives the S2P file name for the given network, so its
			// capacity must be set beforehand.
			int error = PInvoke.GetEmbDeembNetworkS2P ( this._handle, Channel, Network, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkS2P ( int Channel, int Network, string File_Name )

		{

			// The S2P file name is sent as a plain string for one network; null is not checked
			// here.
			int error = PInvoke.SetEmbDeembNetworkS2P ( this._handle, Channel, Network, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkS4P ( int Channel, int Network, string File_Name )

		{

			// Sets the S4P file name per network. The matching getter below is
			// GetEmbDeembeNetworkS4P.
			int error = PInvoke.SetEmbDeembNetworkS4P ( this._handle, Channel, Network, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkS4PPorts ( int Channel, int Network, out int Port_1, out int Port_2, out int Port_3, out int Port_4 )

		{

			// Four port outs are filled in a single call with one shared status, for the network
			// addressed by Channel and Network.
			int error = PInvoke.GetEmbDeembNetworkS4PPorts ( this._handle, Channel, Network, out Port_1, out Port_2, out Port_3, out Port_4  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkS4PPorts ( int Channel, int Network, int Port_1, int Port_2, int Port_3, int Port_4 )

		{

			// Seven ints follow the handle in order: Channel, Network, then Port_1 to Port_4. A
			// misordered argument is not detectable here.
			int error = PInvoke.SetEmbDeembNetworkS4PPorts ( this._handle, Channel, Network, Port_1, Port_2, Port_3, Port_4  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkS4PTermIgnore ( int Channel, int Network, StringBuilder Terms )

		{

			// The ignored-terms list for one network is written as text into the caller's buffer.
			int error = PInvoke.GetEmbDeembNetworkS4PTermIgnore ( this._handle, Channel, Network, Terms  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkS4PTermIgnore ( int Channel, int Network, string Terms )

		{

			// Terms goes through as one string for the network; the wrapper does no splitting or
			// validation.
			int error = PInvoke.SetEmbDeembNetworkS4PTermIgnore ( this._handle, Channel, Network, Terms  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkS4PTransmissionTerm ( int Channel, int Network, out int Term )

		{

			// The transmission term code for one network comes back as an int.
			int error = PInvoke.GetEmbDeembNetworkS4PTransmissionTerm ( this._handle, Channel, Network, out Term  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkS4PTransmissionTerm ( int Channel, int Network, int Term )

		{

			// Forwards the term code for the given network unchanged.
			int error = PInvoke.SetEmbDeembNetworkS4PTransmissionTerm ( this._handle, Channel, Network, Term  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkSwapS2P ( int Channel, int Network, out int Swap )

		{

			// Swap is read as an int for one network, not coerced to a bool.
			int error = PInvoke.GetEmbDeembNetworkSwapS2P ( this._handle, Channel, Network, out Swap  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkSwapS2P ( int Channel, int Network, int Swap )

		{

			// Any int Swap value is forwarded for the network.
			int error = PInvoke.SetEmbDeembNetworkSwapS2P ( this._handle, Channel, Network, Swap  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembNetworkType ( int Channel, int Network, out int Type )

		{

			// Reads the network's Type code as an int.
			int error = PInvoke.GetEmbDeembNetworkType ( this._handle, Channel, Network, out Type  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetEmbDeembNetworkType ( int Channel, int Network, int Type )

		{

			// Sets the Type code for one network on one channel.
			int error = PInvoke.SetEmbDeembNetworkType ( this._handle, Channel, Network, Type  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetEmbDeembeNetworkS4P ( int Channel, int Network, StringBuilder File_Name )

		{

			// This getter calls PInvoke.GetEmbDeembeNetworkS4P, the member of that exact spelling,
			// and fills the caller's StringBuilder with the S4P file name.
			int error = PInvoke.GetEmbDeembeNetworkS4P ( this._handle, Channel, Network, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int DEPRECATEDGetNetworkExtractionS2PFile ( int Channel, int Port, StringBuilder S_2pfile )

		{

			// Addresses the S2P file by Port instead of a Network or Index. The text lands in
			// S_2pfile, which the caller must size.
			int error = PInvoke.DEPRECATEDGetNetworkExtractionS2PFile ( this._handle, Channel, Port, S_2pfile  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int DEPRECATEDSetNetworkExtractionS2PFile ( int Channel, int Port, string S_2pfile )

		{

			// Sends S_2pfile for the given Channel and Port as a plain string.
			int error = PInvoke.DEPRECATEDSetNetworkExtractionS2PFile ( this._handle, Channel, Port, S_2pfile  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int PerformNetworkExtraction ( int Channel )

		{

			// Takes only Channel. No file or calibration argument is passed, and nothing here
			// checks that the related setters were called first.
			int error = PInvoke.PerformNetworkExtraction ( this._handle, Channel  );

			// Only the status reports the outcome of the extraction; no extracted data is returned
			// by this method.
			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionCalAFile ( int Channel, StringBuilder File_Name )

		{

			// CalA file name is read into the caller's StringBuilder.
			int error = PInvoke.GetNetworkExtractionCalAFile ( this._handle, Channel, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionCalAFile ( int Channel, string File_Name )

		{

			// Sets the CalA file name for Channel as a plain string.
			int error = PInvoke.SetNetworkExtractionCalAFile ( this._handle, Channel, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionCalAPort ( int Channel, StringBuilder Port )

		{

			// The CalA port comes back as text in a StringBuilder, while the setter below takes an
			// int. A caller moving the value from one to the other must convert it.
			int error = PInvoke.GetNetworkExtractionCalAPort ( this._handle, Channel, Port  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionCalAPort ( int Channel, int Port )

		{

			// The port is sent as an int, unlike the text form the getter above produces.
			int error = PInvoke.SetNetworkExtractionCalAPort ( this._handle, Channel, Port  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionCalBFile ( int Channel, StringBuilder File_Name )

		{

			// CalB file name, read into the caller's buffer, same as the CalA version.
			int error = PInvoke.GetNetworkExtractionCalBFile ( this._handle, Channel, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionCalBFile ( int Channel, string File_Name )

		{

			// Sets the CalB file name as a string for Channel.
			int error = PInvoke.SetNetworkExtractionCalBFile ( this._handle, Channel, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionCalBPort ( int Channel, StringBuilder Port )

		{

			// As with CalA, the port is returned as text even though the setter takes an int.
			int error = PInvoke.GetNetworkExtractionCalBPort ( this._handle, Channel, Port  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionCalBPort ( int Channel, int Port )

		{

			// Sends the CalB port as an int.
			int error = PInvoke.SetNetworkExtractionCalBPort ( this._handle, Channel, Port  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionElectricalLength ( int Channel, int Network, out double Length )

		{

			// Electrical length is addressed by Channel and Network and returned as a double.
			int error = PInvoke.GetNetworkExtractionElectricalLength ( this._handle, Channel, Network, out Length  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionElectricalLength ( int Channel, int Network, double Length )

		{

			// Forwards the length for one network without unit conversion.
			int error = PInvoke.SetNetworkExtractionElectricalLength ( this._handle, Channel, Network, Length  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionInnerCal ( int Channel, StringBuilder Chxfile )

		{

			// Chxfile is filled with the inner cal file name; the caller supplies the buffer.
			int error = PInvoke.GetNetworkExtractionInnerCal ( this._handle, Channel, Chxfile  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionInnerCal ( int Channel, string Chxfile )

		{

			// Sets the inner cal file name as a plain string.
			int error = PInvoke.SetNetworkExtractionInnerCal ( this._handle, Channel, Chxfile  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int PerformNetworkExtractionMethod ( int Channel, int Method )

		{

			// Unlike PerformNetworkExtraction, this call also forwards a Method int, passed
			// without validation; only the status comes back.
			int error = PInvoke.PerformNetworkExtractionMethod ( this._handle, Channel, Method  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionOuterCal ( int Channel, StringBuilder Chxfile )

		{

			// The outer cal file name is written into the caller's Chxfile buffer.
			int error = PInvoke.GetNetworkExtractionOuterCal ( this._handle, Channel, Chxfile  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionOuterCal ( int Channel, string Chxfile )

		{

			// Sets the outer cal file name for Channel.
			int error = PInvoke.SetNetworkExtractionOuterCal ( this._handle, Channel, Chxfile  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionS2PFile ( int Channel, int Index, StringBuilder File_Name )

		{

			// Index selects which S2P file entry is read, and the name goes into the caller's
			// StringBuilder.
			int error = PInvoke.GetNetworkExtractionS2PFile ( this._handle, Channel, Index, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionS2PFile ( int Channel, int Index, string File_Name )

		{

			// Sets the S2P file name at Index. Index bounds are not checked here.
			int error = PInvoke.SetNetworkExtractionS2PFile ( this._handle, Channel, Index, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionS4PFile ( int Channel, int Index, StringBuilder File_Name )

		{

			// Reads the S4P file name at Index into the caller's buffer.
			int error = PInvoke.GetNetworkExtractionS4PFile ( this._handle, Channel, Index, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionS4PFile ( int Channel, int Index, string File_Name )

		{

			// Sets the S4P file name at Index; bounds and null are not checked.
			int error = PInvoke.SetNetworkExtractionS4PFile ( this._handle, Channel, Index, File_Name  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionSXPPortPair ( int Channel, out int Port_Pair )

		{

			// Port_Pair is a single int, not two separate port numbers.
			int error = PInvoke.GetNetworkExtractionSXPPortPair ( this._handle, Channel, out Port_Pair  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionSXPPortPair ( int Channel, int Port_Pair )

		{

			// Forwards the port-pair code as one int.
			int error = PInvoke.SetNetworkExtractionSXPPortPair ( this._handle, Channel, Port_Pair  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetNetworkExtractionZeroMatch ( int Channel, out int State )

		{

			// State is read as an int; it is not coerced to a bool.
			int error = PInvoke.GetNetworkExtractionZeroMatch ( this._handle, Channel, out State  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetNetworkExtractionZeroMatch ( int Channel, int State )

		{

			// Any int State is forwarded unchanged.
			int error = PInvoke.SetNetworkExtractionZeroMatch ( this._handle, Channel, State  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetPortProcessingOrderGroupDelay ( int Channel, out int Order )

		{

			// Order is read as an int for Channel.
			int error = PInvoke.GetPortProcessingOrderGroupDelay ( this._handle, Channel, out Order  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetPortProcessingOrderGroupDelay ( int Channel, int Order )

		{

			// Sets the group-delay processing order; the int is sent as given.
			int error = PInvoke.SetPortProcessingOrderGroupDelay ( this._handle, Channel, Order  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetPortProcessingOrderRefPlane ( int Channel, out int Order )

		{

			// Reads the reference-plane processing order for Channel.
			int error = PInvoke.GetPortProcessingOrderRefPlane ( this._handle, Channel, out Order  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetPortProcessingOrderRefPlane ( int Channel, int Order )

		{

			// Sets the reference-plane order; no check ties it to the group-delay order above.
			int error = PInvoke.SetPortProcessingOrderRefPlane ( this._handle, Channel, Order  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int CalculateRefExtensionDelay ( int Channel, int Port )

		{

			// Addressed by Channel and Port. It returns only the status; no computed delay is
			// handed back by this method.
			int error = PInvoke.CalculateRefExtensionDelay ( this._handle, Channel, Port  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetRefExtensionCoaxialDielectricOther ( int Channel, out double Dielectric_Value )

		{

			// The other-dielectric value comes back as a double through Dielectric_Value.
			int error = PInvoke.GetRefExtensionCoaxialDielectricOther ( this._handle, Channel, out Dielectric_Value  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetRefExtensionCoaxialDielectricOther ( int Channel, double Dielectric_Value )

		{

			// Forwards the other-dielectric value unchanged for Channel.
			int error = PInvoke.SetRefExtensionCoaxialDielectricOther ( this._handle, Channel, Dielectric_Value  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetRefExtensionCoaxialDielectricType ( int Channel, out int Dielectric_Type )

		{

			// Reads the dielectric type as an int code.
			int error = PInvoke.GetRefExtensionCoaxialDielectricType ( this._handle, Channel, out Dielectric_Type  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int SetRefExtensionCoaxialDielectricType ( int Channel, int Dielectric_Type )

		{

			// Sends the dielectric type code as given; unsupported codes can only show up in the
			// status.
			int error = PInvoke.SetRefExtensionCoaxialDielectricType ( this._handle, Channel, Dielectric_Type  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetRefExtensionCoaxialDielectricValue ( int Channel, out double Dielectric_Value )

		{

			// Reads the coaxial dielectric value as a double for Channel.
			int error = PInvoke.GetRefExtensionCoaxialDielectricValue ( this._handle, Channel, out Dielectric_Value  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
		// -----------------------------------------------------------------------------
		public int GetRefExtensionInDistance ( int Channel, int Port, out double Distance )

		{

			// Addressed by Channel and Port. Distance is returned through the out parameter, and
			// the status is checked before the method returns.
			int error = PInvoke.GetRefExtensionInDistance ( this._handle, Channel, Port, out Distance  );

			PInvoke.TestForError(_handle, error);
			return error;
		}
	}
}
