' Exception for failed instrument operations that can record which command failed, appending that
' command to the message and carrying it through serialization. GetObjectData stores the command
' under the key CommandString, and the private serialization constructor reads it back under the
' same key, so the two must stay in step.
Imports System.Runtime.Serialization

<Serializable()> _
Public Class InstrumentException
    Inherits Exception
    ''' <summary>
    ''' Stays Nothing unless one of the visaCommand constructors set it.
    ''' </summary>
    Private command As String

    Public Sub New()

    End Sub

    Public Sub New(ByVal message As String)
        MyBase.New(message)

    End Sub

    Public Sub New(ByVal message As String, ByVal inner As Exception)
        MyBase.New(message, inner)

    End Sub

    Public Sub New(ByVal message As String, ByVal visaCommand As String)
        ' Example: message "Write failed" with command "*RST" becomes "Write failed (Failed
        ' command: *RST)".
        MyBase.New(message & " (Failed command: " & visaCommand & ")")
        command = visaCommand
    End Sub

    Public Sub New(ByVal message As String, ByVal visaCommand As String, ByVal inner As Exception)
        MyBase.New(message & " (Failed command: " & visaCommand & ")", inner)
        command = visaCommand
    End Sub

    Private Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)

        command = info.GetString("CommandString")
    End Sub

    Public ReadOnly Property FailedCommand() As String
        Get
            Return command
        End Get
    End Property

    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        If (info Is Nothing) Then
            Throw New ArgumentNullException("Info has not been initialized")
        End If

        info.AddValue("CommandString", command)
        MyBase.GetObjectData(info, context)
    End Sub
End Class
