using System;

namespace InstrumentDrivers
{
 /// <summary>
 /// Every value in this class is a C# const, so it is copied into each calling assembly at compile
 /// time. Changing a number here has no effect on a caller until that caller is rebuilt.
 /// </summary>
 public class norneliaConstants
 {
  ///
  /// Constant declarations for nornelia drivers.
  ///
  /// Software timer constants
        public const uint TmoImmediate = 0; // Immediate time out 
        /// <summary>
        /// This is the largest uint, 4294967295, and it is the opposite end of the range from
        /// TmoImmediate at 0. The cast is redundant because the literal already fits in uint.
        /// </summary>
        public const uint TmoInfiny = (uint) 0xFFFFFFFF; // Infinite time out 
        /// Constants for Do_action
        public const int ActionReset = 0; //Reset real instrument
        public const int ActionConfig = 1; // Config real instrument from driver
        public const int ActionMeasure = 2; // Launch real measurement
        /// <summary>
        /// These trace parameters are positions, not port numbers: S11 is 0 and S22 is 3. Inserting
        /// a new parameter in the middle would shift every later code.
        /// </summary>
        public const int TracesparamS11 = 0; // S11
        public const int TracesparamS12 = 1; // S12
        public const int TracesparamS21 = 2; // S21
        public const int TracesparamS22 = 3; // S22
        // Constants for State_switch
        public const int State0 = 0; // Get current state
        public const int State1 = 1; // Set current state
        // Constants for AveragetypePoin_setget and AveragetypeSwe_setget
        public const int AveragetypePoin = 0; // averaging point by point of trace
        public const int AveragetypeSwe = 1; // average sweep by sweep
        // Constants for Conversiontype_setget
        public const int ConversiontypeZref = 0; // Zcomp, Zmagn, Zimag, Zreal
        public const int ConversiontypeZtr = 1; // Zcomp, Zmagn, Zimag, Zreal
        public const int ConversiontypeYref = 2; // Ycomp, Ymagn, Yimag, Yreal
        public const int ConversiontypeYtr = 3; // Ycomp, Ymagn, Yimag, Yreal
        public const int ConversiontypeInv = 4; // Scomp, Smagn, Sdb, Sphase, swr
        // Constants for Compressrefposition_setget
        public const int CompressrefMaxg = 0; // maximum gain
        public const int CompressrefPhol = 1; // 0o phase
        public const int CompressrefPin = 2; // 0 dBm input level
        // Constants for 4portcaltype_setget
        public const int _4portcaltype12 = 0; // Full 1 ; S12 and S21 2 port calibration
        public const int _4portcaltype13 = 1; // S13 and S31 2 port calibration
        public const int _4portcaltype14 = 2; // S14 and S41 2 port calibration
        public const int _4portcaltype23 = 3; // S23 and S32 2 port calibration
        public const int _4portcaltype24 = 4; // S24 and S42 2 port calibration
        public const int _4portcaltype34 = 5; // S34 and S43 2 port calibration
        // Constants for S3portcaltype_setget
        public const int _3portcaltype123 = 0; // Full 3 ; S12, S13 and S23 2 port calibration
        public const int _3portcaltype124 = 1; // S12, S14 and S24 2 port calibration
        public const int _3portcaltype134 = 2; // S13, S14 and S34 2 port calibration
        public const int _3portcaltype234 = 3; // S23, S24 and S34 2 port calibration
        //Constant for TDR_position_setget
        public const int PositionNone = 0; // off, display normal test values
        public const int PositionUpper = 1; // display test value on upper position
        public const int PositionLower = 2; // display test value on lower position
        // Constants for Mathdisplay_setget
        public const int MathdisplayData = 0; // display only data 
        public const int MathdisplayMem = 1; // display only memory 
        public const int MathdisplayDtm = 2; // display data and memory 
        public const int MathdisplayDmm = 3; // display data minus memory 
        public const int MathdisplayOff = 4; // option off 
        // Constants for Mathfunction_setget
        public const int MathfunctionAdd = 0; // addition  operation
        public const int MathfunctionSubt = 1; // subtraction operation
        public const int MathfunctionMult = 2; // multiplication data * memory
        public const int MathfunctionDiv = 3; // division data / memory 
        //Constants for highest tracenumber
        public const int TracenumberTr1 = 0; // trace 1
        public const int TracenumberTr2 = 1; // trace 2
        public const int TracenumberTr3 = 2; // trace 3
        public const int TracenumberTr4 = 3; // trace 4
        public const int TracenumberTr5 = 4; // trace 5
        public const int TracenumberTr6 = 5; // trace 6
        public const int TracenumberTr7 = 6; // trace 7
        public const int TracenumberTr8 = 7; // trace 8
        public const int TracenumberTr9 = 8; // trace 9
        public const int TracenumberTr10 = 9; // trace 10
        public const int TracenumberTr11 = 10; // trace 11
        public const int TracenumberTr12 = 11; // trace 12
        public const int TracenumberTr13 = 12; // trace 13
        public const int TracenumberTr14 = 13; // trace 14
        public const int TracenumberTr15 = 14; // trace 15
        public const int TracenumberTr16 = 15; // trace 16
        // Constants for Datatype_read
        public const int DatatypeData = 0; // result sent is DATA
        public const int DatatypeDmm = 1; // result sent is DMM
	    // Constants for Nxndirection_setget
	    public const int NxndirectionFor = 0; // forward 
	    public const int NxndirectionRev = 1; // reverse
        // Constants for Nxndevice_setget
	    public const int NxndeviceDev1 = 0; // Device #1
        public const int NxndeviceDev2 = 1; // Device #2
        public const int NxndeviceDev3 = 2; // Device #3
        public const int NxndeviceDev12 = 3; // device #1 and #2
        public const int NxndeviceDev13 = 4; // device #1 and #3
        public const int NxndeviceDev23 = 5; // device #2 and #3
	    // Constants for Fsimnetworkmode_setget
	    public const int FsimnetworkmodeEmb = 0; // Embedding network mode
	    public const int FsimnetworkmodeDeem = 1; // De-Embedding network mode
        // Constants for TRACEUTILITY:STATE:TRACE n TH DEFINE PORT
        public const int TracedefineportPort1 = 0; // Port 1
        public const int TracedefineportPort2 = 1; // Port 2
        // Constants for Port_setget
        public const int PortPort1 = 0; // port1
        public const int PortPort2 = 1; // port2
        public const int PortPort3 = 2; // port3
        public const int PortPort4 = 3; // port4
	    // Constants for Fsimnetworkswap_setget
	    public const int FsimnetworkswapFals = 0; // Do not swap ports 1 and 2
	    public const int FsimnetworkswapTrue = 1; // Swap ports 1 and 2
	    // Constants for Fsimntype_setget
	    public const int FsimnetworktypeLscp = 0; // Series L - Shunt C
        public const int FsimnetworktypeCslp = 1; // Shunt C - Series L
        public const int FsimnetworktypeCpls = 2; // Shunt C - Parallel L
        public const int FsimnetworktypeLpcs = 3; // Parallel L - Series C
        public const int FsimnetworktypeRs = 4; // Series R
        public const int FsimnetworktypeRp = 5; // Parallel R
        public const int FsimnetworktypeTl = 6; // Transmission Line
        public const int FsimnetworktypeS2p = 7; // S2P 
	    // Constants for Nxnmethod_setget
	    public const int NetworkextractionmethodA = 0; // Method A
	    public const int NetworkextractionmethodB = 1; // Method B
	    public const int NetworkextractionmethodC = 2; // Method C
	    public const int NetworkextractionmethodD = 3; // Method D
	    public const int NetworkextractionmethodE = 4; // Method E
	    public const int NetworkextractionmethodF = 5; // Method F
	    public const int NetworkextractionmethodG = 6; // Method G
	    // constants for Portpair_setget
	    public const int PortpairPort12 = 0; // port pair 1 and 2
	    public const int PortpairPort13 = 1; // port pair 1 and 3
	    public const int PortpairPort14 = 2; // port pair 1 and 4
	    public const int PortpairPort23 = 3; // port pair 2 and 3
	    public const int PortpairPort24 = 4; // port pair 2 and 4
	    public const int PortpairPort34 = 5; // port pair 3 and 4
	    // Constants for Grpdtraceorder_setget
	    public const int GrpdtraceorderGrpd = 0; // Perform averaging on group delay before impedance
	    public const int GrpdtraceorderTrac = 1; // Perform averaging on impedance before group delay
	    // Constants for Imprefoder_setget and RefimpOrder_setget
	    public const int ImpreforderImp = 0; // Imp, Ref
	    public const int ImpreforderRef = 1; // Ref, Imp
	    // Constants for Dielectrictype_setget
	    public const int DielectrictypeAir = 0; // Air
	    public const int DielectrictypeMicro = 1; // Microstrip
	    public const int DielectrictypeOther = 2; // Other
	    public const int DielectrictypePoly = 3; // Polyethylene
	    public const int DielectrictypeTeflon = 4; // Teflon
	    // Constants for Linetype_setget
	    public const int LinetypeCoax = 0; // Coaxial line
	    public const int LinetypeNondis = 1; // Not Dispersive
	    public const int LinetypeWave = 2; // Waveguide line
	    public const int LinetypeMicro = 3; // Microstrip
	    // Constants for Auto_setget
	    public const int AutoAuto = 0; // Automatic choice
	    public const int AutoOther = 1; // Others methods
	    // Constants for Pickmarkerexplore_setget
	    public const int ExploremethodMagph = 0; // Magnitude and Phase algorithm used for peak detection
	    public const int ExploremethodPhase = 1; // Phase only used for peak detection
	    public const int ExploremethodUser = 2; // User-selected resonance explore type
	    // Constants for TDR:TIME:SHAPE
	    public const int ShapeMin = 0; // Minimum
        public const int ShapeNom = 1; // Normal
        public const int ShapeWide = 2; // Wide
        public const int ShapeMax = 3; // Maximum
        public const int ShapeDch = 4; // Dolph-Chebyshev
        public const int ShapeKbe = 5; // Kaiser-Bessel
	    // Constants for Timedomainoption_setget
	    public const int TimedomainstateOn = 0; // Time domain on
	    public const int TimedomainstateOff = 1; // Time domain off
	    public const int TimedomainstateDisp = 2; // Time domain reflection calculation on but noon display
	    // Constants for Frespon_setget
	    public const int ResponseImp = 0; // Impulse response
	    public const int ResponseStep = 1; // Step response
        // Constants for Autowindow_setget
        public const int TriplengthOne = 0; // One span
        public const int TriplengthRound = 1; // Round trip
        public const int TriplengthAuto = 2; // Automatic option
        // Constants for TDR:POINT:TDR:MODE
        public const int TimedomaintypeFreq = 0; // Frequency domain (reflection)
        public const int TimedomaintypeFreqgate = 1; // Gated Reflection
        public const int TimedomaintypeLow = 2; // Reflection lowpass (scalar)
        public const int TimedomaintypeBand = 3; // Lowpass (scalar)
        // Constants for TDR:POINT:TDR:UNIT
        public const int TimedomainunitTime = 0; // Time
        public const int TimedomainunitDist = 1; // Distance
        // Constants for TDR:POINT:TDR:SHAPE
        public const int TimedomainshapeRect = 0; // Rectangular
        public const int TimedomainshapeNom = 1; // Nominal
        public const int TimedomainshapeLow = 2; // Low
        public const int TimedomainshapeMin = 3; // Minimum
        public const int TimedomainshapeDch = 4; // Dolph-Chebyshev
        public const int TimedomainshapeKbe = 5; // Kaiser-Bessel
        // Constants for DISPLAYLAYOUT
        public const int DisplaylayoutR1c1 = 0; // R=1 C=1
        public const int DisplaylayoutR1c2 = 1; // R=1 C=2
        public const int DisplaylayoutR2c1 = 2; // R=2 C=1
        public const int DisplaylayoutR1c3 = 3; // R=1 C=3
        public const int DisplaylayoutR3c1 = 4; // R=3 C=1
        /// <summary>
        /// The C2x1 and R2x1 forms are uneven layouts, placed between the 3-cell and 4-cell grids
        /// in the sequence.
        /// </summary>
        public const int DisplaylayoutR2c2c1 = 5; // R=2 C=2x1
        public const int DisplaylayoutR2c1c2 = 6; // R=2 C=1x2
        public const int DisplaylayoutC2r2r1 = 7; // C=2 R=2x1
        public const int DisplaylayoutC2r1r2 = 8; // C=2 R=1x2
        public const int DisplaylayoutR1c4 = 9; // R=1 C=4
        public const int DisplaylayoutR4c1 = 10; // R=4 C=1
        public const int DisplaylayoutR2c2 = 11; // R=2 C=2
        public const int DisplaylayoutR2c3 = 12; // R=2 C=3
        public const int DisplaylayoutR3c2 = 13; // R=3 C=2
        public const int DisplaylayoutR2c4 = 14; // R=2 C=4
        public const int DisplaylayoutR4c2 = 15; // R=4 C=2
        public const int DisplaylayoutR3c3 = 16; // R=3 C=3
        public const int DisplaylayoutR5c2 = 17; // R=5 C=2
        public const int DisplaylayoutR2c5 = 18; // R=2 C=5
        public const int DisplaylayoutR4c3 = 19; // R=4 C=3
        public const int DisplaylayoutR3c4 = 20; // R=3 C=4
        public const int DisplaylayoutR4c4 = 21; // R=4 C=4
        // Constants for AnalogOutputMode_setget
        public const int AnalogoutputmodeHor = 0; // mode horizontal sweep
        public const int AnalogoutputmodeDriv = 1; // mode voltage display driver
        public const int AnalogoutputmodeTtl = 2; // mode TTL signal
        //Constants for Analogoutputttl_setget
        public const int AnalogoutputttltypeLow = 0; // low pulse
        public const int AnalogoutputttltypeHigh = 1; // high pulse
        public const int AnalogoutputttltypeLpulse = 2; // negative steep pulse
        public const int AnalogoutputttltypeHpulse = 3; // positive steep pulse
        // Constants for Polarity2_setget
        public const int Polarity2Pos = 0; // positive logic (high pulse>low state)
        public const int Polarity2Neg = 1; // negative logic (high pulse<low state)
        // Constants for Dataformat_setget
        public const int DataformatAsc = 0; // ASCII transfer mode
        public const int DataformatReal = 1; // binary transfer mode
        public const int DataformatReal32 = 2; // Real32 transfer mode
        // Constants for Border_setget
        public const int BorderformatNorm = 0; // normal mode byte order
        public const int BorderformatSwap = 1; // swap mode byte order
        // Constants for FrequUnitMemory_setget
        public const int FrequnitHz = 0; // Hertz
        public const int FrequnitKhz = 1; // KiloHertz
        public const int FrequnitMhz = 2; // megahertz
        public const int FrequnitGhz = 3; // gigahertz
	    // constants for Snpformat_setget
	    public const int SnpparamLinph = 0; // Lin Mag Phase
        public const int SnpparamLogph = 1; // Log Mag Phase
        public const int SnpparamReim = 2; // Real Imag
        // Constants for TraceFormat_setget
        public const int TraceformatGdel = 0; // Group delay
        public const int TraceformatImag = 1; // Imaginary part
        public const int TraceformatLinph = 2; // Linear magnitude + phase
        public const int TraceformatLogph = 3; // Logarithmic magnitude + phase
        public const int TraceformatMlin = 4; // Linear magnitude
        public const int TraceformatMlog = 5; // Logarithmic magnitude
        public const int TraceformatPhas = 6; // Unwrapped phase
        public const int TraceformatPlin = 7; // Linear polar
        public const int TraceformatPlincomp = 8; // Linear polar log compensate
        public const int TraceformatPlog = 9; // Logarithmic polar
        public const int TraceformatPlogcomp = 10; // Logarithmic polar log compensate
        public const int TraceformatPwri = 11; // Power ref dBW
        public const int TraceformatPwro = 12; // Power transmitted dBW
        public const int TraceformatReal = 13; // Real part
        public const int TraceformatReim = 14; // Real + imaginary part
        public const int TraceformatSadcomp = 15; // SAD(lin) ended with Comp
        public const int TraceformatSadlin = 16; // SAD + Linear
        public const int TraceformatSadlog = 17; // SAD + Log
        public const int TraceformatSadm = 18; // SAD
        public const int TraceformatScomp = 19; // Lin Mag ended with Comp
        public const int TraceformatSlin = 20; // Lin Magnitude
        public const int TraceformatSlog = 21; // Log Magnitude
        public const int TraceformatSmit = 22; // Smith impedance
        public const int TraceformatSwr = 23; // Standing wave ratio
        public const int TraceformatZcomp = 24; // Zcomp
        public const int TraceformatZimag = 25; // Zimag inductance
        public const int TraceformatZmagn = 26; // Zmagn
        public const int TraceformatZreal = 27; // Zreal resistance
        // Constants for DisplaySize_setget
        public const int DisplaysizeMax = 0; // Traces dominate
        public const int DisplaysizeNorm = 1; // Equal proportions
        // Constants for Chartmode_setget
        public const int ChartmodeMagp = 0; // Magnitude and phase
        public const int ChartmodeMags = 1; // Relative amplitude and phase
        // Constants for Hardcopycolor_setget
        public const int HardcopycolorNorm = 0; // normal mode
        public const int HardcopycolorInv = 1; // invert mode
        public const int HardcopycolorBwhit = 2; // BlackOnWhite mode
	    // Topology_setget
	    public const int TopologyMap12 = 0; // S12_S21
        public const int TopologyMap21 = 1; // S21_S12
        public const int TopologyMap13 = 2; // S13_S31
        public const int TopologyMap31 = 3; // S31_S13
        public const int TopologyMap23 = 4; // S23_S32
        public const int TopologyMap32 = 5; // S32_S23
        public const int TopologyMap14 = 6; // S14_S41
        public const int TopologyMap41 = 7; // S41_S14
        public const int TopologyMap24 = 8; // S24_S42
        public const int TopologyMap42 = 9; // S42_S24
        public const int TopologyMap34 = 10; // S34_S43
        public const int TopologyMap43 = 11; // S43_S34
        // Topology1_setget
        public const int Topology1Map1 = 0; // S11_S22_S21_S12
        public const int Topology1Map2 = 1; // S22_S11_S12_S21
        public const int Topology1Map3 = 2; // S11_S22_S12_S21
        public const int Topology1Map4 = 3; // S22_S11_S21_S12
        // MarkerMemory_write, MksearchSign_setget and MksearchStart_setget
        public const int MksearchMax = 0; // maximum value
        public const int MksearchMin = 1; // minimum value
        public const int MksearchPeak = 2; // peak value
        public const int MksearchTarg = 3; // target value
        // MarkerMemory_write and MksearchExcur_setget
        public const int PolarityPos = 0; // positive
        public const int PolarityNeg = 1; // negative
        public const int PolarityBoth = 2; // both
        // MarkerMemory_write, MksearchSign_setget and MksearchStart_setget
        public const int PeaksearchPeak = 0; // peak 
        public const int PeaksearchLeft = 1; // left edge 
        public const int PeaksearchRight = 2; // right edge 
        // MarkerMemory_write, MksearchSign_setget and MksearchStart_setget
        public const int TargetsearchTarg = 0; // target
        public const int TargetsearchLeft = 1; // left edge 
        public const int TargetsearchRight = 2; // right edge 
        // MarkerMemory_write and MarkerPosition_setget
        public const int MkpositionCent = 0; // center frequency
        public const int MkpositionRef = 1; // reference level
        public const int MkpositionStar = 2; // start frequency
        public const int MkpositionStop = 3; // stop frequency
        //Constants for Actionexternaldevice_setget
        public const int ExternalmoduletypeOff = 0; // No tested device
        public const int ExternalmoduletypeBband = 1; // Base band test mode
        public const int ExternalmoduletypeModbb = 2; // Module Base band test mode
        // Constants for bandpass_setget
        public const int BbmodulelevelingtypeIflev = 0; // IF test type
        public const int BbmodulelevelingtypeRflev = 1; // RF level set test type
        // Constants for KITLINE:TYPE
        public const int KitlinetypeCoax = 0; // Coax
        public const int KitlinetypeNondis = 1; // Non-Dispersive
        public const int KitlinetypeWave = 2; // Waveguide
        // Constants for Calmode_setget
        public const int CalibrationmodeSolx = 0; // SOLX 1 path 2 ports calibration
        public const int CalibrationmodeSslt = 1; // S3302 2 paths 2 ports calibration
        public const int CalibrationmodeSsst = 2; // S3303 4 paths 2 ports calibration
        // Constants for Calconnectors_setget
        public const int CalconnectorsCid2 = 0; // 3.5 mm (f)
        public const int CalconnectorsCid3 = 1; // 7 mm
        public const int CalconnectorsCidk = 2; // K
        public const int CalconnectorsCidn = 3; // Type-N 50 ohm (f)
        public const int CalconnectorsCids = 4; // 3.5 mm (m)
        public const int CalconnectorsCidt = 5; // 3.5 mm C 8355
        public const int CalconnectorsCidv = 6; // APC 3.5-D 11900D
        public const int CalconnectorsCid1 = 7; // Type-N 50 ohm (m)
        public const int CalconnectorsCid716 = 8; // APC 7-mm
        public const int CalconnectorsCidg = 9; // 2-mm 85056D
        public const int CalconnectorsCidn75 = 10; // Type-N 75 ohm (f)
        public const int CalconnectorsCidwr10 = 11; // WR-10 Waveguide
        public const int CalconnectorsCidwr12 = 12; // WR-12 Waveguide
        public const int CalconnectorsCidwr15 = 13; // WR-15 Waveguide
        /// <summary>
        /// The eight user-defined connectors occupy 14 to 21 in a single run. User connector n is
        /// 13+n.
        /// </summary>
        public const int CalconnectorsCidu1 = 14; // User defined connector 1
        public const int CalconnectorsCidu2 = 15; // User defined connector 2
        public const int CalconnectorsCidu3 = 16; // User defined connector 3
        public const int CalconnectorsCidu4 = 17; // User defined connector 4
        public const int CalconnectorsCidu5 = 18; // User defined connector 5
        public const int CalconnectorsCidu6 = 19; // User defined connector 6
        public const int CalconnectorsCidu7 = 20; // User defined connector 7
        public const int CalconnectorsCidu8 = 21; // User defined connector 8
        // Constants for Receiveconfig_setget
        public const int ReceiveconfigStan = 0; // standard mode
        public const int ReceiveconfigMsour = 1; // multisource mode
        public const int ReceiveconfigMmwbb = 2; // millimeterwave base mixer mode
        // Constants for Frequencydisplay_setget
        public const int DisplaymodeFreq = 0; // real frequency values on the tables
        public const int DisplaymodeIndex = 1; // indexes on the tables
        // Constants for SpanType_setget
        public const int SpantypeStartstop = 0; // Calibration between start and stop
        public const int SpantypeStartstep = 1; // Calibration between start + step
        // Constants for HOLD:FUNCTION
        public const int HoldCont = 0; // Continuous
        public const int HoldHold = 1; // Hold
        public const int HoldSing = 2; // Single
        // Constants for LOAD:TYPE
        public const int LoadtypeFix = 0; // Fix loads
        public const int LoadtypeSlid = 1; // Sliding loads
        //Constants for Performcal_setget
        public const int Selectport1 = 0; // 1-port calibration on port 1
        public const int Selectport2 = 1; // 1-port calibration on port 2
        public const int Selectport3 = 2; // 1-port calibration on port 3
        public const int Selectport4 = 3; // 1-port calibration on port 4
        public const int Selectport12 = 4; // 2-port calibration on port 1 and 2
        public const int Selectport13 = 5; // 2-port calibration on port 1 and 3
        public const int Selectport14 = 6; // 2-port calibration on port 1 and 4
        public const int Selectport23 = 7; // 2-port calibration on port 2 and 3
        public const int Selectport24 = 8; // 2-port calibration on port 2 and 4
        public const int Selectport34 = 9; // 2-port calibration on port 3 and 4
        public const int Selectport123 = 10; // 3-port calibration on port 1 and 2 and 3
        public const int Selectport124 = 11; // 3-port calibration on port 1 and 2 and 4
        public const int Selectport134 = 12; // 3-port calibration on port 1 and 3 and 4
        public const int Selectport234 = 13; // 3-port calibration on port 2 and 3 and 4
        public const int Selectport1234 = 14; // 4-port calibration on port 1 and 2 and 3 and 4
        // Constants for CALIBRATION:TYPE and CALIBRATION:TYPECATALOG
        public const int Calibrationtype1p2pf = 0; // 1-port calibration on port 1 and 2-port calibration on port 2
        public const int Calibrationtype1p2pr = 1; // 1-port calibration on port 2 and 2-port calibration on port 1
        public const int CalibrationtypeFull1 = 2; // Full 2-port calibration on port 1 and port 2
        public const int CalibrationtypeFull2 = 3; // Full 2-port calibration on port 2 and port 1
        public const int CalibrationtypeFullb = 4; // Full 2-port calibration on Beg/End mode
        public const int CalibrationtypeResp1 = 5; // Response calibration on port 1
        public const int CalibrationtypeRespb = 6; // Response calibration on Beg/End mode
        public const int CalibrationtypeTfrb = 7; // Two port test fixture calibration on Beg/End mode
        public const int CalibrationtypeTfrf = 8; // Two port test fixture calibration on port 1 and port 2
        public const int CalibrationtypeTfrr = 9; // Two port test fixture calibration on port 2 and port 1 
        public const int CalibrationtypeFull3 = 10; // Full 3 calibration
        public const int CalibrationtypeFull4 = 11; // Full 4 calibration
        //CORCOEFFIC:CEDITION
        public const int CorrectioncoefftypeEd1 = 0; // Edf1 coefficient edition on Port 1
        public const int CorrectioncoefftypeEp1s = 1; // Ers1 coefficient edition on Port 1
        public const int CorrectioncoefftypeEt11 = 2; // Etf11 coefficient edition on Port 1
        public const int CorrectioncoefftypeEt21 = 3; // Etf21 coefficient edition on Port 1
        public const int CorrectioncoefftypeEp2l = 4; // Erl2 coefficient edition on Port 1 in reverse
        public const int CorrectioncoefftypeEx21 = 5; // Exf2 coefficient edition on Port 1 in reverse 
        public const int CorrectioncoefftypeEd2 = 6; // Edf2 coefficient edition on Port 2
        public const int CorrectioncoefftypeEp2s = 7; // Ers2 coefficient edition on Port 2
        public const int CorrectioncoefftypeEt22 = 8; // Etf22 coefficient edition on Port 2
        public const int CorrectioncoefftypeEt12 = 9; // Etf12 coefficient edition on Port 2
        public const int CorrectioncoefftypeEp1l = 10; // Erl1 coefficient edition on Port 2 in reverse
        public const int CorrectioncoefftypeEx12 = 11; // Exf1 coefficient edition on Port 2 in reverse
        //CALIBRATION:TYPELRL
        public const int Lrlxportcaltype13 = 0; // X=1 Select S13 and S31 parameters
        public const int Lrlxportcaltype14 = 1; // X=1 Select S14 and S41 parameters
        public const int Lrlxportcaltype23 = 2; // X=2 Select S23 and S32 parameters
        public const int Lrlxportcaltype24 = 3; // X=2 Select S24 and S42 parameters
        // Constants for CALIBRATION:METHOD
        public const int CalibrationmethodAuto = 0; // Automatic calibration method
        public const int CalibrationmethodAcli = 1; // Ecal calibration method
        public const int CalibrationmethodLrl = 2; // LRL calibration method
        public const int CalibrationmethodLrm = 3; // LRM calibration method
        public const int CalibrationmethodSolr = 4; // 3302 SOLR calibration method
        public const int CalibrationmethodSolt = 5; // SOLT calibration method
        public const int CalibrationmethodSslt = 6; // 3302 SSLT calibration method
        public const int CalibrationmethodSsst = 7; // 3303 SSST calibration method
        //CONNCOM:CONNECTOR
        public const int ConnectortypeCm2 = 0; // 3.5 mm (f)
        public const int ConnectortypeCm3 = 1; // 7 mm and 3.5 mm F
        public const int ConnectortypeCmk = 2; // K connector
        public const int ConnectortypeCmn = 3; // Type-N (f)
        public const int ConnectortypeCms = 4; // 3.5 mm (m)
        public const int ConnectortypeCmc = 5; // 3.5 C 85056D
        public const int ConnectortypeCmv = 6; // APC 3.5-D 85099A
        public const int ConnectortypeCm1 = 7; // Type-N (m)
        public const int ConnectortypeCm716 = 8; // APC-7 7 mm and 3.5mm M
        public const int ConnectortypeCng = 9; // Group 2-mm 85056D
        public const int ConnectortypeCmn75 = 10; // Type-N (m)
        /// <summary>
        /// User connector n in the Cm* run is 10+n, and in the Cf* run below it is 28+n.
        /// </summary>
        public const int ConnectortypeCmu1 = 11; // User defined connector 1
        public const int ConnectortypeCmu2 = 12; // User defined connector 2
        public const int ConnectortypeCmu3 = 13; // User defined connector 3
        public const int ConnectortypeCmu4 = 14; // User defined connector 4
        public const int ConnectortypeCmu5 = 15; // User defined connector 5
        public const int ConnectortypeCmu6 = 16; // User defined connector 6
        public const int ConnectortypeCmu7 = 17; // User defined connector 7
        public const int ConnectortypeCmu8 = 18; // User defined connector 8
        public const int ConnectortypeCf2 = 19; // 3.5 mm (f)
        public const int ConnectortypeCf3 = 20; // 7 mm and 3.5 mm F
        public const int ConnectortypeCfk = 21; // K connector
        public const int ConnectortypeCfn = 22; // Type-N (f)
        public const int ConnectortypeCfs = 23; // 3.5 mm (m)
        public const int ConnectortypeCfc = 24; // 3.5 C 85056D
        public const int ConnectortypeCfv = 25; // APC 3.5-D 85099A
        public const int ConnectortypeCf1 = 26; // Type-N (m)
        public const int ConnectortypeCf716 = 27; // APC-7 7 mm and 3.5mm M
        public const int ConnectortypeCfn75 = 28; // Type-N (m)
        public const int ConnectortypeCfu1 = 29; // User defined connector 1
        public const int ConnectortypeCfu2 = 30; // User defined connector 2
        public const int ConnectortypeCfu3 = 31; // User defined connector 3
        public const int ConnectortypeCfu4 = 32; // User defined connector 4
        public const int ConnectortypeCfu5 = 33; // User defined connector 5
        public const int ConnectortypeCfu6 = 34; // User defined connector 6
        public const int ConnectortypeCfu7 = 35; // User defined connector 7
        public const int ConnectortypeCfu8 = 36; // User defined connector 8
	    // Constants for Ecalorientation_setget
	    public const int EcalorientationL1r2 = 0; // Left yields Port 1 right yields Port 2
	    public const int EcalorientationR1l2 = 1; // Right yields Port 1 left yields Port 2
	    // Constants for Flexcaltype_setget
	    public const int FlexcaltypeFull = 0; // Full calibration 
	    public const int FlexcaltypeRefl = 1; // Reflection only
	    // Constanst for Flexfine_setget
	    public const int Flexparam1Port1 = 0; // Port 1 parameter
	    public const int Flexparam1Port2 = 1; // Port 2 parameter
	    public const int Flexparam1Port1Port2 = 2; // Port 1 and Port 2
	    // Constants for Flexfine_setget
	    public const int Flexparam2S11 = 0; // S11 parameter
	    public const int Flexparam2S12 = 1; // S12 parameter
	    public const int Flexparam2S21 = 2; // S21 parameter
	    public const int Flexparam2S22 = 3; // S22 parameter
	    public const int Flexparam2S11S12 = 4; // S11 and S12 parameters
	    public const int Flexparam2S11S21 = 5; // S11 and S21 parameters
	    public const int Flexparam2S11S22 = 6; // S11 and S22 parameters
	    public const int Flexparam2S12S21 = 7; // S12 and S21 parameters
	    public const int Flexparam2S12S22 = 8; // S12 and S22 parameters
	    public const int Flexparam2S21S22 = 9; // S21 and S22 parameters
	    public const int Flexparam2S11S12S21 = 10; // S11, S12 and S21 parameters
	    public const int Flexparam2S11S21S22 = 11; // S11, S21 and S22 parameters
	    public const int Flexparam2S11S12S22 = 12; // S11, S12 and S22 parameters
	    public const int Flexparam2S12S21S22 = 13; // S12, S21 and S22 parameters
	    public const int Flexparam2S11S12S21S22 = 14; // S11, S12, S21 and S22 parameters
	    // Constants for Firstelement_setget
	    public const int CalelementOpen = 0; // open standard 
	    public const int CalelementShort = 1; // short standard
	    public const int CalelementBoth = 2; // both open and short standard
	    // Constants for DeviceType_setget
	    public const int LrldevicetypeLine = 0; // line device
	    public const int LrldevicetypeMatch = 1; // matching device
	    public const int LrldevicetypeDevice1 = 2; // first device measured
	    public const int LrldevicetypeDevice2 = 3; // second device measured
	    // Constants for Method_setget
	    public const int ReferenceplaneMid = 0; // thru in the center of the fixture 
	    public const int ReferenceplaneEnd = 1; // thru at the end of the fixture 
	    // Constants for Selectelement_setget
	    public const int SingletonelementOpen = 0; // open standard 
	    public const int SingletonelementShor = 1; // short standard 
	    // Constants for Selectload_setget
	    public const int LoadselLoad1 = 0; // first ideal load
	    public const int LoadselLoad2 = 1; // second ideal load
	    //Constants for Microstripconnector_setget
	    public const int MicrostripconnectorUser1 = 0; // user defined connector number 1
	    public const int MicrostripconnectorUser2 = 1; // user defined connector number 2
	    public const int MicrostripconnectorUser3 = 2; // user defined connector number 3
	    public const int MicrostripconnectorUser4 = 3; // user defined connector number 4
	    public const int MicrostripconnectorUser5 = 4; // user defined connector number 5
	    public const int MicrostripconnectorUser6 = 5; // user defined connector number 6
	    public const int MicrostripconnectorUser7 = 6; // user defined connector number 7
	    public const int MicrostripconnectorUser8 = 7; // user defined connector number 8
	    // Constants for Microstripkit_setget
	    public const int MicrostripkitMil10 = 0; // Mil-10
	    public const int MicrostripkitMil15 = 1; // Mil-15
	    public const int MicrostripkitMil25 = 2; // Mil-25
	    public const int MicrostripkitUser1 = 3; // user1 kit number
	    public const int MicrostripkitUser2 = 4; // user2 kit number
	    public const int MicrostripkitUser3 = 5; // user3 kit number
	    public const int MicrostripkitUser4 = 6; // user4 kit number
	    public const int MicrostripkitUser5 = 7; // user5 kit number
	    public const int MicrostripkitUser6 = 8; // user6 kit number
	    public const int MicrostripkitUser7 = 9; // user7 kit number
	    public const int MicrostripkitUser8 = 10; // user8 kit number
	    // Constants for Reflectcomponent_setget
	    public const int ReflectcomponentOpen = 0; // open standard kit
	    public const int ReflectcomponentShor = 1; // short standard kit
	    public const int ReflectcomponentOfsh1 = 2; // offset short 1
	    public const int ReflectcomponentOfsh2 = 3; // offset short 2
	    public const int ReflectcomponentOfsh3 = 4; // offset short 3
	    // constants for Thrust_setget
	    public const int TransthrusThru12 = 0; // thru1 defined between ports 1-2
	    public const int TransthrusThru13 = 1; // thru1 defined between ports 1-3
	    public const int TransthrusThru14 = 2; // thru1 defined between ports 1-4
	    public const int TransthrusThru23 = 3; // thru1 defined between ports 2-3
	    public const int TransthrusThru24 = 4; // thru1 defined between ports 2-4
	    public const int TransthrusThru34 = 5; // thru1 defined between ports 3-4
	    // Constants for WaveguideKit_setget
	    public const int WaveguidekittypeWr10 = 0; // WR-10 kit
	    public const int WaveguidekittypeWr12 = 1; // WR-12 kit
	    public const int WaveguidekittypeWr15 = 2; // WR-15 kit
	    public const int WaveguidekittypeUser1 = 3; // user kit #1
	    public const int WaveguidekittypeUser2 = 4; // user kit #2
	    public const int WaveguidekittypeUser3 = 5; // user kit #3
	    public const int WaveguidekittypeUser4 = 6; // user kit #4
	    public const int WaveguidekittypeUser5 = 7; // user kit #5
	    public const int WaveguidekittypeUser6 = 8; // user kit #6
	    public const int WaveguidekittypeUser7 = 9; // user kit #7
	    public const int WaveguidekittypeUser8 = 10; // user kit #8
	    // Constants for Sweepdelay_setget
	    public const int SweepdelaytypeBegin = 0; // beginning of sweep delay
	    public const int SweepdelaytypeLock = 1; // lock detect delay
	    public const int SweepdelaytypeLoad = 2; // load sensor delay
	    public const int SweepdelaytypeDip = 3; // magnitude dip delay
	    // Constants for SweepTime_setget
	    public const int SweeptimetypeAuto = 0; // Analyzer automatically computes the sweep time
	    public const int SweeptimetypeMan = 1; // User enters the sweep time
	    // Constants for Sweeptype_setget
	    public const int SweeptypeLin = 0; // Linear frequency sweep mode
	    public const int SweeptypeLog = 1; // Logarithmic frequency sweep mode
	    public const int SweeptypeFsegm = 2; // Frequency-defined segment sweep mode
	    public const int SweeptypeIsegm = 3; // Index-defined segment sweep mode
	    public const int SweeptypePow = 4; // Power sweep mode
	    public const int SweeptypeMfgc = 5; // single swept frequency using a user-defined mathematical function
	    // Constants for autocal switch position
	    public const int AutocalswitchpositionShsh = 0; // Short-Short
	    public const int AutocalswitchpositionOpsh = 1; // Open-Short
	    public const int AutocalswitchpositionShop = 2; // Short-Open
	    public const int AutocalswitchpositionLd1sh = 3; // Load1-Short
	    public const int AutocalswitchpositionShld1 = 4; // Short-Load1
	    public const int AutocalswitchpositionLd2sh = 5; // Load2-Short
	    public const int AutocalswitchpositionShld2 = 6; // Short-Load2
	    public const int AutocalswitchpositionLd3sh = 7; // Load3-Short
	    public const int AutocalswitchpositionShld3 = 8; // Short-Load3
	    public const int AutocalswitchpositionThru1 = 9; // Thru1
	    public const int AutocalswitchpositionThru2 = 10; // Thru2
	    public const int AutocalswitchpositionThru3 = 11; // Thru3
	    public const int AutocalswitchpositionThru4 = 12; // Thru4
	    public const int AutocalswitchpositionOpen = 13; // Open
	    public const int AutocalswitchpositionShor = 14; // Short
	    public const int AutocalswitchpositionLoad = 15; // Load
	    public const int AutocalswitchpositionThru = 16; // Thru
	    public const int AutocalswitchpositionAssur = 17; // Assurance
	    // Constants for Frequency_setget
	    public const int IffrequencyAuto = 0; // Auto
	    public const int IffrequencyF1070 = 1; // Frequency 1070
	    public const int IffrequencyF1200 = 2; // Frequency 1200
	    public const int IffrequencyF1235 = 3; // Frequency 1235
	    public const int IffrequencyF1365 = 4; // Frequency 1365
	    public const int IffrequencyF1380 = 5; // Frequency 1380
	    public const int IffrequencyF1600 = 6; // Frequency 1600
	    // Constants for IFJ101:MIX1:GAIN
	    public const int IfgainLow = 0; // Mixer gain in low position
	    public const int IfgainHigh = 1; // Mixer gain in high position
	    // Constants for IFJ101:ATTENUATOR:WRITE
	    public const int AttenuatorAx = 0; // - 
	    public const int AttenuatorA1 = 1; // 10 dB
	    public const int AttenuatorA2 = 2; // 20 dB
	    public const int AttenuatorB1 = 3; // 30 dB
	    public const int AttenuatorB2 = 4; // 40 dB
	    // Constants for IFJ101:IFMUXBAND
	    public const int IfmuxbandAuto = 0; // - 
	    public const int IfmuxbandLow = 1; // bassband low
	    public const int IfmuxbandHigh = 2; // bassband high
	    public const int IfmuxbandExt = 3; // bassband ext
	    // Constants for IFJ101:LATCH:READ
	    public const int ReadlatchA1bs1 = 0; // _1BS1
	    public const int ReadlatchA2bs1 = 1; // _2BS1
	    public const int ReadlatchA3bs1 = 2; // _3BS1
        public const int ReadlatchA4bs1 = 3; // _4BS1
        public const int ReadlatchA6bs1 = 4; // _6BS1
        public const int ReadlatchA7bs1 = 5; // _7BS1
	    public const int ReadlatchA16bs1 = 6; // _68BS1
	    public const int ReadlatchA26bs1 = 7; // _69BS1
	    public const int ReadlatchA31bs1 = 8; // _B5BS1
        // Constants for IFJ101:LATCH:FLIPFLOP BS1 WRITE
        public const int WritelatchA1bs1 = 0; // _1BS1
        public const int WritelatchA2bs1 = 1; // _2BS1
        public const int WritelatchA3bs1 = 2; // _3BS1
        public const int WritelatchA4bs1 = 3; // _4BS1
        public const int WritelatchA5bs1 = 4; // _5BS1
        public const int WritelatchA6bs1 = 5; // _6BS1
        public const int WritelatchA7bs1 = 6; // _7BS1
	    public const int WritelatchA8bs1 = 7; // _C5BS1
	    public const int WritelatchA9bs1 = 8; // _8BS1
	    public const int WritelatchA11bs1 = 9; // _B1BS1
	    public const int WritelatchA12bs1 = 10; // _B2BS1
	    public const int WritelatchA13bs1 = 11; // _B3BS1
	    public const int WritelatchA14bs1 = 12; // _B4BS1
	    public const int WritelatchA15bs1 = 13; // _B6BS1
        public const int WritelatchA16bs1 = 14; // _68BS1
	    public const int WritelatchA17bs1 = 15; // _B7BS1
	    public const int WritelatchA18bs1 = 16; // _C1BS1
	    public const int WritelatchA19bs1 = 17; // _C2BS1
	    public const int WritelatchA20bs1 = 18; // _CABS1
	    public const int WritelatchA21bs1 = 19; // _C6BS1
	    public const int WritelatchA22bs1 = 20; // _B9BS1
	    public const int WritelatchA23bs1 = 21; // _BABS1
	    public const int WritelatchA24bs1 = 22; // _CBBS1
	    public const int WritelatchA25bs1 = 23; // _CCBS1
        public const int WritelatchA26bs1 = 24; // _69BS1
	    public const int WritelatchA27bs1 = 25; // _CDBS1
	    public const int WritelatchA28bs1 = 26; // _C7BS1
	    public const int WritelatchA29bs1 = 27; // _8ABS1
	    public const int WritelatchA30bs1 = 28; // _A1BS1
	    // constants for Sendthrustuserdefined_setget, Definetracemap_setget and Forceuserdefs_setget
	    public const int TracedefineuserA1 = 0; // User defined A1 thru
	    public const int TracedefineuserA2 = 1; // User defined A2 thru
	    public const int TracedefineuserB1 = 2; // User defined B1 thru
	    public const int TracedefineuserB2 = 3; // User defined B2 thru
	    public const int Tracedefineuser1 = 4; // Use defined port 1
	    // constants for Poweruptype_setget
	    public const int PoweruptypeReset = 0; // Factory Default
	    public const int PoweruptypeLast = 1; // Last state shut down
	    public const int PoweruptypeUser = 2; // User preset state
	    // constants for Resettype_setget
	    public const int ResettypeReset = 0; // Factory preset
	    public const int ResettypeUser = 1; // User preset
	    public const int ResettypeReset0 = 2; // Reset 0
	    // constants for PERSON:LEVEL
	    public const int LangageLight = 0; // expert level
	    public const int LangageHp8510 = 1; // hp8510 level
	    public const int LangageNat = 2; // national level
	    // Constants for SweepMaxPoints_setget
	    public const int Sweepmaxpoints25000 = 0; // 25000 maximum sweep points
	    public const int Sweepmaxpoints100000 = 1; // 100000 maximum sweep points
	    // Constants for TroubleshootingMode_setget
	    public const int TroubleshootingmodeDef = 0; // Default Mode
	    public const int TroubleshootingmodeAlc1dacv = 1; // Power Meter Mode - ALC DAC w/meters
	    public const int TroubleshootingmodeAlc1levd = 2; // Power Meter Mode - ALC Level Detector
	    public const int TroubleshootingmodeAlc1levv = 3; // Power Meter Mode - ALC Level Meter
	    public const int TroubleshootingmodeAlc1logd = 4; // Power Meter Mode - ALC Log Offset Detector
	    public const int TroubleshootingmodeAlc1logv = 5; // Power Meter Mode - ALC Log Offset Meter
	    public const int TroubleshootingmodeAlc1lvlv = 6; // Power Meter Mode - ALC Level Ref Meter
	    public const int TroubleshootingmodeAlc1modd = 7; // Power Meter Mode - ALC Mod Detector
	    public const int TroubleshootingmodeAlc1modv = 8; // Power Meter Mode - ALC Mod Meter
	    public const int TroubleshootingmodeAlc1pwrd = 9; // Power Meter Mode - ALC Power Detector
	    public const int TroubleshootingmodeAlc1verd = 10; // Power Meter Mode - ALC Verifier Detector
	    public const int TroubleshootingmodeDds1refv = 11; // Power Meter Mode - DDS Reference
	    public const int TroubleshootingmodeIf110mh = 12; // Power Meter Mode - IF Ref 10 MHz
	    public const int TroubleshootingmodeIf1anam = 13; // Power Meter Mode - IF DAC Analog
	    public const int TroubleshootingmodeIf1brdr = 14; // Power Meter Mode - IF Board Revision
	    public const int TroubleshootingmodeIf1neg5v = 15; // Power Meter Mode - IF -5V Voltage
	    public const int TroubleshootingmodeIf1pos12v = 16; // Power Meter Mode - IF +12V Voltage
	    public const int TroubleshootingmodeIf1pos33v = 17; // Power Meter Mode - IF +3.3V Voltage
	    public const int TroubleshootingmodeIf1pos5v = 18; // Power Meter Mode - IF +5V Voltage
	    public const int TroubleshootingmodeIf1therm = 19; // Power Meter Mode - IF Temperature
	    public const int TroubleshootingmodeLo1dacv = 20; // Power Meter Mode - LO DAC Voltage
	    public const int TroubleshootingmodeLo1flatv = 21; // Power Meter Mode - LO Flatness Voltage
	    public const int TroubleshootingmodeLo1hetb = 22; // Power Meter Mode - LO Step Counts Heterodyne
	    public const int TroubleshootingmodeLo1mainb = 23; // Power Meter Mode - LO Step Counts Main Loop
	    public const int TroubleshootingmodeLo1mainv = 24; // Power Meter Mode - LO Main Voltage
	    public const int TroubleshootingmodeLo1offb = 25; // Power Meter Mode - LO Step Counts Offset Loop
	    public const int TroubleshootingmodeLo1offv = 26; // Power Meter Mode - LO Offset Voltage
	    public const int TroubleshootingmodeLo1pwrd = 27; // Power Meter Mode - LO Power Detector Voltage
	    public const int TroubleshootingmodeRfbrdr = 28; // Power Meter Mode - RF Board Revision
	    public const int TroubleshootingmodeRfneg10v = 29; // Power Meter Mode - RF -10V Voltage
	    public const int TroubleshootingmodeRfneg133v = 30; // Power Meter Mode - RF -13.3V Voltage
	    public const int TroubleshootingmodeRfneg5v = 31; // Power Meter Mode - RF -5V Voltage
	    public const int TroubleshootingmodeRfpos10v = 32; // Power Meter Mode - RF +10V Voltage
	    public const int TroubleshootingmodeRfpos33v = 33; // Power Meter Mode - RF +3.3V Voltage
	    public const int TroubleshootingmodeRfpos5v = 34; // Power Meter Mode - RF +5V Voltage
	    public const int TroubleshootingmodeRfposlog9v = 35; // Power Meter Mode - RF +9V (log amp) Voltage
	    public const int TroubleshootingmodeSrc1brdr = 36; // Power Meter Mode - Source Board Revision
        public const int TroubleshootingmodeSrc1dacv = 37; // Power Meter Mode - Source DAC Voltage
	    public const int TroubleshootingmodeSrc1hetb = 38; // Power Meter Mode - Heterodyne Oscillator
	    public const int TroubleshootingmodeSrc1mainb = 39; // Power Meter Mode - Source Step Counts Main Loop
	    public const int TroubleshootingmodeSrc1mainv = 40; // Power Meter Mode - Source Main Voltage
	    public const int TroubleshootingmodeSrc1offb = 41; // Power Meter Mode - Source Step Counts Offset Loop
	    public const int TroubleshootingmodeSrc1offv = 42; // Power Meter Mode - Source Offset Voltage
	    // Constants for WAVEGUIDE_setget
	    public const int WaveguideWr015 = 0; // WR15
	    public const int WaveguideWr021 = 1; // WR21
	    public const int WaveguideWr03 = 2; // WR03
	    public const int WaveguideWr05 = 3; // WR05
	    public const int WaveguideWr06 = 4; // WR06
	    public const int WaveguideWr08 = 5; // WR08
	    public const int WaveguideWr10 = 6; // WR10
	    public const int WaveguideWr10e = 7; // WR10e
	    public const int WaveguideWr12 = 8; // WR12
	    public const int WaveguideWr12e = 9; // WR12e
	    public const int WaveguideWr15 = 10; // WR15

