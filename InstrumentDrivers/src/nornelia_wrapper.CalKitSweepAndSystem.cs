/*
 * Exposes instrument operations as instance methods that cover thru-line and waveguide calibration
 * kit parameters, external sources, status registers, sweep settings, ALC calibration, self tests
 * and a few instrument-wide switches. Every method follows the same three steps: call the PInvoke
 * method of the same name with this._handle first and the caller's arguments after it, pass the
 * returned status with the handle to PInvoke.TestForError, then return that status unchanged.
 * Nothing here keeps state except through _handle, so calls can be made in any order the
 * instrument accepts. Values come back to the caller through out parameters or caller-supplied
 * StringBuilder objects, and the return value is always the status code. The leading int arguments
 * (Channel, Sel_Port, Port, Source, Short_Standard) pick what a call addresses, and methods
 * without them act on the whole instrument.
 */
using System;

namespace InstrumentDrivers
{
    public partial class nornelia : IDisposable
    {
        /// <summary>
        /// Forwards Channel, Sel_Port and Loss exactly as given. The wrapper does no range check on
        /// Loss, so any double, including a negative value or NaN, reaches PInvoke, and only the
        /// returned status shows whether it was rejected. No getter for this value appears
        /// alongside it.
        /// </summary>
        public int SetThruLineReferenceLoss(int Channel, int Sel_Port, double Loss)
        {
            // The handle always goes first because every PInvoke call in this class takes it as
            // the leading argument. It ties the command to the session this instance holds.
            int status = PInvoke.SetThruLineReferenceLoss(this._handle, Channel, Sel_Port, Loss);
            // TestForError gets the same handle and status before the method returns. Whatever
            // handling it applies to a failing code happens before the caller can look at that
            // code.
            PInvoke.TestForError(this._handle, status);
            // The caller gets the same int TestForError saw, with no mapping or translation. Any
            // checks a caller makes must therefore use the driver's own status values.
            return status;
        }

