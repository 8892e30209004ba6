Imports System.ServiceModel
Imports Rendalor

' The program keeps its state in shared fields (modGlobal) and its window text goes through one
' native text layout, so its jobs run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' The program started as frmMain_Load starts it behind the licence check: database adapter (SQL
''' Server stand-in), station manager, WCF service and the main window's user interface. Jobs run on
''' an STA thread named MAIN, as Load names the UI thread (see <see cref="Run"/>).
''' </summary>
Public NotInheritable Class RunningProgram
    Implements IDisposable

    Public Const Any As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.Static

    ''' <summary>A licence as the licensing library would grant it to a production install.</summary>
    Private Class ProductionLicense
        Inherits License
        Public Sub New()
            registered = True
            installMode = InstallModeEnum.Production
        End Sub
    End Class

    Public ReadOnly Sql As New StandInServer()
    Public ReadOnly Form As frmMain

    ''' <summary>Runs a job on its own STA thread named MAIN and rethrows what it throws.</summary>
    Public Shared Sub Run(job As Action(Of RunningProgram))
        Dim failure As Exception = Nothing
        Dim ui As New Threading.Thread(Sub()
                                           Try
                                               Using program As New RunningProgram()
                                                   job(program)
                                               End Using
                                           Catch ex As Exception
                                               failure = ex
                                           End Try
                                       End Sub)
        ui.Name = "MAIN"
        ui.SetApartmentState(Threading.ApartmentState.STA)
        ui.Start()
        ui.Join()
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
    End Sub

    Private Sub New()
        Dim settings = Global.Rendalor.My.MySettings.Default
        settings("UseNetwork") = True
        settings("IsSQLAdapter") = True
        settings("SQLServerName") = Sql.Source
        settings("DatabaseName") = StandInServer.Database
        settings("PIPE_NAME") = "net.tcp://127.0.0.1:" & StandInServer.FreePort() & "/RendalorTests"
        settings("DirAllAssets") = Path.Combine(Path.GetTempPath(), "RendalorAssets-" & Guid.NewGuid().ToString("N")) & Path.DirectorySeparatorChar
        settings("DirTestLibrary") = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c) & Path.DirectorySeparatorChar

        ' The application framework's main form is frmMain's default instance; forms reach it through frmMain.X.
        Form = Global.Rendalor.My.MyProject.Forms.frmMain
        ' Load's steps after the licence check, in its order.
        testExecutive = Form
        myLicense = New ProductionLicense()
        ' The station's data folder, which the installer makes.
        Directory.CreateDirectory(GetATEDataFolder())
        appMode = CType([Enum].Parse(GetType(Services.ApplicationModeEnum), "Simulation"), Services.ApplicationModeEnum)
        stnType = GetStationTypeFromAppMode(appMode)
        Invoke("InitializeAdapter")
        SetField("stationMgr", StationManager.GetInstance)
        workerLookup = New Dictionary(Of String, ExecutiveWorker)
        If Not CBool(Invoke("StartWCF")) Then Throw New InvalidOperationException("The WCF service did not start")
        Global.Rendalor.My.MyProject.Forms.SplashScreen.Close()
        stationName = "STATION-1"
        Invoke("SetupUserInterface")
    End Sub

    ''' <summary>Calls a method of the main window by name, public or not.</summary>
    Public Function Invoke(name As String, ParamArray args As Object()) As Object
        Return Form.GetType().GetMethod(name, Any).Invoke(Form, args)
    End Function

    ''' <summary>A field of the main window, or a control (WithEvents fields compile to properties).</summary>
    Public Function Field(name As String) As Object
        Return FieldOf(Form, name)
    End Function

    Public Shared Function FieldOf(target As Object, name As String) As Object
        Dim f As FieldInfo = target.GetType().GetField(name, Any)
        If f IsNot Nothing Then Return f.GetValue(target)
        Return target.GetType().GetProperty(name, Any).GetValue(target)
    End Function

    Public Sub SetField(name As String, value As Object)
        Form.GetType().GetField(name, Any).SetValue(Form, value)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim host = CType(Field("host"), ServiceHost)
        If host IsNot Nothing Then host.Abort()
        Form.Dispose()
        Sql.Dispose()
    End Sub

End Class
