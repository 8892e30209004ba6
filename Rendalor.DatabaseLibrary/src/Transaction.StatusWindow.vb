Partial Public Class Transaction

#Region "Status window callbacks"
    ' These run on the status window's own thread: the jobs queue them with statusWindow.BeginInvoke.

    ''' <summary>
    ''' Appends a line to the status window's text.
    ''' </summary>
    Private Sub AppendStatusLine(ByVal text As String)
        ' Each entry ends with vbCrLf, so the next appended text starts on a new line, and an
        ' empty text leaves one blank line.
        statusWindow.TxtStatus.AppendText(text & vbCrLf)
    End Sub

    ''' <summary>
    ''' reportStatus queues this through statusWindow.BeginInvoke, so the message shows as one line,
    ''' unchanged.
    ''' </summary>
    Private Sub UpdatingStatus(ByVal msg As String)
        AppendStatusLine(msg)
    End Sub

    ' Wide window for the table listings of the clean-up and merge jobs.
    Private Sub ExpandWindow()
        ' ClientSize excludes the border and title bar, so the outer window ends up larger than
        ' 800 by 600.
        statusWindow.ClientSize = New Drawing.Size(800, 600)
    End Sub

    Private Sub ExpandWindowAgain()
        ' Calling this after ExpandWindow leaves the size unchanged, since both set the same
        ' client size.
        ExpandWindow()
    End Sub

    ' Narrow window (the designer's size) for the copy jobs.
    Private Sub ShrinkWindowFinal()
        ' This is a client area of 270 by 366, again excluding the frame.
        statusWindow.ClientSize = New Drawing.Size(270, 366)
    End Sub

    Private Sub ShrinkWindowAgain()
        ShrinkWindowFinal()
    End Sub

    Private Sub AddBlankLineAgain()
        ' An empty string writes only vbCrLf, which leaves a blank line between blocks of output.
        AppendStatusLine(String.Empty)
    End Sub

    Private Sub ShowCommitting()
        ' The text is fixed, so the window shows the same line whenever this is queued.
        AppendStatusLine("Committing transaction ...")
    End Sub

    Private Sub ShowDoneFinal()
        ' ShowDoneFinal, ShowDoneNotice and ShowFinalDone all write this same text.
        AppendStatusLine("Done.")
    End Sub

    Private Sub ShowDoneNotice()
        AppendStatusLine("Done.")
    End Sub

    Private Sub ShowFinalDone()
        AppendStatusLine("Done.")
    End Sub

    ' One per failure branch of the jobs: the transaction is being rolled back.
    Private Sub ShowRollbackStart()
        ' All twelve rollback callbacks from ShowRollbackStart to ShowRollbackAbort write this
        ' identical line.
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackStep()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackEnd()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackRetry()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackCancel()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackReset()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackFinal()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackLast()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackClosing()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackNotice()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackWarning()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    Private Sub ShowRollbackAbort()
        AppendStatusLine("Rolling back transaction ...")
    End Sub

    ' The task is over: closing the window no longer asks for confirmation.
    Private Sub MarkTaskComplete()
        ' MarkTaskComplete, MarkTaskCompleted, MarkTaskEnded, MarkTaskFinished and MarkTaskStopped
        ' each make this same call.
        statusWindow.SetTaskDone()
    End Sub

    Private Sub MarkTaskCompleted()
        statusWindow.SetTaskDone()
    End Sub

    Private Sub MarkTaskEnded()
        statusWindow.SetTaskDone()
    End Sub

    Private Sub MarkTaskFinished()
        statusWindow.SetTaskDone()
    End Sub

    Private Sub MarkTaskStopped()
        statusWindow.SetTaskDone()
    End Sub

    Private Sub CloseWindow()
        ' Once the window is closed, a later BeginInvoke on statusWindow has no window to post to,
        ' so this call belongs after the last queued message.
        statusWindow.Close()
    End Sub
#End Region

#Region "Copy job state"
    ''' <summary>
    ''' State of one CopyTestsSQLToSQLWithTPExtensions run that its queued status messages read.
    ''' </summary>
    Private Class CopyJob
        ''' <summary>
        ''' Append goes through Owner, so Owner must be set before any of this job's messages are
        ''' queued.
        ''' </summary>
        Public Owner As Transaction
        Public GroupTable As DataTable
        ''' <summary>
        ''' The message callbacks read Message when they run on the window thread, not when they are
        ''' queued, so a new assignment before they run changes what is shown.
        ''' </summary>
        Public Message As String
        Public RecordTable As DataTable
        ''' <summary>
        ''' RecordIndex and RecordTable feed "Record n of m", e.g. index 3 with a 10-row RecordTable
        ''' gives "Record 3 of 10".
        ''' </summary>
        Public RecordIndex As Integer
        ''' <summary>
        ''' LogExecutionTime prints these as they stand, e.g. 1 and 5 give "Execution time: 1 hours
        ''' 5 min." with two spaces.
        ''' </summary>
        Public Hours As Integer
        Public Minutes As Integer

        Private Sub Append(ByVal text As String)
            ' This is private, yet RecordProgressLog can reach it, because a nested class may use
            ' the private members of the class that contains it.
            Owner.AppendStatusLine(text)
        End Sub

        Public Sub AppendMessageStart()
            Append(Message)
        End Sub

        Public Sub AppendMessageEnd()
            Append(Message)
        End Sub

        Public Sub AppendMessageNote()
            Append(Message)
        End Sub

        Public Sub LogExecutionTime()
            Append("Execution time: " & Hours.ToString & " hours  " & Minutes.ToString & " min.")
        End Sub

        ''' <summary>
        ''' Tables of one source record, kept apart from the next record's so a queued message
        ''' reads the values of its own record.
        ''' </summary>
        Public Class RecordProgressLog
            ''' <summary>
            ''' The context supplies Message, RecordIndex, RecordTable and GroupTable, which all
            ''' records share; only SpecsTable and TestTable belong to one record.
            ''' </summary>
            Public Context As CopyJob
            Public SpecsTable As DataTable
            Public TestTable As DataTable

            Public Sub New(ByVal previous As RecordProgressLog)
                ' With no previous log, all three fields stay Nothing; otherwise the references
                ' are copied, so both logs point at the same DataTables until a field is
                ' reassigned.
                If previous IsNot Nothing Then
                    Context = previous.Context
                    SpecsTable = previous.SpecsTable
                    TestTable = previous.TestTable
                End If
            End Sub

            Private Sub Append(ByVal text As String)
                Context.Append(text)
            End Sub

            Public Sub LogRecordProgress()
                ' Both numbers come from the shared CopyJob, so they are read as they stand when
                ' this callback runs.
                Append("Record " & Context.RecordIndex.ToString & " of " & Context.RecordTable.Rows.Count.ToString)
            End Sub

            Public Sub AppendMessageRaw()
                Append(Context.Message)
            End Sub

            Public Sub AppendMessageLine()
                Append(Context.Message)
            End Sub

            Public Sub AppendMessageBreak()
                Append(Context.Message)
            End Sub

            Public Sub AppendMessageSpacer()
                Append(Context.Message)
            End Sub

            Public Sub LogSpecsId()
                ' This reads only row 0, so SpecsTable needs at least one row with a SpecsID
                ' column, or the indexer throws.
                Append("New SpecsID: " & SpecsTable.Rows(0)("SpecsID").ToString)
            End Sub

            Public Sub LogSpecsIdAlt()
                Append("New SpecsID: " & SpecsTable.Rows(0)("SpecsID").ToString)
            End Sub

            Public Sub LogGroupId()
                ' GroupTable lives on CopyJob, so every record reports the group ID that is
                ' current when the callback runs.
                Append("New GroupID: " & Context.GroupTable.Rows(0)("GroupID").ToString)
            End Sub

            Public Sub LogTestId()
                ' This needs TestTable to have a row 0 with a TestID column.
                Append("New TestID: " & TestTable.Rows(0)("TestID").ToString)
            End Sub
        End Class
    End Class
#End Region

End Class
