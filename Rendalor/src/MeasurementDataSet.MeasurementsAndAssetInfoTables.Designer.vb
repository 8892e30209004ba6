Partial Public Class MeasurementDataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class MeasurementsDataTable
        Inherits Global.System.Data.TypedTableBase(Of MeasurementsRow)
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnProductionSequence = New Global.System.Data.DataColumn("ProductionSequence", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnProductionSequence)
            Me.columnServiceSequence = New Global.System.Data.DataColumn("ServiceSequence", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnServiceSequence)
            Me.columnProductionTest = New Global.System.Data.DataColumn("ProductionTest", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnProductionTest)
            Me.columnServiceTest = New Global.System.Data.DataColumn("ServiceTest", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnServiceTest)
            Me.columnDateEffective = New Global.System.Data.DataColumn("DateEffective", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDateEffective)
            Me.columnModelDescription = New Global.System.Data.DataColumn("ModelDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnModelDescription)
            Me.columnEndProduct = New Global.System.Data.DataColumn("EndProduct", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnEndProduct)
            Me.columnSerialNumber = New Global.System.Data.DataColumn("SerialNumber", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSerialNumber)
            Me.columnOptions = New Global.System.Data.DataColumn("Options", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnOptions)
            Me.columnFWVersion = New Global.System.Data.DataColumn("FWVersion", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFWVersion)
            Me.columnDateRevised = New Global.System.Data.DataColumn("DateRevised", GetType(Date), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnDateRevised)
            Me.columnPassed = New Global.System.Data.DataColumn("Passed", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnPassed)
            Me.columnMoreTesting = New Global.System.Data.DataColumn("MoreTesting", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMoreTesting)
            Me.columnResult = New Global.System.Data.DataColumn("Result", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnResult)
            Me.columnResultDescription = New Global.System.Data.DataColumn("ResultDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnResultDescription)
            Me.columnResultLocation = New Global.System.Data.DataColumn("ResultLocation", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnResultLocation)
            Me.columnResultLocationDescription = New Global.System.Data.DataColumn("ResultLocationDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnResultLocationDescription)
            Me.columnTestTime = New Global.System.Data.DataColumn("TestTime", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTestTime)
            Me.columnMeasurementFile = New Global.System.Data.DataColumn("MeasurementFile", GetType(Byte()), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMeasurementFile)
            Me.columnAssetUsed = New Global.System.Data.DataColumn("AssetUsed", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAssetUsed)
            Me.columnTestSpecUpperLimit = New Global.System.Data.DataColumn("TestSpecUpperLimit", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTestSpecUpperLimit)
            Me.columnTestSpecLowerLimit = New Global.System.Data.DataColumn("TestSpecLowerLimit", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTestSpecLowerLimit)
            Me.columnSpecUnit = New Global.System.Data.DataColumn("SpecUnits", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            Me.columnSpecUnit.ExtendedProperties.Add("Generator_ColumnPropNameInTable", "SpecUnitColumn")
            Me.columnSpecUnit.ExtendedProperties.Add("Generator_ColumnVarNameInTable", "columnSpecUnit")
            Me.columnSpecUnit.ExtendedProperties.Add("Generator_UserColumnName", "SpecUnits")
            MyBase.Columns.Add(Me.columnSpecUnit)
            Me.columnSpecDescription = New Global.System.Data.DataColumn("SpecDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSpecDescription)
            Me.columnSalesSpecUpperLimit = New Global.System.Data.DataColumn("SalesSpecUpperLimit", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSalesSpecUpperLimit)
            Me.columnSalesSpecLowerLimit = New Global.System.Data.DataColumn("SalesSpecLowerLimit", GetType(Double), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSalesSpecLowerLimit)
            Me.columnUncertainty = New Global.System.Data.DataColumn("Uncertainty", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUncertainty)
            Me.columnTestDescription = New Global.System.Data.DataColumn("TestDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTestDescription)
            Me.columnMeasurementDescription = New Global.System.Data.DataColumn("MeasurementDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMeasurementDescription)
            Me.columnLibraryName = New Global.System.Data.DataColumn("LibraryName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLibraryName)
            Me.columnClassName = New Global.System.Data.DataColumn("ClassName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnClassName)
            Me.columnMethodName = New Global.System.Data.DataColumn("MethodName", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMethodName)
            Me.columnStimulas = New Global.System.Data.DataColumn("Stimulas", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStimulas)
            Me.columnStimulasUnit = New Global.System.Data.DataColumn("StimulasUnit", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStimulasUnit)
            Me.columnStimulasDescription = New Global.System.Data.DataColumn("StimulasDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStimulasDescription)
            Me.columnExtVisible = New Global.System.Data.DataColumn("ExtVisible", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnExtVisible)
            Me.columnGroupDescription = New Global.System.Data.DataColumn("GroupDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnGroupDescription)
            Me.columnStation = New Global.System.Data.DataColumn("Station", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnStation)
            Me.columnLibraryVersion = New Global.System.Data.DataColumn("LibraryVersion", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnLibraryVersion)
            Me.columnTester = New Global.System.Data.DataColumn("Tester", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTester)
            Me.columnResultTypeDescription = New Global.System.Data.DataColumn("ResultTypeDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnResultTypeDescription)
            Me.columnAMSVersion = New Global.System.Data.DataColumn("AMSVersion", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAMSVersion)
            Me.columnFirmwareVersion = New Global.System.Data.DataColumn("FirmwareVersion", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnFirmwareVersion)
            Me.columnSectionTitle = New Global.System.Data.DataColumn("SectionTitle", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnSectionTitle)
            Me.columnGroupTitle = New Global.System.Data.DataColumn("GroupTitle", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnGroupTitle)
            Me.columnGroupSubTitle = New Global.System.Data.DataColumn("GroupSubTitle", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnGroupSubTitle)
            Me.columnTestTitle = New Global.System.Data.DataColumn("TestTitle", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTestTitle)
            Me.columnMeasurementTitle = New Global.System.Data.DataColumn("MeasurementTitle", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMeasurementTitle)
            Me.columnExtProductDescription = New Global.System.Data.DataColumn("ExtProductDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnExtProductDescription)
            Me.columnReportSequence = New Global.System.Data.DataColumn("ReportSequence", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnReportSequence)
            Me.columnMeasurementID = New Global.System.Data.DataColumn("MeasurementID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMeasurementID)
            Me.columnResultTypeID = New Global.System.Data.DataColumn("ResultTypeID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnResultTypeID)
            Me.columnServiceGroupDescription = New Global.System.Data.DataColumn("ServiceGroupDescription", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnServiceGroupDescription)
            Me.columnGraph = New Global.System.Data.DataColumn("Graph", GetType(Boolean), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnGraph)
            Me.columnUncertaintyUnit = New Global.System.Data.DataColumn("UncertaintyUnit", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnUncertaintyUnit)
            Me.columnAccredited = New Global.System.Data.DataColumn("Accredited", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnAccredited)
            Me.columnformattedResult = New Global.System.Data.DataColumn("formattedResult", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnformattedResult)
            Me.Constraints.Add(New Global.System.Data.UniqueConstraint("Constraint1", New Global.System.Data.DataColumn() {Me.columnMeasurementID}, true))
            Me.columnModelDescription.MaxLength = 255
            Me.columnSerialNumber.MaxLength = 255
            Me.columnOptions.MaxLength = 500
            Me.columnFWVersion.MaxLength = 255
            Me.columnResultDescription.MaxLength = 255
            Me.columnResultLocationDescription.MaxLength = 255
            Me.columnAssetUsed.MaxLength = 255
            Me.columnSpecUnit.MaxLength = 255
            Me.columnSpecDescription.MaxLength = 255
            Me.columnTestDescription.MaxLength = 255
            Me.columnMeasurementDescription.MaxLength = 255
            Me.columnLibraryName.MaxLength = 255
            Me.columnClassName.MaxLength = 255
            Me.columnMethodName.MaxLength = 255
            Me.columnStimulas.MaxLength = 255
            Me.columnStimulasUnit.MaxLength = 255
            Me.columnStimulasDescription.MaxLength = 255
            Me.columnGroupDescription.MaxLength = 255
            Me.columnStation.MaxLength = 255
            Me.columnLibraryVersion.MaxLength = 255
            Me.columnTester.MaxLength = 255
            Me.columnResultTypeDescription.MaxLength = 255
            Me.columnAMSVersion.MaxLength = 255
            Me.columnFirmwareVersion.MaxLength = 255
            Me.columnMeasurementID.AllowDBNull = false
            Me.columnMeasurementID.Unique = true
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewMeasurementsRow() As MeasurementsRow
            Return CType(Me.NewRow,MeasurementsRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New MeasurementsRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(MeasurementsRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            If (Not (Me.MeasurementsRowChangedEvent) Is Nothing) Then
                RaiseEvent MeasurementsRowChanged(Me, New MeasurementsRowChangeEvent(CType(e.Row,MeasurementsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            If (Not (Me.MeasurementsRowChangingEvent) Is Nothing) Then
                RaiseEvent MeasurementsRowChanging(Me, New MeasurementsRowChangeEvent(CType(e.Row,MeasurementsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            If (Not (Me.MeasurementsRowDeletedEvent) Is Nothing) Then
                RaiseEvent MeasurementsRowDeleted(Me, New MeasurementsRowChangeEvent(CType(e.Row,MeasurementsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            If (Not (Me.MeasurementsRowDeletingEvent) Is Nothing) Then
                RaiseEvent MeasurementsRowDeleting(Me, New MeasurementsRowChangeEvent(CType(e.Row,MeasurementsRow), e.Action))
            End If
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveMeasurementsRow(ByVal row As MeasurementsRow)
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
            attribute2.FixedValue = "MeasurementsDataTable"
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
    Partial Public Class AssetInfoDataTable
        Inherits Global.System.Data.TypedTableBase(Of AssetInfoRow)
        
        Private columnGroupTitle As Global.System.Data.DataColumn
        
        Private columnAssetNumber As Global.System.Data.DataColumn
        
        Private columnModelNumber As Global.System.Data.DataColumn
        
        Private columnDescription As Global.System.Data.DataColumn
        
        Private columnSerialNumber As Global.System.Data.DataColumn
        
        Private columnCalDueDate As Global.System.Data.DataColumn
        
        Private columnManufacturer As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub New()
            MyBase.New
            Me.TableName = "AssetInfo"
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
        Public ReadOnly Property GroupTitleColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnGroupTitle
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property AssetNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnAssetNumber
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ModelNumberColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnModelNumber
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property DescriptionColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnDescription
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
        Public ReadOnly Property CalDueDateColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnCalDueDate
            End Get
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property ManufacturerColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnManufacturer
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As AssetInfoRow
            Get
                Return CType(Me.Rows(index),AssetInfoRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event AssetInfoRowChanging As AssetInfoRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event AssetInfoRowChanged As AssetInfoRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event AssetInfoRowDeleting As AssetInfoRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event AssetInfoRowDeleted As AssetInfoRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddAssetInfoRow(ByVal row As AssetInfoRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddAssetInfoRow(ByVal parentMeasurementsRowByMeasurements_AssetInfo As MeasurementsRow, ByVal AssetNumber As Integer, ByVal ModelNumber As String, ByVal Description As String, ByVal SerialNumber As String, ByVal CalDueDate As Date, ByVal Manufacturer As String) As AssetInfoRow
            Dim rowAssetInfoRow As AssetInfoRow = CType(Me.NewRow,AssetInfoRow)
            Dim columnValuesArray() As Object = New Object() {Nothing, AssetNumber, ModelNumber, Description, SerialNumber, CalDueDate, Manufacturer}
            If (Not (parentMeasurementsRowByMeasurements_AssetInfo) Is Nothing) Then
                columnValuesArray(0) = parentMeasurementsRowByMeasurements_AssetInfo(44)
            End If
            rowAssetInfoRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowAssetInfoRow)
            Return rowAssetInfoRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function FindByGroupTitleAssetNumber(ByVal GroupTitle As String, ByVal AssetNumber As Integer) As AssetInfoRow
            Return CType(Me.Rows.Find(New Object() {GroupTitle, AssetNumber}),AssetInfoRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As AssetInfoDataTable = CType(MyBase.Clone,AssetInfoDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New AssetInfoDataTable()
        End Function
        
    End Class
    
End Class
