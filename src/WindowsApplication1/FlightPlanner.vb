' Declares shared state for the main planner form: a user32 SendMessage import with the list box
' tab-stop message, integer index constants for the comma-separated airport, flight plan, leg and
' timezone records, fields for the other dialog forms, and the designer-generated control fields.
' The constants are compile-time positions, so any record they index must keep these field orders.
Option Strict Off
Imports AIFPC_DLL.GlobalDeclarations
Namespace WindowsApplication1
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

#Region "Global Variable and constant declaration"
#Region "Windows API's"
    ''' <summary>
    ''' Both wParam and lParam are IntPtr, so a call can pass a count in wParam and a pinned array
    ''' address in lParam, as the LB_SETTABSTOPS message expects.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Private Shared Function SendMessage( _
       ByVal hWnd As System.IntPtr, _
       ByVal wMsg As Integer, _
       ByVal wParam As IntPtr, _
       ByVal lParam As IntPtr _
    ) As Integer
    End Function

    ' Listbox tabstops
    Const LB_SETTABSTOPS As Integer = 402
    ' ProcessJetWay's temp aircraft dummy value
    Const DUMMY_AC_REFNO As String = "0"
    ''' <summary>
    ''' Builds a four-field comma-separated record: DUMMY_AP, then zero north and zero east
    ''' coordinate strings, then a trailing 0.
    ''' </summary>
    Const DUMMY_AP_FILEITEM As String = DUMMY_AP & "," & "N0* 0'" & "," & "E0* 0'" & ",0"

    ' Listbox empty value

    Const UTC_STRING As String = "[UTC]"

    Const AIFP_TITLE As String = "AI Flight Planner - Version 1.1"
#End Region

#Region "Airport List array index"
    ' Airports.dat
    Const AP_ICAO As Integer = 9
    ''' <summary>
    ''' Airports.dat order differs from the custom list below: here country, region and city come
    ''' first (0 to 2), then name, position, altitude and two flags (3 to 8), with ICAO last at 9,
    ''' giving ten fields.
    ''' </summary>
    Const AP_NAME As Integer = 3
    Const AP_CITY As Integer = 2
    Const AP_REGION As Integer = 1
    Const AP_COUNTRY As Integer = 0
    Const AP_LAT As Integer = 4
    Const AP_LON As Integer = 5
    Const AP_ALT As Integer = 6
    Const AP_FLAG_9 As Integer = 7
    Const AP_FLAG_X As Integer = 8

    ' Custom Airports list
    Const APLIST_ICAO As Integer = 0
    Const APLIST_CITY As Integer = 1
    Const APLIST_FLAG_9 As Integer = 2
    Const APLIST_FLAG_X As Integer = 3
    Const APLIST_LAT As Integer = 4
    Const APLIST_LON As Integer = 5
    Const APLIST_ALT As Integer = 6
    Const APLIST_STDTIME As Integer = 7
    Const APLIST_SUMTIME As Integer = 8
    ''' <summary>
    ''' Evaluates to 9, covering indices 0 to 8; a field added after APLIST_SUMTIME must also move
    ''' this size.
    ''' </summary>
    Const APLIST_SIZE As Integer = APLIST_SUMTIME + 1
#End Region

#Region "Flight Plan base array indexes"
    ''' <summary>
    ''' The base fields take positions 0 to 4, so FPBASE_SIZE evaluates to 5.
    ''' </summary>
    Const FPBASE_AC As Double = 0
    Const FPBASE_ACREG As Integer = 1
    Const FPBASE_LEVEL As Integer = 2
    Const FPBASE_REPEAT As Integer = 3
    Const FPBASE_IFR_VFR As Integer = 4
    Const FPBASE_SIZE As Integer = FPBASE_IFR_VFR + 1

    ''' <summary>
    ''' Equals FPBASE_SIZE (5), so the first leg position sits right after the five base positions 0
    ''' to 4.
    ''' </summary>
    Const FPLEG_START As Integer = FPBASE_SIZE
    Const FPLEG_DEPTIME As Integer = 0
    Const FPLEG_ARRTIME As Integer = 1
    Const FPLEG_ALT As Integer = 2
    Const FPLEG_FR As Integer = 3
    Const FPLEG_FN As Integer = 4
    Const FPLEG_DEST As Integer = 5
    ''' <summary>
    ''' Evaluates to 6, counting leg positions 0 to 5 with the destination last.
    ''' </summary>
    Const FPLEG_SIZE = FPLEG_DEST + 1
