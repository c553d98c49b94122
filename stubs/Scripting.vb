' Stand-in for the Microsoft Scripting Runtime (Windows COM): only the members that DoubleCheck
' calls, doing the real work over System.IO.
Namespace Scripting

    Public Class FileSystemObject
        ' Throws where the path is not a folder, as the COM library does.
        Public Function GetFolder(ByVal path As String) As Folder
            If Not IO.Directory.Exists(path) Then Throw New IO.DirectoryNotFoundException(path)
            Return New Folder(New IO.DirectoryInfo(path))
        End Function

        Public Function GetFile(ByVal path As String) As File
            Return New File(New IO.FileInfo(path))
        End Function
    End Class

    Public Class Folder
        Private ReadOnly info As IO.DirectoryInfo

        Friend Sub New(ByVal info As IO.DirectoryInfo)
            Me.info = info
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return info.FullName
            End Get
        End Property

        ' Sorted by name, as Windows lists them.
        Public ReadOnly Property Files As List(Of File)
            Get
                Return info.GetFiles().OrderBy(Function(f) f.Name).Select(Function(f) New File(f)).ToList()
            End Get
        End Property

        Public ReadOnly Property SubFolders As List(Of Folder)
            Get
                Return info.GetDirectories().OrderBy(Function(d) d.Name).Select(Function(d) New Folder(d)).ToList()
            End Get
        End Property
    End Class

    Public Class File
        Private ReadOnly info As IO.FileInfo

        Friend Sub New(ByVal info As IO.FileInfo)
            Me.info = info
        End Sub

        Public ReadOnly Property Path As String
            Get
                Return info.FullName
            End Get
        End Property

        ' In bytes.
        Public ReadOnly Property Size As Long
            Get
                Return info.Length
            End Get
        End Property
    End Class

End Namespace
