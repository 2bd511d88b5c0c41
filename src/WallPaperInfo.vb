' Reads the current user's desktop wallpaper settings from the registry into a snapshot, and lets
' two snapshots be compared. Read resets every field through Initialize. It then fills them from
' the Colors, Desktop and Desktop Slideshow keys, the primary screen's bounds and the wallpaper
' file's last write time. The properties convert the stored registry strings to numbers or a color
' on each access. Equals compares these converted values, so a caller can take a fresh snapshot
' and redraw only when it differs from the previous one.
Imports Microsoft.Win32

Public Class WallPaperInfo

    'Control Panel\Desktop
    Private _bounds As Rectangle
    ''' <summary>
    ''' Raw registry text holding decimal color components separated by spaces; it is parsed only
    ''' when Background is read.
    ''' </summary>
    Private _background As String
    Private _tileWallpaper As String
    Private _wallpaper As String
    Private _wallpaperDate As DateTime
    Private _wallpaperOriginX As Integer
    Private _wallpaperOriginY As Integer
    Private _wallpaperStyle As String

    'Control Panel\Personalization\Desktop Slideshow
    Private _interval As Integer

    Public ReadOnly Property Bounds As Rectangle
        Get
            Return _bounds
        End Get
    End Property

    Public ReadOnly Property Background As Color
        Get
            Try
                ' Splits the text on single spaces and builds the color from the first three
                ' parts; "58 110 165" gives R 58, G 110, B 165. A missing value, a non-numeric
                ' part, doubled spaces or fewer than three parts throw, and the color falls back
                ' to black.
                Dim ss() As String = _background.Split(" ")
                Return ColorTranslator.FromOle(RGB(CInt(ss(0)), CInt(ss(1)), CInt(ss(2))))
            Catch ex As Exception
                Return Color.Black
            End Try
        End Get
    End Property

    Public ReadOnly Property TileWallpaper As Integer
        Get
            Try
                ' Text that doesn't convert to a whole number reads as 0, so Equals and
                ' DrawWallPaper treat it as no tiling.
                Return CInt(_tileWallpaper)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property Wallpaper As String
        Get
            Return _wallpaper
        End Get
    End Property

    Public ReadOnly Property WallpaperDate As DateTime
        Get
            Return _wallpaperDate
        End Get
    End Property

    Public ReadOnly Property WallpaperOriginX As Integer
        Get
            Return _wallpaperOriginX
        End Get
    End Property

    Public ReadOnly Property WallpaperOriginY As Integer
        Get
            Return _wallpaperOriginY
        End Get
    End Property

    Public ReadOnly Property WallpaperStyle As Integer
        Get
            Try
                ' Same rule as TileWallpaper: unconvertible text reads as 0, which DrawWallPaper
                ' draws as a centered image.
                Return CInt(_wallpaperStyle)
            Catch ex As Exception
                Return 0
            End Try
        End Get
    End Property

    Public ReadOnly Property Interval As Integer
        Get
            Return _interval
        End Get
    End Property

    ''' <summary>
    ''' The constructor only sets defaults; Read must be called to get the real settings.
    ''' </summary>
    Public Sub New()
        Initialize()
    End Sub

    ''' <summary>
    ''' Always returns 0. Failures are absorbed value by value, so a value that can't be read keeps
    ''' its Initialize default. Calling Initialize first means nothing from an earlier Read survives
    ''' when a key or value has since disappeared.
    ''' </summary>
    Public Function Read() As Integer
        Initialize()

        '
        _bounds = Screen.PrimaryScreen.Bounds

        '
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Control Panel\Colors")
            ' OpenSubKey returns Nothing for a missing key, and every value of that key then keeps
            ' its default.
            If Not IsNothing(key) Then
                Try
                    _background = CStr(key.GetValue("Background"))
                Catch ex As Exception
                    ' 存在しないバリューを取得
                    ' ありそうにないけど
                End Try
                key.Close()
            End If
        End Using
        '
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Control Panel\Desktop")
            If Not IsNothing(key) Then
                Try
                    _tileWallpaper = CStr(key.GetValue("TileWallpaper"))
                Catch ex As Exception
                    ' 存在しないバリューを取得
                    ' ありそうにないけど
                End Try
                Try
                    ' The path is trimmed before it is used as a file name below and compared in
                    ' Equals.
                    _wallpaper = Trim(CStr(key.GetValue("Wallpaper")))
                    Try
                        ' Recording the file's last write time means that replacing the image
                        ' under the same path still makes Equals report a change; if the time
                        ' can't be read it stays at the default DateTime.
                        _wallpaperDate = System.IO.File.GetLastWriteTime(_wallpaper)
                    Catch ex As Exception
                        ' ファイルが存在しない
                        ' システムファイルを使用している
                        ' etc..
                    End Try
                Catch ex As Exception
                    ' 存在しないバリューを取得
                    ' ありそうなのでメッセージを出さない
                End Try
                Try
                    ' A value that can't be converted leaves the origin at 0.
                    _wallpaperOriginX = CInt(key.GetValue("WallpaperOriginX"))
                Catch ex As Exception
                    ' 存在しないバリューを取得
                End Try
                Try
                    _wallpaperOriginY = CInt(key.GetValue("WallpaperOriginY"))
                Catch ex As Exception
                    ' 存在しないバリューを取得
                End Try
                Try
                    _wallpaperStyle = CStr(key.GetValue("WallpaperStyle"))
                Catch ex As Exception
                    ' 存在しないバリューを取得
                End Try
                key.Close()
            End If
        End Using
        '
        Using key As RegistryKey = Registry.CurrentUser.OpenSubKey("Control Panel\Personalization\Desktop Slideshow")
            If Not IsNothing(key) Then
                Try
                    ' Interval only takes part in Equals; DrawWallPaper doesn't use it.
                    _interval = CInt(key.GetValue("Interval"))
                Catch ex As Exception
                    ' 存在しないバリューを取得
                End Try
                key.Close()
            End If
        End Using

        Return 0
    End Function

    ''' <summary>
    ''' Compares field by field and returns False at the first difference. Background, TileWallpaper
    ''' and WallpaperStyle are compared after conversion, so raw texts that convert to the same
    ''' number, or that both fail to convert, count as equal: a style of "abc" and a style of "0"
    ''' both compare as 0.
    ''' </summary>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean

        If IsNothing(obj) Then
            Return False
        End If

        If Not TypeOf obj Is WallPaperInfo Then
            Return False
        End If

        Dim objWPI As WallPaperInfo = CType(obj, WallPaperInfo)

        If Not (_bounds = objWPI.Bounds) Then
            Return False
        End If

        If Not (Background = objWPI.Background) Then
            Return False
        End If

        If Not (TileWallpaper = objWPI.TileWallpaper) Then
            Return False
        End If

        If Not (_wallpaper = objWPI.Wallpaper) Then
            Return False
        End If

        If Not (_wallpaperDate = objWPI.WallpaperDate) Then
            Return False
        End If

        If Not (WallpaperOriginX = objWPI.WallpaperOriginX) Then
            Return False
        End If

        If Not (WallpaperOriginY = objWPI.WallpaperOriginY) Then
            Return False
        End If

        If Not (WallpaperStyle = objWPI.WallpaperStyle) Then
            Return False
        End If

        If Not (_interval = objWPI.Interval) Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Defaults that the properties parse without error: black background, no tiling, style 0,
    ''' empty path, zero origin and zero interval.
    ''' </summary>
    Private Sub Initialize()
        _bounds = New Rectangle
        _background = "0 0 0"
        _tileWallpaper = "0"
        _wallpaper = ""
        _wallpaperDate = New DateTime
        _wallpaperOriginX = 0
        _wallpaperOriginY = 0
        _wallpaperStyle = "0"
        _interval = 0
    End Sub

End Class
