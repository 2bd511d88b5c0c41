''' <summary>
''' Fills in the about box on load, taking the window title, product label and version label from
''' the assembly's product name and version through My.Application.Info.
''' </summary>
Public Class dlgAboutBox

    Private Sub dlgAboutBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 名前とバージョンはアセンブリの属性から読む
        With My.Application.Info
            Me.Text = String.Format("{0} のバージョン情報", .ProductName)
            Me.lblProductName.Text = .ProductName
            Me.lblVersion.Text = String.Format("バージョン {0}", .Version.ToString)
        End With
    End Sub

End Class
