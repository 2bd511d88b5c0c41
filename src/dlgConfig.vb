' A settings dialog that shows and edits a clsXmlFile(Of clsConfig) handed in through Config:
' window transparency, display mode, and an optional hotkey. On Load, InitControls fills both
' hotkey combo boxes before SetConfigInfo selects items from them, so that order is required. OK
' and Update both run Save, which validates the controls with CheckInput, copies their values into
' the config with GetConfigInfo, and writes the file. Only OK closes the dialog after a successful
' save. The outcome chosen by the buttons is kept in _ret and applied to DialogResult when the
' form closes.
Imports System.Windows.Forms

Public Class dlgConfig


#Region "定数宣言"
    Private Const MSG_ERR_SAVE_CONFIG As String = _
        "設定ファイルを保存できませんでした。"
    Private Const MSG_ERR_NOT_SELECT_MODE As String = _
        "表示モードが選択されていません。"
    Private Const MSG_ERR_NOT_SELECT_HOTKEY As String = _
        "ホットキーが選択されていません。"
#End Region

#Region "内部データ型"
    ''' <summary>
    ''' コンボボックス表示用データ型クラス
    ''' </summary>
    Private Class clsItemData
        Public Sub New()
            Value = 0
            Name = String.Empty
        End Sub
        ''' <summary>
        ''' The combo boxes show each item's ToString, so Name is the text the user sees.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function

        ''' <summary>
        ''' Holds either modifier flags or a Keys code; these are matched against HotkeyModi and
        ''' HotkeyVkey in the config.
        ''' </summary>
        Public Value As Integer
        Public Name As String
    End Class
#End Region

#Region "メンバー変数宣言"
    Private _cnf As clsXmlFile(Of clsConfig)
    ''' <summary>
    ''' Starts as Cancel, so closing the window without pressing OK reports Cancel.
    ''' </summary>
    Private _ret As System.Windows.Forms.DialogResult
#End Region

#Region "コンストラクタ"
    Public Sub New()
        InitializeComponent()
        _cnf = Nothing
        _ret = DialogResult.Cancel
    End Sub
#End Region

