Partial Public Class Adapter

#Region "Enumerations"
    ''' <summary>
    ''' Uncertainty calculation type
    ''' </summary>
    Public Enum UncertaintyType
        ''' <summary>
        ''' None is 0, so an unassigned UncertaintyType variable means None.
        ''' </summary>
        None = 0
        Basic = 1
        GUM = 2
    End Enum

    ''' <summary>
    ''' No member is 0, so an unassigned TestResultType variable holds 0, which matches no named
    ''' result type.
    ''' </summary>
    Public Enum TestResultType
        ''' <summary>
        ''' Pass or Fail Result
        ''' </summary>
        ''' <remarks>use for QC Records</remarks>
        PassFail = 1
        ''' <summary>
        ''' worst case value
        ''' </summary>
        ''' <remarks>use for QC records</remarks>
        WorstCase = 2
        MeasurementFile = 3
        TestPoints = 4
        MeasurementFileOther = 5
        MeasurementFileMultiCols = 6
        MeasurementFileAggregate = 7
        Alignment = 8
        Calibration = 9
        Manufacturing = 10
        Operational = 11
        ' Names the callers use for the types above.
        ArbMeasurementFile = MeasurementFile
        MEAS_FILE_DATA_SERIES = MeasurementFile
        OneMeasurementManyTestPoints = TestPoints
        TEST_POINT_XY = TestPoints
        TestPointTextList = MeasurementFileOther
        TEXT = MeasurementFileOther
        OneTestManyTestPointsFixedMeasurements = MeasurementFileMultiCols
        TEXT_DATA_SERIES = MeasurementFileMultiCols
    End Enum

#End Region

End Class 'Adapter