        /// <summary>
        /// Serial_Number is allocated by the caller and handed to PInvoke to be filled. The wrapper
        /// neither sizes, clears nor reads it, so what it holds afterwards depends only on what the
        /// PInvoke layer writes into it.
        /// </summary>
        public int GetThruLineSerialNumber(int Channel, int Sel_Port, System.Text.StringBuilder Serial_Number)
        {
            int status = PInvoke.GetThruLineSerialNumber(this._handle, Channel, Sel_Port, Serial_Number);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Write counterpart of GetThruLineSerialNumber, using the same Channel and Sel_Port
        /// addressing. The string is passed as given, with no null or length check in this method.
        /// </summary>
        public int SetThruLineSerialNumber(int Channel, int Sel_Port, string Serial_Number)
        {
            int status = PInvoke.SetThruLineSerialNumber(this._handle, Channel, Sel_Port, Serial_Number);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The three AddTransFreqResponseCal methods take the same Channel and Sel_Port pair and
        /// differ only in which PInvoke entry they reach: Both, Forward or Reverse. None of them
        /// records what was added, so this class keeps no list of its own to consult or undo.
        /// </summary>
        public int AddTransFreqResponseCalBoth(int Channel, int Sel_Port)
        {
            int status = PInvoke.AddTransFreqResponseCalBoth(this._handle, Channel, Sel_Port);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Identical to the Both variant except that it is routed to
        /// PInvoke.AddTransFreqResponseCalForward.
        /// </summary>
        public int AddTransFreqResponseCalForward(int Channel, int Sel_Port)
        {
            int status = PInvoke.AddTransFreqResponseCalForward(this._handle, Channel, Sel_Port);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Identical to the Both variant except that it is routed to
        /// PInvoke.AddTransFreqResponseCalReverse.
        /// </summary>
        public int AddTransFreqResponseCalReverse(int Channel, int Sel_Port)
        {
            int status = PInvoke.AddTransFreqResponseCalReverse(this._handle, Channel, Sel_Port);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Takes only Channel, so it addresses the whole channel rather than a single Sel_Port. It
        /// is the only clearing call shown for the entries the AddTransFreqResponseCal methods add.
        /// </summary>
        public int ClearTransFreqResponseList(int Channel)
        {
            int status = PInvoke.ClearTransFreqResponseList(this._handle, Channel);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Trans_Thru is an int selector that is forwarded unchanged. Calling twice with the same
        /// value sends the command twice, because the wrapper does not filter out duplicates.
        /// </summary>
        public int AddTransmissionThrus(int Channel, int Trans_Thru)
        {
            int status = PInvoke.AddTransmissionThrus(this._handle, Channel, Trans_Thru);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Channel-wide counterpart to AddTransmissionThrus; it has no argument to pick a single
        /// thru.
        /// </summary>
        public int ClearTransmissionThrus(int Channel)
        {
            int status = PInvoke.ClearTransmissionThrus(this._handle, Channel);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Begins the waveguide cal kit accessors. Each value is addressed by Channel alone, except
        /// the short offset, which also takes Short_Standard. A Get returns its value through an
        /// out parameter and leaves the return value free for the status code, and no unit
        /// conversion happens in either direction.
        /// </summary>
        public int GetWaveguideCalKitCutoffFrequency(int Channel, out double Frequency)
        {
            int status = PInvoke.GetWaveguideCalKitCutoffFrequency(this._handle, Channel, out Frequency);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sends Frequency for the given Channel as is. Zero or negative values are not filtered
        /// here.
        /// </summary>
        public int SetWaveguideCalKitCutoffFrequency(int Channel, double Frequency)
        {
            int status = PInvoke.SetWaveguideCalKitCutoffFrequency(this._handle, Channel, Frequency);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Same out-parameter pattern as the cutoff frequency getter, with the value named
        /// Dielectric.
        /// </summary>
        public int GetWaveguideCalKitDielectric(int Channel, out double Dielectric)
        {
            int status = PInvoke.GetWaveguideCalKitDielectric(this._handle, Channel, out Dielectric);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetWaveguideCalKitDielectric(int Channel, double Dielectric)
        {
            int status = PInvoke.SetWaveguideCalKitDielectric(this._handle, Channel, Dielectric);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Label is a caller-owned buffer that PInvoke fills. The wrapper does not check its
        /// capacity, so a buffer too small for the label is not detected in this method.
        /// </summary>
        public int GetWaveguideCalKitLabel(int Channel, System.Text.StringBuilder Label)
        {
            int status = PInvoke.GetWaveguideCalKitLabel(this._handle, Channel, Label);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sends the label text unchanged; empty or null strings are not intercepted here.
        /// </summary>
        public int SetWaveguideCalKitLabel(int Channel, string Label)
        {
            int status = PInvoke.SetWaveguideCalKitLabel(this._handle, Channel, Label);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The load inductance, resistance and offset getters share one shape: Channel in, one
        /// double out.
        /// </summary>
        public int GetWaveguideCalKitLoadInductance(int Channel, out double Inductance)
        {
            int status = PInvoke.GetWaveguideCalKitLoadInductance(this._handle, Channel, out Inductance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetWaveguideCalKitLoadInductance(int Channel, double Inductance)
        {
            int status = PInvoke.SetWaveguideCalKitLoadInductance(this._handle, Channel, Inductance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Read side of the load offset. The write side in this class is the method spelled
        /// SetWaveguideCalKitloadOffset, which takes the same Channel and double.
        /// </summary>
        public int GetWaveguideCalKitLoadOffset(int Channel, out double Offset)
        {
            int status = PInvoke.GetWaveguideCalKitLoadOffset(this._handle, Channel, out Offset);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetWaveguideCalKitLoadResistance(int Channel, out double Resistance)
        {
            int status = PInvoke.GetWaveguideCalKitLoadResistance(this._handle, Channel, out Resistance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Resistance is forwarded with no sign or range check.
        /// </summary>
        public int SetWaveguideCalKitLoadResistance(int Channel, double Resistance)
        {
            int status = PInvoke.SetWaveguideCalKitLoadResistance(this._handle, Channel, Resistance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The four open-standard capacitance coefficients, C0 through C3, each have their own Get
        /// and Set pair. They differ only in the PInvoke entry called, so a caller setting all four
        /// makes four separate calls, each with its own status to check.
        /// </summary>
        public int GetWaveguideCalKitOpenC0Capacitance(int Channel, out double Capacitance)
        {
            int status = PInvoke.GetWaveguideCalKitOpenC0Capacitance(this._handle, Channel, out Capacitance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sets only C0 for the Channel; the other coefficients are not touched by this call.
        /// </summary>
        public int SetWaveguideCalKitOpenC0Capacitance(int Channel, double Capacitance)
        {
            int status = PInvoke.SetWaveguideCalKitOpenC0Capacitance(this._handle, Channel, Capacitance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetWaveguideCalKitOpenC1Capacitance(int Channel, out double Capacitance)
        {
            int status = PInvoke.GetWaveguideCalKitOpenC1Capacitance(this._handle, Channel, out Capacitance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sets only C1 for the Channel.
        /// </summary>
        public int SetWaveguideCalKitOpenC1Capacitance(int Channel, double Capacitance)
        {
            int status = PInvoke.SetWaveguideCalKitOpenC1Capacitance(this._handle, Channel, Capacitance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetWaveguideCalKitOpenC2Capacitance(int Channel, out double Capacitance)
        {
            int status = PInvoke.GetWaveguideCalKitOpenC2Capacitance(this._handle, Channel, out Capacitance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sets only C2 for the Channel.
        /// </summary>
        public int SetWaveguideCalKitOpenC2Capacitance(int Channel, double Capacitance)
        {
            int status = PInvoke.SetWaveguideCalKitOpenC2Capacitance(this._handle, Channel, Capacitance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetWaveguideCalKitOpenC3Capacitance(int Channel, out double Capacitance)
        {
            int status = PInvoke.GetWaveguideCalKitOpenC3Capacitance(this._handle, Channel, out Capacitance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sets only C3 for the Channel.
        /// </summary>
        public int SetWaveguideCalKitOpenC3Capacitance(int Channel, double Capacitance)
        {
            int status = PInvoke.SetWaveguideCalKitOpenC3Capacitance(this._handle, Channel, Capacitance);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Open offset follows the same Channel and double pattern as the load offset.
        /// </summary>
        public int GetWaveguideCalKitOpenOffset(int Channel, out double Offset)
        {
            int status = PInvoke.GetWaveguideCalKitOpenOffset(this._handle, Channel, out Offset);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetWaveguideCalKitOpenOffset(int Channel, double Offset)
        {
            int status = PInvoke.SetWaveguideCalKitOpenOffset(this._handle, Channel, Offset);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The SLoad minimum frequency uses the same out-parameter shape as the cutoff frequency
        /// getter, with a separate PInvoke entry.
        /// </summary>
        public int GetWaveguideCalKitSLoadMinFrequency(int Channel, out double Frequency)
        {
            int status = PInvoke.GetWaveguideCalKitSLoadMinFrequency(this._handle, Channel, out Frequency);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetWaveguideCalKitSLoadMinFrequency(int Channel, double Frequency)
        {
            int status = PInvoke.SetWaveguideCalKitSLoadMinFrequency(this._handle, Channel, Frequency);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Same caller-buffer rule as the label getter: the StringBuilder passes through untouched
        /// by the wrapper.
        /// </summary>
        public int GetWaveguideCalKitSerialNumber(int Channel, System.Text.StringBuilder Serial_Number)
        {
            int status = PInvoke.GetWaveguideCalKitSerialNumber(this._handle, Channel, Serial_Number);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetWaveguideCalKitSerialNumber(int Channel, string Serial_Number)
        {
            int status = PInvoke.SetWaveguideCalKitSerialNumber(this._handle, Channel, Serial_Number);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Short_Standard selects which short's offset to read, in addition to Channel. It is
        /// forwarded without bounds checking, so an out-of-range index is reported only through the
        /// status.
        /// </summary>
        public int GetWaveguideCalKitShortXOffset(int Channel, int Short_Standard, out double Offset)
        {
            int status = PInvoke.GetWaveguideCalKitShortXOffset(this._handle, Channel, Short_Standard, out Offset);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Writes the offset for the Short_Standard chosen by the caller; no other short is
        /// affected by this call.
        /// </summary>
        public int SetWaveguideCalKitShortXOffset(int Channel, int Short_Standard, double Offset)
        {
            int status = PInvoke.SetWaveguideCalKitShortXOffset(this._handle, Channel, Short_Standard, Offset);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Waveguide comes back as an int code that this class does not interpret or validate.
        /// </summary>
        public int GetWaveguideCalKitType(int Channel, out int Waveguide)
        {
            int status = PInvoke.GetWaveguideCalKitType(this._handle, Channel, out Waveguide);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The int code is forwarded unchanged, so callers must pass a value the driver recognises.
        /// </summary>
        public int SetWaveguideCalKitType(int Channel, int Waveguide)
        {
            int status = PInvoke.SetWaveguideCalKitType(this._handle, Channel, Waveguide);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sends an offset for the Channel's load standard, in the same Channel-plus-double form as
        /// the other waveguide setters.
        /// </summary>
        public int SetWaveguideCalKitloadOffset(int Channel, double Offset)
        {
            int status = PInvoke.SetWaveguideCalKitloadOffset(this._handle, Channel, Offset);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Addressed by both Channel and Port. Level is returned only through the out parameter,
        /// and no setter for it appears here.
        /// </summary>
        public int GetEffectivePower(int Channel, int Port, out double Level)
        {
            int status = PInvoke.GetEffectivePower(this._handle, Channel, Port, out Level);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The external source accessors are addressed by Source. The maximum and minimum
        /// frequencies are read-only here, with no setters.
        /// </summary>
        public int GetExternalSourceFrequencyMax(int Source, out double Frequency)
        {
            int status = PInvoke.GetExternalSourceFrequencyMax(this._handle, Source, out Frequency);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetExternalSourceFrequencyMin(int Source, out double Frequency)
        {
            int status = PInvoke.GetExternalSourceFrequencyMin(this._handle, Source, out Frequency);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Gpib_Add is an int that is read here and written by the setter below; neither method
        /// checks its range.
        /// </summary>
        public int GetExternalSourceGPIBAddr(int Source, out int Gpib_Add)
        {
            int status = PInvoke.GetExternalSourceGPIBAddr(this._handle, Source, out Gpib_Add);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetExternalSourceGPIBAddr(int Source, int Gpib_Add)
        {
            int status = PInvoke.SetExternalSourceGPIBAddr(this._handle, Source, Gpib_Add);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Model is a caller-allocated buffer filled by PInvoke, following the same pattern as the
        /// serial number getters.
        /// </summary>
        public int GetExternalSourceModelNumber(int Source, System.Text.StringBuilder Model)
        {
            int status = PInvoke.GetExternalSourceModelNumber(this._handle, Source, Model);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Nb_Points is read-only in this class.
        /// </summary>
        public int GetExternalSourceNbPoints(int Source, out int Nb_Points)
        {
            int status = PInvoke.GetExternalSourceNbPoints(this._handle, Source, out Nb_Points);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Power is a double per Source, readable and settable.
        /// </summary>
        public int GetExternalSourcePower(int Source, out double Power)
        {
            int status = PInvoke.GetExternalSourcePower(this._handle, Source, out Power);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetExternalSourcePower(int Source, double Power)
        {
            int status = PInvoke.SetExternalSourcePower(this._handle, Source, Power);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Unlike the other external source methods, the state accessors take Channel as well as
        /// Source. The same source can therefore be queried or set separately for each channel.
        /// </summary>
        public int GetExternalSourceState(int Channel, int Source, out int State)
        {
            int status = PInvoke.GetExternalSourceState(this._handle, Channel, Source, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetExternalSourceState(int Channel, int Source, int State)
        {
            int status = PInvoke.SetExternalSourceState(this._handle, Channel, Source, State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Fast trigger state is instrument-wide, so there is no Channel argument.
        /// </summary>
        public int GetFastTriggerState(out int State)
        {
            int status = PInvoke.GetFastTriggerState(this._handle, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetFastTriggerState(int State)
        {
            int status = PInvoke.SetFastTriggerState(this._handle, State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Spur reduction state is kept per Channel and exchanged as a plain int.
        /// </summary>
        public int GetSpurReductionState(int Channel, out int State)
        {
            int status = PInvoke.GetSpurReductionState(this._handle, Channel, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetSpurReductionState(int Channel, int State)
        {
            int status = PInvoke.SetSpurReductionState(this._handle, Channel, State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The out parameter Status and the local status are separate variables, because C# is
        /// case-sensitive. The register value reaches the caller through Status, while the returned
        /// int is the call's own status code. The operation, questionable limit and questionable
        /// groups below each offer getters only for their condition and event registers, and
        /// Get/Set pairs for the enable register and both transition filters.
        /// </summary>
        public int GetOperationStatusConditionRegister(out int Status)
        {
            int status = PInvoke.GetOperationStatusConditionRegister(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Reads the enable mask as a whole int.
        /// </summary>
        public int GetOperationStatusEnableRegister(out int Status)
        {
            int status = PInvoke.GetOperationStatusEnableRegister(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The whole int is forwarded without masking. For example, passing 16 sends 16, and any
        /// bits outside the range the instrument uses still go through.
        /// </summary>
        public int SetOperationStatusEnableRegister(int Status)
        {
            int status = PInvoke.SetOperationStatusEnableRegister(this._handle, Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Event register reader; the wrapper adds no clearing or caching of its own.
        /// </summary>
        public int GetOperationStatusEventRegister(out int Status)
        {
            int status = PInvoke.GetOperationStatusEventRegister(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The negative and positive transition filters are separate values, each with its own Get
        /// and Set pair.
        /// </summary>
        public int GetOperationStatusNegativeTransitionFilter(out int Filter)
        {
            int status = PInvoke.GetOperationStatusNegativeTransitionFilter(this._handle, out Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Forwards Filter unchanged.
        /// </summary>
        public int SetOperationStatusNegativeTransitionFilter(int Filter)
        {
            int status = PInvoke.SetOperationStatusNegativeTransitionFilter(this._handle, Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetOperationStatusPositiveTransitionFilter(out int Filter)
        {
            int status = PInvoke.GetOperationStatusPositiveTransitionFilter(this._handle, out Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Forwards Filter unchanged.
        /// </summary>
        public int SetOperationStatusPositiveTransitionFilter(int Filter)
        {
            int status = PInvoke.SetOperationStatusPositiveTransitionFilter(this._handle, Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The questionable limit group mirrors the operation group member for member, using
        /// separate PInvoke entries.
        /// </summary>
        public int GetQuestionableLimitStatusConditionRegister(out int Status)
        {
            int status = PInvoke.GetQuestionableLimitStatusConditionRegister(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetQuestionableLimitStatusEnableRegister(out int Status)
        {
            int status = PInvoke.GetQuestionableLimitStatusEnableRegister(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Forwards the enable mask whole, as the operation group does.
        /// </summary>
        public int SetQuestionableLimitStatusEnableRegister(int Status)
        {
            int status = PInvoke.SetQuestionableLimitStatusEnableRegister(this._handle, Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetQuestionableLimitStatusEventRegister(out int Status)
        {
            int status = PInvoke.GetQuestionableLimitStatusEventRegister(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Same filter pattern as the operation group.
        /// </summary>
        public int GetQuestionableLimitStatusNegativeTransitionFilter(out int Filter)
        {
            int status = PInvoke.GetQuestionableLimitStatusNegativeTransitionFilter(this._handle, out Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetQuestionableLimitStatusNegativeTransitionFilter(int Filter)
        {
            int status = PInvoke.SetQuestionableLimitStatusNegativeTransitionFilter(this._handle, Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetQuestionableLimitStatusPositiveTransitionFilter(out int Filter)
        {
            int status = PInvoke.GetQuestionableLimitStatusPositiveTransitionFilter(this._handle, out Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetQuestionableLimitStatusPositiveTransitionFilter(int Filter)
        {
            int status = PInvoke.SetQuestionableLimitStatusPositiveTransitionFilter(this._handle, Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The questionable group repeats the same six-role layout a third time.
        /// </summary>
        public int GetQuestionableStatusConditionRegister(out int Status)
        {
            int status = PInvoke.GetQuestionableStatusConditionRegister(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetQuestionableStatusEnableRegister(out int Status)
        {
            int status = PInvoke.GetQuestionableStatusEnableRegister(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The int mask passes through unmodified.
        /// </summary>
        public int SetQuestionableStatusEnableRegister(int Status)
        {
            int status = PInvoke.SetQuestionableStatusEnableRegister(this._handle, Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetQuestionableStatusEventRegister(out int Status)
        {
            int status = PInvoke.GetQuestionableStatusEventRegister(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Same filter pattern as the other two groups.
        /// </summary>
        public int GetQuestionableStatusNegativeTransitionFilter(out int Filter)
        {
            int status = PInvoke.GetQuestionableStatusNegativeTransitionFilter(this._handle, out Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetQuestionableStatusNegativeTransitionFilter(int Filter)
        {
            int status = PInvoke.SetQuestionableStatusNegativeTransitionFilter(this._handle, Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int GetQuestionableStatusPositiveTransitionFilter(out int Filter)
        {
            int status = PInvoke.GetQuestionableStatusPositiveTransitionFilter(this._handle, out Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetQuestionableStatusPositiveTransitionFilter(int Filter)
        {
            int status = PInvoke.SetQuestionableStatusPositiveTransitionFilter(this._handle, Filter);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sweep settings are per Channel. The CW point count here is a separate value from the one
        /// GetSweepPoints reads.
        /// </summary>
        public int GetSweepCWPoints(int Channel, out int Points)
        {
            int status = PInvoke.GetSweepCWPoints(this._handle, Channel, out Points);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Points is forwarded without checking for zero or negative values.
        /// </summary>
        public int SetSweepCWPoints(int Channel, int Points)
        {
            int status = PInvoke.SetSweepCWPoints(this._handle, Channel, Points);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// CW state is an int flag per Channel.
        /// </summary>
        public int GetSweepCWState(int Channel, out int State)
        {
            int status = PInvoke.GetSweepCWState(this._handle, Channel, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetSweepCWState(int Channel, int State)
        {
            int status = PInvoke.SetSweepCWState(this._handle, Channel, State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Delay is a double, and the way it is applied is chosen by the separate int read and
        /// written through the Delay Type methods.
        /// </summary>
        public int GetSweepDelay(int Channel, out double Delay)
        {
            int status = PInvoke.GetSweepDelay(this._handle, Channel, out Delay);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetSweepDelay(int Channel, double Delay)
        {
            int status = PInvoke.SetSweepDelay(this._handle, Channel, Delay);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Type comes back as an uninterpreted int code.
        /// </summary>
        public int GetSweepDelayType(int Channel, out int Type)
        {
            int status = PInvoke.GetSweepDelayType(this._handle, Channel, out Type);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetSweepDelayType(int Channel, int Type)
        {
            int status = PInvoke.SetSweepDelayType(this._handle, Channel, Type);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The general sweep point count for the Channel.
        /// </summary>
        public int GetSweepPoints(int Channel, out int Points)
        {
            int status = PInvoke.GetSweepPoints(this._handle, Channel, out Points);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Forwarded as given. For example, SetSweepPoints(1, 201) sends channel 1 and 201 with the
        /// handle and returns the driver's status.
        /// </summary>
        public int SetSweepPoints(int Channel, int Points)
        {
            int status = PInvoke.SetSweepPoints(this._handle, Channel, Points);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sweep_Time is a double per Channel. Its related settings, state, display state and time
        /// type, are three separate int values with their own accessors.
        /// </summary>
        public int GetSweepTime(int Channel, out double Sweep_Time)
        {
            int status = PInvoke.GetSweepTime(this._handle, Channel, out Sweep_Time);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// No lower bound is applied here; zero is passed through like any other value.
        /// </summary>
        public int SetSweepTime(int Channel, double Sweep_Time)
        {
            int status = PInvoke.SetSweepTime(this._handle, Channel, Sweep_Time);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Display state is independent of SweepTimeState in this class; setting one does not call
        /// the other.
        /// </summary>
        public int GetSweepTimeDisplayState(int Channel, out int State)
        {
            int status = PInvoke.GetSweepTimeDisplayState(this._handle, Channel, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetSweepTimeDisplayState(int Channel, int State)
        {
            int status = PInvoke.SetSweepTimeDisplayState(this._handle, Channel, State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Reads the sweep time state flag for the Channel.
        /// </summary>
        public int GetSweepTimeState(int Channel, out int State)
        {
            int status = PInvoke.GetSweepTimeState(this._handle, Channel, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetSweepTimeState(int Channel, int State)
        {
            int status = PInvoke.SetSweepTimeState(this._handle, Channel, State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sweep_Time_Type is an int code that the wrapper does not interpret.
        /// </summary>
        public int GetSweepTimeType(int Channel, out int Sweep_Time_Type)
        {
            int status = PInvoke.GetSweepTimeType(this._handle, Channel, out Sweep_Time_Type);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetSweepTimeType(int Channel, int Sweep_Time_Type)
        {
            int status = PInvoke.SetSweepTimeType(this._handle, Channel, Sweep_Time_Type);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Sweep type is an int code per Channel.
        /// </summary>
        public int GetSweepType(int Channel, out int Type)
        {
            int status = PInvoke.GetSweepType(this._handle, Channel, out Type);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetSweepType(int Channel, int Type)
        {
            int status = PInvoke.SetSweepType(this._handle, Channel, Type);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Takes no arguments besides the handle. Any failure is visible only through the returned
        /// status and TestForError.
        /// </summary>
        public int Perform10MHzCalibration()
        {
            int status = PInvoke.Perform10MHzCalibration(this._handle);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The 4FP testset accessors are instrument-wide and read-only here: two int states, a
        /// frequency range and three text fields.
        /// </summary>
        public int Get4FPTestsetBiasTeesState(out int State)
        {
            int status = PInvoke.Get4FPTestsetBiasTeesState(this._handle, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Maximum frequency, returned through the out parameter.
        /// </summary>
        public int Get4FPTestsetFrequencyMax(out double Frequency)
        {
            int status = PInvoke.Get4FPTestsetFrequencyMax(this._handle, out Frequency);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Minimum frequency, returned through the out parameter.
        /// </summary>
        public int Get4FPTestsetFrequencyMin(out double Frequency)
        {
            int status = PInvoke.Get4FPTestsetFrequencyMin(this._handle, out Frequency);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int Get4FPTestsetInfoState(out int State)
        {
            int status = PInvoke.Get4FPTestsetInfoState(this._handle, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Model, Revision and Version each need a caller-supplied StringBuilder, which PInvoke
        /// fills.
        /// </summary>
        public int Get4FPTestsetModel(System.Text.StringBuilder Model)
        {
            int status = PInvoke.Get4FPTestsetModel(this._handle, Model);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int Get4FPTestsetRevision(System.Text.StringBuilder Revision)
        {
            int status = PInvoke.Get4FPTestsetRevision(this._handle, Revision);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int Get4FPTestsetVersion(System.Text.StringBuilder Version)
        {
            int status = PInvoke.Get4FPTestsetVersion(this._handle, Version);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The leveled status has a Get and Set pair, separate from the ALC calibration state
        /// accessors further down.
        /// </summary>
        public int GetALCCalibrationLeveledStatus(out int State)
        {
            int status = PInvoke.GetALCCalibrationLeveledStatus(this._handle, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetALCCalibrationLeveledStatus(int State)
        {
            int status = PInvoke.SetALCCalibrationLeveledStatus(this._handle, State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The six port-level ALC calibration setters take no arguments. Each one chooses its port
        /// and level combination only by which PInvoke entry it calls, so picking the method is the
        /// whole selection.
        /// </summary>
        public int SetALCCalibrationPort1High()
        {
            int status = PInvoke.SetALCCalibrationPort1High(this._handle);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Combination of port 1 high with port 2 low.
        /// </summary>
        public int SetALCCalibrationPort1HighPort2Low()
        {
            int status = PInvoke.SetALCCalibrationPort1HighPort2Low(this._handle);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetALCCalibrationPort1Low()
        {
            int status = PInvoke.SetALCCalibrationPort1Low(this._handle);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Combination of port 1 low with port 2 high.
        /// </summary>
        public int SetALCCalibrationPort1LowPort2High()
        {
            int status = PInvoke.SetALCCalibrationPort1LowPort2High(this._handle);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetALCCalibrationPort2High()
        {
            int status = PInvoke.SetALCCalibrationPort2High(this._handle);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetALCCalibrationPort2Low()
        {
            int status = PInvoke.SetALCCalibrationPort2Low(this._handle);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The ALC calibration state flag is read and written as a plain int.
        /// </summary>
        public int GetALCCalibrationState(out int State)
        {
            int status = PInvoke.GetALCCalibrationState(this._handle, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetALCCalibrationState(int State)
        {
            int status = PInvoke.SetALCCalibrationState(this._handle, State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The test result comes back through the out Status, separate from the returned call
        /// status. The method can therefore return a passing call status while reporting a failing
        /// test in Status.
        /// </summary>
        public int PerformAnalogIFSelfTest(out int Status)
        {
            int status = PInvoke.PerformAnalogIFSelfTest(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Runs with only the handle; there is no out value, so the result is reported only by the
        /// status.
        /// </summary>
        public int AnalogInCalibration()
        {
            int status = PInvoke.AnalogInCalibration(this._handle);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Value and the filter state below are separate settings, each with its own Get and Set
        /// pair.
        /// </summary>
        public int GetAntialias(out int Value)
        {
            int status = PInvoke.GetAntialias(this._handle, out Value);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetAntialias(int Value)
        {
            int status = PInvoke.SetAntialias(this._handle, Value);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The filter on/off state is an int, separate from the antialias value.
        /// </summary>
        public int GetAntialiasFilterState(out int State)
        {
            int status = PInvoke.GetAntialiasFilterState(this._handle, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetAntialiasFilterState(int State)
        {
            int status = PInvoke.SetAntialiasFilterState(this._handle, State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Position is an int code for the autocal switch, forwarded and returned without
        /// interpretation.
        /// </summary>
        public int GetAutocalSwitch(out int Position)
        {
            int status = PInvoke.GetAutocalSwitch(this._handle, out Position);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetAutocalSwitch(int Position)
        {
            int status = PInvoke.SetAutocalSwitch(this._handle, Position);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// The automatic IF calibration flag is instrument-wide, with no Channel argument.
        /// </summary>
        public int GetAutomaticIFCalibration(out int State)
        {
            int status = PInvoke.GetAutomaticIFCalibration(this._handle, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        public int SetAutomaticIFCalibration(int State)
        {
            int status = PInvoke.SetAutomaticIFCalibration(this._handle, State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Works like PerformAnalogIFSelfTest: the result goes in the out Status and the call
        /// status is returned.
        /// </summary>
        public int PerformDSPPCSelfTest(out int Status)
        {
            int status = PInvoke.PerformDSPPCSelfTest(this._handle, out Status);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Data is a caller buffer and Count is forwarded unchanged. The wrapper does not compare
        /// Count with Data's capacity. Return_Count carries back the count PInvoke reports, which
        /// callers can use to know how much of Data was written.
        /// </summary>
        public int GetDefineDeviceTrigger(System.Text.StringBuilder Data, int Count, out int Return_Count)
        {
            int status = PInvoke.GetDefineDeviceTrigger(this._handle, Data, Count, out Return_Count);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Count is sent alongside Data without being checked against Data.Length. For example,
        /// Data of "abc" with Count 3 forwards both values exactly as given.
        /// </summary>
        public int SetDefineDeviceTrigger(string Data, int Count)
        {
            int status = PInvoke.SetDefineDeviceTrigger(this._handle, Data, Count);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Diagnostic mode state is read-only in this class.
        /// </summary>
        public int GetDiagnosticModeState(out int State)
        {
            int status = PInvoke.GetDiagnosticModeState(this._handle, out State);
            PInvoke.TestForError(this._handle, status);
            return status;
        }

        /// <summary>
        /// Takes only the handle and, like the other argument-free commands, reports its outcome
        /// solely through the returned status.
        /// </summary>
        public int EnableOperationComplete()
        {
            int status = PInvoke.EnableOperationComplete(this._handle);
            PInvoke.TestForError(this._handle, status);
            return status;
        }
    }
}
