Imports YapWall

Public Class AboutBoxTests

    <Fact>
    Public Sub ShowsTheNameAndVersionAndOkCloses()
        Dim name As String = Nothing, version As String = Nothing

        Using dlg As New dlgAboutBox
            ' The handler is added before ShowDialog because ShowDialog blocks until OK closes the
            ' dialog, so the labels must be read from inside Shown.
            AddHandler dlg.Shown,
                Sub()
                    name = dlg.lblProductName.Text
                    version = dlg.lblVersion.Text
                    dlg.OK_Button.PerformClick()
                End Sub
            Assert.Equal(DialogResult.OK, dlg.ShowDialog())
        End Using

        ' Both values come from the assembly attributes of the program under test.
        Assert.Equal("やっぱり壁紙が好き.NET", name)
        Assert.Equal("バージョン 1.0.0.0", version)
    End Sub

End Class
