Imports YapWall

Public Class StartTests
    Inherits TestFiles

    ''' <summary>
    ''' The current folder is process-wide and the tests change it, so the folder captured at
    ''' construction is put back in Dispose.
    ''' </summary>
    Private ReadOnly _startFolder As String = Environment.CurrentDirectory

    ''' <summary>
    ''' Counts live ywSub32 processes on the machine; the tests compare counts before and after, so
    ''' other running copies do not disturb them.
    ''' </summary>
    Private Shared Function Helpers() As Integer
        Return Process.GetProcessesByName("ywSub32").Count(Function(p) Not p.HasExited)
    End Function

    <Fact>
    Public Sub MainRunsWithItsHelperUntilExitFromTheTray()
        ' The helpers are started from the current folder, as the program's own folder is at start.
        Environment.CurrentDirectory = AppDomain.CurrentDomain.BaseDirectory
        Dim before As Integer = Helpers()
        Dim running As Integer = -1
        ' Main blocks in its message loop, so this timer on the same thread polls until the tray
        ' form exists, notes the helper count, then exits through the tray menu.
        Using exiter As New Timer With {.Interval = 500}
            AddHandler exiter.Tick,
                Sub()
                    Dim tray As frmMain = Application.OpenForms.OfType(Of frmMain).FirstOrDefault()
                    If tray IsNot Nothing Then
                        exiter.Stop()
                        running = Helpers()
                        tray.tsmiExit.PerformClick()
                    End If
                End Sub
            exiter.Start()
            frmMain.Main()
        End Using

        ' Exactly one helper is expected while Main runs, and it must be gone once Main returns.
        Assert.Equal(before + 1, running)
        Assert.Equal(before, Helpers())
    End Sub

    <Fact>
    Public Sub WithoutTheHelperItShowsAnErrorAndFails()
        Directory.CreateDirectory(Folder)
        ' An empty folder as the current directory leaves no helper to start; ExecuteSubApp is
        ' expected to show one error box and return False.
        Environment.CurrentDirectory = Folder
        Using wp As New frmWallPaper(), closer As Timer = BoxCloser()
            Assert.False(wp.ExecuteSubApp())
        End Using

        Assert.Equal({"エラー"}, Boxes)
    End Sub

    Public Overrides Sub Dispose()
        Environment.CurrentDirectory = _startFolder
        MyBase.Dispose()
    End Sub

End Class
