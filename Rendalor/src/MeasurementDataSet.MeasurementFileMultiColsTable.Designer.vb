Option Strict Off
Option Explicit On

Partial Public Class MeasurementDataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class MeasurementFileMultiColsDataTable
        Inherits Global.System.Data.TypedTableBase(Of MeasurementFileMultiColsRow)
        
        Private columnGroupTitle As Global.System.Data.DataColumn
        
        Private columnTestTitle As Global.System.Data.DataColumn
        
        Private columnMeasurementTitle As Global.System.Data.DataColumn
        
        Private columnMeasurementID As Global.System.Data.DataColumn
        
        Private columnColumn1Title As Global.System.Data.DataColumn
        
        Private columnColumn1Value As Global.System.Data.DataColumn
        
        Private columnColumn1Unit As Global.System.Data.DataColumn
        
        Private columnColumn2Title As Global.System.Data.DataColumn
        
        Private columnColumn2Value As Global.System.Data.DataColumn
        
        Private columnColumn2Unit As Global.System.Data.DataColumn
        
        Private columnColumn3Title As Global.System.Data.DataColumn
        
        Private columnColumn3Value As Global.System.Data.DataColumn
        
        Private columnColumn3Unit As Global.System.Data.DataColumn
        
        Private columnColumn4Title As Global.System.Data.DataColumn
        
        Private columnColumn4Value As Global.System.Data.DataColumn
        
        Private columnColumn4Unit As Global.System.Data.DataColumn
        
        Private columnColumn5Title As Global.System.Data.DataColumn
        
        Private columnColumn5Value As Global.System.Data.DataColumn
        
        Private columnColumn5Unit As Global.System.Data.DataColumn
        
        Private columnColumn6Title As Global.System.Data.DataColumn
        
        Private columnColumn6Value As Global.System.Data.DataColumn
        
        Private columnColumn6Unit As Global.System.Data.DataColumn
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public ReadOnly Property Column6UnitColumn() As Global.System.Data.DataColumn
            Get
                Return Me.columnColumn6Unit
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
        Public Default ReadOnly Property Item(ByVal index As Integer) As MeasurementFileMultiColsRow
            Get
                Return CType(Me.Rows(index),MeasurementFileMultiColsRow)
            End Get
        End Property
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MeasurementFileMultiColsRowChanging As MeasurementFileMultiColsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MeasurementFileMultiColsRowChanged As MeasurementFileMultiColsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MeasurementFileMultiColsRowDeleting As MeasurementFileMultiColsRowChangeEventHandler
        
        <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Event MeasurementFileMultiColsRowDeleted As MeasurementFileMultiColsRowChangeEventHandler
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Sub AddMeasurementFileMultiColsRow(ByVal row As MeasurementFileMultiColsRow)
            Me.Rows.Add(row)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overloads Function AddMeasurementFileMultiColsRow( _
                    ByVal GroupTitle As String,  _
                    ByVal TestTitle As String,  _
                    ByVal MeasurementTitle As String,  _
                    ByVal MeasurementID As Integer,  _
                    ByVal Column1Title As String,  _
                    ByVal Column1Value As String,  _
                    ByVal Column1Unit As String,  _
                    ByVal Column2Title As String,  _
                    ByVal Column2Value As String,  _
                    ByVal Column2Unit As String,  _
                    ByVal Column3Title As String,  _
                    ByVal Column3Value As String,  _
                    ByVal Column3Unit As String,  _
                    ByVal Column4Title As String,  _
                    ByVal Column4Value As String,  _
                    ByVal Column4Unit As String,  _
                    ByVal Column5Title As String,  _
                    ByVal Column5Value As String,  _
                    ByVal Column5Unit As String,  _
                    ByVal Column6Title As String,  _
                    ByVal Column6Value As String,  _
                    ByVal Column6Unit As String) As MeasurementFileMultiColsRow
            Dim rowMeasurementFileMultiColsRow As MeasurementFileMultiColsRow = CType(Me.NewRow,MeasurementFileMultiColsRow)
            Dim columnValuesArray() As Object = New Object() {GroupTitle, TestTitle, MeasurementTitle, MeasurementID, Column1Title, Column1Value, Column1Unit, Column2Title, Column2Value, Column2Unit, Column3Title, Column3Value, Column3Unit, Column4Title, Column4Value, Column4Unit, Column5Title, Column5Value, Column5Unit, Column6Title, Column6Value, Column6Unit}
            rowMeasurementFileMultiColsRow.ItemArray = columnValuesArray
            Me.Rows.Add(rowMeasurementFileMultiColsRow)
            Return rowMeasurementFileMultiColsRow
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Overrides Function Clone() As Global.System.Data.DataTable
            Dim cln As MeasurementFileMultiColsDataTable = CType(MyBase.Clone,MeasurementFileMultiColsDataTable)
            cln.InitVars
            Return cln
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function CreateInstance() As Global.System.Data.DataTable
            Return New MeasurementFileMultiColsDataTable()
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub InitVars()
            Me.columnGroupTitle = MyBase.Columns("GroupTitle")
            Me.columnTestTitle = MyBase.Columns("TestTitle")
            Me.columnMeasurementTitle = MyBase.Columns("MeasurementTitle")
            Me.columnMeasurementID = MyBase.Columns("MeasurementID")
            Me.columnColumn1Title = MyBase.Columns("Column1Title")
            Me.columnColumn1Value = MyBase.Columns("Column1Value")
            Me.columnColumn1Unit = MyBase.Columns("Column1Unit")
            Me.columnColumn2Title = MyBase.Columns("Column2Title")
            Me.columnColumn2Value = MyBase.Columns("Column2Value")
            Me.columnColumn2Unit = MyBase.Columns("Column2Unit")
            Me.columnColumn3Title = MyBase.Columns("Column3Title")
            Me.columnColumn3Value = MyBase.Columns("Column3Value")
            Me.columnColumn3Unit = MyBase.Columns("Column3Unit")
            Me.columnColumn4Title = MyBase.Columns("Column4Title")
            Me.columnColumn4Value = MyBase.Columns("Column4Value")
            Me.columnColumn4Unit = MyBase.Columns("Column4Unit")
            Me.columnColumn5Title = MyBase.Columns("Column5Title")
            Me.columnColumn5Value = MyBase.Columns("Column5Value")
            Me.columnColumn5Unit = MyBase.Columns("Column5Unit")
            Me.columnColumn6Title = MyBase.Columns("Column6Title")
            Me.columnColumn6Value = MyBase.Columns("Column6Value")
            Me.columnColumn6Unit = MyBase.Columns("Column6Unit")
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Private Sub InitClass()
            Me.columnGroupTitle = New Global.System.Data.DataColumn("GroupTitle", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnGroupTitle)
            Me.columnTestTitle = New Global.System.Data.DataColumn("TestTitle", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnTestTitle)
            Me.columnMeasurementTitle = New Global.System.Data.DataColumn("MeasurementTitle", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMeasurementTitle)
            Me.columnMeasurementID = New Global.System.Data.DataColumn("MeasurementID", GetType(Integer), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnMeasurementID)
            Me.columnColumn1Title = New Global.System.Data.DataColumn("Column1Title", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn1Title)
            Me.columnColumn1Value = New Global.System.Data.DataColumn("Column1Value", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn1Value)
            Me.columnColumn1Unit = New Global.System.Data.DataColumn("Column1Unit", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn1Unit)
            Me.columnColumn2Title = New Global.System.Data.DataColumn("Column2Title", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn2Title)
            Me.columnColumn2Value = New Global.System.Data.DataColumn("Column2Value", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn2Value)
            Me.columnColumn2Unit = New Global.System.Data.DataColumn("Column2Unit", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn2Unit)
            Me.columnColumn3Title = New Global.System.Data.DataColumn("Column3Title", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn3Title)
            Me.columnColumn3Value = New Global.System.Data.DataColumn("Column3Value", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn3Value)
            Me.columnColumn3Unit = New Global.System.Data.DataColumn("Column3Unit", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn3Unit)
            Me.columnColumn4Title = New Global.System.Data.DataColumn("Column4Title", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn4Title)
            Me.columnColumn4Value = New Global.System.Data.DataColumn("Column4Value", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn4Value)
            Me.columnColumn4Unit = New Global.System.Data.DataColumn("Column4Unit", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn4Unit)
            Me.columnColumn5Title = New Global.System.Data.DataColumn("Column5Title", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn5Title)
            Me.columnColumn5Value = New Global.System.Data.DataColumn("Column5Value", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn5Value)
            Me.columnColumn5Unit = New Global.System.Data.DataColumn("Column5Unit", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn5Unit)
            Me.columnColumn6Title = New Global.System.Data.DataColumn("Column6Title", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn6Title)
            Me.columnColumn6Value = New Global.System.Data.DataColumn("Column6Value", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn6Value)
            Me.columnColumn6Unit = New Global.System.Data.DataColumn("Column6Unit", GetType(String), Nothing, Global.System.Data.MappingType.Element)
            MyBase.Columns.Add(Me.columnColumn6Unit)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Function NewMeasurementFileMultiColsRow() As MeasurementFileMultiColsRow
            Return CType(Me.NewRow,MeasurementFileMultiColsRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function NewRowFromBuilder(ByVal builder As Global.System.Data.DataRowBuilder) As Global.System.Data.DataRow
            Return New MeasurementFileMultiColsRow(builder)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Function GetRowType() As Global.System.Type
            Return GetType(MeasurementFileMultiColsRow)
        End Function
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanged(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanged(e)
            RaiseEvent MeasurementFileMultiColsRowChanged(Me, New MeasurementFileMultiColsRowChangeEvent(CType(e.Row,MeasurementFileMultiColsRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowChanging(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowChanging(e)
            RaiseEvent MeasurementFileMultiColsRowChanging(Me, New MeasurementFileMultiColsRowChangeEvent(CType(e.Row,MeasurementFileMultiColsRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleted(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleted(e)
            RaiseEvent MeasurementFileMultiColsRowDeleted(Me, New MeasurementFileMultiColsRowChangeEvent(CType(e.Row,MeasurementFileMultiColsRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Protected Overrides Sub OnRowDeleting(ByVal e As Global.System.Data.DataRowChangeEventArgs)
            MyBase.OnRowDeleting(e)
            RaiseEvent MeasurementFileMultiColsRowDeleting(Me, New MeasurementFileMultiColsRowChangeEvent(CType(e.Row,MeasurementFileMultiColsRow), e.Action))
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Sub RemoveMeasurementFileMultiColsRow(ByVal row As MeasurementFileMultiColsRow)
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
            attribute2.FixedValue = "MeasurementFileMultiColsDataTable"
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
    '''Represents strongly named DataRow class.
    '''</summary>
    Partial Public Class MeasurementsRow
        Inherits Global.System.Data.DataRow
        
        Private tableMeasurements As MeasurementsDataTable
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Friend Sub New(ByVal rb As Global.System.Data.DataRowBuilder)
            MyBase.New(rb)
            Me.tableMeasurements = CType(Me.Table,MeasurementsDataTable)
        End Sub
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ProductionSequence() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ProductionSequenceColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProductionSequence' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ProductionSequenceColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ServiceSequence() As Integer
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ServiceSequenceColumn),Integer)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ServiceSequence' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ServiceSequenceColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ProductionTest() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ProductionTestColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ProductionTest' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ProductionTestColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ServiceTest() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ServiceTestColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ServiceTest' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ServiceTestColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DateEffective() As Date
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.DateEffectiveColumn),Date)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DateEffective' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.DateEffectiveColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ModelDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ModelDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ModelDescription' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ModelDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property EndProduct() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.EndProductColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'EndProduct' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.EndProductColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SerialNumber() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.SerialNumberColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SerialNumber' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.SerialNumberColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Options() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.OptionsColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Options' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.OptionsColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FWVersion() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.FWVersionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FWVersion' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.FWVersionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property DateRevised() As Date
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.DateRevisedColumn),Date)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'DateRevised' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.DateRevisedColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Passed() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.PassedColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Passed' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.PassedColumn) = value
            End Set
        End Property
        
    End Class
    
End Class
