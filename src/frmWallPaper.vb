' Shows a form sized to the primary screen that paints the current desktop wallpaper itself, using
' a WallPaperInfo snapshot and the image CreateImage loads from its path. ReadWallPaperInfo takes
' a fresh snapshot and replaces the stored snapshot and bitmap only when Equals finds a
' difference. WndProc calls it on setting, system color and registered setting-change messages,
' and when the hotkey shows the form, then repaints only on a change. A registered
' window-activated message moves the form in the z-order next to the foreground window unless the
' form is topmost. StartSubApp launches one or two helper processes given the form's handle;
' either helper exiting closes the form, and closing stops both helpers and releases the hotkey.
Imports System.Runtime.InteropServices
Imports System.Text

Public Class frmWallPaper

#Region "Win32"

    <DllImport("user32.dll")> Private Shared Function RegisterHotKey(ByVal hwnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal vk As Integer) As Integer
    End Function
    <DllImport("user32.dll")> Private Shared Function UnregisterHotKey(ByVal hwnd As IntPtr, ByVal id As Integer) As Integer
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function RegisterWindowMessage(ByVal lpString As String) As UInteger
    End Function

    <DllImport("user32.dll")> Private Shared Function SetWindowPos(ByVal hWnd As IntPtr, ByVal hWndInsertAfter As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal flags As Integer) As UInteger
    End Function
    <DllImport("user32.dll")> Private Shared Function GetForegroundWindow() As IntPtr
    End Function
    <DllImport("user32.dll")> Private Shared Function SetForegroundWindow(ByVal hwnd As IntPtr) As IntPtr
    End Function
    <DllImport("user32.dll")> Private Shared Function PostMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As IntPtr) As IntPtr
    End Function
    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Shared Function GetClassName(ByVal hWnd As IntPtr, ByVal lpClassName As StringBuilder, ByVal nMaxCount As Integer) As Integer
    End Function

    <DllImport("user32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Private Shared Function FindWindowEx(ByVal parentHandle As IntPtr, ByVal childAfter As IntPtr, ByVal lclassName As String, ByVal windowTitle As String) As IntPtr
    End Function

    ''' <summary>
    ''' StartSubApp uses a nonzero result to decide whether the 64-bit helper is launched as well.
    ''' </summary>
    Private Declare Function IsWow64 Lib "ywHook32.dll" () As Integer

    Private Const WM_ACTIVATEAPP As Integer = &H1C
    Private Const WM_SETTINGCHANGE As Integer = &H1A
    Private Const WM_SYSCOLORCHANGE As Integer = &H15
    Private Const WM_SYSCOMMAND As Integer = &H112
    Private Const WM_HOTKEY As Integer = &H312

    Private Const WA_ACTIVE As Integer = 1
    Private Const WA_CLICKACTIVE As Integer = 2
    Private Const WA_INACTIVE As Integer = 0

    Private Const SWP_NOSIZE As Integer = &H1
    Private Const SWP_NOMOVE As Integer = &H2
    Private Const SWP_NOACTIVATE As Integer = &H10
    Private Const SWP_SHOWWINDOW As Integer = &H40

    Private Const SC_CLOSE As Integer = &HF060

    ''' <summary>
    ''' Zero handle, which SetWindowPos treats as the top of the z-order.
    ''' </summary>
    Private ReadOnly HWND_TOP As IntPtr = New IntPtr(0)

#End Region

    ''' <summary>
    ''' Names passed to RegisterWindowMessage in Load; every process registering the same name gets
    ''' the same message number, which WndProc compares against.
    ''' </summary>
    Private Const RWM_SHELL_WINDOWACTIVATED As String = "__RWM_SHELL_WINDOWACTIVATED__"
    Private Const RWM_CWRET_SETTINGCHANGE As String = "__RWM_CWRET_SETTINGCHANGE__"

    Private Const YWSUB32_EXE_NAME As String = "ywSub32.exe"
    Private Const YWSUB64_EXE_NAME As String = "ywSub64.exe"

    ''' <summary>
    ''' Helper exit codes that ExitSubApp reports with an error box.
    ''' </summary>
    Private Const EXIT_CODE_CREATE As Integer = &HFF
    Private Const EXIT_CODE_CMDLINE As Integer = &HFE
    Private Const EXIT_CODE_HOOK As Integer = &HFD

    Private Const MSG_ERR_EXECUTE As String = "が正しく起動できませんでした。"
    Private Const MSG_ERR_YWSUB32 As String = YWSUB32_EXE_NAME & MSG_ERR_EXECUTE
    Private Const MSG_ERR_YWSUB64 As String = YWSUB64_EXE_NAME & MSG_ERR_EXECUTE

    ''' <summary>
    ''' Identifier passed to RegisterHotKey and returned in the wParam of WM_HOTKEY.
    ''' </summary>
    Private Const HKID_TRG_VISIBLE As Integer = 1

    Private _uimsgWindowActivated As UInteger
    Private _uimsgSettingChange As UInteger

    Private WithEvents _pr32 As Process
    Private WithEvents _pr64 As Process

    ''' <summary>
    ''' True only while a hotkey registration has succeeded and hasn't been undone, so
    ''' UnregisterHotKey is called only for a live registration.
    ''' </summary>
    Private _hkflag As Boolean

    ''' <summary>
    ''' Last snapshot and the image loaded from its wallpaper path; ReadWallPaperInfo replaces both
    ''' together and Paint uses both.
    ''' </summary>
    Private _wpi As WallPaperInfo
    Private _bmp As Bitmap

    ''' <summary>
    ''' Applies opacity, topmost mode and hotkey from the configuration; it can be called
    ''' repeatedly, because SetHotKey drops any earlier registration first.
    ''' </summary>
    Public Sub UpdateConfig(ByVal cnf As clsConfig)
        With cnf

            ' 透明度を設定
            Me.Opacity = .Transparent

            If .Mode = clsConfig.MODE_TYPE.MODE_TOPMOST Then
                Me.TopMost = True
            Else
                Me.TopMost = False
            End If

            If (.HotkeyEnabled) Then
                ' ホットキーを設定
                SetHotKey(.HotkeyModi, .HotkeyVkey)
            Else
                ' ホットキーを解除
                UnsetHotKey()
            End If

        End With
    End Sub

    Public Function ExecuteSubApp() As Boolean
        Return StartSubApp()
    End Function

    Private Sub frmWallPaper_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' 仮想スクリーン外(左上)へ移動する
        Dim pt As Point = Screen.PrimaryScreen.Bounds.Location
        ' Offsets the primary screen's top-left corner by the form's size, placing the form fully
        ' above and to the left of it: with the primary screen at (0, 0) and a 300 by 200 form,
        ' the location becomes (-300, -200).
        pt.Offset(-Me.Size.Width, -Me.Size.Height)
        Me.Location = pt
        '
        _uimsgWindowActivated = RegisterWindowMessage(RWM_SHELL_WINDOWACTIVATED)
        ' The returned numbers are kept for the life of the form, and the Case Else branch of
        ' WndProc compares incoming messages against them.
        _uimsgSettingChange = RegisterWindowMessage(RWM_CWRET_SETTINGCHANGE)
        '
        Me.Bounds = Screen.PrimaryScreen.Bounds
        '
        ReadWallPaperInfo()
    End Sub

    Private Sub frmWallPaper_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Me.BringToFront()
    End Sub

    ''' <summary>
    ''' Releases the hotkey and stops the helpers. When a helper's Exited event caused the close,
    ''' that helper has already exited, so ExitSubApp only checks its exit code.
    ''' </summary>
    Private Sub frmWallPaper_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '
        If (_hkflag) Then
            UnregisterHotKey(Me.Handle, HKID_TRG_VISIBLE)
        End If
        '
        ExitSubApp()
    End Sub

    Private Sub frmWallPaper_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        ' Paints nothing until ReadWallPaperInfo has stored a first snapshot.
        DrawWallPaper(e.Graphics, _wpi, _bmp)
    End Sub

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        '
        Select Case m.Msg
            Case WM_HOTKEY
                ' Only the identifier registered by SetHotKey is handled here; other hotkey
                ' identifiers go to the base class.
                Select Case CInt(m.WParam)
                    Case HKID_TRG_VISIBLE
                        ' Each press toggles visibility. On showing, the settings are read again,
                        ' and the form is repainted and raised only if they changed since the last
                        ' read.
                        Me.Visible = Not Me.Visible
                        If Me.Visible Then
                            If (ReadWallPaperInfo()) Then
                                Me.Invalidate()
                                Me.BringToFront()
                            End If
                        End If
                    Case Else
                        MyBase.WndProc(m)
                End Select
            ' Any setting or system color change rereads the settings. The form is repainted and
            ' raised only when the snapshot differs and the form is visible, and the message is
            ' still passed to the base class.
            Case WM_SETTINGCHANGE, WM_SYSCOLORCHANGE
                If (ReadWallPaperInfo()) Then
                    If (Me.Visible) Then
                        Me.Invalidate()
                        Me.BringToFront()
                    End If
                End If
                MyBase.WndProc(m)
            Case Else
                ' Registered message numbers aren't constants, so they are compared here at run
                ' time instead of in a Case.
                If m.Msg = _uimsgWindowActivated Then
                    If Me.Visible Then
                        ' A topmost form is left where it is; only a form that isn't topmost
                        ' follows the foreground window.
                        If Me.TopMost Then
                        Else
                            '
                            Dim hWndTarget As IntPtr = GetForegroundWindow()
                            ' A zero handle means there is no foreground window, and the message
                            ' is ignored.
                            If (hWndTarget = IntPtr.Zero) Then
                                'かもしれないけど無視する。
                            Else
                                'デスクトップ関連のウィンドウの場合は再生すると絶対に最背面になる(位置じゃない)
                                'デスクトップ関連のウィンドウじゃない場合は対象の位置で再生すると最背面にもどる
                                'デスクトップじゃないときの最背面もウィンドウの位置や大きさ関係なく最背面にもどらない。

                                '再生で位置を変えると最背面にもどる。

                                If IsDesktopWindow(hWndTarget) Then
                                    ' For a desktop window, the form goes to the top of the
                                    ' z-order without activation and without any size or position
                                    ' change.
                                    SetWindowPos(Me.Handle, HWND_TOP, 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE Or SWP_NOACTIVATE Or SWP_SHOWWINDOW)
                                Else
                                    ' For any other window, the foreground window is used as
                                    ' hWndInsertAfter, which places the form directly below it in
                                    ' the z-order.
                                    SetWindowPos(Me.Handle, hWndTarget, 0, 0, 0, 0, SWP_NOSIZE Or SWP_NOMOVE Or SWP_NOACTIVATE Or SWP_SHOWWINDOW)
                                End If

                            End If

                        End If
                    End If

                ElseIf m.Msg = _uimsgSettingChange Then
                    ' Handled like WM_SETTINGCHANGE: reread, and repaint and raise only on a
                    ' change while visible.
                    If (ReadWallPaperInfo()) Then
                        If (Me.Visible) Then
                            Me.Invalidate()
                            Me.BringToFront()
                        End If
                    End If
                End If
                MyBase.WndProc(m)
        End Select

    End Sub

    Private Sub _pr32_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pr32.Exited
        ' StartSubApp sets SynchronizingObject, so Exited is raised on the form's thread and Close
        ' can be called directly.
        Me.Close()
    End Sub

    Private Sub _pr64_Exited(ByVal sender As Object, ByVal e As System.EventArgs) Handles _pr64.Exited
        Me.Close()
    End Sub

    Private Function SetHotKey(ByVal modifiers As Integer, ByVal vkey As Keys) As Boolean
        Dim flag As Boolean = False

        ' Any earlier registration is released first, so changing the key combination leaves only
        ' one registration.
        UnsetHotKey()

        ' RegisterHotKey returns zero when the combination can't be registered, for example when
        ' another window already holds it; _hkflag then stays False.
        If RegisterHotKey(Me.Handle, HKID_TRG_VISIBLE, modifiers, CInt(vkey)) Then
            _hkflag = True
            flag = True
        Else
            flag = False
        End If

        Return flag
    End Function

    Private Function UnsetHotKey() As Boolean
        If _hkflag Then
            UnregisterHotKey(Me.Handle, HKID_TRG_VISIBLE)
            _hkflag = False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True when the stored snapshot was replaced: always on the first call, and afterwards
    ''' only when Equals finds a difference.
    ''' </summary>
    Private Function ReadWallPaperInfo() As Boolean
        Dim flag As Boolean

        Dim tmpWpi As WallPaperInfo = New WallPaperInfo()
        tmpWpi.Read()

        If IsNothing(_wpi) Then
            _wpi = tmpWpi
            flag = True
        Else
            If (_wpi.Equals(tmpWpi)) Then
                tmpWpi = Nothing
                flag = False
            Else
                _wpi = tmpWpi
                flag = True
            End If
        End If

        If flag Then
            ' The old bitmap is disposed before it is replaced. If the new file can't be loaded,
            ' _bmp becomes Nothing and DrawWallPaper paints only the background color.
            If Not IsNothing(_bmp) Then
                _bmp.Dispose()
            End If
            _bmp = CreateImage(_wpi.Wallpaper)
        End If

        Return flag
    End Function

    Private Sub DrawWallPaper(ByVal g As Graphics, ByVal wpi As WallPaperInfo, ByVal bmp As Bitmap)
        Dim x As Integer
        Dim y As Integer

        If IsNothing(wpi) Then
            Exit Sub
        End If

        ' Every paint first resizes the form to the snapshot's screen bounds and sets the
        ' background color, which then shows around the image or in place of it.
        Me.Bounds = wpi.Bounds

        Me.BackColor = wpi.Background

        If IsNothing(bmp) Then
            Exit Sub
        End If

        g.InterpolationMode = Drawing2D.InterpolationMode.HighQualityBicubic

        ' TileWallpaper 0 draws one image placed according to WallpaperStyle, 1 tiles it, and any
        ' other value draws no image.
        Select Case wpi.TileWallpaper
            Case 0
                Dim z As Double
                Select Case wpi.WallpaperStyle

                    Case 0 ' 中央
                        ' Centers the image at its natural size: a 1024 by 768 image on a 1920 by
                        ' 1080 client starts at (448, 156). A larger image gets negative offsets
                        ' and is cropped equally on both sides.
                        x = (Me.ClientSize.Width - bmp.Width) \ 2
                        y = (Me.ClientSize.Height - bmp.Height) \ 2
                        g.DrawImage(bmp, x, y, bmp.Width, bmp.Height)

                    Case 2 ' 拡大・縮小
                        ' Stretches the image to the whole client area without keeping its aspect
                        ' ratio.
                        g.DrawImage(bmp, 0, 0, Me.ClientSize.Width, Me.ClientSize.Height)

                    Case 6 ' 高さに合わせる
                        ' Scales by client height over image height, keeping the aspect ratio, and
                        ' centers horizontally: a 1600 by 1200 image on a 1920 by 1080 client
                        ' gives z 0.9, width 1440 and x 240.
                        z = (Me.ClientSize.Height / bmp.Height)
                        x = ((Me.ClientSize.Width) - CInt(bmp.Width * z)) \ 2
                        y = 0
                        g.DrawImage(bmp, x, y,
                                    CInt(bmp.Width * z), Me.ClientSize.Height)

                    Case 10 ' 幅に合わせる
                        ' Scales by client width over image width and centers vertically: the same
                        ' 1600 by 1200 image gives z 1.2, height 1440 and y -180, cropping 180
                        ' pixels at the top and at the bottom.
                        z = (Me.ClientSize.Width / bmp.Width)
                        x = 0
                        y = ((Me.ClientSize.Height) - CInt(bmp.Height * z)) \ 2
                        g.DrawImage(bmp, x, y,
                                    Me.ClientSize.Width, CInt(bmp.Height * z))

                    ' These styles draw nothing over the background color.
                    Case 1, 3, 4, 5, 7, 8, 9 ' 残り7つ

                End Select
            Case 1
                ' Tiles from the top-left corner. Both loops include the client size as an end
                ' value, so the last row and column may lie partly outside: a width of 1920 with a
                ' 1024-wide image draws at x 0 and 1024.
                For y = 0 To Me.ClientSize.Height Step bmp.Height
                    For x = 0 To Me.ClientSize.Width Step bmp.Width
                        g.DrawImage(bmp, x, y)
                    Next
                Next
        End Select

    End Sub

    ''' <summary>
    ''' Returns True once the 32-bit helper has started and, where IsWow64 is nonzero, the 64-bit
    ''' one too. A failed start stops any helper already started and shows an error box.
    ''' </summary>
    Private Function StartSubApp() As Boolean
        Dim flag As Boolean = False

        Try
            ' The form's handle, as decimal text, is the helper's only argument.
            _pr32 = Process.Start(YWSUB32_EXE_NAME, _
                                  Me.Handle.ToString)
            ' SynchronizingObject makes Exited run on the form's thread, and EnableRaisingEvents
            ' is needed for Exited to be raised at all.
            _pr32.SynchronizingObject = Me
            _pr32.EnableRaisingEvents = True

            ' IsWow64 returns an Integer, and any nonzero value counts as true here.
            If IsWow64() Then
                Try
                    _pr64 = Process.Start(YWSUB64_EXE_NAME, _
                                          Me.Handle.ToString)
                    _pr64.SynchronizingObject = Me
                    _pr64.EnableRaisingEvents = True

                    flag = True
                Catch ex As Exception
                    ' Stops the 32-bit helper, which is already running, before reporting the
                    ' 64-bit failure.
                    ExitSubApp()
                    ErrorMsgBox(MSG_ERR_YWSUB64)
                End Try
            Else
                ' IsWow64=0なのでywsub64.exeを起動するひつようなし
                flag = True
            End If
        Catch ex As Exception
            ExitSubApp()
            ErrorMsgBox(MSG_ERR_YWSUB32)
        End Try

        Return flag
    End Function

    ''' <summary>
    ''' Stops the 64-bit helper first, then the 32-bit one, and clears each field so that a second
    ''' call does nothing.
    ''' </summary>
    Private Sub ExitSubApp()
        Dim pr As Process

        If Not IsNothing(_pr64) Then
            pr = _pr64
            If Not pr.HasExited Then
                ' Asks the helper to close through its main window and waits up to one second; a
                ' helper still running after that isn't killed.
                pr.CloseMainWindow()
                pr.WaitForExit(1000)
            End If

            Try
                ' ExitCode throws while the process is still running; that case is ignored and no
                ' message is shown.
                Select Case pr.ExitCode
                    Case EXIT_CODE_HOOK, EXIT_CODE_CMDLINE, EXIT_CODE_CREATE
                        ErrorMsgBox(MSG_ERR_YWSUB64)
                End Select
            Catch ex As Exception
            End Try
            pr.Dispose()

            pr = Nothing
            _pr64 = Nothing
        End If

        If Not IsNothing(_pr32) Then
            pr = _pr32
            If Not pr.HasExited Then
                pr.CloseMainWindow()
                pr.WaitForExit(1000)
            End If

            Try
                Select Case pr.ExitCode
                    Case EXIT_CODE_HOOK, EXIT_CODE_CMDLINE, EXIT_CODE_CREATE
                        ErrorMsgBox(MSG_ERR_YWSUB32)
                End Select
            Catch ex As Exception
            End Try
            pr.Dispose()

            pr = Nothing
            _pr32 = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Returns True only for a Progman or WorkerW window that has a SHELLDLL_DefView child.
    ''' </summary>
    Private Function IsDesktopWindow(ByVal hWnd As IntPtr) As Boolean
        Dim flag As Boolean = False

        ' The buffer holds 80 characters; a longer class name is cut off and can't match.
        Dim sb As StringBuilder = New StringBuilder("", 80)
        GetClassName(hWnd, sb, sb.Capacity)

        If sb.ToString = "Progman" Or sb.ToString = "WorkerW" Then
            ' デスクトップウィンドウ or アイコンウィンドウがある場合、デスクトップウィンドウ扱いとする
            Dim result As IntPtr = FindWindowEx(hWnd, IntPtr.Zero, "SHELLDLL_DefView", Nothing)
            If result <> IntPtr.Zero Then
                flag = True
            End If
        End If

        Return flag
    End Function


End Class
