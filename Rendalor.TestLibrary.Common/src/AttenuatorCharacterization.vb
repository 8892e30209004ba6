Namespace Global.Rendalor.TestLibrary.Characterization

    ''' <summary>
    ''' Characterization data of one attenuator asset, read from the station assets database
    ''' (the .mdb file at mdbPath) by asset number.
    ''' </summary>
    Public Class AttenuatorCharacterization
        Inherits DatabaseLibrary.Transaction

        Private ReadOnly _assetNumber As String

        Public Sub New(ByVal mdbPath As String, ByVal assetNumber As String)
            MyBase.New(mdbPath)
            _assetNumber = assetNumber
        End Sub
    End Class

End Namespace
