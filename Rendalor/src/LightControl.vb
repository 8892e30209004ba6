''' <summary>
''' Drives a three-colour indicator light over a serial port and can optionally mirror it on an
''' on-screen LightsForm. Callers pick a colour through TestStatus, then StartControlLight runs a
''' BackgroundWorker that opens the port and alternates between the chosen colour and off every
''' blink-rate milliseconds until StopLightControl cancels it. On exit the worker turns the light
''' off and closes the port. mIsEnabled is shared between both paths: the blink loop only toggles
''' while it is true, a failed write clears it, and worker completion resets it. Each colour is sent
''' as the single character whose code equals its LightColour value.
''' </summary>
Public Class LightControl

    Private WithEvents mSerialPort1 As System.IO.Ports.SerialPort
    Private mLightControlForm As LightsForm
    Private mCurrentStatus As Boolean = False
    Private mCurrentSelection As LightColour = LightColour.OFF
    Private mIsEnabled As Boolean = False
    Private mSoftlightsEnabled As Boolean = False
    Private mBlinkControl As Boolean = True
    Public Event ControlLightError()
    Private WithEvents BackgroundLightControl As New System.ComponentModel.BackgroundWorker
    Private mBlinkRate As Integer = 250

    Enum TestStationStatus As Integer
        ErrorDetected = 0           'Red
        NeedAttention = 1           'yellow 
        TestsComplete = 2           'green
    End Enum

    ''' <summary>
    ''' HardLightControl and SetColor pass these numeric values through Convert.ToChar and write the
    ''' result as one character. With the Default encoding set in OpenPort, OFF = 255 becomes the
    ''' character with code 255.
    ''' </summary>
    Enum LightColour As Int32
        Red = 251
        Yellow = 191
        Green = 239
        RYG = 171
        OFF = 255
    End Enum

    Sub New(ByVal blinkRate As Integer)
        ' The port is created but not opened here. The worker calls OpenPort, which applies the
        ' timeouts and encoding before opening.
        mSerialPort1 = New IO.Ports.SerialPort("COM1", 9600, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
        mBlinkRate = blinkRate
    End Sub

    Sub New(ByVal portNumber As Integer, ByVal blinkRate As Integer)
        mSerialPort1 = New IO.Ports.SerialPort("COM" & portNumber.ToString(), 9600, IO.Ports.Parity.None, 8, IO.Ports.StopBits.One)
        mBlinkRate = blinkRate

    End Sub

    ''' <summary>
    ''' Only maps a status to the colour the blink loop will show next and writes nothing to the
    ''' port. Any value outside the three statuses hits the empty Case Else, which leaves the
    ''' previous selection in place.
    ''' </summary>
    WriteOnly Property TestStatus()
        Set(value)
            Select Case value
                Case TestStationStatus.ErrorDetected
                    mCurrentSelection = LightColour.Red

                Case TestStationStatus.NeedAttention
                    mCurrentSelection = LightColour.Yellow

                Case Is = TestStationStatus.TestsComplete
                    mCurrentSelection = LightColour.Green
                Case Else

            End Select
        End Set
    End Property


    Property IsEnabled()
        Get
            Return mIsEnabled
        End Get
        Set(value)
            mIsEnabled = value
        End Set
    End Property

    ''' <summary>
    ''' Writes one colour character directly, with no buffer discard and no form update. A failure
    ''' is routed to ErrorHandler, but unlike HardLightControl it does not clear mIsEnabled.
    ''' </summary>
    Sub SetColor(ByVal eColour As LightColour)
        Try
            mSerialPort1.Write(Convert.ToChar(eColour).ToString())

        Catch ex As Exception
            ErrorHandler(ex, "General Exception Set Colour")
        End Try
    End Sub
    'serialport config & open
    Sub OpenPort()
        Try
            mSerialPort1.ReadTimeout = 500
            mSerialPort1.WriteTimeout = 500
            mSerialPort1.Encoding = System.Text.Encoding.Default

            ' The IsOpen check lets repeated starts reuse a port that is already open instead of
            ' failing on a second Open.
            If (mSerialPort1.IsOpen = False) Then
                mSerialPort1.Open()
            End If

        Catch ex As Exception
            ErrorHandler(ex, "General Exception Open Port")
        End Try

    End Sub

    Sub ClosePort()
        If (mSerialPort1.IsOpen = True) Then
            mSerialPort1.Close()
        End If
    End Sub

    Sub StartControlLight()
        ' mIsEnabled is set before the worker starts so that the first loop iteration already
        ' blinks. If the worker is already busy, only the flag changes.
        mIsEnabled = True

        If Not (mSerialPort1 Is Nothing) And _
        Not (BackgroundLightControl.IsBusy) Then
            BackgroundLightControl.WorkerSupportsCancellation = True
            BackgroundLightControl.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Requests cancellation and then polls up to 100 times at 100 ms, so it waits at most about 10
    ''' seconds. DoEvents keeps the calling UI responsive while it waits. It returns even if the
    ''' worker is still busy after that.
    ''' </summary>
    Sub StopLightControl()
        Dim count As Integer = 0
        If (BackgroundLightControl.IsBusy = True) Then
            BackgroundLightControl.CancelAsync()
            While (BackgroundLightControl.IsBusy = True) AndAlso _
            (count < 100)
                System.Threading.Thread.Sleep(100)
                count += 1
                Application.DoEvents()
            End While

        End If
    End Sub

    Private Sub BackgroundLightControlTask(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundLightControl.DoWork
        Dim worker As System.ComponentModel.BackgroundWorker = CType(sender, System.ComponentModel.BackgroundWorker)

        OpenPort()


        If (mSoftlightsEnabled) Then
            mLightControlForm = New LightsForm
            mLightControlForm.TopMost = True
            mLightControlForm.Show()
        End If

        ' Each pass toggles once and then sleeps mBlinkRate. With a rate of 250, the light is on
        ' for about 250 ms and off for about 250 ms, so a full cycle takes roughly half a second.
        ' Cancellation is only noticed between passes, so stopping can lag by up to one blink
        ' period.
        While (worker.CancellationPending = False)
            LightControlBlinkControl()
            System.Threading.Thread.Sleep(mBlinkRate)
            Application.DoEvents()
        End While

        ' Forcing OFF before ClosePort ensures the light is left dark, whatever phase the blink
        ' was in when cancellation arrived.
        HardLightControl(LightColour.OFF)
        If (mSoftlightsEnabled) Then
            mLightControlForm.Close()
        End If
        ClosePort()

        If (worker.CancellationPending = True) Then
            e.Cancel = True
        End If

    End Sub

    Private Sub BackgroundLightControl_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundLightControl.RunWorkerCompleted
        ' Runs once the worker ends, whether it was cancelled or not. This makes IsEnabled read
        ' False afterwards, until StartControlLight sets it again.
        mIsEnabled = False
    End Sub
    'exception handling
    Private Sub ErrorHandler(ByVal ex As Exception, ByVal title As String)
        Dim innerException As String = String.Empty
        Dim msg As String = String.Empty

        If Not (ex.InnerException Is Nothing) Then
            innerException = ex.InnerException.ToString()
        End If

        msg = String.Format("{0}{1} Control Lights Exception!", ex.Message.ToString(), Environment.NewLine)

        ' Listeners only receive a parameterless event, so the exception details do not reach them
        ' through this path.
        RaiseEvent ControlLightError()

    End Sub

    Private Sub LightControlBlinkControl()

        ' mCurrentStatus records whether the last write was the colour or OFF. The toggle
        ' therefore alternates on every call, and a change of TestStatus shows up at the next "on"
        ' phase.
        If (mIsEnabled) And (mBlinkControl) Then
            ' toggle light
            If (mCurrentStatus = False) Then
                'Turn Light On 
                HardLightControl(mCurrentSelection)
                mCurrentStatus = True
            Else
                'Turn Light Off
                HardLightControl(LightColour.OFF)
                mCurrentStatus = False
            End If
        End If
    End Sub
    Public Sub HardLightControl(ByVal enumLight As LightColour)
        Try
            ' Clear the serial port buffer
            mSerialPort1.DiscardOutBuffer()
            mSerialPort1.Write(Convert.ToChar(enumLight).ToString())

            updateLightsForm(enumLight)

        Catch ex As Exception
            ErrorHandler(ex, "RS232 Port Write Error")
            ' Clearing mIsEnabled stops further toggling in the blink loop after a write failure.
            ' The worker itself keeps running until it is cancelled.
            mIsEnabled = False
        End Try
    End Sub
    Private Sub updateLightsForm(ByVal enumLight As LightColour)
        ' The form is only created by the worker when soft lights are enabled, so this guard keeps
        ' the method away from mLightControlForm otherwise.
        If Not (mSoftlightsEnabled) Then
            Exit Sub
        End If

        ' RYG has no case here, so the on-screen images stay as they were when that value is sent.
        Select Case enumLight
            Case LightColour.Red
                mLightControlForm.RedOnPictureBox.Visible = True
                mLightControlForm.YellowOnPictureBox.Visible = False
                mLightControlForm.GreenOnPictureBox.Visible = False
            Case LightColour.Yellow
                mLightControlForm.YellowOnPictureBox.Visible = True
                mLightControlForm.RedOnPictureBox.Visible = False
                mLightControlForm.GreenOnPictureBox.Visible = False

            Case LightColour.Green
                mLightControlForm.GreenOnPictureBox.Visible = True
                mLightControlForm.RedOnPictureBox.Visible = False
                mLightControlForm.YellowOnPictureBox.Visible = False
            Case LightColour.OFF
                mLightControlForm.RedOnPictureBox.Visible = False
                mLightControlForm.YellowOnPictureBox.Visible = False
                mLightControlForm.GreenOnPictureBox.Visible = False
        End Select
    End Sub

End Class
