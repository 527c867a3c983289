Imports System.IO

Namespace AIFP
Module Utilities

    ''' <summary>
    ''' The sector constants scale radians to sector indices in SectorFromPosition; changing them
    ''' changes every sector identifier.
    ''' </summary>
    Private Const TWO_PI As Double = 6.283185307179586
    Private Const HALF_PI As Double = 1.5707963267948966
    Private Const SECTORS_PER_RAD_EW As Double = 61.11549814728781
    Private Const SECTORS_PER_RAD_NS As Double = 81.48733086305042

#Region "File Names and Directories"

#Region "GetFileToOpen GetFileForSave BrowseFolders: provided by the GUI"

    Private Function MakeFileFilter(ByVal sTemplate As String, ByVal sType As String) As String

        Dim sFilter As String
        ' Filter text is pairs of "description|pattern". "*" offers flight plan text and compiled
        ' traffic files together in one entry.
        If (sType = "*") Then
            sFilter = "AIFP Files (Flightplans*.txt;Traffic*.bgl)|Flightplans*.txt;Traffic*.bgl"
        Else
            sFilter = sTemplate & "*." & sType
            sFilter = sTemplate & " files (" & sFilter & ")|" & sFilter & "|"
            If AIFP.bBackupFiles Then
                sFilter &= "Backup files (" & sTemplate & "*.bak)|" & sTemplate & "*.bak|"
            End If
            If sType.Equals("bgl", StringComparison.InvariantCultureIgnoreCase) Then
                sFilter &= "Other compiled files (*.bgl|*.bgl"
            Else
                sFilter &= "All ." & sType & " files (*." & sType & ")|*." & sType
            End If
        End If
        Return sFilter & "|All files (*.*)|*.*"
    End Function

    ''' <summary>
    ''' Get name of (existing) file to be opened
    ''' </summary>
    ''' <param name="sInitialDirectory">Directory presented to user: Contains default directory name</param>
    ''' <param name="bUpdate">Determines whethere sInitialDirectory should be updated after user chooses directory</param>
    ''' <param name="sTemplate">specifies prefix for template to be used to define file selection filter.  If empty the filter template is not applied</param>
    ''' <param name="sType">if empty then filter template is used and wildcard (*.*) file type is applied instead</param>
    ''' <returns>Entire file path selected by the user</returns>
    ''' <remarks></remarks>
    Friend Function GetFileToOpen(ByRef sInitialDirectory As String, _
                                  ByVal bUpdate As Boolean, _
                                  ByVal sTemplate As String, _
                                  ByVal sType As String, _
                                  ByRef sTitle As String) As String

        ' Display an Open dialog box.
        Dim openFileDialog1 As New OpenFileDialog()
        Dim sPath As String

        openFileDialog1.InitialDirectory = sInitialDirectory
        openFileDialog1.Filter = MakeFileFilter(sTemplate, sType)
        If sTitle <> "" Then
            openFileDialog1.Title = sTitle
        End If

        ' Show the Dialog.
        ' If the user clicked OK in the dialog, return the selected file.
        If openFileDialog1.ShowDialog() = DialogResult.OK Then
            sPath = openFileDialog1.FileName
            If bUpdate Then
                ParseFilePath(sPath, sInitialDirectory)
            End If
        Else
            sPath = ""
        End If

        openFileDialog1.Dispose()
        Return sPath

    End Function

    ''' <summary>
    ''' Get name of file to be saved (perhaps overwriting existing file of the same name)
    ''' </summary>
    ''' <param name="sInitialDirectory">Directory presented to user: Contains default directory name</param>
    ''' <param name="bUpdate">Determines whethere sInitialDirectory should be updated after user chooses directory</param>
    ''' <param name="sInitialFile">File name presented to user: Contains default file name</param>
    ''' <param name="sTemplate">specifies prefix for template to be used to define file selection filter.  If empty the filter template is not applied</param>
    ''' <param name="sType">if empty then filter template is used and wildcard (*.*) file type is applied instead</param>
    ''' <param name="callForCheck">if not empty then is expected to be a delegate that is called for verifying or adjusting the user supplied file name.</param>
    ''' <returns>Entire file path selected by the user</returns>
    ''' <remarks></remarks>
    Friend Function GetFileForSave(ByRef sInitialDirectory As String, _
                                   ByVal bUpdate As Boolean, _
                                   ByVal sInitialFile As String, _
                                   ByVal sTemplate As String, _
                                   ByRef sType As String, _
                                   ByVal bOverwrite As Boolean, _
                                   ByRef callForCheck As CheckSaveFileName, _
                                   ByRef sTitle As String) As String

        Dim sAlternatePath As String

        ' Display a Save dialog box.
        Dim saveFileDialog1 As New SaveFileDialog()
        Dim sPathSaved As String

        saveFileDialog1.InitialDirectory = sInitialDirectory
        saveFileDialog1.OverwritePrompt = bOverwrite
        ' RestoreDirectory puts the process's current directory back after the dialog closes.
        saveFileDialog1.RestoreDirectory = True
        saveFileDialog1.Filter = MakeFileFilter(sTemplate, sType)
        If sTitle <> "" Then
            saveFileDialog1.Title = sTitle
        End If
        If sInitialFile <> "" Then
            saveFileDialog1.FileName = sInitialFile
        Else
            ' Suggests the template prefix plus underscore as the name to complete.
            saveFileDialog1.FileName = sTemplate & "_"
        End If

        sPathSaved = ""
        While True
            If saveFileDialog1.ShowDialog() = DialogResult.OK Then
                If Not (callForCheck Is Nothing) Then
                    sAlternatePath = callForCheck(saveFileDialog1.FileName)
                ElseIf sTemplate <> "" Then
                    sAlternatePath = CheckSaveFileName_Standard(saveFileDialog1.FileName, sTemplate)
                Else
                    sAlternatePath = saveFileDialog1.FileName
                End If

                ' The callback's answer decides the loop. The same name, case-insensitive, is
                ' accepted. An empty string cancels. Any other name is put back into the dialog,
                ' which is shown again.
                If sAlternatePath.Equals(saveFileDialog1.FileName, StringComparison.InvariantCultureIgnoreCase) Then
                    sPathSaved = sAlternatePath
                    If bUpdate Then
                        ' ParseFilePath writes sInitialDirectory only if it is not Nothing.
                        ParseFilePath(sPathSaved, sInitialDirectory)
                    End If
                    Exit While
                ElseIf sAlternatePath = "" Then
                    Exit While
                Else
                    saveFileDialog1.FileName = sAlternatePath
                End If
            Else
                Exit While
            End If
        End While

        saveFileDialog1.Dispose()
        Return sPathSaved

    End Function

    ''' <summary>
    ''' Get name of existing directory containing files of interest
    ''' </summary>
    ''' <param name="sInitialDirectory">Directory presented to user: Contains default directory name</param>
    ''' <returns>Entire directory path selected by the user</returns>
    ''' <remarks></remarks>
    Friend Function BrowseFolders(ByRef sInitialDirectory As String, ByRef sDescription As String) As String
        ' Display a folder browser box.
        Dim folderBrowserDialog1 As New FolderBrowserDialog()
        Dim sPath As String = ""

        If sDescription <> "" Then
            folderBrowserDialog1.Description = sDescription
        End If

        folderBrowserDialog1.SelectedPath = sInitialDirectory

        If folderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            sPath = folderBrowserDialog1.SelectedPath
        End If

        folderBrowserDialog1.Dispose()
        Return sPath

    End Function

    Public Delegate Function CheckSaveFileName(ByVal sFile As String) As String

