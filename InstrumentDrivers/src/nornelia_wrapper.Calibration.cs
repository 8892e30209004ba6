/*
 * Forwards calibration, segment-sweep and bandwidth settings of a channel-based instrument session
 * to native entry points in PInvoke, one method per entry point. Each method passes the shared
 * _handle first and then its own arguments, in the order it received them. It hands the native
 * status to PInvoke.TestForError and only then returns that same status. Getters deliver values
 * through out parameters, a caller-supplied array or a StringBuilder; setters and the Simulate,
 * Initiate and SetCalType calls send ints and doubles unchanged. No method checks ranges, keeps
 * state of its own or enforces a call order, so any required sequence is the caller's to follow.
 */
using System.Xml.Serialization;
using System;
using System.Text;


namespace InstrumentDrivers
{
    public partial class nornelia : IDisposable
    {

        /// <summary>
        /// Channel picks the channel and Segment picks one segment of it. Frequency goes through as
        /// a raw double with no unit conversion, so the caller supplies it in whatever unit the
        /// native call expects.
        /// </summary>
        public int SetSelIndexSegmentCWFreq( int Channel, int Segment, double Frequency)
        { 
            // The status is stored first so it can be both checked and returned. Because
            // TestForError runs before the return, whatever it does with a failing status happens
            // before the caller sees the number.
            int returnValue = PInvoke.SetSelIndexSegmentCWFreq(_handle, Channel, Segment, Frequency);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// State is written by the native call, and that happens before TestForError sees the
        /// status. The caller therefore gets whatever value the native side left in State,
        /// whichever way the status turns out.
        /// </summary>
        public int GetSelIndexSegmentCWModeState( int Channel, int Segment, out int State)
        { 
            int returnValue = PInvoke.GetSelIndexSegmentCWModeState(_handle, Channel, Segment, out State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Any int is forwarded, and which codes the instrument accepts is decided on the native
        /// side. A rejected code shows up only in the returned status, as this wrapper does no
        /// validation.
        /// </summary>
        public int SetSelIndexSegmentCWModeState( int Channel, int Segment, int State)
        { 
            int returnValue = PInvoke.SetSelIndexSegmentCWModeState(_handle, Channel, Segment, State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This is the per-segment counterpart of GetIFBandwidth further down, which takes only
        /// Channel. The two reach different native entry points, so reading one does not read the
        /// other.
        /// </summary>
        public int GetSelIndexSegmentIFBandwidth( int Channel, int Segment, out double Bandwidth)
        { 
            int returnValue = PInvoke.GetSelIndexSegmentIFBandwidth(_handle, Channel, Segment, out Bandwidth);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Setting a segment's bandwidth goes to its own native entry point. SetIFBandwidth and
        /// SetIFBWidth are separate calls on the channel as a whole, and nothing here ties the
        /// channel value to the segment value.
        /// </summary>
        public int SetSelIndexSegmentIFBandwidth( int Channel, int Segment, double Bandwidth)
        { 
            int returnValue = PInvoke.SetSelIndexSegmentIFBandwidth(_handle, Channel, Segment, Bandwidth);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Power is addressed by three selectors: channel, segment and port. Reading both ports of
        /// segment 3 on channel 1 therefore takes two calls, for example (1, 3, 1, out p1) and (1,
        /// 3, 2, out p2).
        /// </summary>
        public int GetSelIndexSegmentPower( int Channel, int Segment, int Port, out double Power)
        { 
            int returnValue = PInvoke.GetSelIndexSegmentPower(_handle, Channel, Segment, Port, out Power);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Power is sent as a raw double for one channel, segment and port. Other ports of the same
        /// segment keep their own values unless they are set by separate calls.
        /// </summary>
        public int SetSelIndexSegmentPower( int Channel, int Segment, int Port, double Power)
        { 
            int returnValue = PInvoke.SetSelIndexSegmentPower(_handle, Channel, Segment, Port, Power);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Span_Type is read back as the plain int the native side reports. Passing that int to
        /// SetSelIndexSegmentSpanType restores it exactly, because neither direction translates the
        /// code.
        /// </summary>
        public int GetSelIndexSegmentSpanType( int Channel, int Segment, out int Span_Type)
        { 
            int returnValue = PInvoke.GetSelIndexSegmentSpanType(_handle, Channel, Segment, out Span_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetSelIndexSegmentSpanType( int Channel, int Segment, int Span_Type)
        { 
            int returnValue = PInvoke.SetSelIndexSegmentSpanType(_handle, Channel, Segment, Span_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Start and stop frequency are read by separate native calls. A caller that needs both
        /// makes two round trips, and nothing here ties the two reads together.
        /// </summary>
        public int GetSelIndexSegmentStartFreq( int Channel, int Segment, out double Frequency)
        { 
            int returnValue = PInvoke.GetSelIndexSegmentStartFreq(_handle, Channel, Segment, out Frequency);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Start and stop are set by separate calls, and this wrapper never compares them. Whether
        /// a start above the current stop is accepted is up to the native call, and the answer
        /// comes back as the status.
        /// </summary>
        public int SetSelIndexSegmentStartFreq( int Channel, int Segment, double Frequency)
        { 
            int returnValue = PInvoke.SetSelIndexSegmentStartFreq(_handle, Channel, Segment, Frequency);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This reads whether the chosen segment is on, as an int code. It is independent of the CW
        /// mode state read by GetSelIndexSegmentCWModeState, which is a different native entry
        /// point.
        /// </summary>
        public int GetSelIndexSegmentState( int Channel, int Segment, out int State)
        { 
            int returnValue = PInvoke.GetSelIndexSegmentState(_handle, Channel, Segment, out State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetSelIndexSegmentState( int Channel, int Segment, int State)
        { 
            int returnValue = PInvoke.SetSelIndexSegmentState(_handle, Channel, Segment, State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Step size is read on its own. This wrapper does not derive it from start, stop or sweep
        /// points, so any relation between them is whatever the native side reports.
        /// </summary>
        public int GetSelIndexSegmentStepFreq( int Channel, int Segment, out double Step_Size)
        { 
            int returnValue = PInvoke.GetSelIndexSegmentStepFreq(_handle, Channel, Segment, out Step_Size);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Setting the step and setting the point count are separate calls here. If the instrument
        /// links them, the other value changes on its side, and re-reading it through its getter
        /// shows the result.
        /// </summary>
        public int SetSelIndexSegmentStepFreq( int Channel, int Segment, double Step_Size)
        { 
            int returnValue = PInvoke.SetSelIndexSegmentStepFreq(_handle, Channel, Segment, Step_Size);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int GetSelIndexSegmentStopFreq( int Channel, int Segment, out double Frequency)
        { 
            int returnValue = PInvoke.GetSelIndexSegmentStopFreq(_handle, Channel, Segment, out Frequency);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetSelIndexSegmentStopFreq( int Channel, int Segment, double Frequency)
        { 
            int returnValue = PInvoke.SetSelIndexSegmentStopFreq(_handle, Channel, Segment, Frequency);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Nb_Point is returned as an int for one segment of one channel. Summing it over segments
        /// to get a channel total is left to the caller.
        /// </summary>
        public int GetSelIndexSegmentSweepPoints( int Channel, int Segment, out int Nb_Point)
        { 
            int returnValue = PInvoke.GetSelIndexSegmentSweepPoints(_handle, Channel, Segment, out Nb_Point);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The point count goes through without any range check. A count the native side refuses,
        /// such as zero or a negative value, comes back only through the status.
        /// </summary>
        public int SetSelIndexSegmentSweepPoints( int Channel, int Segment, int Nb_Point)
        { 
            int returnValue = PInvoke.SetSelIndexSegmentSweepPoints(_handle, Channel, Segment, Nb_Point);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Unlike the segment and channel calls above, this takes no Channel. Only the session
        /// handle selects what is read.
        /// </summary>
        public int GetHoldFunction(out int Hold)
        { 
            int returnValue = PInvoke.GetHoldFunction(_handle, out Hold);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Hold is an int code sent with just the session handle. Its effect is not tied to any one
        /// channel argument.
        /// </summary>
        public int SetHoldFunction( int Hold)
        { 
            int returnValue = PInvoke.SetHoldFunction(_handle, Hold);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// GetIFBWidth and GetIFBandwidth have the same shape, (Channel, out double), but they call
        /// different native entry points. Swapping one for the other is not guaranteed to give the
        /// same value.
        /// </summary>
        public int GetIFBWidth( int Channel, out double Bandwidth)
        { 
            int returnValue = PInvoke.GetIFBWidth(_handle, Channel, out Bandwidth);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This is the setter that pairs with GetIFBWidth. Use it together with GetIFBWidth, rather
        /// than mixing it with GetIFBandwidth, when you want to read back what you wrote.
        /// </summary>
        public int SetIFBWidth( int Channel, double Bandwidth)
        { 
            int returnValue = PInvoke.SetIFBWidth(_handle, Channel, Bandwidth);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This is the channel-wide bandwidth getter on the IFBandwidth entry point. Segment-level
        /// bandwidth is read separately through GetSelIndexSegmentIFBandwidth.
        /// </summary>
        public int GetIFBandwidth( int Channel, out double Bandwidth)
        { 
            int returnValue = PInvoke.GetIFBandwidth(_handle, Channel, out Bandwidth);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetIFBandwidth( int Channel, double Bandwidth)
        { 
            int returnValue = PInvoke.SetIFBandwidth(_handle, Channel, Bandwidth);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The enhancer state is read with no Channel argument, like the hold function, so only the
        /// session handle selects what is read.
        /// </summary>
        public int GetIFBandwidthEnhancerState(out int State)
        { 
            int returnValue = PInvoke.GetIFBandwidthEnhancerState(_handle, out State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetIFBandwidthEnhancerState( int State)
        { 
            int returnValue = PInvoke.SetIFBandwidthEnhancerState(_handle, State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The Simulate calls send only selectors and bring back nothing but the status. No
        /// measurement data crosses this wrapper.
        /// </summary>
        public int Simulate1Path2PortCalibrationForward ( int Channel)
        { 
            int returnValue = PInvoke.Simulate1Path2PortCalibrationForward(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This is the reverse-direction twin of the forward call above. Each direction is its own
        /// native entry point, so a caller wanting both makes two calls.
        /// </summary>
        public int Simulate1Path2PortCalibrationReverse ( int Channel)
        { 
            int returnValue = PInvoke.Simulate1Path2PortCalibrationReverse(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int Simulate1PortResponseCalibration ( int Channel)
        { 
            int returnValue = PInvoke.Simulate1PortResponseCalibration(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This takes only Channel; the port-specific variant,
        /// SimulatePort1PortResponseCalibrationBothPorts, adds Type_4_P. The two forms call
        /// separate native entry points.
        /// </summary>
        public int Simulate1PortResponseCalibrationBothPorts ( int Channel)
        { 
            int returnValue = PInvoke.Simulate1PortResponseCalibrationBothPorts(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Line_Type is read as an int code for the channel. The matching setter sends the same int
        /// back without translation.
        /// </summary>
        public int GetCalibrationLineType( int Channel, out int Line_Type)
        { 
            int returnValue = PInvoke.GetCalibrationLineType(_handle, Channel, out Line_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetCalibrationLineType( int Channel, int Line_Type)
        { 
            int returnValue = PInvoke.SetCalibrationLineType(_handle, Channel, Line_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int GetCalibrationLoadType( int Channel, out int Load_Type)
        { 
            int returnValue = PInvoke.GetCalibrationLoadType(_handle, Channel, out Load_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetCalibrationLoadType( int Channel, int Load_Type)
        { 
            int returnValue = PInvoke.SetCalibrationLoadType(_handle, Channel, Load_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The port is read as text into a caller-created StringBuilder, while SetCalibrationPort
        /// takes an int. A caller needing the number parses the text. The wrapper neither sizes nor
        /// clears the builder, so the caller gives it enough capacity, for example new
        /// StringBuilder(256), before the call.
        /// </summary>
        public int GetCalibrationPort( int Channel, System.Text.StringBuilder Port)
        { 
            int returnValue = PInvoke.GetCalibrationPort(_handle, Channel, Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The port is sent as an int here, but GetCalibrationPort returns text. Round-tripping a
        /// value needs a conversion on the caller's side.
        /// </summary>
        public int SetCalibrationPort( int Channel, int Port)
        { 
            int returnValue = PInvoke.SetCalibrationPort(_handle, Channel, Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Cal_Type is an int code; SetCalibrationType sends it back unchanged. The SetCalType
        /// methods further down reach other entry points that take their own extra parameters.
        /// </summary>
        public int GetCalibrationType( int Channel, out int Cal_Type)
        { 
            int returnValue = PInvoke.GetCalibrationType(_handle, Channel, out Cal_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetCalibrationType( int Channel, int Cal_Type)
        { 
            int returnValue = PInvoke.SetCalibrationType(_handle, Channel, Cal_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Data, Count and Return_Count go to the native call exactly as given. The wrapper never
        /// compares Count with Data.Length, so keeping Count within the array is the caller's job.
        /// Return_Count reports the count the native side gives back. Check it before using the
        /// entries of Data: for example, with Data = new double[400] and Count = 400, only the
        /// first Return_Count entries are reported as filled.
        /// </summary>
        public int GetCorrectionCoefficient( int Channel, int Coeff_Type, double[] Data, int Count, out int Return_Count)
        { 
            int returnValue = PInvoke.GetCorrectionCoefficient(_handle, Channel, Coeff_Type, Data, Count, out Return_Count);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Count tells the native side how many entries of Data to take. With Data.Length 10 and
        /// Count 4, only the first 4 are passed as meaningful; the wrapper does not trim or copy
        /// the array.
        /// </summary>
        public int SetCorrectionCoefficient( int Channel, int Coeff_Type, double[] Data, int Count)
        { 
            int returnValue = PInvoke.SetCorrectionCoefficient(_handle, Channel, Coeff_Type, Data, Count);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Sel_Port selects ports for the first 2-port calibration.
        /// SetSecond2PortCalibrationTo1Path2PortForward, further down, takes only Channel.
        /// </summary>
        public int SetFirst2PortTo1Path2PortCalibrationForward ( int Channel, int Sel_Port)
        { 
            int returnValue = PInvoke.SetFirst2PortTo1Path2PortCalibrationForward(_handle, Channel, Sel_Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetFirst2PortTo1Path2PortCalibrationReverse ( int Channel, int Sel_Port)
        { 
            int returnValue = PInvoke.SetFirst2PortTo1Path2PortCalibrationReverse(_handle, Channel, Sel_Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetFirst2PortToFull2PortCalibration ( int Channel, int Sel_Port)
        { 
            int returnValue = PInvoke.SetFirst2PortToFull2PortCalibration(_handle, Channel, Sel_Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulateFull1PortReflectionCalibration ( int Channel)
        { 
            int returnValue = PInvoke.SimulateFull1PortReflectionCalibration(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulateFull1PortReflectionCalibrationBothPorts ( int Channel)
        { 
            int returnValue = PInvoke.SimulateFull1PortReflectionCalibrationBothPorts(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulateFull2PortCalibration ( int Channel)
        { 
            int returnValue = PInvoke.SimulateFull2PortCalibration(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This takes only Channel. The Simulate Port variants below add a Type_4_P or Type_3_P
        /// selector, which is forwarded as an int without checks.
        /// </summary>
        public int SimulateFull4PCalibration ( int Channel)
        { 
            int returnValue = PInvoke.SimulateFull4PCalibration(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulatePort1Path2PortCalibrationForward ( int Channel, int Type_4_P)
        { 
            int returnValue = PInvoke.SimulatePort1Path2PortCalibrationForward(_handle, Channel, Type_4_P);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulatePort1Path2PortCalibrationReverse ( int Channel, int Type_4_P)
        { 
            int returnValue = PInvoke.SimulatePort1Path2PortCalibrationReverse(_handle, Channel, Type_4_P);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This variant takes a Port where the BothPorts form takes Type_4_P. Passing a port number
        /// into a Type_4_P parameter is not caught here, since both are plain ints.
        /// </summary>
        public int SimulatePort1PortResponseCalibration ( int Channel, int Port)
        { 
            int returnValue = PInvoke.SimulatePort1PortResponseCalibration(_handle, Channel, Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulatePort1PortResponseCalibrationBothPorts ( int Channel, int Type_4_P)
        { 
            int returnValue = PInvoke.SimulatePort1PortResponseCalibrationBothPorts(_handle, Channel, Type_4_P);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulatePortFull1PortReflectionCalibration ( int Channel, int Port)
        { 
            int returnValue = PInvoke.SimulatePortFull1PortReflectionCalibration(_handle, Channel, Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulatePortFull1PortReflectionCalibrationBothPorts ( int Channel, int Type_4_P)
        { 
            int returnValue = PInvoke.SimulatePortFull1PortReflectionCalibrationBothPorts(_handle, Channel, Type_4_P);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulatePortFull2PortCalibration ( int Channel, int Type_4_P)
        { 
            int returnValue = PInvoke.SimulatePortFull2PortCalibration(_handle, Channel, Type_4_P);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Type_3_P is the only 3-port selector among the Simulate calls. It goes straight through
        /// like the Type_4_P arguments of the methods above.
        /// </summary>
        public int SimulatePortFull3PortReflectionCalibration ( int Channel, int Type_3_P)
        { 
            int returnValue = PInvoke.SimulatePortFull3PortReflectionCalibration(_handle, Channel, Type_3_P);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulatePortTransFreqResponseCalibrationBothDirections ( int Channel, int Type_4_P)
        { 
            int returnValue = PInvoke.SimulatePortTransFreqResponseCalibrationBothDirections(_handle, Channel, Type_4_P);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulatePortTransFreqResponseCalibrationForward ( int Channel, int Type_4_P)
        { 
            int returnValue = PInvoke.SimulatePortTransFreqResponseCalibrationForward(_handle, Channel, Type_4_P);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulatePortTransFreqResponseCalibrationReverse ( int Channel, int Type_4_P)
        { 
            int returnValue = PInvoke.SimulatePortTransFreqResponseCalibrationReverse(_handle, Channel, Type_4_P);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This is the second 2-port setup and takes only Channel. Any dependence on an earlier
        /// SetFirst2Port call is enforced, if at all, by the native side.
        /// </summary>
        public int SetSecond2PortCalibrationTo1Path2PortForward ( int Channel)
        { 
            int returnValue = PInvoke.SetSecond2PortCalibrationTo1Path2PortForward(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetSecond2PortCalibrationTo1Path2PortReverse ( int Channel)
        { 
            int returnValue = PInvoke.SetSecond2PortCalibrationTo1Path2PortReverse(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetSecond2PortCalibrationToFull2Port ( int Channel)
        { 
            int returnValue = PInvoke.SetSecond2PortCalibrationToFull2Port(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulateTransFreqResponseCalibrationBothDirections ( int Channel)
        { 
            int returnValue = PInvoke.SimulateTransFreqResponseCalibrationBothDirections(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulateTransFreqResponseCalibrationForward ( int Channel)
        { 
            int returnValue = PInvoke.SimulateTransFreqResponseCalibrationForward(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SimulateTransFreqResponseCalibrationReverse ( int Channel)
        { 
            int returnValue = PInvoke.SimulateTransFreqResponseCalibrationReverse(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Aborting passes just Channel. Any calibration data collected so far is handled on the
        /// native side, and this class keeps nothing that would need resetting.
        /// </summary>
        public int AbortCalibration ( int Channel)
        { 
            int returnValue = PInvoke.AbortCalibration(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// PerformAutoCal is one native call that returns both a status and Status. AutoCalBegin
        /// and AutoCalContinue split the same work across calls that the caller drives.
        /// </summary>
        public int PerformAutoCal( int Channel, out int Status)
        { 
            int returnValue = PInvoke.PerformAutoCal(_handle, Channel, out Status);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Begin and Continue each return Status. This wrapper does not loop, so calling
        /// AutoCalContinue again until Status shows completion is the caller's job.
        /// </summary>
        public int AutoCalBegin( int Channel, out int Status)
        { 
            int returnValue = PInvoke.AutoCalBegin(_handle, Channel, out Status);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int AutoCalContinue( int Channel, out int Status)
        { 
            int returnValue = PInvoke.AutoCalContinue(_handle, Channel, out Status);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This is a separate entry point from GetECALUseTrueThruState, even though it has the same
        /// (Channel, out int State) shape.
        /// </summary>
        public int GetAutocalCALBUseTrueThruState( int Channel, out int State)
        { 
            int returnValue = PInvoke.GetAutocalCALBUseTrueThruState(_handle, Channel, out State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetAutocalCALBUseTrueThruState( int Channel, int State)
        { 
            int returnValue = PInvoke.SetAutocalCALBUseTrueThruState(_handle, Channel, State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Lrl_Port_Pair is forwarded as an int. The 4-port LRL variant below takes the same kind
        /// of argument but calls a different native entry point.
        /// </summary>
        public int SetCalTypeToFull3PortLRL ( int Channel, int Lrl_Port_Pair)
        { 
            int returnValue = PInvoke.SetCalTypeToFull3PortLRL(_handle, Channel, Lrl_Port_Pair);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetCalTypeToFull4Port ( int Channel)
        { 
            int returnValue = PInvoke.SetCalTypeToFull4Port(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Cal_Type_4_P picks the 4-port auto-calibration type. SetCalTypeToFull4Port, just above,
        /// takes no such selector.
        /// </summary>
        public int SetCalTypeToFull4PortAutoCal ( int Channel, int Cal_Type_4_P)
        { 
            int returnValue = PInvoke.SetCalTypeToFull4PortAutoCal(_handle, Channel, Cal_Type_4_P);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetCalTypeToFull4PortLRL ( int Channel, int Lrl_Port_Pair)
        { 
            int returnValue = PInvoke.SetCalTypeToFull4PortLRL(_handle, Channel, Lrl_Port_Pair);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int GetCalibrationMethod( int Channel, out int Calm_Method)
        { 
            int returnValue = PInvoke.GetCalibrationMethod(_handle, Channel, out Calm_Method);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetCalibrationMethod( int Channel, int Calm_Method)
        { 
            int returnValue = PInvoke.SetCalibrationMethod(_handle, Channel, Calm_Method);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The InitiateCollection calls each start one standard's measurement on a port. The
        /// wrapper does not record which standards have been collected, so sequencing them before
        /// InitiateCorrectionCoefficientCalculation is the caller's job.
        /// </summary>
        public int InitiateCollectionIsolationData ( int Channel, int Sel_Port)
        { 
            int returnValue = PInvoke.InitiateCollectionIsolationData(_handle, Channel, Sel_Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int InitiateCollectionLoadData ( int Channel, int Sel_Port)
        { 
            int returnValue = PInvoke.InitiateCollectionLoadData(_handle, Channel, Sel_Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int InitiateCollectionOpenData ( int Channel, int Sel_Port)
        { 
            int returnValue = PInvoke.InitiateCollectionOpenData(_handle, Channel, Sel_Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int InitiateCollectionShortData ( int Channel, int Sel_Port)
        { 
            int returnValue = PInvoke.InitiateCollectionShortData(_handle, Channel, Sel_Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Short_Standard picks among short standards. Unlike the plain InitiateCollectionShortData
        /// above, this variant sends that extra int.
        /// </summary>
        public int InitiateCollectionShortXData ( int Channel, int Sel_Port, int Short_Standard)
        { 
            int returnValue = PInvoke.InitiateCollectionShortXData(_handle, Channel, Sel_Port, Short_Standard);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Sliding_Load adds a selector for the sliding-load position or standard, forwarded as an
        /// int. Each call with a different value is a separate native call.
        /// </summary>
        public int InitiateCollectionSlidingLoadData ( int Channel, int Sel_Port, int Sliding_Load)
        { 
            int returnValue = PInvoke.InitiateCollectionSlidingLoadData(_handle, Channel, Sel_Port, Sliding_Load);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int InitiateCollectionThruData ( int Channel, int Sel_Port)
        { 
            int returnValue = PInvoke.InitiateCollectionThruData(_handle, Channel, Sel_Port);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Connector type is kept per channel and per port. Reading ports 1 and 2 of channel 1
        /// takes two calls.
        /// </summary>
        public int GetConnectorType( int Channel, int Port, out int Connector_Type)
        { 
            int returnValue = PInvoke.GetConnectorType(_handle, Channel, Port, out Connector_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetConnectorType( int Channel, int Port, int Connector_Type)
        { 
            int returnValue = PInvoke.SetConnectorType(_handle, Channel, Port, Connector_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This takes only Channel. Nothing in this class checks that the collection calls it
        /// depends on have already run, so a missing prerequisite appears only in the returned
        /// status.
        /// </summary>
        public int InitiateCorrectionCoefficientCalculation ( int Channel)
        { 
            int returnValue = PInvoke.InitiateCorrectionCoefficientCalculation(_handle, Channel);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Orientation is an int code per channel. The same int can be passed back to
        /// SetECALOrientation without conversion.
        /// </summary>
        public int GetECALOrientation( int Channel, out int Ecal_Orientation)
        { 
            int returnValue = PInvoke.GetECALOrientation(_handle, Channel, out Ecal_Orientation);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetECALOrientation( int Channel, int Ecal_Orientation)
        { 
            int returnValue = PInvoke.SetECALOrientation(_handle, Channel, Ecal_Orientation);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int GetECALState( int Channel, out int State)
        { 
            int returnValue = PInvoke.GetECALState(_handle, Channel, out State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetECALState( int Channel, int State)
        { 
            int returnValue = PInvoke.SetECALState(_handle, Channel, State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int GetECALUseTrueThruState( int Channel, out int State)
        { 
            int returnValue = PInvoke.GetECALUseTrueThruState(_handle, Channel, out State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetECALUseTrueThruState( int Channel, int State)
        { 
            int returnValue = PInvoke.SetECALUseTrueThruState(_handle, Channel, State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The definition comes back as text in a caller-sized StringBuilder, while
        /// SetFlexibleDefinition takes two ints. Reading and writing therefore use different forms.
        /// </summary>
        public int GetFlexibleDefinition( int Channel, System.Text.StringBuilder Cal_Def)
        { 
            int returnValue = PInvoke.GetFlexibleDefinition(_handle, Channel, Cal_Def);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Caltype and Param are both ints and go through in that order. Swapping them compiles,
        /// because they share a type.
        /// </summary>
        public int SetFlexibleDefinition( int Channel, int Caltype, int Param)
        { 
            int returnValue = PInvoke.SetFlexibleDefinition(_handle, Channel, Caltype, Param);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// This sends only Param, with no Caltype, to a separate native entry point from
        /// SetFlexibleDefinition.
        /// </summary>
        public int SetFlexibleDefinitionCustom( int Channel, int Param)
        { 
            int returnValue = PInvoke.SetFlexibleDefinitionCustom(_handle, Channel, Param);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int GetFlexibleDefinitionState( int Channel, out int State)
        { 
            int returnValue = PInvoke.GetFlexibleDefinitionState(_handle, Channel, out State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetFlexibleDefinitionState( int Channel, int State)
        { 
            int returnValue = PInvoke.SetFlexibleDefinitionState(_handle, Channel, State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The isolation coefficient state is a per-channel int read through its own entry point.
        /// The isolation data collection above is a separate step.
        /// </summary>
        public int GetIsolationCoefficientState( int Channel, out int State)
        { 
            int returnValue = PInvoke.GetIsolationCoefficientState(_handle, Channel, out State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetIsolationCoefficientState( int Channel, int State)
        { 
            int returnValue = PInvoke.SetIsolationCoefficientState(_handle, Channel, State);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Band 1 and band 2 reflection types are separate native calls. Setting one leaves the
        /// other untouched as far as this wrapper is concerned.
        /// </summary>
        public int GetLRLBand1ReflectionType( int Channel, out int Cal_Element)
        { 
            int returnValue = PInvoke.GetLRLBand1ReflectionType(_handle, Channel, out Cal_Element);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetLRLBand1ReflectionType( int Channel, int Cal_Element)
        { 
            int returnValue = PInvoke.SetLRLBand1ReflectionType(_handle, Channel, Cal_Element);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int GetLRLBand2ReflectionType( int Channel, out int Cal_Element)
        { 
            int returnValue = PInvoke.GetLRLBand2ReflectionType(_handle, Channel, out Cal_Element);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetLRLBand2ReflectionType( int Channel, int Cal_Element)
        { 
            int returnValue = PInvoke.SetLRLBand2ReflectionType(_handle, Channel, Cal_Element);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The breakpoint frequency is a double per channel. The CALB variant below,
        /// GetLRLCALBBreakpointFrequency, is a different entry point.
        /// </summary>
        public int GetLRLBreakpointFrequency( int Channel, out double Frequency)
        { 
            int returnValue = PInvoke.GetLRLBreakpointFrequency(_handle, Channel, out Frequency);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetLRLBreakpointFrequency( int Channel, double Frequency)
        { 
            int returnValue = PInvoke.SetLRLBreakpointFrequency(_handle, Channel, Frequency);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The CALB methods mirror the LRL ones above but call their own native entry points.
        /// Setting the non-CALB value does not set the CALB one here.
        /// </summary>
        public int GetLRLCALBBand1ReflectionType( int Channel, out int Cal_Element)
        { 
            int returnValue = PInvoke.GetLRLCALBBand1ReflectionType(_handle, Channel, out Cal_Element);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetLRLCALBBand1ReflectionType( int Channel, int Cal_Element)
        { 
            int returnValue = PInvoke.SetLRLCALBBand1ReflectionType(_handle, Channel, Cal_Element);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int GetLRLCALBBand2ReflectionType( int Channel, out int Cal_Element)
        { 
            int returnValue = PInvoke.GetLRLCALBBand2ReflectionType(_handle, Channel, out Cal_Element);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetLRLCALBBand2ReflectionType( int Channel, int Cal_Element)
        { 
            int returnValue = PInvoke.SetLRLCALBBand2ReflectionType(_handle, Channel, Cal_Element);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int GetLRLCALBBreakpointFrequency( int Channel, out double Frequency)
        { 
            int returnValue = PInvoke.GetLRLCALBBreakpointFrequency(_handle, Channel, out Frequency);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetLRLCALBBreakpointFrequency( int Channel, double Frequency)
        { 
            int returnValue = PInvoke.SetLRLCALBBreakpointFrequency(_handle, Channel, Frequency);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Device is an extra selector within the channel for the CALB device settings. It is
        /// forwarded as an int with no range check.
        /// </summary>
        public int GetLRLCALBDeviceType( int Channel, int Device, out int Device_Type)
        { 
            int returnValue = PInvoke.GetLRLCALBDeviceType(_handle, Channel, Device, out Device_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetLRLCALBDeviceType( int Channel, int Device, int Device_Type)
        { 
            int returnValue = PInvoke.SetLRLCALBDeviceType(_handle, Channel, Device, Device_Type);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Line data collection is started per device. Its result is used on the native side, and
        /// nothing here holds it.
        /// </summary>
        public int LRLCALBInitiateCollectionLineData ( int Channel, int Device)
        { 
            int returnValue = PInvoke.LRLCALBInitiateCollectionLineData(_handle, Channel, Device);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Length is read per channel and device as a raw double, with no unit conversion.
        /// </summary>
        public int GetLRLCALBLineLength( int Channel, int Device, out double Length)
        { 
            int returnValue = PInvoke.GetLRLCALBLineLength(_handle, Channel, Device, out Length);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetLRLCALBLineLength( int Channel, int Device, double Length)
        { 
            int returnValue = PInvoke.SetLRLCALBLineLength(_handle, Channel, Device, Length);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// Loss is a per-device double. Like length, it goes through untouched.
        /// </summary>
        public int GetLRLCALBLineLoss( int Channel, int Device, out double Loss)
        { 
            int returnValue = PInvoke.GetLRLCALBLineLoss(_handle, Channel, Device, out Loss);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetLRLCALBLineLoss( int Channel, int Device, double Loss)
        { 
            int returnValue = PInvoke.SetLRLCALBLineLoss(_handle, Channel, Device, Loss);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// The C1 coefficient is addressed by channel, device and port. One device's coefficients
        /// on two ports therefore take two calls.
        /// </summary>
        public int GetLRLCALBMatchC1( int Channel, int Device, int Port, out double Coef)
        { 
            int returnValue = PInvoke.GetLRLCALBMatchC1(_handle, Channel, Device, Port, out Coef);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        public int SetLRLCALBMatchC1( int Channel, int Device, int Port, double Coef)
        { 
            int returnValue = PInvoke.SetLRLCALBMatchC1(_handle, Channel, Device, Port, Coef);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

        /// <summary>
        /// C2 takes the same three selectors as GetLRLCALBMatchC1 and differs only in the native
        /// entry point it calls.
        /// </summary>
        public int GetLRLCALBMatchC2( int Channel, int Device, int Port, out double Coef)
        { 
            int returnValue = PInvoke.GetLRLCALBMatchC2(_handle, Channel, Device, Port, out Coef);
            PInvoke.TestForError(_handle, returnValue);
            return returnValue;
        }

    }

}
