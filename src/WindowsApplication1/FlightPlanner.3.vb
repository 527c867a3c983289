' Loads and saves the planner form's settings and runs a shared progress-bar window. On load, time
' zones from TimeZones.txt fill the time-zone combo box, and the drop-down is widened to fit the
' longest name. Saved values are then read from AIFP.ini with GetIniVar, and the list controls are
' reset. On closing, the same keys are written back to AIFP.ini as key=value lines. The
' progress-bar methods share position, size, message and owner fields: NewProgressBar opens the
' window, and only the matching owner string closes it in CloseProgressBar.
Imports System.IO

Namespace WindowsApplication1
Partial Public Class FlightPlanner
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' AP_SIZE (10) is the value given to the "Destination" entry in LoadCB_FindFP, after the
    ''' fields numbered 0 to 9.
    ''' </summary>
    Private Const AP_SIZE As Integer = 10
    Private Const LEG_USER_ETA As Integer = 14
    Private Const LEG_SIZE As Integer = 15

    Public Shared fSortByTitle As Boolean = False

#Region "Declarations, Directories and Files"

#End Region

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim nWidth As Integer
        Dim i As Integer

        Me.Text = AIFP_TITLE

        Dim g As Graphics = Me.CreateGraphics

        ' i stays 0 if opening the file fails, is 1 before the first line, and goes up after each
        ' line, so the error message gives the 1-based line that failed; an error on the third
        ' line reports 3.
        i = 0
        Try
            fr = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\TimeZones.txt")
            i = 1
            Do While Not fr.EndOfStream
                ' Each line is expected as "offset,name"; a line without a comma has no s(1),
                ' which throws and ends loading at that line, while Val turns a non-numeric offset
                ' into 0.
                Dim s() As String = Split(fr.ReadLine, ",")
                'I prefer to store information in a class to make it clear what 
                'data type the items are rather than just fishing for it by index later.
                cbTimeZone.Items.Add(New ValueDescriptionPair(Val(s(0)), Trim(s(1))))
                ' MeasureString returns a Single, which is converted to Integer here before
                ' comparing with the drop-down width.
                nWidth = g.MeasureString(Trim(s(1)), cbTimeZone.Font).Width
                If nWidth > cbTimeZone.DropDownWidth Then cbTimeZone.DropDownWidth = nWidth
                i = i + 1
            Loop
        Catch ex As Exception
            MsgBox("Unable to read file ""TimeZone.txt"".  Error occured at line " & i & "." & vbCrLf & ex.Message)
        Finally
            ' fr is a shared field, closed here whether reading succeeded or not; Form_Closing
            ' also closes it if it is still set.
            If fr IsNot Nothing Then fr.Close()
            g.Dispose()
        End Try

        Dim strCurrentConfig As String
        Dim nIndex As Integer
        Dim strTimeZone As String

        ' Without AIFP.ini, all these settings keep their defaults and no time zone is selected.
        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AIFP.ini") = True Then
            strCurrentConfig = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\AIFP.ini")
            strLastFPDir = GetIniVar("Last FP Dir", strCurrentConfig)
            strCurrentFPFile = GetIniVar("Last FP File", strCurrentConfig)
            strCurrentFPFile_TitleBar = GetIniVar("Last FP File - TitleBar", strCurrentConfig)
            strLastACDir = GetIniVar("Last AC Dir", strCurrentConfig)
            strLastAIFolder = GetIniVar("Last AI Folder", strCurrentConfig)
            strLastTfcFileDir = GetIniVar("Last Traffic Dir", strCurrentConfig)

            strBaseFolder_FS9 = GetIniVar("FS9 Base Folder", strCurrentConfig)
            strBaseFolder_FSX = GetIniVar("FSX Base Folder", strCurrentConfig)

            strLastConvertFromDir = GetIniVar("Last Convert From Folder", strCurrentConfig)
            strLastConvertToDir = GetIniVar("Last Convert To Folder", strCurrentConfig)

            strTimeZone = GetIniVar("Time Zone", strCurrentConfig)
            ' FindString matches the start of an item without regard to case; if the saved zone is
            ' missing, the UTC_STRING entry is tried, and if that is missing too, nothing is
            ' selected.
            nIndex = cbTimeZone.FindString(strTimeZone)
            If nIndex = -1 Then nIndex = cbTimeZone.FindString(UTC_STRING)
            If nIndex <> -1 Then cbTimeZone.SelectedIndex = nIndex

            ' Form_Closing writes these Booleans as "True" or "False", so any other text reads as
            ' unchecked.
            chkLocalTime.Checked = (GetIniVar("Use Local Time", strCurrentConfig) = "True")
            rbSumTime.Checked = (GetIniVar("Use Summer Time", strCurrentConfig) = "True")
            chkConsolidate.Checked = (GetIniVar("Consolidate Weekly FPs", strCurrentConfig) = "True")

            strLastCompile_FSVer = GetIniVar("Last Compile FS Version", strCurrentConfig)
            strLastAirportEdit_FSVer = GetIniVar("Last Airport Edit FS Version", strCurrentConfig)
        End If

        fUseMasterAPList = Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList-Custom.dat")


        rbFS9Days.Checked = True
        btnAPSelectAll.Enabled = False
        rbRefNo.Checked = True

        ACListChanged(-1)
        FPListChanged(-1)
        LegListChanged(-1)

        LoadCB_FindFP()

    End Sub

    ''' <summary>
    ''' Putting vbCrLf before both the text and the key means a key matches only at the start of a
    ''' line, including the first line. The two added characters shift the position by exactly two,
    ''' so nPos lands on the key's start in the original text. Skipping the key length plus one
    ''' passes the "=". Adding vbCrLf lets a last line with no line break be read. For "A=1" &amp;
    ''' vbCrLf &amp; "B=2" and key "B": nPos is 6, then 8, and the value is "2".
    ''' </summary>
    Private Function GetIniVar(ByVal strVar As String, ByRef strIniFile As String) As String
        Dim nPos As Integer = InStr(vbCrLf & strIniFile, vbCrLf & strVar)
        If nPos <> 0 Then
            nPos = nPos + (Len(strVar) + 1)
            Return Mid(strIniFile, nPos, InStr(Mid(strIniFile & vbCrLf, nPos), vbCrLf) - 1)
        End If
        Return ""
    End Function

    ''' <summary>
    ''' tmrTimezone is stopped before the modal message box so it does not keep running while the
    ''' box waits, and it is then disposed.
    ''' </summary>
    Private Sub TimeZoneMessage(ByVal sender As Object, ByVal e As EventArgs)
        Dim strMessage As String
        If chkLocalTime.Checked Then
            strMessage = "Local time"
        ElseIf cbTimeZone.SelectedIndex <> -1 Then
            strMessage = "The " & cbTimeZone.SelectedItem.ToString & " time zone"
        Else
            strMessage = "No time zone"
        End If
        tmrTimezone.Stop()
        MsgBox(strMessage & " is selected.")
        tmrTimezone.Dispose()
    End Sub

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim strCurrentConfig As String
        Dim strTimeZone As String = ""

        ' If no time zone is selected, an empty "Time Zone=" line is saved.
        If cbTimeZone.SelectedIndex <> -1 Then strTimeZone = cbTimeZone.SelectedItem.ToString

        ' Key names must match the ones Form1_Load reads, and each key must start a line for
        ' GetIniVar to find it.
        strCurrentConfig = "Last FP Dir=" & strLastFPDir & _
            vbCrLf & "Last FP File=" & strCurrentFPFile & _
            vbCrLf & "Last FP File - TitleBar=" & strCurrentFPFile_TitleBar & _
            vbCrLf & "Last AC Dir=" & strLastACDir & _
            vbCrLf & "Last AI Folder=" & strLastAIFolder & _
            vbCrLf & "Last Traffic Dir=" & strLastTfcFileDir & _
            vbCrLf & "Last Convert From Folder=" & strLastConvertFromDir & _
            vbCrLf & "Last Convert To Folder=" & strLastConvertToDir & _
            vbCrLf & "FS9 Base Folder=" & strBaseFolder_FS9 & _
            vbCrLf & "FSX Base Folder=" & strBaseFolder_FSX & _
            vbCrLf & "Time Zone=" & strTimeZone & _
            vbCrLf & "Use Local Time=" & chkLocalTime.Checked & _
            vbCrLf & "Use Summer Time=" & rbSumTime.Checked & _
            vbCrLf & "Consolidate Weekly FPs=" & chkConsolidate.Checked & _
            vbCrLf & "Last Compile FS Version=" & strLastCompile_FSVer & _
            vbCrLf & "Last Airport Edit FS Version=" & strLastAirportEdit_FSVer

        ' False overwrites the whole file rather than appending to it.
        My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\AIFP.ini", strCurrentConfig, False)

        ' The progress window is closed here directly, without the owner check in
        ' CloseProgressBar.
        If frmProgressBar IsNot Nothing Then frmProgressBar.Close()
        If fr IsNot Nothing Then fr.Close()
        If fw IsNot Nothing Then fw.Close()
    End Sub

    Private Sub LoadCB_FindFP()
        Dim strFields() As String
        Dim i As Integer
        Dim nFields() As Integer

        ' Values and captions are paired by index, and the loop runs to UBound(nFields), so
        ' strFields must be at least as long.
        nFields = New Integer() {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, AP_SIZE}
        strFields = New String() {"AC#", "Tail/Reg #", "Activity level", "Repeat period", "FP Type", _
                                  "Dep. Time", "Arr. Time", "Altitude", "ATC Callsign", "Flight #", "Destination"}

        For i = 0 To UBound(nFields)
            cbFindFP.Items.Add(New ValueDescriptionPair(nFields(i), strFields(i)))
        Next

        rbFindFP_EQ.Checked = True
    End Sub

#Region "Global Controls"

    Public Sub UpdateProgressBar(ByVal nPos As Integer, ByVal strMessage As String)
        ' -1 and "*" leave the current position or message unchanged. This only updates the shared
        ' fields.
        If nPos <> -1 Then nPBPosition = nPos
        If strMessage <> "*" Then strPBInform = strMessage
    End Sub

    Public Sub NewProgressBar(ByVal nSize As Integer, ByVal strMessage As String, ByVal strOwner As String)
        nPBSize = nSize
        nPBPosition = 0
        strPBInform = strMessage
        ' If a bar already exists, size, position and message are reset, but the first owner is
        ' kept and no second window opens.
        If frmProgressBar Is Nothing Then
            strPBOwner = UCase(strOwner)
            frmProgressBar = New Progress_Bar
            frmProgressBar.myCaller = Me
            frmProgressBar.Show()
        End If
    End Sub

    Public Sub IncProgressBar(ByVal nInc As Integer)
        ' Zero or negative increments are ignored, so the position never moves back here.
        If nInc > 0 Then nPBPosition = nPBPosition + nInc
    End Sub

    Public Sub CloseProgressBar(ByVal strOwner As String)
        'just in case we create errors with a simple boolean where we create a progress bar 
        'then close it in some unrelated other place where it does not exist

        If UCase(strOwner) = strPBOwner Then
            nPBSize = -1
            frmProgressBar.Close()
            frmProgressBar = Nothing
            strPBOwner = ""
        End If
        ' The message is cleared even when the owner does not match.
        strPBInform = ""
    End Sub

#End Region

End Class

End Namespace