#Region "プロパティー"
    ''' <summary>
    ''' コンフィグデータ
    ''' </summary>
    Public Property Config() As clsXmlFile(Of clsConfig)
        Get
            Return _cnf
        End Get
        Set(ByVal value As clsXmlFile(Of clsConfig))
            _cnf = value
        End Set
    End Property
#End Region

#Region "フォーム処理"
    Private Sub dlgConfig_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        InitControls()
        ' Config must be assigned before the form loads, because this reads _cnf.Item.
        SetConfigInfo(_cnf.Item)
    End Sub
    Private Sub dlgConfig_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) _
        Handles Me.FormClosed
        ' Applies the result stored by the buttons, whichever way the form was closed.
        Me.DialogResult = _ret
    End Sub
#End Region

#Region "ボタンイベント"
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        ' If validation or writing fails, Save has already shown the error and the dialog stays
        ' open.
        If Save() Then
            _ret = DialogResult.OK
            Me.Close()
        End If
    End Sub
    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        _ret = DialogResult.Cancel
        Me.Close()
    End Sub
    Private Sub trbTransparent_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles trbTransparent.Scroll
        lblTransparent.Text = String.Format("{0}%", trbTransparent.Value)
    End Sub
    Private Sub cmdUpdate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUpdate.Click
        ' Writes the file but leaves _ret alone, so a later Cancel still reports Cancel even
        ' though the file was saved.
        Save()
    End Sub
    Private Sub chkHotkey_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkHotkey.CheckedChanged
        ' Only enables or disables the combos; their selections are kept while they are disabled.
        If chkHotkey.Checked Then
            cboModi.Enabled = True
            cboVkey.Enabled = True
        Else
            cboModi.Enabled = False
            cboVkey.Enabled = False
        End If
    End Sub
#End Region

#Region "コントロール操作"
    Private Sub InitControls()
        Dim arr As List(Of clsItemData)
        Dim key As Keys
        Dim itm As clsItemData

        '--修飾コンボボックス
        arr = New List(Of clsItemData)
        arr.Clear()
        'Ctrl
        itm = New clsItemData
        With itm
            .Value = MOD_CONTROL
            .Name = "Ctrl"
        End With
        arr.Add(itm)
        'Alt
        itm = New clsItemData
        With itm
            .Value = MOD_ALT
            .Name = "Alt"
        End With
        arr.Add(itm)
        'Shift
        itm = New clsItemData
        With itm
            .Value = MOD_SHIFT
            .Name = "Shift"
        End With
        arr.Add(itm)
        'Ctrl+Alt
        itm = New clsItemData
        With itm
            ' Combined modifiers are the bitwise Or of the single flags, so one integer can stand
            ' for several keys.
            .Value = MOD_CONTROL Or MOD_ALT
            .Name = "Ctrl+Alt"
        End With
        arr.Add(itm)
        'Ctrl+Shift
        itm = New clsItemData
        With itm
            .Value = MOD_CONTROL Or MOD_SHIFT
            .Name = "Ctrl+Shift"
        End With
        arr.Add(itm)
        'Alt+Shift
        itm = New clsItemData
        With itm
            .Value = MOD_ALT Or MOD_SHIFT
            .Name = "Alt+Shift"
        End With
        arr.Add(itm)
        'Ctrl+Alt+Shift
        itm = New clsItemData
        With itm
            .Value = MOD_CONTROL Or MOD_ALT Or MOD_SHIFT
            .Name = "Ctrl+Alt+Shift"
        End With
        arr.Add(itm)
        Me.cboModi.Items.AddRange(arr.ToArray())

        '--仮想キーコンボボックス
        arr = New List(Of clsItemData)
        arr.Clear()
        '数字
        For key = Keys.D0 To Keys.D9
            itm = New clsItemData
            With itm
                .Value = key
                .Name = Chr(.Value)
            End With
            arr.Add(itm)
        Next
        'アルファベット
        For key = Keys.A To Keys.Z
            itm = New clsItemData
            With itm
                .Value = key
                .Name = key.ToString
            End With
            arr.Add(itm)
        Next
        'ファンクションキー
        For key = Keys.F1 To Keys.F24
            itm = New clsItemData
            With itm
                .Value = key
                .Name = key.ToString
            End With
            arr.Add(itm)
        Next
        Me.cboVkey.Items.AddRange(arr.ToArray)
    End Sub
    Private Function SetConfigInfo(cnf As clsConfig) As Boolean
        With cnf
            '透明度
            Me.trbTransparent.Value = .Transparent
            Me.lblTransparent.Text = _
                String.Format("{0}%", Me.trbTransparent.Value)
            '表示モード
            Select Case .Mode
                Case clsConfig.MODE_TYPE.MODE_TOPMOST
                    radTopMost.Checked = True
                    radNotActive.Checked = False
                Case clsConfig.MODE_TYPE.MODE_EXCACTIVE
                    radTopMost.Checked = False
                    radNotActive.Checked = True
                ' Any other stored mode falls back to the not-active choice.
                Case Else
                    radTopMost.Checked = False
                    radNotActive.Checked = True
            End Select
            'ホットキーの使用
            Me.chkHotkey.Checked = .HotkeyEnabled
            If chkHotkey.Checked Then
                Dim itm As clsItemData

                '修飾
                For Each itm In Me.cboModi.Items
                    ' If no item matches the stored value, nothing is selected, and CheckInput
                    ' will block a save while the hotkey stays enabled.
                    If itm.Value = .HotkeyModi Then
                        cboModi.SelectedItem = itm
                        Exit For
                    End If
                Next
                cboModi.Enabled = True
                '仮想キー
                For Each itm In Me.cboVkey.Items
                    If itm.Value = .HotkeyVkey Then
                        Me.cboVkey.SelectedItem = itm
                        Exit For
                    End If
                Next
                cboVkey.Enabled = True
            Else
                cboModi.Enabled = False
                cboVkey.Enabled = False
            End If
        End With
        Return True
    End Function
    Private Function GetConfigInfo(cnf As clsConfig) As Boolean
        With cnf
            '透明度
            .Transparent = Me.trbTransparent.Value
            '表示モード
            If radTopMost.Checked Then
                .Mode = clsConfig.MODE_TYPE.MODE_TOPMOST
            Else
                .Mode = clsConfig.MODE_TYPE.MODE_EXCACTIVE
            End If
            'ホットキーの使用
            .HotkeyEnabled = chkHotkey.Checked
            If .HotkeyEnabled Then
                '修飾
                If Not IsNothing(cboModi.SelectedItem) Then
                    ' The selected object is always a clsItemData, because InitControls adds only
                    ' that type.
                    .HotkeyModi = CType(cboModi.SelectedItem, clsItemData).Value
                Else
                    ' Zero is a fallback only; CheckInput stops a save with the hotkey on and
                    ' nothing selected.
                    .HotkeyModi = 0
                End If
                '仮想キー
                If Not IsNothing(cboVkey.SelectedItem) Then
                    .HotkeyVkey = CType(cboVkey.SelectedItem, clsItemData).Value
                Else
                    .HotkeyVkey = 0
                End If
            Else
                ' A disabled hotkey clears both values so that old selections are not persisted.
                .HotkeyModi = 0
                .HotkeyVkey = 0
            End If
        End With

        Return True
    End Function
#End Region

#Region "処理メソッド"
    Private Function Save() As Boolean
        ' Save is also the function's return variable here, used as a running success flag.
        Save = CheckInput()
        If Save Then
            Save = SaveData()
            If Not Save Then
                ErrorMsgBox(MSG_ERR_SAVE_CONFIG)
            End If
        End If
        Return Save
    End Function
    Private Function CheckInput() As Boolean
        '--必須データチェック
        '表示モード選択
        If Not radTopMost.Checked And Not radNotActive.Checked Then
            ErrorMsgBox(MSG_ERR_NOT_SELECT_MODE)
            radTopMost.Focus()
            Return False
        End If
        'ホットキー選択
        If chkHotkey.Checked AndAlso _
            (cboModi.SelectedIndex = -1 Or cboVkey.SelectedIndex = -1) Then
            ErrorMsgBox(MSG_ERR_NOT_SELECT_HOTKEY)
            cboModi.Focus()
            Return False
        End If

        CheckInput = True
    End Function
    Private Function SaveData() As Boolean
        ' The config object is updated in place before writing, so it holds the new values even if
        ' the file write fails.
        GetConfigInfo(_cnf.Item)
        ' The result of the file's Save becomes the save result; False makes Save show
        ' MSG_ERR_SAVE_CONFIG.
        Return _cnf.Save
    End Function
#End Region
End Class
