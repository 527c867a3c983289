Namespace WindowsApplication1
Public Class CollectAirports
    ' This form aquires information on Microsoft Flight Simulator airports.
    ' It reads the stock airport files and, if any selected, add-on aiports.
    ' When complete, the user can save an airport list for the FlightPlanner
    ' form to use.

    Public myCaller As FlightPlanner
    Public strAddons As String = ""

    ' Constants for ALAirportData containing key airport data from bglAnalyze.xml

#Region "Constants"

    Private Const AP_ICAO = 9
    Private Const AP_NAME = 3
    Private Const AP_CITY = 2
    Private Const AP_REGION = 1
    Private Const AP_COUNTRY = 0
    Private Const AP_LAT = 4
    Private Const AP_LON = 5
    Private Const AP_ALT = 6
    Private Const AP_FLAG_9 = 7
    Private Const AP_FLAG_X = 8
    Private Const AP_SIZE = 10

    ' Constants for temporary array variable

    Private Const BASE_ICAO = 0
    Private Const BASE_NAME = 4
    Private Const BASE_CITY = 3
    Private Const BASE_REGION = 2
    Private Const BASE_COUNTRY = 1
    Private Const BASE_LAT = 5
    Private Const BASE_LON = 6
    Private Const BASE_ALT = 7
    Private Const BASE_FLAG = 8
    Private Const BASE_SIZE = 9
#End Region

