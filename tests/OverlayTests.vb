Imports YapWall

''' <summary>
''' The overlay, with the messages that Windows and the helpers post handed to its WndProc.
''' </summary>
Friend Class OverlayProbe
    Inherits frmWallPaper

    ''' <summary>
    ''' Calls WndProc directly and synchronously, bypassing the message queue; reading Handle
    ''' creates the window handle if it does not exist yet.
    ''' </summary>
    Public Sub Post(ByVal msg As Integer, ByVal wParam As Integer)
        WndProc(Message.Create(Handle, msg, New IntPtr(wParam), IntPtr.Zero))
    End Sub

    ''' <summary>
    ''' What the overlay paints. The first paint takes the background colour, as the window's own
    ''' repaint after it does.
    ''' </summary>
    Public Function Painted() As Bitmap
        Using first As New Bitmap(ClientSize.Width, ClientSize.Height)
            DrawToBitmap(first, ClientRectangle)
        End Using
        Dim bmp As New Bitmap(ClientSize.Width, ClientSize.Height)
        DrawToBitmap(bmp, ClientRectangle)
        Return bmp
    End Function

End Class

Public Class OverlayTests
    Inherits DesktopRegistry

    Private Const WM_SETTINGCHANGE As Integer = &H1A
    Private Const WM_HOTKEY As Integer = &H312

    ''' <summary>
    ''' Matches the "0 99 177" background string that every test passes to SetDesktop.
    ''' </summary>
    Private Shared ReadOnly Background As Color = Color.FromArgb(0, 99, 177)
    Private Shared ReadOnly Top As Color = Color.FromArgb(0, 0, 255)
    Private Shared ReadOnly Rest As Color = Color.FromArgb(255, 0, 0)

    ''' <summary>
    ''' A 40x80 picture whose top quarter is blue and the rest red.
    ''' </summary>
    Private Function Picture() As String
        ' The picture is 40x80, so the blue band covers rows 0 to 19 and red covers the rest.
        Dim file As String = Path.Combine(Folder, "wall.png")
        Directory.CreateDirectory(Folder)
        Using bmp As New Bitmap(40, 80), g As Graphics = Graphics.FromImage(bmp)
            g.Clear(Rest)
            g.FillRectangle(New SolidBrush(Top), 0, 0, 40, 20)
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    Private Shared Sub AssertPixel(ByVal expected As Color, ByVal bmp As Bitmap, ByVal x As Integer, ByVal y As Integer)
        ' ARGB values are compared because Color equality also looks at how the colour was made.
        Assert.True(expected.ToArgb() = bmp.GetPixel(x, y).ToArgb(),
                    String.Format("({0}, {1}) is {2}, not {3}", x, y, bmp.GetPixel(x, y), expected))
    End Sub

    <Fact>
    Public Sub DrawsTheWallpaperInEachStyle()
        Dim file As String = Picture()
        ' SetDesktop takes the path, then style, tile and background; style "0" with tile "0" is
        ' the centred case.
        SetDesktop(file, "0", "0", "0 99 177")
        Using wp As New OverlayProbe()
            wp.Show()
            Dim w, h As Integer

            ' 中央
            Using bmp As Bitmap = wp.Painted()
                w = bmp.Width
                h = bmp.Height
                ' The image sits centred. With a 1600x1000 client, for example, x=780 and y=460,
                ' so (x+20, y+10) falls in the blue band and (x+20, y+60) in the red.
                Dim x As Integer = (w - 40) \ 2, y As Integer = (h - 80) \ 2
                AssertPixel(Background, bmp, 5, 5)
                AssertPixel(Background, bmp, x - 5, y + 40)
                AssertPixel(Top, bmp, x + 20, y + 10)
                AssertPixel(Rest, bmp, x + 20, y + 60)
            End Using

            ' 拡大・縮小
            SetDesktop(file, "2", "0", "0 99 177")
            ' The overlay is expected to re-read the registry and repaint on this message; without
            ' it, the old style would still be drawn.
            wp.Post(WM_SETTINGCHANGE, 0)
            Using bmp As Bitmap = wp.Painted()
                AssertPixel(Top, bmp, 5, 5)
                ' Stretched to the whole client, the top quarter is blue, so h\4-5 at the right
                ' edge is still inside the band.
                AssertPixel(Top, bmp, w - 5, h \ 4 - 5)
                AssertPixel(Rest, bmp, w - 5, h - 5)
            End Using

            ' 高さに合わせる: h / 2 wide, centred
            SetDesktop(file, "6", "0", "0 99 177")
            wp.Post(WM_SETTINGCHANGE, 0)
            Using bmp As Bitmap = wp.Painted()
                ' Scaling 40x80 to height h gives width h\2. With w=1600 and h=1000, the width is
                ' 500 and x=550, so x-5 is background and x+5 is image.
                Dim x As Integer = (w - h \ 2) \ 2
                AssertPixel(Background, bmp, x - 5, 5)
                AssertPixel(Top, bmp, x + 5, 5)
                AssertPixel(Rest, bmp, w \ 2, h - 5)
                ' The image ends at x + h\2 = w - x, so this pixel lies 5 to its right.
                AssertPixel(Background, bmp, w - x + 5, h - 5)
            End Using

            ' 幅に合わせる: 2w high, centred, so the blue quarter is cut off
            SetDesktop(file, "10", "0", "0 99 177")
            wp.Post(WM_SETTINGCHANGE, 0)
            Using bmp As Bitmap = wp.Painted()
                ' Scaled to width w, the image is 2w high and starts at (h-2w)/2. With 1600x1000
                ' it starts at -1100 and the blue band ends at -300, so the whole client is red
                ' whenever w > h.
                AssertPixel(Rest, bmp, 5, 5)
                AssertPixel(Rest, bmp, w - 5, h - 5)
            End Using

            ' 並べて表示
            SetDesktop(file, "0", "1", "0 99 177")
            ' Tiles repeat at their original 40x80 size from the top left, so (45, 85) is 5 pixels
            ' into the second column's second row, inside its blue band.
            wp.Post(WM_SETTINGCHANGE, 0)
            Using bmp As Bitmap = wp.Painted()
                AssertPixel(Top, bmp, 5, 5)
                AssertPixel(Rest, bmp, 5, 70)
                AssertPixel(Top, bmp, 45, 85)
                AssertPixel(Rest, bmp, 45, 150)
            End Using

            ' 壁紙なし
            SetDesktop("", "2", "0", "0 99 177")
            wp.Post(WM_SETTINGCHANGE, 0)
            Using bmp As Bitmap = wp.Painted()
                AssertPixel(Background, bmp, 5, 5)
                AssertPixel(Background, bmp, w \ 2, h \ 2)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TheHotkeyHidesAndShowsTheOverlay()
        SetDesktop("", "0", "0", "0 99 177")
        Using wp As New OverlayProbe()
            wp.Show()

            ' wParam carries the hotkey id: id 1 is expected to toggle visibility, and id 2 to
            ' leave it unchanged.
            wp.Post(WM_HOTKEY, 1)
            Assert.False(wp.Visible)
            wp.Post(WM_HOTKEY, 2)
            Assert.False(wp.Visible)
            wp.Post(WM_HOTKEY, 1)
            Assert.True(wp.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateConfigGivesOpacityAndMode()
        Using wp As New OverlayProbe()
            ' The overlay's opacity is expected to be Transparent/100, so 40 gives 0.4.
            ' MODE_TOPMOST sets TopMost and MODE_EXCACTIVE clears it.
            wp.UpdateConfig(New clsConfig With {.Transparent = 40, .Mode = clsConfig.MODE_TYPE.MODE_TOPMOST})
            Assert.Equal(0.4, CType(wp, Form).Opacity, 2)
            Assert.True(wp.TopMost)

            wp.UpdateConfig(New clsConfig With {.Transparent = 70, .Mode = clsConfig.MODE_TYPE.MODE_EXCACTIVE})
            Assert.Equal(0.7, CType(wp, Form).Opacity, 2)
            Assert.False(wp.TopMost)
        End Using
    End Sub

End Class
