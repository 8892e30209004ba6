using System;
namespace InstrumentDrivers {
	public partial class nornelia : IDisposable {
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchC2
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match C2 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchC2(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			// Every wrapper in this class follows the same three steps: call the native entry
			// point with this session's handle, pass the status to PInvoke.TestForError, and
			// return the status. Keep that order. Otherwise a failing status reaches the caller
			// before the shared error check has looked at it.
			int status = PInvoke.SetLRLCALBMatchC2(_handle, Channel, Device, Port, Coef);
			// The check gets the same handle as the call, so any error lookup it does is tied to
			// the session that produced the status.
			PInvoke.TestForError(_handle, status);
			// The raw status is returned even after the check, so callers that compare codes still
			// see the instrument's value unchanged.
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchC3
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match C3 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchC3(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			// Coef is an out parameter filled by the native call. C# sees it as assigned once this
			// call returns, whatever the status is. Callers should look at the status before
			// trusting the value.
			int status = PInvoke.GetLRLCALBMatchC3(_handle, Channel, Device, Port, out Coef);
			// The check runs after Coef is written, so the value is already in the caller's
			// variable when the status is examined.
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchC3
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match C3 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchC3(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLCALBMatchC3(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchCapacitance
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match capacitance of the LINE standard 
		!     (calibration mode full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchCapacitance(int Channel,
				int Device,
				int Port,
				out double Capacitance
				) {
			// The capacitance is read per Channel, Device and Port. The same Device on another
			// Port is a separate value.
			int status = PInvoke.GetLRLCALBMatchCapacitance(_handle, Channel, Device, Port, out Capacitance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchCapacitance
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match capacitance of the LINE standard 
		!     (calibration mode full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchCapacitance(int Channel,
				int Device,
				int Port,
				double Capacitance
				) {
			// Nothing here checks the range of Capacitance. Any limits are enforced by the
			// instrument and come back only through the status.
			int status = PInvoke.SetLRLCALBMatchCapacitance(_handle, Channel, Device, Port, Capacitance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchImpedance
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match impedance of the LINE standard 
		!     (calibration mode full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchImpedance(int Channel,
				int Device,
				int Port,
				out double Impedance
				) {
			// The impedance is read per Channel, Device and Port, like the other match values of
			// the LINE standard.
			int status = PInvoke.GetLRLCALBMatchImpedance(_handle, Channel, Device, Port, out Impedance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchImpedance
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match impedance of the LINE standard 
		!     (calibration mode full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchImpedance(int Channel,
				int Device,
				int Port,
				double Impedance
				) {
			// Impedance is passed through unvalidated. A value the instrument refuses shows up
			// only in the returned status.
			int status = PInvoke.SetLRLCALBMatchImpedance(_handle, Channel, Device, Port, Impedance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchInductance
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match inductance of the LINE standard 
		!     (calibration mode full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchInductance(int Channel,
				int Device,
				int Port,
				out double Inductance
				) {
			// Inductance is read per port, so it must be read once for each port of a device.
			int status = PInvoke.GetLRLCALBMatchInductance(_handle, Channel, Device, Port, out Inductance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchInductance
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match inductance of the LINE standard 
		!     (calibration mode full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchInductance(int Channel,
				int Device,
				int Port,
				double Inductance
				) {
			// The setter sends the value as is. The instrument's status is the only sign of
			// rejection.
			int status = PInvoke.SetLRLCALBMatchInductance(_handle, Channel, Device, Port, Inductance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchL1
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match L1 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchL1(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			// The L1 to L3 and Offset1 to Offset3 getters and setters differ only in the native
			// entry point. Adding one means adding both halves and keeping the same argument
			// order.
			int status = PInvoke.GetLRLCALBMatchL1(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchL1
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match L1 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchL1(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			// Argument order is Channel, Device, Port, then value, matching the native signature.
			// Swapping Device and Port compiles but addresses the wrong standard.
			int status = PInvoke.SetLRLCALBMatchL1(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchL2
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match L2 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchL2(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLCALBMatchL2(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchL2
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match L2 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchL2(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLCALBMatchL2(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchL3
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match L3 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchL3(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLCALBMatchL3(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchL3
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match L3 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchL3(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLCALBMatchL3(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchOffset1
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the Match Offset 1 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchOffset1(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			// Offset coefficients use the same Channel, Device and Port addressing as the L and C
			// coefficients.
			int status = PInvoke.GetLRLCALBMatchOffset1(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchOffset1
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the Match Offset 1 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchOffset1(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLCALBMatchOffset1(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchOffset2
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the Match Offset2 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchOffset2(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLCALBMatchOffset2(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchOffset2
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the Match Offset2 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchOffset2(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLCALBMatchOffset2(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchOffset3
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the Match Offset3 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchOffset3(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLCALBMatchOffset3(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchOffset3
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the Match Offset3 coefficient of the Polynomial model
		!    of the Characteristic Impedance of the LINE standard (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchOffset3(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLCALBMatchOffset3(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBMatchOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match  offset length of the LINE standard 
		!     (calibration mode full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchOffsetLength(int Channel,
				int Device,
				int Port,
				out double Offset_Length
				) {
			// Offset_Length is keyed by port as well as device, unlike the LINE2 reflection
			// offsets further down, which take only a Channel.
			int status = PInvoke.GetLRLCALBMatchOffsetLength(_handle, Channel, Device, Port, out Offset_Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match  offset length of the LINE standard 
		!     (calibration mode full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchOffsetLength(int Channel,
				int Device,
				int Port,
				double Offset_Length
				) {
			int status = PInvoke.SetLRLCALBMatchOffsetLength(_handle, Channel, Device, Port, Offset_Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		 ! GetLRLCALBMatchResistance
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match  resistance of the LINE standard 
		!     (calibration mode full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBMatchResistance(int Channel,
				int Device,
				int Port,
				out double Resistance
				) {
			// Resistance is read per Channel, Device and Port.
			int status = PInvoke.GetLRLCALBMatchResistance(_handle, Channel, Device, Port, out Resistance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBMatchResistance
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match  resistance of the LINE standard 
		!     (calibration mode full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBMatchResistance(int Channel,
				int Device,
				int Port,
				double Resistance
				) {
			int status = PInvoke.SetLRLCALBMatchResistance(_handle, Channel, Device, Port, Resistance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBNumberoOfBands
		! CATEGORY:    SOLT
		! PURPOSE:     Returns the number of bands of the calibration. Valid when
		!  broadband calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBNumberoOfBands(int Channel,
				out int Nb_Band
				) {
			// The band count is per channel only. It takes no Device or Port, so one value covers
			// every standard on the channel.
			int status = PInvoke.GetLRLCALBNumberoOfBands(_handle, Channel, out Nb_Band);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBNumberoOfBands
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the number of bands of the calibration. Valid when
		!     broadband calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBNumberoOfBands(int Channel,
				int Nb_Band
				) {
			// Nb_Band is passed as given. Zero or a negative count is left to the instrument to
			// refuse through the status.
			int status = PInvoke.SetLRLCALBNumberoOfBands(_handle, Channel, Nb_Band);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBOpenReflectionOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the open reflection offset length for the LINE2
		!    standard (calibration mode full n-port). An OPEN standard, with a known
		!    offset from the reference plane, is assumed to be  connected at the input
		!    of the LINE2 standard. Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBOpenReflectionOffsetLength(int Channel,
				out double Length
				) {
			// The reflection offset length takes only a Channel, so there is one value per
			// channel, not per device or port.
			int status = PInvoke.GetLRLCALBOpenReflectionOffsetLength(_handle, Channel, out Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBOpenReflectionOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the open reflection offset length for the LINE2
		!    standard (calibration mode full n-port). An OPEN standard, with a known
		!    offset from the reference plane, is assumed to be  connected at the input
		!    of the LINE2 standard. Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBOpenReflectionOffsetLength(int Channel,
				double Length
				) {
			// Length is sent unchanged. Its units are whatever the native call expects.
			int status = PInvoke.SetLRLCALBOpenReflectionOffsetLength(_handle, Channel, Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBReferenceFrequencyForLoss
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the frequency at which the loss is known for the
		!     current standard.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBReferenceFrequencyForLoss(int Channel,
				int Device,
				out double Frequency
				) {
			// The reference frequency for loss is keyed by Channel and Device, with no Port.
			int status = PInvoke.GetLRLCALBReferenceFrequencyForLoss(_handle, Channel, Device, out Frequency);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBReferenceFrequencyForLoss
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the frequency at which the loss is known for the
		!     current standard.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBReferenceFrequencyForLoss(int Channel,
				int Device,
				double Frequency
				) {
			// The frequency is sent unchanged. It pairs with the loss value set for the same
			// Channel and Device.
			int status = PInvoke.SetLRLCALBReferenceFrequencyForLoss(_handle, Channel, Device, Frequency);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBReferencePlaneLocation
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the reference plane location for full n-port 
		!    calibration with LINE-REFLECT-LINE standards.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBReferencePlaneLocation(int Channel,
				out int Ref_Plane
				) {
			// Ref_Plane comes back as an integer code from the instrument. This wrapper does not
			// map it to named values.
			int status = PInvoke.GetLRLCALBReferencePlaneLocation(_handle, Channel, out Ref_Plane);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBReferencePlaneLocation
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the reference plane location for full n-port 
		!    calibration with LINE-REFLECT-LINE standards.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBReferencePlaneLocation(int Channel,
				int Ref_Plane
				) {
			// Ref_Plane is passed as a raw integer code with no check here.
			int status = PInvoke.SetLRLCALBReferencePlaneLocation(_handle, Channel, Ref_Plane);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLCALBShortReflectionOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the short reflection offset length for the LINE 2
		!    standard (calibration mode full n-port). A SHORT standard, with a known
		!    offset from the reference plane, is assumed to be connected at the input
		!    of the LINE2 standard. Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLCALBShortReflectionOffsetLength(int Channel,
				out double Length
				) {
			int status = PInvoke.GetLRLCALBShortReflectionOffsetLength(_handle, Channel, out Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLCALBShortReflectionOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the short reflection offset length for the LINE 2
		!    standard (calibration mode full n-port). A SHORT standard, with a known
		!    offset from the reference plane, is assumed to be connected at the input
		!    of the LINE2 standard. Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLCALBShortReflectionOffsetLength(int Channel,
				double Length
				) {
			int status = PInvoke.SetLRLCALBShortReflectionOffsetLength(_handle, Channel, Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLDeviceType
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the LRL device type (CABLE or PPAIR or MATCH).
		!-------------------------------------------------------------------------*/
		public int GetLRLDeviceType(int Channel,
				int Device,
				out int Device_Type
				) {
			// Device_Type is an integer code for the device kind. The wrapper passes the
			// instrument's code through untranslated.
			int status = PInvoke.GetLRLDeviceType(_handle, Channel, Device, out Device_Type);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLDeviceType
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the LRL device type (CABLE or PPAIR or MATCH).
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLDeviceType(int Channel,
				int Device,
				int Device_Type
				) {
			// The device type is set per Channel and Device. Which length, loss and match setters
			// apply to a device can depend on this type.
			int status = PInvoke.SetLRLDeviceType(_handle, Channel, Device, Device_Type);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! LRLInitiateCollectionLineData
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the electrical delay of the embedded line standards
		!    when using the Line-Reflect-Line calibration method
		!-------------------------------------------------------------------------*/
		public int LRLInitiateCollectionLineData(int Channel,
				int Device
				) {
			// This call only starts the collection and takes no output argument. Any measured
			// result has to be read with a separate getter.
			int status = PInvoke.LRLInitiateCollectionLineData(_handle, Channel, Device);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! LRLInitiateCollectionMatchData
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the characteristic impedance of the embedded Line
		!    standards when using the Line-Reflect-Line calibration method.
		!-------------------------------------------------------------------------*/
		public int LRLInitiateCollectionMatchData(int Channel,
				int Device,
				int Port
				) {
			// Collection of match data is started per port, unlike line data, which takes only
			// Channel and Device.
			int status = PInvoke.LRLInitiateCollectionMatchData(_handle, Channel, Device, Port);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLLineLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the line standard length
		!  ( helical combline or CABLE-cable device defined  in the full n-port menu calibration)
		!-------------------------------------------------------------------------*/
		public int GetLRLLineLength(int Channel,
				int Device,
				out double Length
				) {
			// Line length is keyed by Channel and Device.
			int status = PInvoke.GetLRLLineLength(_handle, Channel, Device, out Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLLineLength
		! PURPOSE:    Sets the line standard length
		!  ( helical combline or CABLE-cable device defined  in the full n-port menu calibration)
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLLineLength(int Channel,
				int Device,
				double Length
				) {
			// Length is sent unchanged, with no range check.
			int status = PInvoke.SetLRLLineLength(_handle, Channel, Device, Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLLineLoss
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the line standard loss
		!   ( helical combline defined  in the full n-port menu calibration)
		!-------------------------------------------------------------------------*/
		public int GetLRLLineLoss(int Channel,
				int Device,
				out double Loss
				) {
			// Line loss is keyed by Channel and Device. It pairs with the reference frequency for
			// loss on the same device.
			int status = PInvoke.GetLRLLineLoss(_handle, Channel, Device, out Loss);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLLineLoss
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the line standard loss
		!   ( helical combline defined  in the full n-port menu calibration)
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLLineLoss(int Channel,
				int Device,
				double Loss
				) {
			// Loss is sent unchanged. It is meant to be read together with the reference frequency
			// set for the same device.
			int status = PInvoke.SetLRLLineLoss(_handle, Channel, Device, Loss);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchC1
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match C1 coefficient of the Polynomial model
		!    of the Characteristic Impedance  (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchC1(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			// The LRLMatch family mirrors the LRLCALBMatch family above with the same signatures
			// but separate native entry points. A change to one family does not carry over to the
			// other.
			int status = PInvoke.GetLRLMatchC1(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchC1
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match C1 coefficient of the Polynomial model
		!    of the Characteristic Impedance  (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchC1(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			// Coef is sent unchanged, in the argument order Channel, Device, Port, value.
			int status = PInvoke.SetLRLMatchC1(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchC2
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match C2 coefficient of the Polynomial model
		!    of the Characteristic Impedaces (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchC2(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLMatchC2(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchC2
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match C2 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchC2(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLMatchC2(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchC3
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match C3 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchC3(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLMatchC3(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchC3
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match C3 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode
		!    full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchC3(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLMatchC3(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchCapacitance
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match capacitance (calibration mode
		!     full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchCapacitance(int Channel,
				int Device,
				int Port,
				out double Capacitance
				) {
			// Capacitance is keyed per Channel, Device and Port.
			int status = PInvoke.GetLRLMatchCapacitance(_handle, Channel, Device, Port, out Capacitance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchCapacitance
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match capacitance (calibration mode
		!     full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchCapacitance(int Channel,
				int Device,
				int Port,
				double Capacitance
				) {
			int status = PInvoke.SetLRLMatchCapacitance(_handle, Channel, Device, Port, Capacitance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchImpedance
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match  impedance (calibration mode
		!     full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchImpedance(int Channel,
				int Device,
				int Port,
				out double Impedance
				) {
			int status = PInvoke.GetLRLMatchImpedance(_handle, Channel, Device, Port, out Impedance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchImpedance
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match  impedance (calibration mode
		!     full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchImpedance(int Channel,
				int Device,
				int Port,
				double Impedance
				) {
			int status = PInvoke.SetLRLMatchImpedance(_handle, Channel, Device, Port, Impedance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchInductance
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match inductance (calibration mode
		!     full n-port). Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchInductance(int Channel,
				int Device,
				int Port,
				out double Inductance
				) {
			int status = PInvoke.GetLRLMatchInductance(_handle, Channel, Device, Port, out Inductance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchInductance
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match inductance (calibration mode
		!     full n-port). Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchInductance(int Channel,
				int Device,
				int Port,
				double Inductance
				) {
			int status = PInvoke.SetLRLMatchInductance(_handle, Channel, Device, Port, Inductance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchL1
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match L1 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchL1(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLMatchL1(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchL1
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match L1 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchL1(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLMatchL1(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchL2
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match L2 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchL2(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLMatchL2(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchL2
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match L2 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchL2(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLMatchL2(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchL3
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match L3 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchL3(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLMatchL3(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchL3
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match L3 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchL3(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLMatchL3(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchOffset1
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match Offset 1 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchOffset1(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLMatchOffset1(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchOffset1
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match Offset 1 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchOffset1(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLMatchOffset1(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchOffset2
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match Offset2 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchOffset2(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLMatchOffset2(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchOffset2
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match Offset2 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchOffset2(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLMatchOffset2(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchOffset3
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match Offset3 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchOffset3(int Channel,
				int Device,
				int Port,
				out double Coef
				) {
			int status = PInvoke.GetLRLMatchOffset3(_handle, Channel, Device, Port, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchOffset3
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match Offset3 coefficient of the Polynomial model
		!    of the Characteristic Impedance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchOffset3(int Channel,
				int Device,
				int Port,
				double Coef
				) {
			int status = PInvoke.SetLRLMatchOffset3(_handle, Channel, Device, Port, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match offset length  (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchOffsetLength(int Channel,
				int Device,
				int Port,
				out double Offset_Length
				) {
			int status = PInvoke.GetLRLMatchOffsetLength(_handle, Channel, Device, Port, out Offset_Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match offset length  (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchOffsetLength(int Channel,
				int Device,
				int Port,
				double Offset_Length
				) {
			int status = PInvoke.SetLRLMatchOffsetLength(_handle, Channel, Device, Port, Offset_Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchPortToMeasure
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the LRL match port to measure.         
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchPortToMeasure(int Channel,
				int Device,
				out int Cal_Element
				) {
			// Cal_Element is an integer code the instrument returns for the port chosen for match
			// measurement.
			int status = PInvoke.GetLRLMatchPortToMeasure(_handle, Channel, Device, out Cal_Element);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchPortToMeasure
		!
		!   Category:   SOLT
		!   PURPOSE:    Defines the LRL match port to measure.        
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchPortToMeasure(int Channel,
				int Device,
				int Cal_Element
				) {
			// Cal_Element is passed as a raw code. The wrapper does not check it against the ports
			// of the device.
			int status = PInvoke.SetLRLMatchPortToMeasure(_handle, Channel, Device, Cal_Element);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLMatchResistance
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the match resistance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLMatchResistance(int Channel,
				int Device,
				int Port,
				out double Resistance
				) {
			int status = PInvoke.GetLRLMatchResistance(_handle, Channel, Device, Port, out Resistance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLMatchResistance
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the match resistance (calibration mode full n-port). 
		!  Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLMatchResistance(int Channel,
				int Device,
				int Port,
				double Resistance
				) {
			int status = PInvoke.SetLRLMatchResistance(_handle, Channel, Device, Port, Resistance);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLNumberoOfBands
		! CATEGORY:    SOLT
		! PURPOSE:     Returns the number of bands of the calibration. Valid when
		!  broadband calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLNumberoOfBands(int Channel,
				out int Nb_Band
				) {
			// This is a band count for the channel, kept apart from the LRLCALB band count through
			// a different native entry point.
			int status = PInvoke.GetLRLNumberoOfBands(_handle, Channel, out Nb_Band);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLNumberoOfBands
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the number of bands of the calibration. Valid when
		!     broadband calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLNumberoOfBands(int Channel,
				int Nb_Band
				) {
			int status = PInvoke.SetLRLNumberoOfBands(_handle, Channel, Nb_Band);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLOpenReflectionOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the open reflection offset length for the LINE
		!    standard (calibration mode full n-port). An OPEN standard, with a known
		!    offset from the reference plane, is assumed to be standing at the input
		!    of the LINE standard. Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLOpenReflectionOffsetLength(int Channel,
				out double Length
				) {
			int status = PInvoke.GetLRLOpenReflectionOffsetLength(_handle, Channel, out Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLOpenReflectionOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the open reflection offset length for the LINE
		!    standard (calibration mode full n-port). An OPEN standard, with a known
		!    offset from the reference plane, is assumed to be standing at the input
		!    of the LINE standard. Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLOpenReflectionOffsetLength(int Channel,
				double Length
				) {
			int status = PInvoke.SetLRLOpenReflectionOffsetLength(_handle, Channel, Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! LRLPPairInitiateCollectionLineData
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the line standards offset delay (pair of cables) 
		!   with the LRL calibration method.
		!     !
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int LRLPPairInitiateCollectionLineData(int Channel,
				int Device
				) {
			// This starts data collection for a pair of cables and returns only the status.
			int status = PInvoke.LRLPPairInitiateCollectionLineData(_handle, Channel, Device);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLPPairLineLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the line standards length for the PPair (pair of cables) 
		!! for the LRL calibration method.
		!-------------------------------------------------------------------------*/
		public int GetLRLPPairLineLength(int Channel,
				int Device,
				out double Length
				) {
			// PPair length is keyed by Channel and Device.
			int status = PInvoke.GetLRLPPairLineLength(_handle, Channel, Device, out Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLPPairLineLength
		!!
		!   Category:   SOLT
		!   PURPOSE:    Sets the line standards length for the PPair (pair of cables) 
		!! for the LRL calibration method.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!!-------------------------------------------------------------------------*/
		public int SetLRLPPairLineLength(int Channel,
				int Device,
				double Length
				) {
			int status = PInvoke.SetLRLPPairLineLength(_handle, Channel, Device, Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLPPairLineLoss
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the line standards loss for the PPair (pair of cables) 
		!! for the LRL calibration method.
		!-------------------------------------------------------------------------*/
		public int GetLRLPPairLineLoss(int Channel,
				int Device,
				out double Loss
				) {
			// PPair loss is keyed by Channel and Device and pairs with the PPair reference
			// frequency.
			int status = PInvoke.GetLRLPPairLineLoss(_handle, Channel, Device, out Loss);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLPPairLineLoss
		!   Category:   SOLT
		!   PURPOSE:    Sets the line standards loss for the PPair (pair of cables) 
		!! for the LRL calibration method.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLPPairLineLoss(int Channel,
				int Device,
				double Loss
				) {
			int status = PInvoke.SetLRLPPairLineLoss(_handle, Channel, Device, Loss);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLPPairReferenceFrequencyForLoss
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the reference frequency of  the line standard for 
		! the PPair (pair of cables) for the LRL calibration method.
		!-------------------------------------------------------------------------*/
		public int GetLRLPPairReferenceFrequencyForLoss(int Channel,
				int Device,
				out double Frequency
				) {
			int status = PInvoke.GetLRLPPairReferenceFrequencyForLoss(_handle, Channel, Device, out Frequency);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLPPairReferenceFrequencyForLoss
		!!
		!   Category:   SOLT
		!   PURPOSE:    Sets the reference frequency of  the line standard for 
		! the PPair (pair of cables) for the LRL calibration method.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLPPairReferenceFrequencyForLoss(int Channel,
				int Device,
				double Frequency
				) {
			int status = PInvoke.SetLRLPPairReferenceFrequencyForLoss(_handle, Channel, Device, Frequency);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLReferenceFrequencyForLoss
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the frequency at which the loss is known for the
		!     current LRL standard.
		!-------------------------------------------------------------------------*/
		public int GetLRLReferenceFrequencyForLoss(int Channel,
				int Device,
				out double Frequency
				) {
			int status = PInvoke.GetLRLReferenceFrequencyForLoss(_handle, Channel, Device, out Frequency);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLReferenceFrequencyForLoss
		!!
		!   Category:   SOLT
		!   PURPOSE:    Sets the frequency at which the loss is known for the
		!     current LRL standard.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.!-------------------------------------------------------------------------*/
		public int SetLRLReferenceFrequencyForLoss(int Channel,
				int Device,
				double Frequency
				) {
			int status = PInvoke.SetLRLReferenceFrequencyForLoss(_handle, Channel, Device, Frequency);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLReferencePlaneLocation
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the reference plane location for full n-port 
		!    calibration with LINE-REFLECT-LINE standards.
		!-------------------------------------------------------------------------*/
		public int GetLRLReferencePlaneLocation(int Channel,
				out int Ref_Plane
				) {
			int status = PInvoke.GetLRLReferencePlaneLocation(_handle, Channel, out Ref_Plane);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLReferencePlaneLocation
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the reference plane location for full n-port 
		!    calibration with LINE-REFLECT-LINE standards.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLReferencePlaneLocation(int Channel,
				int Ref_Plane
				) {
			int status = PInvoke.SetLRLReferencePlaneLocation(_handle, Channel, Ref_Plane);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLShortReflectionOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the short reflection offset length for the LINE 
		!    standard (calibration mode full n-port). A SHORT standard, with a known
		!    offset from the reference plane, is assumed to be standing at the input
		!    of the LINE standard. Valid only when full n-port calibration is active.
		!-------------------------------------------------------------------------*/
		public int GetLRLShortReflectionOffsetLength(int Channel,
				out double Length
				) {
			int status = PInvoke.GetLRLShortReflectionOffsetLength(_handle, Channel, out Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLShortReflectionOffsetLength
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the short reflection offset length for the LINE 
		!    standard (calibration mode full n-port). A SHORT standard, with a known
		!    offset from the reference plane, is assumed to be standing at the input
		!    of the LINE standard. Valid only when full n-port calibration is active.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLShortReflectionOffsetLength(int Channel,
				double Length
				) {
			int status = PInvoke.SetLRLShortReflectionOffsetLength(_handle, Channel, Length);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*-----------------DEVICE OPEN--------------------------------------------*/
		/*--------------------------------------------------------------------------
		! GetLRLSingletonOpenC0
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton open C0 coefficient (device open in the
		!      full n-port menu calibration).
		!-------------------------------------------------------------------------*/
		public int GetLRLSingletonOpenC0(int Channel,
				out double Coef
				) {
			// The singleton open coefficients are per channel only. One open standard's C0 to C3
			// and offset apply to the whole channel.
			int status = PInvoke.GetLRLSingletonOpenC0(_handle, Channel, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonOpenC0
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton open C0 coefficient (device open in the
		!      full n-port menu calibration).
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLSingletonOpenC0(int Channel,
				double Coef
				) {
			// Coef is sent unchanged. The C0 to C3 setters differ only in their native entry
			// point.
			int status = PInvoke.SetLRLSingletonOpenC0(_handle, Channel, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLSingletonOpenC1
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton open C1 coefficient (device open in the
		!      full n-port menu calibration).
		!-------------------------------------------------------------------------*/
		public int GetLRLSingletonOpenC1(int Channel,
				out double Coef
				) {
			int status = PInvoke.GetLRLSingletonOpenC1(_handle, Channel, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonOpenC1
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton open C1 coefficient (device open in the
		!      full n-port menu calibration).
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLSingletonOpenC1(int Channel,
				double Coef
				) {
			int status = PInvoke.SetLRLSingletonOpenC1(_handle, Channel, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLSingletonOpenC2
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton open C2 coefficient (device open in the
		!      full n-port menu calibration).
		!-------------------------------------------------------------------------*/
		public int GetLRLSingletonOpenC2(int Channel,
				out double Coef
				) {
			int status = PInvoke.GetLRLSingletonOpenC2(_handle, Channel, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonOpenC2
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton open C2 coefficient (device open in the
		!      full n-port menu calibration).
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLSingletonOpenC2(int Channel,
				double Coef
				) {
			int status = PInvoke.SetLRLSingletonOpenC2(_handle, Channel, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLSingletonOpenC3
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton open C3 coefficient (device open in the
		!      full n-port menu calibration).
		!-------------------------------------------------------------------------*/
		public int GetLRLSingletonOpenC3(int Channel,
				out double Coef
				) {
			int status = PInvoke.GetLRLSingletonOpenC3(_handle, Channel, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonOpenC3
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton open C3 coefficient (device open in the
		!      full n-port menu calibration).
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLSingletonOpenC3(int Channel,
				double Coef
				) {
			int status = PInvoke.SetLRLSingletonOpenC3(_handle, Channel, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLSingletonOpenOffset
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton open OFFSET (device open in the
		!      full n-port menu calibration).
		!-------------------------------------------------------------------------*/
		public int GetLRLSingletonOpenOffset(int Channel,
				out double Coef
				) {
			int status = PInvoke.GetLRLSingletonOpenOffset(_handle, Channel, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonOpenOffset
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton open OFFSET (device open in the
		!      full n-port menu calibration).
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLSingletonOpenOffset(int Channel,
				double Coef
				) {
			// The offset shares the Coef parameter name with the coefficients, but it is a
			// separate value of the open standard.
			int status = PInvoke.SetLRLSingletonOpenOffset(_handle, Channel, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLSingletonReflectionType
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton reflection type (SHORT or OPEN) of 
		!    the REFLECT standard (calibration full n-port with LINE-REFLECT-LINE standards).
		!-------------------------------------------------------------------------*/
		public int GetLRLSingletonReflectionType(int Channel,
				out int Type
				) {
			// Type is an integer code for the kind of reflect standard, and it is not translated
			// here.
			int status = PInvoke.GetLRLSingletonReflectionType(_handle, Channel, out Type);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonReflectionType
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton reflection type (SHORT or OPEN) of 
		!    the REFLECT standard (calibration full n-port with LINE-REFLECT-LINE standards).
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLSingletonReflectionType(int Channel,
				int Type
				) {
			// The reflection type decides whether the singleton open or short coefficients apply.
			// This wrapper does not enforce that pairing.
			int status = PInvoke.SetLRLSingletonReflectionType(_handle, Channel, Type);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*-----------------DEVICE SHORT--------------------------------------------*/
		/*--------------------------------------------------------------------------
		! GetLRLSingletonShortL0
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton short L0 coefficient in the
		!      full n-port menu calibration.
		!-------------------------------------------------------------------------*/
		public int GetLRLSingletonShortL0(int Channel,
				out double Coef
				) {
			// The singleton short L0 to L3 and offset mirror the open coefficients, addressed per
			// channel only.
			int status = PInvoke.GetLRLSingletonShortL0(_handle, Channel, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonShortL0
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton short L0 coefficient in the
		!      full n-port menu calibration.
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLSingletonShortL0(int Channel,
				double Coef
				) {
			int status = PInvoke.SetLRLSingletonShortL0(_handle, Channel, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLSingletonShortL1
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton short L1 coefficient in the
		!      full n-port menu calibration.
		!-------------------------------------------------------------------------*/
		public int GetLRLSingletonShortL1(int Channel,
				out double Coef
				) {
			int status = PInvoke.GetLRLSingletonShortL1(_handle, Channel, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonShortL1
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton short L1 coefficient in the
		!      full n-port menu calibration.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLSingletonShortL1(int Channel,
				double Coef
				) {
			int status = PInvoke.SetLRLSingletonShortL1(_handle, Channel, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLSingletonShortL2
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton short L2 coefficient in the
		!      full n-port menu calibration.
		!-------------------------------------------------------------------------*/
		public int GetLRLSingletonShortL2(int Channel,
				out double Coef
				) {
			int status = PInvoke.GetLRLSingletonShortL2(_handle, Channel, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonShortL2
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton short L2 coefficient in the
		!      full n-port menu calibration.
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.!-------------------------------------------------------------------------*/
		public int SetLRLSingletonShortL2(int Channel,
				double Coef
				) {
			int status = PInvoke.SetLRLSingletonShortL2(_handle, Channel, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLSingletonShortL3
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton short L3 coefficient in the
		!      full n-port menu calibration.
		!---------------------------------------------!----------------------------*/
		public int GetLRLSingletonShortL3(int Channel,
				out double Coef
				) {
			int status = PInvoke.GetLRLSingletonShortL3(_handle, Channel, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonShortL3
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton short L3 coefficient in the
		!      full n-port menu calibration.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLSingletonShortL3(int Channel,
				double Coef
				) {
			int status = PInvoke.SetLRLSingletonShortL3(_handle, Channel, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLRLSingletonShortOffset
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the singleton short OFFSET coefficient in the
		!      full n-port menu calibration.
		!-------------------------------------------------------------------------*/
		public int GetLRLSingletonShortOffset(int Channel,
				out double Coef
				) {
			int status = PInvoke.GetLRLSingletonShortOffset(_handle, Channel, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLRLSingletonShortOffset
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the singleton short OFFSET coefficient in the
		!      full n-port menu calibration.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLRLSingletonShortOffset(int Channel,
				double Coef
				) {
			int status = PInvoke.SetLRLSingletonShortOffset(_handle, Channel, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLoadStandardC1
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the C1 coefficient for the Polynomial model
		!     of the Characteristic Impedance. Valid for full n-port calibration only.
		!-------------------------------------------------------------------------*/
		public int GetLoadStandardC1(int Channel,
				int Sel_Port,
				int Load,
				out double Coef
				) {
			// Load standards are addressed by Channel, Sel_Port and Load. This is a different key
			// from the Device and Port used by the LRL match calls.
			int status = PInvoke.GetLoadStandardC1(_handle, Channel, Sel_Port, Load, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLoadStandardC1
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the C1 coefficient for the Polynomial model
		!     of the characteristic Impedance. Valid for full n-port calibration only.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLoadStandardC1(int Channel,
				int Sel_Port,
				int Load,
				double Coef
				) {
			// Coef is sent unchanged, in the argument order Channel, Sel_Port, Load, value.
			int status = PInvoke.SetLoadStandardC1(_handle, Channel, Sel_Port, Load, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLoadStandardC2
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the C2 coefficient of the characteristic Impedance for
		!     the Polynomial model
		!     of the Characteristic Impedance. Valid for full n-port calibration only.
		!-------------------------------------------------------------------------*/
		public int GetLoadStandardC2(int Channel,
				int Sel_Port,
				int Load,
				out double Coef
				) {
			int status = PInvoke.GetLoadStandardC2(_handle, Channel, Sel_Port, Load, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! SetLoadStandardC2
		!
		!   Category:   SOLT
		!   PURPOSE:    Sets the C2 coefficient of the characteristic Impedance for
		!     the Polynomial model
		!     of the Characteristic Impedance. Valid for full n-port calibration only.
		!
		!    Use MEAS:FNPort:ECAL:SAVE to save any change.
		!-------------------------------------------------------------------------*/
		public int SetLoadStandardC2(int Channel,
				int Sel_Port,
				int Load,
				double Coef
				) {
			int status = PInvoke.SetLoadStandardC2(_handle, Channel, Sel_Port, Load, Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
		/*--------------------------------------------------------------------------
		! GetLoadStandardC3
		!
		!   Category:   SOLT
		!   PURPOSE:    Returns the C3 coefficient of the characteristic Impedance for
		!     the Polynomial model
		!     of the Characteristic Impedance. Valid for full n-port calibration only.
		!-------------------------------------------------------------------------*/
		public int GetLoadStandardC3(int Channel,
				int Sel_Port,
				int Load,
				out double Coef
				) {
			// C3 is read through the same Sel_Port and Load key as C1 and C2, so all three must
			// use the same indices to describe one load.
			int status = PInvoke.GetLoadStandardC3(_handle, Channel, Sel_Port, Load, out Coef);
			PInvoke.TestForError(_handle, status);
			return status;
		}
	}
}
