Imports YapWall

Public Class ConfigDialogTests
    Inherits TestFiles

    ''' <summary>
    ''' The settings file lives in this test's own folder, and the constructor rewrites it before
    ''' every test with 50%, except-active mode and Ctrl+Shift+F5.
    ''' </summary>
    Private ReadOnly _path As String

    Public Sub New()
        _path = Path.Combine(Folder, "user.config")
        Dim file As New clsXmlFile(Of clsConfig)(_path)
        file.Item = New clsConfig With {.Transparent = 50, .Mode = clsConfig.MODE_TYPE.MODE_EXCACTIVE,
                                        .HotkeyEnabled = True, .HotkeyModi = MOD_CONTROL Or MOD_SHIFT,
                                        .HotkeyVkey = Keys.F5}
        file.Save()
    End Sub

    ''' <summary>
    ''' Shows the dialog on the settings file as the tray menu does, and runs act once it is shown.
    ''' </summary>
    Private Function ShowDialog(ByVal act As Action(Of dlgConfig)) As DialogResult
        Dim file As New clsXmlFile(Of clsConfig)(_path)
        file.Load()
        ' The closer shuts any message box the dialog raises, so an error box cannot block
        ' ShowDialog; its captions land in Boxes.
        Using dlg As New dlgConfig, closer As Timer = BoxCloser()
            ' Shown fires inside ShowDialog, so act runs while the dialog is modal and must click
            ' OK or Cancel itself.
            AddHandler dlg.Shown, Sub() act(dlg)
            ' The dialog receives the loaded file object rather than a bare clsConfig, and the
            ' tests below expect OK and apply to save through it.
            dlg.Config = file
            Return dlg.ShowDialog()
        End Using
    End Function

    ''' <summary>
    ''' A fresh object re-reads the disk, so the assertions see what was written rather than
    ''' anything held in memory.
    ''' </summary>
    Private Function Saved() As clsConfig
        Dim file As New clsXmlFile(Of clsConfig)(_path)
        Assert.True(file.Load())
        Return file.Item
    End Function

    <Fact>
    Public Sub OkWritesTheControlsToTheFile()
        Dim result As DialogResult = ShowDialog(
            Sub(dlg)
                dlg.trbTransparent.Value = 30
                dlg.radTopMost.Checked = True
                dlg.OK_Button.PerformClick()
            End Sub)

        Assert.Equal(DialogResult.OK, result)
        With Saved()
            Assert.Equal(30, .Transparent)
            Assert.Equal(clsConfig.MODE_TYPE.MODE_TOPMOST, .Mode)
            Assert.True(.HotkeyEnabled)
            ' 6 is MOD_CONTROL (2) Or MOD_SHIFT (4) from the constructor's file, which shows that
            ' fields the test left alone are saved unchanged.
            Assert.Equal(6, .HotkeyModi)
            Assert.Equal(Keys.F5, .HotkeyVkey)
        End With
    End Sub

    <Fact>
    Public Sub OkWithTheHotkeyOffStoresNoKeys()
        ShowDialog(
            Sub(dlg)
                ' With the hotkey off, the saved modifiers and key are expected to be cleared to 0
                ' and Keys.None, not kept from the file.
                dlg.chkHotkey.Checked = False
                dlg.OK_Button.PerformClick()
            End Sub)

        With Saved()
            Assert.False(.HotkeyEnabled)
            Assert.Equal(0, .HotkeyModi)
            Assert.Equal(Keys.None, .HotkeyVkey)
        End With
    End Sub

    <Fact>
    Public Sub ApplyWritesTheFileAndKeepsTheDialogOpen()
        Dim stayedOpen As Boolean

        Dim result As DialogResult = ShowDialog(
            Sub(dlg)
                dlg.trbTransparent.Value = 20
                ' The apply button writes the file while the dialog stays visible; the Cancel that
                ' follows closes it without undoing the saved 20.
                dlg.cmdUpdate.PerformClick()
                stayedOpen = dlg.Visible
                dlg.Cancel_Button.PerformClick()
            End Sub)

        Assert.True(stayedOpen)
        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal(20, Saved().Transparent)
    End Sub

    <Fact>
    Public Sub CancelLeavesTheFile()
        ' The raw text is compared, so any write of the changed value shows up.
        Dim before As String = IO.File.ReadAllText(_path)

        Dim result As DialogResult = ShowDialog(
            Sub(dlg)
                dlg.trbTransparent.Value = 10
                dlg.Cancel_Button.PerformClick()
            End Sub)

        Assert.Equal(DialogResult.Cancel, result)
        Assert.Equal(before, IO.File.ReadAllText(_path))
    End Sub

    <Fact>
    Public Sub OkWithTheHotkeyOnAndNoKeyNeitherWritesNorCloses()
        Dim before As String = IO.File.ReadAllText(_path)
        Dim stayedOpen As Boolean

        ShowDialog(
            Sub(dlg)
                dlg.trbTransparent.Value = 10
                ' Index -1 leaves no key chosen while the hotkey stays on; OK is then expected to
                ' raise one error box, keep the dialog open and write nothing.
                dlg.cboVkey.SelectedIndex = -1
                dlg.OK_Button.PerformClick()
                stayedOpen = dlg.Visible
                dlg.Cancel_Button.PerformClick()
            End Sub)

        Assert.True(stayedOpen)
        Assert.Equal({"エラー"}, Boxes)
        Assert.Equal(before, IO.File.ReadAllText(_path))
    End Sub

End Class
