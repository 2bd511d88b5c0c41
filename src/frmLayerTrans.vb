''' <summary>
''' Makes a form that, outside the designer, is created as a layered, click-through window that
''' appears without taking focus. Opacity is exposed as a whole percentage. Both setters give the
''' layered window full alpha whenever it is fully opaque and has no color key. Load reapplies
''' Opacity so that this also runs once the window handle exists.
''' </summary>
Public Class frmLayerTrans
    Private Const WS_EX_TRANSPARENT As Integer = &H20, _
                  WS_EX_LAYERED As Integer = &H80000, _
                  WS_EX_NOACTIVATE As Integer = &H8000000
    Private Const LWA_COLORKEY As Integer = &H1, _
                  LWA_ALPHA As Integer = &H2
    Private Declare Function SetLayeredWindowAttributes Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal crKey As Integer, ByVal bAlpha As Byte, ByVal dwFlags As Integer) As Boolean 

    Public Shadows Property Opacity() As Integer
        Get
            ' Converts the base 0.0 to 1.0 value to a percentage, so 0.5 becomes 50; the setter
            ' stores any value from 100 up as 1.0, so this returns at most 100.
            Return CInt(MyBase.Opacity * 100)
        End Get
        Set(value As Integer)
            If value >= 100 Then
                If IsNothing(TransparencyKey) Or TransparencyKey.IsEmpty Then
                    ' A window created with WS_EX_LAYERED needs its layered attributes set before
                    ' it is drawn, so full alpha (255) is applied here when no color key is in
                    ' use.
                    SetLayeredWindowAttributes(Me.Handle, 0, 255, LWA_ALPHA)
                End If
                MyBase.Opacity = 1.0
            Else
                ' The / operator divides as Double, so a value of 50 gives 0.5 rather than 0.
                MyBase.Opacity = value / 100
            End If
        End Set
    End Property
    Public Shadows Property TransparencyKey() As Color
        Get
            Return MyBase.TransparencyKey
        End Get
        Set(value As Color)
            If (IsNothing(value) Or value.IsEmpty) AndAlso Opacity >= 100 Then
                SetLayeredWindowAttributes(Me.Handle, 0, 255, LWA_ALPHA)
            End If
            MyBase.TransparencyKey = value
        End Set
    End Property

    Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
        Get
            Dim ret As CreateParams = MyBase.CreateParams
            If Not DesignMode Then _
               ret.ExStyle = ret.ExStyle Or WS_EX_LAYERED Or _
                             WS_EX_TRANSPARENT Or WS_EX_NOACTIVATE

            Return ret
        End Get
    End Property
    Protected Overrides ReadOnly Property ShowWithoutActivation() As Boolean
        Get
            Return True
        End Get
    End Property

    Private Sub frmLayerTrans_Load(sender As Object, _
                                   e As System.EventArgs) _
                                   Handles MyBase.Load
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Opacity = Opacity
    End Sub
End Class
