'''<summary>
'''Represents a strongly typed in-memory cache of data.
'''</summary>
<Global.System.Serializable(),  _
 Global.System.ComponentModel.DesignerCategoryAttribute("code"),  _
 Global.System.ComponentModel.ToolboxItem(true),  _
 Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedDataSetSchema"),  _
 Global.System.Xml.Serialization.XmlRootAttribute("MeasurementDataSet"),  _
 Global.System.ComponentModel.Design.HelpKeywordAttribute("vs.data.DataSet")>  _
Partial Public Class MeasurementDataSet
    Inherits Global.System.Data.DataSet
    
    Private tableMeasurements As MeasurementsDataTable
    
    Private tableAssetInfo As AssetInfoDataTable
    
    Private tableTestPointResults As TestPointResultsDataTable
    
    Private tableCalInfo As CalInfoDataTable
    
    Private tableMeasurementFile As MeasurementFileDataTable
    
    Private tableMeasurementFileMultiCols As MeasurementFileMultiColsDataTable
    
    Private relationMeasurements_AssetInfo As Global.System.Data.DataRelation
    
    Private relationMeasurements_TestPointResults As Global.System.Data.DataRelation
    
    Private _schemaSerializationMode As Global.System.Data.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Sub New()
        MyBase.New
        Me.BeginInit
        Me.InitClass
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler MyBase.Relations.CollectionChanged, schemaChangedHandler
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Sub New(ByVal info As Global.System.Runtime.Serialization.SerializationInfo, ByVal context As Global.System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context, false)
        If (Me.IsBinarySerialized(info, context) = true) Then
            Me.InitVars(false)
            Dim schemaChangedHandler1 As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
            AddHandler Me.Tables.CollectionChanged, schemaChangedHandler1
            AddHandler Me.Relations.CollectionChanged, schemaChangedHandler1
            Return
        End If
        Dim strSchema As String = CType(info.GetValue("XmlSchema", GetType(String)),String)
        If (Me.DetermineSchemaSerializationMode(info, context) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
            If (Not (ds.Tables("Measurements")) Is Nothing) Then
                MyBase.Tables.Add(New MeasurementsDataTable(ds.Tables("Measurements")))
            End If
            If (Not (ds.Tables("AssetInfo")) Is Nothing) Then
                MyBase.Tables.Add(New AssetInfoDataTable(ds.Tables("AssetInfo")))
            End If
            If (Not (ds.Tables("TestPointResults")) Is Nothing) Then
                MyBase.Tables.Add(New TestPointResultsDataTable(ds.Tables("TestPointResults")))
            End If
            If (Not (ds.Tables("CalInfo")) Is Nothing) Then
                MyBase.Tables.Add(New CalInfoDataTable(ds.Tables("CalInfo")))
            End If
            If (Not (ds.Tables("MeasurementFile")) Is Nothing) Then
                MyBase.Tables.Add(New MeasurementFileDataTable(ds.Tables("MeasurementFile")))
            End If
            If (Not (ds.Tables("MeasurementFileMultiCols")) Is Nothing) Then
                MyBase.Tables.Add(New MeasurementFileMultiColsDataTable(ds.Tables("MeasurementFileMultiCols")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXmlSchema(New Global.System.Xml.XmlTextReader(New Global.System.IO.StringReader(strSchema)))
        End If
        Me.GetSerializationData(info, context)
        Dim schemaChangedHandler As Global.System.ComponentModel.CollectionChangeEventHandler = AddressOf Me.SchemaChanged
        AddHandler MyBase.Tables.CollectionChanged, schemaChangedHandler
        AddHandler Me.Relations.CollectionChanged, schemaChangedHandler
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property Measurements() As MeasurementsDataTable
        Get
            Return Me.tableMeasurements
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property AssetInfo() As AssetInfoDataTable
        Get
            Return Me.tableAssetInfo
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property TestPointResults() As TestPointResultsDataTable
        Get
            Return Me.tableTestPointResults
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property CalInfo() As CalInfoDataTable
        Get
            Return Me.tableCalInfo
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property MeasurementFile() As MeasurementFileDataTable
        Get
            Return Me.tableMeasurementFile
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.Browsable(false),  _
     Global.System.ComponentModel.DesignerSerializationVisibility(Global.System.ComponentModel.DesignerSerializationVisibility.Content)>  _
    Public ReadOnly Property MeasurementFileMultiCols() As MeasurementFileMultiColsDataTable
        Get
            Return Me.tableMeasurementFileMultiCols
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.BrowsableAttribute(true),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Visible)>  _
    Public Overrides Property SchemaSerializationMode() As Global.System.Data.SchemaSerializationMode
        Get
            Return Me._schemaSerializationMode
        End Get
        Set
            Me._schemaSerializationMode = value
        End Set
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Tables() As Global.System.Data.DataTableCollection
        Get
            Return MyBase.Tables
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0"),  _
     Global.System.ComponentModel.DesignerSerializationVisibilityAttribute(Global.System.ComponentModel.DesignerSerializationVisibility.Hidden)>  _
    Public Shadows ReadOnly Property Relations() As Global.System.Data.DataRelationCollection
        Get
            Return MyBase.Relations
        End Get
    End Property
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub InitializeDerivedDataSet()
        Me.BeginInit
        Me.InitClass
        Me.EndInit
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Overrides Function Clone() As Global.System.Data.DataSet
        Dim cln As MeasurementDataSet = CType(MyBase.Clone,MeasurementDataSet)
        cln.InitVars
        cln.SchemaSerializationMode = Me.SchemaSerializationMode
        Return cln
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeTables() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function ShouldSerializeRelations() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Sub ReadXmlSerializable(ByVal reader As Global.System.Xml.XmlReader)
        If (Me.DetermineSchemaSerializationMode(reader) = Global.System.Data.SchemaSerializationMode.IncludeSchema) Then
            Me.Reset
            Dim ds As Global.System.Data.DataSet = New Global.System.Data.DataSet()
            ds.ReadXml(reader)
            If (Not (ds.Tables("Measurements")) Is Nothing) Then
                MyBase.Tables.Add(New MeasurementsDataTable(ds.Tables("Measurements")))
            End If
            If (Not (ds.Tables("AssetInfo")) Is Nothing) Then
                MyBase.Tables.Add(New AssetInfoDataTable(ds.Tables("AssetInfo")))
            End If
            If (Not (ds.Tables("TestPointResults")) Is Nothing) Then
                MyBase.Tables.Add(New TestPointResultsDataTable(ds.Tables("TestPointResults")))
            End If
            If (Not (ds.Tables("CalInfo")) Is Nothing) Then
                MyBase.Tables.Add(New CalInfoDataTable(ds.Tables("CalInfo")))
            End If
            If (Not (ds.Tables("MeasurementFile")) Is Nothing) Then
                MyBase.Tables.Add(New MeasurementFileDataTable(ds.Tables("MeasurementFile")))
            End If
            If (Not (ds.Tables("MeasurementFileMultiCols")) Is Nothing) Then
                MyBase.Tables.Add(New MeasurementFileMultiColsDataTable(ds.Tables("MeasurementFileMultiCols")))
            End If
            Me.DataSetName = ds.DataSetName
            Me.Prefix = ds.Prefix
            Me.Namespace = ds.Namespace
            Me.Locale = ds.Locale
            Me.CaseSensitive = ds.CaseSensitive
            Me.EnforceConstraints = ds.EnforceConstraints
            Me.Merge(ds, false, Global.System.Data.MissingSchemaAction.Add)
            Me.InitVars
        Else
            Me.ReadXml(reader)
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Protected Overrides Function GetSchemaSerializable() As Global.System.Xml.Schema.XmlSchema
        Dim stream As Global.System.IO.MemoryStream = New Global.System.IO.MemoryStream()
        Me.WriteXmlSchema(New Global.System.Xml.XmlTextWriter(stream, Nothing))
        stream.Position = 0
        Return Global.System.Xml.Schema.XmlSchema.Read(New Global.System.Xml.XmlTextReader(stream), Nothing)
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars()
        Me.InitVars(true)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Friend Overloads Sub InitVars(ByVal initTable As Boolean)
        Me.tableMeasurements = CType(MyBase.Tables("Measurements"),MeasurementsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableMeasurements) Is Nothing) Then
                Me.tableMeasurements.InitVars
            End If
        End If
        Me.tableAssetInfo = CType(MyBase.Tables("AssetInfo"),AssetInfoDataTable)
        If (initTable = true) Then
            If (Not (Me.tableAssetInfo) Is Nothing) Then
                Me.tableAssetInfo.InitVars
            End If
        End If
        Me.tableTestPointResults = CType(MyBase.Tables("TestPointResults"),TestPointResultsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableTestPointResults) Is Nothing) Then
                Me.tableTestPointResults.InitVars
            End If
        End If
        Me.tableCalInfo = CType(MyBase.Tables("CalInfo"),CalInfoDataTable)
        If (initTable = true) Then
            If (Not (Me.tableCalInfo) Is Nothing) Then
                Me.tableCalInfo.InitVars
            End If
        End If
        Me.tableMeasurementFile = CType(MyBase.Tables("MeasurementFile"),MeasurementFileDataTable)
        If (initTable = true) Then
            If (Not (Me.tableMeasurementFile) Is Nothing) Then
                Me.tableMeasurementFile.InitVars
            End If
        End If
        Me.tableMeasurementFileMultiCols = CType(MyBase.Tables("MeasurementFileMultiCols"),MeasurementFileMultiColsDataTable)
        If (initTable = true) Then
            If (Not (Me.tableMeasurementFileMultiCols) Is Nothing) Then
                Me.tableMeasurementFileMultiCols.InitVars
            End If
        End If
        Me.relationMeasurements_AssetInfo = Me.Relations("Measurements_AssetInfo")
        Me.relationMeasurements_TestPointResults = Me.Relations("Measurements_TestPointResults")
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub InitClass()
        Me.DataSetName = "MeasurementDataSet"
        Me.Prefix = ""
        Me.Namespace = "http://tempuri.org/MeasurementDataSet.xsd"
        Me.EnforceConstraints = true
        Me.SchemaSerializationMode = Global.System.Data.SchemaSerializationMode.IncludeSchema
        Me.tableMeasurements = New MeasurementsDataTable()
        MyBase.Tables.Add(Me.tableMeasurements)
        Me.tableAssetInfo = New AssetInfoDataTable()
        MyBase.Tables.Add(Me.tableAssetInfo)
        Me.tableTestPointResults = New TestPointResultsDataTable()
        MyBase.Tables.Add(Me.tableTestPointResults)
        Me.tableCalInfo = New CalInfoDataTable()
        MyBase.Tables.Add(Me.tableCalInfo)
        Me.tableMeasurementFile = New MeasurementFileDataTable()
        MyBase.Tables.Add(Me.tableMeasurementFile)
        Me.tableMeasurementFileMultiCols = New MeasurementFileMultiColsDataTable()
        MyBase.Tables.Add(Me.tableMeasurementFileMultiCols)
        Me.relationMeasurements_AssetInfo = New Global.System.Data.DataRelation("Measurements_AssetInfo", New Global.System.Data.DataColumn() {Me.tableMeasurements.GroupTitleColumn}, New Global.System.Data.DataColumn() {Me.tableAssetInfo.GroupTitleColumn}, false)
        Me.Relations.Add(Me.relationMeasurements_AssetInfo)
        Me.relationMeasurements_TestPointResults = New Global.System.Data.DataRelation("Measurements_TestPointResults", New Global.System.Data.DataColumn() {Me.tableMeasurements.MeasurementIDColumn}, New Global.System.Data.DataColumn() {Me.tableTestPointResults.MeasurementIDColumn}, false)
        Me.Relations.Add(Me.relationMeasurements_TestPointResults)
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeMeasurements() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeAssetInfo() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeTestPointResults() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeCalInfo() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeMeasurementFile() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Function ShouldSerializeMeasurementFileMultiCols() As Boolean
        Return false
    End Function
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Private Sub SchemaChanged(ByVal sender As Object, ByVal e As Global.System.ComponentModel.CollectionChangeEventArgs)
        If (e.Action = Global.System.ComponentModel.CollectionChangeAction.Remove) Then
            Me.InitVars
        End If
    End Sub
    
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
    Public Shared Function GetTypedDataSetSchema(ByVal xs As Global.System.Xml.Schema.XmlSchemaSet) As Global.System.Xml.Schema.XmlSchemaComplexType
        Dim ds As MeasurementDataSet = New MeasurementDataSet()
        Dim type As Global.System.Xml.Schema.XmlSchemaComplexType = New Global.System.Xml.Schema.XmlSchemaComplexType()
        Dim sequence As Global.System.Xml.Schema.XmlSchemaSequence = New Global.System.Xml.Schema.XmlSchemaSequence()
        Dim any As Global.System.Xml.Schema.XmlSchemaAny = New Global.System.Xml.Schema.XmlSchemaAny()
        any.Namespace = ds.Namespace
        sequence.Items.Add(any)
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
    
    '''<summary>
    '''Represents the strongly named DataTable class.
    '''</summary>
    <Global.System.Serializable(),  _
     Global.System.Xml.Serialization.XmlSchemaProviderAttribute("GetTypedTableSchema")>  _
    Partial Public Class MeasurementsDataTable
        Inherits Global.System.Data.TypedTableBase(Of MeasurementsRow)
        
        Private columnProductionSequence As Global.System.Data.DataColumn
        
        Private columnServiceSequence As Global.System.Data.DataColumn
        
        Private columnProductionTest As Global.System.Data.DataColumn
        
        Private columnServiceTest As Global.System.Data.DataColumn
        
        Private columnDateEffective As Global.System.Data.DataColumn
        
        Private columnModelDescription As Global.System.Data.DataColumn
        
        Private columnEndProduct As Global.System.Data.DataColumn
        
        Private columnSerialNumber As Global.System.Data.DataColumn
        
        Private columnOptions As Global.System.Data.DataColumn
        
        Private columnFWVersion As Global.System.Data.DataColumn
        
        Private columnDateRevised As Global.System.Data.DataColumn
        
        Private columnPassed As Global.System.Data.DataColumn
        
        Private columnMoreTesting As Global.System.Data.DataColumn
        
        Private columnResult As Global.System.Data.DataColumn
        
        Private columnResultDescription As Global.System.Data.DataColumn
        
        Private columnResultLocation As Global.System.Data.DataColumn
        
        Private columnResultLocationDescription As Global.System.Data.DataColumn
        
        Private columnTestTime As Global.System.Data.DataColumn
        
        Private columnMeasurementFile As Global.System.Data.DataColumn
        
        Private columnAssetUsed As Global.System.Data.DataColumn
        
        Private columnTestSpecUpperLimit As Global.System.Data.DataColumn
        
        Private columnTestSpecLowerLimit As Global.System.Data.DataColumn
        
        Private columnSpecUnit As Global.System.Data.DataColumn
        
        Private columnSpecDescription As Global.System.Data.DataColumn
        
        Private columnSalesSpecUpperLimit As Global.System.Data.DataColumn
        
        Private columnSalesSpecLowerLimit As Global.System.Data.DataColumn
        
        Private columnUncertainty As Global.System.Data.DataColumn
        
        Private columnTestDescription As Global.System.Data.DataColumn
        
        Private columnMeasurementDescription As Global.System.Data.DataColumn
        
        Private columnLibraryName As Global.System.Data.DataColumn
        
        Private columnClassName As Global.System.Data.DataColumn
        
        Private columnMethodName As Global.System.Data.DataColumn
        
        Private columnStimulas As Global.System.Data.DataColumn
        
        Private columnStimulasUnit As Global.System.Data.DataColumn
        
        Private columnStimulasDescription As Global.System.Data.DataColumn
        
        Private columnExtVisible As Global.System.Data.DataColumn
        
        Private columnGroupDescription As Global.System.Data.DataColumn
        
        Private columnStation As Global.System.Data.DataColumn
        
        Private columnLibraryVersion As Global.System.Data.DataColumn
        
        Private columnTester As Global.System.Data.DataColumn
        
        Private columnResultTypeDescription As Global.System.Data.DataColumn
        
        Private columnAMSVersion As Global.System.Data.DataColumn
        
        Private columnFirmwareVersion As Global.System.Data.DataColumn
        
        Private columnSectionTitle As Global.System.Data.DataColumn
        
        Private columnGroupTitle As Global.System.Data.DataColumn
        
        Private columnGroupSubTitle As Global.System.Data.DataColumn
        
        Private columnTestTitle As Global.System.Data.DataColumn
        
        Private columnMeasurementTitle As Global.System.Data.DataColumn
        
        Private columnExtProductDescription As Global.System.Data.DataColumn
        
        Private columnReportSequence As Global.System.Data.DataColumn
        
        Private columnMeasurementID As Global.System.Data.DataColumn
        
        Private columnResultTypeID As Global.System.Data.DataColumn
        
        Private columnServiceGroupDescription As Global.System.Data.DataColumn
        
        Private columnGraph As Global.System.Data.DataColumn
        
        Private columnUncertaintyUnit As Global.System.Data.DataColumn
        
        Private columnAccredited As Global.System.Data.DataColumn
        
        Private columnformattedResult As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "Measurements"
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
        Public ReadOnly Property ProductionSequenceColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnProductionSequence
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ServiceSequenceColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnServiceSequence
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ProductionTestColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnProductionTest
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ServiceTestColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnServiceTest
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DateEffectiveColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDateEffective
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ModelDescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnModelDescription
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property EndProductColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnEndProduct
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property SerialNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnSerialNumber
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property OptionsColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnOptions
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property FWVersionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnFWVersion
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DateRevisedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDateRevised
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property PassedColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnPassed
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property MoreTestingColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnMoreTesting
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
        Public ReadOnly Property ResultDescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnResultDescription
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MeasurementsRowChanging As MeasurementsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MeasurementsRowChanged As MeasurementsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MeasurementsRowDeleting As MeasurementsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MeasurementsRowDeleted As MeasurementsRowChangeEventHandler
        
    End Class
    
End Class
