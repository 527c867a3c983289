Namespace WindowsApplication1
Public Class CompileDialog
    ''' <summary>
    ''' Must be assigned before the dialog is shown; Load reads it at once and each compile writes
    ''' its settings back to it.
    ''' </summary>
    Public myCaller As FlightPlanner
    ''' <summary>
    ''' Output directory without a trailing backslash; Compile stays disabled while it is empty.
    ''' </summary>
    Dim strFilePath = ""

    Private Sub Compile_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' If called from FlightPlanner via the Compile Again button, then agument is set
        ' Compile and we're finished
        If myCaller.fCompileAgain And (myCaller.strLastCompile_File <> "") Then
            ' Repeats the previous compile with the stored settings and closes without showing the
            ' controls.
            Compile(myCaller.strLastCompile_File, myCaller.strLastCompile_Path, (myCaller.strLastCompile_FSVer = "FSX"), myCaller.fLastCompile_FSXDays, myCaller.fLastCompile_Suffix)
            Me.Close()
            Exit Sub
        End If

        strFilePath = myCaller.strLastTfcFileDir
        If (strFilePath <> "") And (myCaller.strCurrentFPFile <> "") Then
            ' Default file to compile is the working directory and Traffic name
            Dim iIndex As Integer
            Dim strTfcFile As String
            Dim strFPFile As String
            Dim strExt As String
            ' Prefixing "\" makes the result the start of the file name in the unprefixed path, or
            ' 1 when there is no backslash: "C:\W\Flightplans_abc.txt" gives 6.
            iIndex = InStrRev("\" & myCaller.strCurrentFPFile, "\")
            If UCase(Mid(myCaller.strCurrentFPFile, iIndex, 11)) = "FLIGHTPLANS" Then
                strTfcFile = Mid(myCaller.strCurrentFPFile, iIndex + 11)
                ' The "." prefix likewise yields the extension without its dot ("_abc.txt" gives
                ' "txt"); the comparison below is case-sensitive.
                strExt = Mid(strTfcFile, InStrRev("." & strTfcFile, "."))
                If strExt = "txt" Then
                    ' Drops "txt" but keeps the dot, so "_abc.txt" becomes "Traffic_abc.bgl".
                    tbFile.Text = myCaller.strLastTfcFileDir & "\Traffic" & Mid(strTfcFile, 1, Len(strTfcFile) - 3) & "bgl"
                End If
            End If
        End If
        rbFS9.Checked = (myCaller.strLastCompile_FSVer = "FS9")
        rbFSX.Checked = (myCaller.strLastCompile_FSVer = "FSX")
        chkSuffix.Checked = myCaller.fLastCompile_Suffix
        ' Runs after the radio buttons are set so that a "_FS9" or "_FSX" file name overrides the
        ' stored version.
        EnableButtons()
    End Sub

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' Call the Windows FileSaveAs dialog window to select a file for the compiled
        ' flightplan file.

        Dim strFile As String
        Dim strFPFile As String = ""
        Dim fVaildFile As Boolean = False
        Dim iIndex As Integer

        strFile = ""
        ' Activate the FileSaveAs Dialog for user to select a file to save compile output to

        ' Create & show the Windows File Save As dialog
        Dim dlgSaveAs As New SaveFileDialog()
        dlgSaveAs.InitialDirectory = myCaller.strLastTfcFileDir
        dlgSaveAs.FileName = tbFile.Text
        dlgSaveAs.Filter = "Traffic files (Traffic*.bgl)|Traffic*.bgl|All compiled files (*.bgl)|*.bgl"
        dlgSaveAs.OverwritePrompt = True
        ' Answering No below reopens the file dialog; only a "Traffic" name, Yes or Cancel leaves
        ' the loop.
        While dlgSaveAs.ShowDialog = System.Windows.Forms.DialogResult.OK
            strFPFile = dlgSaveAs.FileName
            iIndex = InStrRev("\" & strFPFile, "\")
            strFile = Mid(strFPFile, iIndex)
            If UCase(Mid(strFile, 1, 7)) = "TRAFFIC" Then
                fVaildFile = True
                Exit While
            End If
            fVaildFile = True

            ' iIndex is reused here for the message box answer.
            iIndex = MsgBox("Compiled traffic is saved in files with names begining with ""Traffic"".  Do you wish this name to be prepended?", vbYesNoCancel)
            If iIndex = vbCancel Then strFile = "" : Exit While
            If iIndex <> vbNo Then
                strFile = "Traffic_" & strFile
                Exit While
            End If
        End While

        If strFile <> "" Then
            ' Directory without trailing backslash: "C:\T\Traffic_x.bgl" gives "C:\T".
            strFilePath = Mid(strFPFile, 1, InStrRev("\" & strFPFile, "\") - 2)
            ' Save last file path
            myCaller.strLastTfcFileDir = strFilePath
            ' User selected a file or made changes to the filename, so update the textbox
            tbFile.Text = strFile
        End If

        EnableButtons()
        Exit Sub
    End Sub

    Private Sub EnableButtons()
        Dim strFile As String = tbFile.Text
        Dim iIndex As Integer
        btnCompile.Enabled = (((UCase(Mid(strFile, InStrRev("\" & strFile, "\"), 7)) = "TRAFFIC") And (strFilePath <> "")))

        ' Keeps the text after the last "_FS", ignoring case: "Traffic_a_FSX.bgl" gives "X.BGL".
        ' With no "_FS" the whole name remains.
        strFile = UCase(Mid(strFile, InStrRev("_FS" & UCase(strFile), "_FS")))
        chkSuffix.Enabled = ((strFile <> "9.BGL") And (strFile <> "X.BGL"))
        ' A name already carrying a version suffix fixes the version and turns the suffix option
        ' off.
        If Not chkSuffix.Enabled Then
            chkSuffix.Checked = False
            If strFile = "9.BGL" Then
                rbFS9.Checked = True
            Else
                rbFSX.Checked = True
            End If
        End If

    End Sub

    ''' <summary>
    ''' This strFilePath parameter hides the form field of the same name.
    ''' </summary>
    Private Function Compile(ByVal strFPFile As String, ByVal strFilePath As String, _
                             ByVal fForFSX As Boolean, _
                             ByVal fFSXDays As Boolean, ByVal fSuffix As Boolean) _
                             As Boolean


        ' Save last FS version selected & file path
        myCaller.strLastCompile_File = strFPFile
        myCaller.strLastCompile_Path = strFilePath
        myCaller.fLastCompile_FSXDays = fFSXDays
        myCaller.fLastCompile_Suffix = fSuffix
        If fForFSX = True Then
            myCaller.strLastCompile_FSVer = "FSX"
        Else
            myCaller.strLastCompile_FSVer = "FS9"
        End If

        ' Save all the FlightPlans, Aircraft & Airports work files for compilation 
        ' First get the name of the original .txt file from which the compile file name 
        ' was derived

        Dim strTfcFile As String
        Dim iDayIndex As Integer
        Dim strFSVer As String

        ' Skips the 7 characters of "Traffic", so "Traffic_abc.bgl" gives "_abc.bgl".
        strTfcFile = Mid(strFPFile, InStrRev("\" & strFPFile, "\") + 7)
        ' Replaces the extension but keeps the dot ("_abc.txt"); a name without a dot becomes just
        ' "txt", so index 0 below always exists.
        strTfcFile = Mid(strTfcFile, 1, InStrRev("." & strTfcFile, ".") - 1) & "txt"
        ' Stripping the underscore mirrors Load, giving "Flightplans_abc.txt".
        If strTfcFile(0) = "_" Then
            strTfcFile = Mid(strTfcFile, 2)
        End If
        strFPFile = Application.StartupPath & "\Work" & "\Flightplans_" & strTfcFile

        ' Get the day index - required for FS9 -ve day offsets - read FS version first
        If myCaller.rbFS9Days.Checked And fForFSX Then
            ' Currently sitting on FS9 day but now compiling for FSX
            iDayIndex = -1
        ElseIf myCaller.rbFSXDays.Checked And Not fForFSX Then
            ' Currently sitting on FSX day but now compiling for FS9
            iDayIndex = 1
        Else
            ' Same day
            iDayIndex = 0
        End If

        If fForFSX Then
            strFSVer = "X"
        Else
            strFSVer = "9"
        End If
        ' The compiler runs only if every work file was saved.
        Compile = myCaller.SaveFiles(strFPFile, strFSVer, iDayIndex)

        ' Compile now - if all saves were successful
        If Compile Then
            ' Save all files successful, Compile the flightplans
            Dim x As New AIFPC_DLL.AIFPC
            ' A True return from CompileFP is treated as failure.
            Compile = Not (x.CompileFP(strFPFile, strFilePath, fForFSX, False, False, fSuffix, True))
        End If
        ' Work files are deleted only after a successful compile; on failure they stay in the Work
        ' folder.
        If Compile Then
            'Successful compile, now delete the files involved in the compilation
            strFPFile = Application.StartupPath & "\Work" & "\Flightplans_" & strTfcFile
            If My.Computer.FileSystem.FileExists(strFPFile) Then
                My.Computer.FileSystem.DeleteFile(strFPFile)
            End If
            strFPFile = Application.StartupPath & "\Work" & "\Aircraft_" & strTfcFile
            If My.Computer.FileSystem.FileExists(strFPFile) Then
                My.Computer.FileSystem.DeleteFile(strFPFile)
            End If
            strFPFile = Application.StartupPath & "\Work" & "\Airports_" & strTfcFile
            If My.Computer.FileSystem.FileExists(strFPFile) Then
                My.Computer.FileSystem.DeleteFile(strFPFile)
            End If
        End If

    End Function

    Private Sub btnCompile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCompile.Click
        ' Check if an FS version selected
        If Not (rbFS9.Checked Or rbFSX.Checked) Then
            ' No flightsim version selected
            MsgBox("Please select Flight Simulator version (FS9/FSX)")
            Exit Sub
        End If

        ' Save files for this flightplan if required & compile
        Dim nul = Compile(tbFile.Text, strFilePath, rbFSX.Checked, _
                          myCaller.rbFS9Days.Checked And rbFSX.Checked, _
                          chkSuffix.Checked)
        ' The dialog closes whether or not the compile succeeded.
        Me.Close()
        Exit Sub
    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
        Exit Sub
    End Sub

    Private Sub tbFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbFile.TextChanged
        EnableButtons()
    End Sub

End Class
End Namespace
