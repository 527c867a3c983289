' Loads flight-plan sets from text files into the form's lists, and provides the registry lookup,
' file-open dialog, two timer-driven progress bars and title-bar updates that this loading uses.
' GetFPFileSet reads any companion aircraft and airport files first, then the flight-plan file,
' and passes all three lists to LoadLists. LoadLists fills the aircraft list, then the airport
' list, then validates each plan and adds it to lbFP. Each reader and loader brackets its work
' with NewProgressBar_1 and CloseProgressBar_1 under a matching owner string, and most loops call
' Application.DoEvents and then stop early when the shared bAbort flag is set.
Imports System.Windows.Forms
Imports Microsoft.VisualBasic

Namespace AI_Flight_Planner
Partial Public Class FlightPlanner
  Inherits System.Windows.Forms.Form
  '================================================================================================================
  '========================================= D E L C A R A T I O N ================================================
  '================================================================================================================
  '==================================================================
  '============ C O N S T A N T S
  '==================================================================
  Public Const FILTER_AIRCRAFT As String = "Aircraft files (Aircraft*.txt)|Aircraft*.txt|All .txt files (*.txt)|*.txt|All files (*.*)|*.*"
  ''' <summary>
  ''' Each filter pairs a label with a pattern, separated by "|", in the OpenFileDialog.Filter
  ''' format; GetFileToOpen chooses one of these by keyword.
  ''' </summary>
  Public Const FILTER_AIRPORTLISTS As String = "AirportList files (AirportList*.txt)|AirportList*.txt|All .txt files (*.txt)|*.txt|All files (*.*)|*.*"
  Public Const FILTER_AIRPORTS As String = "Airport files (Airports*.txt)|Airports*.txt|All .txt files (*.txt)|*.txt|All files (*.*)|*.*"
  Public Const FILTER_FLIGHTPLANS As String = "Flightplan files (Flightplans*.txt)|Flightplans*.txt|All .txt files (*.txt)|*.txt|All files (*.*)|*.*"
  Public Const FILTER_TRAFFIC As String = "Traffic files (traffic*.bgl)|traffic*.bgl|Other compiled files (*.bgl)|*.bgl"

  '==================================================================
  '============ V A R I A B L E S
  '==================================================================

  '==================================================================
  '============ I N I T I A L I Z E D   E L E M E N T S
  '==================================================================

  Friend WithEvents lbAP As System.Windows.Forms.ListBox
  ''' <summary>
  ''' LoadLists clears this list whenever a load replaces the flight plans rather than appending to
  ''' them.
  ''' </summary>
  Friend WithEvents lbLegs As System.Windows.Forms.ListBox

  '================================================================================================================
  '========================================= R E G I S T R Y ======================================================
  '================================================================================================================

  Friend Function GetRegItem(ByVal sKey As String, ByVal sItem As String, _
                               ByVal fStrip As Boolean) As String
    ' Searches HKEY_LOCAL_MACHINE, then HKEY_CURRENT_USER, then HKEY_USERS for the key. The first
    ' pass uses the plain Software path and the second inserts Wow6432Node\, which is the 32-bit
    ' registry view on 64-bit Windows. The result is the value, "FOUND" when sItem is empty and
    ' the key exists, or "" when nothing matches.
    Dim rk As Microsoft.Win32.RegistryKey
    Dim strItemValue As String
    Dim sKeyAddOn As String = ""
    Dim strKeyPath As String

    strItemValue = Nothing
    ' The loop makes at most two passes, one without the Wow6432Node\ segment and one with it.
    While True
      strKeyPath = "Software\" & sKeyAddOn & "Microsoft\Microsoft Games\flight simulator\" & sKey
      rk = My.Computer.Registry.LocalMachine.OpenSubKey(strKeyPath)
      ' Each hive is tried only if the one before it lacks the key, so a key in HKEY_LOCAL_MACHINE
      ' hides the same key in the other hives even if it lacks the value.
      If rk Is Nothing Then rk = My.Computer.Registry.CurrentUser.OpenSubKey(strKeyPath)
      If rk Is Nothing Then rk = My.Computer.Registry.Users.OpenSubKey(strKeyPath)
      If Not rk Is Nothing Then
        If sItem <> "" Then
          strItemValue = rk.GetValue(sItem)
          If Not strItemValue Is Nothing Then
            If fStrip Then
              ' With fStrip, one trailing backslash is removed, so "C:\Games\" is returned as
              ' "C:\Games".
              If (strItemValue.EndsWith("\")) Then
                strItemValue = strItemValue.Substring(0, strItemValue.Length - 1)
              End If
            End If
          End If
        Else
          strItemValue = "FOUND"
        End If
        rk.Close()
      End If
      ' The loop ends after the first pass if a value was found, and always ends after the second
      ' pass. A key found on the second pass that lacks the value still yields "".
      If Not (strItemValue Is Nothing) Or sKeyAddOn <> "" Then Exit While
      sKeyAddOn = "Wow6432Node\"
    End While
    If strItemValue Is Nothing Then strItemValue = ""
    GetRegItem = strItemValue
  End Function

  '================================================================================================================
  '========================================= P R O G R E S S B A R =================================================
  '================================================================================================================
  Public Sub NewProgressBar_1(ByVal nSize As Long, ByVal sMessage As String, ByVal sOwner As String)
    ' Removing the handler before adding it keeps exactly one Tick handler attached to tmrPB_1,
    ' however many times a bar is started.
    RemoveHandler tmrPB_1.Tick, AddressOf CreateProgressBar_1
    AddHandler tmrPB_1.Tick, AddressOf CreateProgressBar_1
    nPBSize_1 = nSize
    nPBPosition_1 = 0
    sPBInform_1 = sMessage
    sPBOwner_1 = sOwner
    ' The window is not created here. It appears only when the timer first ticks, 100 ms later.
    ' Ticks fire only while messages are pumped, for example by Application.DoEvents, so a bar
    ' closed before that tick never shows a window.
    tmrPB_1.Interval = 100
    tmrPB_1.Start()
  End Sub
  Public Sub NewProgressBar_2(ByVal nSize As Long, ByVal sMessage As String, ByVal sOwner As String)
    AddHandler tmrPB_2.Tick, AddressOf CreateProgressBar_2
    nPBSize_2 = nSize
    nPBPosition_2 = 0
    sPBInform_2 = sMessage
    sPBOwner_2 = sOwner
    ' Bar 2 waits 500 ms before its window is created.
    tmrPB_2.Interval = 500
    tmrPB_2.Start()
  End Sub
  Public Sub CreateProgressBar_1(ByVal sender As Object, ByVal e As System.EventArgs)
    ' This is a one-shot handler. It creates the window only if the bar has not been closed in the
    ' meantime (size is not -1) and no window exists, and it always stops the timer. A later bar
    ' can therefore reuse a window that is still open.
    If nPBSize_1 <> -1 And frmProgressBar_1 Is Nothing Then
      frmProgressBar_1 = New ProgressBar_1
      frmProgressBar_1.myCaller = Me
      frmProgressBar_1.Show()
    End If
    tmrPB_1.Stop()
  End Sub
  Public Sub CreateProgressBar_2(ByVal sender As Object, ByVal e As System.EventArgs)
    If nPBSize_2 <> -1 And frmProgressBar_2 Is Nothing Then
      frmProgressBar_2 = New ProgressBar_2
      frmProgressBar_2.myCaller = Me
      frmProgressBar_2.Show()
    End If
    tmrPB_2.Stop()
  End Sub
  Public Sub UpdateProgressBar_1(ByVal nPos As Long, ByVal sMessage As String)
    ' -1 and "*" are sentinels meaning "leave unchanged". UpdateProgressBar_1(-1, "Saving")
    ' changes only the message, and UpdateProgressBar_1(50, "*") changes only the position.
    If nPos <> -1 Then nPBPosition_1 = nPos
    If sMessage <> "*" Then sPBInform_1 = sMessage
  End Sub
  Public Sub UpdateProgressBar_2(ByVal nPos As Long, ByVal sMessage As String)
    If nPos <> -1 Then nPBPosition_2 = nPos
    If sMessage <> "*" Then sPBInform_2 = sMessage
  End Sub
  Public Sub IncProgressBar_1(ByVal nInc As Integer)
    ' Zero and negative increments are ignored, so the position never moves backwards through this
    ' call.
    If nInc <= 0 Then Exit Sub
    nPBPosition_1 += nInc
  End Sub
  Public Sub IncProgressBar_2(ByVal nInc As Integer)
    If nInc <= 0 Then Exit Sub
    nPBPosition_2 += nInc
  End Sub
  Public Sub CloseProgressBar_1(ByVal sOwner As String)
    ' Only the owner that opened the bar can close it; the comparison ignores case. A call with a
    ' different owner leaves the bar and its window open, but the message is still cleared below.
    If sOwner.ToUpper = sPBOwner_1.ToUpper Then
      ' Setting the size to -1 marks the bar closed, so a Tick that is still pending will not
      ' create a window.
      nPBSize_1 = -1
      sPBOwner_1 = ""
      If Not frmProgressBar_1 Is Nothing Then
        frmProgressBar_1.Close()
        frmProgressBar_1.Dispose()
        frmProgressBar_1 = Nothing
      End If
    End If
    sPBInform_1 = ""
  End Sub
  Public Sub CloseProgressBar_2(ByVal sOwner As String)
    If sOwner.ToUpper = sPBOwner_2.ToUpper Then
      nPBSize_2 = -1
      sPBOwner_2 = ""
      If Not frmProgressBar_2 Is Nothing Then
        frmProgressBar_2.Close()
        frmProgressBar_2.Dispose()
        frmProgressBar_2 = Nothing
      End If
    End If
    sPBInform_2 = ""
  End Sub

  '================================================================================================================
  '========================================= F I L E - L O A D ====================================================
  '================================================================================================================
  Friend Function GetFileToOpen(ByRef sInitialDirectory As String, _
                           ByVal bUpdate As Boolean, ByVal sFilter As String) As String
    ' The dialog is created for each call and disposed before returning. A filter keyword other
    ' than the five listed is ignored and leaves the dialog with no filter.
    Dim openFileDialog_FP As New OpenFileDialog
    Dim sFileName As String
    openFileDialog_FP.InitialDirectory = sInitialDirectory
    openFileDialog_FP.RestoreDirectory = True
    sFilter = sFilter.ToUpper()
    If sFilter = "AIRPORTS" Then
      openFileDialog_FP.Filter = FILTER_AIRPORTS
    ElseIf sFilter = "AIRPORTLISTS" Then
      openFileDialog_FP.Filter = FILTER_AIRPORTLISTS
    ElseIf sFilter = "AIRCRAFT" Then
      openFileDialog_FP.Filter = FILTER_AIRCRAFT
    ElseIf sFilter = "FLIGHTPLANS" Then
      openFileDialog_FP.Filter = FILTER_FLIGHTPLANS
    ElseIf sFilter = "TRAFFIC" Then
      openFileDialog_FP.Filter = FILTER_TRAFFIC
    End If
    ' Returns the chosen path, or "" when the dialog is cancelled.
    If openFileDialog_FP.ShowDialog() = DialogResult.OK Then
      sFileName = openFileDialog_FP.FileName
      ' With bUpdate, ParseFilePath receives sInitialDirectory in the folder position, the same
      ' position GetFPFileSet reads its folder from. The ByRef start folder can therefore follow
      ' the user's last choice.
      If bUpdate Then ParseFilePath(sFileName, sInitialDirectory, Nothing, Nothing)
    Else
      sFileName = ""
    End If
    openFileDialog_FP.Dispose()
    GetFileToOpen = sFileName
  End Function
  ''' <summary>
  ''' Returns False when a companion file load returns False, when the flight-plan file is missing,
  ''' or when reading it throws; in those cases LoadLists is not called. An empty path returns True
  ''' and does nothing.
  ''' </summary>
  Public Function GetFPFileSet(ByVal sFPPath As String, ByVal bAppend As Boolean) As Boolean
    Dim drFP As System.IO.StreamReader = Nothing
    Dim bRepeatFound As Boolean
    Dim listAC As List(Of ACListItem)
    Dim listAP As List(Of APListItem)
    Dim listFP As List(Of FPListItem)
    Dim nLine As Integer, bBLCFound, bDayUnknown, bRepAvailable, bDayCodingIsFSX, bNotLastFile As Boolean
    Dim sLine As String
    Dim fp As FPListItem
    Dim sMissing_AC_List As New List(Of String)
    Dim sMissing_Airport_List As New List(Of String)

    GetFPFileSet = False
    listAP = New List(Of APListItem)
    listAC = New List(Of ACListItem)
    listFP = New List(Of FPListItem)
    bRepAvailable = True
    If sFPPath <> "" Then
      bNotLastFile = sFPPath <> Application.StartupPath + "\Work\FlightPlans_Last.txt"
      Dim sAPPath As String
      Dim sACPath As String
      Dim sFolderPath As String = ""
      Dim sFileName As String = ""
      Dim sFileNameAddOn As String = ""
      ParseFilePath(sFPPath, sFolderPath, sFileName, Nothing)
      ' Companion files are looked for in the same folder, named "Aircraft" or "Airports" followed
      ' by what UniquePartOfFilename returns for this path. An empty result skips both, leaving
      ' their lists empty. The aircraft file is read before the airport file, and either returning
      ' False ends the whole load.
      sFileNameAddOn = UniquePartOfFilename(sFPPath, "Flightplans", True)
      If sFileNameAddOn <> "" Then
        sACPath = sFolderPath + "\" + "Aircraft" + sFileNameAddOn
        If Not GetAircraftFile(sACPath, listAC, True) Then Return False
        sAPPath = sFolderPath + "\" + "Airports" + sFileNameAddOn
        If Not GetAirportFile(sAPPath, listAP, True) Then Return False
      End If
      nLine = 0
      If My.Computer.FileSystem.FileExists(sFPPath) Then
        Try
          ' The bar's size is the file length in bytes, while each line adds only its character
          ' count. Line terminators are not counted, so the bar ends slightly short of full.
          Call NewProgressBar_1(My.Computer.FileSystem.GetFileInfo(sFPPath).Length, _
                                "Loading flight plan file", "FP file load")
          drFP = My.Computer.FileSystem.OpenTextFileReader(sFPPath, System.Text.Encoding.ASCII)
          bDayUnknown = False
          bDayCodingIsFSX = False
          bBLCFound = False
          While drFP.EndOfStream = False
            sLine = drFP.ReadLine()
            IncProgressBar_1(sLine.Length)
            ' Only the first line is checked for a header. A "//FSXDAYS=" line is consumed and not
            ' parsed as a plan. Without the header, the first line is parsed as a plan, and
            ' bDayUnknown triggers the warning further down.
            If nLine = 0 Then
              If sLine.StartsWith("//FSXDAYS=") Then
                bBLCFound = sLine.StartsWith("//FSXDAYS=TRUE")
                sLine = ""
              Else
                If bAppend Then
                  ' When appending, the user must confirm the Sunday-first encoding. Cancel leaves
                  ' the Try block through Finally, closing the bar and reader.
                  If MsgBox("Day-encoding scheme of file is not specified. Please confirm day-encoding is 0=Sunday, 1=Monday ... 6=Saturday.", MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Try
                End If
                nLine = 1
                bDayUnknown = True
              End If
            End If
            If sLine <> "" Then
              fp = New FPListItem
              FileLineToListItem_FP(sLine, "", fp, False)
              ' A plan whose Repeat equals 10080 sets bRepeatFound, which alone decides whether
              ' the unknown day-encoding message is shown.
              If fp.Repeat = 10080 Then bRepeatFound = True
              listFP.Add(fp)
            End If
            nLine += 1
          End While
        Catch e As Exception
          ' After a read error the plans read so far are discarded, because bRepAvailable becomes
          ' False and LoadLists is skipped.
          MsgBox("Problems accessing or processing " + Chr(34) + GetLastElement(sFPPath) + Chr(34) + "." + vbCrLf + e.Message)
          bRepAvailable = False
        Finally
          Call CloseProgressBar_1("FP file load")
          If Not drFP Is Nothing Then
            drFP.Close()
            drFP.Dispose()
          End If
        End Try
      Else
        MsgBox("Flight plan file not found.")
        bRepAvailable = False
      End If
      If bRepAvailable Then LoadLists(listFP, listAP, listAC, bAppend, True, sFPPath, True)
      If bDayUnknown Then
        If bRepeatFound Then
          MsgBox("The day-encoding scheme in this file is not known.  AI Flight Planner assumes it is 0=Sunday, 1=Monday ... 6=Saturday.  If this is not the case, please adjust day-encoding using the Flight Plans / Adjust Day-Encoding menu item.")
        End If
        ' When bLastSaved is set, FSXDaysHeader is applied to the work copy in
        ' Work\FlightPlans_Last.txt rather than to the file just opened.
        If bLastSaved Then FSXDaysHeader(Application.StartupPath + "\Work\FlightPlans_Last.txt", False)
      End If
      ' sCurrentFPFile_TitleBar has already been updated by SetTitleBar inside LoadLists when the
      ' lists were loaded.
      Me.Text = "AI Flight Planner - Version 1.5 - " + sCurrentFPFile_TitleBar
    End If
    Return bRepAvailable
  End Function
  ''' <summary>
  ''' Appends parsed airports to the caller's list. It returns False only when a line fails to parse
  ''' or the user declines to continue without the file. A read exception shows a message and still
  ''' returns True with the airports parsed so far.
  ''' </summary>
  Private Function GetAirportFile(ByVal sAPPath As String, ByRef listAP As List(Of APListItem), _
                                  ByVal bShowErrMsgs As Boolean) As Boolean
    Dim APitem As APListItem
    Dim drAP As System.IO.StreamReader = Nothing

    If sAPPath <> "" Then
      Dim sFN As String = GetLastElement(sAPPath)
      Dim nLine As Integer
      Dim sLine As String
      Dim sMsgError As String = ""
      Dim sAPFlag As String
      If My.Computer.FileSystem.FileExists(sAPPath) Then
        Try
          Call NewProgressBar_1(My.Computer.FileSystem.GetFileInfo(sAPPath).Length, _
                                "Loading airport file", "AP file load")
          drAP = My.Computer.FileSystem.OpenTextFileReader(sAPPath, System.Text.Encoding.ASCII)
          nLine = 1
          sMsgError = ""
          While drAP.EndOfStream = False
            sAPFlag = ""
            sLine = drAP.ReadLine()
            IncProgressBar_1(sLine.Length)
            ' Blank lines and lines starting with ";" or "//" are skipped, but nLine still counts
            ' them. Reported line numbers therefore match the file, for example "12: " followed by
            ' that line's flag text.
            If sLine.Trim <> "" _
            AndAlso sLine.StartsWith(";") = False _
            AndAlso sLine.StartsWith("//") = False Then
              APitem = New APListItem
              ' This early return still runs Finally, so the progress bar is closed and the reader
              ' disposed.
              If FileLineToListItem_AP(sLine, APitem, sAPFlag) = False Then Return False
              If sAPFlag <> "" Then sMsgError += vbCrLf + CStr(nLine) + ": " + sAPFlag
              listAP.Add(APitem)
            End If
            nLine += 1
          End While
        Catch e As Exception
          MsgBox("Problems accessing or processing " + Chr(34) + GetLastElement(sAPPath) + Chr(34) + "." + vbCrLf + e.Message)
        Finally
          Call CloseProgressBar_1("AP file load")
          If Not drAP Is Nothing Then
            drAP.Close()
            drAP.Dispose()
          End If
        End Try
      Else
        ' A missing file does not stop the load if the user answers Yes; the airport list then
        ' stays empty.
        Return MsgBox("Companion airport file not found. Continue?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes
      End If
      If sMsgError <> "" Then
        If bShowErrMsgs Then OutputLongMsg(sMsgError, "The file " + Chr(34) + sFN + Chr(34) + " contains the following observations/errors" + vbCrLf + "           (line numbers refer to the companion airportt.txt file)")
      End If
    End If
    Return True
  End Function
  ''' <summary>
  ''' Works like GetAirportFile, with two differences. Each line pumps messages and honours bAbort,
  ''' returning False when it is set. A missing file only shows a message and returns True. An empty
  ''' path returns False.
  ''' </summary>
  Private Function GetAircraftFile(ByVal sACPath As String, ByRef listAC As List(Of ACListItem), _
                                   ByVal bShowErrMsgs As Boolean) As Boolean
    Dim fpACitem As ACListItem
    Dim drAC As System.IO.StreamReader = Nothing

    If sACPath <> "" Then
      Dim sFN As String = GetLastElement(sACPath)
      Dim nLine As Integer
      Dim sLine As String
      Dim sMsgError As String = ""
      Dim sACFlag As String
      If My.Computer.FileSystem.FileExists(sACPath) Then
        Try
          Call NewProgressBar_1(My.Computer.FileSystem.GetFileInfo(sACPath).Length, _
                                "Loading aircraft file", "AC file load")
          drAC = My.Computer.FileSystem.OpenTextFileReader(sACPath, System.Text.Encoding.ASCII)
          nLine = 1
          sMsgError = ""
          While drAC.EndOfStream = False
            Application.DoEvents()
            If bAbort Then Return False
            sACFlag = ""
            sLine = drAC.ReadLine()
            IncProgressBar_1(sLine.Length)
            If sLine.Trim <> "" _
            AndAlso sLine.StartsWith(";") = False _
            AndAlso sLine.StartsWith("//") = False Then
              fpACitem = New ACListItem
              If FileLineToListItem_AC(sLine, fpACitem, sACFlag) = False Then Return False
              If sACFlag <> "" Then sMsgError += vbCrLf + CStr(nLine) + ": " + sACFlag
              listAC.Add(fpACitem)
            End If
            nLine += 1
          End While
          ' sCurrentACFile is recorded only after the whole file has been read without an
          ' exception.
          sCurrentACFile = sACPath
        Catch e As Exception
          MsgBox("Problems accessing or processing " + Chr(34) + GetLastElement(sACPath) + Chr(34) + "." + vbCrLf + e.Message)
        Finally
          Call CloseProgressBar_1("AC file load")
          If Not drAC Is Nothing Then
            drAC.Close()
            drAC.Dispose()
          End If
        End Try
      Else
        MsgBox("Companion aircraft file not found.")
        sACPath = ""
      End If
      If sMsgError <> "" Then
        If bShowErrMsgs Then OutputLongMsg(sMsgError, "The file " + Chr(34) + sFN + Chr(34) + " contains the following observations/errors" + vbCrLf + "           (line numbers refer to the companion aircraft.txt file)")
      End If
    Else
      MsgBox("Companion aircraft file not found.")
      Return False
    End If
    Return True
  End Function

  '================================================================================================================
  '========================================= F I L E - W R I T E ==================================================
  '================================================================================================================
  Private Sub LoadACList(ByRef listAC As List(Of ACListItem), ByVal bAppend As Boolean, ByVal bSaveLast As Boolean, _
                         ByVal bShowErrMsgs As Boolean)
    ' nACHighestRefNo is reset before any aircraft is added. When not appending, the list is
    ' cleared first.
    Call NewProgressBar_1(listAC.Count, "Loading Aircraft", "Aircraft")
    Dim sLine As String
    Dim drAC As System.IO.StreamWriter = Nothing
    nACHighestRefNo = 0
    Dim sMissedLines As String = ""
    If bAppend = False Then ClearList_AC()
    cbAC.Sorted = False
    For Each ACitem As ACListItem In listAC
      Application.DoEvents()
      If bAbort Then Exit Sub
      Call IncProgressBar_1(1)
      sLine = ""
      MakeListItem_AC(ACitem.RefNo, ACitem.Cruise, ACitem.Title, 1, sLine)
      ' MakeListItem_AC leaves text in sLine for an aircraft it could not add. These lines are
      ' gathered into a single message shown after the loop.
      If sLine <> "" Then sMissedLines = sMissedLines + vbCrLf + sLine
    Next
    Call RefreshList_AC(-1)
    Call ListChanged_AC(-1)
    If sMissedLines <> "" Then
      If bShowErrMsgs Then OutputLongMsg(vbCrLf + sMissedLines, "Unable to load/append all aircraft from file.")
    End If
    ' SaveLast_AC runs on every completed load, whatever bSaveLast holds.
    Call SaveLast_AC()
    Call CloseProgressBar_1("Aircraft")
  End Sub
  Friend Sub LoadAPList(ByRef listAP As List(Of APListItem), ByVal bAppend As Boolean, ByVal bSaveLast As Boolean)
    Dim APListItem_New As APListItem
    Dim drAP As System.IO.StreamWriter = Nothing
    Call NewProgressBar_1(listAP.Count, "Loading Airports", "Airports")

    ' BeginUpdate and EndUpdate suppress redrawing while many items are added; both the abort path
    ' and the normal path call EndUpdate.
    If bAppend = False Then lbAP.Items.Clear()
    lbAP.BeginUpdate()
    Dim APListItem_Existing As APListItem
    For Each APitem As APListItem In listAP
      Application.DoEvents()
      If bAbort Then
        Call CloseProgressBar_1("Airports")
        lbAP.EndUpdate()
        Exit Sub
      End If
      Call IncProgressBar_1(1)
      APListItem_Existing = GetListItemByICAO_AP(APitem.ICAO)
      ' An airport already in the list with a known position is kept, and the incoming one is
      ' dropped. An existing entry without a known position is deleted and replaced. Duplicates
      ' within the file follow the same rule: a second EGLL replaces the first only if the first
      ' has no known position.
      If APListItem_Existing Is Nothing OrElse APListItem_Existing.PositionKnown = False Then
        If APListItem_Existing IsNot Nothing Then DeleteListItemByICAO_AP(APitem.ICAO)
        PlaceItemInList_AP(APitem, -1)
      End If
    Next
    Call CloseProgressBar_1("Airports")
    lbAP.EndUpdate()
    Call RefreshList_AP()
    Call SaveLast_AP()
  End Sub
  Private Sub LoadLists(ByRef listFP As List(Of FPListItem), _
                        ByRef listAP As List(Of APListItem), _
                        ByRef listAC As List(Of ACListItem), _
                        ByVal bAppend As Boolean, _
                        ByVal bSaveLast As Boolean, _
                        ByRef sPath As String, _
                        ByVal bShowMsgs As Boolean)
    Dim drFPs As System.IO.StreamWriter = Nothing
    Dim tLeg As FPListItem.Leg
    Dim sList_AC_Mismatch, sList_AP_Missing As New List(Of String)
    ' Aircraft and airports are loaded before any flight plan is validated or has its destinations
    ' looked up by ICAO. A Nothing list skips that step.
    If Not listAC Is Nothing Then
      LoadACList(listAC, bAppend, bSaveLast, bShowMsgs)
      Application.DoEvents()
    End If
    If Not listAP Is Nothing Then
      LoadAPList(listAP, bAppend, bSaveLast)
      Application.DoEvents()
    End If

    If bAppend = False Then
      lbFP.Items.Clear()
      lbFP.Update()
      ClearBaseData()
    End If
    lbFP.BeginUpdate()
    ' Sorting of lbAP is switched off during the loop and switched back on both at the end and on
    ' abort.
    lbAP.BeginUpdate() 'added due to sorting jazz when GetUTCOffsetByICAO is executed.  This line and lbAP.Sorted are probably not necessary
    lbAP.Sorted = False

    Call NewProgressBar_1(listFP.Count, "Validating flight plans", "Validate")
    Dim sError As String
    ' nR numbers plans from 1 in list order, so the third plan's error is prefixed by
    ' MsgNewLine(3). Because skipped lines never reach listFP, nR can differ from the file's line
    ' numbers.
    Dim nR As Integer = 1
    Dim nLeg As Integer
    Dim sMsg As String = ""
    For Each fpitem As FPListItem In listFP
      Application.DoEvents()
      If bAbort Then
        Call CloseProgressBar_1("Validate")
        lbAP.Sorted = True
        lbAP.EndUpdate()
        lbFP.EndUpdate()
        Exit Sub
      End If
      Call IncProgressBar_1(1)
      sError = ""
      ' ValidateFP adds aircraft mismatches and missing airports to the two shared lists. These
      ' build the summary messages after the loop.
      ValidateFP(fpitem, sError, "", sList_AC_Mismatch, sList_AP_Missing, Nothing, True)
      If sError <> "" Then sMsg += MsgNewLine(nR) + sError
      For nLeg = 0 To fpitem.Legs.Count - 1
        tLeg = fpitem.Legs(nLeg)
        ' For each leg that has a destination, the destination's standard and summer UTC offsets,
        ' its has-offset flag and its IATA code are looked up into tLeg.
        If tLeg.Dest_ICAO <> "" Then
          Call GetUTCOffsetByICAO(tLeg.Dest_ICAO, tLeg.Dest_UTCOffset_Std, tLeg.Dest_UTCOffset_Sum, tLeg.Dest_HasUTCOffset)
          tLeg.Dest_IATA = GetAirportIATAByICAO(tLeg.Dest_ICAO)
        End If
      Next
      Call PutItemIntoList_FP(fpitem, -1)
      nR += 1
    Next
    Call CloseProgressBar_1("Validate")
    lbAP.Sorted = True
    lbAP.EndUpdate() 'see note above regarding lbAP.Sorted
    lbFP.EndUpdate()
    Call ListChanged_FP(-1)
    SetTitleBar(sPath, bAppend)
    If bAppend = False Then
      lbLegs.Items.Clear()
      ClearBaseData() 'not totally necessary but cleaner
    End If
    ' Each section is put in front of the existing text, so the final message reads: missing
    ' airports, then unknown aircraft, then per-plan errors.
    If sList_AC_Mismatch.Count > 0 Then sMsg = vbCrLf + vbCrLf + "The following aircraft are not in the Aircraft List: " & UniqueListMsg(sList_AC_Mismatch, True) + sMsg
    Dim sMsgAP As String
    If sList_AP_Missing.Count > 0 Then
      sMsgAP = "The following airport(s): " + UniqueListMsg(sList_AP_Missing, False) + " are not in currently-selected AirportList.dat" + Chr(34) + "."
      sMsg = vbCrLf + vbCrLf + sMsgAP + sMsg
    Else
      sMsgAP = ""
    End If
    If bShowMsgs Then
      If sMsg <> "" Then OutputLongMsg(sMsg, "The file " + Chr(34) + sCurrentFPFile_TitleBar + Chr(34) + " contains the following observations/errors")
      If sMsgAP <> "" Then
        Dim sI As String
        ' A Yes answer joins the missing ICAO codes into a comma-delimited string with leading and
        ' trailing commas. For example, "KJFK " and "EGLL" give ",KJFK,EGLL,", which is passed to
        ' OpenEditAirportList with "*".
        If MsgBox(sMsgAP + "  Do you want add it/them to AirportList.dat based on available information?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
          sI = ","
          For nLeg = 0 To sList_AP_Missing.Count - 1
            sI += sList_AP_Missing.Item(nLeg).Trim + ","
          Next
          OpenEditAirportList("*", sI)
        End If
      End If
    End If
    ' The work copy is saved even when messages are suppressed.
    Call SaveLast_FP()
  End Sub
  Friend Sub SetTitleBar(ByRef sPath As String, ByVal bAppend As Boolean)
    ' The recorded file names change only when the path differs from sLastPath; the title text is
    ' rewritten in every case.
    If sPath <> sLastPath Then
      sLastFileLoaded = sPath
      If bAppend Then
        sCurrentFPFile_TitleBar = "Appended files"
      Else
        sCurrentFPFile_TitleBar = GetLastElement(sPath)
      End If
      ' sCurrentFPFile keeps a path only for a non-appended file ending in ".txt", ignoring case.
      ' An appended load or another extension, such as .bgl, blanks it.
      If sPath.ToLower.EndsWith(".txt") And bAppend = False Then
        sCurrentFPFile = sPath
      Else
        sCurrentFPFile = ""
      End If
    End If
    Me.Text = "AI Flight Planner - Version 1.5 - " + sCurrentFPFile_TitleBar
  End Sub

  '================================================================================================================
  '========================================= T O   F S X =======================================================
  '================================================================================================================
  Private Sub ConvertFPList9ToX()
    Dim sFix As String
    Dim sList_AP_Missing As New List(Of String)
    Dim sMissingLine As String = ""
    Dim fp As New FPListItem
    Dim i As Integer

    ' Converts every plan in lbFP whose ACRefNo is above zero and writes each one back at its own
    ' index. Plans with ACRefNo of zero or less are left untouched. Airports are resolved against
    ' Work\Airport_Last.txt.
    Call NewProgressBar_1(lbFP.Items.Count, "Converting flight plans for FSX", "Convert")
    ' Selection is limited to a single item during the conversion and restored to extended
    ' multi-select afterwards.
    lbFP.SelectionMode = SelectionMode.One
    Me.lbFP.BeginUpdate()
    For i = 0 To lbFP.Items.Count - 1
      fp = lbFP.Items.Item(i)
      sFix = ""
      If fp.ACRefNo > 0 Then
        ConvertFP9ToX(fp, sFix, Application.StartupPath + "\Work\Airport_Last.txt", Nothing, sList_AP_Missing, True, False)
        ' Notes are labelled with the one-based list position i + 1.
        If sFix <> "" Then sMissingLine += MsgNewLine(i + 1) + sFix
        PutItemIntoList_FP(fp, i)
      End If
      Application.DoEvents()
      If bAbort Then Exit Sub
      Call IncProgressBar_1(1)
    Next
    Call CloseProgressBar_1("Convert")
    Me.lbFP.EndUpdate()
    Me.lbFP.SelectionMode = SelectionMode.MultiExtended
    If sList_AP_Missing.Count > 0 Then sMissingLine = vbCrLf + vbCrLf + "The following airport(s): " + UniqueListMsg(sList_AP_Missing, False) + " are not in " + Chr(34) + "AirportList.dat" + Chr(34) + "." + sMissingLine
    ' Any notes or missing airports go into one long message; otherwise a short success box is
    ' shown.
    If sMissingLine <> "" Then
      OutputLongMsg(sMissingLine, "The following errors were encountered and/or updates made while converting " & sCurrentFPFile_TitleBar + "for use with FSX:")
    Else
      MsgBox("Flight Plan List converted for use with FSX without error.")
    End If
  End Sub
End Class
End Namespace
