' Starts the program. It refuses to run when another instance is already running, loads settings
' from an XML file under the user's local application data (or uses defaults when loading fails),
' and hands them to the wallpaper form. Only when that form's ExecuteSubApp returns True are the
' wallpaper shown and this zero-size tool window run as the message loop; it serves the tray icon
' menu for settings, help, about and exit. Closing either form ends the loop, after which Main
' closes the wallpaper form.
Imports System.IO
Imports System.Environment

Partial Public Class frmMain

#Region " Win32APIの定数定義 "
    Const WS_EX_TOOLWINDOW As Integer = &H80
    Const WS_POPUP As Integer = &H80000000
    ' 可視状態で作成する
    Const WS_VISIBLE As Integer = &H10000000
    ' システムメニューを作成する
    Const WS_SYSMENU As Integer = &H80000
    Const WS_MAXIMIZEBOX As Integer = &H10000
#End Region

    Const MSG_ERR_DUPRUN As String = _
      "アプリケーションは既に起動しています。"
    Const MSG_ERR_HELP_FILE As String = _
      "ヘルプファイルが開けません。"
    Const HELP_FILE_NAME As String = "YAPWALL.HTM"


    Private Shared _cnf As clsXmlFile(Of clsConfig)
    Private Shared WithEvents _wp As frmWallPaper
    Private Shared _main As frmMain

    <STAThread()> _
    Shared Sub Main()
        Dim configPath As String

        _cnf = Nothing
        _wp = Nothing
        _main = Nothing

        ' ビジュアルスタイルを有効にする
        Application.EnableVisualStyles()

        ' 二重起動チェック
        If Process.GetProcessesByName( _
          Process.GetCurrentProcess.ProcessName).Length > 1 Then
            ' The process count includes this process itself, so more than one means another
            ' process with the same name is already running.
            ErrorMsgBox(MSG_ERR_DUPRUN)
            Exit Sub
        End If

        configPath = Path.Combine( _
          GetFolderPath(SpecialFolder.LocalApplicationData), _
          "YapWall\user.config")
        _cnf = New clsXmlFile(Of clsConfig)(configPath)
        ' When Load returns False, a new clsConfig supplies the default settings.
        If Not (_cnf.Load()) Then
            _cnf.Item = New clsConfig()
        End If

        ' 構成設定を適用する
        _wp = New frmWallPaper()
        _wp.UpdateConfig(_cnf.Item)
        ' If this returns False, neither form is shown and Main falls straight through to closing
        ' the wallpaper form.
        If _wp.ExecuteSubApp() Then
            _wp.Show()
            _main = New frmMain()
            Application.Run(_main)
        End If

        _wp.Close()
        _wp = Nothing
        _cnf = Nothing
    End Sub

    ''' <summary>
    ''' ウィンドウの基本スタイルを定義する
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() _
      As System.Windows.Forms.CreateParams
        <Security.Permissions.SecurityPermission( _
          Security.Permissions.SecurityAction.Demand, _
          Flags:=Security.Permissions.SecurityPermissionFlag. _
                   UnmanagedCode)> _
        Get
            Dim cp As CreateParams = MyBase.CreateParams()
            With cp
                ' The extended style is replaced rather than combined, leaving only
                ' WS_EX_TOOLWINDOW, which keeps the window off the taskbar; with zero width and
                ' height the form stays out of sight while still owning the tray icon.
                .ExStyle = WS_EX_TOOLWINDOW
                .Style = WS_POPUP Or WS_VISIBLE Or WS_SYSMENU Or WS_MAXIMIZEBOX
                .Height = 0
                .Width = 0
            End With
            Return cp
        End Get
    End Property

#Region " コンテキストメニュー "

    Private Sub tsmiSettings_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles tsmiSettings.Click
        Using dlg As New dlgConfig
            ' The dialog receives the shared settings object; only on OK is its result adopted and
            ' reapplied to the wallpaper form.
            dlg.Config = _cnf
            If dlg.ShowDialog = DialogResult.OK Then
                _cnf = dlg.Config
                _wp.UpdateConfig(_cnf.Item)
            End If
        End Using
    End Sub

    Private Sub tsmiHelp_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles tsmiHelp.Click
        Dim helpFile As String

        helpFile = Path.Combine(Application.StartupPath, _
                                HELP_FILE_NAME)
        Try
            Process.Start(helpFile)
        Catch ex As Exception
            ErrorMsgBox(MSG_ERR_HELP_FILE)
        End Try
    End Sub

    Private Sub tsmiAbout_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles tsmiAbout.Click
        Using dlg As New dlgAboutBox
            dlg.ShowDialog()
        End Using
    End Sub

    Private Sub tsmiExit_Click(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles tsmiExit.Click
        Me.Close()
    End Sub

#End Region

    Private Sub frmMain_FormClosed(ByVal sender As Object, _
           ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        ' Mono's NotifyIcon does not join components, so Dispose never reaches it, and its
        ' finalizer then keeps the process from ending.
        niTaskTray.Dispose()
    End Sub

    Private Sub niTaskTray_DoubleClick(ByVal sender As System.Object, _
           ByVal e As System.EventArgs) Handles niTaskTray.DoubleClick
        ' Double-clicking the tray icon reuses the Settings menu item's handler.
        tsmiSettings.PerformClick()
    End Sub

    Private Shared Sub _wp_FormClosed(sender As Object, _
                                      e As FormClosedEventArgs) _
                                      Handles _wp.FormClosed
        ' Closing the wallpaper form also closes the main form, which ends Application.Run in
        ' Main; _main is checked because it is unset until after the wallpaper form is shown.
        If Not (IsNothing(_main)) Then _main.Close()
    End Sub
End Class