#Region "Internal variables"
    Private frmChooseAddonFolders As ChooseAddonFolders
    Private strAddons_FS9 As String = ""
    Private strAddons_FSX As String = ""
    Private bglAnalyze As New Process
    ''' <summary>
    ''' During an add-on scan this holds one version's lines at a time, first FS9 then FSX.
    ''' </summary>
    Private nAirportCount As Integer
    Private alAirportData As New ArrayList
    Private strProgressMsg As String
    Private fScanningFS9 As Boolean

    Private Declare Function GetInputState Lib "user32" () As Integer
#End Region

#Region "Form handlers"

#Region "Form load"
    Private Sub GetAirports_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Read MSFS path from registry

        tbFolder_FS9.Text = GetRegItem("9.0", "EXE Path", True)
        If tbFolder_FS9.Text = "" Then
            tbFolder_FS9.Text = myCaller.strBaseFolder_FS9
        End If
        If tbFolder_FS9.Text <> "" Then GotPath_FS9()

        tbFolder_FSX.Text = GetRegItem("10.0", "SetupPath", True)
        If tbFolder_FSX.Text = "" Then
            tbFolder_FSX.Text = myCaller.strBaseFolder_FSX
        End If
        If tbFolder_FSX.Text <> "" Then GotPath_FSX()

        EnableButtons()
    End Sub
#End Region

    '--- Get folder names and location

#Region "Retrieve MSFS folder"
    Private Function GetRegItem(ByVal strKey As String, ByVal strItem As String, ByVal fStrip As Boolean) As String

        Dim regKey As Microsoft.Win32.RegistryKey
        Dim strReg As String = Nothing
        Dim strWow6432Node As String = ""
        Dim strFullKey As String

        ' This tries at most twice: the plain path, then once under Wow6432Node. Each try checks
        ' LocalMachine before CurrentUser.
        Do
            ' Set up registry access

            strFullKey = "Software\" & strWow6432Node & "Microsoft\Microsoft Games\flight simulator\" & strKey

            ' Get registry key and, if not obtained, try with the other of LocalMachine and CurrentUser.

            regKey = My.Computer.Registry.LocalMachine.OpenSubKey(strFullKey)
            If regKey Is Nothing Then
                regKey = My.Computer.Registry.CurrentUser.OpenSubKey(strFullKey)
            End If
            If Not (regKey Is Nothing) Then
                If strItem <> "" Then
                    ' Registry key and value has been obtained. Strip a trailing backslash.

                    strReg = regKey.GetValue(strItem)
                    If Not (strReg Is Nothing) Then
                        ' Only one trailing backslash is removed: "C:\FS9\" becomes "C:\FS9".
                        If fStrip And strReg.EndsWith("\") Then
                            strReg = Mid(strReg, 1, Len(strReg) - 1)
                        End If
                    End If
                Else
                    ' When no value name is given, "FOUND" reports only that the key exists.
                    strReg = "FOUND"
                End If
                regKey.Close()
            End If

            ' Try again under Wow6432Node, but only once

            If Not (strReg Is Nothing) Or strWow6432Node <> "" Then Exit Do
            strWow6432Node = "Wow6432Node\"
        Loop

        ' Nothing for you, really...

        If strReg Is Nothing Then strReg = ""
        Return strReg

    End Function
#End Region

    Public Function ChooseFolder(ByVal strPath As String) As String
        ' Browse for a folder that contains the folders for where FS9.exe and FSX.exe are located

        Dim dlg As New FolderBrowserDialog

        dlg.SelectedPath = strPath
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return dlg.SelectedPath
        End If
        Return ""
    End Function


#Region "Handle Select button presses"
    Private Sub btnFindFolder_FS9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect_FS9.Click
        ' Find FS9 root folder. If properly selected, set files as found and tell the Flight Planner form

        Dim strPath As String = ChooseFolder(tbFolder_FS9.Text)

        If strPath <> "" Then
            tbFolder_FS9.Text = strPath
            If Not My.Computer.FileSystem.FileExists(strPath & "\FS9.exe") Then
                MsgBox("The selected folder does not contain FS9.  Please try again")
            Else
                myCaller.strBaseFolder_FS9 = tbFolder_FS9.Text
                GotPath_FS9()
            End If
        End If
    End Sub

    Private Sub btnFind_FSX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect_FSX.Click
        ' Find FSX root folder. If properly selected, set files as found and tell the Flight Planner form

        Dim strPath As String = ChooseFolder(tbFolder_FSX.Text)

        If strPath <> "" Then
            tbFolder_FSX.Text = strPath
            If Not My.Computer.FileSystem.FileExists(strPath & "\FSX.exe") Then
                MsgBox("The selected folder does not contain FSX.  Please try again")
            Else
                myCaller.strBaseFolder_FSX = tbFolder_FSX.Text
                GotPath_FSX()
            End If
        End If

    End Sub

#End Region

    Private Sub GotPath_FS9()
        chkFS9.Checked = True
    End Sub

    Private Sub GotPath_FSX()
        chkFSX.Checked = True
    End Sub

    Private Sub EnableButtons()
        ' (De)activate buttons or checkboxes depending on inter-relationships

        chkFS9.Enabled = tbFolder_FS9.Text <> ""
        chkAddons_FS9.Enabled = tbFolder_FS9.Text <> ""
        chkFSX.Enabled = tbFolder_FSX.Text <> ""
        chkAddons_FSX.Enabled = tbFolder_FSX.Text <> ""
        ' Update from Add-On matters only when an add-on box is checked with a non-empty folder
        ' list.
        chkUpdate.Enabled = (chkAddons_FS9.Checked And strAddons_FS9 <> "") Or _
                            (chkAddons_FSX.Checked And strAddons_FSX <> "")
        Dim strData As String
        If lbAirportList.Items.Count > 0 Then
            strData = lbAirportList.Items(0).ToString
        Else
            strData = ""
        End If

        ' Only data lines contain "|". The blank placeholder and status messages do not, so Save
        ' stays off until a list is built.
        btnSave.Enabled = InStr(strData, "|") <> 0
    End Sub

    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        ' Start working on the necessary airport files.
        ' Four cases: Original/stock aiports for FS9/FSX and add-ons for FS9/FSX

        Dim fFileExists As Boolean
        Dim fError As Boolean
        Dim srFS9 As IO.StreamReader = Nothing
        Dim swBuild As IO.StreamWriter = Nothing
        Dim intIndex As Integer

        ' Initialize everything and disable the Go button while thinking about the problem

        myCaller.fAbort = False
        btnGo.Enabled = False
        tbCount.Text = ""
        tbCountry.Text = ""

        ' Run the "engine"

        bglAnalyze.StartInfo.WorkingDirectory = Application.StartupPath & "\Work"
        bglAnalyze.StartInfo.UseShellExecute = False
        bglAnalyze.StartInfo.ErrorDialog = True
        bglAnalyze.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        bglAnalyze.StartInfo.CreateNoWindow = True
        ' Each run starts with the FSX analyser; GetAirports switches to the FS9 one when told to.
        bglAnalyze.StartInfo.FileName = Application.StartupPath & "\bglAnalyzeX.exe"

        fError = False
        lbAirportList.Items.Clear()
        lbAirportList.Sorted = False
        ' A first item without "|" keeps Save disabled until the built list replaces it.
        lbAirportList.Items.Add("")

        ' Ready to count stuff:
        '       Each airports found
        '       Each country found

        alAirportData.Clear()
        nAirportCount = 0

        ' First, collect FS9 airport(s)

        fScanningFS9 = True
        EnableButtons()

        If chkFS9.Checked Then

            ' Get original airport data. This may already exist, in which case the file is read,
            ' otherwise the MSFSPath folder is scanned.

            fFileExists = My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList_Stock_FS9.dat")
            If fFileExists Then
                Dim intAns As Integer = MsgBox("FS9 stock airport list already exists.  Us it?", MsgBoxStyle.YesNoCancel)
                ' Yes reuses the cache, No rescans, and Cancel aborts the whole run.
                myCaller.fAbort = intAns = MsgBoxResult.Cancel
                fFileExists = intAns = MsgBoxResult.Yes
            End If
            If Not myCaller.fAbort Then
                If Not fFileExists Then
                    myCaller.NewProgressBar(25000, "Scanning FS9 stock airports", "GetAirports")
                    fError = Not GetFS9StockAirports()

                    If Not myCaller.fAbort Then
                        ' Sort original data and save intermediate dat file

                        alAirportData.Sort()
                        swBuild = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\AirportList_Stock_FS9.dat", False)
                        For intIndex = 0 To alAirportData.Count - 1
                            swBuild.WriteLine(alAirportData(intIndex).ToString)
                        Next intIndex
                        swBuild.WriteLine(vbCrLf)
                        swBuild.Close()
                    End If
                Else
                    ' Original airport database already exists so just read it.

                    srFS9 = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\AirportList_Stock_FS9.dat")
                    Do While Not srFS9.EndOfStream
                        alAirportData.Add(srFS9.ReadLine)
                    Loop
                    srFS9.Close()
                End If
                ' Updates are applied after the stock cache is saved, so the cache stays pure
                ' stock data and updates are re-applied on every run. They come before add-ons, so
                ' add-ons merge on top of them.
                If Not fError And Not myCaller.fAbort Then fError = Not AddUpdates("FS9")
            End If
        End If

        ' Now look for any FS9 add-on airports
        '
        If Not (fError Or myCaller.fAbort) And chkAddons_FS9.Checked Then
            fError = Not GetAddonAirports("FS9")
        End If

        If Not myCaller.fAbort Then
            ' Runway info is missing, so if all airports have no runways, these would not be
            ' included in the final AirportList.dat file, and thus never be acessible.  Therefore,
            ' if there are no entries, add a "dummy" one so the dat file is built properly.

            If alAirportData.Count = 0 Then alAirportData.Add("||||||||")
            ' Sort original data and save intermediate dat file

            alAirportData.Sort()
            ' This is written even when FS9 is not selected, because MakeAirportList opens both
            ' intermediate files.
            swBuild = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\Work\AirportList_FS9.dat", False)
            For intIndex = 0 To alAirportData.Count - 1
                swBuild.WriteLine(alAirportData(intIndex).ToString)
            Next intIndex
            swBuild.WriteLine("|" & vbCrLf)
            swBuild.Close()
        End If

        ' Now do FSX data, if selected

        alAirportData.Clear()
        nAirportCount = 0
        fScanningFS9 = False
        If chkFSX.Checked And Not myCaller.fAbort Then


            ' If not already fetched, warp up the pipe dream of getting original airport data.
            ' This may already exist, in which case the file is read, otherwise the MSFSPathX
            ' folder is scanned.

            fFileExists = My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList_Stock_FSX.dat")
            If fFileExists Then
                Dim intAns As Integer = MsgBox("FSX stock airport list already exists.  Us it?", MsgBoxStyle.YesNoCancel)
                myCaller.fAbort = intAns = MsgBoxResult.Cancel
                fFileExists = intAns = MsgBoxResult.Yes
            End If
            If Not myCaller.fAbort Then
                If Not fFileExists Then
                    fError = Not GetFSXStockAirports()

                    If Not myCaller.fAbort Then
                        ' Sort original data and save intermediate dat file

                        alAirportData.Sort()
                        swBuild = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\AirportList_Stock_FSX.dat", False)
                        For intIndex = 0 To alAirportData.Count - 1
                            swBuild.WriteLine(alAirportData(intIndex).ToString)
                        Next intIndex
                        swBuild.Close()
                    End If
                Else
                    ' Original airport database already exists so just read it.

                    srFS9 = My.Computer.FileSystem.OpenTextFileReader(Application.StartupPath & "\AirportList_Stock_FSX.dat")
                    Do While Not srFS9.EndOfStream
                        alAirportData.Add(srFS9.ReadLine)
                    Loop
                    srFS9.Close()
                End If
                If Not fError And Not myCaller.fAbort Then fError = Not AddUpdates("FSX")
            End If
        End If

        ' Now look for any FSX add-on airports
        '
        If Not (fError Or myCaller.fAbort) And chkAddons_FSX.Checked Then
            fError = Not GetAddonAirports("FSX")
        End If

        ' Now that everything is collected, build the airport list

        If Not myCaller.fAbort Then
            myCaller.NewProgressBar(25500, "Formatting data for ""AirportList.dat""", "GetAirports")

            ' Runway info is missing, so if all airports have no runways, these would not be
            ' included in the final AirportList.dat file, and thus never be acessible.  Therefore,
            ' if there are no entries, add a "dummy" one so the dat file is built properly.

            If alAirportData.Count = 0 Then alAirportData.Add("||||||||")
            ' Sort original data and save intermediate dat file

            alAirportData.Sort()
            swBuild = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\Work\AirportList_FSX.dat", False)
            For intIndex = 0 To alAirportData.Count - 1
                swBuild.WriteLine(alAirportData(intIndex).ToString)
            Next intIndex
            swBuild.WriteLine("|" & vbCrLf)
            swBuild.Close()

            If Not fError Then
                ' Having read the latest "catch", assemble them into an airport list,
                ' indicating their source (Orig, ADD-On, ADD-On dup)

                lbAirportList.Items.Add("Formatting data for ""AirportList.dat""")
                lbAirportList.Update()
                ' BeginUpdate stops repainting, so the message painted by Update stays visible
                ' while the list is cleared and rebuilt.
                lbAirportList.BeginUpdate()
                lbAirportList.Items.Clear()
                MakeAirportList()

                ' Done reading all data

                myCaller.UpdateProgressBar(0, "Sorting ""AirportList.dat"" data.")
                Application.DoEvents()
                ' Sorting once after the fill is cheaper than keeping the list sorted during
                ' thousands of adds.
                lbAirportList.Sorted = True
                lbAirportList.EndUpdate()
                EnableButtons()
            End If
        Else
            tbCount.Text = ""
            tbCountry.Text = ""
        End If

        ' Clean up, at possible risk

        strAddons_FS9 = ""
        ' Clearing the stored folders means the next check of an add-on box no longer offers
        ' reuse. Unchecking fires the shared handler, which then only refreshes buttons.
        chkAddons_FS9.Checked = False

        strAddons_FSX = ""
        chkAddons_FSX.Checked = False

        Dim strFile As String = Application.StartupPath & "\Work\bglAnalyze.xml"
        If My.Computer.FileSystem.FileExists(strFile) Then
            My.Computer.FileSystem.DeleteFile(strFile)
        End If
        strFile = Application.StartupPath & "\Work\AirportList_FS9.dat"
        If My.Computer.FileSystem.FileExists(strFile) Then
            My.Computer.FileSystem.DeleteFile(strFile)
        End If
        strFile = Application.StartupPath & "\Work\AirportList_FSX.dat"
        If My.Computer.FileSystem.FileExists(strFile) Then
            My.Computer.FileSystem.DeleteFile(strFile)
        End If
        intIndex = 0
        Do
            ' "###00" gives at least two digits: 0 gives "00", 7 gives "07", 123 gives "123".
            ' Deletion stops at the first missing number.
            strFile = Application.StartupPath & "\Work\bglAnalyze_" & Format(intIndex, "###00") & ".mdl"
            If Not My.Computer.FileSystem.FileExists(strFile) Then Exit Do
            My.Computer.FileSystem.DeleteFile(strFile)
            intIndex += 1
        Loop

        btnGo.Enabled = True
        myCaller.CloseProgressBar("GetAirports")
        Beep()
    End Sub

    Private Function GetFS9StockAirports()
        ' Find all FS9 stock airports

        ' Show progress bar
        myCaller.NewProgressBar(24500, "Scanning FSX stock airports", "GetAirports")

        ' For each folder in the FS9 Scenery folder that resembles an airport folder, extract the airport data

        Dim strFolderx As String = tbFolder_FS9.Text & "\Scenery"
        If My.Computer.FileSystem.DirectoryExists(strFolderx) Then
            For Each strDir In My.Computer.FileSystem.GetDirectories(strFolderx)
                If myCaller.fAbort Then Exit For
                If InStr("\AFRI\ASIA\AUST\EURE\EURW\NAMC\NAME\NAMW\OCEN\SAME\", UCase(Mid(strDir, InStrRev("\" & strDir, "\") - 1))) <> 0 Then
                    GetAirports(strDir, "AP*.bgl", False, True)
                End If
            Next strDir
            Return True
        End If
        MsgBox("Cannot find FS9 Scenery folder")
        Return False
    End Function

    Private Function GetFSXStockAirports()
        ' Find all stock airports by scanning the Scenery folder
        ' which folder should be the only folder below the game folder

        ' Show progress bar
        myCaller.NewProgressBar(24500, "Scanning FSX stock airports", "GetAirports")

        ' For each folder in the FSX Scenery folder that resembles an airport folder, extract the airport data

        Dim strFolderx As String = tbFolder_FSX.Text & "\Scenery"
        If My.Computer.FileSystem.DirectoryExists(strFolderx) Then
            For Each strDir In My.Computer.FileSystem.GetDirectories(strFolderx)
                If myCaller.fAbort Then Exit For
                ' Prefixing "\" makes InStrRev land one past the last separator in strDir, so Mid
                ' returns the last folder name. "C:\FSX\Scenery\0101" gives "0101", which is
                ' numeric and scanned.
                If IsNumeric(Mid(strDir, InStrRev("\" & strDir, "\"))) Then
                    GetAirports(strDir, "APX*.bgl", False, True)
                End If
            Next strDir
            Return True
        End If
        MsgBox("Cannot fine FS9 Scenery folder")
        Return False
    End Function

    Private Function AddUpdates(ByVal strVer As String) As Boolean
        ' Take previously categorized updates and reapply them
        ' using the new airport and runway data

        Dim fOK As Object = True
        Dim strFile As Object = Application.StartupPath & "\AirportList-Updates.dat"

        If My.Computer.FileSystem.FileExists(strFile) Then
            myCaller.NewProgressBar(CInt(My.Computer.FileSystem.GetFileInfo(strFile).Length), "Re-implementing user updates", "GetAirports")
            ' The upper bound is AP_SIZE - 2 = 8, so there are 9 fields, the intermediate layout.
            ' Each update line is in AirportList.dat layout (AP_ constants, ICAO last) and is
            ' turned back into BASE_ layout (ICAO first), keeping only the flag of the version
            ' being built. For example, "C|R|T|N|lat|lon|alt|*|+|ABCD" becomes
            ' "ABCD|C|R|T|N|lat|lon|alt|*" for FS9 and ends in "+" for FSX.
            Dim arCombined(AP_SIZE - 2) As String
            Dim alUpdates As New ArrayList
            Dim srData As IO.StreamReader = My.Computer.FileSystem.OpenTextFileReader(strFile)
            Try
                While Not srData.EndOfStream
                    Application.DoEvents()
                    If myCaller.fAbort Then Exit While
                    Dim strData As String = srData.ReadLine
                    myCaller.IncProgressBar(Len(strData))

                    '       ------------ AIRPORT DATA ---------------
                    ' Accumulate updates to airport/runway data

                    Dim ar As String() = Split(strData, "|")

                    ' If no longer in any airport/runway data, drop the update, otherwise
                    ' replace with latest
                    arCombined(0) = ar(9)
                    arCombined(1) = ar(0)
                    arCombined(2) = ar(1)
                    arCombined(3) = ar(2)
                    arCombined(4) = ar(3)
                    arCombined(5) = ar(4)
                    arCombined(6) = ar(5)
                    arCombined(7) = ar(6)
                    If strVer = "FS9" Then
                        arCombined(8) = ar(7)
                    Else
                        arCombined(8) = ar(8)
                    End If
                    strData = Join(arCombined, "|")

                    ' ArrayList.BinarySearch returns the complement of the insertion point when
                    ' the key is absent. Stored lines carry "|" after the ICAO, so the bare ICAO
                    ' comes back negative, and negating and subtracting one gives the index of the
                    ' first line at or after it. For example, insertion point 3 comes back as -4,
                    ' and -(-4) - 1 = 3. alAirportData must already be sorted by ICAO for this to
                    ' hold.
                    Dim nEle As Integer = -alAirportData.BinarySearch(ar(9)) - 1
                    If nEle <> alAirportData.Count Then
                        ' The candidate is the same airport only if it starts with the ICAO
                        ' followed by "|". Without the "|", "ABC" would match a line for "ABCD".
                        If alAirportData(nEle).startswith(ar(9) & "|") Then
                            alAirportData(nEle) = strData
                        Else
                            alAirportData.Insert(nEle, strData)
                        End If
                    Else
                        alAirportData.Insert(nEle, strData)
                    End If
                    Application.DoEvents()
                    If myCaller.fAbort Then Exit While
                End While
            Catch ex As Exception
                ' A line with fewer than ten fields raises an exception here. That stops the
                ' remaining updates, but lines already applied stay in alAirportData, and the
                ' function returns False.
                MsgBox("Unable to apply previous user updates." & vbCrLf & ex.Message)
                fOK = False
            Finally
                srData.Close()
            End Try
        End If
        Return fOK
    End Function

    Private Function GetAddonAirports(ByVal strVer As String)
        ' Read add-on airports
        Dim arFolders As String()
        If strVer = "FS9" Then
            ' Folders of the latest run
            arFolders = Split(strAddons_FS9, ",")
        Else
            ' Folders of the latest run
            arFolders = Split(strAddons_FSX, ",")
        End If

        Dim csList As New ObjectModel.Collection(Of String)
        myCaller.NewProgressBar(arFolders.GetUpperBound(0) + 1, "Identifying " & strVer & " scenery folders", "GetAirports")
        Application.DoEvents()
        For Each strDir As String In arFolders
            ExpandDir(strDir, csList)
            myCaller.IncProgressBar(1)
            If myCaller.fAbort Then Exit For
        Next strDir


        ' Now process all of the desired folders

        myCaller.NewProgressBar(csList.Count, "Scanning " & strVer & " add-on airports", "GetAirports")
        For Each strFolder As String In csList
            If myCaller.fAbort Then Exit For
            GetAirports(strFolder, "*.bgl", True, chkUpdate.Checked)
            myCaller.IncProgressBar(1)
            If myCaller.fAbort Then Exit For
        Next strFolder
        Return True
    End Function

    Private Sub ExpandDir(ByVal strDir As String, ByRef list As ObjectModel.Collection(Of String))
        ' Create an add-on folder list recursively
        ' Find all Scenery folders and work downwards

        Dim fAdd As Boolean
        Dim csDirs As ObjectModel.ReadOnlyCollection(Of String)
        Dim strFolder As String
        Dim strDirDown As String

        If strDir <> "" Then
            csDirs = My.Computer.FileSystem.GetDirectories(strDir)
            strDir = UCase(strDir)
            If csDirs.Count > 0 Then
                For Each strFolder In My.Computer.FileSystem.GetDirectories(strDir)
                    strDirDown = UCase(Mid(strFolder, InStrRev(strFolder, "\") + 1))

                    ' Decide whether to skip the folder instead of moving downwards
                    fAdd = Len(strDir) = 2
                    ' A two-character path such as "D:" is treated as a drive root, where only the
                    ' recycle and system folders are skipped.
                    If fAdd Then
                        ' If at the root, don't go below these folders
                        fAdd = strDirDown = "RECYCLER" Or strDirDown = "SYSTEM VOLUME INFORMATION"
                    Else
                        ' Check if the scenery folder is FSX's.  If so, skip
                        ' numeric folders since they contain stock airports

                        fAdd = strDir = UCase(tbFolder_FSX.Text) & "\SCENERY"
                        ' fAdd means skip. Below the FSX Scenery folder numeric folders are
                        ' skipped, and below the FS9 one the region folders are skipped.
                        If fAdd Then
                            fAdd = IsNumeric(strDirDown)
                        Else
                            ' Check if the scenery folder is FS9's.  Skip its region
                            ' folders since they only contain stock airports.

                            fAdd = strDir = UCase(tbFolder_FS9.Text) & "\SCENERY"
                            If fAdd Then fAdd = InStr("\AFRI\ASIA\AUST\EURE\EURW\NAMC\NAME\NAMW\OCEN\SAME\", strDirDown) <> 0
                        End If
                    End If

                    If Not fAdd Then
                        ' See if a "Scenery" folder below this one
                        ExpandDir(strFolder, list)
                    End If
                Next strFolder
            Else
                ' At the lowest level so see if it is a Scenery folder
                If UCase(Mid(strDir, InStrRev(strDir, "\") + 1)) = "SCENERY" Then list.Add(strDir)
            End If
        End If
    End Sub

    Private Function GetAirports(ByVal strFolder As String, ByVal strWildCards As String, ByVal fAddOn As Boolean, ByVal fUpdate As Boolean) As Boolean
        ' Read the latest airport information via bglAnalyze
        ' and place it into the airport data

        Dim fOK As Boolean = True
        ' Intermediate lines have 9 fields with the ICAO first, so sorting alAirportData sorts by
        ' ICAO. BinarySearch and the merge in MakeAirportList rely on that order.
        Dim arCombined(BASE_SIZE - 1) As String
        Dim strProgress As String = ""

        ' Recurse all subs of folder

        For Each strFile As String In My.Computer.FileSystem.GetFiles(strFolder, FileIO.SearchOption.SearchAllSubDirectories, strWildCards)
            Dim lCount As Long = 0
            Dim nStart As Long = 0
            Dim nEnd As Long = InStrRev("\" & strFile, "\")
            Dim nStart1 As Long = InStrRev("\" & Mid(strFile, 1, nEnd - 2), "\")
            ' This keeps only files whose immediate parent folder is named Scenery, even though
            ' the search recurses. For "C:\A\Scenery\AP1.bgl", nEnd = 14 and nStart1 = 6, so
            ' Mid(strFile, 6, 7) = "Scenery".
            If UCase(Mid(strFile, nStart1, nEnd - nStart1 - 1)) = "SCENERY" Then
                ' Each file gets at most two runs, lCount 0 and 1. A wrong-version message
                ' switches the analyser and retries. A run that yields data, or that fails after
                ' exiting, sets lCount to 2 to leave.
                Do While lCount <= 1
                    Application.DoEvents()
                    If myCaller.fAbort Then Exit Do

                    ' Read latest file via bglAnalyze
                    bglAnalyze.StartInfo.Arguments = """" & strFile & """ """ & Application.StartupPath & "\Work\bglAnalyze.xml"""
                    bglAnalyze.StartInfo.RedirectStandardOutput = True
                    bglAnalyze.StartInfo.RedirectStandardError = True
                    bglAnalyze.Start()
                    Dim strOutput As String = bglAnalyze.StandardOutput.ReadToEnd
                    Dim strError As String = bglAnalyze.StandardError.ReadToEnd
                    ' These literal texts must match the analyser's output exactly, or no switch
                    ' or data is detected.
                    Dim gotLoc As Boolean = InStr(strOutput, "File contains airport data") <> 0

                    ' See if it's an FS9 airport or FSX airport and configure properly
                    Dim fBadFS9 As Boolean = InStr(strOutput, "Error: this program can only diassemble FS X airport files") <> 0
                    Dim fBadFSX As Boolean = InStr(strOutput, "Error: this file contains FS X specific code") <> 0
                    bglAnalyze.WaitForExit(2000)
                    If fBadFS9 Then
                        ' FileName is on the shared Process, so the switched analyser stays in use
                        ' for later files until another mismatch message switches it back.
                        bglAnalyze.StartInfo.FileName = Application.StartupPath & "\bglAnalyze9.exe"
                        lCount += 1

                    ElseIf fBadFSX Then
                        bglAnalyze.StartInfo.FileName = Application.StartupPath & "\bglAnalyzeX.exe"
                        lCount += 1

                    ElseIf gotLoc Then

                        lCount = 0

                        Dim strAllData As String = My.Computer.FileSystem.ReadAllText(Application.StartupPath & "\Work\bglAnalyze.xml") & vbCrLf
                        nStart = 1
                        Do
                            nEnd = InStr(Mid(strAllData, nStart), "<Airport", CompareMethod.Binary)
                            If nEnd = 0 Then Exit Do
                            nStart = nStart + (nEnd - 1)
                            nEnd = InStr(Mid(strAllData, nStart), ">", CompareMethod.Binary)
                            If nEnd = 0 Then Exit Do
                            ' Splitting the tag on quotes puts attribute values at odd indices: 1
                            ' is the ICAO, 5 country, 7 region, 9 city, 11 name, 13/15/17
                            ' lat/lon/alt. These positions depend on the analyser writing
                            ' attributes in this order.
                            Dim arData() As String = Split(Mid(strAllData, nStart, nEnd - 1), """")

                            ' Build the combined array values

                            arCombined(BASE_COUNTRY) = arData(5)
                            If arCombined(BASE_COUNTRY) <> "" Then
                                ' While scanning for FS9 data, if country starts with "St." expand to "Saint"
                                If fScanningFS9 Then
                                    ' Mid(..., 4) keeps the text after "St.", so "St. Name"
                                    ' becomes "Saint Name".
                                    If arCombined(BASE_COUNTRY).StartsWith("St.") Then
                                        arCombined(BASE_COUNTRY) = "Saint" & Mid(arData(5), 4)
                                    End If

                                    ' FSX has this Wierdness...

                                    If arCombined(BASE_COUNTRY) = "Netherlands, The" Then
                                        arCombined(BASE_COUNTRY) = "Netherlands"
                                    End If
                                End If
                            Else
                                ' Empty items become "-", which the add-on merge below reads as
                                ' "no value supplied".
                                arCombined(BASE_COUNTRY) = "-"
                            End If

                            If arData(7) <> "" Then
                                arCombined(BASE_REGION) = arData(7)
                            Else
                                arCombined(BASE_REGION) = "-"
                            End If

                            If arData(9) <> "" Then
                                arCombined(BASE_CITY) = arData(9)
                            Else
                                arCombined(BASE_CITY) = "-"
                            End If

                            If arData(11) <> "" Then
                                arCombined(BASE_NAME) = arData(11)
                            Else
                                arCombined(BASE_NAME) = "-"
                            End If

                            arCombined(BASE_ICAO) = arData(1)
                            arCombined(BASE_LAT) = arData(13)
                            arCombined(BASE_LON) = arData(15)
                            arCombined(BASE_ALT) = arData(17)
                            ' arCombined is reused for every record and file, so the flag is reset
                            ' each time.
                            arCombined(BASE_FLAG) = ""

                            If fAddOn Then
                                ' This is the same insertion-point lookup as in AddUpdates. New
                                ' add-ons are inserted at nEle rather than appended so that the
                                ' list stays sorted for the next lookup.
                                Dim nEle As Integer = -alAirportData.BinarySearch(arData(1)) - 1
                                If nEle <> alAirportData.Count Then
                                    ' An existing airport changes only when fUpdate is set.
                                    ' Otherwise the add-on record is ignored, though it is still
                                    ' counted.
                                    If alAirportData(nEle).startswith(arData(1) & "|") Then
                                        ' Existing airport. If updating, merge the add-on data
                                        ' into the existing entry.

                                        If fUpdate Then
                                            Dim arOld As String() = Split(alAirportData(nEle), "|")
                                            ' Where the add-on leaves an item blank, keep the
                                            ' existing value.
                                            If arCombined(1) = "-" Then arCombined(1) = arOld(1)
                                            If arCombined(2) = "-" Then arCombined(2) = arOld(2)
                                            If arCombined(3) = "-" Then arCombined(3) = arOld(3)
                                            If arCombined(4) = "-" Then arCombined(4) = arOld(4)
                                            ' Keeping the old flag means an updated stock airport
                                            ' keeps "*" rather than becoming "+".
                                            arCombined(8) = arOld(8)
                                            alAirportData(nEle) = Join(arCombined, "|")
                                        End If
                                    Else
                                        ' Adding a new add-on airport

                                        arCombined(BASE_FLAG) = "+"
                                        alAirportData.Insert(nEle, Join(arCombined, "|"))
                                    End If
                                Else
                                    ' Adding a new add-on airport at the end of the list

                                    arCombined(BASE_FLAG) = "+"
                                    alAirportData.Add(Join(arCombined, "|"))
                                    myCaller.IncProgressBar(1)
                                End If

                            Else
                                ' Stock airport

                                arCombined(BASE_FLAG) = "*"
                                ' Stock records are appended unsorted. btnGo sorts alAirportData
                                ' before writing the cache or running AddUpdates.
                                alAirportData.Add(Join(arCombined, "|"))
                            End If

                            ' This counts every record read, including merged or ignored add-ons.
                            nAirportCount += 1
                            ' Moving one character past the current "<Airport" makes the next
                            ' search find the following tag.
                            nStart += 1
                            tbCount.Text = nAirportCount
                            tbCount.Update()
                            tbCountry.Text = arData(5)
                        Loop
                        tbCountry.Update()
                        lCount = 2
                    Else
                        ' When there is no known message and no data, a process still running
                        ' after the 2-second wait is killed and the whole folder scan returns
                        ' False. One that has exited only marks this file as failed, and scanning
                        ' continues.
                        If Not bglAnalyze.HasExited Then
                            bglAnalyze.Kill()
                            Return False
                        Else
                            lCount = 2
                            fOK = False
                        End If
                    End If
                Loop
                If myCaller.fAbort Then
                    fOK = False
                    Exit Function
                End If
            End If
        Next strFile
        Return fOK
    End Function

    Private Sub MakeAirportList()
        ' Use the original database to create the airport list

        Dim arNewLine(AP_SIZE - 1) As String
        Dim swBuild As IO.StreamWriter
        Dim nEle As Integer
        Dim arOrig As String()
        Dim fsrFS9 As FileIO.TextFieldParser = Nothing
        Dim fsrFSX As FileIO.TextFieldParser = Nothing

        swBuild = Nothing
        Dim alKeys As New ArrayList
        Dim alFlags As New ArrayList

        Try

            ' Load the FS9 change data (key and flag)

            fsrFS9 = My.Computer.FileSystem.OpenTextFieldParser(Application.StartupPath & "\FS9Chg.txt")
            Do While Not fsrFS9.EndOfData
                arOrig = Split(fsrFS9.ReadLine, ",")
                alKeys.Add(arOrig(0))
                alFlags.Add(arOrig(1))
            Loop
            fsrFS9.Close()

            ' Open the intermediate FS9 and FSX airport lists

            fsrFS9 = My.Computer.FileSystem.OpenTextFieldParser(Application.StartupPath & "\Work\AirportList_FS9.dat")
            fsrFSX = My.Computer.FileSystem.OpenTextFieldParser(Application.StartupPath & "\Work\AirportList_FSX.dat")

            ' Merge them into the airport list

            nAirportCount = 0
            Dim s9() As String = Split(fsrFS9.ReadLine, "|")
            Do While s9.Length = 1 And Not fsrFS9.EndOfData
                s9 = Split(fsrFS9.ReadLine, "|")
            Loop
            If s9(0) = "" Then fsrFS9.ReadLine()
            Dim sX() As String = Split(fsrFSX.ReadLine, "|")
            If sX(0) = "" Then fsrFSX.ReadLine()
            Do
                Application.DoEvents()
                ' Exit Sub still runs the Finally block, so both parsers are closed. The list
                ' keeps what was added so far.
                If myCaller.fAbort Then Exit Sub

                arNewLine(AP_FLAG_9) = s9(BASE_FLAG)
                arNewLine(AP_FLAG_X) = sX(BASE_FLAG)
                ' With equal ICAOs the FSX fields are used, both flags are kept, and both files
                ' advance.
                If sX(BASE_ICAO) = s9(BASE_ICAO) And Not fsrFS9.EndOfData And Not fsrFSX.EndOfData Then
                    arNewLine(AP_ICAO) = sX(BASE_ICAO)
                    arNewLine(AP_NAME) = sX(BASE_NAME)
                    arNewLine(AP_CITY) = sX(BASE_CITY)
                    arNewLine(AP_REGION) = sX(BASE_REGION)
                    arNewLine(AP_COUNTRY) = sX(BASE_COUNTRY)
                    arNewLine(AP_LAT) = sX(BASE_LAT)
                    arNewLine(AP_LON) = sX(BASE_LON)
                    arNewLine(AP_ALT) = sX(BASE_ALT)
                    arNewLine(AP_FLAG_9) = s9(BASE_FLAG)
                    arNewLine(AP_FLAG_X) = sX(BASE_FLAG)
                    s9 = Split(fsrFS9.ReadLine, "|")
                    sX = Split(fsrFSX.ReadLine, "|")

                ElseIf sX(BASE_ICAO) < s9(BASE_ICAO) And Not fsrFSX.EndOfData Or fsrFS9.EndOfData Then
                    arNewLine(AP_ICAO) = sX(BASE_ICAO)
                    arNewLine(AP_NAME) = sX(BASE_NAME)
                    arNewLine(AP_CITY) = sX(BASE_CITY)
                    arNewLine(AP_REGION) = sX(BASE_REGION)
                    arNewLine(AP_COUNTRY) = sX(BASE_COUNTRY)
                    arNewLine(AP_LAT) = sX(BASE_LAT)
                    arNewLine(AP_LON) = sX(BASE_LON)
                    arNewLine(AP_ALT) = sX(BASE_ALT)
                    arNewLine(AP_FLAG_9) = ""
                    arNewLine(AP_FLAG_X) = sX(BASE_FLAG)
                    sX = Split(fsrFSX.ReadLine, "|")

                Else
                    arNewLine(AP_ICAO) = s9(BASE_ICAO)
                    arNewLine(AP_NAME) = s9(BASE_NAME)
                    arNewLine(AP_CITY) = s9(BASE_CITY)
                    arNewLine(AP_REGION) = s9(BASE_REGION)
                    arNewLine(AP_COUNTRY) = s9(BASE_COUNTRY)
                    arNewLine(AP_LAT) = s9(BASE_LAT)
                    arNewLine(AP_LON) = s9(BASE_LON)
                    arNewLine(AP_ALT) = s9(BASE_ALT)
                    arNewLine(AP_FLAG_X) = ""
                    ' FS9Chg.txt must list keys in ascending order for BinarySearch. When the key
                    ' is absent, the FS9 flag set at the top of the loop stays.
                    nEle = alKeys.BinarySearch(s9(0))
                    If nEle >= 0 Then
                        arNewLine(AP_FLAG_9) = alFlags(nEle)
                    End If
                    s9 = Split(fsrFS9.ReadLine, "|")
                End If

                ' Only add an entry if something is there...

                If arNewLine(AP_ICAO) <> "" Then
                    lbAirportList.Items.Add(Join(arNewLine, "|"))
                    nAirportCount += 1
                    myCaller.IncProgressBar(1)
                End If
                tbCount.Text = nAirportCount
                tbCount.Update()
            Loop Until fsrFS9.EndOfData And fsrFSX.EndOfData

        Catch ex As Exception
            ' Probably no airport list data files were found or created

            MsgBox("One or more required files is missing." & vbCrLf & ex.Message)
        Finally
            If fsrFS9 IsNot Nothing Then
                fsrFS9.Close()
            End If
            If fsrFSX IsNot Nothing Then
                fsrFSX.Close()
            End If
        End Try
    End Sub

    Private Sub tbAddOns_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAddons_FS9.CheckedChanged, chkAddons_FSX.CheckedChanged
        ' Enter the add-on folders via a dialog.  If the folders have already been chosen, offer
        ' to re-use the previous selections.

        If sender.Checked Then
            ' strAddons is reset so a dialog closed without a choice leaves this version's folder
            ' list empty. It is read back after the dialog closes.
            strAddons = ""
            Dim fOK As Boolean = (sender Is chkAddons_FS9 And strAddons_FS9 <> "") Or _
                                 (sender Is chkAddons_FSX And strAddons_FSX <> "")
            If fOK Then
                fOK = MsgBox("Do you wish to use the previous add-on selections?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
            End If
            If Not fOK Then
                If frmChooseAddonFolders Is Nothing Then
                    frmChooseAddonFolders = New ChooseAddonFolders()
                End If
                frmChooseAddonFolders.myCaller = Me
                frmChooseAddonFolders.ShowDialog()
                frmChooseAddonFolders.Dispose()
                frmChooseAddonFolders = Nothing
                If sender Is chkAddons_FS9 Then
                    strAddons_FS9 = strAddons
                Else
                    strAddons_FSX = strAddons
                End If
            End If
        End If
        EnableButtons()
    End Sub
    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        ' Save the airport file

        If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList.dat") Then
            If My.Computer.FileSystem.FileExists(Application.StartupPath & "\AirportList.bak") Then
                My.Computer.FileSystem.DeleteFile(Application.StartupPath & "\AirportList.bak")
            End If
            ' RenameFile takes a bare new name and fails if that file exists, hence the delete of
            ' the old .bak above.
            My.Computer.FileSystem.RenameFile(Application.StartupPath & "\AirportList.dat", "AirportList.bak")
        End If
        Dim swLoaded As IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(Application.StartupPath & "\AirportList.dat", False)
        Dim strLine As String
        ' Every list item is written, so the list must hold only data lines at this point.
        For Each strLine In lbAirportList.Items
            swLoaded.WriteLine(strLine)
        Next
        swLoaded.Close()
        EnableButtons()
    End Sub
#End Region

End Class
End Namespace