#End Region

    ''' <summary>
    ''' Takes a file path, directory path, or file name with or without a subdirectory and splits into
    ''' three parts: directory path, file name and file type
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <param name="sDirectory">If not null then is provided to user its value is ignored and its value is returned</param>
    ''' <param name="sFileName">If not null then is provided to user its value is ignored and its value is returned</param>
    ''' <param name="sFileType">If not null then is provided to user its value is ignored and its value is returned</param>
    ''' <remarks></remarks>
    Friend Sub ParseFilePath(ByRef sPath As String, ByRef sDirectory As String, Optional ByRef sFileName As String = Nothing, Optional ByRef sFileType As String = Nothing)
        Dim nLastSlash As Integer
        Dim sEntireFileName As String

        ' Each ByRef output is written only if the caller passed a non-Nothing value. When
        ' sFileType is given but the name has no dot, neither sFileType nor sFileName is changed.
        ' For example, "C:\d\f.txt" gives "C:\d", "f" and "txt".
        nLastSlash = sPath.LastIndexOfAny("\/".ToCharArray())
        If Not sDirectory Is Nothing Then
            If nLastSlash >= 0 Then
                sDirectory = sPath.Substring(0, nLastSlash)
            Else
                sDirectory = ""
            End If
        End If

        sEntireFileName = (sPath & " ").Substring(nLastSlash + 1).Trim()
        If Not sFileType Is Nothing Then
            nLastSlash = sEntireFileName.LastIndexOf(".")
            If nLastSlash >= 0 Then
                sFileType = (sEntireFileName & " ").Substring(nLastSlash + 1).Trim()
                If Not sFileName Is Nothing Then
                    sFileName = sEntireFileName.Substring(0, nLastSlash)
                End If
            End If
        Else
            sFileType = ""
            If Not sFileName Is Nothing Then
                sFileName = sEntireFileName
            End If
        End If

    End Sub

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <returns>FileName including file type</returns>
    ''' <remarks></remarks>
    Friend Function GetLastElement(ByRef sPath As String) As String
        ' Prepending "\" shifts the found index by one, so it points just past the last backslash
        ' (or "/") in sPath. With neither it is 0 and the whole string is returned. For example,
        ' "C:\a\b.txt" gives "b.txt".
        Return sPath.Substring(("\" & sPath).LastIndexOfAny("\/".ToCharArray()))
    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <returns>File type excluding leading dot</returns>
    ''' <remarks></remarks>
    Friend Function GetFileType(ByRef sPath As String) As String
        Dim nLastDot As Integer

        nLastDot = sPath.LastIndexOf(".")
        If nLastDot >= 0 Then
            Return (sPath & " ").Substring(sPath.LastIndexOf(".") + 1).Trim()
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Extracts the unique part of a file name where the common part is specified in ALL CAPS
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <param name="sStartsWith"></param>
    ''' <param name="bFileType">Indictes whether file type, if any, is appended to the unique pat</param>
    ''' <returns>Unique part if file name starts with common part </returns>
    ''' <remarks></remarks>
    Friend Function UniquePartOfFilename(ByRef sPath As String, ByVal sStartsWith As String, ByVal bFileType As Boolean) As String
        Dim nDot As Integer
        Dim sSuffix As String

        UniquePartOfFilename = ""
        sSuffix = ""
        If sStartsWith <> "" Then
            UniquePartOfFilename = GetLastElement(sPath)
            nDot = UniquePartOfFilename.LastIndexOf(".")
            If nDot >= 0 Then
                If bFileType Then
                    sSuffix = UniquePartOfFilename.Substring(nDot)
                End If
                UniquePartOfFilename = UniquePartOfFilename.Substring(0, nDot)
            End If
            ' The prefix match is case-insensitive. A name not starting with the prefix, or an
            ' empty prefix, yields "". For example, "C:\x\Flightplans_Test.txt" with "Flightplans"
            ' and bFileType gives "_Test.txt".
            If UniquePartOfFilename.StartsWith(sStartsWith, System.StringComparison.InvariantCultureIgnoreCase) Then
                UniquePartOfFilename = UniquePartOfFilename.Substring(sStartsWith.Length) + sSuffix
            Else
                UniquePartOfFilename = ""
            End If
        End If
    End Function

    ''' <summary>
    ''' Checks that AIFP files are saved with names of the general form: 1) "TYPE.TXT" or 2) "TYPE_WhateverFilename.TXT"
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <param name="sTemplate">Divine (expected) file prefix: without trailing underscore for "complete sets" and otherwise with trailing underscore</param>
    ''' <returns>Adjusted file path based on responses from a couple of message boxes</returns>
    ''' <remarks></remarks>
    Public Function CheckSaveFileName_Standard(ByVal sPath As String, ByVal sTemplate As String) As String
        Dim nResponse As Integer
        Dim sDirectory As String = ""
        Dim sFileName As String = ""
        Dim sMsg As String

        ' sFileType is left Nothing, so sFileName receives the whole name including its extension.
        ' sDirectory and sFileName start as "" because ParseFilePath fills only outputs that are
        ' not Nothing.
        ParseFilePath(sPath, sDirectory, sFileName)
        If Not sFileName.StartsWith(sTemplate, StringComparison.InvariantCultureIgnoreCase) Then

            If sTemplate = "Flightplans" Then
                ' MsgBox returns 6 for Yes, 7 for No and 2 for Cancel. Yes here means saving under
                ' the entered name, so it is turned into No and the path stays unchanged; No asks
                ' whether to prepend instead.
                nResponse = MsgBox("Companion aircraft and airport files cannot be saved under this name.  " & _
                                   "Do you wish to save just the flight plan file?", vbYesNo)
                If nResponse = 7 Then
                    nResponse = MsgBox("Prepend entered file name with """ & sTemplate & "_""?", _
                                    vbYesNoCancel)
                ElseIf nResponse = 6 Then
                    nResponse = 7
                End If
            Else
                If sTemplate = "Traffic" Then
                    sMsg = "Compiled traffic"
                Else
                    ' This replaces the first letter of the template with "A" and lowercases the
                    ' rest; for example, "Airports" gives "Airports text".
                    sMsg = "A" & (sTemplate & "  ").Substring(1).Trim().ToLower() & " text"
                End If
                nResponse = MsgBox(sMsg & " files are usually have names begining with """ & _
                                    sTemplate & """." & _
                                    "  Do you wish this name to be prepended?", vbYesNoCancel)
            End If
            ' Cancel returns "", which makes GetFileForSave stop without a file. Yes prepends the
            ' template and an underscore, and the extension is kept. No leaves the path as
            ' entered.
            If nResponse = 2 Then
                sPath = ""
            ElseIf nResponse = 6 Then
                sPath = sDirectory & "\" & sTemplate & "_" & sFileName
            End If
        End If

        Return sPath
    End Function

#End Region

#Region "File and Array File IO"

#Region " Text File "

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <param name="sFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ReadTextFile(ByVal sPath As String, ByRef sFile() As String) As Boolean
        If My.Computer.FileSystem.FileExists(sPath) Then
            Try
                ' Lines are split on CR/LF only, so a trailing CR/LF leaves an empty last element.
                ' ASCII decoding turns any byte above 127 into "?".
                sFile = Split(My.Computer.FileSystem.ReadAllText(sPath, System.Text.Encoding.ASCII), vbCrLf)
                Return True
            Catch ex As Exception
                MsgBox("Unable to read " & sPath & vbCrLf & ex.Message)
            End Try
        End If
        Return False
    End Function

    ''' <summary>
    ''' Writes the text to the file, backing up an existing file first when backups are enabled.
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <param name="sFile"></param>
    ''' <returns>boolean indicating whether successful or not</returns>
    ''' <remarks></remarks>
    Friend Function WriteTextFile(ByVal sPath As String, ByRef sFile As String) As Boolean
        If BackupFile(sPath) Then
            Try
                My.Computer.FileSystem.WriteAllText(sPath, sFile, False, System.Text.Encoding.ASCII)
                Return True
            Catch ex As Exception
                MsgBox("Unable to write " & sPath & vbCrLf & ex.Message)
            End Try
        End If

        Return False
    End Function
#End Region

    Friend Function ShellOpen(ByVal sPath As String) As Process
        ' Opens a document with the desktop's default program; off Windows the path goes to
        ' xdg-open, since Process.Start(document) is refused there; its "\" become "/", as
        ' MONO_IOMAP does not reach another program.
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then Return Process.Start(sPath)
        Return Process.Start("xdg-open", """" & sPath.Replace("\", "/") & """")
    End Function

#Region " Text File (List): Line Oriented "

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <param name="listFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function ReadTextFile_List(ByVal sPath As String, ByRef listFile As List(Of String), Optional ByVal enc As System.Text.Encoding = Nothing) As Boolean
        Dim fileIO As StreamReader = Nothing

        ReadTextFile_List = False

        If My.Computer.FileSystem.FileExists(sPath) Then
            Try
                fileIO = My.Computer.FileSystem.OpenTextFileReader(sPath, If(enc, System.Text.Encoding.ASCII))
                While Not fileIO.EndOfStream
                    ' Lines are appended to whatever listFile already holds, trimmed. listFile
                    ' must not be Nothing. A missing file returns False with no message.
                    listFile.Add(fileIO.ReadLine.Trim)
                End While
                Return True
            Catch ex As Exception
                MsgBox("Unable to read " & sPath & vbCrLf & ex.Message)

            Finally
                If fileIO IsNot Nothing Then
                    fileIO.Close()
                    fileIO.Dispose()
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' Writes the list line by line, backing up an existing file first when backups are enabled.
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <param name="listFile"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function WriteTextFile_List(ByVal sPath As String, ByRef listFile As List(Of String), Optional ByVal enc As System.Text.Encoding = Nothing) As Boolean
        Dim fileIO As StreamWriter = Nothing
        Dim sLine As String

        WriteTextFile_List = False

        If BackupFile(sPath) Then
            Try
                fileIO = My.Computer.FileSystem.OpenTextFileWriter(sPath, False, If(enc, System.Text.Encoding.ASCII))
                For Each sLine In listFile
                    fileIO.WriteLine(sLine)
                Next
                Return True
            Catch ex As Exception
                MsgBox("Unable to write " & sPath & vbCrLf & ex.Message)

            Finally
                If fileIO IsNot Nothing Then
                    fileIO.Close()
                    fileIO.Dispose()
                End If
            End Try
        End If

    End Function
#End Region

#Region "Data File (buffer-oriented)"

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <param name="buffer"></param>
    ''' <param name="nOffset"></param>
    ''' <param name="nBytesToRead"></param>
    ''' <returns>Success or failure</returns>
    ''' <remarks></remarks>
    Friend Function ReadDataFile(ByVal sPath As String, ByVal buffer() As Byte, ByVal nOffset As Long, ByVal nBytesToRead As Integer) As Boolean
        Dim fileIO As FileStream = Nothing

        ReadDataFile = False

        If sPath <> "" Then
            Try
                If File.Exists(sPath) Then
                    fileIO = File.OpenRead(sPath)
                    If fileIO IsNot Nothing Then
                        ' Success needs at least one byte read, not all nBytesToRead. buffer must
                        ' hold nBytesToRead bytes from index 0.
                        If (nOffset = 0 OrElse fileIO.Seek(nOffset, SeekOrigin.Begin) = nOffset) AndAlso fileIO.Read(buffer, 0, nBytesToRead) > 0 Then
                            Return True
                        End If
                    End If
                Else
                    ' Unlike the text readers, a missing file is reported to the user here.
                    MsgBox("File """ & sPath & """ does not exist.")
                End If
            Catch ex As Exception
                MsgBox("Unable to read """ & sPath & """." & vbCrLf & ex.Message)
            Finally
                If fileIO IsNot Nothing Then
                    fileIO.Close()
                    fileIO.Dispose()
                End If
            End Try
        End If
    End Function

    ''' <summary>
    ''' 
    ''' </summary>
    ''' <param name="sPath"></param>
    ''' <param name="buffer"></param>
    ''' <param name="nOffset"></param>
    ''' <param name="nBytesToRead"></param>
    ''' <returns>Success or failure</returns>
    ''' <remarks></remarks>
    Friend Function WriteDataFile(ByVal sPath As String, ByVal buffer() As Byte, ByVal nOffset As Long, ByVal nBytesToRead As Integer) As Boolean
        Dim fileIO As FileStream = Nothing

        WriteDataFile = False

        If (sPath <> "") AndAlso BackupFile(sPath) Then

            'Protection against write failure
            Try
                If File.Exists(sPath) Then
                    ' OpenWrite does not truncate, so only bytes in the written range change and
                    ' any later bytes stay. Only existing files are written.
                    fileIO = File.OpenWrite(sPath)
                    If fileIO IsNot Nothing Then
                        If nOffset = 0 OrElse fileIO.Seek(nOffset, SeekOrigin.Begin) = nOffset Then
                            fileIO.Write(buffer, 0, nBytesToRead)
                            ' This is true if any bytes were written past nOffset. nBytesToRead is
                            ' the count written from the start of buffer.
                            Return fileIO.Position > nOffset
                        End If
                    End If
                Else
                    MsgBox("File """ & sPath & """ does not exist.")
                End If
            Catch ex As Exception
                MsgBox("Unable to write """ & sPath & """." & vbCrLf & ex.Message)
            Finally
                If fileIO IsNot Nothing Then
                    fileIO.Close()
                    fileIO.Dispose()
                End If
            End Try
        End If
    End Function

    Friend Function BackupFile(ByRef sPath As String) As Boolean
        Dim nLastDot As Integer
        Dim sBackupPath As String

        Try
            ' With backups off, or no existing file, there is nothing to copy and the write may go
            ' ahead. Each backup overwrites the previous .bak of the same base name. A failed copy
            ' returns False, and every writer then skips the write.
            If AIFP.bBackupFiles AndAlso My.Computer.FileSystem.FileExists(sPath) Then
                nLastDot = sPath.LastIndexOf(".")
                If nLastDot >= 0 Then
                    sBackupPath = (sPath & " ").Substring(0, nLastDot).Trim() + ".bak"
                Else
                    sBackupPath = sPath + ".bak"
                End If
                My.Computer.FileSystem.CopyFile(sPath, sBackupPath, True)
            End If
            Return True
        Catch ex As Exception
            MsgBox("Unable to write " & sPath & vbCrLf & ex.Message)
        End Try

        Return False

    End Function



#End Region

#End Region

#Region "Lists Message and Output"

#Region "Unique List Additions"

    ''' <summary>
    ''' Adds an integer to a list only if the integer does not already exist in the list
    ''' </summary>
    ''' <param name="list">List of integers</param>
    ''' <param name="nItem">Integer (item) to be added to list</param>
    ''' <returns>True if item added to list and false if the item is already contained in list</returns>
    ''' <remarks></remarks>
    Friend Function MakeUniqueList_Int(ByRef list As List(Of Integer), ByVal nItem As Integer) As Boolean
        Dim nLoc As Integer

        ' A Nothing list falls through and returns the default False.
        If Not list Is Nothing Then
            ' The list must already be sorted ascending, or BinarySearch gives meaningless
            ' positions. A negative result is the complement of the insertion point. For example,
            ' searching [2, 5, 9] for 7 returns -3, and -(-3) - 1 = 2.
            nLoc = list.BinarySearch(nItem)
            If nLoc < 0 Then
                list.Insert(-nLoc - 1, nItem)
            End If
            Return (nLoc < 0)
        End If
    End Function

    ''' <summary>
    ''' Adds a string to a list only if the string does not already exist in the list
    ''' </summary>
    ''' <param name="list">List of strings</param>
    ''' <param name="sItem">String (item) to be added to list</param>
    ''' <returns>True if item added to list and false if the item is already contained in list</returns>
    ''' <remarks></remarks>
    Friend Function MakeUniqueList_Str(ByRef list As List(Of String), ByVal sItem As String) As Boolean
        Dim nLoc As Integer

        If Not (list Is Nothing) Then
            ' The list must be sorted with the same AsciiCompare, or the insertion point is wrong.
            nLoc = list.BinarySearch(sItem, New AIFP.AsciiCompare())
            If nLoc < 0 Then
                list.Insert(-nLoc - 1, sItem)
            End If
            Return (nLoc < 0)
        End If
    End Function

#End Region

#Region "Message"

    ''' <summary>
    ''' Produces a message listing items in a list
    ''' </summary>
    ''' <param name="list">List of strings composing message</param>
    ''' <param name="bList">If true, then list is outputed as a list seperated by CR/LFs; if false the list is outputed as a single line of coma- or and-seperated items</param>
    ''' <returns>List in message format and sorted in ascending ASCII order</returns>
    ''' <remarks></remarks>
    Friend Function UniqueListMsg(ByRef list As List(Of String), ByVal bList As Boolean) As String
        Dim nLast As Integer
        Dim nIndexMsg As Integer
        Dim sAnd As String

        UniqueListMsg = ""
        nLast = list.Count() - 1
        If nLast >= 0 Then
            ' This sorts the caller's list in place. For example, {"c", "a", "b"} becomes "a, b
            ' and c"; a single item is returned alone.
            list.Sort(New AIFP.AsciiCompare())
            If bList Then
                ' The list form starts with a line break, so the items begin on their own line
                ' after any preceding text.
                UniqueListMsg = vbCrLf
                For nIndexMsg = 0 To nLast
                    UniqueListMsg &= vbCrLf & list(nIndexMsg).Trim
                Next
            Else
                For nIndexMsg = 0 To nLast
                    If nIndexMsg > 0 Then
                        If nIndexMsg = nLast Then
                            sAnd = " and "
                        Else
                            sAnd = ", "
                        End If
                    Else
                        sAnd = ""
                    End If
                    UniqueListMsg &= sAnd & list(nIndexMsg).Trim
                Next
            End If
        End If
    End Function

    ''' <summary>
    ''' Produces a message listing items in a list
    ''' </summary>
    ''' <param name="list">List of integers composing message</param>
    ''' <param name="bList">If true, then list is outputed as a list seperated by CR/LFs; if false the list is outputed as a single line of coma- or and-seperated items</param>
    ''' <returns>List in message format and sorted in ascending order</returns>
    ''' <remarks></remarks>
    Friend Function UniqueListMsg(ByRef list As List(Of Integer), ByVal bList As Boolean) As String
        Dim nLast As Integer
        Dim nIndexMsg As Integer
        Dim sAnd As String

        UniqueListMsg = ""
        nLast = list.Count() - 1
        If nLast >= 0 Then
            list.Sort()
            If bList Then
                UniqueListMsg = vbCrLf
                For nIndexMsg = 0 To nLast
                    UniqueListMsg &= vbCrLf & list(nIndexMsg)
                Next
            Else
                For nIndexMsg = 0 To nLast
                    If nIndexMsg > 0 Then
                        If nIndexMsg = nLast Then
                            sAnd = " and "
                        Else
                            sAnd = ", "
                        End If
                    Else
                        sAnd = ""
                    End If
                    UniqueListMsg &= sAnd & list(nIndexMsg)
                Next
            End If
        End If
    End Function

    Friend Function MsgNewLine(ByVal nItem As Integer, ByVal sItem As String) As String
        Return vbCrLf & vbCrLf & sItem & nItem
    End Function

#End Region

#Region " Long Message Output"

    ''' <summary>
    ''' Show a long message differently depending on how long it is.
    ''' </summary>
    ''' <param name="sMsg"></param>
    ''' <param name="sTitle"></param>
    ''' <remarks></remarks>
    Friend Sub OutputLongMsg(ByRef sMsg As String, _
                             ByRef sTitle As String, _
                             ByRef sTitleBar As String, _
                             ByRef listMissingACs As List(Of Integer), _
                             ByRef listMissingAPs As List(Of String), _
                             ByRef sAP As String)
        If sMsg.Length >= 5 Then
            ' The first four characters are skipped when testing. A blank line after them, or a
            ' length over 256, sends the message to the report window.
            If sMsg.Substring(4).IndexOf(vbCrLf & vbCrLf) >= 0 OrElse sMsg.Length > 256 Then
                'A long message (REPORT) is shown in the report window
                Report.ShowReport(sMsg, sTitle, sTitleBar, listMissingACs, listMissingAPs, sAP)
            Else
                'A brief success message or failure message
                If sMsg.Length > 5 Then
                    If sTitle <> "" Then
                        MsgBox(sTitle & sMsg)
                    Else
                        MsgBox(sMsg.Substring(4))
                    End If
                End If
            End If
        End If
    End Sub

#End Region

#End Region

#Region "Time"

#Region "Parameters"

    ''' <summary>
    ''' Parses a time string: result in minutes
    ''' </summary>
    ''' <param name="sTime"></param>
    ''' <returns>Time in minutes, or -2500 if the time is invalid</returns>
    ''' <remarks></remarks>
    Friend Function TimeValue(ByVal sTime As String, ByVal nRepeat As Integer) As Integer
        Dim nNextColon As Integer
        Dim nTimeDayMinute As Integer
        Dim nTimeDay As Integer
        Dim nField As Integer
        Dim nIndex As Integer
        Dim nIndexTime As Integer() = New Integer(2) {}

        nTimeDay = GetDayPrefix(sTime)
        ' GetDayPrefix returns the digit before the slash. A digit 7-9 makes the string invalid,
        ' and -1 means there is no day prefix.
        If nTimeDay <= 6 Then
            If nTimeDay >= 0 Then
                ' This drops everything up to and including the first slash.
                sTime = (sTime & " ").Substring(sTime.IndexOf("/") + 1).Trim()
            End If
            ' A two-digit hour followed by a colon is required. Anything else falls through to the
            ' -2500 result.
            If sTime.Length >= 5 And sTime.IndexOf(":") = 2 Then

                nNextColon = 0
                For nIndex = 0 To 2

                    ' Val reads only the leading digits, so "45:40" yields 45.
                    nIndexTime(nIndex) = CInt(Val(sTime.Substring(nNextColon)))
                    nField = sTime.Substring(nNextColon).IndexOf(":")
                    If nField = -1 Then
                        'we are done
                        Exit For
                    End If

                    'prepare the offset for next element of nIndexTime()
                    nNextColon += nField + 1
                Next

                ' nIndex is 3 only if the loop ran out without reaching a field with no colon
                ' after it, which means a colon followed the third field. Such strings are
                ' rejected.
                If nIndex <= 2 Then
                    ' More than 30 seconds rounds up to the next minute. The carry runs through
                    ' hours and, when a day prefix exists, through the day of week (day 6 wraps to
                    ' 0). For example, "2/13:45:40" gives 13:46 on day 2, which is 826 + 2*1440 =
                    ' 3706 minutes.
                    If nIndex = 2 AndAlso nIndexTime(2) > 30 Then
                        nIndexTime(1) += 1
                        If nIndexTime(1) > 59 Then
                            nIndexTime(1) = 0
                            nIndexTime(0) += 1
                            If nIndexTime(0) = 24 Then
                                nIndexTime(0) = 0
                                If nTimeDay >= 0 Then
                                    nTimeDay += 1
                                    If nTimeDay = 7 Then
                                        nTimeDay = 0
                                    End If
                                End If
                            End If
                        End If
                    End If

                    ' Return The RepeatTime Increment
                    nTimeDayMinute = nIndexTime(0) * 60 + nIndexTime(1)
                    If nTimeDay >= 0 Then
                        nTimeDayMinute += AIFP.MINS_DAY * nTimeDay
                    Else
                        nNextColon += 2
                        ' Without a day prefix, a '+' or '-' right after the last field is
                        ' followed by one digit; that signed number times nRepeat is added.
                        ' nNextColon + 2 is the character just past that two-digit field. A weekly
                        ' repeat is counted as one day here.
                        If "+-".IndexOf((sTime & " ").Chars(nNextColon)) >= 0 Then
                            If nRepeat = AIFP.WEEK_IN_MINUTES Then
                                nRepeat = AIFP.MINS_DAY
                            End If
                            nTimeDayMinute += Val(sTime.Substring(nNextColon, 2)) * nRepeat
                        End If
                    End If

                    Return nTimeDayMinute
                End If
            End If
        End If

        Return -2500

    End Function

    ''' <summary>
    ''' Starting day of the week (SUN = 0)
    ''' </summary>
    ''' <param name="sTime"></param>
    ''' <returns>-1 if the time does not contain a day number</returns>
    ''' <remarks></remarks>
    Friend Function GetDayPrefix(ByVal sTime As String) As Integer
        Dim nSlash As Integer

        nSlash = sTime.IndexOf("/")
        If nSlash >= 1 Then
            'a slash preceeded by a digit is considered a day (prefix)
            Return Val(sTime.Chars(nSlash - 1))
        Else
            Return -1
        End If
    End Function

    ''' <summary>
    ''' Evaluate a time value and adjust based on UTC offset data.  
    ''' </summary>
    ''' <param name="nTimeMin">Time value to adjust</param>
    ''' <param name="nAdjust">Additional time offset.  Negative values are allowed</param>
    ''' <param name="nUTCOffset_Std">UTC offset (number of hours west of UTC time) during normal non-daylight saving time</param>
    ''' <param name="nUTCOffset_Sum">UTC offset (number of hours west of UTC time) during daylight saving time</param>
    ''' <param name="nRepeat">Interval between scheduled events</param>
    ''' <param name="bShowDay">Indicates that a time label containing day number should be prepended</param>
    ''' <returns>Formatted time</returns>
    ''' <remarks></remarks>
    Function FormatTime(ByVal nTimeMin As Integer, _
                        ByVal nAdjust As Integer, _
                        ByVal nUTCOffset_Std As Integer, _
                        ByVal nUTCOffset_Sum As Integer, _
                        ByVal nRepeat As Integer, _
                        ByVal bShowDay As Boolean) As String

        Dim nDays As Integer
        Dim nHours As Integer
        Dim sAdjust As String = ""
        Dim sDay As String = ""

        'Adjust for time zone offset and normalize to the repeat interval
        nTimeMin = AIFP.NormalizeTime(AIFP.AdjustForTimeZone_Time(nTimeMin, False, nUTCOffset_Std, nUTCOffset_Sum), nRepeat)
        'strip off the day number if we do not consider days; we add it in manually if bShowDay is true
        If Not bShowDay Then
            ' Without bShowDay only the minute of the day is kept, and the day is added back
            ' manually if requested.
            nTimeMin = nTimeMin Mod AIFP.MINS_DAY
        End If

        nTimeMin = nTimeMin + nAdjust

        ' nDays is the period used to split the time. With bShowDay and a weekly repeat, 3706
        ' minutes gives day 2 and 826 minutes, formatted as "2/13:46".
        If nRepeat <= AIFP.MINS_DAY Then 'repeat less than a day 
            nDays = nRepeat
        Else 'repeat more than 1 day
            nDays = AIFP.MINS_DAY
        End If

        ' VB's \ truncates toward zero and Mod takes the sign of the dividend, so a negative time
        ' leaves a negative remainder. For example, with nRepeat = 1440, a time of 30 and nAdjust
        ' = -60, the values are -30, 0 and -30, which become 1410 and -1 below and give "23:30-1".
        nHours = nTimeMin \ nDays
        nTimeMin = nTimeMin Mod nDays
        If bShowDay Then
            sDay = nHours & "/"
        Else
            If nTimeMin < 0 Then
                nTimeMin = nTimeMin + nDays
                nHours -= 1
            End If
            ' The period offset is shown only when an adjustment was applied and it moved the time
            ' out of the base period.
            If nAdjust <> 0 AndAlso nHours <> 0 Then
                If nHours > 0 Then
                    sAdjust = "+"
                Else
                    sAdjust = ""
                End If
                sAdjust = sAdjust & Format(nHours, "0")
            Else
                sAdjust = ""
            End If
        End If

        Return sDay & Format(nTimeMin \ 60, "00") & ":" & Format(nTimeMin Mod 60, "00") & sAdjust

    End Function

#End Region

#End Region

#Region "Distance, Heading, and Sector"

    ''' <summary>
    '''     Calculates the Great-Circle Distance and Heading between two coordinates.
    ''' </summary>
    ''' <remarks>
    '''     All coordinates are in radians; distance and heading are returned in radians.
    ''' </remarks>
    Public Sub GreatCircle(ByVal Lat_Orig As Double, ByVal Lon_Orig As Double, _
                        ByVal Lat_Dest As Double, ByVal Lon_Dest As Double, _
                        ByRef nDistance As Double, ByRef nHeading As Double, ByVal bHeading As Boolean)

        'Using spherical trignometry: cos(c) = sin(a)sin(b) + cos(a)cos(b)cos(C)
        'where C is the delta longitude
        Dim SE As Double
        Dim S1 As Double
        Dim S2 As Double
        Dim C1 As Double
        Dim C2 As Double
        Dim Cc As Double

        Cc = Lon_Dest - Lon_Orig
        'Compute cos(c) 
        S1 = Math.Sin(Lat_Orig)
        S2 = Math.Sin(Lat_Dest)
        C1 = Math.Cos(Lat_Orig)
        C2 = Math.Cos(Lat_Dest)
        SE = S1 * S2 + C1 * C2 * Math.Cos(-(Cc))

        ' Clamp to the valid Acos range
        If SE > 1 Then
            SE = 1
        ElseIf SE < -1 Then
            SE = -1
        End If

        nDistance = Math.Acos(SE)

        If (bHeading) Then
            'Origin at a pole
            If C1 < 0.00001 Then
                If (Lat_Orig > 0) Then
                    nHeading = Math.PI
                Else
                    nHeading = TWO_PI
                End If
            Else
                'cos(b) = (cos(c) - sin(a)sin(c)) / (sin(c)cos(a))
                SE = (S2 - S1 * Math.Cos(nDistance)) / (Math.Sin(nDistance) * C1)
                ' Clamp to the valid Acos range
                If SE > 1 Then
                    SE = 1
                ElseIf SE < -1 Then
                    SE = -1
                End If

                nHeading = Math.Acos(SE)

                ' The Arc-Cos function is always positive, so the sign of the
                ' sine of the negative delta longitude determines the quadrant.
                If (Math.Sin(-(Cc)) >= 0) Then
                    nHeading = TWO_PI - nHeading
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Given an airport ICAO code, the routine returns the airport coordinates
    ''' </summary>
    ''' <param name="sICAO">ICAO ID of airport</param>
    ''' <param name="listAP">List of APLIstItems containing, ICAO ID and their coordinates</param>
    ''' <param name="nLat">Latitude of airport with matching ICAO ID</param>
    ''' <param name="nLon">Longitude of airport with matchine ICAO ID</param>
    ''' <returns>flase if the airport is not listAP else true</returns>
    ''' <remarks></remarks>
    Friend Function GetAirportPosition(ByVal sICAO As String, ByRef listAP As List(Of APListItem), ByRef nLat As Double, ByRef nLon As Double) As Boolean
        Dim apSearch As New APListItem
        Dim nIndex As Integer

        apSearch.ICAO = sICAO
        ' listAP must be sorted by Compare_ICAO. When the code is not found the function returns
        ' False and nLat and nLon are left unchanged.
        nIndex = listAP.BinarySearch(apSearch, New Compare_ICAO)
        If nIndex >= 0 Then
            nLat = listAP(nIndex).Latitude
            nLon = listAP(nIndex).Longitude
            Return True
        End If

    End Function

    ''' <summary>
    ''' Given a position, the routine calculates the identifier of the sector containing it.
    ''' </summary>
    ''' <param name="nLat"></param>
    ''' <param name="nLon"></param>
    ''' <returns>Sector identifier</returns>
    ''' <remarks>
    ''' The upper 16 bits hold the latitude index and the lower 16 bits the longitude index.
    ''' </remarks>
    Friend Function SectorFromPosition(ByRef nLat As Double, ByRef nLon As Double) As UInt32
        ' Latitude is counted southward from the north pole and longitude eastward from -PI, so
        ' both products are non-negative for valid radians. Fix truncates, which puts each
        ' position into the cell whose lower edge it has passed. The latitude index is shifted
        ' into the upper 16 bits and the longitude index fills the lower 16.
        Return (CUInt(Fix((HALF_PI - nLat) * SECTORS_PER_RAD_NS)) << 16) + CUShort(Fix((Math.PI + nLon) * SECTORS_PER_RAD_EW))
    End Function

    ''' <summary>
    ''' Given a distance, a bearing, and a position the routine calculates the sector of the position which is at that distance and bearing from the given position
    ''' </summary>
    ''' <param name="nLat"></param>
    ''' <param name="nLon"></param>
    ''' <param name="nDist"></param>
    ''' <param name="nHeading"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Friend Function SectorFromDistAndHeading(ByRef nLat As Double, ByRef nLon As Double, ByRef nDist As Double, ByRef nHeading As Double) As UInt32

        Dim S1 As Double
        Dim C1 As Double
        Dim S2 As Double
        Dim SE As Double
        Dim nLonNew As Double
        Dim Co As Double
        Dim Ce As Double

        S1 = Math.Sin(nLat)
        C1 = Math.Cos(nLat)
        S2 = Math.Sin(nDist)
        SE = Math.Cos(nDist)

        ' This is the sine of the destination latitude. Rounding can push it slightly past +/-1,
        ' where Asin would return NaN, so it is clamped first.
        Co = S1 * SE + C1 * S2 * Math.Cos(nHeading)
        If Co > 1 Then
            Co = 1
        ElseIf Co < -1 Then
            Co = -1
        End If

        Ce = Math.Asin(Co)

        ' Atan2 gives the longitude change, signed and in -PI..PI, even when the path crosses a
        ' pole.
        Co = Math.Atan2(Math.Sin(nHeading) * S2 * C1, SE - S1 * Math.Sin(Ce))

        'Normalize the longitude to the range -PI..PI
        nLonNew = Math.IEEERemainder(nLon + Co + Math.PI, TWO_PI) - Math.PI
        If nLonNew > Math.PI Then
            nLonNew = nLonNew - TWO_PI
        ElseIf nLonNew < -(Math.PI) Then
            nLonNew = nLonNew + TWO_PI
        End If

        Return SectorFromPosition(Ce, nLonNew)

    End Function


#End Region

End Module
End Namespace
