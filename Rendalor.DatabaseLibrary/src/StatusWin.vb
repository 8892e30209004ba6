''' <summary>
''' Progress window whose close button asks for confirmation until SetTaskDone is called.
''' </summary>
Public Class StatusWin
    ''' <summary>
    ''' Variable that shows whether the task is done or not. 
    ''' </summary>
    Private taskDone As Boolean

    ''' <summary>
    ''' Warn user before closing the window midway. 
    ''' </summary>
    Private Sub StatusWin_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Only a user-initiated close asks, and only while the task runs. Closes from code or from
        ' Windows go straight through.
        If (e.CloseReason = CloseReason.UserClosing And taskDone = False) Then
            If (MsgBox("Are you sure you want to stop the task and exit?", MsgBoxStyle.YesNo) = MsgBoxResult.No) Then
                e.Cancel = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Form load event to initialize the task done value. 
    ''' </summary>
    Private Sub Log_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        taskDone = False
    End Sub

    ''' <summary>
    ''' Set task done to true. 
    ''' </summary>
    Public Sub SetTaskDone()
        ' After this call, closing asks nothing.
        taskDone = True
    End Sub
End Class
