Imports System.IO
Imports System.Xml.Serialization

''' <summary>
''' Item を XML ファイルに読み書きする。
''' </summary>
Public Class clsXmlFile(Of T)

    ''' <summary>
    ''' Set once at construction; both Load and Save use this path, and Save creates its folder
    ''' first.
    ''' </summary>
    Private _path As String

    ''' <summary>
    ''' Load replaces this only when the whole file deserializes; Save writes whatever it holds.
    ''' </summary>
    Public Property Item As T

    Public Sub New(ByVal path As String)
        _path = path
    End Sub

    ''' <summary>
    ''' ファイルがない、または読めないときは False を返し、Item はそのまま残す。
    ''' </summary>
    Public Function Load() As Boolean
        ' Any exception, such as a missing file, bad XML or no access, gives False, and Item is
        ' assigned only after Deserialize returns.
        Try
            Using fs As New FileStream(_path, FileMode.Open, FileAccess.Read)
                Item = CType(New XmlSerializer(GetType(T)).Deserialize(fs), T)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' フォルダーがなければ作成する。書き込めないときは False を返す。
    ''' </summary>
    Public Function Save() As Boolean
        Try
            ' A file standing where the folder should be makes this throw, so Save returns False.
            Directory.CreateDirectory(Path.GetDirectoryName(_path))
            ' FileMode.Create truncates an existing file, so a shorter document leaves no old tail
            ' behind.
            Using fs As New FileStream(_path, FileMode.Create, FileAccess.Write)
                Call New XmlSerializer(GetType(T)).Serialize(fs, Item)
            End Using
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Class
