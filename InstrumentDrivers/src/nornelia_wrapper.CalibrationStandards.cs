/*
 * Exposes the instrument's calibration-standard, microstrip, reference-plane and thru-line
 * settings as methods on the partial class nornelia, mostly in get/set pairs. Every method follows
 * one path. It forwards the shared _handle field and its own arguments to the PInvoke method of
 * the same name, hands the resulting int status and _handle to PInvoke.TestForError, and then
 * returns that status. Getters deliver values through out parameters or through a StringBuilder
 * the caller supplies. No method keeps state of its own, so _handle is the only shared state, and
 * nothing here enforces a call order.
 */
using System;
using System.Text;
using System.Runtime.InteropServices;

namespace InstrumentDrivers
{
  public partial class nornelia : IDisposable
  {

    /// <summary>
    /// Writes Coef for the load standard addressed by Channel, Sel_Port and Load. The double is
    /// forwarded unchanged, with no range, sign or NaN test in this wrapper, so whatever the native
    /// side does with an unusual value is what the caller gets. There is no getter for this value
    /// in this file; GetLoadStandardCapacitance reads through a different entry point.
    /// </summary>
    public int SetLoadStandardC3(int Channel, int Sel_Port, int Load, double Coef)
    {
      int retval = PInvoke.SetLoadStandardC3(_handle, Channel, Sel_Port, Load, Coef);
      // TestForError is given the same handle as the call it follows, and it runs before the
      // method returns. Whatever it does with a nonzero status therefore happens before the caller
      // sees retval. If it returns normally, retval is passed back untouched so callers can still
      // branch on it.
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Capacitance is an out argument of the PInvoke call, so C# guarantees it is assigned once
    /// that call returns, before TestForError runs. Callers should read it only after checking the
    /// returned status, because the wrapper hands back whatever value the call produced.
    /// </summary>
    public int GetLoadStandardCapacitance(int Channel, int Sel_Port, int Load, out double Capacitance)
    {
      int retval = PInvoke.GetLoadStandardCapacitance(_handle, Channel, Sel_Port, Load, out Capacitance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Mirror of GetLoadStandardCapacitance: the same three indices choose the standard, and the
    /// double goes through as given.
    /// </summary>
    public int SetLoadStandardCapacitance(int Channel, int Sel_Port, int Load, double Capacitance)
    {
      int retval = PInvoke.SetLoadStandardCapacitance(_handle, Channel, Sel_Port, Load, Capacitance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Reads the impedance of the load standard chosen by Channel, Sel_Port and Load. This method
    /// adds no unit conversion, so the number is in whatever unit the native call uses.
    /// </summary>
    public int GetLoadStandardImpedance(int Channel, int Sel_Port, int Load, out double Impedance)
    {
      int retval = PInvoke.GetLoadStandardImpedance(_handle, Channel, Sel_Port, Load, out Impedance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Writes the impedance for the same Channel, Sel_Port and Load triple used by
    /// GetLoadStandardImpedance. None of the three indices is range-checked here.
    /// </summary>
    public int SetLoadStandardImpedance(int Channel, int Sel_Port, int Load, double Impedance)
    {
      int retval = PInvoke.SetLoadStandardImpedance(_handle, Channel, Sel_Port, Load, Impedance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// This method and the following seven form four get/set pairs, L0 through L3. They differ only
    /// in which PInvoke entry they call, and all share the Channel, Sel_Port, Load addressing. For
    /// example, SetLoadStandardL2Inductance(1, 2, 0, x) and GetLoadStandardL2Inductance(1, 2, 0,
    /// out y) name the same slot.
    /// </summary>
    public int GetLoadStandardL0Inductance(int Channel, int Sel_Port, int Load, out double Inductance)
    {
      int retval = PInvoke.GetLoadStandardL0Inductance(_handle, Channel, Sel_Port, Load, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The setter counterpart of GetLoadStandardL0Inductance; the Inductance double is passed
    /// without scaling.
    /// </summary>
    public int SetLoadStandardL0Inductance(int Channel, int Sel_Port, int Load, double Inductance)
    {
      int retval = PInvoke.SetLoadStandardL0Inductance(_handle, Channel, Sel_Port, Load, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Same shape as the L0 getter, but routed to the L1 entry point.
    /// </summary>
    public int GetLoadStandardL1Inductance(int Channel, int Sel_Port, int Load, out double Inductance)
    {
      int retval = PInvoke.GetLoadStandardL1Inductance(_handle, Channel, Sel_Port, Load, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetLoadStandardL1Inductance(int Channel, int Sel_Port, int Load, double Inductance)
    {
      int retval = PInvoke.SetLoadStandardL1Inductance(_handle, Channel, Sel_Port, Load, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Reads the L2 value. Mixing up the L0 to L3 methods is not caught here, because all eight
    /// have identical signatures.
    /// </summary>
    public int GetLoadStandardL2Inductance(int Channel, int Sel_Port, int Load, out double Inductance)
    {
      int retval = PInvoke.GetLoadStandardL2Inductance(_handle, Channel, Sel_Port, Load, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetLoadStandardL2Inductance(int Channel, int Sel_Port, int Load, double Inductance)
    {
      int retval = PInvoke.SetLoadStandardL2Inductance(_handle, Channel, Sel_Port, Load, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Last of the L-series getters; L3 follows the same addressing as L0 to L2.
    /// </summary>
    public int GetLoadStandardL3Inductance(int Channel, int Sel_Port, int Load, out double Inductance)
    {
      int retval = PInvoke.GetLoadStandardL3Inductance(_handle, Channel, Sel_Port, Load, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetLoadStandardL3Inductance(int Channel, int Sel_Port, int Load, double Inductance)
    {
      int retval = PInvoke.SetLoadStandardL3Inductance(_handle, Channel, Sel_Port, Load, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Text returns in the StringBuilder the caller passes, not through a return value or out
    /// string. The caller therefore creates the buffer and owns it. Whatever the native call writes
    /// is what Label holds afterward, and this wrapper adds no trimming.
    /// </summary>
    public int GetLoadStandardLabel(int Channel, int Sel_Port, int Load, StringBuilder Label)
    {
      int retval = PInvoke.GetLoadStandardLabel(_handle, Channel, Sel_Port, Load, Label);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Label is forwarded as a plain string with no null or length check in this method.
    /// </summary>
    public int SetLoadStandardLabel(int Channel, int Sel_Port, int Load, string Label)
    {
      int retval = PInvoke.SetLoadStandardLabel(_handle, Channel, Sel_Port, Load, Label);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The single-value offset for a load standard. It is separate from Offset1 to Offset3 below,
    /// which have their own entry points.
    /// </summary>
    public int GetLoadStandardOffset(int Channel, int Sel_Port, int Load, out double Offset)
    {
      int retval = PInvoke.GetLoadStandardOffset(_handle, Channel, Sel_Port, Load, out Offset);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetLoadStandardOffset(int Channel, int Sel_Port, int Load, double Offset)
    {
      int retval = PInvoke.SetLoadStandardOffset(_handle, Channel, Sel_Port, Load, Offset);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Offset1, Offset2 and Offset3 come as three get/set pairs that name their value Coef rather
    /// than Offset. Each reads or writes a distinct native entry using the same Channel, Sel_Port,
    /// Load triple.
    /// </summary>
    public int GetLoadStandardOffset1(int Channel, int Sel_Port, int Load, out double Coef)
    {
      int retval = PInvoke.GetLoadStandardOffset1(_handle, Channel, Sel_Port, Load, out Coef);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetLoadStandardOffset1(int Channel, int Sel_Port, int Load, double Coef)
    {
      int retval = PInvoke.SetLoadStandardOffset1(_handle, Channel, Sel_Port, Load, Coef);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetLoadStandardOffset2(int Channel, int Sel_Port, int Load, out double Coef)
    {
      int retval = PInvoke.GetLoadStandardOffset2(_handle, Channel, Sel_Port, Load, out Coef);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Writes Offset2 for the chosen standard. The three numbered offsets are independent calls, so
    /// setting one does nothing to the others here.
    /// </summary>
    public int SetLoadStandardOffset2(int Channel, int Sel_Port, int Load, double Coef)
    {
      int retval = PInvoke.SetLoadStandardOffset2(_handle, Channel, Sel_Port, Load, Coef);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetLoadStandardOffset3(int Channel, int Sel_Port, int Load, out double Coef)
    {
      int retval = PInvoke.GetLoadStandardOffset3(_handle, Channel, Sel_Port, Load, out Coef);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetLoadStandardOffset3(int Channel, int Sel_Port, int Load, double Coef)
    {
      int retval = PInvoke.SetLoadStandardOffset3(_handle, Channel, Sel_Port, Load, Coef);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Resistance follows the same out-parameter pattern as the impedance and capacitance getters
    /// above.
    /// </summary>
    public int GetLoadStandardResistance(int Channel, int Sel_Port, int Load, out double Resistance)
    {
      int retval = PInvoke.GetLoadStandardResistance(_handle, Channel, Sel_Port, Load, out Resistance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetLoadStandardResistance(int Channel, int Sel_Port, int Load, double Resistance)
    {
      int retval = PInvoke.SetLoadStandardResistance(_handle, Channel, Sel_Port, Load, Resistance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// This takes no Load index as input. Instead it returns an int through Load, which has the
    /// same name and type as the index argument the other load-standard methods accept. Only
    /// Channel and Sel_Port address the query.
    /// </summary>
    public int GetLoadStandardSelection(int Channel, int Sel_Port, out int Load)
    {
      int retval = PInvoke.GetLoadStandardSelection(_handle, Channel, Sel_Port, out Load);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Sends Load as the selected standard for Channel and Sel_Port. Nothing here links this
    /// selection to the other load-standard calls, which always pass their own Load index
    /// explicitly.
    /// </summary>
    public int SetLoadStandardSelection(int Channel, int Sel_Port, int Load)
    {
      int retval = PInvoke.SetLoadStandardSelection(_handle, Channel, Sel_Port, Load);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The serial number is text, so like GetLoadStandardLabel it fills a caller-owned
    /// StringBuilder.
    /// </summary>
    public int GetLoadStandardSerialNumber(int Channel, int Sel_Port, int Load, StringBuilder Serial_Number)
    {
      int retval = PInvoke.GetLoadStandardSerialNumber(_handle, Channel, Sel_Port, Load, Serial_Number);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetLoadStandardSerialNumber(int Channel, int Sel_Port, int Load, string Serial_Number)
    {
      int retval = PInvoke.SetLoadStandardSerialNumber(_handle, Channel, Sel_Port, Load, Serial_Number);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Load_Type is an int code returned as-is. This wrapper does not map it to named values.
    /// </summary>
    public int GetLoadType(int Channel, int Sel_Port, out int Load_Type)
    {
      int retval = PInvoke.GetLoadType(_handle, Channel, Sel_Port, out Load_Type);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Any int is accepted and forwarded, so validating Load_Type is left to the native call's
    /// status.
    /// </summary>
    public int SetLoadType(int Channel, int Sel_Port, int Load_Type)
    {
      int retval = PInvoke.SetLoadType(_handle, Channel, Sel_Port, Load_Type);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Microstrip connector calls are addressed by Port, not Sel_Port, and carry no standard index.
    /// </summary>
    public int GetMicrostripConnectorType(int Channel, int Port, out int Microstrip_Connector)
    {
      int retval = PInvoke.GetMicrostripConnectorType(_handle, Channel, Port, out Microstrip_Connector);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetMicrostripConnectorType(int Channel, int Port, int Microstrip_Connector)
    {
      int retval = PInvoke.SetMicrostripConnectorType(_handle, Channel, Port, Microstrip_Connector);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Microstrip dielectric, kit, thickness, width and Z0 calls take only Channel. They hold one
    /// value per channel regardless of port.
    /// </summary>
    public int GetMicrostripEffectiveDielectric(int Channel, out double Microstrip_Dielec)
    {
      int retval = PInvoke.GetMicrostripEffectiveDielectric(_handle, Channel, out Microstrip_Dielec);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Writes the effective dielectric value for the channel. It is a different entry from
    /// SetMicrostripSubstrateDielectric, even though both parameters are named Microstrip_Dielec.
    /// </summary>
    public int SetMicrostripEffectiveDielectric(int Channel, double Microstrip_Dielec)
    {
      int retval = PInvoke.SetMicrostripEffectiveDielectric(_handle, Channel, Microstrip_Dielec);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Microstrip_Kit is an int code passed back unchanged.
    /// </summary>
    public int GetMicrostripKit(int Channel, out int Microstrip_Kit)
    {
      int retval = PInvoke.GetMicrostripKit(_handle, Channel, out Microstrip_Kit);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetMicrostripKit(int Channel, int Microstrip_Kit)
    {
      int retval = PInvoke.SetMicrostripKit(_handle, Channel, Microstrip_Kit);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The substrate value uses its own entry point; reading it does not return the effective value
    /// set by SetMicrostripEffectiveDielectric.
    /// </summary>
    public int GetMicrostripSubstrateDielectric(int Channel, out double Microstrip_Dielec)
    {
      int retval = PInvoke.GetMicrostripSubstrateDielectric(_handle, Channel, out Microstrip_Dielec);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetMicrostripSubstrateDielectric(int Channel, double Microstrip_Dielec)
    {
      int retval = PInvoke.SetMicrostripSubstrateDielectric(_handle, Channel, Microstrip_Dielec);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Thickness and width are plain doubles per channel, with no unit conversion in these
    /// wrappers.
    /// </summary>
    public int GetMicrostripThickness(int Channel, out double Thickness)
    {
      int retval = PInvoke.GetMicrostripThickness(_handle, Channel, out Thickness);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetMicrostripThickness(int Channel, double Thickness)
    {
      int retval = PInvoke.SetMicrostripThickness(_handle, Channel, Thickness);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetMicrostripWidth(int Channel, out double Width)
    {
      int retval = PInvoke.GetMicrostripWidth(_handle, Channel, out Width);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetMicrostripWidth(int Channel, double Width)
    {
      int retval = PInvoke.SetMicrostripWidth(_handle, Channel, Width);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Z0 here is per channel only, unlike the load and thru-line impedances, which also take
    /// Sel_Port.
    /// </summary>
    public int GetMicrostripZ0(int Channel, out double Impedance)
    {
      int retval = PInvoke.GetMicrostripZ0(_handle, Channel, out Impedance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetMicrostripZ0(int Channel, double Impedance)
    {
      int retval = PInvoke.SetMicrostripZ0(_handle, Channel, Impedance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Method names keep the spelling Mutiple exactly as the PInvoke entries do, so renaming one
    /// side alone would break the link. Thrus comes back as text in the caller's StringBuilder,
    /// addressed only by Channel.
    /// </summary>
    public int GetMutipleTransThrus(int Channel, StringBuilder Thrus)
    {
      int retval = PInvoke.GetMutipleTransThrus(_handle, Channel, Thrus);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Thrus is sent as one string. This method does not parse or split it before forwarding.
    /// </summary>
    public int SetMutipleTransThrus(int Channel, string Thrus)
    {
      int retval = PInvoke.SetMutipleTransThrus(_handle, Channel, Thrus);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Open-standard calls are addressed by Channel and Sel_Port only, with no Load index. Each
    /// port therefore has one open standard per channel in this API. C0 through C3 form four
    /// get/set pairs with identical signatures.
    /// </summary>
    public int GetOpenStandardC0Capacitance(int Channel, int Sel_Port, out double Capacitance)
    {
      int retval = PInvoke.GetOpenStandardC0Capacitance(_handle, Channel, Sel_Port, out Capacitance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetOpenStandardC0Capacitance(int Channel, int Sel_Port, double Capacitance)
    {
      int retval = PInvoke.SetOpenStandardC0Capacitance(_handle, Channel, Sel_Port, Capacitance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetOpenStandardC1Capacitance(int Channel, int Sel_Port, out double Capacitance)
    {
      int retval = PInvoke.GetOpenStandardC1Capacitance(_handle, Channel, Sel_Port, out Capacitance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetOpenStandardC1Capacitance(int Channel, int Sel_Port, double Capacitance)
    {
      int retval = PInvoke.SetOpenStandardC1Capacitance(_handle, Channel, Sel_Port, Capacitance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetOpenStandardC2Capacitance(int Channel, int Sel_Port, out double Capacitance)
    {
      int retval = PInvoke.GetOpenStandardC2Capacitance(_handle, Channel, Sel_Port, out Capacitance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Writes C2 for the port's open standard. C0 to C3 are separate entry points, so each must be
    /// set on its own.
    /// </summary>
    public int SetOpenStandardC2Capacitance(int Channel, int Sel_Port, double Capacitance)
    {
      int retval = PInvoke.SetOpenStandardC2Capacitance(_handle, Channel, Sel_Port, Capacitance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetOpenStandardC3Capacitance(int Channel, int Sel_Port, out double Capacitance)
    {
      int retval = PInvoke.GetOpenStandardC3Capacitance(_handle, Channel, Sel_Port, out Capacitance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetOpenStandardC3Capacitance(int Channel, int Sel_Port, double Capacitance)
    {
      int retval = PInvoke.SetOpenStandardC3Capacitance(_handle, Channel, Sel_Port, Capacitance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Fills the caller's StringBuilder with the open standard's label; the caller sizes and owns
    /// the buffer.
    /// </summary>
    public int GetOpenStandardLabel(int Channel, int Sel_Port, StringBuilder Label)
    {
      int retval = PInvoke.GetOpenStandardLabel(_handle, Channel, Sel_Port, Label);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetOpenStandardLabel(int Channel, int Sel_Port, string Label)
    {
      int retval = PInvoke.SetOpenStandardLabel(_handle, Channel, Sel_Port, Label);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The open standard has one offset value, read and written through this pair.
    /// </summary>
    public int GetOpenStandardOffset(int Channel, int Sel_Port, out double Offset)
    {
      int retval = PInvoke.GetOpenStandardOffset(_handle, Channel, Sel_Port, out Offset);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetOpenStandardOffset(int Channel, int Sel_Port, double Offset)
    {
      int retval = PInvoke.SetOpenStandardOffset(_handle, Channel, Sel_Port, Offset);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The open standard's serial number is read into a caller buffer, like the label.
    /// </summary>
    public int GetOpenStandardSerialNumber(int Channel, int Sel_Port, StringBuilder Serial_Number)
    {
      int retval = PInvoke.GetOpenStandardSerialNumber(_handle, Channel, Sel_Port, Serial_Number);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetOpenStandardSerialNumber(int Channel, int Sel_Port, string Serial_Number)
    {
      int retval = PInvoke.SetOpenStandardSerialNumber(_handle, Channel, Sel_Port, Serial_Number);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// State is an int returned unchanged. This wrapper does not turn it into a bool.
    /// </summary>
    public int GetRFCorrectionState(int Channel, out int State)
    {
      int retval = PInvoke.GetRFCorrectionState(_handle, Channel, out State);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetRFCorrectionState(int Channel, int State)
    {
      int retval = PInvoke.SetRFCorrectionState(_handle, Channel, State);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The reference impedance is held per channel, with no port argument.
    /// </summary>
    public int GetReferenceImpedance(int Channel, out double Impedance)
    {
      int retval = PInvoke.GetReferenceImpedance(_handle, Channel, out Impedance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetReferenceImpedance(int Channel, double Impedance)
    {
      int retval = PInvoke.SetReferenceImpedance(_handle, Channel, Impedance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The reference plane extension is addressed by Port. Ref_Plane_Ext is forwarded as a raw
    /// double in both directions.
    /// </summary>
    public int GetReferencePlaneExtension(int Channel, int Port, out double Ref_Plane_Ext)
    {
      int retval = PInvoke.GetReferencePlaneExtension(_handle, Channel, Port, out Ref_Plane_Ext);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetReferencePlaneExtension(int Channel, int Port, double Ref_Plane_Ext)
    {
      int retval = PInvoke.SetReferencePlaneExtension(_handle, Channel, Port, Ref_Plane_Ext);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Reflect_Component is an int code per Channel and Sel_Port, passed through without
    /// interpretation.
    /// </summary>
    public int GetReflectStandardComponent(int Channel, int Sel_Port, out int Reflect_Component)
    {
      int retval = PInvoke.GetReflectStandardComponent(_handle, Channel, Sel_Port, out Reflect_Component);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetReflectStandardComponent(int Channel, int Sel_Port, int Reflect_Component)
    {
      int retval = PInvoke.SetReflectStandardComponent(_handle, Channel, Sel_Port, Reflect_Component);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The three Select methods have no value argument and no out result, so the returned status is
    /// the only feedback the caller gets. Each takes Channel and Sel_Port.
    /// </summary>
    public int Select1PortResponseCalibration(int Channel, int Sel_Port)
    {
      int retval = PInvoke.Select1PortResponseCalibration(_handle, Channel, Sel_Port);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SelectFull1PortCalibration(int Channel, int Sel_Port)
    {
      int retval = PInvoke.SelectFull1PortCalibration(_handle, Channel, Sel_Port);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Same form as SelectFull1PortCalibration, but it calls the 3-port entry. The wrapper places
    /// no limit on which Sel_Port values are sent.
    /// </summary>
    public int SelectFull3PortCalibration(int Channel, int Sel_Port)
    {
      int retval = PInvoke.SelectFull3PortCalibration(_handle, Channel, Sel_Port);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Short-standard calls use Channel and Sel_Port like the open standard, with L0 to L3 pairs
    /// instead of C0 to C3.
    /// </summary>
    public int GetShortStandardL0Inductance(int Channel, int Sel_Port, out double Inductance)
    {
      int retval = PInvoke.GetShortStandardL0Inductance(_handle, Channel, Sel_Port, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortStandardL0Inductance(int Channel, int Sel_Port, double Inductance)
    {
      int retval = PInvoke.SetShortStandardL0Inductance(_handle, Channel, Sel_Port, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetShortStandardL1Inductance(int Channel, int Sel_Port, out double Inductance)
    {
      int retval = PInvoke.GetShortStandardL1Inductance(_handle, Channel, Sel_Port, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortStandardL1Inductance(int Channel, int Sel_Port, double Inductance)
    {
      int retval = PInvoke.SetShortStandardL1Inductance(_handle, Channel, Sel_Port, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetShortStandardL2Inductance(int Channel, int Sel_Port, out double Inductance)
    {
      int retval = PInvoke.GetShortStandardL2Inductance(_handle, Channel, Sel_Port, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortStandardL2Inductance(int Channel, int Sel_Port, double Inductance)
    {
      int retval = PInvoke.SetShortStandardL2Inductance(_handle, Channel, Sel_Port, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetShortStandardL3Inductance(int Channel, int Sel_Port, out double Inductance)
    {
      int retval = PInvoke.GetShortStandardL3Inductance(_handle, Channel, Sel_Port, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortStandardL3Inductance(int Channel, int Sel_Port, double Inductance)
    {
      int retval = PInvoke.SetShortStandardL3Inductance(_handle, Channel, Sel_Port, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Returns the short standard's label in the caller's StringBuilder.
    /// </summary>
    public int GetShortStandardLabel(int Channel, int Sel_Port, StringBuilder Label)
    {
      int retval = PInvoke.GetShortStandardLabel(_handle, Channel, Sel_Port, Label);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortStandardLabel(int Channel, int Sel_Port, string Label)
    {
      int retval = PInvoke.SetShortStandardLabel(_handle, Channel, Sel_Port, Label);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The short standard's offset pair works the same way as the open standard's.
    /// </summary>
    public int GetShortStandardOffset(int Channel, int Sel_Port, out double Offset)
    {
      int retval = PInvoke.GetShortStandardOffset(_handle, Channel, Sel_Port, out Offset);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortStandardOffset(int Channel, int Sel_Port, double Offset)
    {
      int retval = PInvoke.SetShortStandardOffset(_handle, Channel, Sel_Port, Offset);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetShortStandardSerialNumber(int Channel, int Sel_Port, StringBuilder Serial_Number)
    {
      int retval = PInvoke.GetShortStandardSerialNumber(_handle, Channel, Sel_Port, Serial_Number);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortStandardSerialNumber(int Channel, int Sel_Port, string Serial_Number)
    {
      int retval = PInvoke.SetShortStandardSerialNumber(_handle, Channel, Sel_Port, Serial_Number);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The ShortX family adds a Short_Standard index after Sel_Port, so several short standards can
    /// be addressed per port. These are separate entry points from the ShortStandard methods above,
    /// which take no such index.
    /// </summary>
    public int GetShortXStandardL0Inductance(int Channel, int Sel_Port, int Short_Standard, out double Inductance)
    {
      int retval = PInvoke.GetShortXStandardL0Inductance(_handle, Channel, Sel_Port, Short_Standard, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortXStandardL0Inductance(int Channel, int Sel_Port, int Short_Standard, double Inductance)
    {
      int retval = PInvoke.SetShortXStandardL0Inductance(_handle, Channel, Sel_Port, Short_Standard, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetShortXStandardL1Inductance(int Channel, int Sel_Port, int Short_Standard, out double Inductance)
    {
      int retval = PInvoke.GetShortXStandardL1Inductance(_handle, Channel, Sel_Port, Short_Standard, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortXStandardL1Inductance(int Channel, int Sel_Port, int Short_Standard, double Inductance)
    {
      int retval = PInvoke.SetShortXStandardL1Inductance(_handle, Channel, Sel_Port, Short_Standard, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetShortXStandardL2Inductance(int Channel, int Sel_Port, int Short_Standard, out double Inductance)
    {
      int retval = PInvoke.GetShortXStandardL2Inductance(_handle, Channel, Sel_Port, Short_Standard, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortXStandardL2Inductance(int Channel, int Sel_Port, int Short_Standard, double Inductance)
    {
      int retval = PInvoke.SetShortXStandardL2Inductance(_handle, Channel, Sel_Port, Short_Standard, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetShortXStandardL3Inductance(int Channel, int Sel_Port, int Short_Standard, out double Inductance)
    {
      int retval = PInvoke.GetShortXStandardL3Inductance(_handle, Channel, Sel_Port, Short_Standard, out Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortXStandardL3Inductance(int Channel, int Sel_Port, int Short_Standard, double Inductance)
    {
      int retval = PInvoke.SetShortXStandardL3Inductance(_handle, Channel, Sel_Port, Short_Standard, Inductance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Label and serial-number text for a ShortX standard comes back in the caller's buffer,
    /// addressed by all three indices.
    /// </summary>
    public int GetShortXStandardLabel(int Channel, int Sel_Port, int Short_Standard, StringBuilder Label)
    {
      int retval = PInvoke.GetShortXStandardLabel(_handle, Channel, Sel_Port, Short_Standard, Label);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortXStandardLabel(int Channel, int Sel_Port, int Short_Standard, string Label)
    {
      int retval = PInvoke.SetShortXStandardLabel(_handle, Channel, Sel_Port, Short_Standard, Label);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetShortXStandardOffset(int Channel, int Sel_Port, int Short_Standard, out double Offset)
    {
      int retval = PInvoke.GetShortXStandardOffset(_handle, Channel, Sel_Port, Short_Standard, out Offset);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Writes the offset of the ShortX standard chosen by Short_Standard. This does not touch the
    /// offset behind SetShortStandardOffset.
    /// </summary>
    public int SetShortXStandardOffset(int Channel, int Sel_Port, int Short_Standard, double Offset)
    {
      int retval = PInvoke.SetShortXStandardOffset(_handle, Channel, Sel_Port, Short_Standard, Offset);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int GetShortXStandardSerialNumber(int Channel, int Sel_Port, int Short_Standard, StringBuilder Serial_Number)
    {
      int retval = PInvoke.GetShortXStandardSerialNumber(_handle, Channel, Sel_Port, Short_Standard, Serial_Number);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetShortXStandardSerialNumber(int Channel, int Sel_Port, int Short_Standard, string Serial_Number)
    {
      int retval = PInvoke.SetShortXStandardSerialNumber(_handle, Channel, Sel_Port, Short_Standard, Serial_Number);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Thru-line calls are addressed by Channel and Sel_Port. The impedance here is its own
    /// setting, separate from the channel-level reference impedance.
    /// </summary>
    public int GetThruLineImpedance(int Channel, int Sel_Port, out double Impedance)
    {
      int retval = PInvoke.GetThruLineImpedance(_handle, Channel, Sel_Port, out Impedance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetThruLineImpedance(int Channel, int Sel_Port, double Impedance)
    {
      int retval = PInvoke.SetThruLineImpedance(_handle, Channel, Sel_Port, Impedance);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// State is an int passed both ways unchanged.
    /// </summary>
    public int GetThruLineReciprocalState(int Channel, int Sel_Port, out int State)
    {
      int retval = PInvoke.GetThruLineReciprocalState(_handle, Channel, Sel_Port, out State);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetThruLineReciprocalState(int Channel, int Sel_Port, int State)
    {
      int retval = PInvoke.SetThruLineReciprocalState(_handle, Channel, Sel_Port, State);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Frequency is forwarded as a double, with no unit scaling in this wrapper.
    /// </summary>
    public int GetThruLineReferenceFrequency(int Channel, int Sel_Port, out double Frequency)
    {
      int retval = PInvoke.GetThruLineReferenceFrequency(_handle, Channel, Sel_Port, out Frequency);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetThruLineReferenceFrequency(int Channel, int Sel_Port, double Frequency)
    {
      int retval = PInvoke.SetThruLineReferenceFrequency(_handle, Channel, Sel_Port, Frequency);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// The reference label of the thru line is read into a caller-owned StringBuilder.
    /// </summary>
    public int GetThruLineReferenceLabel(int Channel, int Sel_Port, StringBuilder Label)
    {
      int retval = PInvoke.GetThruLineReferenceLabel(_handle, Channel, Sel_Port, Label);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetThruLineReferenceLabel(int Channel, int Sel_Port, string Label)
    {
      int retval = PInvoke.SetThruLineReferenceLabel(_handle, Channel, Sel_Port, Label);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Length is read and written as a raw double per Channel and Sel_Port.
    /// </summary>
    public int GetThruLineReferenceLength(int Channel, int Sel_Port, out double Length)
    {
      int retval = PInvoke.GetThruLineReferenceLength(_handle, Channel, Sel_Port, out Length);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    public int SetThruLineReferenceLength(int Channel, int Sel_Port, double Length)
    {
      int retval = PInvoke.SetThruLineReferenceLength(_handle, Channel, Sel_Port, Length);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }

    /// <summary>
    /// Loss is read through an out double and follows the same status path as every other getter in
    /// this file.
    /// </summary>
    public int GetThruLineReferenceLoss(int Channel, int Sel_Port, out double Loss)
    {
      int retval = PInvoke.GetThruLineReferenceLoss(_handle, Channel, Sel_Port, out Loss);
      PInvoke.TestForError(_handle, retval);
      return retval;
    }
  }
}
