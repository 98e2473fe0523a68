' Makes mouse clicks on an embedded web browser visible as MouseClick events. WndProc catches
' WM_MOUSEACTIVATE and reads each mouse button's live state through GetAsyncKeyState. For every
' button held it calls OnMouseClick, which raises a shadowing MouseClick event, and normal message
' handling follows.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.MouseEventArgs
Imports System.Windows.Forms.MouseButtons

Public Class ExWebBrowser
    Inherits WebBrowser

    <DllImport("user32")> _
    Public Shared Function GetAsyncKeyState( _
       <[In]()> ByVal vKey As VirtualKeyCodes _
    ) As Short
    End Function

    ''' <summary>
    ''' Standard Win32 virtual-key codes for the five mouse buttons.
    ''' </summary>
    Public Enum VirtualKeyCodes
        VK_LBUTTON = &H1
        VK_RBUTTON = &H2
        VK_MBUTTON = &H4
        VK_XBUTTON1 = &H5
        VK_XBUTTON2 = &H6

    End Enum

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' &H21 is WM_MOUSEACTIVATE, sent when a click lands on the control; the buttons are read
        ' at that moment, before default handling.
        If m.Msg = &H21 Then
            ' Control.MousePosition gives screen coordinates, made relative to this control.
            Dim mX As Integer = Me.PointToClient(Control.MousePosition).X
            Dim mY As Integer = Me.PointToClient(Control.MousePosition).Y

            ' The high bit of GetAsyncKeyState's Short is set while the button is held.
            If ExWebBrowser.GetAsyncKeyState(VirtualKeyCodes.VK_LBUTTON) And &H8000 Then
                ' Each button is tested separately, so two buttons held together raise two events,
                ' each with a click count of 1 and no wheel delta.
                Me.OnMouseClick(New MouseEventArgs(MouseButtons.Left, 1, mX, mY, 0))
            End If
            If ExWebBrowser.GetAsyncKeyState(VirtualKeyCodes.VK_RBUTTON) And &H8000 Then
                Me.OnMouseClick(New MouseEventArgs(MouseButtons.Right, 1, mX, mY, 0))
            End If
            If ExWebBrowser.GetAsyncKeyState(VirtualKeyCodes.VK_MBUTTON) And &H8000 Then
                Me.OnMouseClick(New MouseEventArgs(MouseButtons.Middle, 1, mX, mY, 0))
            End If
            If ExWebBrowser.GetAsyncKeyState(VirtualKeyCodes.VK_XBUTTON1) And &H8000 Then
                Me.OnMouseClick(New MouseEventArgs(MouseButtons.XButton1, 1, mX, mY, 0))
            End If
            If ExWebBrowser.GetAsyncKeyState(VirtualKeyCodes.VK_XBUTTON2) And &H8000 Then
                Me.OnMouseClick(New MouseEventArgs(MouseButtons.XButton2, 1, mX, mY, 0))
            End If
        End If

        'デフォルト処理に任せる
        MyBase.WndProc(m)
    End Sub

    'マウスクリック時に発生
    Public Shadows Event MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

    'MouseClickイベント
    Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Raises only the shadowing event; the base OnMouseClick is not called, so handlers
        ' attached to the inherited MouseClick event are not invoked.
        RaiseEvent MouseClick(Me, e)
    End Sub
End Class
