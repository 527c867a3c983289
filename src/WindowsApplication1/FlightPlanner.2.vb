Imports System.ComponentModel


Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

#Region "Form Level variables and dialogs"

    Public strLastFPDir As String = ""
    Public strLastACDir As String = ""
    Public strLastAIFolder As String = ""
    Public strLastTfcFileDir As String = "" 'folder where .tfc files are stored, if known
    Public strLastICAOSelected As String = "" 'ICAO code of the last AP selected from a Dropdown in a tab
    Public strLastConvertFromDir As String = "" 'language file format conversion folder
    Public strLastConvertToDir As String = "" 'language file format conversion folder
    Public fTreeViewSubset As Boolean = False 'tree view is filtered (subset of the whole list)

    Public strAirportBulkFirstAP As String = ""
    Public strAirportBulkPath As String = ""
    Public fModifyAircraft As Boolean = False

    Public strCurrentCompiledFile As String = ""
    Public strCurrentFP As String = ""
    Public strCurrentLeg As String = ""
    Public strCurrentFPFile As String = ""
    Public strCurrentACFile As String = ""

    Public nPBSize As Integer = 0
    Public nPBPosition As Integer = 0
    Public strPBInform As String = ""
    Public strPBOwner As String = ""

    Public strBaseFolder_FS9 As String = "" 'The root folder of the FSFP, WAP and Airport folders
    Public strBaseFolder_FSX As String = "" 'The root folder of the FSFP, WAP and Airport folders


    Public fCompileAgain As Boolean = False 'FS version, FSX days and _Prev suffix from last compile

    Public strLastCompile_Path As String = "" 'Full path for the WAP name
    Public strLastCompile_File As String = "" 'WAP file name (NOT the whole path, just the file name)
    ''' <summary>
    ''' Unlike the other string settings this starts as "FS9", so before any compile the last sim
    ''' version is FS9 rather than empty.
    ''' </summary>
    Public strLastCompile_FSVer As String = "FS9" 'Version of sim used on last compile (e.g. "FS9" or "FSX")
    Public fLastCompile_FSXDays As Boolean = False 'Status of the FSX Days check box
    Public fLastCompile_Suffix As Boolean = False 'Status of the Add _Prev Suffix check box
    Public strLastAirportEdit_FSVer As String = "" 'version of FS to edit airports against.  This will NOT be cleared after compile, airport lists are per FS version.
    Public fAirportListUpdated As Boolean = False 'update the treeview at the next form activate, because we have compiled or
    'changed the airport list in another form.  We reset this to false after triggering a tree view update whatever
    'form we do it in first.  This avoids multiple updates after changing airport lists in another form (Compile, Edit APList, A/C Editor, etc)
#End Region
#Region "Control variables and dialogs"
    Public fAbort As Boolean = False
    Dim fBaseFieldsEnabled As Boolean = False
    Dim fLegFieldsEnabled As Boolean = False
    Dim fFPListChanged As Boolean = False
    Dim fACListChanged As Boolean = False
    Dim fNewACList As Boolean = False
    Dim fACCompanion As Boolean = False
    Dim fDisableACSave As Boolean = True
    Dim fCurrentLegChanged As Boolean = False
    Dim fLegListChanged As Boolean = False
    Dim fBaseDataChanged As Boolean = False
    Dim fNewLeg As Boolean = True
    Dim fUseMasterAPList As Boolean = True
#End Region
#Region "Compile FP Variables"
    Dim fConsolidate As Boolean = False
    Dim strStartsAtAirport As String = ""
    Dim fCurrentFPWeekRepeat As Boolean = False
    Dim fCompiledAIFP As Boolean = False
    Dim fCompileRaw As Boolean = False
#End Region
#Region "Parse AI FP Variables"
    Dim fParsingLeg As Boolean = False
#End Region
#Region "Text Editor Variables"
    Dim strCurrentFPFile_TitleBar As String = ""
    Dim strLastFPFile As String = ""
#End Region

    ''' <summary>
    ''' ArrayList holds untyped Object items, so each entry has to be cast back when read.
    ''' </summary>
    Public alAC As New ArrayList

    ''' <summary>
    ''' InitializeComponent creates the designer controls, so no control may be touched before this
    ''' call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base Form releases its window handle and controls even if
        ' disposing the component list throws.
        Try
            ' When disposing is False the call comes from the finalizer, and other managed objects
            ' may already be finalized, so the component list is only released on an explicit
            ' Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
End Namespace
