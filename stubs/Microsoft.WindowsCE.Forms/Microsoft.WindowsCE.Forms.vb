' Stand-in for the .NET Compact Framework's device assembly Microsoft.WindowsCE.Forms, which
' exists only on Windows CE. It holds just the members Pocket e-Sword and its Lantaro library
' call: InputPanel (the soft keyboard, of which nothing is shown here), MessageWindow (a hidden
' window, carried by Windows Forms' NativeWindow) and Message.
Imports System.Windows.Forms

Namespace Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Private m_bEnabled As Boolean

        Public Event EnabledChanged As EventHandler

        Public Property Enabled() As Boolean
            Get
                Return m_bEnabled
            End Get
            Set(ByVal value As Boolean)
                If value <> m_bEnabled Then
                    m_bEnabled = value
                    RaiseEvent EnabledChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property
    End Class

    Public Structure Message
        Public HWnd As IntPtr
        Public Msg As Integer
        Public WParam As IntPtr
        Public LParam As IntPtr
        Public Result As IntPtr
    End Structure

    Public Class MessageWindow
        Implements IDisposable

        Private m_oWindow As HiddenWindow

        Public Sub New()
            Try
                m_oWindow = New HiddenWindow(Me)
            Catch
                ' No window system: the window stays without a handle.
            End Try
        End Sub

        Public ReadOnly Property Hwnd() As IntPtr
            Get
                If m_oWindow Is Nothing Then Return IntPtr.Zero
                Return m_oWindow.Handle
            End Get
        End Property

        Protected Overridable Sub WndProc(ByRef m As Message)
            If m_oWindow IsNot Nothing Then m.Result = m_oWindow.DefaultProc(m)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_oWindow IsNot Nothing Then m_oWindow.DestroyHandle()
            m_oWindow = Nothing
        End Sub

        Private Class HiddenWindow
            Inherits NativeWindow

            Private m_oOwner As MessageWindow

            Public Sub New(ByVal oOwner As MessageWindow)
                m_oOwner = oOwner
                CreateHandle(New CreateParams())
            End Sub

            Public Function DefaultProc(ByVal m As Message) As IntPtr
                Dim msg As System.Windows.Forms.Message = System.Windows.Forms.Message.Create(m.HWnd, m.Msg, m.WParam, m.LParam)
                MyBase.WndProc(msg)
                Return msg.Result
            End Function

            Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
                Dim ce As Message
                ce.HWnd = m.HWnd
                ce.Msg = m.Msg
                ce.WParam = m.WParam
                ce.LParam = m.LParam
                m_oOwner.WndProc(ce)
                m.Result = ce.Result
            End Sub
        End Class
    End Class

End Namespace
