' Stand-in for the Windows Shell.Application object where the OS is not Windows: CreateObject
' finds it by its ProgId. It holds only what Util.GetDuration calls: Namespace(folder), the
' folder's Items with their Name, and GetDetailsOf(item, 27), the Length column (hh:mm:ss), read
' with TagLibSharp.

<Runtime.InteropServices.ProgId("Shell.Application")>
Public Class Shell
    Public Function [Namespace](folder As String) As Folder
        Return New Folder(folder)
    End Function
End Class

Public Class Folder
    Private ReadOnly folderPath As String

    Friend Sub New(folderPath As String)
        Me.folderPath = folderPath
    End Sub

    Public ReadOnly Property Items As List(Of FolderItem)
        Get
            Return IO.Directory.GetFiles(folderPath).Select(Function(file) New FolderItem(file)).ToList()
        End Get
    End Property

    ''' <summary>Column 27 is the media length; a file with none, or another column, gives "".</summary>
    Public Function GetDetailsOf(item As FolderItem, column As Integer) As String
        If column <> 27 Then Return ""
        Try
            Return TagLib.File.Create(item.Path).Properties.Duration.ToString("hh\:mm\:ss")
        Catch ex As TagLib.UnsupportedFormatException
            Return ""
        End Try
    End Function
End Class

Public Class FolderItem
    Public ReadOnly Path As String

    Friend Sub New(path As String)
        Me.Path = path
    End Sub

    Public ReadOnly Property Name As String
        Get
            Return IO.Path.GetFileName(Path)
        End Get
    End Property
End Class
