Partial Public Class Transaction

#Region "Shared Utilities and types"

    Public Enum TransactionType
        MSAccess
        SQL
        Access = MSAccess
        SqlServer = SQL
        Old = MSAccess
        DST = MSAccess
    End Enum

    Public Class TransactionException
        Inherits Data.Common.DbException

        Protected command As String

        ReadOnly Property TransactionString()
            Get
                Return command
            End Get
        End Property

        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
        Public Sub New(ByVal message As String, ByVal dbCommand As String)
            MyBase.New(message)
            command = dbCommand
        End Sub
        Public Sub New(ByVal message As String, ByVal dbCommand As String, ByVal inner As Exception)
            MyBase.New(message, inner)
            command = dbCommand
        End Sub
        Private Sub New(ByVal info As Runtime.Serialization.SerializationInfo, ByVal context As Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            ' This key must match the one written in GetObjectData, or the command text is lost
            ' when the exception is deserialized.
            Me.command = info.GetString("TransactionString")
        End Sub
        Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            If (info Is Nothing) Then
                Throw New ArgumentNullException("Info has not been initialized")
            End If
            info.AddValue("TransactionString", command)
            MyBase.GetObjectData(info, context)
        End Sub
    End Class

    Public Class OpenDBFailedException
        Inherits TransactionException
        Public Sub New()
            MyBase.New()
        End Sub
        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub
        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub
        Public Sub New(ByVal message As String, ByVal dbCommand As String, ByVal inner As Exception)
            MyBase.New(message, dbCommand, inner)
        End Sub
    End Class

#End Region

#Region "Helper functions for update status and resequence specs"

    ' Model - Test - Spec
    Private Sub ReSequenceAsInATEWithCondition(ByVal command As Data.Common.DbCommand, ByVal model As String,
                                               ByVal stationType As Adapter.StationType, ByVal condition As String,
                                               ByRef sequence As Int32)

        ' The sequence for this station within a model (ATEStationSequence)
        ' is an absolute number and should not repeat.
        ' Re-organize the sequence so there are no gaps and sequence repeats in the order
        ' of the first appearance of the test.
        ' This should not change the order, just make it cleaner
        Dim seq As String = stationType.ToString + "Sequence"
        ' The station flag column must equal 1 for a spec to belong to this station.
        Dim test As String = "1"

        ' group by the main station group ID, not secondary (or later tertiary) group ID.
        Dim groupBy As String = "GroupID"
        ' Make an exception for the service station group ID
        If stationType = Adapter.StationType.Service Then
            groupBy = "ServiceGroupID"
        End If


        ' Get the list of group IDs from the db for the current test station
        Dim commandTest As Object = "select distinct {0}, min (" +
            seq + ")  " +
            "from Models INNER JOIN ModelSpecsJoin ON Models.ModelID = ModelSpecsJoin.ModelID " +
            "INNER JOIN  Specifications ON ModelSpecsJoin.SpecsID = Specifications.SpecsID " +
            "INNER JOIN Tests ON Specifications.TestID = Tests.TestID  " +
            "where ModelDescription like '" + Replace(model, "'", "''") + "' and " + stationType.ToString + "Test=" + test + " {1} " +
            " group by {2} " +
            "order by min (" + seq + ")"

        ' Get Group IDs (from Tests) for this model and station
        Dim tableTest As New Data.DataTable()
        Dim tableMeasurement As New Data.DataTable()
        Dim tableSpec As New Data.DataTable()

        command.CommandText = String.Format(commandTest, groupBy, condition, groupBy)

        Dim rowTest As Data.DataRow
        ExecuteDBCommand(command, tableTest)
        ' Loop over tests for this station and re-sequence the spec so they don't repeat between the same test
        For Each rowTest In tableTest.Rows
            ' The group value goes in without quotes, so the group column is compared as a number.
            Dim conditionMeasurement As String = condition + " and  " + groupBy + " =" + rowTest(groupBy).ToString
            command.CommandText = String.Format(commandTest, "Test", conditionMeasurement, "Test")

            ' Get the Test IDs (from Specs) for this model and station
            Dim rowMeasurement As Data.DataRow
            ExecuteDBCommand(command, tableMeasurement)
            For Each rowMeasurement In tableMeasurement.Rows
                ' Test and Measurement are text, so they are quoted and their quotes doubled.
                Dim conditionTest As String = conditionMeasurement + " and Test = '" & Replace(rowMeasurement("Test").ToString(), "'", "''") & "'"
                command.CommandText = String.Format(commandTest, "Measurement", conditionTest, "Measurement")

                ' Get the Measurements (from Specs) for this model and station
                Dim rowSpec As Data.DataRow
                ExecuteDBCommand(command, tableSpec)
                For Each rowSpec In tableSpec.Rows
                    Dim tableUpdate As New Data.DataTable()
                    Dim condition1 As String = conditionTest + " and Measurement = '" & Replace(rowSpec("Measurement").ToString(), "'", "''") & "'"
                    ' Sorting by the old sequence keeps the relative order of specs within one
                    ' measurement.
                    command.CommandText = "select Specifications.SpecsID from Models INNER JOIN " +
                    "ModelSpecsJoin ON Models.ModelID = ModelSpecsJoin.ModelID INNER JOIN " +
                    " Specifications ON ModelSpecsJoin.SpecsID = Specifications.SpecsID " +
                    "INNER JOIN Tests ON Specifications.TestID = Tests.TestID  where " +
                    "ModelDescription like '" + Replace(model, "'", "''") + "' and " + stationType.ToString + "Test=" + test + condition1 +
                    " order by " + seq

                    ' execute for each spec id found (no condition needed)
                    Dim rowUpdate As Data.DataRow
                    ExecuteDBCommand(command, tableUpdate)
                    For Each rowUpdate In tableUpdate.Rows
                        ' The UPDATE ... FROM join form is SQL Server syntax; it is keyed on one
                        ' SpecsID, so each spec row gets its own number.
                        command.CommandText = "UPDATE ModelSpecsJoin Set " + seq + "=" + sequence.ToString +
                        " from Models INNER JOIN ModelSpecsJoin ON Models.ModelID = ModelSpecsJoin.ModelID " +
                        "INNER JOIN " + " Specifications ON ModelSpecsJoin.SpecsID = " +
                        "Specifications.SpecsID INNER JOIN Tests ON Specifications.TestID = Tests.TestID " +
                        " where " + "ModelDescription like '" + Replace(model, "'", "''") + "' and " +
                        stationType.ToString + "Test=" + test + " and Specifications.SpecsID =" + rowUpdate("SpecsID").ToString

                        command.ExecuteNonQuery()
                        ' sequence is ByRef, so the caller gets back the next free number.
                        ' Starting at 5 with three specs writes 5, 6 and 7 and returns 8.
                        sequence = sequence + 1
                    Next
                Next

            Next
        Next


    End Sub

#End Region

#Region "Task Status frame"

    Public Sub TaskStatus()
        statusWindow = New StatusWin()

        ' Application.Run runs a message loop and does not return until the window closes, so this
        ' call blocks its thread.
        Application.Run(statusWindow)

    End Sub

    ''' <summary>Waits until the thread running TaskStatus has made the status window.</summary>
    Private Sub WaitForStatusWindow()
        System.Threading.SpinWait.SpinUntil(Function() statusWindow IsNot Nothing AndAlso statusWindow.IsHandleCreated)
    End Sub

#End Region

End Class
