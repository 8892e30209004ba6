Imports System.Windows.Forms
Imports Rendalor.DatabaseLibrary

Public Class frmViewReport

    ''' <summary>
    ''' Keeps the passed object, not the caller's ByRef variable.
    ''' </summary>
    Private adapter As Adapter
    
    Public Sub New(ByRef execAdapter As Rendalor.DatabaseLibrary.Adapter)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        adapter = execAdapter
    End Sub
    
End Class
