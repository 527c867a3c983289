' Partial Windows Forms main window that holds the planner's shared state: references to its child
' forms, Boolean flags, remembered paths and selections, the current flight plan and leg items,
' lookup lists, and two parallel sets of progress values and timers. Field initializers set up
' this state when an instance is built, and then the constructor calls InitializeComponent.
' Dispose releases the components container before the base form's own cleanup.
Namespace AI_Flight_Planner
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

#Region "Module Variables"

#Region "Form Declarations"
    ''' <summary>
    ''' Dispose releases this container only when it is not Nothing.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

#Region "Top Menu"
    Private frmAboutBox As AboutBox
#End Region

#Region "Forms"
    Private frmAdd_IATA_to_AirportList As Add_IATA_to_AirportList
    Private frmAircraftEditor As AircraftEditor
    Private frmAirportEditor As AirportEditor
    Private frmAirport_ArrDep As Arr_Dep
    Private frmCollectAircraft As CollectAircraft
    Private frmCollectAirports As CollectAirports
    Private frmCompileDialog As CompileDialog
    Private frmConvertTrafficFiles As TrafficFiles
    Private frmFPTextEditor As FPTextEditor
    Private frmGetAirportInfo As GetAirportInfo
    Private frmProgressBar_1 As ProgressBar_1
    Private frmProgressBar_2 As ProgressBar_2
    Private frmTimezoneEditor As TimezoneEditor
#End Region

    ''' <summary>
    ''' Starts as Nothing, so it must be created before any use.
    ''' </summary>
    Private tmrTimezone As Timer = Nothing

#End Region

#Region "Flags"

    Private bACCompanion As Boolean
    Private bBaseDataChanged As Boolean
    Private bBaseFieldsEnabled As Boolean
    Private bConsolidate As Boolean
    Private bCurrentFPWeekRepeat As Boolean
    Private bCurrentLegChanged As Boolean
    ''' <summary>
    ''' Starts True, unlike most flags, which default to False.
    ''' </summary>
    Private bDisableACSave As Boolean = True
    Private bLastSaved As Boolean
    Private bLegFieldsEnabled As Boolean
    Private bListChanged_FP As Boolean
    Private bListChanged_LG As Boolean
    Private bNewACList As Boolean
    ''' <summary>
    ''' Starts True, so a fresh form treats the leg being edited as new.
    ''' </summary>
    Private bNewLeg As Boolean = True
    Private bParsingLeg As Boolean

    Public bAbort As Boolean
    Public bAirportListUpdated As Boolean
    Public bCompileAgain As Boolean
    Public bCompileRaw As Boolean
    Public bFindACInTrafficFiles As Boolean
    Public bLastCompile_Suffix As Boolean
    Public bModifyAircraft As Boolean
    ''' <summary>
    ''' Starts True, as does bUseMasterAirportList below.
    ''' </summary>
    Public bRestoreCruiseSpeed As Boolean = True
    Public bTreeViewSubset As Boolean
    Public bUseMasterAirportList As Boolean = True
    Public bValidateFiles As Boolean
    Public bFindFS9Files As Boolean
#End Region

#Region "String Variables"

    Private sStartsAtAirport As String = ""
    Private sCurrentFPFile_TitleBar As String = ""

    Public sAirportEditBulkPath As String = ""
    Public sAirportEditFirstDes As String = ""
    Public sBaseFolder_FS9 As String = ""
    Public sBaseFolder_FSX As String = ""
    Public sCurrentACFile As String = ""
    Public sCurrentCompiledFile As String = ""
    Public sCurrentFP As String = ""
    Public sCurrentFPFile As String = ""
    Public sCurrentLeg As String = ""
    Public sLastACDir As String = ""
    Public sLastAIFolder As String = ""
    Public sLastAirportEdit_FSVer As String = ""
    Public sLastCompile_FPPath As String = ""
    ''' <summary>
    ''' The only remembered compile setting with a non-empty default.
    ''' </summary>
    Public sLastCompile_FSVer As String = "FS9"
    Public sLastCompile_Dir As String = ""
    Public sLastFileLoaded As String = ""
    Public sLastFPDir As String = ""
    Public sLastICAOSelected As String = ""
    ''' <summary>
    ''' Points to Flightplans_Last.txt in the Work subfolder beside the executable. It is evaluated
    ''' when the instance is constructed.
    ''' </summary>
    Public sLastPath As String = Application.StartupPath & "\Work\Flightplans_Last.txt"
    Public sLastTfcFileDir As String = ""

#End Region

#Region "Form Array Indexers"

    ''' <summary>
    ''' Both current items are created up front, so they are never Nothing when the form starts.
    ''' </summary>
    Public currentFP As New FPListItem
    Public currentLeg As New LGListItem
    Public nACHighestRefNo As Integer = 0
    ''' <summary>
    ''' Starts at -1, which is outside any zero-based list index.
    ''' </summary>
    Public nFPIndexFromArrDep As Integer = -1
#End Region

#Region "Lists"
    Public listAirportList As New List(Of String)
    Public listICAOIndex As New List(Of String)
    Public listIATAIndex As New List(Of String)
    Public listUTCOffsets As New List(Of String)

#End Region

#Region "Progress Bar Variables"

    ''' <summary>
    ''' The _1 and _2 sets mirror each other: a Long size and position, plus inform and owner
    ''' strings.
    ''' </summary>
    Public nPBSize_1 As Long = 0
    Public nPBPosition_1 As Long = 0
    Public sPBInform_1 As String = ""
    Public sPBOwner_1 As String = ""
    Public nPBSize_2 As Long = 0
    Public nPBPosition_2 As Long = 0
    Public sPBInform_2 As String = ""
    Public sPBOwner_2 As String = ""

#End Region

    ''' <summary>
    ''' Windows Forms timers raise Tick on the UI thread. No interval or handler is set here.
    ''' </summary>
    Private tmrPB_1 As New System.Windows.Forms.Timer
    Private tmrPB_2 As New System.Windows.Forms.Timer

#End Region

#Region "Construction"

    ''' <summary>
    ''' Field initializers run before this body, so the lists, timers and sLastPath already exist
    ''' when InitializeComponent executes.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

#End Region

#Region "Object Disposal"

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Dispose runs even if components.Dispose throws.
        Try
            ' disposing is False on a finalizer call, and then the managed container is left
            ' alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

End Class
End Namespace
