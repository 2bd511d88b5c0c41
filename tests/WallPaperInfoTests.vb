Imports YapWall

Public Class WallPaperInfoTests
    Inherits DesktopRegistry

    Private Shared Function Read() As WallPaperInfo
        ' A new object each time reads the registry as it stands now.
        Dim wpi As New WallPaperInfo()
        wpi.Read()
        Return wpi
    End Function

    <Fact>
    Public Sub ReadTakesTheRegistryAndEqualsTellsEachChange()
        ' The values are registry strings: style 6, tile 1 and the background as "R G B".
        SetDesktop("/tmp/a.png", "6", "1", "0 99 177")
        Dim first As WallPaperInfo = Read()

        Assert.Equal("/tmp/a.png", first.Wallpaper)
        Assert.Equal(6, first.WallpaperStyle)
        Assert.Equal(1, first.TileWallpaper)
        Assert.Equal(Color.FromArgb(0, 99, 177).ToArgb(), first.Background.ToArgb())
        Assert.Equal(Screen.PrimaryScreen.Bounds, first.Bounds)
        ' Two reads of the same settings compare equal; each SetDesktop below changes only the
        ' path, the style or the background, and each must make Equals false.
        Assert.True(first.Equals(Read()))

        SetDesktop("/tmp/b.png", "6", "1", "0 99 177")
        Assert.False(first.Equals(Read()))
        SetDesktop("/tmp/a.png", "10", "1", "0 99 177")
        Assert.False(first.Equals(Read()))
        SetDesktop("/tmp/a.png", "6", "1", "255 0 0")
        Assert.False(first.Equals(Read()))
    End Sub

    <Fact>
    Public Sub ValuesThatDoNotParseFallBack()
        ' Style "x", an empty tile and a two-part colour are expected to fall back to 0, 0 and
        ' black.
        SetDesktop("/tmp/a.png", "x", "", "0 99")
        Dim wpi As WallPaperInfo = Read()

        Assert.Equal(0, wpi.WallpaperStyle)
        Assert.Equal(0, wpi.TileWallpaper)
        Assert.Equal(Color.Black.ToArgb(), wpi.Background.ToArgb())
    End Sub

End Class
