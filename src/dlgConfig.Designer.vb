<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgConfig
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(dlgConfig))
        Me.tlpButtons = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.cmdUpdate = New System.Windows.Forms.Button()
        Me.grpHotkey = New System.Windows.Forms.GroupBox()
        Me.chkHotkey = New System.Windows.Forms.CheckBox()
        Me.lblPlus = New System.Windows.Forms.Label()
        Me.cboVkey = New System.Windows.Forms.ComboBox()
        Me.cboModi = New System.Windows.Forms.ComboBox()
        Me.grpTransparent = New System.Windows.Forms.GroupBox()
        Me.lblTransparent = New System.Windows.Forms.Label()
        Me.lblMax = New System.Windows.Forms.Label()
        Me.lblMin = New System.Windows.Forms.Label()
        Me.trbTransparent = New System.Windows.Forms.TrackBar()
        Me.grpMode = New System.Windows.Forms.GroupBox()
        Me.radNotActive = New System.Windows.Forms.RadioButton()
        Me.radTopMost = New System.Windows.Forms.RadioButton()
        Me.tlpButtons.SuspendLayout()
        Me.grpHotkey.SuspendLayout()
        Me.grpTransparent.SuspendLayout()
        CType(Me.trbTransparent, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.grpMode.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpButtons
        '
        Me.tlpButtons.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpButtons.ColumnCount = 3
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpButtons.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.tlpButtons.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.tlpButtons.Controls.Add(Me.OK_Button, 0, 0)
        Me.tlpButtons.Controls.Add(Me.cmdUpdate, 2, 0)
        Me.tlpButtons.Location = New System.Drawing.Point(262, 323)
        Me.tlpButtons.Name = "tlpButtons"
        Me.tlpButtons.RowCount = 1
        Me.tlpButtons.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpButtons.Size = New System.Drawing.Size(222, 27)
        Me.tlpButtons.TabIndex = 900
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 21)
        Me.Cancel_Button.TabIndex = 902
        Me.Cancel_Button.Text = "キャンセル"
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 21)
        Me.OK_Button.TabIndex = 901
        Me.OK_Button.Text = "OK"
        '
        'cmdUpdate
        '
        Me.cmdUpdate.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.cmdUpdate.Location = New System.Drawing.Point(150, 3)
        Me.cmdUpdate.Name = "cmdUpdate"
        Me.cmdUpdate.Size = New System.Drawing.Size(67, 21)
        Me.cmdUpdate.TabIndex = 903
        Me.cmdUpdate.Text = "適用(&A)"
        '
        'grpHotkey
        '
        Me.grpHotkey.Controls.Add(Me.chkHotkey)
        Me.grpHotkey.Controls.Add(Me.lblPlus)
        Me.grpHotkey.Controls.Add(Me.cboVkey)
        Me.grpHotkey.Controls.Add(Me.cboModi)
        Me.grpHotkey.Location = New System.Drawing.Point(17, 222)
        Me.grpHotkey.Margin = New System.Windows.Forms.Padding(8)
        Me.grpHotkey.Name = "grpHotkey"
        Me.grpHotkey.Size = New System.Drawing.Size(462, 76)
        Me.grpHotkey.TabIndex = 200
        Me.grpHotkey.TabStop = False
        Me.grpHotkey.Text = "ホットキー(&H)"
        '
        'chkHotkey
        '
        Me.chkHotkey.AutoSize = True
        Me.chkHotkey.Location = New System.Drawing.Point(6, 18)
        Me.chkHotkey.Name = "chkHotkey"
        Me.chkHotkey.Size = New System.Drawing.Size(136, 16)
        Me.chkHotkey.TabIndex = 201
        Me.chkHotkey.Text = "ホットキーを使用する(&E)"
        Me.chkHotkey.UseVisualStyleBackColor = True
        '
        'lblPlus
        '
        Me.lblPlus.AutoSize = True
        Me.lblPlus.Location = New System.Drawing.Point(132, 43)
        Me.lblPlus.Name = "lblPlus"
        Me.lblPlus.Size = New System.Drawing.Size(11, 12)
        Me.lblPlus.TabIndex = 203
        Me.lblPlus.Text = "+"
        '
        'cboVkey
        '
        Me.cboVkey.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVkey.FormattingEnabled = True
        Me.cboVkey.Location = New System.Drawing.Point(149, 40)
        Me.cboVkey.Name = "cboVkey"
        Me.cboVkey.Size = New System.Drawing.Size(120, 20)
        Me.cboVkey.TabIndex = 204
        '
        'cboModi
        '
        Me.cboModi.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboModi.FormattingEnabled = True
        Me.cboModi.Location = New System.Drawing.Point(6, 40)
        Me.cboModi.Name = "cboModi"
        Me.cboModi.Size = New System.Drawing.Size(120, 20)
        Me.cboModi.TabIndex = 202
        '
        'grpTransparent
        '
        Me.grpTransparent.Controls.Add(Me.lblTransparent)
        Me.grpTransparent.Controls.Add(Me.lblMax)
        Me.grpTransparent.Controls.Add(Me.lblMin)
        Me.grpTransparent.Controls.Add(Me.trbTransparent)
        Me.grpTransparent.Location = New System.Drawing.Point(17, 17)
        Me.grpTransparent.Margin = New System.Windows.Forms.Padding(8)
        Me.grpTransparent.Name = "grpTransparent"
        Me.grpTransparent.Padding = New System.Windows.Forms.Padding(8)
        Me.grpTransparent.Size = New System.Drawing.Size(462, 101)
        Me.grpTransparent.TabIndex = 0
        Me.grpTransparent.TabStop = False
        Me.grpTransparent.Text = "透明度(&P)"
        '
        'lblTransparent
        '
        Me.lblTransparent.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTransparent.Location = New System.Drawing.Point(210, 71)
        Me.lblTransparent.Name = "lblTransparent"
        Me.lblTransparent.Size = New System.Drawing.Size(42, 20)
        Me.lblTransparent.TabIndex = 3
        Me.lblTransparent.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblMax
        '
        Me.lblMax.AutoSize = True
        Me.lblMax.Location = New System.Drawing.Point(410, 75)
        Me.lblMax.Name = "lblMax"
        Me.lblMax.Size = New System.Drawing.Size(41, 12)
        Me.lblMax.TabIndex = 4
        Me.lblMax.Text = "不透明"
        '
        'lblMin
        '
        Me.lblMin.AutoSize = True
        Me.lblMin.Location = New System.Drawing.Point(11, 75)
        Me.lblMin.Name = "lblMin"
        Me.lblMin.Size = New System.Drawing.Size(29, 12)
        Me.lblMin.TabIndex = 2
        Me.lblMin.Text = "透明"
        '
        'trbTransparent
        '
        Me.trbTransparent.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trbTransparent.LargeChange = 10
        Me.trbTransparent.Location = New System.Drawing.Point(11, 23)
        Me.trbTransparent.Maximum = 90
        Me.trbTransparent.Name = "trbTransparent"
        Me.trbTransparent.Size = New System.Drawing.Size(440, 45)
        Me.trbTransparent.TabIndex = 1
        Me.trbTransparent.TickFrequency = 10
        '
        'grpMode
        '
        Me.grpMode.Controls.Add(Me.radNotActive)
        Me.grpMode.Controls.Add(Me.radTopMost)
        Me.grpMode.Location = New System.Drawing.Point(17, 134)
        Me.grpMode.Margin = New System.Windows.Forms.Padding(8)
        Me.grpMode.Name = "grpMode"
        Me.grpMode.Padding = New System.Windows.Forms.Padding(8)
        Me.grpMode.Size = New System.Drawing.Size(462, 72)
        Me.grpMode.TabIndex = 100
        Me.grpMode.TabStop = False
        Me.grpMode.Text = "表示モード(&M)"
        '
        'radNotActive
        '
        Me.radNotActive.AutoSize = True
        Me.radNotActive.Location = New System.Drawing.Point(11, 45)
        Me.radNotActive.Name = "radNotActive"
        Me.radNotActive.Size = New System.Drawing.Size(151, 16)
        Me.radNotActive.TabIndex = 102
        Me.radNotActive.TabStop = True
        Me.radNotActive.Text = "アクティブウィンドウを除く(&N)"
        Me.radNotActive.UseVisualStyleBackColor = True
        '
        'radTopMost
        '
        Me.radTopMost.AutoSize = True
        Me.radTopMost.Location = New System.Drawing.Point(11, 23)
        Me.radTopMost.Name = "radTopMost"
        Me.radTopMost.Size = New System.Drawing.Size(83, 16)
        Me.radTopMost.TabIndex = 101
        Me.radTopMost.TabStop = True
        Me.radTopMost.Text = "常に手前(&T)"
        Me.radTopMost.UseVisualStyleBackColor = True
        '
        'dlgConfig
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(496, 362)
        Me.Controls.Add(Me.tlpButtons)
        Me.Controls.Add(Me.grpMode)
        Me.Controls.Add(Me.grpTransparent)
        Me.Controls.Add(Me.grpHotkey)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgConfig"
        Me.Text = "やっぱり壁紙が好き.NET設定"
        Me.tlpButtons.ResumeLayout(False)
        Me.grpHotkey.ResumeLayout(False)
        Me.grpHotkey.PerformLayout()
        Me.grpTransparent.ResumeLayout(False)
        Me.grpTransparent.PerformLayout()
        CType(Me.trbTransparent, System.ComponentModel.ISupportInitialize).EndInit()
        Me.grpMode.ResumeLayout(False)
        Me.grpMode.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents tlpButtons As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents cmdUpdate As System.Windows.Forms.Button
    Friend WithEvents grpHotkey As System.Windows.Forms.GroupBox
    Friend WithEvents grpTransparent As System.Windows.Forms.GroupBox
    Friend WithEvents lblTransparent As System.Windows.Forms.Label
    Friend WithEvents lblMax As System.Windows.Forms.Label
    Friend WithEvents lblMin As System.Windows.Forms.Label
    Friend WithEvents trbTransparent As System.Windows.Forms.TrackBar
    Friend WithEvents cboVkey As System.Windows.Forms.ComboBox
    Friend WithEvents cboModi As System.Windows.Forms.ComboBox
    Friend WithEvents grpMode As System.Windows.Forms.GroupBox
    Friend WithEvents radNotActive As System.Windows.Forms.RadioButton
    Friend WithEvents radTopMost As System.Windows.Forms.RadioButton
    Friend WithEvents lblPlus As System.Windows.Forms.Label
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents chkHotkey As System.Windows.Forms.CheckBox

End Class
