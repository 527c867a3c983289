' Manages up to two independent progress windows, slot 1 and slot 2, each with its own shared
' fields for maximum, value, message text, window and startup timer. NewProgressBar_n only records
' the values and starts a half-second timer, and the window is built on the first tick. Until
' then, UpdateProgressBars_n and IncProgressBar_n write into the stored fields, which OpenPB
' applies when the window opens. CloseProgressBar_n removes the window and any pending timer, and
' the Abort button sets the shared abort flag that opening a slot clears.
Namespace AIFP
Public Class ProgressBar
    Private Shared nPBMax_1 As Long = 0
    Private Shared nPBValue_1 As Long = 0
    Private Shared sPBInform_1 As String = ""
    Private Shared sPBOwner_1 As String = ""
    Private Shared frmProgressBar_1 As ProgressBar = Nothing
    Private Shared nPBMax_2 As Long = 0
    Private Shared nPBValue_2 As Long = 0
    Private Shared sPBInform_2 As String = ""
    Private Shared sPBOwner_2 As String = ""
    Private Shared frmProgressBar_2 As ProgressBar = Nothing
    ''' <summary>
    ''' Open windows in creation order; its count sets the screen offset in OpenPB.
    ''' </summary>
    Private Shared listPB As New List(Of ProgressBar)

    Private Shared tmrPB_1 As Timer
    Private Shared tmrPB_2 As Timer

    Public Shared Sub NewProgressBar_1(ByVal nMax As Long, ByVal sInform As String, ByVal sOwner As String)

        nPBMax_1 = nMax
        nPBValue_1 = 0
        sPBInform_1 = sInform
        sPBOwner_1 = sOwner

        ' Deferring creation by 500 ms means a task that closes its slot sooner never shows a
        ' window.
        tmrPB_1 = New Timer
        AddHandler tmrPB_1.Tick, AddressOf CreateProgressBar_1
        tmrPB_1.Interval = 500
        tmrPB_1.Start()

        ' Cleared here so an abort from an earlier run does not carry over into the new one.
        AIFP.bAbort = False

    End Sub

    Public Shared Sub NewProgressBar_2(ByVal nMax As Long, ByVal sInform As String, ByVal sOwner As String)

        nPBMax_2 = nMax
        nPBValue_2 = 0
        sPBInform_2 = sInform
        sPBOwner_2 = sOwner

        tmrPB_2 = New Timer
        AddHandler tmrPB_2.Tick, AddressOf CreateProgressBar_2
        tmrPB_2.Interval = 500
        tmrPB_2.Start()

        AIFP.bAbort = False

    End Sub

    Public Shared Sub CreateProgressBar_1(ByVal sender As Object, ByVal e As System.EventArgs)

        If frmProgressBar_1 Is Nothing Then
            frmProgressBar_1 = New ProgressBar
            listPB.Add(frmProgressBar_1)
            OpenPB(frmProgressBar_1, nPBMax_1, nPBValue_1, sPBInform_1, sPBOwner_1)
            ' Stopping and disposing makes the timer create the window only once per opening.
            tmrPB_1.Stop()
            tmrPB_1.Dispose()
        End If
        ' DoEvents lets the new window paint and lets queued clicks such as Abort be handled.
        Application.DoEvents()

    End Sub

    Public Shared Sub CreateProgressBar_2(ByVal sender As Object, ByVal e As System.EventArgs)

        If frmProgressBar_2 Is Nothing Then
            frmProgressBar_2 = New ProgressBar
            listPB.Add(frmProgressBar_2)
            OpenPB(frmProgressBar_2, nPBMax_2, nPBValue_2, sPBInform_2, sPBOwner_2)
            tmrPB_2.Stop()
            tmrPB_2.Dispose()
        End If
        Application.DoEvents()

    End Sub
 
    Public Shared Sub UpdateProgressBars_1(ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String)

        If frmProgressBar_1 IsNot Nothing Then

            ModifyPB(frmProgressBar_1, nMax, nValue, sInform)
        Else
            ' Passing -1 for a number or an empty message keeps the stored value; ModifyPB
            ' likewise skips any negative number.
            If nMax <> -1 Then nPBMax_1 = nMax
            If nValue <> -1 Then nPBValue_1 = nValue
            If sInform <> "" Then sPBInform_1 = sInform
        End If

    End Sub
    Public Shared Sub UpdateProgressBars_2(ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String)

        If frmProgressBar_2 IsNot Nothing Then

            ModifyPB(frmProgressBar_2, nMax, nValue, sInform)
        Else
            If nMax <> -1 Then nPBMax_2 = nMax
            If nValue <> -1 Then nPBValue_2 = nValue
            If sInform <> "" Then sPBInform_2 = sInform
        End If

    End Sub

    Public Shared Sub IncProgressBar_1(ByVal nInc As Integer)

        ' Zero or negative steps are ignored; before the window exists the step is added to the
        ' stored value, which OpenPB later clamps to the maximum.
        If nInc > 0 Then

            If frmProgressBar_1 IsNot Nothing Then
                IncrementPB(frmProgressBar_1, nInc)
            Else
                nPBValue_1 += nInc
            End If

        End If
        Application.DoEvents()

    End Sub

    Public Shared Sub IncProgressBar_2(ByVal nInc As Integer)
        If nInc > 0 Then
            If frmProgressBar_2 IsNot Nothing Then
                IncrementPB(frmProgressBar_2, nInc)
            Else
                nPBValue_2 += nInc
            End If

        End If
        Application.DoEvents()

    End Sub

    Public Shared Sub CloseProgressBar_1()
        If frmProgressBar_1 IsNot Nothing Then
            listPB.Remove(frmProgressBar_1)
            frmProgressBar_1.Close()
            frmProgressBar_1.Dispose()
            frmProgressBar_1 = Nothing
        End If
        ' Just in case
        If tmrPB_1 IsNot Nothing Then
            ' Stops a timer still pending when the slot closes within the first half second, so no
            ' window appears after the close.
            tmrPB_1.Stop()
            tmrPB_1.Dispose()
        End If

    End Sub

    Public Shared Sub CloseProgressBar_2()
        If frmProgressBar_2 IsNot Nothing Then
            listPB.Remove(frmProgressBar_2)
            frmProgressBar_2.Close()
            frmProgressBar_2.Dispose()
            frmProgressBar_2 = Nothing
        End If
        'Just in case
        If tmrPB_2 IsNot Nothing Then
            tmrPB_2.Stop()
            tmrPB_2.Dispose()
        End If

    End Sub
 
    ''' <summary>
    ''' Either slot may be unopened; each close checks for Nothing first.
    ''' </summary>
    Public Shared Sub CloseProgressBars()
        CloseProgressBar_1()
        CloseProgressBar_2()
    End Sub

    Private Shared Sub OpenPB(ByVal pb As ProgressBar, ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String, ByVal sOwner As String)

        pb.Text = "AI Flight Planner"
        ' Offsets the window from AIFP's top-left by a fifth of its size divided by the number of
        ' open windows: with AIFP 1000 pixels wide, the first window sits 200 pixels in and a
        ' second 100.
        pb.Top = AIFP.Top + (AIFP.Size.Height \ (5 * listPB.Count))
        pb.Left = AIFP.Left + (AIFP.Size.Width \ (5 * listPB.Count))
        pb.lblInform.Text = sInform
        ' ProgressBar.Maximum is an Integer, so larger Long counts are capped to avoid an overflow
        ' on assignment.
        If nMax > Int32.MaxValue Then nMax = Int32.MaxValue
        pb.pbPB.Maximum = nMax
        pb.pbPB.Minimum = 0
        ' Values above the maximum are pinned to it; negative values leave the control's current
        ' value.
        If nValue > pb.pbPB.Maximum Then
            pb.pbPB.Value = pb.pbPB.Maximum
        ElseIf nValue >= 0 Then
            pb.pbPB.Value = nValue
        End If
        pb.Show()
        Application.DoEvents()

    End Sub

    Private Shared Sub ModifyPB(ByVal pb As ProgressBar, ByVal nMax As Long, ByVal nValue As Long, ByVal sInform As String)

        If nMax >= 0 Then
            If nMax > Int32.MaxValue Then nMax = Int32.MaxValue
            pb.pbPB.Maximum = nMax
        End If
        If nValue > pb.pbPB.Maximum Then
            pb.pbPB.Value = pb.pbPB.Maximum
        ElseIf nValue >= 0 Then
            pb.pbPB.Value = nValue
        End If
        If sInform <> "" Then
            pb.lblInform.Text = sInform
            CenterInform(pb)
        End If

    End Sub

    Private Shared Sub IncrementPB(ByVal pb As ProgressBar, ByVal nInc As Integer)

        ' Clamps at the maximum: value 95, maximum 100 and step 10 give 100 rather than an
        ' out-of-range error.
        If pb.pbPB.Value + nInc <= pb.pbPB.Maximum Then
            pb.pbPB.Value += nInc
        Else
            pb.pbPB.Value = pb.pbPB.Maximum
        End If
        Application.DoEvents()
       
    End Sub

    Private Shared Sub CenterInform(ByVal pb As ProgressBar)

        Dim pInform As Point
        Dim nWidth As Integer

        pInform = pb.lblInform.Location
        nWidth = pb.lblInform.Size.Width
        ' Centers the label on the form's outer width: a 400-pixel form and a 200-pixel label give
        ' X = 100.
        pInform.X = (pb.Size.Width - nWidth) \ 2
        pb.lblInform.Location = pInform

    End Sub

    Private Sub ProgressBar_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        CenterInform(Me)
    End Sub

    Private Sub btnAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
   Handles btnAbort.Click

        ' Sets the shared flag that NewProgressBar_1 and _2 reset to False.
        AIFP.bAbort = True

    End Sub
End Class
End Namespace
