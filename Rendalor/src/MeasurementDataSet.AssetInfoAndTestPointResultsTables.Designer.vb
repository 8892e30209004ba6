Option Strict Off
Option Explicit On

Partial Public Class MeasurementDataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class AssetInfoDataTable
        Inherits Global.System.Data.TypedTableBase(Of AssetInfoRow)
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnGroupTitle = MyBase.Columns("GroupTitle")
            Me.columnAssetNumber = MyBase.Columns("AssetNumber")
            Me.columnModelNumber = MyBase.Columns("ModelNumber")
            Me.columnDescription = MyBase.Columns("Description")
            Me.columnSerialNumber = MyBase.Columns("SerialNumber")
            Me.columnCalDueDate = MyBase.Columns("CalDueDate")
            Me.columnManufacturer = MyBase.Columns("Manufacturer")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnGroupTitle = New Global.System.Data.DataColumn("GroupTitle", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnGroupTitle)
            Me.columnAssetNumber = New Global.System.Data.DataColumn("AssetNumber", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAssetNumber)
            Me.columnModelNumber = New Global.System.Data.DataColumn("ModelNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnModelNumber)
            Me.columnDescription = New Global.System.Data.DataColumn("Description", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDescription)
            Me.columnSerialNumber = New Global.System.Data.DataColumn("SerialNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSerialNumber)
            Me.columnCalDueDate = New Global.System.Data.DataColumn("CalDueDate", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnCalDueDate)
            Me.columnManufacturer = New Global.System.Data.DataColumn("Manufacturer", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnManufacturer)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnGroupTitle, Me.columnAssetNumber}, true))
            Me.columnGroupTitle.AllowDBNull = false
            Me.columnAssetNumber.AllowDBNull = false
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewAssetInfoRow() As AssetInfoRow
            Return CType(Me.NewRow,AssetInfoRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New AssetInfoRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(AssetInfoRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.AssetInfoRowChangedEvent) Is Nothing) Then
                RaiseEvent AssetInfoRowChanged(Me, New AssetInfoRowChangeEvent(CType(e.Row,AssetInfoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.AssetInfoRowChangingEvent) Is Nothing) Then
                RaiseEvent AssetInfoRowChanging(Me, New AssetInfoRowChangeEvent(CType(e.Row,AssetInfoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.AssetInfoRowDeletedEvent) Is Nothing) Then
                RaiseEvent AssetInfoRowDeleted(Me, New AssetInfoRowChangeEvent(CType(e.Row,AssetInfoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.AssetInfoRowDeletingEvent) Is Nothing) Then
                RaiseEvent AssetInfoRowDeleting(Me, New AssetInfoRowChangeEvent(CType(e.Row,AssetInfoRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveAssetInfoRow(ByVal row As AssetInfoRow)
            Me.Rows.Remove(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Shared Function GetTypedTableSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
            Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
            Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
            Dim ds As MeasurementDataSet = New MeasurementDataSet()
            Dim any1 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any1.Namespace = "http://www.w3.org/2001/XMLSchema"
            any1.MinOccurs = New Decimal(0)
            any1.MaxOccurs = Decimal.MaxValue
            any1.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any1)
            Dim any2 As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
            any2.Namespace = "urn:schemas-microsoft-com:xml-diffgram-v1"
            any2.MinOccurs = New Decimal(1)
            any2.ProcessContents = Global.System.Xml.Schema.XmlSchemaContentProcessing.Lax
            sequence.Items.Add(any2)
            Dim attribute1 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute1.Name = "namespace"
            attribute1.FixedValue = ds.Namespace
            type.Attributes.Add(attribute1)
            Dim attribute2 As Global.System.Xml.Schema.XmlSchemaAttribute = New Global.System.Xml.Schema.XmlSchemaAttribute()
            attribute2.Name = "tableTypeName"
            attribute2.FixedValue = "AssetInfoDataTable"
            type.Attributes.Add(attribute2)
            type.Particle = sequence
            Dim dsSchema As Global.System.Xml.Schema.XmlSchema = ds.GetSchemaSerializable
            If xs.Contains(dsSchema.TargetNamespace) Then
                Dim s1 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Dim s2 As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
                Try 
                    Dim schema As Global.System.Xml.Schema.XmlSchema = Nothing
                    dsSchema.Write(s1)
                    Dim schemas As Global.System.Collections.IEnumerator = xs.Schemas(dsSchema.TargetNamespace).GetEnumerator
                    Do While schemas.MoveNext
                        schema = CType(schemas.Current,Global.System.Xml.Schema.XmlSchema)
                        s2.SetLength(0)
                        schema.Write(s2)
                        If (s1.Length = s2.Length) Then
                            s1.Position = 0
                            s2.Position = 0
                            
                            Do While ((s1.Position <> s1.Length)  _
                                        AndAlso (s1.ReadByte = s2.ReadByte))
                                
                                
                            Loop
                            If (s1.Position = s1.Length) Then
                                Return type
                            End If
                        End If
                        
                    Loop
                Finally
                    If (Not (s1) Is Nothing) Then
                        s1.Close
                    End If
                    If (Not (s2) Is Nothing) Then
                        s2.Close
                    End If
                End Try
            End If
            xs.Add(dsSchema)
            Return type
        End Function
    End Class
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class TestPointResultsDataTable
        Inherits Global.System.Data.TypedTableBase(Of TestPointResultsRow)
        
        Private columnMeasurementID As Global.System.Data.DataColumn
        
        Private columnTestPointID As Global.System.Data.DataColumn
        
        Private columnParameter1 As Global.System.Data.DataColumn
        
        Private columnParameter1Unit As Global.System.Data.DataColumn
        
        Private columnResult As Global.System.Data.DataColumn
        
        Private columnParameter2 As Global.System.Data.DataColumn
        
        Private columnParameter2Unit As Global.System.Data.DataColumn
        
        Private columnParameter1Description As Global.System.Data.DataColumn
        
        Private columnParameter2Description As Global.System.Data.DataColumn
        
        Private columnUncertainty As Global.System.Data.DataColumn
        
        Private columnUncertaintyUnit As Global.System.Data.DataColumn
        
        Private columnParameter3 As Global.System.Data.DataColumn
        
        Private columnParameter3Unit As Global.System.Data.DataColumn
        
        Private columnParameter4 As Global.System.Data.DataColumn
        
        Private columnParameter4Unit As Global.System.Data.DataColumn
        
        Private columnParameter5 As Global.System.Data.DataColumn
        
        Private columnParameter5Unit As Global.System.Data.DataColumn
        
        Private columnTestPointUncertainty As Global.System.Data.DataColumn
        
        Private columnTestPointUncertaintyUnit As Global.System.Data.DataColumn
        
        Private columnTestPointSalesSpecUpperLimit As Global.System.Data.DataColumn
        
        Private columnTestPointSalesSpecLowerLimit As Global.System.Data.DataColumn
        
        Private columnTestPointSpecUnits As Global.System.Data.DataColumn
        
        Private columnFormattedResult As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "TestPointResults"
            Me.BeginInit
            Me.InitClass
            Me.EndInit
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal table As Global.System.Data.DataTable)
            MyBase.New
            Me.TableName = table.TableName
            If (table.CaseSensitive <> table.DataSet.CaseSensitive) Then
                Me.CaseSensitive = table.CaseSensitive
            End If
            If (table.Locale.ToString <> table.DataSet.Locale.ToString) Then
                Me.Locale = table.Locale
            End If
            If (table.Namespace <> table.DataSet.Namespace) Then
                Me.Namespace = table.Namespace
            End If
            Me.Prefix = table.Prefix
            Me.MinimumCapacity = table.MinimumCapacity
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
            Me.InitVars
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property MeasurementIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMeasurementID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TestPointIDColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTestPointID
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter1Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter1
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter1UnitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter1Unit
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ResultColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnResult
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter2Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter2
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter2UnitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter2Unit
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter1DescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter1Description
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter2DescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter2Description
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property UncertaintyColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnUncertainty
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property UncertaintyUnitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnUncertaintyUnit
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter3Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter3
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter3UnitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter3Unit
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter4Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter4
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter4UnitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter4Unit
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter5Column() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter5
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Parameter5UnitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnParameter5Unit
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TestPointUncertaintyColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTestPointUncertainty
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TestPointUncertaintyUnitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTestPointUncertaintyUnit
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TestPointSalesSpecUpperLimitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTestPointSalesSpecUpperLimit
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TestPointSalesSpecLowerLimitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTestPointSalesSpecLowerLimit
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property TestPointSpecUnitsColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnTestPointSpecUnits
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property FormattedResultColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnFormattedResult
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
         Global.System.ComponentModel.Browsable(false)>  _
        Public ReadOnly Property Count() As Integer
            Get
                Return Me.Rows.Count
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Default ReadOnly Property Item(ByVal index As Integer) As TestPointResultsRow
            Get
                Return CType(Me.Rows(index),TestPointResultsRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event TestPointResultsRowChanging As TestPointResultsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event TestPointResultsRowChanged As TestPointResultsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event TestPointResultsRowDeleting As TestPointResultsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event TestPointResultsRowDeleted As TestPointResultsRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddTestPointResultsRow(ByVal row As TestPointResultsRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddTestPointResultsRow(ByVal parentMeasurementsRowByMeasurements_TestPointResults As MeasurementsRow, ByVal TestPointID As Integer, ByVal Parameter1 As Double, ByVal Parameter1Unit As String, ByVal Result As Double, ByVal Parameter2 As Double, ByVal Parameter2Unit As String, ByVal Parameter1Description As String, ByVal Parameter2Description As String, ByVal Uncertainty As String, ByVal UncertaintyUnit As String, ByVal Parameter3 As Double, ByVal Parameter3Unit As String, ByVal Parameter4 As Double, ByVal Parameter4Unit As String, ByVal Parameter5 As Double, ByVal Parameter5Unit As String, ByVal TestPointUncertainty As String, ByVal TestPointUncertaintyUnit As String, ByVal TestPointSalesSpecUpperLimit As String, ByVal TestPointSalesSpecLowerLimit As String, ByVal TestPointSpecUnits As String, ByVal FormattedResult As String) As TestPointResultsRow
            Dim rowTestPointResultsRow As TestPointResultsRow = CType(Me.NewRow,TestPointResultsRow)
            Dim columnValuesArray() As Object = New Object() {Nothing, TestPointID, Parameter1, Parameter1Unit, Result, Parameter2, Parameter2Unit, Parameter1Description, Parameter2Description, Uncertainty, UncertaintyUnit, Parameter3, Parameter3Unit, Parameter4, Parameter4Unit, Parameter5, Parameter5Unit, TestPointUncertainty, TestPointUncertaintyUnit, TestPointSalesSpecUpperLimit, TestPointSalesSpecLowerLimit, TestPointSpecUnits, FormattedResult}
            If (Not (parentMeasurementsRowByMeasurements_TestPointResults) Is Nothing) Then
                columnValuesArray(0) = parentMeasurementsRowByMeasurements_TestPointResults(50)
            End If
            rowTestPointResultsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowTestPointResultsRow)
            Return rowTestPointResultsRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As TestPointResultsDataTable = CType(MyBase.Clone,TestPointResultsDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New TestPointResultsDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnMeasurementID = MyBase.Columns("MeasurementID")
            Me.columnTestPointID = MyBase.Columns("TestPointID")
            Me.columnParameter1 = MyBase.Columns("Parameter1")
            Me.columnParameter1Unit = MyBase.Columns("Parameter1Unit")
            Me.columnResult = MyBase.Columns("Result")
            Me.columnParameter2 = MyBase.Columns("Parameter2")
            Me.columnParameter2Unit = MyBase.Columns("Parameter2Unit")
            Me.columnParameter1Description = MyBase.Columns("Parameter1Description")
            Me.columnParameter2Description = MyBase.Columns("Parameter2Description")
            Me.columnUncertainty = MyBase.Columns("Uncertainty")
            Me.columnUncertaintyUnit = MyBase.Columns("UncertaintyUnit")
            Me.columnParameter3 = MyBase.Columns("Parameter3")
            Me.columnParameter3Unit = MyBase.Columns("Parameter3Unit")
            Me.columnParameter4 = MyBase.Columns("Parameter4")
            Me.columnParameter4Unit = MyBase.Columns("Parameter4Unit")
            Me.columnParameter5 = MyBase.Columns("Parameter5")
            Me.columnParameter5Unit = MyBase.Columns("Parameter5Unit")
            Me.columnTestPointUncertainty = MyBase.Columns("TestPointUncertainty")
            Me.columnTestPointUncertaintyUnit = MyBase.Columns("TestPointUncertaintyUnit")
            Me.columnTestPointSalesSpecUpperLimit = MyBase.Columns("TestPointSalesSpecUpperLimit")
            Me.columnTestPointSalesSpecLowerLimit = MyBase.Columns("TestPointSalesSpecLowerLimit")
            Me.columnTestPointSpecUnits = MyBase.Columns("TestPointSpecUnits")
            Me.columnFormattedResult = MyBase.Columns("FormattedResult")
        End Sub
        
    End Class
    
End Class
