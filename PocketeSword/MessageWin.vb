' Turns the four arrow keys into events by registering them as system hot keys on this message
' window's handle, then translating the WM_HOTKEY messages that arrive back into events. Call
' RegisterHotKeys to start delivery and UnregisterHotKeys to release the keys.
Option Strict On
Option Explicit On
Public Class MessageWin
Inherits Microsoft.WindowsCE.Forms.MessageWindow

    Event UpKeyPress As System.EventHandler
    Event RightKeyPress As System.EventHandler
    Event LeftKeyPress As System.EventHandler
    Event DownKeyPress As System.EventHandler

    Public Sub RegisterHotKeys()
        ' Errors are ignored, so a failed registration does not stop the remaining keys from being
        ' registered.
        On Error Resume Next

        ' Each key's virtual-key code doubles as its hot key id, which is how WndProc maps WParam
        ' back to a key.
        RegisterHotKey(Hwnd, CByte(VK.VK_LEFT), MOD_NULL, CType(VK.VK_LEFT, Byte))
        RegisterHotKey(Hwnd, CByte(VK.VK_RIGHT), MOD_NULL, CType(VK.VK_RIGHT, Byte))
        RegisterHotKey(Hwnd, CByte(VK.VK_UP), MOD_NULL, CType(VK.VK_UP, Byte))
        RegisterHotKey(Hwnd, CByte(VK.VK_DOWN), MOD_NULL, CType(VK.VK_DOWN, Byte))

    End Sub

    Public Sub UnregisterHotKeys()
        On Error Resume Next

        UnregisterHotKey(Hwnd, CByte(VK.VK_LEFT))
        UnregisterHotKey(Hwnd, CByte(VK.VK_RIGHT))
        UnregisterHotKey(Hwnd, CByte(VK.VK_UP))
        UnregisterHotKey(Hwnd, CByte(VK.VK_DOWN))

    End Sub

    Protected Overrides Sub WndProc(ByRef m As Microsoft.WindowsCE.Forms.Message)
    On Error Resume Next
        If m.Msg = WM_HOTKEY Then
            ' WParam holds the hot key id, which here equals the key code.
            Select Case (CType(m.WParam, IntPtr)).ToInt32()
                Case VK.VK_LEFT
                    RaiseEvent LeftKeyPress(Me, EventArgs.Empty)
                    Exit Sub
                Case VK.VK_RIGHT
                    RaiseEvent RightKeyPress(Me, EventArgs.Empty)
                    Exit Sub
                Case VK.VK_UP
                    RaiseEvent UpKeyPress(Me, EventArgs.Empty)
                    Exit Sub
                Case VK.VK_DOWN
                    RaiseEvent DownKeyPress(Me, EventArgs.Empty)
                    Exit Sub
            End Select
        End If
        ' Anything other than the four registered hot keys goes to the base handler.
        MyBase.WndProc(m)
    End Sub

End Class
