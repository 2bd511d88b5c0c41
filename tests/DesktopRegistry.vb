Imports Microsoft.Win32

''' <summary>
''' Sets the current user's desktop settings that WallPaperInfo reads, and puts the old ones back.
''' </summary>
Public MustInherit Class DesktopRegistry
    Inherits TestFiles

    ''' <summary>
    ''' SetDesktop writes the wallpaper values to entry 0 and Background to entry 1.
    ''' </summary>
    Private Shared ReadOnly Keys() As String = {"Control Panel\Desktop", "Control Panel\Colors"}
    ''' <summary>
    ''' The keys are "subkey|value name", so both subkeys share one dictionary.
    ''' </summary>
    Private ReadOnly _saved As New Dictionary(Of String, Object)

    Public Sub New()
        For Each name As String In Keys
            ' CreateSubKey opens the key for writing, creating it if it is absent.
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(name)
                For Each value As String In key.GetValueNames()
                    _saved(name & "|" & value) = key.GetValue(value)
                Next
            End Using
        Next
    End Sub

    ''' <summary>
    ''' The values are written as strings, so tests can also pass ones that do not parse.
    ''' </summary>
    Protected Shared Sub SetDesktop(ByVal wallpaper As String, ByVal style As String, ByVal tile As String, ByVal background As String)
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(Keys(0))
            key.SetValue("Wallpaper", wallpaper)
            key.SetValue("WallpaperStyle", style)
            key.SetValue("TileWallpaper", tile)
        End Using
        Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(Keys(1))
            key.SetValue("Background", background)
        End Using
    End Sub

    Public Overrides Sub Dispose()
        For Each name As String In Keys
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(name)
                For Each value As String In key.GetValueNames()
                    ' Values a test created that were absent at the start are removed.
                    If Not _saved.ContainsKey(name & "|" & value) Then key.DeleteValue(value)
                Next
                For Each saved In _saved.Where(Function(s) s.Key.StartsWith(name & "|"))
                    ' Substring strips the "subkey|" prefix, so "Control Panel\Colors|Background"
                    ' gives "Background".
                    key.SetValue(saved.Key.Substring(name.Length + 1), saved.Value)
                Next
            End Using
        Next
        ' The base class then deletes the test folder.
        MyBase.Dispose()
    End Sub

End Class
