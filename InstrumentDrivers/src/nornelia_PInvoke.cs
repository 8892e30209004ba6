namespace InstrumentDrivers
{
    public partial class nornelia
    {
        /// <summary>
        /// Imports of the native VNA driver (nornelia_32.dll, entry points nornelia_<name>). Every
        /// import after init takes the session as a HandleRef, which keeps the owning object
        /// reachable until the native call returns. With no CharSet given, strings and
        /// StringBuilders are marshalled as ANSI; StdCall must match the native exports.
        /// </summary>
        private class PInvoke
        {
            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_init", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int init(string Resource_Name, ushort I_DQuery, ushort Reset_Device, out System.IntPtr Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ApplicationExample", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ApplicationExample(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Action, int Sparameter, int Numberof_Points, double Start_Frequency, double Stop_Frequency, double[] Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ClearAverage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearAverage(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAverageCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAverageCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAverageCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAverageCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAverageState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAverageState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAverageState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAverageState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAverageSweep", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAverageSweep(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Sweep);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAverageType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAverageType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAverageType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAverageType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformAdapterRemoval", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformAdapterRemoval(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAdapterRemovalLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAdapterRemovalLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAdapterRemovalLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAdapterRemovalLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAdapterRemovalXCal", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAdapterRemovalXCal(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Chxfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAdapterRemovalXCal", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAdapterRemovalXCal(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Chxfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAdapterRemovalYCal", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAdapterRemovalYCal(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Chxfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAdapterRemovalYCal", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAdapterRemovalYCal(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Chxfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetConversionFunction", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetConversionFunction(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Conversion_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetConversionFunction", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetConversionFunction(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Conversion_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetConversionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetConversionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetConversionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetConversionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetGainCompressionParam", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetGainCompressionParam(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Trace_SParam);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetGainCompressionParam", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetGainCompressionParam(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace_SParam);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetGainCompressionPoint", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetGainCompressionPoint(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Gcompress);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetGainCompressionPoint", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetGainCompressionPoint(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Gcompress);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetGainCompressionReference", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetGainCompressionReference(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Compress_Ref);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetGainCompressionReference", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetGainCompressionReference(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Compress_Ref);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetGainCompressionReferenceValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetGainCompressionReferenceValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Ref_Level);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetGainCompressionReferenceValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetGainCompressionReferenceValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Ref_Level);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetGainCompressionSelfNormalization", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetGainCompressionSelfNormalization(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetGainCompressionSelfNormalization", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetGainCompressionSelfNormalization(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetGainCompressionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetGainCompressionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetGainCompressionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetGainCompressionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetGroupDelayAperture", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetGroupDelayAperture(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Gdel_Aperture);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetGroupDelayAperture", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetGroupDelayAperture(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Gdel_Aperture);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_CollectHybridThru", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int CollectHybridThru(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Ports);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetHybridCalFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetHybridCalFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Index, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetHybridCalFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetHybridCalFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Index, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetHybridCalThrus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetHybridCalThrus(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Thrus);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetHybridCalThrus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetHybridCalThrus(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Thrus);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformHybridFull2CalFromFull1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformHybridFull2CalFromFull1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Ports);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformHybridFull3CalFromFull1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformHybridFull3CalFromFull1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Ports);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformHybridFull4CalFromFull1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformHybridFull4CalFromFull1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformHybridFull4CalFromFull2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformHybridFull4CalFromFull2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Ports);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetImpedenceTransformationReactiveValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetImpedenceTransformationReactiveValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double X_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetImpedenceTransformationReactiveValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetImpedenceTransformationReactiveValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double X_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetImpedenceTransformationResistiveValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetImpedenceTransformationResistiveValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double R_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetImpedenceTransformationResistiveValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetImpedenceTransformationResistiveValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double R_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetImpedenceTransformationState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetImpedenceTransformationState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetImpedenceTransformationState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetImpedenceTransformationState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLimitDisplay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLimitDisplay(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLimitDisplay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLimitDisplay(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLimitFailingListNbPoint", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLimitFailingListNbPoint(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Points);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLimitFailuresTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLimitFailuresTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Csv);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DefineLimitLineHorizontalSegment", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DefineLimitLineHorizontalSegment(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Y_1);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DefineLimitLineIndexHorizontalSegment", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DefineLimitLineIndexHorizontalSegment(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Y_1);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DefineLimitLineIndexSegment", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DefineLimitLineIndexSegment(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Y_1, double Y_2, double Y_1sub, double Y_2sub);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLimitLineIndexSegmentDefinition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLimitLineIndexSegmentDefinition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, System.Text.StringBuilder Definition);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AddLimitLineSegment", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AddLimitLineSegment(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Pos, double Start, double Stop);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DefineLimitLineSegment", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DefineLimitLineSegment(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Y_1, double Y_2, double Y_1sub, double Y_2sub);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLimitLineSegmentDefinition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLimitLineSegmentDefinition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Definition);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLimitLineTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLimitLineTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLimitLineTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLimitLineTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLimitOFF", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLimitOFF(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ClearLimitSegment", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearLimitSegment(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLimitSegmentCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLimitSegmentCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Segment);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLimitState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLimitState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLimitState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLimitState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLimitTestingResult", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLimitTestingResult(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Result);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMathDisplay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMathDisplay(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Math);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMathDisplay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMathDisplay(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Math);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMathFunction", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMathFunction(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Math_Func);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMathFunction", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMathFunction(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Math_Func);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMathIntertraceDefine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMathIntertraceDefine(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Operand, out int Tracenumber, out int Data_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMathIntertraceDefine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMathIntertraceDefine(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Operand, int Tracenumber, int Data_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMathIntertraceFunction", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMathIntertraceFunction(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Math_Func);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMathIntertraceFunction", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMathIntertraceFunction(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Math_Func);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMathIntertraceState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMathIntertraceState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMathIntertraceState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMathIntertraceState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_MemorizeActiveTrace", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int MemorizeActiveTrace(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMergeCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMergeCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Cal_Index, System.Text.StringBuilder Chxfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformMergeCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformMergeCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMergeCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMergeCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Cal_Index, string Chxfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNXNDeviceIFPathDeembedding", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNXNDeviceIFPathDeembedding(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNXNDeviceIFPathDeembedding", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNXNDeviceIFPathDeembedding(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNXNDeviceIFPathDirection", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNXNDeviceIFPathDirection(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Direction);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNXNDeviceIFPathDirection", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNXNDeviceIFPathDirection(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Direction);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNXNDeviceIFPathModifiedS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNXNDeviceIFPathModifiedS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SaveNXNDeviceIFPathModifiedS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SaveNXNDeviceIFPathModifiedS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNXNDeviceIFPathModifiedS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNXNDeviceIFPathModifiedS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNXNDeviceIFPathS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNXNDeviceIFPathS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNXNDeviceIFPathS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNXNDeviceIFPathS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNXNDeviceLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNXNDeviceLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNXNDeviceLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNXNDeviceLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNXNDeviceS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNXNDeviceS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNXNDeviceS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNXNDeviceS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SolveNXNDevice", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SolveNXNDevice(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DeleteEmbDeembNetwork", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DeleteEmbDeembNetwork(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AddEmbDeembNetwork", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AddEmbDeembNetwork(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ClearEmbDeembNetwork", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearEmbDeembNetwork(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkCapacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkCapacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkCapacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkCapacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkDielectric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkDielectric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkDielectric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkDielectric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkDielectricEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkDielectricEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkDielectricEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkDielectricEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkDielectricOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkDielectricOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkDielectricOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkDielectricOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkImpedanceEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkImpedanceEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkImpedanceEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkImpedanceEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkImpedanceOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkImpedanceOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkImpedanceOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkImpedanceOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkInductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkInductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkInductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkInductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkLineLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkLineLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Line_Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkLineLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkLineLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Line_Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkLineLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkLineLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkLineLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkLineLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkLineLossEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkLineLossEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkLineLossEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkLineLossEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkLineLossOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkLineLossOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkLineLossOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkLineLossOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Mode);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Mode);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkS4P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkS4P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkS4P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkS4P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkS4PPorts", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkS4PPorts(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Port_1, out int Port_2, out int Port_3, out int Port_4);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkS4PPorts", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkS4PPorts(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port_1, int Port_2, int Port_3, int Port_4);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkS4PTermIgnore", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkS4PTermIgnore(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Terms);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkS4PTermIgnore", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkS4PTermIgnore(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Terms);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkS4PTransmissionTerm", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkS4PTransmissionTerm(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Term);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkS4PTransmissionTerm", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkS4PTransmissionTerm(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Term);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkSwapS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkSwapS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Swap);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkSwapS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkSwapS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Swap);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembActiveNetworkType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembActiveNetworkType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembActiveNetworkType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembActiveNetworkType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkCapacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkCapacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkCapacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkCapacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkDielectric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkDielectric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkDielectric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkDielectric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkDielectricEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkDielectricEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkDielectricEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkDielectricEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkDielectricOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkDielectricOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkDielectricOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkDielectricOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkImpedanceEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkImpedanceEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkImpedanceEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkImpedanceEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkImpedanceOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkImpedanceOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkImpedanceOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkImpedanceOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Z_0);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkInductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkInductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkInductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkInductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkLineLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkLineLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Line_Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkLineLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkLineLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Line_Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkLineLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkLineLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkLineLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkLineLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkLineLossEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkLineLossEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkLineLossEven", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkLineLossEven(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkLineLossOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkLineLossOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkLineLossOdd", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkLineLossOdd(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Line_Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out int Mode);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, int Mode);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkS4P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkS4P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkS4PPorts", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkS4PPorts(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out int Port_1, out int Port_2, out int Port_3, out int Port_4);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkS4PPorts", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkS4PPorts(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, int Port_1, int Port_2, int Port_3, int Port_4);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkS4PTermIgnore", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkS4PTermIgnore(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, System.Text.StringBuilder Terms);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkS4PTermIgnore", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkS4PTermIgnore(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, string Terms);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkS4PTransmissionTerm", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkS4PTransmissionTerm(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out int Term);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkS4PTransmissionTerm", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkS4PTransmissionTerm(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, int Term);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkSwapS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkSwapS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out int Swap);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkSwapS2P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkSwapS2P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, int Swap);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembNetworkType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembNetworkType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetEmbDeembNetworkType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetEmbDeembNetworkType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEmbDeembeNetworkS4P", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEmbDeembeNetworkS4P(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DEPRECATEDGetNetworkExtractionS2PFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DEPRECATEDGetNetworkExtractionS2PFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, System.Text.StringBuilder S_2pfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DEPRECATEDSetNetworkExtractionS2PFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DEPRECATEDSetNetworkExtractionS2PFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, string S_2pfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformNetworkExtraction", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformNetworkExtraction(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionCalAFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionCalAFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionCalAFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionCalAFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionCalAPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionCalAPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionCalAPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionCalAPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionCalBFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionCalBFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionCalBFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionCalBFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionCalBPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionCalBPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionCalBPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionCalBPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionElectricalLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionElectricalLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionElectricalLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionElectricalLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Network, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionInnerCal", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionInnerCal(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Chxfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionInnerCal", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionInnerCal(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Chxfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformNetworkExtractionMethod", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformNetworkExtractionMethod(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Method);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionOuterCal", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionOuterCal(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Chxfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionOuterCal", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionOuterCal(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Chxfile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionS2PFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionS2PFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Index, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionS2PFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionS2PFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Index, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionS4PFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionS4PFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Index, System.Text.StringBuilder File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionS4PFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionS4PFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Index, string File_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionSXPPortPair", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionSXPPortPair(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Port_Pair);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionSXPPortPair", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionSXPPortPair(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port_Pair);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNetworkExtractionZeroMatch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNetworkExtractionZeroMatch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetNetworkExtractionZeroMatch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetNetworkExtractionZeroMatch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPortProcessingOrderGroupDelay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPortProcessingOrderGroupDelay(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Order);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPortProcessingOrderGroupDelay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPortProcessingOrderGroupDelay(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Order);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPortProcessingOrderRefPlane", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPortProcessingOrderRefPlane(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Order);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPortProcessingOrderRefPlane", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPortProcessingOrderRefPlane(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Order);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_CalculateRefExtensionDelay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int CalculateRefExtensionDelay(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionCoaxialDielectricOther", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionCoaxialDielectricOther(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Dielectric_Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionCoaxialDielectricOther", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionCoaxialDielectricOther(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Dielectric_Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionCoaxialDielectricType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionCoaxialDielectricType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Dielectric_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionCoaxialDielectricType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionCoaxialDielectricType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Dielectric_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionCoaxialDielectricValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionCoaxialDielectricValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Dielectric_Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionInDistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionInDistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Distance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionInDistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionInDistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Distance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionLineType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionLineType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Line_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionLineType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionLineType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Line_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionMicrostripDielectricValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionMicrostripDielectricValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Dielectric_Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionMicrostripDielectricValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionMicrostripDielectricValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Dielectric_Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionMicrostripEffectiveDielectricValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionMicrostripEffectiveDielectricValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Dielectric_Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionMicrostripEffectiveDielectricValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionMicrostripEffectiveDielectricValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Dielectric_Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionMicrostripThickness", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionMicrostripThickness(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Thickness);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionMicrostripThickness", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionMicrostripThickness(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Thickness);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionMicrostripWidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionMicrostripWidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Width);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionMicrostripWidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionMicrostripWidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Width);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionMicrostripZ0", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionMicrostripZ0(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionMicrostripZ0", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionMicrostripZ0(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionPhase", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionPhase(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Phase);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionPhase", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionPhase(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Phase);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionTime", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionTime(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Time);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionTime", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionTime(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Time);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionWaveguideDielectricValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionWaveguideDielectricValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Dielectric_Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionWaveguideDielectricValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionWaveguideDielectricValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Dielectric_Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRefExtensionWaveguideFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRefExtensionWaveguideFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRefExtensionWaveguideFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRefExtensionWaveguideFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSmoothingAperture", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSmoothingAperture(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSmoothingAperture", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSmoothingAperture(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSmoothingState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSmoothingState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSmoothingState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSmoothingState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainAntiGatingState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainAntiGatingState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainAntiGatingState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainAntiGatingState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainDCFGamma", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainDCFGamma(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainDCGamma", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainDCGamma(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainDCTerm", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainDCTerm(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Dc_Auto);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainDCTerm", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainDCTerm(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Dc_Auto);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainDCTermOther", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainDCTermOther(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainDCTermOther", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainDCTermOther(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainDistanceList", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainDistanceList(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainExplorationMethod", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainExplorationMethod(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Method);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainExplorationMethod", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainExplorationMethod(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Method);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainGateCenter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainGateCenter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainGateCenter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainGateCenter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainGateDCGamma", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainGateDCGamma(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainGateDCGamma", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainGateDCGamma(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainGateKBBeta", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainGateKBBeta(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainGateKBBeta", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainGateKBBeta(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainGateShape", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainGateShape(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Shape);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainGateShape", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainGateShape(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Shape);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainGateSpan", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainGateSpan(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainGateSpan", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainGateSpan(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainGateStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainGateStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainGateStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainGateStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainGateState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainGateState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainGateState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainGateState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainGateStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainGateStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainGateStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainGateStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainImpulseWidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainImpulseWidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainKBBeta", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainKBBeta(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainKBBeta", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainKBBeta(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainNbZoomImpulse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainNbZoomImpulse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainNbZoomImpulse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainNbZoomImpulse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainResponse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainResponse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Response);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainResponse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainResponse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Response);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainSpan", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainSpan(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainSpan", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainSpan(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainTimeList", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainTimeList(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainTransformAliasFreeRange", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainTransformAliasFreeRange(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainTransformCenter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainTransformCenter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainTransformCenter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainTransformCenter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainTripLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainTripLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Trip);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainTripLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainTripLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trip);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Tdtype);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Tdtype);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainUnit", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainUnit(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Tdunit);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainUnit", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainUnit(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Tdunit);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainWindowShape", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainWindowShape(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Wnd_Shape);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainWindowShape", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainWindowShape(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Wnd_Shape);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTimeDomainZoomState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTimeDomainZoomState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTimeDomainZoomState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTimeDomainZoomState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetActiveChannel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetActiveChannel(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetActiveChannel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetActiveChannel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetChannelsCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetChannelsCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetChannelsCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetChannelsCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAllYNDivisions", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAllYNDivisions(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Divisions);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetChannelTitle", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetChannelTitle(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Title);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetChannelTitle", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetChannelTitle(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Title);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetChannelTitleState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetChannelTitleState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetChannelTitleState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetChannelTitleState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetChannelYNDivisions", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetChannelYNDivisions(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Divisions);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetChannelYNDivisions", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetChannelYNDivisions(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Divisions);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetChannelsLayout", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetChannelsLayout(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Layout);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetChannelsLayout", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetChannelsLayout(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Layout);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTracesLayout", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTracesLayout(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Layout);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTracesLayout", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTracesLayout(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Layout);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAnalogOutputMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAnalogOutputMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Polarity);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAnalogOutputMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAnalogOutputMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Polarity);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAnalogOutputOutputType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAnalogOutputOutputType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Output, out int Ttl_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAnalogOutputOutputType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAnalogOutputOutputType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Output, int Ttl_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAnalogOutputPortVoltageLevel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAnalogOutputPortVoltageLevel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Output, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAnalogOutputPortVoltageLevel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAnalogOutputPortVoltageLevel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Output, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAnalogOutputPulseWidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAnalogOutputPulseWidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAnalogOutputPulseWidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAnalogOutputPulseWidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAnalogOutputVoltageStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAnalogOutputVoltageStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAnalogOutputVoltageStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAnalogOutputVoltageStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAnalogOutputVoltageState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAnalogOutputVoltageState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAnalogOutputVoltageState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAnalogOutputVoltageState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAnalogOutputVoltageStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAnalogOutputVoltageStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAnalogOutputVoltageStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAnalogOutputVoltageStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAuxiliaryFailLimitPolarity", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAuxiliaryFailLimitPolarity(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Polarity);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAuxiliaryFailLimitPolarity", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAuxiliaryFailLimitPolarity(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Polarity);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAuxiliaryFailLimitState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAuxiliaryFailLimitState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAuxiliaryFailLimitState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAuxiliaryFailLimitState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFormattedData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFormattedData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFormattedData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFormattedData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFormattedDataAsXml", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFormattedDataAsXml(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFormattedDataAsXml", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFormattedDataAsXml(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFormattedMemory", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFormattedMemory(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFormattedMemory", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFormattedMemory(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFormattedMemoryAsXml", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFormattedMemoryAsXml(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFormattedMemoryAsXml", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFormattedMemoryAsXml(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSParamData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSParamData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSParamData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSParamData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSParamDataAsXml", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSParamDataAsXml(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSParamDataAsXml", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSParamDataAsXml(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSParamMemory", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSParamMemory(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSParamMemory", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSParamMemory(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSParamMemoryAsXml", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSParamMemoryAsXml(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSParamMemoryAsXml", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSParamMemoryAsXml(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDataFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDataFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDataFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDataFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDataFormatBorder", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDataFormatBorder(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDataFormatBorder", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDataFormatBorder(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDataFormatForNumeric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDataFormatForNumeric(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDataFormatForNumeric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDataFormatForNumeric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDataFormatIncludeHeadingState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDataFormatIncludeHeadingState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDataFormatIncludeHeadingState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDataFormatIncludeHeadingState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDataFormatSNPFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDataFormatSNPFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDataFormatSNPFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDataFormatSNPFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDataFormatSNPParameter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDataFormatSNPParameter(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDataFormatSNPParameter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDataFormatSNPParameter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDataHeading", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDataHeading(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDataHeading", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDataHeading(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayAnnotationFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayAnnotationFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayAnnotationFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayAnnotationFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayFailureSignState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayFailureSignState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayFailureSignState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayFailureSignState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplaySize", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplaySize(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplaySize", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplaySize(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayAllColorReset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayAllColorReset(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayColorBackGround", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayColorBackGround(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayColorBackGround", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayColorBackGround(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayColorGraticuleMain", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayColorGraticuleMain(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayColorGraticuleMain", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayColorGraticuleMain(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayColorGraticuleSub", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayColorGraticuleSub(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayColorGraticuleSub", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayColorGraticuleSub(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayColorLimitLine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayColorLimitLine(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayColorLimitLine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayColorLimitLine(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayColorTraceData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayColorTraceData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Trace, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayColorTraceData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayColorTraceData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Trace, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayColorTraceMemory", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayColorTraceMemory(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Trace, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayColorTraceMemory", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayColorTraceMemory(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Trace, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayInvertedColorBackGround", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayInvertedColorBackGround(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayInvertedColorBackGround", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayInvertedColorBackGround(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayInvertedColorGraticuleMain", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayInvertedColorGraticuleMain(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayInvertedColorGraticuleMain", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayInvertedColorGraticuleMain(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayInvertedColorGraticuleSub", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayInvertedColorGraticuleSub(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayInvertedColorGraticuleSub", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayInvertedColorGraticuleSub(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayInvertedColorLimitLine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayInvertedColorLimitLine(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayInvertedColorLimitLine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayInvertedColorLimitLine(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayInvertedColorState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayInvertedColorState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayInvertedColorState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayInvertedColorState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayInvertedColorTraceData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayInvertedColorTraceData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Trace, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayInvertedColorTraceData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayInvertedColorTraceData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Trace, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDisplayInvertedColorTraceMemory", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDisplayInvertedColorTraceMemory(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Trace, out int Red, out int Green, out int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDisplayInvertedColorTraceMemory", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDisplayInvertedColorTraceMemory(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Trace, int Red, int Green, int Blue);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPolarChartMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPolarChartMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Chart_Mode);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPolarChartMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPolarChartMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Chart_Mode);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPolarChartStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPolarChartStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Angle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPolarChartStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPolarChartStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Angle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPolarChartStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPolarChartStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Angle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPolarChartStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPolarChartStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Angle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSmithImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSmithImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSmithImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSmithImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSmithWrapOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSmithWrapOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSmithWrapOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSmithWrapOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetS1PDataPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetS1PDataPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetS1PDataPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetS1PDataPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetS2PDataPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetS2PDataPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetS2PDataPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetS2PDataPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetS3PDataPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetS3PDataPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetS3PDataPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetS3PDataPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetCWFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetCWFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCWFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCWFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetCenterFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetCenterFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCenterFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCenterFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencyList", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencyList(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencyList", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencyList(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double[] Data, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSpanFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSpanFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSpanFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSpanFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetStartFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetStartFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetStartFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetStartFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetStopFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetStopFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetStopFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetStopFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetHardcopyColor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetHardcopyColor(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Color);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetHardcopyColor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetHardcopyColor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Color);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PrintDisplay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PrintDisplay(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMXPD1S0Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMXPD1S0Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Topology);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMXPD1S0Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMXPD1S0Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Topology);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMXPD1S1Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMXPD1S1Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Topology, out int Topology_2);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMXPD1S1Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMXPD1S1Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Topology, int Topology_2);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMXPD1S2Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMXPD1S2Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Topology, out int Topology_2, out int Topology_3);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMXPD1S2Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMXPD1S2Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Topology, int Topology_2, int Topology_3);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMXPD2S0Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMXPD2S0Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Topology, out int Topology_2);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMXPD2S0Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMXPD2S0Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Topology, int Topology_2);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetActiveMarkerCenter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetActiveMarkerCenter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetActiveMarkerMoveCenter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetActiveMarkerMoveCenter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetActiveMarkerMoveToReference", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetActiveMarkerMoveToReference(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetActiveMarkerMoveToStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetActiveMarkerMoveToStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetActiveMarkerMoveToStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetActiveMarkerMoveToStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetActiveMarkerReference", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetActiveMarkerReference(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetActiveMarkerStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetActiveMarkerStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetActiveMarkerStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetActiveMarkerStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAllDisplayMarkerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAllDisplayMarkerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAllDisplayMarkerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAllDisplayMarkerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerAll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerAll(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerCouple", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerCouple(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerCouple", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerCouple(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Marker);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerOff", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerOff(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetParamMarkerActive", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetParamMarkerActive(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Marker);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetParamMarkerDiscreteMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetParamMarkerDiscreteMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetParamMarkerDiscreteMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetParamMarkerDiscreteMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetParamMarkerNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetParamMarkerNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Nb_Marker);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetParamMarkerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetParamMarkerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Marker, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetParamMarkerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetParamMarkerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Marker, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetParamMarkerXPosition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetParamMarkerXPosition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Marker, out double Position);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetParamMarkerXPosition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetParamMarkerXPosition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Marker, double Position);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetParamMarkerYPosition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetParamMarkerYPosition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Marker, out double Position);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Search);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Search);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchTrackingState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchTrackingState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchTrackingState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchTrackingState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchBandwidthData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchBandwidthData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double First, out double Second, out double Third, out double Fourth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchBandwidthDataOpt", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchBandwidthDataOpt(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double First, out double Second, out double Third, out double Fourth, out double Fifth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchBandwidthDefine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchBandwidthDefine(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Define);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchBandwidthDefine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchBandwidthDefine(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Define);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchBandwidthShapeHigh", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchBandwidthShapeHigh(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchBandwidthShapeHigh", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchBandwidthShapeHigh(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchBandwidthShapeLow", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchBandwidthShapeLow(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchBandwidthShapeLow", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchBandwidthShapeLow(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchBandwidthShapeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchBandwidthShapeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchBandwidthShapeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchBandwidthShapeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchBandwidthState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchBandwidthState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchBandwidthState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchBandwidthState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchNotChState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchNotChState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchNotchDataOpt", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchNotchDataOpt(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double First, out double Second, out double Third, out double Fourth, out double Fifth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchNotchDefine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchNotchDefine(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Define);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchNotchDefine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchNotchDefine(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Define);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchNotchShapeHigh", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchNotchShapeHigh(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchNotchShapeHigh", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchNotchShapeHigh(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchNotchShapeLow", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchNotchShapeLow(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchNotchShapeLow", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchNotchShapeLow(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchNotchShapeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchNotchShapeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchNotchShapeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchNotchShapeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchNotchState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchNotchState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchnotchData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchnotchData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double First, out double Second, out double Third, out double Fourth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerPeakSearch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerPeakSearch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Peak);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerPeakSearchPolarity", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerPeakSearchPolarity(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Polarity);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerPeakSearchPolarity", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerPeakSearchPolarity(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Polarity);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerPeakSearchThreshold", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerPeakSearchThreshold(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Threshold);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerPeakSearchThreshold", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerPeakSearchThreshold(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Threshold);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerPeakSearchValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerPeakSearchValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerPeakSearchValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerPeakSearchValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformPeakSearch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformPeakSearch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Peak);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerMultiPeakSearchPolarity", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerMultiPeakSearchPolarity(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Polarity);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerMultiPeakSearchPolarity", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerMultiPeakSearchPolarity(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Polarity);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerMultiPeakSearchThreshold", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerMultiPeakSearchThreshold(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Threshold);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerMultiPeakSearchThreshold", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerMultiPeakSearchThreshold(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Threshold);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerMultiPeakSearchValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerMultiPeakSearchValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerMultiPeakSearchValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerMultiPeakSearchValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformMultiPeakSearch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformMultiPeakSearch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchRangeAll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchRangeAll(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchRangeAll", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchRangeAll(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchRangeStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchRangeStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Define);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchRangeStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchRangeStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Start);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchRangeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchRangeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchRangeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchRangeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerSearchRangeStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerSearchRangeStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Define);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSearchRangeStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSearchRangeStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Start);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerTargetSearch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerTargetSearch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Target);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerTargetSearchTransition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerTargetSearchTransition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Transition);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerTargetSearchTransition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerTargetSearchTransition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Transition);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerTargetSearchValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerTargetSearchValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerTargetSearchValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerTargetSearchValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformTargetSearch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformTargetSearch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Target);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerMultiTargetSearchTransition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerMultiTargetSearchTransition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Transition);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerMultiTargetSearchTransition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerMultiTargetSearchTransition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Transition);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerMultiTargetSearchValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerMultiTargetSearchValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerMultiTargetSearchValue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerMultiTargetSearchValue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformMultiTargetSearch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformMultiTargetSearch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerActive", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerActive(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Marker);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerMove", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerMove(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Marker, int Mk_Pos);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerSet", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerSet(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Marker, int Mk_Pos);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Marker, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Marker, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerXPosition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerXPosition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Marker, out double Position);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMarkerXPosition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMarkerXPosition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Marker, double Position);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMarkerYPosition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMarkerYPosition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Marker, out double Position);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ClearAllMultiSource", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearAllMultiSource(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSOurceExtModuleType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSOurceExtModuleType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSOurceExtModuleType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSOurceExtModuleType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AddMultiSource", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AddMultiSource(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceCurrentExtModuleState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceCurrentExtModuleState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceCurrentExtModuleState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceCurrentExtModuleState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceDone", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceDone(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceHighestFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceHighestFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedExternalCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedExternalCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedExternalCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedExternalCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedExternalDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedExternalDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, out int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedExternalDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedExternalDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedExternalFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedExternalFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedExternalFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedExternalFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedExternalMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedExternalMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, out int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedExternalMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedExternalMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedInternalCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedInternalCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedInternalCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedInternalCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedInternalDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedInternalDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, out int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedInternalDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedInternalDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedInternalFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedInternalFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedInternalFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedInternalFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedInternalMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedInternalMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, out int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedInternalMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedInternalMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedReceiverCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedReceiverCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedReceiverCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedReceiverCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedReceiverDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedReceiverDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedReceiverDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedReceiverDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedReceiverFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedReceiverFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedReceiverFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedReceiverFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedReceiverMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedReceiverMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedReceiverMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedReceiverMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedReceiverSourceCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedReceiverSourceCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedReceiverSourceCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedReceiverSourceCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedReceiverSourceDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedReceiverSourceDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedReceiverSourceDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedReceiverSourceDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedReceiverSourceFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedReceiverSourceFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedReceiverSourceFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedReceiverSourceFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedReceiverSourceMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedReceiverSourceMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedReceiverSourceMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedReceiverSourceMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedStartFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedStartFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedStartFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedStartFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLastDefinedStopFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLastDefinedStopFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceLastDefinedStopFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceLastDefinedStopFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceLowestFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceLowestFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourcePhaseInversionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourcePhaseInversionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourcePhaseInversionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourcePhaseInversionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMultiSourceState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMultiSourceState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMultiSourceState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMultiSourceState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceCurrentExtModuleState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceCurrentExtModuleState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceCurrentExtModuleState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceCurrentExtModuleState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedExternalCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedExternalCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedExternalCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedExternalCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedExternalDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedExternalDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, out int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedExternalDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedExternalDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedExternalFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedExternalFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedExternalFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedExternalFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedExternalMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedExternalMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, out int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedExternalMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedExternalMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedInternalCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedInternalCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedInternalCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedInternalCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedInternalDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedInternalDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, out int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedInternalDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedInternalDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedInternalFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedInternalFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedInternalFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedInternalFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedInternalMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedInternalMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, out int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedInternalMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedInternalMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Source, int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedReceiverCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedReceiverCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedReceiverCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedReceiverCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedReceiverDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedReceiverDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedReceiverDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedReceiverDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedReceiverFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedReceiverFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedReceiverFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedReceiverFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedReceiverMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedReceiverMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedReceiverMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedReceiverMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedReceiverSourceCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedReceiverSourceCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedReceiverSourceCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedReceiverSourceCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedReceiverSourceDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedReceiverSourceDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedReceiverSourceDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedReceiverSourceDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedReceiverSourceFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedReceiverSourceFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedReceiverSourceFrequencyOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedReceiverSourceFrequencyOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedReceiverSourceMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedReceiverSourceMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedReceiverSourceMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedReceiverSourceMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedStartFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedStartFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedStartFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedStartFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelMultiSOurceLastDefinedStopFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelMultiSOurceLastDefinedStopFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelMultiSOurceLastDefinedStopFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelMultiSOurceLastDefinedStopFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBBModuleBandLeveling", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBBModuleBandLeveling(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBBModuleBandLeveling", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBBModuleBandLeveling(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBBModuleBandReceiverState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBBModuleBandReceiverState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBBModuleBandReceiverState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBBModuleBandReceiverState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBBModuleBandSourceState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBBModuleBandSourceState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBBModuleBandSourceState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBBModuleBandSourceState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBBModuleBandStartDelayState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBBModuleBandStartDelayState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBBModuleBandStartDelayState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBBModuleBandStartDelayState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBBModuleBandStartDelayTime", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBBModuleBandStartDelayTime(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, out double Time);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBBModuleBandStartDelayTime", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBBModuleBandStartDelayTime(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source_Band, double Time);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBBModuleCurrentBandLeveling", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBBModuleCurrentBandLeveling(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBBModuleCurrentBandLeveling", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBBModuleCurrentBandLeveling(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBBModuleCurrentBandReceiverState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBBModuleCurrentBandReceiverState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBBModuleCurrentBandReceiverState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBBModuleCurrentBandReceiverState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBBModuleCurrentBandSourceState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBBModuleCurrentBandSourceState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBBModuleCurrentBandSourceState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBBModuleCurrentBandSourceState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBBModuleCurrentBandStartDelayState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBBModuleCurrentBandStartDelayState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBBModuleCurrentBandStartDelayState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBBModuleCurrentBandStartDelayState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBBModuleCurrentBandStartDelayTime", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBBModuleCurrentBandStartDelayTime(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Time);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBBModuleCurrentBandStartDelayTime", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBBModuleCurrentBandStartDelayTime(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Time);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LoadCalKitFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LoadCalKitFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetCatalog", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetCatalog(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Path, System.Text.StringBuilder Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_CopyFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int CopyFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName, string Dest_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_CreateDir", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int CreateDir(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LoadDataFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LoadDataFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_StoreDataFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int StoreDataFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DeleteDir", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DeleteDir(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DeleteFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DeleteFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SaveDisplayToDisk", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SaveDisplayToDisk(System.Runtime.InteropServices.HandleRef Instrument_Handle, string F_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LoadFlatCoeff", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LoadFlatCoeff(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_StoreFlatCoeff", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int StoreFlatCoeff(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Port, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LoadFreqBasedSegmentSweepTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LoadFreqBasedSegmentSweepTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_StoreFreqBasedSegmentSweepTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int StoreFreqBasedSegmentSweepTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, string F_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LoadIndexedSegmentSweepTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LoadIndexedSegmentSweepTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_StoreIndexedSegmentSweepTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int StoreIndexedSegmentSweepTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, string F_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LoadLimitTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LoadLimitTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_StoreLimitTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int StoreLimitTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, string F_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_StoreM4P1DData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int StoreM4P1DData(System.Runtime.InteropServices.HandleRef Instrument_Handle, string F_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_StoreM4P2DData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int StoreM4P2DData(System.Runtime.InteropServices.HandleRef Instrument_Handle, string F_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LoadPwrSweepLinearityCoeff", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LoadPwrSweepLinearityCoeff(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_StorePwrSweepLinearityCoeff", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int StorePwrSweepLinearityCoeff(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Port, string F_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SendDiskFileToGPIB", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SendDiskFileToGPIB(System.Runtime.InteropServices.HandleRef Instrument_Handle, string F_Name, System.Text.StringBuilder Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LoadTraceData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LoadTraceData(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_StoreTraceData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int StoreTraceData(System.Runtime.InteropServices.HandleRef Instrument_Handle, string F_Name);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_WriteCalKit", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int WriteCalKit(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Line_Type, int Cal_Mode, int Connectors, string Source_FName);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_WriteGPIBDataToDiskFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int WriteGPIBDataToDiskFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, string F_Name, string Data, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPortCoupling", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPortCoupling(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPortCoupling", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPortCoupling(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerLevel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerLevel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerLevel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerLevel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPortAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPortAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Atten);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPortAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPortAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Atten);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerReferenceAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerReferenceAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Atten);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerReferenceAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerReferenceAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Atten);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerTestAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerTestAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Atten);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerTestAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerTestAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Atten);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformFlatPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformFlatPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFlatPowerData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFlatPowerData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, System.Text.StringBuilder Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFlatPowerData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFlatPowerData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, string Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFlatPowerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFlatPowerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFlatPowerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFlatPowerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFlatPowerTarget", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFlatPowerTarget(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Target);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFlatPowerTarget", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFlatPowerTarget(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Target);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformPowerLinearity", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformPowerLinearity(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerLinearityData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerLinearityData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, System.Text.StringBuilder Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerLinearityData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerLinearityData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, string Xml);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerLinearityStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerLinearityStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Target);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerLinearityStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerLinearityStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Target);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerLinearityState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerLinearityState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerLinearityState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerLinearityState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerLinearityStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerLinearityStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Target);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSlope", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSlope(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Slope);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerSlope", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerSlope(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Slope);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSlopeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSlopeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerSlopeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerSlopeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEffectiveStartPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEffectiveStartPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Effective);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEffectiveStopPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEffectiveStopPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Effective);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSweepOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSweepOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerSweepOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerSweepOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out int Points);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, int Points);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSweepStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSweepStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerSweepStart", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerSweepStart(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSweepStep", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSweepStep(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Stepsize);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSweepStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSweepStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerSweepStop", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerSweepStop(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSweepReferenceAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSweepReferenceAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Atten);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerSweepReferenceAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerSweepReferenceAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Atten);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSweepTestAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSweepTestAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Atten);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerSweepTestAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerSweepTestAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Atten);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSweepSingleModeEffectivePower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSweepSingleModeEffectivePower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Effective);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSweepSingleModePower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSweepSingleModePower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerSweepSingleModePower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerSweepSingleModePower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerSweepSingleModeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerSweepSingleModeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerSweepSingleModeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerSweepSingleModeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetReceiverConfiguration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetReceiverConfiguration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Receive_Config);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetReceiverConfiguration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetReceiverConfiguration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Receive_Config);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSegmentSweepType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSegmentSweepType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Segment_Sweep_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ClearAllFrequencySegment", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearAllFrequencySegment(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencyDisplayAveraging", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencyDisplayAveraging(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencyDisplayAveraging", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencyDisplayAveraging(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencyDisplayIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencyDisplayIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencyDisplayIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencyDisplayIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencyDisplayMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencyDisplayMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Display_Mode);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencyDisplayMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencyDisplayMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Display_Mode);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencyDisplayPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencyDisplayPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencyDisplayPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencyDisplayPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AddFrequencySegment", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AddFrequencySegment(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentDisplayedPoint", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentDisplayedPoint(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentFirstActiveSegmentStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentFirstActiveSegmentStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentFrequencyTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentFrequencyTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Frequency_Table);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentLastActiveSegmentStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentLastActiveSegmentStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentLastDefinedCWFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentLastDefinedCWFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentLastDefinedCWFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentLastDefinedCWFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentLastDefinedPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentLastDefinedPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentLastDefinedPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentLastDefinedPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentLastDefinedSpanType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentLastDefinedSpanType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Span_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentLastDefinedSpanType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentLastDefinedSpanType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Span_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentLastDefinedStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentLastDefinedStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentLastDefinedStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentLastDefinedStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentLastDefinedState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentLastDefinedState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentLastDefinedState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentLastDefinedState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentLastDefinedStepFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentLastDefinedStepFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Step_Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentLastDefinedStepFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentLastDefinedStepFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Step_Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentLastDefinedStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentLastDefinedStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentLastDefinedStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentLastDefinedStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentLastDefinedSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentLastDefinedSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentLastDefinedSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentLastDefinedSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentMaxPoint", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentMaxPoint(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentSweepAverage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentSweepAverage(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Average);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentSweepAverage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentSweepAverage(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Average);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentSweepMaxFreqRange", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentSweepMaxFreqRange(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentSweepStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentSweepStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentSweepStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentSweepStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFrequencySegmentSweepStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFrequencySegmentSweepStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFrequencySegmentSweepStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFrequencySegmentSweepStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentAverage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentAverage(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out int Average);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentAverage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentAverage(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int Average);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentCWFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentCWFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentCWFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentCWFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentCWModeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentCWModeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentCWModeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentCWModeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int Port, out double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int Port, double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentSpanType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentSpanType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out int Span_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentSpanType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentSpanType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int Span_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentStepFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentStepFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out double Step_Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentStepFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentStepFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Step_Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelFreqSegmentSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelFreqSegmentSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelFreqSegmentSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelFreqSegmentSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ClearAllIndexSegment", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearAllIndexSegment(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AddIndexSegment", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AddIndexSegment(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentDisplayAveraging", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentDisplayAveraging(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentDisplayAveraging", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentDisplayAveraging(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentDisplayIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentDisplayIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentDisplayIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentDisplayIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentDisplayPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentDisplayPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentDisplayPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentDisplayPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentDisplayedPoint", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentDisplayedPoint(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentFirstActiveSegmentStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentFirstActiveSegmentStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentFrequencyTable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentFrequencyTable(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Frequency_Table);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentLastActiveSegmentStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentLastActiveSegmentStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentLastDefinedCWFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentLastDefinedCWFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentLastDefinedCWFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentLastDefinedCWFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentLastDefinedPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentLastDefinedPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentLastDefinedPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentLastDefinedPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentLastDefinedSpanType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentLastDefinedSpanType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Span_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentLastDefinedSpanType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentLastDefinedSpanType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Span_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentLastDefinedStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentLastDefinedStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentLastDefinedStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentLastDefinedStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentLastDefinedState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentLastDefinedState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentLastDefinedState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentLastDefinedState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentLastDefinedStepFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentLastDefinedStepFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Step_Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentLastDefinedStepFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentLastDefinedStepFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Step_Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentLastDefinedStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentLastDefinedStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentLastDefinedStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentLastDefinedStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentLastDefinedSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentLastDefinedSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentLastDefinedSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentLastDefinedSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentMaxPoint", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentMaxPoint(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentSweepAverage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentSweepAverage(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Average);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentSweepAverage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentSweepAverage(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Average);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentSweepMaxFreqRange", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentSweepMaxFreqRange(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentSweepStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentSweepStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentSweepStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentSweepStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIndexSegmentSweepStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIndexSegmentSweepStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIndexSegmentSweepStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIndexSegmentSweepStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentAverage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentAverage(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out int Average);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentAverage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentAverage(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int Average);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentCWFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentCWFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentCWFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentCWFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentCWModeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentCWModeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentCWModeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentCWModeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int Port, out double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentPower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentPower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int Port, double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentSpanType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentSpanType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out int Span_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentSpanType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentSpanType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int Span_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentStartFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentStartFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentStepFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentStepFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out double Step_Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentStepFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentStepFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Step_Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentStopFreq", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentStopFreq(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelIndexSegmentSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelIndexSegmentSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, out int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSelIndexSegmentSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSelIndexSegmentSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Segment, int Nb_Point);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetHoldFunction", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetHoldFunction(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Hold);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetHoldFunction", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetHoldFunction(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Hold);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIFBWidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIFBWidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIFBWidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIFBWidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIFBandwidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIFBandwidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Bandwidth);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIFBandwidthEnhancerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIFBandwidthEnhancerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIFBandwidthEnhancerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIFBandwidthEnhancerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Simulate1Path2PortCalibrationForward", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Simulate1Path2PortCalibrationForward(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Simulate1Path2PortCalibrationReverse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Simulate1Path2PortCalibrationReverse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Simulate1PortResponseCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Simulate1PortResponseCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Simulate1PortResponseCalibrationBothPorts", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Simulate1PortResponseCalibrationBothPorts(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetCalibrationLineType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetCalibrationLineType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Line_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCalibrationLineType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCalibrationLineType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Line_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetCalibrationLoadType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetCalibrationLoadType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Load_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCalibrationLoadType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCalibrationLoadType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Load_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetCalibrationPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetCalibrationPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCalibrationPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCalibrationPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetCalibrationType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetCalibrationType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Cal_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCalibrationType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCalibrationType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Cal_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetCorrectionCoefficient", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetCorrectionCoefficient(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Coeff_Type, double[] Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCorrectionCoefficient", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCorrectionCoefficient(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Coeff_Type, double[] Data, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFirst2PortTo1Path2PortCalibrationForward", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFirst2PortTo1Path2PortCalibrationForward(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFirst2PortTo1Path2PortCalibrationReverse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFirst2PortTo1Path2PortCalibrationReverse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFirst2PortToFull2PortCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFirst2PortToFull2PortCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulateFull1PortReflectionCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulateFull1PortReflectionCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulateFull1PortReflectionCalibrationBothPorts", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulateFull1PortReflectionCalibrationBothPorts(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulateFull2PortCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulateFull2PortCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulateFull4PCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulateFull4PCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePort1Path2PortCalibrationForward", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePort1Path2PortCalibrationForward(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type_4_P);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePort1Path2PortCalibrationReverse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePort1Path2PortCalibrationReverse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type_4_P);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePort1PortResponseCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePort1PortResponseCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePort1PortResponseCalibrationBothPorts", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePort1PortResponseCalibrationBothPorts(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type_4_P);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePortFull1PortReflectionCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePortFull1PortReflectionCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePortFull1PortReflectionCalibrationBothPorts", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePortFull1PortReflectionCalibrationBothPorts(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type_4_P);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePortFull2PortCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePortFull2PortCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type_4_P);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePortFull3PortReflectionCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePortFull3PortReflectionCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type_3_P);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePortTransFreqResponseCalibrationBothDirections", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePortTransFreqResponseCalibrationBothDirections(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type_4_P);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePortTransFreqResponseCalibrationForward", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePortTransFreqResponseCalibrationForward(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type_4_P);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulatePortTransFreqResponseCalibrationReverse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulatePortTransFreqResponseCalibrationReverse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type_4_P);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSecond2PortCalibrationTo1Path2PortForward", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSecond2PortCalibrationTo1Path2PortForward(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSecond2PortCalibrationTo1Path2PortReverse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSecond2PortCalibrationTo1Path2PortReverse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSecond2PortCalibrationToFull2Port", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSecond2PortCalibrationToFull2Port(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulateTransFreqResponseCalibrationBothDirections", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulateTransFreqResponseCalibrationBothDirections(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulateTransFreqResponseCalibrationForward", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulateTransFreqResponseCalibrationForward(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SimulateTransFreqResponseCalibrationReverse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SimulateTransFreqResponseCalibrationReverse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AbortCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AbortCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformAutoCal", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformAutoCal(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AutoCalBegin", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AutoCalBegin(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AutoCalContinue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AutoCalContinue(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAutocalCALBUseTrueThruState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAutocalCALBUseTrueThruState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAutocalCALBUseTrueThruState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAutocalCALBUseTrueThruState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCalTypeToFull3PortLRL", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCalTypeToFull3PortLRL(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Lrl_Port_Pair);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCalTypeToFull4Port", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCalTypeToFull4Port(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCalTypeToFull4PortAutoCal", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCalTypeToFull4PortAutoCal(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Cal_Type_4_P);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCalTypeToFull4PortLRL", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCalTypeToFull4PortLRL(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Lrl_Port_Pair);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetCalibrationMethod", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetCalibrationMethod(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Calm_Method);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetCalibrationMethod", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetCalibrationMethod(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Calm_Method);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_InitiateCollectionIsolationData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InitiateCollectionIsolationData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_InitiateCollectionLoadData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InitiateCollectionLoadData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_InitiateCollectionOpenData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InitiateCollectionOpenData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_InitiateCollectionShortData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InitiateCollectionShortData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_InitiateCollectionShortXData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InitiateCollectionShortXData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_InitiateCollectionSlidingLoadData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InitiateCollectionSlidingLoadData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Sliding_Load);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_InitiateCollectionThruData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InitiateCollectionThruData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetConnectorType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetConnectorType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out int Connector_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetConnectorType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetConnectorType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, int Connector_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_InitiateCorrectionCoefficientCalculation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InitiateCorrectionCoefficientCalculation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetECALOrientation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetECALOrientation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Ecal_Orientation);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetECALOrientation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetECALOrientation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Ecal_Orientation);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetECALState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetECALState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetECALState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetECALState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetECALUseTrueThruState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetECALUseTrueThruState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetECALUseTrueThruState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetECALUseTrueThruState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFlexibleDefinition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFlexibleDefinition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Cal_Def);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFlexibleDefinition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFlexibleDefinition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Caltype, int Param);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFlexibleDefinitionCustom", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFlexibleDefinitionCustom(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Param);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFlexibleDefinitionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFlexibleDefinitionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFlexibleDefinitionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFlexibleDefinitionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIsolationCoefficientState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIsolationCoefficientState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIsolationCoefficientState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIsolationCoefficientState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLBand1ReflectionType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLBand1ReflectionType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Cal_Element);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLBand1ReflectionType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLBand1ReflectionType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Cal_Element);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLBand2ReflectionType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLBand2ReflectionType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Cal_Element);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLBand2ReflectionType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLBand2ReflectionType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Cal_Element);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLBreakpointFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLBreakpointFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLBreakpointFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLBreakpointFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBBand1ReflectionType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBBand1ReflectionType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Cal_Element);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBBand1ReflectionType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBBand1ReflectionType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Cal_Element);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBBand2ReflectionType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBBand2ReflectionType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Cal_Element);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBBand2ReflectionType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBBand2ReflectionType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Cal_Element);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBBreakpointFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBBreakpointFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBBreakpointFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBBreakpointFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBDeviceType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBDeviceType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out int Device_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBDeviceType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBDeviceType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Device_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LRLCALBInitiateCollectionLineData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LRLCALBInitiateCollectionLineData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBLineLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBLineLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBLineLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBLineLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBLineLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBLineLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out double Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBLineLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBLineLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, double Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchC1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchC1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchC1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchC1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchC2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchC2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchC2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchC2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchC3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchC3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchC3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchC3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchCapacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchCapacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchCapacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchCapacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchInductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchInductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchInductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchInductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchL1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchL1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchL1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchL1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchL2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchL2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchL2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchL2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchL3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchL3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchL3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchL3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchOffset1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchOffset1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchOffset1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchOffset1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchOffset2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchOffset2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchOffset2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchOffset2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchOffset3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchOffset3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchOffset3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchOffset3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Offset_Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Offset_Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBMatchResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBMatchResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBMatchResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBMatchResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBNumberoOfBands", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBNumberoOfBands(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Band);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBNumberoOfBands", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBNumberoOfBands(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Nb_Band);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBOpenReflectionOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBOpenReflectionOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBOpenReflectionOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBOpenReflectionOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBReferenceFrequencyForLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBReferenceFrequencyForLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBReferenceFrequencyForLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBReferenceFrequencyForLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBReferencePlaneLocation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBReferencePlaneLocation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Ref_Plane);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBReferencePlaneLocation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBReferencePlaneLocation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Ref_Plane);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLCALBShortReflectionOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLCALBShortReflectionOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLCALBShortReflectionOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLCALBShortReflectionOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLDeviceType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLDeviceType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out int Device_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLDeviceType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLDeviceType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Device_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LRLInitiateCollectionLineData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LRLInitiateCollectionLineData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LRLInitiateCollectionMatchData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LRLInitiateCollectionMatchData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLLineLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLLineLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLLineLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLLineLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLLineLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLLineLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out double Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLLineLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLLineLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, double Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchC1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchC1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchC1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchC1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchC2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchC2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchC2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchC2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchC3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchC3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchC3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchC3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchCapacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchCapacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchCapacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchCapacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchInductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchInductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchInductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchInductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchL1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchL1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchL1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchL1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchL2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchL2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchL2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchL2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchL3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchL3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchL3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchL3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchOffset1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchOffset1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchOffset1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchOffset1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchOffset2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchOffset2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchOffset2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchOffset2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchOffset3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchOffset3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchOffset3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchOffset3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Offset_Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Offset_Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchPortToMeasure", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchPortToMeasure(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out int Cal_Element);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchPortToMeasure", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchPortToMeasure(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Cal_Element);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLMatchResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLMatchResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, out double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLMatchResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLMatchResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, int Port, double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLNumberoOfBands", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLNumberoOfBands(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Nb_Band);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLNumberoOfBands", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLNumberoOfBands(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Nb_Band);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLOpenReflectionOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLOpenReflectionOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLOpenReflectionOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLOpenReflectionOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LRLPPairInitiateCollectionLineData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LRLPPairInitiateCollectionLineData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLPPairLineLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLPPairLineLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLPPairLineLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLPPairLineLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLPPairLineLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLPPairLineLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out double Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLPPairLineLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLPPairLineLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, double Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLPPairReferenceFrequencyForLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLPPairReferenceFrequencyForLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLPPairReferenceFrequencyForLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLPPairReferenceFrequencyForLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLReferenceFrequencyForLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLReferenceFrequencyForLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLReferenceFrequencyForLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLReferenceFrequencyForLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Device, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLReferencePlaneLocation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLReferencePlaneLocation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Ref_Plane);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLReferencePlaneLocation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLReferencePlaneLocation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Ref_Plane);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLShortReflectionOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLShortReflectionOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLShortReflectionOffsetLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLShortReflectionOffsetLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonOpenC0", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonOpenC0(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonOpenC0", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonOpenC0(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonOpenC1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonOpenC1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonOpenC1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonOpenC1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonOpenC2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonOpenC2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonOpenC2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonOpenC2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonOpenC3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonOpenC3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonOpenC3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonOpenC3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonOpenOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonOpenOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonOpenOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonOpenOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonReflectionType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonReflectionType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonReflectionType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonReflectionType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonShortL0", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonShortL0(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonShortL0", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonShortL0(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonShortL1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonShortL1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonShortL1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonShortL1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonShortL2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonShortL2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonShortL2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonShortL2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonShortL3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonShortL3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonShortL3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonShortL3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLRLSingletonShortOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLRLSingletonShortOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLRLSingletonShortOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLRLSingletonShortOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardC1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardC1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardC1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardC1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardC2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardC2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardC2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardC2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardC3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardC3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardC3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardC3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardCapacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardCapacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardCapacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardCapacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardL0Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardL0Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardL0Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardL0Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardL1Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardL1Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardL1Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardL1Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardL2Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardL2Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardL2Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardL2Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardL3Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardL3Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardL3Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardL3Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, System.Text.StringBuilder Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, string Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardOffset1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardOffset1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardOffset1", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardOffset1(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardOffset2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardOffset2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardOffset2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardOffset2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardOffset3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardOffset3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardOffset3", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardOffset3(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Coef);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, out double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardSelection", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardSelection(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out int Load);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardSelection", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardSelection(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadStandardSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadStandardSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, System.Text.StringBuilder Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadStandardSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadStandardSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load, string Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLoadType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLoadType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out int Load_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetLoadType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetLoadType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Load_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMicrostripConnectorType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMicrostripConnectorType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out int Microstrip_Connector);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMicrostripConnectorType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMicrostripConnectorType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, int Microstrip_Connector);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMicrostripEffectiveDielectric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMicrostripEffectiveDielectric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Microstrip_Dielec);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMicrostripEffectiveDielectric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMicrostripEffectiveDielectric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Microstrip_Dielec);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMicrostripKit", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMicrostripKit(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Microstrip_Kit);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMicrostripKit", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMicrostripKit(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Microstrip_Kit);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMicrostripSubstrateDielectric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMicrostripSubstrateDielectric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Microstrip_Dielec);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMicrostripSubstrateDielectric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMicrostripSubstrateDielectric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Microstrip_Dielec);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMicrostripThickness", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMicrostripThickness(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Thickness);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMicrostripThickness", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMicrostripThickness(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Thickness);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMicrostripWidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMicrostripWidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Width);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMicrostripWidth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMicrostripWidth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Width);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMicrostripZ0", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMicrostripZ0(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMicrostripZ0", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMicrostripZ0(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMutipleTransThrus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMutipleTransThrus(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Thrus);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetMutipleTransThrus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetMutipleTransThrus(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Thrus);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOpenStandardC0Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOpenStandardC0Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetOpenStandardC0Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetOpenStandardC0Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOpenStandardC1Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOpenStandardC1Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetOpenStandardC1Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetOpenStandardC1Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOpenStandardC2Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOpenStandardC2Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetOpenStandardC2Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetOpenStandardC2Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOpenStandardC3Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOpenStandardC3Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetOpenStandardC3Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetOpenStandardC3Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOpenStandardLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOpenStandardLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, System.Text.StringBuilder Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetOpenStandardLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetOpenStandardLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, string Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOpenStandardOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOpenStandardOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetOpenStandardOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetOpenStandardOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOpenStandardSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOpenStandardSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, System.Text.StringBuilder Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetOpenStandardSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetOpenStandardSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, string Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRFCorrectionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRFCorrectionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRFCorrectionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRFCorrectionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetReferenceImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetReferenceImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetReferenceImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetReferenceImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetReferencePlaneExtension", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetReferencePlaneExtension(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Ref_Plane_Ext);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetReferencePlaneExtension", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetReferencePlaneExtension(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, double Ref_Plane_Ext);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetReflectStandardComponent", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetReflectStandardComponent(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out int Reflect_Component);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetReflectStandardComponent", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetReflectStandardComponent(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Reflect_Component);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Select1PortResponseCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Select1PortResponseCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SelectFull1PortCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SelectFull1PortCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SelectFull3PortCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SelectFull3PortCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortStandardL0Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortStandardL0Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortStandardL0Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortStandardL0Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortStandardL1Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortStandardL1Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortStandardL1Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortStandardL1Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortStandardL2Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortStandardL2Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortStandardL2Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortStandardL2Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortStandardL3Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortStandardL3Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortStandardL3Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortStandardL3Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortStandardLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortStandardLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, System.Text.StringBuilder Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortStandardLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortStandardLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, string Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortStandardOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortStandardOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortStandardOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortStandardOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortStandardSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortStandardSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, System.Text.StringBuilder Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortStandardSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortStandardSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, string Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortXStandardL0Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortXStandardL0Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortXStandardL0Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortXStandardL0Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortXStandardL1Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortXStandardL1Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortXStandardL1Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortXStandardL1Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortXStandardL2Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortXStandardL2Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortXStandardL2Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortXStandardL2Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortXStandardL3Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortXStandardL3Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortXStandardL3Inductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortXStandardL3Inductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortXStandardLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortXStandardLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, System.Text.StringBuilder Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortXStandardLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortXStandardLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, string Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortXStandardOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortXStandardOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortXStandardOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortXStandardOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetShortXStandardSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetShortXStandardSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, System.Text.StringBuilder Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetShortXStandardSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetShortXStandardSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int Short_Standard, string Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetThruLineImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetThruLineImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetThruLineImpedance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetThruLineImpedance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Impedance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetThruLineReciprocalState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetThruLineReciprocalState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetThruLineReciprocalState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetThruLineReciprocalState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetThruLineReferenceFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetThruLineReferenceFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetThruLineReferenceFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetThruLineReferenceFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetThruLineReferenceLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetThruLineReferenceLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, System.Text.StringBuilder Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetThruLineReferenceLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetThruLineReferenceLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, string Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetThruLineReferenceLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetThruLineReferenceLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetThruLineReferenceLength", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetThruLineReferenceLength(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Length);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetThruLineReferenceLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetThruLineReferenceLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, out double Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetThruLineReferenceLoss", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetThruLineReferenceLoss(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, double Loss);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetThruLineSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetThruLineSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, System.Text.StringBuilder Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetThruLineSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetThruLineSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port, string Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AddTransFreqResponseCalBoth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AddTransFreqResponseCalBoth(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AddTransFreqResponseCalForward", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AddTransFreqResponseCalForward(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AddTransFreqResponseCalReverse", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AddTransFreqResponseCalReverse(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sel_Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ClearTransFreqResponseList", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearTransFreqResponseList(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AddTransmissionThrus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AddTransmissionThrus(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trans_Thru);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ClearTransmissionThrus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearTransmissionThrus(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitCutoffFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitCutoffFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitCutoffFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitCutoffFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitDielectric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitDielectric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitDielectric", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitDielectric(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Dielectric);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitLabel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitLabel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Label);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitLoadInductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitLoadInductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitLoadInductance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitLoadInductance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Inductance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitLoadOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitLoadOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitLoadResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitLoadResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitLoadResistance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitLoadResistance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Resistance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitOpenC0Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitOpenC0Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitOpenC0Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitOpenC0Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitOpenC1Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitOpenC1Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitOpenC1Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitOpenC1Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitOpenC2Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitOpenC2Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitOpenC2Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitOpenC2Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitOpenC3Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitOpenC3Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitOpenC3Capacitance", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitOpenC3Capacitance(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Capacitance);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitOpenOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitOpenOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitOpenOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitOpenOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitSLoadMinFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitSLoadMinFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitSLoadMinFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitSLoadMinFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, System.Text.StringBuilder Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, string Serial_Number);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitShortXOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitShortXOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Short_Standard, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitShortXOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitShortXOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Short_Standard, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetWaveguideCalKitType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetWaveguideCalKitType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Waveguide);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Waveguide);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetWaveguideCalKitloadOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetWaveguideCalKitloadOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetEffectivePower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetEffectivePower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Port, out double Level);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalSourceFrequencyMax", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalSourceFrequencyMax(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Source, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalSourceFrequencyMin", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalSourceFrequencyMin(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Source, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalSourceGPIBAddr", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalSourceGPIBAddr(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Source, out int Gpib_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetExternalSourceGPIBAddr", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetExternalSourceGPIBAddr(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Source, int Gpib_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalSourceModelNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalSourceModelNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Source, System.Text.StringBuilder Model);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalSourceNbPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalSourceNbPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Source, out int Nb_Points);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalSourcePower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalSourcePower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Source, out double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetExternalSourcePower", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetExternalSourcePower(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Source, double Power);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalSourceState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalSourceState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetExternalSourceState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetExternalSourceState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Source, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFastTriggerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFastTriggerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFastTriggerState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFastTriggerState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSpurReductionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSpurReductionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSpurReductionState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSpurReductionState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOperationStatusConditionRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOperationStatusConditionRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOperationStatusEnableRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOperationStatusEnableRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetOperationStatusEnableRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetOperationStatusEnableRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOperationStatusEventRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOperationStatusEventRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOperationStatusNegativeTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOperationStatusNegativeTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetOperationStatusNegativeTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetOperationStatusNegativeTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOperationStatusPositiveTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOperationStatusPositiveTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetOperationStatusPositiveTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetOperationStatusPositiveTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetQuestionableLimitStatusConditionRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetQuestionableLimitStatusConditionRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetQuestionableLimitStatusEnableRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetQuestionableLimitStatusEnableRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetQuestionableLimitStatusEnableRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetQuestionableLimitStatusEnableRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetQuestionableLimitStatusEventRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetQuestionableLimitStatusEventRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetQuestionableLimitStatusNegativeTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetQuestionableLimitStatusNegativeTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetQuestionableLimitStatusNegativeTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetQuestionableLimitStatusNegativeTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetQuestionableLimitStatusPositiveTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetQuestionableLimitStatusPositiveTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetQuestionableLimitStatusPositiveTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetQuestionableLimitStatusPositiveTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetQuestionableStatusConditionRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetQuestionableStatusConditionRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetQuestionableStatusEnableRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetQuestionableStatusEnableRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetQuestionableStatusEnableRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetQuestionableStatusEnableRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetQuestionableStatusEventRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetQuestionableStatusEventRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetQuestionableStatusNegativeTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetQuestionableStatusNegativeTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetQuestionableStatusNegativeTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetQuestionableStatusNegativeTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetQuestionableStatusPositiveTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetQuestionableStatusPositiveTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetQuestionableStatusPositiveTransitionFilter", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetQuestionableStatusPositiveTransitionFilter(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Filter);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepCWPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepCWPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Points);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepCWPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepCWPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Points);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepCWState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepCWState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepDelay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepDelay(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Delay);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepDelay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepDelay(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Delay);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepDelayType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepDelayType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepDelayType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepDelayType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Points);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Points);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepTime", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepTime(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Sweep_Time);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepTime", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepTime(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Sweep_Time);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepTimeDisplayState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepTimeDisplayState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepTimeDisplayState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepTimeDisplayState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepTimeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepTimeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepTimeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepTimeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepTimeType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepTimeType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Sweep_Time_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepTimeType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepTimeType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Sweep_Time_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Perform10MHzCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Perform10MHzCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Get4FPTestsetBiasTeesState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Get4FPTestsetBiasTeesState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Get4FPTestsetFrequencyMax", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Get4FPTestsetFrequencyMax(System.Runtime.InteropServices.HandleRef Instrument_Handle, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Get4FPTestsetFrequencyMin", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Get4FPTestsetFrequencyMin(System.Runtime.InteropServices.HandleRef Instrument_Handle, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Get4FPTestsetInfoState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Get4FPTestsetInfoState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Get4FPTestsetModel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Get4FPTestsetModel(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Model);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Get4FPTestsetRevision", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Get4FPTestsetRevision(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Revision);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Get4FPTestsetVersion", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Get4FPTestsetVersion(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Version);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetALCCalibrationLeveledStatus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetALCCalibrationLeveledStatus(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetALCCalibrationLeveledStatus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetALCCalibrationLeveledStatus(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetALCCalibrationPort1High", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetALCCalibrationPort1High(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetALCCalibrationPort1HighPort2Low", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetALCCalibrationPort1HighPort2Low(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetALCCalibrationPort1Low", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetALCCalibrationPort1Low(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetALCCalibrationPort1LowPort2High", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetALCCalibrationPort1LowPort2High(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetALCCalibrationPort2High", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetALCCalibrationPort2High(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetALCCalibrationPort2Low", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetALCCalibrationPort2Low(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetALCCalibrationState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetALCCalibrationState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetALCCalibrationState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetALCCalibrationState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformAnalogIFSelfTest", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformAnalogIFSelfTest(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AnalogInCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AnalogInCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAntialias", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAntialias(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAntialias", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAntialias(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Value);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAntialiasFilterState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAntialiasFilterState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAntialiasFilterState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAntialiasFilterState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAutocalSwitch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAutocalSwitch(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Position);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAutocalSwitch", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAutocalSwitch(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Position);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAutomaticIFCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAutomaticIFCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAutomaticIFCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAutomaticIFCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformDSPPCSelfTest", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformDSPPCSelfTest(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDefineDeviceTrigger", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDefineDeviceTrigger(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetDefineDeviceTrigger", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetDefineDeviceTrigger(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Data, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetDiagnosticModeState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetDiagnosticModeState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_EnableOperationComplete", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int EnableOperationComplete(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_EndDiagnosticMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int EndDiagnosticMode(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetErrorCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetErrorCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Error_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetErrorOldest", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetErrorOldest(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Error);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ClearErrorQueue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearErrorQueue(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetErrorQueue", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetErrorQueue(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExtendedIdentification", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExtendedIdentification(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Idn);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExtendedIdentificationAndSerialNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExtendedIdentificationAndSerialNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Idn);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetFCounterGPIBAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetFCounterGPIBAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Gpib_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetFCounterGPIBAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetFCounterGPIBAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Gpib_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_FindHelpLine", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int FindHelpLine(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Str_Val, System.Text.StringBuilder Line, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetGPIBAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetGPIBAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Gpib_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetGPIBAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetGPIBAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Gpib_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetHelpField", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetHelpField(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Str_Val, System.Text.StringBuilder Line, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIFAutoGainState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIFAutoGainState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIFAutoGainState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIFAutoGainState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformIFCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformIFCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIFCalibrationIFFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIFCalibrationIFFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIFCalibrationIFFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIFCalibrationIFFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIFGain", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIFGain(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Gain);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIFGain", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIFGain(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Gain);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIFGainAttenuatorState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIFGainAttenuatorState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Att, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIFGainAttenuatorState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIFGainAttenuatorState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Att, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIFMUXband", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIFMUXband(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Band);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIFMUXband", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIFMUXband(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Band);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIFMeasPathState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIFMeasPathState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIFMeasPathState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIFMeasPathState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIFRange", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIFRange(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Att, out double Range);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetIFRange", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetIFRange(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Att, double Range);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIdentificationNumber", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIdentificationNumber(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Idn);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetIdentificationString", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetIdentificationString(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Idn);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_InputReceiverCalibrationData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int InputReceiverCalibrationData(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Data, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformLOLevelCalFullPWMBoth", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformLOLevelCalFullPWMBoth(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformLOLevelCalHighPWMChA", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformLOLevelCalHighPWMChA(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformLOLevelCalHighPWMChB", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformLOLevelCalHighPWMChB(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformLOLevelCalLowPWMChA", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformLOLevelCalLowPWMChA(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformLOLevelCalLowPWMChB", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformLOLevelCalLowPWMChB(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetLastCalibrationStatus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetLastCalibrationStatus(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LatchDiagnosticRead", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LatchDiagnosticRead(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Value, out int Val);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_LatchDiagnosticWrite", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int LatchDiagnosticWrite(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Value, int Val);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetMnemonicsList", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetMnemonicsList(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder List, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNextCalibrationStepString", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNextCalibrationStepString(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Step);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetNumberOfPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetNumberOfPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetOperationCompleteFlag", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetOperationCompleteFlag(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Opc);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetParamReceiverCalState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetParamReceiverCalState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Param, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerMeterGPIBAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerMeterGPIBAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Gpib_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerMeterGPIBAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerMeterGPIBAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Gpib_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerUpFilePath", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerUpFilePath(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Chafile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerUpFilePath", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerUpFilePath(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Chafile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPowerUpResetType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPowerUpResetType(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Reset_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPowerUpResetType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPowerUpResetType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Reset_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPresetFilePath", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPresetFilePath(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Chafile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPresetFilePath", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPresetFilePath(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Chafile);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetPresetType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetPresetType(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Preset_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetPresetType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetPresetType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Preset_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRFCalibrationState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRFCalibrationState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRFCalibrationState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRFCalibrationState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformRFDeckSelfTest", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformRFDeckSelfTest(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Reboot", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Reboot(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformReceiverCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformReceiverCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Param, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetReceiverCalibrationData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetReceiverCalibrationData(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetReceiverFactoryCalState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetReceiverFactoryCalState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetReceiverFactoryCalState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetReceiverFactoryCalState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetReceiverParamState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetReceiverParamState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Param, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetReceiverParamState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetReceiverParamState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Param, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetReferenceAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetReferenceAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Port, out double Attenuation);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetReferenceAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetReferenceAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Port, double Attenuation);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRemoteLangage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRemoteLangage(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Langage);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRemoteLangage", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRemoteLangage(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Langage);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Reset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Reset(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRetraceRF", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRetraceRF(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRetraceRF", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRetraceRF(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformSQMCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformSQMCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformSelfTest", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformSelfTest(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SelfTest", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SelfTest(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSelfTestResults", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSelfTestResults(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Data, int Count, out int Return_Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetServiceRequestEnable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetServiceRequestEnable(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetServiceRequestEnable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetServiceRequestEnable(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ShutDown", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ShutDown(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformSourceSelfTest", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformSourceSelfTest(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_PerformSrcPertuneCalibration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int PerformSrcPertuneCalibration(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetStandardEventStatus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetStandardEventStatus(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetStandardEventStatusEnable", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetStandardEventStatusEnable(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetStandardEventStatusRegister", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetStandardEventStatusRegister(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_StartDianosticMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int StartDianosticMode(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_ClearStatus", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int ClearStatus(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetStatusByte", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetStatusByte(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Status);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetSweepMaxPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetSweepMaxPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Points);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetSweepMaxPoints", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetSweepMaxPoints(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Points);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SystemPreset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SystemPreset(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SystemPresetZero", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SystemPresetZero(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTCPIPAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTCPIPAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Tcpip_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTCPIPAddressGateway", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTCPIPAddressGateway(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Tcpip_Gateway);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTCPIPMACAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTCPIPMACAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Tcpip_Mac_Addr);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTCPIPMask", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTCPIPMask(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Tcpip_Mask);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTCPIPPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTCPIPPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTCPIPPort", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTCPIPPort(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Port, out double Attenuation);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestAttenuation", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestAttenuation(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Port, double Attenuation);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestsetGPIBAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestsetGPIBAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Gpib_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestsetGPIBAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestsetGPIBAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Gpib_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Trigg", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Trigg(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTroubleShootingMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTroubleShootingMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Ts_Mode);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTroubleShootingMode", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTroubleShootingMode(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Ts_Mode);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetUSBAddress", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetUSBAddress(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Usb_Add);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetVNADSPSoftwareVersion", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetVNADSPSoftwareVersion(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Revision);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetVNAOff", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetVNAOff(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetVNASoftwareVersion", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetVNASoftwareVersion(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Version);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Wait", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Wait(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetAutomaticDUTProtection", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetAutomaticDUTProtection(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetAutomaticDUTProtection", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetAutomaticDUTProtection(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBiasTeesHoldState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBiasTeesHoldState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBiasTeesHoldState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBiasTeesHoldState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRFOutputHoldState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRFOutputHoldState(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRFOutputHoldState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRFOutputHoldState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestsetBroadband", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestsetBroadband(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestsetBroadband", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestsetBroadband(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestsetLODivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestsetLODivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestsetLODivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestsetLODivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestsetLOMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestsetLOMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestsetLOMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestsetLOMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestsetRFDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestsetRFDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestsetRFDivisor", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestsetRFDivisor(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Divisor);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestsetRFMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestsetRFMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestsetRFMultiplier", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestsetRFMultiplier(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Multiplier);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestsetStartFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestsetStartFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestsetStartFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestsetStartFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestsetState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestsetState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestsetState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestsetState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestsetStopFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestsetStopFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestsetStopFrequency", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestsetStopFrequency(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, double Frequency);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTestsetWaveguide", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTestsetWaveguide(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTestsetWaveguide", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTestsetWaveguide(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Waveguide);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetActiveTrace", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetActiveTrace(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Trace);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetActiveTrace", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetActiveTrace(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetBalanceDeviceType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetBalanceDeviceType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Balance_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetBalanceDeviceType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetBalanceDeviceType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Balance_Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetD1S0MixedModeFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetD1S0MixedModeFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetD1S0MixedModeFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetD1S0MixedModeFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetD1S0Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetD1S0Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Topology);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetD1S0Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetD1S0Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Topology);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetD1S1MixedModeFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetD1S1MixedModeFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetD1S1MixedModeFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetD1S1MixedModeFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetD1S1Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetD1S1Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Topology);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetD1S1Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetD1S1Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Topology);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetD1S2MixedModeFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetD1S2MixedModeFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetD1S2MixedModeFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetD1S2MixedModeFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetD1S2Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetD1S2Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Topology);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetD1S2Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetD1S2Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Topology);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetD2S0MixedModeFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetD2S0MixedModeFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetD2S0MixedModeFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetD2S0MixedModeFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetD2S0Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetD2S0Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Topology);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetD2S0Topology", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetD2S0Topology(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Topology);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DefineExternalAnalogTrace", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DefineExternalAnalogTrace(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Ext, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DefineSParameterTrace", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DefineSParameterTrace(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Param);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceConfiguration", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceConfiguration(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, System.Text.StringBuilder Config);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, out int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTraceCount", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTraceCount(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Count);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTraceFormat", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTraceFormat(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Format);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_DefineUserCoefficientTrace", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int DefineUserCoefficientTrace(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Numerator, int Denominator, int Port);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AutoScaleAllTrace", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AutoScaleAllTrace(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AutoScaleAllTraceAllChannels", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AutoScaleAllTraceAllChannels(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_AutoScaleTrace", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int AutoScaleTrace(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTrace2PerDivScale", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTrace2PerDivScale(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out double Scale);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTrace2PerDivScale", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTrace2PerDivScale(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, double Scale);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTrace2ReferenceLevel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTrace2ReferenceLevel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out double Level);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTrace2ReferenceLevel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTrace2ReferenceLevel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, double Level);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTrace2ReferencePosition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTrace2ReferencePosition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Linepos);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTrace2ReferencePosition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTrace2ReferencePosition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Linepos);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceDisplaySize", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceDisplaySize(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTraceDisplaySize", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTraceDisplaySize(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Size);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTracePerDivScale", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTracePerDivScale(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out double Scale);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTracePerDivScale", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTracePerDivScale(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, double Scale);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTracePhaseOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTracePhaseOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTracePhaseOffset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTracePhaseOffset(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceReferenceLevel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceReferenceLevel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out double Level);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTraceReferenceLevel", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTraceReferenceLevel(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, double Level);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceReferencePosition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceReferencePosition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int Linepos);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTraceReferencePosition", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTraceReferencePosition(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int Linepos);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceYOffsetPhase", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceYOffsetPhase(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTraceYOffsetPhase", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTraceYOffsetPhase(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, double Offset);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceYPhaseWrapping", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceYPhaseWrapping(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTraceYPhaseWrapping", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTraceYPhaseWrapping(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceStatisticsData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceStatisticsData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out double Mean, out double Stddev, out double Ptop);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceStatisticsData2", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceStatisticsData2(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out double Mean, out double Stddev, out double Ptop);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTraceStatisticsState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTraceStatisticsState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTraceStatisticsState", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTraceStatisticsState(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Channel, int Trace, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalTriggerDelay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalTriggerDelay(System.Runtime.InteropServices.HandleRef Instrument_Handle, out double Delay);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetExternalTriggerDelay", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetExternalTriggerDelay(System.Runtime.InteropServices.HandleRef Instrument_Handle, double Delay);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalTriggerEdge", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalTriggerEdge(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Edge);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetExternalTriggerEdge", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetExternalTriggerEdge(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Edge);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalTriggerHandshake", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalTriggerHandshake(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetExternalTriggerHandshake", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetExternalTriggerHandshake(System.Runtime.InteropServices.HandleRef Instrument_Handle, int State);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetExternalTriggerType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetExternalTriggerType(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetExternalTriggerType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetExternalTriggerType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetManualTriggerType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetManualTriggerType(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetManualTriggerType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetManualTriggerType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetRemoteTriggerType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetRemoteTriggerType(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetRemoteTriggerType", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetRemoteTriggerType(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Type);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_Trig", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int Trig(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_TrigSingle", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int TrigSingle(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GetTriggerSource", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GetTriggerSource(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Source);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_SetTriggerSource", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int SetTriggerSource(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Source);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_writeInstrData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int writeInstrData(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Write_Buffer);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_readInstrData", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int readInstrData(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Number_Bytes_To_Read, System.Text.StringBuilder Read_Buffer, out int Num_Bytes_Read);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_writeArbitraryBlock", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int writeArbitraryBlock(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Cmd, string Buf, int Element_Size, int Count, ushort Ascii, out int Num_Bytes_Written);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_readArbitraryBlock", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int readArbitraryBlock(System.Runtime.InteropServices.HandleRef Instrument_Handle, [System.Runtime.InteropServices.Out] byte[] Buf, int Element_Size, int Count, ushort Ascii, out int Num_Bytes_Read);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_writeArbitraryBlockFromFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int writeArbitraryBlockFromFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Cmd, string Filename, ushort Ascii, out int Num_Bytes_Written);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_readArbitraryBlockToFile", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int readArbitraryBlockToFile(System.Runtime.InteropServices.HandleRef Instrument_Handle, string Filename, ushort Ascii, out int Num_Bytes_Read);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_setTimeout", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int setTimeout(System.Runtime.InteropServices.HandleRef Instrument_Handle, uint Tmo);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_getTimeout", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int getTimeout(System.Runtime.InteropServices.HandleRef Instrument_Handle, out uint Tmo);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_reset", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int reset(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_selfTest", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int selfTest(System.Runtime.InteropServices.HandleRef Instrument_Handle, out short Self_Test_Result, System.Text.StringBuilder Self_Test_Message);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_errorQuery", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int errorQuery(System.Runtime.InteropServices.HandleRef Instrument_Handle, out int Error_Code, System.Text.StringBuilder Error_Message);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_revisionQuery", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int revisionQuery(System.Runtime.InteropServices.HandleRef Instrument_Handle, System.Text.StringBuilder Driver_Rev, System.Text.StringBuilder Instr_Rev);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_GettingStarted", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int GettingStarted();

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_close", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int close(System.Runtime.InteropServices.HandleRef Instrument_Handle);

            [System.Runtime.InteropServices.DllImport("nornelia_32.dll", EntryPoint = "nornelia_error_message", CallingConvention = System.Runtime.InteropServices.CallingConvention.StdCall)]
            public static extern int error_message(System.Runtime.InteropServices.HandleRef Instrument_Handle, int Error_Code, System.Text.StringBuilder Error_Message);

            public static int TestForError(System.Runtime.InteropServices.HandleRef handle, int status)
            {
                // Only negative statuses are errors; warnings and success pass back unchanged.
                if (status < 0)
                {
                    ThrowError(handle, status);
                }
                return status;
            }

            /// <summary>
            /// Always throws. The driver turns the status into its text (the buffer must hold 256
            /// characters); the exception's ErrorCode is the status itself.
            /// </summary>
            public static int ThrowError(System.Runtime.InteropServices.HandleRef handle, int code)
            {
                System.Text.StringBuilder buffer = new System.Text.StringBuilder(256);
                error_message(handle, code, buffer);
                throw new System.Runtime.InteropServices.ExternalException(buffer.ToString(), code);
            }
        }
    }
}
