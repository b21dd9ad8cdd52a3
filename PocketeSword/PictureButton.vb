''' <summary>
''' Owner-drawn button that shows an icon and switches to a pressed look while the mouse is held
''' down. The mouse-down and mouse-up overrides set the pressed flag and invalidate the control,
''' which makes OnPaint redraw it. OnPaint composes the whole image on an off-screen bitmap and
''' copies it to the screen in one step.
''' </summary>
Public Class PictureButton
    Inherits System.Windows.Forms.Control

    Public Property BackgroundImage() As Icon
        Get
            Return backgroundImg
        End Get
        Set(ByVal Value As Icon)
            backgroundImg = Value
        End Set
    End Property
    Private backgroundImg As Icon

    Public Property PressedImage() As Icon
        Get
            Return pressedImg
        End Get
        Set(ByVal Value As Icon)
            pressedImg = Value
        End Set
    End Property
    Private pressedImg As Icon

    ''' <summary>
    ''' Read only by OnPaint to choose which look to draw.
    ''' </summary>
    Private pressed As Boolean = False

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        pressed = True
        Invalidate()

        MyBase.OnMouseDown(e)
    End Sub

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        pressed = False
        Invalidate()

        MyBase.OnMouseUp(e)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        'setup the temporary bitmap, graphics objects
        Dim tempBitmap As Bitmap = New Bitmap(ClientSize.Width, ClientSize.Height)
        Dim tempGraphics As Graphics = Graphics.FromImage(tempBitmap)

        ' Drawing errors are ignored, so execution still reaches the copy and dispose steps at the
        ' end.
        On Error Resume Next
        tempGraphics.Clear(Color.Black)

        If (pressed = True) Then
            ' The fill is inset by one pixel, so the black from Clear is left as a border.
            tempGraphics.FillRectangle(Brushes.White, 1, 1, ClientSize.Width - 2, ClientSize.Height - 2)

            If (Not (pressedImg) Is Nothing) Then
                ' The icon offset scales with g_nResScaler, so a value of 2 gives 4 pixels.
                tempGraphics.DrawIcon(pressedImg, 2 * g_nResScaler, 2 * g_nResScaler)
            Else
                ' With no pressed icon set, the normal icon is drawn on the white face.
                tempGraphics.DrawIcon(backgroundImg, 2 * g_nResScaler, 2 * g_nResScaler)
            End If

            'draw a black rectangle on the temporary bitmap
            tempGraphics.DrawRectangle(Pens.Black, 0, 0, ClientSize.Width, ClientSize.Height)
        Else
            'draw the background
            Dim backBrush As New SolidBrush(Parent.BackColor)
            ' Filling with the parent's colour makes the unpressed button blend into its
            ' background.
            tempGraphics.FillRectangle(backBrush, 0, 0, ClientSize.Width, ClientSize.Height)
            backBrush.Dispose()

            'draw the background image
            tempGraphics.DrawIcon(backgroundImg, 2 * g_nResScaler, 2 * g_nResScaler)
        End If

        'draw the temporary bitmap onto the surface of the custom control
        e.Graphics.DrawImage(tempBitmap, 0, 0)
        ' Both objects are created on every paint, so they are disposed here each time.
        tempGraphics.Dispose()
        tempBitmap.Dispose()

    End Sub

End Class
