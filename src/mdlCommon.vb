' Shared helpers: an error message box with a fixed title, and loading an image from a path into
' memory. The loader returns Nothing on any failure, so callers need only a Nothing check. The
' module also holds hotkey modifier flags and user32 declarations.
Imports System.Runtime.InteropServices

Module mdlCommon

#Region "Win32"

    ''' <summary>
    ''' Modifier bits that can be combined with Or for the modifier argument of RegisterHotKey.
    ''' </summary>
    Public Const MOD_ALT As UInteger = &H1
    Public Const MOD_CONTROL As UInteger = &H2
    Public Const MOD_SHIFT As UInteger = &H4
    Public Const MOD_WIN As UInteger = &H8

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Function WindowFromPoint(ByVal lpPoint As Point) As IntPtr
    End Function

    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Private Function ScreenToClient(ByVal hWnd As IntPtr, ByRef lpPoint As Point) As <MarshalAs(UnmanagedType.Bool)> Boolean
    End Function

#End Region

    Private Const MSG_TTL_ERROR As String = "エラー"

    Public Function ErrorMsgBox(ByVal msg As String) As DialogResult
        Return MessageBox.Show(msg, MSG_TTL_ERROR, _
                                    MessageBoxButtons.OK, _
                                    MessageBoxIcon.Error)
    End Function

    Public Function CreateImage(ByVal filename As String) As Image
        Dim bmp As Image '読み込むBitmap

        Try
            Using fs As New System.IO.FileStream(filename, _
                                                System.IO.FileMode.Open, _
                                                System.IO.FileAccess.Read)
                'Imageオブジェクトを作成する
                ' GDI+ reads the stream as long as the image lives, so the image gets a copy of it in
                ' memory that stays open after the file is closed.
                Dim ms As New System.IO.MemoryStream()
                fs.CopyTo(ms)
                bmp = System.Drawing.Image.FromStream(ms)
                fs.Close()
            End Using
        Catch ex As Exception
            ' A missing or unreadable file, an empty path or data that isn't an image all end
            ' here, and the result is Nothing.
            bmp = Nothing
        End Try

        Return bmp
    End Function

End Module
