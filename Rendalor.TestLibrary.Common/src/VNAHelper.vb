' Estimates a ripple tolerance in dB from a complex trace. PerformRippleAnalysis converts each
' point to dB and fits |z|² linearly against the real and imaginary parts. Calcpp then finds the
' largest swing between neighbouring local extremes, and Iterate bisects for the reflection
' coefficient whose mismatch ripple equals that swing. The result adds that coefficient's return
' loss to the trace offset.
Imports MatrixLibrary

Public Class VNAHelper

    Public Sub New()
    End Sub

    Public Function PerformRippleAnalysis(ByVal real As List(Of Double), ByVal imaginary As List(Of Double), ByVal magnitude As List(Of Double), ByRef TraceOffset As Single) As Double
        Dim throwAway As Integer ' To ignore location
        Return Me.PerformRippleAnalysis(real, imaginary, magnitude, TraceOffset, throwAway)
    End Function

    Public Function PerformRippleAnalysis(ByVal real As List(Of Double), ByVal imaginary As List(Of Double), ByVal magnitude As List(Of Double), ByRef TraceOffset As Single, ByRef location As Integer) As Double

        'Real Imaginary and Magnitude should be the list of numbers with ripples(trace)

        Dim RippleToleranceTop, RippleToleranceBottom, Iteration_singlesided As Single
        Dim S21EqDB, S21Eq As Double
        Dim coefficients As Matrix = New Matrix(real.Count, 3)
        Dim magnitudeSquared As Matrix = New Matrix(real.Count, 1)
        Dim magSquared As Matrix
        Dim iterMatrix As Matrix
        Dim mag(0) As Double

        ReDim mag(real.Count - 1)
        For i As Integer = 0 To real.Count - 1
            coefficients(i, 0) = 1.0
            coefficients(i, 1) = real(i)
            coefficients(i, 2) = imaginary(i)
            Dim mag2 As Double = (Math.Pow(Math.Abs(real(i)), 2)) + (Math.Pow(Math.Abs(imaginary(i)), 2))
            magnitudeSquared(i, 0) = mag2
            Dim mag3 As Double = Math.Sqrt(mag2)
            If mag3 = 0.0 Then
                mag3 = mag3 + 0.000000001 'To avoid Log10(0) error.
            End If
            ' 20·ln(m)/ln(10) is 20·log10(m), so 0.5 gives about -6.02 dB and a zero point, nudged
            ' to 1e-9, gives -180 dB. Values are appended and then read back at index i, so the
            ' list must be empty on entry.
            magnitude.Add(20 * Math.Log(mag3) / Math.Log(10))
            mag(i) = magnitude(i)
        Next

        magSquared = Matrix.Transpose(coefficients)
        ' Solves the normal equations (XᵀX)⁻¹Xᵀy, where X has rows [1, re, im] and y is |z|²;
        ' magSquared holds Xᵀ. XᵀX is invertible only with at least three points not all on one
        ' line.
        iterMatrix = Matrix.Multiply(Matrix.Multiply(Matrix.Inverse(Matrix.Multiply(magSquared, coefficients)), magSquared), magnitudeSquared)
        S21Eq = iterMatrix(1, 0)
        S21EqDB = iterMatrix(2, 0)

        Dim DCOffset As Double = Math.Abs(10 * (Math.Log((S21Eq / 2) ^ 2 + (S21EqDB / 2) ^ 2) / Math.Log(10)))

        Dim Tmp As Single
        Dim Offset As Single
        Dim loc As Single
        ' Scans indices 1 to Count-2 so that every point has both neighbours. With fewer than
        ' three points no extremes are found, and the swing defaults to 0.03.
        Calcpp(mag, 1, real.Count - 2, Iteration_singlesided, Offset, loc)
        TraceOffset = Offset
        location = CInt(loc)
        Iterate(Iteration_singlesided, Tmp)
        RippleToleranceTop = Math.Abs(Offset)
        ' Adds -20·log10(gamma). For example, gamma 0.005757 gives about 44.80 dB, so an offset of
        ' -1.5 yields 46.30.
        RippleToleranceBottom = RippleToleranceTop + CSng(-20 * Math.Log(Tmp) / Math.Log(10))

        'Round result to only two decimal places.
        RippleToleranceBottom = CSng(Format(RippleToleranceBottom, "#0.00"))

        Return CDbl(RippleToleranceBottom)

    End Function

    Private Sub Calcpp(ByVal Mag As Double(), ByVal start As Integer, ByVal stp As Integer, ByRef PP As Single, ByRef Offset As Single, ByRef loc As Single)
        Dim a As Single
        Dim b As Single
        Dim I As Integer
        Dim A1 As Single
        Dim PX As Integer = 0
        Dim PPA(3202) As Single
        ' Records strict local maxima and minima in trace order, starting at PPA(1); the array
        ' holds at most 3202 of them.
        For I = start To stp
            A1 = CSng(Mag(I - 1))
            a = CSng(Mag(I))
            b = CSng(Mag(I + 1))
            If a > A1 And a > b Then
                PX = PX + 1
                PPA(PX) = a
            End If
            If a < A1 And a < b Then
                PX = PX + 1
                PPA(PX) = a
            End If
        Next

        Dim p As Single
        PP = 0
        ' With two extremes, the swing is their difference and Offset is their midpoint. With one,
        ' both are measured against the mean of the end points. With none, Offset keeps the
        ' caller's value. In this branch loc is set to the extreme count, not to a position.
        If PX < 3 Then
            Select Case PX
                Case 2
                    p = Math.Abs(PPA(1) - PPA(2))
                    Offset = (PPA(1) + PPA(2)) / 2
                    PP = p
                Case 1
                    p = CSng(Math.Abs((Mag(start) + Mag(stp)) / 2 - (PPA(1))))
                    Offset = CSng(((Mag(start) + Mag(stp)) / 2))
                    PP = p
                Case Else
                    PP = 0.03
            End Select

            loc = PX

        Else
            ' Each interior extreme's swing is its distance from the mean of its neighbours; for
            ' example, -1, -3, -1 gives p = 2, Offset = -2 and loc = 2. If no swing exceeds 0, loc
            ' and Offset stay as they were passed in.
            For I = 2 To PX - 1
                p = Math.Abs((PPA(I - 1) + PPA(I + 1)) / 2 - PPA(I))
                If p > PP Then
                    PP = p
                    Offset = ((PPA(I - 1) + PPA(I + 1)) / 2 + PPA(I)) / 2
                    loc = I

                End If
            Next
        End If

        PPA = Nothing
    End Sub

    ''' <summary>
    ''' Bisects between G1 = 1 - 10^(-PP/40) and G3 = 10^(PP/40) - 1 for the gamma where
    ''' 20·log10((1+gamma)/|gamma-1|) equals PP. A negative limit means the ripple is too small, so
    ''' the lower bound rises. For PP = 0.1 the start is about 0.005757, already within 0.001 dB.
    ''' The loop stops at that tolerance, after 1000 steps, or when the bracket narrows below 1e-6.
    ''' </summary>
    Private Sub Iterate(ByVal PP As Single, ByRef gamma As Single)
        Dim e As Single
        Dim G1 As Single
        Dim G3 As Single
        Dim I As Integer
        Dim limit As Single

        Dim a As Single = PP / 2
        Dim b As Single = a
        G1 = CSng((1 - Math.Pow(10, (-1 * a / 20))))
        G3 = CSng((Math.Pow(10, (b / 20)) - 1))
        gamma = (G1 + G3) / 2
        limit = 1
        I = 0
        While Math.Abs(limit) > 0.001 And I < 1000
            Dim e1 As Single = CSng(-20 * (Math.Log(Math.Abs(gamma - 1)) / Math.Log(10)))
            Dim e2 As Single = CSng(-20 * (Math.Log(gamma + 1) / Math.Log(10)))
            e = Math.Abs(e1 - e2)
            limit = e - PP
            If limit < 0 Then
                G1 = gamma
                gamma = (G1 + G3) / 2
            Else
                G3 = gamma
                gamma = (G1 + G3) / 2

            End If

            If (Math.Abs(G1 - G3) < 0.000001) Then
                Exit While
            End If

        End While

    End Sub

End Class
