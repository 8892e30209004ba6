''' <summary>
''' Computes the sum, mean and sample standard deviation of a list of Decimal values. The
''' constructor copies the list, so later changes to the caller's list do not change any result.
''' Average divides Sum by the count and throws on an empty list. StandardDeviation calls Average
''' first, so it throws on an empty list too, and then sums the squared differences from that mean.
''' </summary>
Public Class Statistics
    Private numbers As New List(Of Decimal)()

    Public Sub New(ByVal lst As List(Of Decimal))
        numbers = New List(Of Decimal)(lst)
    End Sub

    Public Function Sum() As Decimal
        Dim total As Decimal = 0D
        For i As Integer = 0 To numbers.Count - 1
            total += Me.numbers(i)
        Next
        Return total
    End Function

    Public Function Average() As Decimal
        If numbers.Count = 0 Then
            Throw New System.Exception("Average can not be calculated because no numbers are found in a list.")
        End If

        Dim avg As Decimal = Me.Sum() / numbers.Count
        Return avg
    End Function

    Public Function StandardDeviation() As Decimal
        Dim avg As Decimal = Me.Average()
        Dim sumOfSquaresOfDifferences As Decimal = 0D
        Dim deviation As Decimal = 0D
        For Each number In numbers
            Dim difference As Decimal = number - avg
            sumOfSquaresOfDifferences += difference * difference
        Next
        ' Sample deviation, dividing by n - 1. The square root goes through Double, so precision
        ' drops to about 15 digits. Example: 2 and 4 give sqrt(2 / 1) ≈ 1.414. A single number gives 0.
        If numbers.Count > 1 Then
            deviation = CDec(System.Math.Sqrt(CDbl((sumOfSquaresOfDifferences / (numbers.Count - 1)))))
        End If
        Return deviation
    End Function

End Class
