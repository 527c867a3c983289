' Prepares the main form at startup and saves the session when it closes. On load it creates the
' Work folder, copies base data files when the working copies are missing, fills the time-zone
' combo from TimeZones.txt, and restores folders, flags and checkboxes from AIFP.ini through
' GetIniVar. It then loads the airport list, falling back to the master list, offers an upgrade
' for older saved versions, and reads Timezone.dat into a sorted list. Form_Closing writes the
' same keys back as CRLF-separated "Name=value" lines, which is exactly the format GetIniVar
' parses, unless the upgrade was declined.
Imports System.IO
Namespace AI_Flight_Planner
Partial Class FlightPlanner
    Inherits System.Windows.Forms.Form

    Friend WithEvents mnuAirports_Edit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirport_BulkUpdate As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator12 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAirports_GetAirports As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports_Subset As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirport_UseMaster As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAirports_SaveList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuAirports_SelList As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_Help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuHelp_About As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ColorDialog1 As System.Windows.Forms.ColorDialog
    Friend WithEvents mnuFile_ValidateFiles As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_FindFS9Files As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_AdjustFSXDays As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkFS9 As System.Windows.Forms.CheckBox
    Friend WithEvents chkFSX As System.Windows.Forms.CheckBox
    Friend WithEvents ToolStripSeparator17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAirports_IDNonStockAPs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mnuAircraft_FindACInTraffic As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuFile_SuppressWarnings As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Set when the user declines the airport-list upgrade during load. Form_Closing then skips
    ''' rewriting AIFP.ini, so "Last Version Run" is not replaced and the prompt appears again on
    ''' the next start.
    ''' </summary>
    Private bUpgradeCancelled As Boolean

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sIniVal As String
        Dim sIniContents As String
        Dim sLastVersion As String
        Dim i As Integer
        Dim iLine As Integer
        Dim sReader As StreamReader = Nothing
        Dim g As Graphics = Nothing
        Dim width As Integer

        ' These arrays are parallel, pairing each code with a label by index. They must stay the
        ' same length, because the fill loop below runs to UBound of the codes array and indexes
        ' both.
        Dim sFindFPList() As String = {"AC#", "Tail/Reg #", "Activity level", "Repeat period", "FP Type", "Dep. Time", "Arr. Time", "Altitude", "ATC Callsign", "Flight #", "Destination"}
        Dim iFindFPCodes() As Integer = {0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10}

        Me.Text = AIFP_TITLE 'This will change every version

        If Not My.Computer.FileSystem.DirectoryExists(Application.StartupPath & "\Work") Then
            My.Computer.FileSystem.CreateDirectory(Application.StartupPath & "\Work")
        End If
        ' Base files are copied only when the working copy is absent, so edits made to
        ' AirportList.dat or Timezone.dat survive later runs.
        If Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList.dat") Then
            My.Computer.FileSystem.CopyFile(Application.StartupPath & "\AirportList_Base.dat", Application.StartupPath & "\AirportList.dat")
        End If
        If Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\Timezone.dat") Then
            My.Computer.FileSystem.CopyFile(Application.StartupPath & "\Timezone_Base.dat", Application.StartupPath & "\Timezone.dat")
        End If
        Try
            sReader = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\TimeZones.txt")
            iLine = 1
            g = Me.CreateGraphics
            While Not sReader.EndOfStream
                ' Each line is expected as "hours,name". The hours become minutes through Val*60,
                ' so "5.5, India" gives 330 and "-3.5,x" gives -210. A line with no comma fails at
                ' s(1) and lands in the Catch.
                Dim s As String() = Split(sReader.ReadLine(), ",")
                cbTimeZone.Items.Add(New TimeZone(CInt(Val(s(0)) * 60), s(1).Trim))
                ' The drop-down is widened to the widest name measured in the combo's own font. It
                ' only ever grows, so the longest entry decides the final width.
                width = CInt(g.MeasureString(s(1).Trim, cbTimeZone.Font).Width)
                If width > cbTimeZone.DropDownWidth Then
                    cbTimeZone.DropDownWidth = width
                End If
                iLine += 1
            End While
        Catch ex As Exception
            ' iLine starts at 1 and is incremented only after a line is fully processed, so it
            ' names the line that failed. Entries added before the failure stay in the combo.
            MsgBox("Unable to read file ""TimeZones.txt"".  Error occured at line " & iLine & "." & vbCrLf & ex.Message)
        Finally
            If Not g Is Nothing Then
                g.Dispose()
            End If
            If Not sReader Is Nothing Then
                sReader.Close()
            End If
        End Try

        'Check for & read ini file
        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AIFP.ini") Then
            'Read ini file contents into a string
            sIniContents = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\AIFP.ini")
            sLastVersion = ""
            ' An absent or empty key defaults to using the master list. Any non-empty value other
            ' than exactly "True" means False.
            sIniVal = GetIniVar("Use Master Airport List", sIniContents)
            If sIniVal <> "" Then
                bUseMasterAirportList = sIniVal = "True"
            Else
                bUseMasterAirportList = True
            End If
            sIniVal = GetIniVar("Time Zone", sIniContents)
            If sIniVal <> "" Then
                ' FindString matches the first item whose text starts with the saved string,
                ' ignoring case. Failing that, the UTC entry is used, and if neither is found the
                ' selection is left unchanged.
                i = cbTimeZone.FindString(GetIniVar("Time Zone", sIniContents))
                If i = -1 Then
                    i = cbTimeZone.FindString(UTC_STRING)
                End If
            Else
                'TimeZone string is not in the INI file
                i = cbTimeZone.FindString(UTC_STRING)
            End If
            If i <> -1 Then
                cbTimeZone.SelectedIndex = i
            End If
            'Retrieve last version user ran for compatability checking later
            sLastVersion = GetIniVar("Last Version Run", sIniContents)
            sLastFPDir = GetIniVar("Last FP Dir", sIniContents)
            sCurrentFPFile = GetIniVar("Last FP File", sIniContents)
            sCurrentFPFile_TitleBar = GetIniVar("Last FP File - TitleBar", sIniContents)
            sLastFileLoaded = GetIniVar("Last File Loaded", sIniContents)
            sLastACDir = GetIniVar("Last AC Dir", sIniContents)
            sLastAIFolder = GetIniVar("Last AI Folder", sIniContents)
            sLastTfcFileDir = GetIniVar("Last Traffic Dir", sIniContents)
            sBaseFolder_FS9 = GetIniVar("FS9 Base Folder", sIniContents)
            sBaseFolder_FSX = GetIniVar("FSX Base Folder", sIniContents)
            sLastCompile_Dir = GetIniVar("Last Compile To Folder", sIniContents)
            ' Form_Closing stores Booleans as "True" or "False", so any other or missing value
            ' reads as unchecked.
            chkLocalTime.Checked = GetIniVar("Use Local Time", sIniContents) = "True"
            rbSumTime.Checked = GetIniVar("Use Summer Time", sIniContents) = "True"
            ' The standard-time radio is set as the complement so exactly one of the pair is on.
            rbStdTime.Checked = Not rbSumTime.Checked
            chkConsolidate.Checked = GetIniVar("Consolidate Weekly FPs", sIniContents) = "True"
            sLastCompile_FSVer = GetIniVar("Last Compile FS Version", sIniContents)
            sLastAirportEdit_FSVer = GetIniVar("Last Airport Edit FS Version", sIniContents)
            chkIATA.Checked = GetIniVar("Use IATA Codes", sIniContents) = "True"
            chkFS9.Checked = GetIniVar("Target-FS9", sIniContents) = "True"
            chkFSX.Checked = GetIniVar("Target-FSX", sIniContents) = "True"
            mnuAirports_IDNonStockAPs.Checked = GetIniVar("Identify Non-Stock APs", sIniContents) = "True"
        Else
            ' With no INI file, the current version is assumed so the airport upgrade prompt is
            ' skipped on a first run.
            sLastVersion = AIFP_THIS_VERSION
            i = cbTimeZone.FindString(UTC_STRING)
            If i <> -1 Then
                cbTimeZone.SelectedIndex = i
            End If
        End If

        mnuAirport_UseMaster.Checked = bUseMasterAirportList 'Must do this AFTER the INI file is loaded

        btnAPSelectAll.Enabled = False
        rbRefNo.Checked = True
        ListChanged_AC(-1)
        ListChanged_FP(-1)
        ListChanged_LG(-1)

        'Populate FindInFP list
        For i = 0 To UBound(iFindFPCodes)
            cbFindFP.Items.Add(New FindInFP(iFindFPCodes(i), sFindFPList(i)))
        Next i
        rbFindFP_EQ.Checked = True

        'Read in airport data to APList()
        If Not GetAirportList(bUseMasterAirportList) Then
            ' GetAirportList returns False on failure. A failed master list ends the form. A
            ' failed custom list switches to the master and retries once, closing if that also
            ' fails.
            If bUseMasterAirportList Then
                Me.Close()
                Exit Sub
            Else
                'Customized airport list missing; Revert to using the master
                bUseMasterAirportList = True
                If Not GetAirportList(bUseMasterAirportList) Then
                    Me.Close()
                    Exit Sub
                End If
            End If
        End If
        'If the user is upgrading from a version prior to 1.4, he'll need to add the IATA codes & additional replacement entries to his AirportList.  If he doesn't like what we've
        'selected, he can always edit the list manually later.
        If Val(sLastVersion) <= 1.39F Then
            If MsgBox("Your current ""AirportList.dat"" file is not compatible with this version of AI Flight Planner or requires updating to take advantage of the latest data.  ""AirportList.dat"" will now be updated to add IATA codes and additional FS9-only airport replacements.  Any airports you may have added will be preserved.  If you have a custom AirportList, it too will be updated.", MsgBoxStyle.OkCancel) = MsgBoxResult.Ok Then
                frmAdd_IATA_to_AirportList = New Add_IATA_to_AirportList
                ' The upgrade dialog gets a reference to this form. After it closes, the airport
                ' list is read again so the updated file is what the rest of the load uses.
                frmAdd_IATA_to_AirportList.myCaller = Me
                frmAdd_IATA_to_AirportList.ShowDialog()
                frmAdd_IATA_to_AirportList.Dispose()
                frmAdd_IATA_to_AirportList = Nothing
                GetAirportList(bUseMasterAirportList)
            Else
                ' The flag is set before Close so Form_Closing leaves AIFP.ini untouched. End then
                ' stops the application instead of returning into the rest of Load.
                bUpgradeCancelled = True
                Me.Close()
                End
            End If
        End If

        ' Built only after the last GetAirportList call, so the indices match the final airport
        ' data.
        MakeAPIndicesLists() 'Data only

        'Read in time zone data to listUTCOffsets()
        Try
            sReader = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\Timezone.dat")
            While Not sReader.EndOfStream
                ' Each line is kept as its raw text, then the whole list is sorted with
                ' AsciiCompare once reading is done.
                listUTCOffsets.Add(sReader.ReadLine)
            End While
            sReader.Close()
            listUTCOffsets.Sort(New AsciiCompare)
        Catch e4 As Exception
            MsgBox("Unable to load file ""Timezone.dat"". " & iLine & "." & vbCrLf & e4.Message)
        Finally
            If Not sReader Is Nothing Then
                sReader.Close()
                sReader.Dispose()
            End If
        End Try
    End Sub

    Private Function GetIniVar(ByVal sVar As String, ByRef sIniFile As String) As String
        Dim i As Integer
        ' A CRLF is prepended so a key on the first line matches too. Searching for CRLF plus the
        ' name anchors the match to a line start. The two added characters make the found index
        ' equal the name's start in the unpadded text. For "A=1" CRLF "Time Zone=UTC", the search
        ' for Time Zone returns 5, which is where the name begins in the original.
        i = (vbCrLf & sIniFile).IndexOf(vbCrLf & sVar)
        If i >= 0 Then
            'We found the variable & its value.  Move the pointer and return the value of the variable.
            i = i + sVar.Length + 1
            ' Appending CRLF guarantees a terminator, so a value on the last line is read to the
            ' end of the text. The match is a prefix match, and the first line starting with the
            ' name wins. "Last FP File" is written before "Last FP File - TitleBar", so the
            ' shorter key is found first.
            Return sIniFile.Substring(i, (sIniFile & vbCrLf).Substring(i).IndexOf(vbCrLf))
        End If
        Return ""
    End Function

    Private Sub Form_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Dim sCurrentTimeZone As String

        ' A declined upgrade must not save settings, or the next run would skip the upgrade check.
        If bUpgradeCancelled Then
            Return
        End If
        'Session variables
        If cbTimeZone.SelectedIndex <> -1 Then
            ' The item's display text is saved, and Form1_Load matches it back with FindString. An
            ' empty string is saved when nothing is selected, which makes the next load fall back
            ' to UTC.
            sCurrentTimeZone = cbTimeZone.SelectedItem.ToString
        Else
            'No timezone selected
            sCurrentTimeZone = ""
        End If
        ' The whole file is overwritten, not appended to, on every close. Booleans concatenate as
        ' "True" or "False", matching what Form1_Load compares against. "Last Version Run" is
        ' always written as 1.5.
        My.Computer.FileSystem.WriteAllText(Application.StartupPath & "\AIFP.ini", "FS9 Base Folder=" & sBaseFolder_FS9 & vbCrLf & _
                                            "FSX Base Folder=" & sBaseFolder_FSX & vbCrLf & _
                                            "Identify Non-Stock APs=" & mnuAirports_IDNonStockAPs.Checked & vbCrLf & _
                                            "Last AC Dir=" & sLastACDir & vbCrLf & _
                                            "Last AI Folder=" & sLastAIFolder & vbCrLf & _
                                            "Last Airport Edit FS Version=" & sLastAirportEdit_FSVer & vbCrLf & _
                                            "Last Compile FS Version=" & sLastCompile_FSVer & vbCrLf & _
                                            "Last Compile To Folder=" & sLastCompile_Dir & vbCrLf & _
                                            "Last File Loaded=" & sLastFileLoaded & vbCrLf & _
                                            "Last FP Dir=" & sLastFPDir & vbCrLf & _
                                            "Last FP File=" & sCurrentFPFile & vbCrLf & _
                                            "Last FP File - TitleBar=" & sCurrentFPFile_TitleBar & vbCrLf & _
                                            "Last Traffic Dir=" & sLastTfcFileDir & vbCrLf & _
                                            "Last Version Run=1.5" & vbCrLf & _
                                            "Target-FS9=" & chkFS9.Checked & vbCrLf & _
                                            "Target-FSX=" & chkFSX.Checked & vbCrLf & _
                                            "Time Zone=" & sCurrentTimeZone & vbCrLf & _
                                            "Use Local Time=" & chkLocalTime.Checked & vbCrLf & _
                                            "Use Summer Time=" & rbSumTime.Checked & vbCrLf & _
                                            "Use IATA Codes=" & chkIATA.Checked & vbCrLf & _
                                            "Use Master Airport List=" & bUseMasterAirportList, False)
        ' Closes the progress form only if a reference to one is still held.
        If Not frmProgressBar_1 Is Nothing Then
            frmProgressBar_1.Close()
        End If
    End Sub

End Class
End Namespace
