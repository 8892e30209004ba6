Option Strict Off
Option Explicit On

Partial Public Class MeasurementDataSet
    Inherits Global.System.Data.DataSet
    
    Partial Public Class MeasurementsRow
        Inherits Global.System.Data.DataRow
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property MoreTesting() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.MoreTestingColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MoreTesting' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.MoreTestingColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Result() As Double
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ResultColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Result' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ResultColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ResultDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ResultDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ResultDescription' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ResultDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ResultLocation() As Double
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ResultLocationColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ResultLocation' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ResultLocationColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ResultLocationDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ResultLocationDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ResultLocationDescription' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ResultLocationDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TestTime() As Double
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.TestTimeColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TestTime' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.TestTimeColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property MeasurementFile() As Byte()
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.MeasurementFileColumn),Byte())
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MeasurementFile' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.MeasurementFileColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property AssetUsed() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.AssetUsedColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'AssetUsed' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.AssetUsedColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TestSpecUpperLimit() As Double
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.TestSpecUpperLimitColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TestSpecUpperLimit' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.TestSpecUpperLimitColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TestSpecLowerLimit() As Double
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.TestSpecLowerLimitColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TestSpecLowerLimit' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.TestSpecLowerLimitColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SpecUnits() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.SpecUnitColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SpecUnits' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.SpecUnitColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SpecDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.SpecDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SpecDescription' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.SpecDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SalesSpecUpperLimit() As Double
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.SalesSpecUpperLimitColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SalesSpecUpperLimit' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.SalesSpecUpperLimitColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SalesSpecLowerLimit() As Double
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.SalesSpecLowerLimitColumn),Double)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SalesSpecLowerLimit' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.SalesSpecLowerLimitColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Uncertainty() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.UncertaintyColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Uncertainty' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.UncertaintyColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TestDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.TestDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TestDescription' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.TestDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property MeasurementDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.MeasurementDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MeasurementDescription' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.MeasurementDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LibraryName() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.LibraryNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'LibraryName' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.LibraryNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ClassName() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ClassNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ClassName' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ClassNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property MethodName() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.MethodNameColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MethodName' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.MethodNameColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Stimulas() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.StimulasColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Stimulas' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.StimulasColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property StimulasUnit() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.StimulasUnitColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'StimulasUnit' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.StimulasUnitColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property StimulasDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.StimulasDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'StimulasDescription' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.StimulasDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ExtVisible() As Boolean
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ExtVisibleColumn),Boolean)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ExtVisible' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ExtVisibleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property GroupDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.GroupDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'GroupDescription' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.GroupDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Station() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.StationColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Station' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.StationColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property LibraryVersion() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.LibraryVersionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'LibraryVersion' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.LibraryVersionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property Tester() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.TesterColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'Tester' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.TesterColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ResultTypeDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ResultTypeDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ResultTypeDescription' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ResultTypeDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property AMSVersion() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.AMSVersionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'AMSVersion' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.AMSVersionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property FirmwareVersion() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.FirmwareVersionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'FirmwareVersion' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.FirmwareVersionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property SectionTitle() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.SectionTitleColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'SectionTitle' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.SectionTitleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property GroupTitle() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.GroupTitleColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'GroupTitle' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.GroupTitleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property GroupSubTitle() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.GroupSubTitleColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'GroupSubTitle' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.GroupSubTitleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property TestTitle() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.TestTitleColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'TestTitle' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.TestTitleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property MeasurementTitle() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.MeasurementTitleColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'MeasurementTitle' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.MeasurementTitleColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ExtProductDescription() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ExtProductDescriptionColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ExtProductDescription' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ExtProductDescriptionColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property ReportSequence() As String
            Get
                Try 
                    Return CType(Me(Me.tableMeasurements.ReportSequenceColumn),String)
                Catch e As Global.System.InvalidCastException
                    Throw New Global.System.Data.StrongTypingException("The value for column 'ReportSequence' in table 'Measurements' is DBNull.", e)
                End Try
            End Get
            Set
                Me(Me.tableMeasurements.ReportSequenceColumn) = value
            End Set
        End Property
        
        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Data.Design.TypedDataSetGenerator", "4.0.0.0")>  _
        Public Property MeasurementID() As Integer
            Get
                Return CType(Me(Me.tableMeasurements.MeasurementIDColumn),Integer)
            End Get
            Set
                Me(Me.tableMeasurements.MeasurementIDColumn) = value
            End Set
        End Property
        
    End Class
    
End Class