	    // Constants for BALANNUN:CATALOG_read and BALANNUM:SELECT
	    public const int BalancetypeD2s0 = 0; // 4 parameters D2s0 representation
	    public const int BalancetypeD1s1 = 1; // 9 parameters D1s1 representation
	    public const int BalancetypeD1s2 = 2; // 16 parameters D1s2 representation
	    public const int BalancetypeD1s0 = 3; // 2 parameters D1s0 representation
	    // constants for Balansnn_setget on type 2 parameters
	    public const int D1s0formatSdd = 0; // 1/(2^0.5) * (S21-S11)
	    public const int D1s0formatSdc = 1; // 1/(2^0.5) * (S21-S12)
	    public const int D1s0formatScd = 2; // 1/(2^0.5) * (S22-S11)
	    public const int D1s0formatScc = 3; // 1/(2^0.5) * (S22-S12)
	    // constants for Balansnn_setget on type 9 parameters
	    public const int D1s1formatSxx = 0; // Single-ended input and single-ended output
	    public const int D1s1formatSxd = 1; // Single-ended input and differential output
	    public const int D1s1formatSxc = 2; // Single-ended input and common-mode output
	    public const int D1s1formatSdx = 3; // Differential input and single-ended output
	    public const int D1s1formatScx = 4; // Common-mode input and single-ended output
	    public const int D1s1formatSdd = 5; // Differential input and differential output
	    public const int D1s1formatSdc = 6; // Differential input and common-mode output
	    public const int D1s1formatScd = 7; // Common-mode input and differential output
	    public const int D1s1formatScc = 8; // Common-mode input and common-mode output
	    // constants for Balansnn_setget on type 16 parameters
	    public const int D1s2formatSxx = 0; // Single-ended input port 1 and single-ended output port 1
	    public const int D1s2formatSxy = 1; // Single-ended input port 1 and single-ended output port 2
	    public const int D1s2formatSyx = 2; // Single-ended input port 2 and single-ended output port 1
	    public const int D1s2formatSyy = 3; // Single-ended input port 2 and single-ended output port 2
	    public const int D1s2formatSxd = 4; // Single-ended input port 1 and differential output port 1
	    public const int D1s2formatSxc = 5; // Single-ended input port 1 and common-mode output port 1
	    public const int D1s2formatSyd = 6; // Single-ended input port 2 and differential output port 2
	    public const int D1s2formatStc = 7; // Single-ended input port 2 and common-mode output port 2
	    public const int D1s2formatSdx = 8; // Differential input port 1 and single-ended output port 1
	    public const int D1s2formatSdy = 9; // Differential input port 2 and single-ended output port 2
	    public const int D1s2formatScx = 10; // Common-mode input port 1 and single-ended output port 1
	    public const int D1s2formatScy = 11; // Common-mode input port 2 and single-ended output port 2
	    public const int D1s2formatSdd = 12; // Differential input port 1 and differential output port 2
	    public const int D1s2formatSdc = 13; // Differential input port 1 and common-mode output port 2
	    public const int D1s2formatScd = 14; // Common-mode input port 1 and differential output port 2
	    public const int D1s2formatScc = 15; // Common-mode input port 1 and common-mode output port 2
	    // constants for Balansnn_setget on type 4 parameters
	    public const int D2s0formatSd1d1 = 0; // 1/(2^0.5) * (S21-S11)
	    public const int D2s0formatSd1d2 = 1; // 1/(2^0.5) * (S21-S12)
	    public const int D2s0formatSd2d1 = 2; // 1/(2^0.5) * (S22-S11)
	    public const int D2s0formatSd2d2 = 3; // 1/(2^0.5) * (S22-S12)
	    public const int D2s0formatSc1c1 = 4; // 1/(2^0.5) * (S21+S11)
	    public const int D2s0formatSc1c2 = 5; // 1/(2^0.5) * (S21+S12)
	    public const int D2s0formatSc2c1 = 6; // 1/(2^0.5) * (S22+S11)
	    public const int D2s0formatSc2c2 = 7; // 1/(2^0.5) * (S22+S12)
	    public const int D2s0formatSd1c1 = 8; // 1/(2^0.5) * (S21-S11)
	    public const int D2s0formatSd1c2 = 9; // 1/(2^0.5) * (S21-S12)
	    public const int D2s0formatSd2c1 = 10; // 1/(2^0.5) * (S22-S11)
	    public const int D2s0formatSd2c2 = 11; // 1/(2^0.5) * (S22-S12)
	    public const int D2s0formatSc1d1 = 12; // 1/(2^0.5) * (S21+S11)
	    public const int D2s0formatSc1d2 = 13; // 1/(2^0.5) * (S21+S12)
	    public const int D2s0formatSc2d1 = 14; // 1/(2^0.5) * (S22+S11)
	    public const int D2s0formatSc2d2 = 15; // 1/(2^0.5) * (S22+S12)
	    // constants for TRACeutility:external analog
	    public const int TraceextanalogExt1 = 0; // ext 1
	    public const int TraceextanalogExt2 = 1; // ext 2
	    // constants for TRIGGER:EDGE
	    public const int TriggeredgePos = 0; // Positive Edge 
	    public const int TriggeredgeNeg = 1; // Negative edge
	    // constants for TRIGGER:TYPE
	    public const int TriggertypePoin = 0; // Triggers on Point Event
	    public const int TriggertypeSwe = 1; // Triggers on Sweep Event
	    public const int TriggertypeChan = 2; // Triggers on Channel Event
	    public const int TriggertypeAll = 3; // Triggers on All events
	    // constants for TRIGGER:SOURCE
	    public const int TriggersourceAuto = 0; // Continuous sweep
	    public const int TriggersourceMan = 1; // Manual trigger
	    public const int TriggersourceExt = 2; // Trigger from an external device on the AUX in
	    public const int TriggersourceRem = 3; // Trigger from the remote interface

 } // EOM class
} // EONS
