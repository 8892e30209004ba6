Imports System.Globalization
Imports System.Windows.Forms
Public Module Util

    ''' <summary>
    ''' Convert the current time to be in ISO 8601 format, which can be recognized
    ''' by SQL Server. 
    ''' </summary>
    ''' <param name="d">gives the date to be converted</param>
    ''' <returns>The string in ISO 8601 format: YYYY-MM-DDTHH:mm:ss</returns>
    ''' <remarks></remarks>
    Public Function ConvertDateToStringSQL(d As DateTime) As String
        ' The format is ISO 8601 and will be recognized by SQL
        Dim resultDateStr As String
        resultDateStr = d.ToString("s", CultureInfo.InvariantCulture)
        Return resultDateStr
    End Function

    ''' <summary>
    ''' Convert the current time to be in the format (yyyy-MM-dd HH:mm:ss) which can be recognized
    ''' by Microsoft Access 
    ''' </summary>
    ''' <param name="d">gives the date to be converted in DateTime class</param>
    ''' <returns>The time string in format (yyyy-MM-dd HH:mm:ss)</returns>
    ''' <remarks></remarks>
    Public Function ConvertDateToStringAccess(d As DateTime) As String
        ' our database only can assume one regional format for an entire
        ' instance, so ISO 8601 will be used
        Dim resultDateStr As String
        resultDateStr = d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture)
        Return resultDateStr
    End Function

End Module
