' A partial Windows Forms class that holds the state the form shares across its methods: FS9 and
' FSX paths and base folders, the current and last-used files and folders, option flags, the
' current flight plan and leg, airport lookup lists, and change-tracking flags. The constructor
' builds the designer controls, and Dispose releases the components container before the base
' form.
Imports System
Imports System.Math

Imports VB = Microsoft.VisualBasic

Namespace AIFP
Partial Public Class AIFP
    Inherits System.Windows.Forms.Form

    Private components As System.ComponentModel.IContainer

    Public sPath_FS9 As String = ""
    Public sPath_FSX As String = ""
    Public sBaseFolder_FS9 As String = ""
    Public sBaseFolder_FSX As String = ""
    Public sCurrentACFile As String = ""
    Public sCurrentTrafficFile As String = ""
    ''' <summary>
    ''' Field initializers run before InitializeComponent, so this default is already set when the
    ''' controls are built; it starts equal to sLastFPDir.
    ''' </summary>
    Public sCurrentFPFile As String = Application.StartupPath + "\FlightPlans"
    Public sLastACDir As String = ""
    Public sLastAIFolder As String = ""
    Public sLastFileLoaded As String = ""
    Public sLastFPDir As String = Application.StartupPath + "\FlightPlans"
    Public sLastICAOSelected As String = ""
    Public sLastTfcFileDir As String = ""

    Public bAbort As Boolean = False
    Public bCompileAgain As Boolean = False
    Public bCompileRaw As Boolean = False

    Public nACHighestRefNo As Integer = 0

    ''' <summary>
    ''' Both are created here, so they are never Nothing before any plan or leg is loaded.
    ''' </summary>
    Public currentFP As New FPListItem
    Public currentLeg As New LGListItem

    Public listAirportList As New List(Of String)
    Public listICAOIndex As New List(Of String)
    Public listIATAIndex As New List(Of String)
    Public listUTCOffsets As New List(Of String)
    Public listAirports_Temp As New List(Of String)

    Public bDefaultToFSX As Boolean = False
    Public bReloadOnStartup As Boolean = False
    Public bBackupFiles As Boolean = False
    Public bSuppressWarnings As Boolean = False
    Public bIDNonStockAPs As Boolean = False
    Public bAccessAllDrives As Boolean = False
    Public bNoAutoUpdates As Boolean = False
    Public bUseIATA As Boolean = False
    Public bNoFS9cfg As Boolean = False
    Public bNoFSXcfg As Boolean = False
    Private bACListChanged As Boolean = False
    Private bBaseDataChanged As Boolean = False
    Private bBaseFieldsEnabled As Boolean = False
    Private bConsolidate As Boolean = False
    Private bCurrentFPWeekRepeat As Boolean = False
    Private bCurrentLegChanged As Boolean = False
    ''' <summary>
    ''' Unlike the other flags, this one and bStartUp begin True.
    ''' </summary>
    Private bDisableACSave As Boolean = True
    Private bLegFieldsEnabled As Boolean = False
    Private bListChanged_FP As Boolean = False
    Private bListChanged_LG As Boolean = False
    Private bNewACList As Boolean = False
    Private bParsingLeg As Boolean = False
    Private bStartUp As Boolean = True

    Private sStartsAtAirport_ICAO As String = ""
    Private sCurrentFPFile_TitleBar As String = ""

    Private tmrStartUp As New Timer

    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if components.Dispose throws.
        Try
            ' When disposing is False, only the base class cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
