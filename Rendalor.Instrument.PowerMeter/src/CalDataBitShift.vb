''' <summary>
''' Bit fields of the 32-bit packed calibration date in the MA2420x calibration data: day in
''' bits 27-31, month in 23-26, year minus 2000 in 17-22, hour in 12-16, minute in 6-11 and
''' second in 0-5. Each mask keeps one field after it has been shifted into place.
''' </summary>
Public Enum CalDataBitShift As UInteger
    DayMask = &HF8000000UI
    MonthMask = &H7800000UI
    YearMask = &H7E0000UI
    HourMask = &H1F000UI
    MinuteMask = &HFC0UI
    SecondMask = &H3FUI
End Enum
