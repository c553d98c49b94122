' Stand-in for Shell32, the Windows shell (COM): only the members that DoubleCheck calls. The owner
' column is read for real from the file system through Mono.Posix.
Namespace Shell32

    Public Class Shell
        Public Function [NameSpace](ByVal path As Object) As Folder
            ' Nothing where the path is not a folder, as the shell does.
            If Not IO.Directory.Exists(CStr(path)) Then Return Nothing
            Return New Folder(New IO.DirectoryInfo(CStr(path)))
        End Function
    End Class

    Public Class Folder
        ' The shell's column of the owner's user name; DoubleCheck reads no other.
        Private Const OwnerColumn As Integer = 8
        Private ReadOnly info As IO.DirectoryInfo

        Friend Sub New(ByVal info As IO.DirectoryInfo)
            Me.info = info
        End Sub

        ' Each file and subfolder of the folder.
        Public ReadOnly Property Items As List(Of FolderItem)
            Get
                Return info.GetFileSystemInfos().Select(Function(i) New FolderItem(i.FullName)).ToList()
            End Get
        End Property

        ' Given something that is not an item, gives the column's title.
        Public Function GetDetailsOf(ByVal item As Object, ByVal column As Integer) As String
            If column <> OwnerColumn Then Throw New NotSupportedException("Only the owner column is served.")
            Dim folderItem = TryCast(item, FolderItem)
            If folderItem Is Nothing Then Return "Owner"
            Return New Mono.Unix.UnixFileInfo(folderItem.Path).OwnerUser.UserName
        End Function
    End Class

    Public Class FolderItem
        Public ReadOnly Property Path As String

        Friend Sub New(ByVal path As String)
            Me.Path = path
        End Sub
    End Class

End Namespace