#End Region

#Region "Leg tag indexes"
    ''' <summary>
    ''' Leg tag order is independent of the FPLEG order above; for example, destination is 1 here
    ''' but 5 there, so values must be mapped by name and not copied by position.
    ''' </summary>
    Const LEG_DEPTIME As Integer = 0
    Const LEG_DEST As Integer = 1
    Const LEG_ARRTIME As Integer = 2
    Const LEG_FN As Integer = 3
    Const LEG_TNG As Integer = 4
    Const LEG_ALT As Integer = 5
    Const LEG_FR As Integer = 6
    Const LEG_DOW As Integer = 7
    Const LEG_SIZE As Integer = LEG_USER_ETA + 1
#End Region

#Region "Timezone array indexes"
    ''' <summary>
    ''' Country, region and city share positions 0 to 2 with AP_COUNTRY, AP_REGION and AP_CITY. The
    ''' same order is kept for both record kinds.
    ''' </summary>
    Const TZ_COUNTRY As Integer = 0
    Const TZ_REGION As Integer = 1
    Const TZ_CITY As Integer = 2
    Const TZ_STANDARD As Integer = 3
    Const TZ_SUMMER As Integer = 4
    ''' <summary>
    ''' Set literally rather than from TZ_SUMMER + 1, so a new timezone field needs this edited by
    ''' hand.
    ''' </summary>
    Const TZ_SIZE As Integer = 5
#End Region

#Region "Distance duration ETA formats"
    ''' <summary>
    ''' Selector values 0 to 2 choosing between distance, duration and ETA display.
    ''' </summary>
    Const DDE_DIST As Integer = 0
    Const DDE_DURATION As Integer = 1
    Const DDE_ETA As Integer = 2
#End Region

    ' Last directories and files


    ' Various global flags

    ' Variables for form field values

    ' Compile dialog box access

	' FS folders

    ' AutoCompile structures

    ' Compile Dialog's Abort Button

    ' Temporary timer for timezone click procedure
    Private tmrTimezone As System.Windows.Forms.Timer

    ' Other form declarations
    Private frmCompileDialog As CompileDialog
    ''' <summary>
    ''' Each dialog is held in its own field, so the main form keeps one reference per dialog type.
    ''' </summary>
    Private frmAirportEditor As AirportEditor
    Private frmGetAirportInfo As GetAirportInfo
    Private frmCollectAirports As CollectAirports
    Private frmAircraftEditor As AircraftEditor
    Private frmAirport_ArrDep As Arr_Dep
    Private frmTimezoneEditor As TimezoneEditor
    Private frmFPTextEditor As FPTextEditor
    Private frmAboutBox As AboutBox
    Private frmProgressBar As Progress_Bar
    Private frmConvertTrafficFiles As ConvertTrafficFiles

    ' Form field enable/disable switches

    ' Changed field flags

    ' Current airport list usage

    ' File read/write streams
    Private fr As System.IO.StreamReader
    ''' <summary>
    ''' A single reader and a single writer are held at form level, shared by whatever code opens
    ''' files through them.
    ''' </summary>
    Private fw As System.IO.StreamWriter

    ' Find FP structures
    Private btnFindFP As Object

    ' Current FP Repeat status

    ' Compile status

    ' Parse leg

    ' Modification tracking

#End Region

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers bind to these controls with Handles clauses.
    ''' </summary>
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents lblFindFP_Field As System.Windows.Forms.Label
    Friend WithEvents lblFindFP_Value As System.Windows.Forms.Label
    Friend WithEvents lblReplace As System.Windows.Forms.Label
    Friend WithEvents tbReplace As System.Windows.Forms.TextBox
    Friend WithEvents btnReplaceAll As System.Windows.Forms.Button
    Friend WithEvents btnReplace As System.Windows.Forms.Button
    Friend WithEvents chkConsolidate As System.Windows.Forms.CheckBox
    Friend WithEvents lblCons1 As System.Windows.Forms.Label
    Friend WithEvents lblCons2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lbCity As System.Windows.Forms.ListBox
    Friend WithEvents mnuFile_CompileAgain As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_CompileUnprotected As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkTNG As System.Windows.Forms.CheckBox
    Friend WithEvents lblTNG As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents mnuFile_ConvertFP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuFile_Validate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator15 As ToolStripSeparator
    Friend WithEvents btnFindFP_All As Button
    Friend WithEvents mnuFile_ConvertTraffic As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
