' Locates flight simulator config files and aircraft folders, loads an aircraft.cfg into a list of
' lines, and reads or edits "item = value" entries inside its bracketed sections.
' GetAircraftTopFolders supplies root folders, GetAircraftFolders lists or recursively scans them,
' and GetAircraftCfgByPath loads one file. The Find, Get and Save helpers then work on line
' indexes into that same list. Edits stay in memory until SaveAircraftCfg writes the list back.
' Sections and items are matched as case-insensitive prefixes at the start of a line.
Imports System.IO

Namespace AIFP
Module AircraftCfg
    Public Function GetCfgFilePath(ByVal sVer As String) As String
        Dim bFound As Boolean = False
        Dim nIndex As Integer
        Dim nWhich As Integer
        Dim sPath As String = ""

        For nWhich = 0 To 2
            Select Case nWhich
                Case 0 : sPath = Application.CommonAppDataPath
                Case 1 : sPath = Application.UserAppDataPath.ToUpper
                Case 2 : sPath = Application.LocalUserAppDataPath.ToUpper
            End Select
            nIndex = sPath.LastIndexOf("\Roaming\", StringComparison.InvariantCultureIgnoreCase)
            If nIndex >= 0 Then
                ' The appended space is removed again by Trim; the cut keeps the trailing
                ' backslash so the "Microsoft\" part can be joined directly.
                sPath = (sPath & " ").Substring(0, nIndex + 9).Trim
            Else
                nIndex = sPath.LastIndexOf("\AppData\", StringComparison.InvariantCultureIgnoreCase)
                If nIndex >= 0 Then
                    sPath = (sPath & " ").Substring(0, nIndex + 9).Trim
                Else
                    nIndex = sPath.LastIndexOf("\APPLICATION DATA\", StringComparison.InvariantCultureIgnoreCase)
                    If nIndex >= 0 Then
                        sPath = (sPath & " ").Substring(0, nIndex + 18).Trim
                    End If
                End If
            End If
            ' When no segment was found, nIndex is -1 and this candidate is skipped without a file
            ' check.
            If nIndex > 0 Then
                sPath = sPath & "Microsoft\" & sVer & "\" & sVer & ".cfg"
                If My.Computer.FileSystem.FileExists(sPath) Then
                    Return sPath
                End If
            End If
        Next
        ' Reached only when no candidate existed. Any version other than "FS9" sets the FSX flag,
        ' and the empty result tells callers there is no config file.
        If sVer = "FS9" Then
            AIFP.bNoFS9cfg = True
        Else
            AIFP.bNoFSXcfg = True
        End If
        Return ""
    End Function
    ''' <summary>
    ''' A folder counts as an aircraft folder when it has a visible subfolder starting with "Model",
    ''' another starting with "Texture", and an aircraft.cfg directly inside it.
    ''' </summary>
    Friend Function IsAircraftFolder(ByRef sDir As String) As Integer
        'Returns
        '   -1  : Not accessible
        '    0  : Scannable folder
        '    1  : Minimum Aircraft folder
        Dim sFolder As String = ""
        Dim bModelDir As Boolean = False
        Dim bTextureDir As Boolean = False

        Try
            ' The mask yields exactly Directory only for a folder that is neither hidden nor
            ' system; anything else returns -1.
            If (My.Computer.FileSystem.GetFileInfo(sDir).Attributes _
              And (FileAttributes.Hidden Or FileAttributes.System Or FileAttributes.Directory)) _
             = FileAttributes.Directory Then
                ' The two flags carry over between iterations, so the Model and Texture subfolders
                ' may appear in either order. The file check runs on the iteration where the
                ' second of the pair is seen.
                For Each sSubDir As String In My.Computer.FileSystem.GetDirectories(sDir, FileIO.SearchOption.SearchTopLevelOnly)
                    If (My.Computer.FileSystem.GetDirectoryInfo(sSubDir).Attributes _
                      And (FileAttributes.Hidden Or FileAttributes.System)) = 0 Then
                        sFolder = Utilities.GetLastElement(sSubDir)
                        If sFolder.StartsWith("Model", StringComparison.InvariantCultureIgnoreCase) Then
                            bModelDir = True
                        ElseIf sFolder.StartsWith("Texture", StringComparison.InvariantCultureIgnoreCase) Then
                            bTextureDir = True
                        End If
                        If bModelDir Then
                            If bTextureDir Then
                                ' CInt(True) is -1 in VB, so Abs gives 1 when aircraft.cfg exists.
                                ' A missing file returns 0 at once and ends the scan of the other
                                ' subfolders.
                                Return Math.Abs(CInt(My.Computer.FileSystem.FileExists(sDir & "\aircraft.cfg")))
                            End If
                        End If
                    End If
                Next
                ' No Model/Texture pair was seen, so the caller may descend into this folder.
                Return 0
            End If
            Return -1
        Catch UAEx As UnauthorizedAccessException
            Return -1
        End Try
    End Function
    ''' <summary>
    ''' For FS9 the single root is the Aircraft folder under the FS9 path. For FSX the roots come
    ''' from every SIMOBJECTPATHS.n entry in the first [MAIN] section of FSX.cfg, each joined to the
    ''' FSX path. Any other version leaves the list empty and returns False.
    ''' </summary>
    Friend Function GetAircraftTopFolders(ByVal sVer As String, _
                                     ByRef listACTopFolders As List(Of String)) As Boolean
        Dim listCfg As New List(Of String)

        listACTopFolders.Clear()
        If sVer.Equals("FS9", StringComparison.InvariantCultureIgnoreCase) Then
            listACTopFolders.Add(AIFP.sPath_FS9 & "\Aircraft")
        ElseIf sVer.Equals("FSX", StringComparison.InvariantCultureIgnoreCase) Then
            If ReadTextFile_List(GetCfgFilePath("FSX"), listCfg) Then
                For I As Integer = 0 To listCfg.Count - 1
                    If listCfg(I).StartsWith("[MAIN]", StringComparison.InvariantCultureIgnoreCase) Then
                        For J As Integer = I + 1 To listCfg.Count - 1
                            Dim sLine As String = listCfg(J)

                            ' Any line beginning with "[" ends the [MAIN] section.
                            If sLine.StartsWith("[") Then Exit For
                            If sLine.ToUpper.StartsWith("SIMOBJECTPATHS.", StringComparison.InvariantCultureIgnoreCase) Then
                                ' Keeps the text after the first "=", then cuts any line break and
                                ' any trailing "//" comment. For example,
                                ' "SimObjectPaths.0=SimObjects\Airplanes // note" becomes
                                ' "SimObjects\Airplanes".
                                sLine = sLine.Substring((sLine & "= ").IndexOf("=") + 1)
                                sLine = sLine.Substring(0, (sLine & vbCrLf).IndexOf(vbCrLf))
                                sLine = sLine.Substring(0, (sLine & "//").IndexOf("//")).Trim
                                If sLine <> "" Then
                                    listACTopFolders.Add(AIFP.sPath_FSX & "\" & sLine)
                                End If
                            End If
                        Next
                        ' Only the first [MAIN] section is read.
                        Exit For
                    End If
                Next
            End If
        End If
        Return listACTopFolders.Count > 0
    End Function
    ''' <summary>
    ''' Appends to listFolders without clearing it. With bScan it keeps only the aircraft folders
    ''' found at any depth; without it, it adds every immediate subfolder. Errors show a message box
    ''' and return False.
    ''' </summary>
    Friend Function GetAircraftFolders(ByRef sTopFolder As String, _
                                  ByRef listFolders As List(Of String), _
                                  ByVal bScan As Boolean) As Boolean
        Try
            If bScan Then
                ExpandDir(sTopFolder, listFolders)
            Else
                For Each dir As String In My.Computer.FileSystem.GetDirectories(sTopFolder, FileIO.SearchOption.SearchTopLevelOnly)
                    listFolders.Add(dir)
                Next
            End If
            Return True
        Catch Ex As Exception
            MsgBox("Unable to access aircraft folders." & vbCrLf & Ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Recursive walk. Folders coded 1 are added and not entered, folders coded 0 are entered, and
    ''' folders coded -1 are dropped with their whole subtree.
    ''' </summary>
    Private Sub ExpandDir(ByVal sDir As String, ByRef list As List(Of String))
        If sDir <> "" Then
            If IsAircraftFolder(sDir) >= 0 Then
                If IsAircraftFolder(sDir) = 0 Then
                    For Each Dir As String In My.Computer.FileSystem.GetDirectories(sDir, FileIO.SearchOption.SearchTopLevelOnly)
                        ExpandDir(Dir, list)
                    Next
                Else
                    list.Add(sDir)
                End If
            End If
        End If
    End Sub
    Friend Function GetAircraftCfgByPath(ByVal sPath_ACFolder As String, _
                                         ByRef listAircraftCfg As List(Of String)) As Boolean
        'Read the aircraft.cfg file from given folder into listAircraftCfg
        Dim bSuccess As Boolean

        listAircraftCfg.Clear()
        ' Uses the system default encoding, which SaveAircraftCfg also uses, so a load and save
        ' round trip keeps the same encoding.
        bSuccess = ReadTextFile_List(sPath_ACFolder & "\aircraft.cfg", listAircraftCfg, System.Text.Encoding.Default)

        Return bSuccess
    End Function
    ''' <summary>
    ''' Returns the first folder whose aircraft.cfg has a [fltsim.n] section with this exact title.
    ''' On success, listAircraftCfg holds that file's lines, ready for GetAIDataItem or
    ''' SaveAIDataItem. On failure it returns "" with the list emptied.
    ''' </summary>
    Friend Function GetAircraftCfgByTitle(ByRef listAircraftCfg As List(Of String), _
                                          ByVal sTitle As String, _
                                          ByVal sVer As String) As String
        Dim list As New List(Of String)
        Dim listACTopFolders As New List(Of String)

        If sTitle.Trim <> "" Then
            If GetAircraftTopFolders(sVer, listACTopFolders) Then
                If listACTopFolders.Count > 0 Then
                    ProgressBar.NewProgressBar_1(1, "", "GetAircraftCfgByTitle")
                    For Each sTopFolder As String In listACTopFolders
                        GetAircraftFolders(sTopFolder, list, False)
                        ProgressBar.UpdateProgressBars_1(list.Count, -1, "Scanning Aircraft in """ & sTopFolder & """.")
                        For Each sFolder As String In list
                            ' Each folder's file overwrites listAircraftCfg, so after a match the
                            ' list holds the matching file.
                            If GetAircraftCfgByPath(sFolder, listAircraftCfg) Then
                                If FindAIData(listAircraftCfg, sTitle) <> -1 Then
                                    ProgressBar.CloseProgressBar_1()
                                    Return sFolder
                                End If
                            End If
                        Next
                    Next
                    ProgressBar.CloseProgressBar_1()
                Else
                    MsgBox("Unable to access ""aircraft.cfg"" for the selected aircraft.")
                End If
            End If
        End If
        ' Clearing here ensures a failed search never leaves the last file tried in the caller's
        ' list.
        listAircraftCfg.Clear()
        Return ""
    End Function
    ''' <summary>
    ''' After a full loop with no Exit For, J equals Count, which is turned into -1. Prefix matching
    ''' means "[general]" also matches a line such as "[general] // comment".
    ''' </summary>
    Private Function FindAircraftCfgSection(ByRef listAircraftCfg As List(Of String), _
                                            ByVal sSection As String) As Integer
        'Returns Index of given section "sSection" or -1 if not found.
        Dim J As Integer

        For J = 0 To listAircraftCfg.Count - 1
            If listAircraftCfg(J).StartsWith(sSection, StringComparison.InvariantCultureIgnoreCase) Then Exit For
        Next
        If J > listAircraftCfg.Count - 1 Then J = -1
        Return J
    End Function
    ''' <summary>
    ''' Title comparison is exact and case-sensitive, and the first matching [fltsim.n] section
    ''' wins; -1 means no match.
    ''' </summary>
    Private Function FindAIData(ByRef listAircraftCfg As List(Of String), _
                                ByVal sTitle As String) As Integer
        'Returns Index of given ([fltsim.n], Title = "sTitle") 
        Dim J As Integer

        For J = 0 To listAircraftCfg.Count - 1
            If listAircraftCfg(J).StartsWith("[fltsim.", StringComparison.InvariantCultureIgnoreCase) Then
                If GetItem(listAircraftCfg, J, "title") = sTitle Then Exit For
            End If
        Next
        If J > listAircraftCfg.Count - 1 Then J = -1
        Return J
    End Function
    ''' <summary>
    ''' A positive result is the line index of the item. A negative result -J is an insertion point:
    ''' the index of the next section header, or -Count when the list ends first. A result of 0
    ''' means an empty item name or an out-of-range section index. For example, with the section at
    ''' 3, items at 4 and 5 and a header at 6, a missing item gives -6. Zero never collides with a
    ''' found index, because the search starts at nSectionIndex + 1.
    ''' </summary>
    Private Function FindItem(ByRef listAircraftCfg As List(Of String), _
                              ByVal nSectionIndex As Integer, _
                              ByVal sItem As String) As Integer
        'Returns Index of given Item in given Section defined by "nSectionIndex"
        Dim J As Integer = 0

        If sItem <> "" Then
            If nSectionIndex >= 0 And nSectionIndex <= listAircraftCfg.Count - 1 Then
                For J = nSectionIndex + 1 To listAircraftCfg.Count - 1
                    If listAircraftCfg(J).StartsWith(sItem, StringComparison.InvariantCultureIgnoreCase) Then
                        ' Requires "=" right after the name, ignoring spaces, so "title" does not
                        ' match a line such as "title_x = ...".
                        If listAircraftCfg(J).Substring(sItem.Length).TrimStart.StartsWith("=") Then Exit For
                    End If
                    If listAircraftCfg(J).StartsWith("[") Then Exit For
                Next
                ' OrElse stops the index lookup when J has run past the end of the list.
                If J >= listAircraftCfg.Count OrElse listAircraftCfg(J).StartsWith("[") Then J = -J
            End If
        End If
        Return J
    End Function
    Private Function GetItem(ByRef listAircraftCfg As List(Of String), _
                             ByVal nSectionIndex As Integer, _
                             ByVal sItem As String) As String
        Dim I As Integer
        Dim K As Integer
        Dim sLine As String

        If nSectionIndex >= 0 Then
            K = FindItem(listAircraftCfg, nSectionIndex, sItem)
            ' Only a positive index means the item exists; negative insertion points and 0 return
            ' "".
            If K > 0 Then
                sLine = listAircraftCfg(K)
                I = sLine.IndexOf("=")
                ' Takes the text after the first "=", drops any "//" comment and trims it. For
                ' example, "atc_id = ABC // reg" yields "ABC".
                sLine = (sLine & " ").Substring(I + 1)
                I = sLine.IndexOf("//")
                If I >= 0 Then sLine = sLine.Substring(0, I)
                Return sLine.Trim
            End If
        End If
        Return ""
    End Function
    Friend Function GetAircraftCfgItem(ByRef listAircraftCfg As List(Of String), _
                                       ByVal sSection As String, _
                                       ByVal sItem As String) As String
        Dim nSectionIndex As Integer
        Dim sData As String

        nSectionIndex = FindAircraftCfgSection(listAircraftCfg, sSection)
        sData = GetItem(listAircraftCfg, nSectionIndex, sItem)
        Return sData
    End Function
    Friend Function GetAIDataItem(ByRef listAircraftCfg As List(Of String), _
                                  ByVal sTitle As String, _
                                  ByVal sItem As String) As String
        Dim nSectionIndex As Integer
        Dim sData As String

        nSectionIndex = FindAIData(listAircraftCfg, sTitle)
        sData = GetItem(listAircraftCfg, nSectionIndex, sItem)
        Return sData
    End Function
    Friend Function GetAITitles(ByRef listAircraftCfg As List(Of String), _
                                ByRef listAircraft As List(Of String)) As Boolean
        Dim sTitle As String

        listAircraft.Clear()
        For I As Integer = 0 To listAircraftCfg.Count - 1
            If listAircraftCfg(I).StartsWith("[fltsim.", StringComparison.InvariantCultureIgnoreCase) Then
                sTitle = GetItem(listAircraftCfg, I, "title")
                If sTitle <> "" Then listAircraft.Add(sTitle)
            End If
        Next
        Return listAircraft.Count > 0
    End Function
    Friend Function IsAircraft(ByRef listAircraftCfg As List(Of String)) As Boolean
        Dim sCategory As String = GetAircraftCfgItem(listAircraftCfg, "[general]", "category").ToLower

        ' A file with no category item is also treated as an aircraft.
        Return sCategory = "" Or sCategory = "airplane" Or sCategory = "helicopter"
    End Function
    Friend Function GetCruiseSpeed(ByRef listAircraftCfg As List(Of String)) As String
        ' Val reads the leading number and gives 0 for a missing or non-numeric value, so the
        ' result is then "0".
        Return CStr(Val(GetAircraftCfgItem(listAircraftCfg, "[reference speeds]", "cruise_speed")))
    End Function
    Friend Function GetRegNo(ByVal sTitle As String, _
                             ByVal sVer As String) As String
        Dim listAircraftCfg As New List(Of String)
        ' Searches every aircraft folder for the title before reading its atc_id; "" means the
        ' title was not found.
        Dim sAircraftFolder As String = GetAircraftCfgByTitle(listAircraftCfg, sTitle, sVer)

        If sAircraftFolder <> "" Then
            Return GetAIDataItem(listAircraftCfg, sTitle, "atc_id")
        Else
            Return ""
        End If
    End Function
    Private Function SaveItem(ByRef listAircraftCfg As List(Of String), _
                               ByVal nSectionIndex As Integer, _
                               ByVal sItem As String, _
                               ByVal sData As String) As Boolean
        Dim nIndex As Integer
        Dim K As Integer

        ' Returns False only when FindItem gives 0, meaning no usable section or an empty item
        ' name.
        K = FindItem(listAircraftCfg, nSectionIndex, sItem)
        If K <> 0 Then
            sItem = sItem & " = " & sData
            If K < 0 Then
                ' Inserting at -K puts the new line just before the next section header, or at the
                ' end of the list.
                listAircraftCfg.Insert(-K, sItem)
            Else
                With listAircraftCfg(K)
                    nIndex = .IndexOf("//")
                    If nIndex >= 0 Then
                        ' Keeps any trailing "//" comment from the old line, separated from the
                        ' new value by padding; the old value itself is discarded.
                        sItem = sItem & "         " & .Substring(nIndex)
                    End If
                End With
                listAircraftCfg(K) = sItem
            End If
            Return True
        End If
        Return False
    End Function
    Friend Function SaveAircraftCfgItem(ByRef listAircraftCfg As List(Of String), _
                                        ByVal sSection As String, _
                                        ByVal sItem As String, _
                                        ByVal sData As String) As Boolean
        Dim nSectionIndex As Integer

        nSectionIndex = FindAircraftCfgSection(listAircraftCfg, sSection)
        Return SaveItem(listAircraftCfg, nSectionIndex, sItem, sData)
    End Function
    Friend Function SaveAIDataItem(ByRef listAircraftCfg As List(Of String), _
                                   ByVal sTitle As String, _
                                   ByVal sItem As String, _
                                   ByVal sData As String) As Boolean
        Dim nIndex As Integer

        ' An empty list returns False without a message; a title that is not found shows a
        ' message.
        If listAircraftCfg.Count > 0 Then
            nIndex = FindAIData(listAircraftCfg, sTitle)
            If nIndex >= 0 Then
                Return SaveItem(listAircraftCfg, nIndex, sItem, sData)
            Else
                MsgBox("Title not found in current ""aircraft.cfg"".")
                Return False
            End If
        End If
        Return False
    End Function
    Friend Function SaveAircraftCfg(ByVal sPath_ACFolder As String, _
                                ByRef listAircraftCfg As List(Of String)) As Boolean

        ' Overwrites the folder's aircraft.cfg with the edited lines in the same default encoding
        ' used for reading.
        Return WriteTextFile_List(sPath_ACFolder & "\aircraft.cfg", listAircraftCfg, System.Text.Encoding.Default)
    End Function
End Module
End Namespace
