' Repositions a combo box's drop-down list when the list is wider than the space between the
' control and the right edge of the primary screen's working area. WndProc watches for
' WM_CTLCOLORLISTBOX, whose LParam is the list window's handle. It sizes the list from the visible
' item count and places it above or below the box. It then shifts the list left by the overflow
' and moves it with SetWindowPos. Every message is still passed to the base ComboBox.
Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

Namespace AIFP

Public Class BetterComboBox
    Inherits ComboBox

    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function GetWindow(ByVal hwnd As IntPtr, _
                                     ByVal wCmd As Int32) As IntPtr
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Private Shared Function SetWindowPos(ByVal hWnd As IntPtr, _
                                    ByVal hWndInsertAfter As IntPtr, _
                                    ByVal X As Int32, _
                                    ByVal Y As Int32, _
                                    ByVal cx As Int32, _
                                    ByVal cy As Int32, _
                                    ByVal uFlags As UInt32) As Boolean
    End Function

    ''' <summary>
    ''' SWP_NOSIZE makes SetWindowPos ignore cx and cy, so the zeros passed there keep the list's
    ''' current size and only its position changes.
    ''' </summary>
    Private Const SWP_NOSIZE As Int32 = 1
    Private Const WM_CTLCOLORLISTBOX As UInt32 = 308 ' &H134
    Private Const GW_CHILD As Int32 = 5


    Protected Overrides Sub WndProc(ByRef m As Message)
        Dim nCount As Integer
        Dim nHeight As Integer
        Dim rCBRect As Rectangle
        Dim nLeft As Integer
        Dim nTop As Integer
        Dim nNewLeft As Integer
        Dim pLoc As Point

        pLoc = PointToScreen(New Point(0, 0))
        nLeft = pLoc.X 'Left edge of ComboBox
        rCBRect = RectangleToScreen(ClientRectangle) 'Rectangle containing CB location

        nHeight = 0
        nTop = 0 : nNewLeft = 0
        nCount = Items.Count

        If m.Msg = WM_CTLCOLORLISTBOX Then
            'Calculate number of items we need to display
            pLoc = PointToScreen(New Point(0, 0)) ' Get left of ComboBox
            nLeft = pLoc.X

            ' The list moves only when it would overflow; for example, a working area 1920 wide, a
            ' box left edge of 1700 and a DropDownWidth of 300 leave 1920-1700-15=205, so 300>205
            ' triggers the move.
            If (DropDownWidth) > (Screen.PrimaryScreen.WorkingArea.Width - nLeft - 15) Then
                'Replase default DwellDropDown
                nCount = Items.Count
                ' Height is capped at MaxDropDownItems rows; for example, 12 items with a maximum
                ' of 8 and ItemHeight 15 give 120.
                If nCount > MaxDropDownItems Then nCount = MaxDropDownItems
                While nCount > 0
                    nHeight += ItemHeight
                    nCount -= 1
                End While

                'Check if we have to show CB above or below
                If nHeight > Screen.PrimaryScreen.WorkingArea.Height - rCBRect.Bottom Then
                    'Above
                    nTop = rCBRect.Top - nHeight - 2
                Else
                    'Below
                    nTop = rCBRect.Bottom
                End If

                'We'll show our CB with full width
                nNewLeft = rCBRect.Left - _
                    (DropDownWidth - (Screen.PrimaryScreen.WorkingArea.Width - nLeft - 15))
                'm.LParam contains hWnd of dropped window
                SetWindowPos(m.LParam, IntPtr.Zero, nNewLeft, nTop, 0, 0, SWP_NOSIZE)
            End If 'Custom drop down
        End If
        ' This runs for every message, including the one just handled, so default handling of the
        ' list still takes place after the move.
        MyBase.WndProc(m)
    End Sub

End Class

End Namespace
