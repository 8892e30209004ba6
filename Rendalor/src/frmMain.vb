' Declares part of the main window: a designer-style Dispose override, the Friend WithEvents
' toolbar, menu and status-strip controls, and private state such as two NetSparkle updaters, a
' station manager, a test-history table, an asset-use map, a polling timer and a WCF service host.
' Dispose is the only method here, and it releases the designer component container before the
' base form. Option Strict Off permits late binding and implicit narrowing conversions throughout
' the class.
Option Strict Off
Option Explicit On

Imports Rendalor.DatabaseLibrary

Imports System.Data
Imports System.Data.SqlClient
Imports System.ServiceModel
Imports System.IO
Imports System.Threading
Imports AppLimit.NetSparkle

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose, not during finalization, and the
        ' container can be Nothing when the form registered no components.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        ' The base call runs on every path, so the form's own resources are released even when
        ' there is no container.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in this class bind to these controls, and assigning a new
    ''' instance to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents ToolStripSeparator22 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnViewData As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator23 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnViewSpecs As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator24 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ServiceToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents btnNewCal As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnOpenCal As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnViewReport As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnPrevCalStep As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnToolMode As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnVerifMode As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator25 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents UpdateRendalorTestExecutiveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents btnNextCalStep As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblPort As System.Windows.Forms.ToolStripLabel
    Friend WithEvents txtPort As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents AccreditedCalTestReportOption97ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusLabelTestLibrary As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ScanGPIBBusToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btnFinish As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnStart As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents StatusLabelVersion As System.Windows.Forms.ToolStripStatusLabel

#Region "Attributes"

    ''' <summary>
    ''' Two separate Sparkle instances are kept so that each update check can be configured and run
    ''' on its own.
    ''' </summary>
    Private ateUpdater As Sparkle
    Private testLibUpdater As Sparkle

    ' constant definitions
    Private Const DEFAULT_TAB_PAGE_NAME As String = "TabPage1"
    Private Const DEFAULT_DEVSTATUS_NAME As String = "DeviceStatus1"
    Private Const UI_THREAD_NAME As String = "MAIN"
    ''' <summary>
    ''' The first literal ends with a comma, so the concatenation produces a single comma-separated
    ''' list of 13 column names with no spaces.
    ''' </summary>
    Private Const TEST_HISTORY_FIELDS As String = "ModelDescription,SerialNumber,DateRevised,TestDescription,MeasurementDescription," _
        & "Passed,Result,SpecUnits,ResultLocationDescription,TestSpecUpperLimit,TestSpecLowerLimit,SalesSpecUpperLimit,SalesSpecLowerLimit"

    ' to interface with database

    Private testHistory As DataTable

    Private stationMgr As StationManager

    Private _currentTestID As Integer
    Private adapterDisconnected As Boolean

    ' Flags and Flagging
    Private assetsInUse As Dictionary(Of String, Dictionary(Of Long, List(Of List(Of Object))))
    ''' <summary>
    ''' System.Threading.Timer runs its callback on a thread-pool thread, so anything it does to
    ''' these controls must be marshalled back to the UI thread.
    ''' </summary>
    Private threadPolling As Threading.Timer
    Private areWorkersActive As Boolean
    Private deviceCount As Integer

    ' Web Service Connectivity
    Private host As ServiceHost

#End Region

#Region "Statics"
    Private isToolMode As Boolean
    Private IMode As modGlobal.InstallModeEnum
    ' Definitions for user actions
    Private Const STR_PRECAL As String = "Pre Cal"
    Private Const STR_MIDCAL As String = "Repair and Adjustment"
    Private Const STR_POSTCAL As String = "Post Cal"

    ''' <summary>
    ''' This is a plain file name with no directory, so it resolves against whatever path the code
    ''' that loads it supplies.
    ''' </summary>
    Private Const DEFAULT_OPTION99_NO_UNCERTAINTY_REPORT As String = "Option99Report.rpt"

#End Region

    'Interface to control the Busylight
    Private busylight As Busylight.SDK
    '  declaration of file name and general control information
    Private stationNameFile As String
End Class
