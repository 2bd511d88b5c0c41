<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A folder of its own for each test, removed afterwards, and the message boxes that it saw.
''' </summary>
Public MustInherit Class TestFiles
    Implements IDisposable

    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected ReadOnly Boxes As New List(Of String)

    ''' <summary>
    ''' While it runs, closes each message box that opens, noting its caption, so that no test waits
    ''' on one.
    ''' </summary>
    Protected Function BoxCloser() As Timer
        Dim closer As New Timer With {.Interval = 200}
        AddHandler closer.Tick,
            Sub()
                For Each box As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.GetType().Name = "MessageBoxForm").ToArray()
                    Boxes.Add(box.Text)
                    box.Close()
                Next
            End Sub
        closer.Start()
        Return closer
    End Function

    Public Overridable Sub Dispose() Implements IDisposable.Dispose
        If Directory.Exists(Folder) Then Directory.Delete(Folder, True)
    End Sub

End Class
