Option Strict On
Option Explicit On

Imports System.IO
Imports System.ComponentModel
Imports System.Net
Imports System.Windows.Forms
Imports System.Net.Cache
Namespace AIFP
''' <summary>
''' A form drives the whole update check: Start arms a timer, GoCheck shows a new instance, the Load
''' handler fetches the control file asynchronously, CheckForUpdates decides what to offer, and
''' DownloadComplete finishes any download it started.
''' </summary>
Public Class AutoUpdate
    Dim sInstructions As String = "To install the update, unzip the new archive either overwriting the existing installation or to another folder.  (If to another folder, be sure to copy all the "".dat"" files from the existing installation to the new folder BEFORE unzipping.)  "
    Dim sProblem As String = "There was a problem running the Auto Update. Please try again later.  If the problem persists, please report it to the e-mail address shown in the AI Flight Planner documentation or in the AI Flight Planner support forum" & vbCrLf & vbCrLf & "Description of problem: "
    ''' <summary>
    ''' Starts as two empty strings, so data(1) is in range even before a control file has been
    ''' parsed.
    ''' </summary>
    Dim data() As String = New String() {"", ""}
    Dim sRemotePath As String = "http://updates.example/aifp/"
    ''' <summary>
    ''' Shared by the Load handler, CheckForUpdates and DownloadComplete, since one client serves
    ''' both requests.
    ''' </summary>
    Dim wc As System.Net.WebClient = Nothing

    ''' <summary>
    ''' Shared, so Start can defer the check until the message loop processes the first tick.
    ''' </summary>
    Private Shared tmrUpdate As New Timer
    Public Shared Sub Start()
        AddHandler tmrUpdate.Tick, AddressOf GoCheck
        tmrUpdate.Interval = 10
        tmrUpdate.Start()
    End Sub
    Private Shared Sub GoCheck(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Stopped first so the check runs only once per Start call.
        tmrUpdate.Stop()
        Dim updater As New AutoUpdate
        updater.Show()
        updater.Dispose()
        updater = Nothing
    End Sub
    Private Sub GetUpdateControlFile(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        Try
            wc = New WebClient
            AddHandler wc.OpenReadCompleted, AddressOf CheckForUpdates
            ' NoCacheNoStore forces a fresh copy of the control file on every check.
            wc.CachePolicy = New Cache.RequestCachePolicy(Cache.RequestCacheLevel.NoCacheNoStore)
            ' An entry assembly named X requests sRemotePath & "Update_X.dat"; the result arrives
            ' in CheckForUpdates.
            wc.OpenReadAsync(New Uri(sRemotePath & "Update_" & Reflection.Assembly.GetEntryAssembly.GetName.Name & ".dat"))
        Catch ex As Exception
            MsgBox(sProblem & ex.Message, vbCritical)
        End Try
    End Sub
    Private Sub CheckForUpdates(ByVal sender As Object, ByVal e As OpenReadCompletedEventArgs)
        Dim sr As StreamReader = Nothing
        Dim s As Stream = Nothing
        Dim sErrorMsg As String = ""
        Dim quitting As Boolean

        Try
            ' Reading e.Result throws if the asynchronous request failed, and the Catch below
            ' reports that message.
            s = e.Result
            sr = New StreamReader(s)
            ' A control file of "3.2|New.zip" yields data(0) = "3.2" and data(1) = "New.zip".
            data = Split(sr.ReadToEnd, "|")
            sr.Close()
            ' Exactly two non-empty fields are required, and the file name must be plain so the
            ' download lands only in the startup folder.
            If data.GetUpperBound(0) <> 1 OrElse _
                data(0) = "" OrElse _
                data(1) = "" OrElse _
                Not IsPlainFileName(data(1)) Then
                MsgBox("The update control file appears to be corrupt.")
                Exit Try
            End If
            ' A newer version must compare greater than the running one; equal or older exits
            ' quietly, and an unparsable version throws into the Catch.
            If New Version(data(0)).CompareTo(New Version(AIFP.AIFP_THIS_VERSION)) <= 0 Then Exit Try
            ' An existing file with that name is taken to mean the archive was already downloaded.
            If Not My.Computer.FileSystem.FileExists(Application.StartupPath & "\" & data(1)) Then
                If MsgBox("AI Flight Planner Version " & data(0) & " is available.  Do you wish to download it?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    MessageBox_NonModal.MsgBox_NonModal("Downloading " & data(1), 0, -1, False)
                    AddHandler wc.DownloadFileCompleted, AddressOf DownloadComplete
                    ' Completion is handled by DownloadComplete, which also closes the non-modal
                    ' message shown above.
                    wc.DownloadFileAsync(New Uri(sRemotePath & data(1)), Application.StartupPath & "\" & data(1))
                ElseIf MsgBox("Do you wish to have AI Flight Planner check for updates in future?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                    My.Forms.AIFP.bNoAutoUpdates = True
                    MsgBox("If you wish to reinstate automatic updates, please uncheck the Options / No Updates menu item")
                End If
            Else
                If MsgBox("You have previously downloaded the latest version of AI Flight Planner, but have not yet installed it.  Would you like to install it now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    MsgBox(sInstructions & " AI Flight Planner will now close.")
                    ' Ending is deferred until after Finally so the reader, stream and client are
                    ' released first.
                    quitting = True
                End If
            End If
        Catch ex As Exception
            sErrorMsg = ex.Message
        Finally
            If sr IsNot Nothing Then
                sr.Dispose()
            End If
            If s IsNot Nothing Then
                s.Close()
            End If
            If wc IsNot Nothing Then
                wc.Dispose()
            End If
        End Try

        If sErrorMsg <> "" Then MsgBox(sProblem & sErrorMsg, MsgBoxStyle.Critical)
        If quitting Then
            End
        End If
        Me.Close()

    End Sub
    ''' <summary>
    ''' Rejects invalid file-name characters, any directory part, and "." or "..", which contain no
    ''' invalid characters but are caught by the final test.
    ''' </summary>
    Private Shared Function IsPlainFileName(ByVal name As String) As Boolean
        If name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 Then Return False
        Return name = Path.GetFileName(name) AndAlso name <> "." AndAlso name <> ".."
    End Function
    ''' <summary>
    ''' Closes the progress message, then reports a cancellation or error, or offers to quit so the
    ''' archive can be installed.
    ''' </summary>
    Public Sub DownloadComplete(ByVal sender As Object, ByVal e As System.ComponentModel.AsyncCompletedEventArgs)
        Dim sErrorMsg As String = ""

        MessageBox_NonModal.CloseMsgBox()
        If e.Cancelled Then
            sErrorMsg = "Download cancelled"
        ElseIf e.Error IsNot Nothing Then
            sErrorMsg = "Download error"
        Else
            ' data(1) still holds the file name parsed by CheckForUpdates.
            If MsgBox("The archive file """ & data(1) & """ has been placed in your AI Flight Planner folder.  " & sInstructions & "Do you wish to close AI Flight Planner and install the new version now?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                End
            End If
        End If
        If sErrorMsg <> "" Then MsgBox(sErrorMsg, MsgBoxStyle.Critical)
        Me.Close()

    End Sub

End Class
End Namespace
