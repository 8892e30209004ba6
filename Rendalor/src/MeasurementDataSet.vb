' Extends a typed DataSet with delegate types for handling row changes in three of its tables: the
' measurement file, the measurements and the test point results.
#Region "Imports Statements"

Imports Rendalor.DatabaseLibrary.DataHandlingUtilities
Imports Rendalor.Instrument
Imports System.Data.OleDb

#End Region

Partial Public Class MeasurementDataSet
  Inherits DataSet

  ''' <summary>
  ''' Each delegate takes the sender and a table-specific row change argument, so a handler sees the
  ''' changed row and its action.
  ''' </summary>
  <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
  Public Delegate Sub MeasurementFileRowChangeEventHandler(ByVal sender As Object, ByVal e As MeasurementFileRowChangeEvent)

  <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
  Public Delegate Sub MeasurementsRowChangeEventHandler(ByVal sender As Object, ByVal e As MeasurementsRowChangeEvent)

  <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")> _
  Public Delegate Sub TestPointResultsRowChangeEventHandler(ByVal sender As Object, ByVal e As TestPointResultsRowChangeEvent)

End Class
