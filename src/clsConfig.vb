''' <summary>
''' 構成設定。clsXmlFile(Of clsConfig) で user.config に保存する。
''' </summary>
Public Class clsConfig

    ''' <summary>
    ''' 表示モード
    ''' </summary>
    Public Enum MODE_TYPE
        MODE_TOPMOST        ' 常に手前
        MODE_EXCACTIVE      ' アクティブウィンドウを除く
    End Enum

    ' 透明度(%)。設定ダイアログのスライダーの値(0～90)で、オーバーレイの不透明度になる
    Public Transparent As Integer
    Public Mode As MODE_TYPE
    Public HotkeyEnabled As Boolean
    ' MOD_ALT, MOD_CONTROL, MOD_SHIFT, MOD_WIN の組み合わせ
    Public HotkeyModi As Integer
    Public HotkeyVkey As Keys

    Public Sub New()
        Transparent = 50
        Mode = MODE_TYPE.MODE_EXCACTIVE
        HotkeyEnabled = False
        HotkeyModi = 0
        HotkeyVkey = Keys.None
    End Sub

End Class
