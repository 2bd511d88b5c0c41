Imports YapWall

Public Class ConfigFileTests
    Inherits TestFiles

    <Fact>
    Public Sub SavedSettingsComeBackFromLoad()
        ' The nested YapWall folder does not exist yet, so Save has to create it.
        Dim path As String = IO.Path.Combine(Folder, "YapWall", "user.config")
        Dim saved As New clsXmlFile(Of clsConfig)(path)
        saved.Item = New clsConfig With {.Transparent = 30, .Mode = clsConfig.MODE_TYPE.MODE_TOPMOST,
                                         .HotkeyEnabled = True, .HotkeyModi = MOD_CONTROL Or MOD_SHIFT,
                                         .HotkeyVkey = Keys.F5}
        Assert.True(saved.Save())

        ' A second object ensures that Item comes from disk and not from the instance that saved
        ' it.
        Dim loaded As New clsXmlFile(Of clsConfig)(path)
        Assert.True(loaded.Load())
        With loaded.Item
            Assert.Equal(30, .Transparent)
            Assert.Equal(clsConfig.MODE_TYPE.MODE_TOPMOST, .Mode)
            Assert.True(.HotkeyEnabled)
            Assert.Equal(6, .HotkeyModi)
            Assert.Equal(Keys.F5, .HotkeyVkey)
        End With
    End Sub

    <Fact>
    Public Sub LoadOfMissingOrBrokenFileFailsAndKeepsItem()
        Dim path As String = IO.Path.Combine(Folder, "user.config")
        Dim file As New clsXmlFile(Of clsConfig)(path)
        Dim item As New clsConfig()
        file.Item = item

        ' The first Load has no folder or file; the second meets truncated XML. Both must fail.
        Assert.False(file.Load())
        Directory.CreateDirectory(Folder)
        IO.File.WriteAllText(path, "<clsConfig><Transparent>")
        Assert.False(file.Load())
        ' Same checks identity, so a failed Load must not even swap in a default object.
        Assert.Same(item, file.Item)
    End Sub

    <Fact>
    Public Sub SaveFailsWhereTheFolderCannotBeMade()
        Directory.CreateDirectory(Folder)
        ' An empty file named YapWall sits where the folder must go, so CreateDirectory throws
        ' inside Save.
        IO.File.WriteAllText(Path.Combine(Folder, "YapWall"), "")
        Dim file As New clsXmlFile(Of clsConfig)(Path.Combine(Folder, "YapWall", "user.config"))
        file.Item = New clsConfig()

        Assert.False(file.Save())
    End Sub

End Class
