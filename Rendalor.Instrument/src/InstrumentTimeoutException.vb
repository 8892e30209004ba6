''' <summary>
''' Timeout form of InstrumentException. The parameterless and inner-exception constructors use a
''' fixed default message, while the others take a caller message and, optionally, the failed
''' command.
''' </summary>
<Serializable()> _
Public Class InstrumentTimeoutException
    Inherits InstrumentException

    Private Const msg As String = "An instrument operation timed out."

    Public Sub New()
        MyBase.New(msg)

    End Sub

    Public Sub New(ByVal ie As Exception)
        MyBase.New(msg, ie)

    End Sub

    Public Sub New(ByVal message As String, ByVal visaCommand As String)
        MyBase.New(message, visaCommand)

    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)

    End Sub
End Class
