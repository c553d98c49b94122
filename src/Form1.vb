''' <summary>
''' Finds files with identical content under a folder dropped onto the list view. The drop handler
''' walks the folder tree into lbAllFolders through allFolders, then gathers each listed folder's
''' files through oAllFiles. For each file it calls getOwner and oHash, and it keys hashcoll by the
''' SHA-1 hex text. getOwner also sets the shared field osize to that file's size in kB, so it must
''' run before osize is read for the same file. A hash that is already in hashcoll marks the row red
''' and adds the file's size to the total reported at the end.
''' </summary>
Public Class Form1

    Private fs As New Scripting.FileSystemObject
    Private osize As Double
    ''' <summary>
    ''' Keyed by the hash string itself, so Add throws when a second file has the same content. It
    ''' is rebuilt on every drop, so duplicates are judged only within one drop.
    ''' </summary>
    Private hashcoll As Collection

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub ListView1_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragDrop
        oProgress.Value = 0
        lbAllFolders.Items.Clear()
        Dim ofolder As Scripting.Folder
        Dim oVerlust As Double
        Dim oColl As New Collection
        hashcoll = New Collection


        Dim MyFiles As Array
        'Assign the files to an array. 
        MyFiles = e.Data?.GetData(DataFormats.FileDrop)
        'Loop through the array and add the files to the list. 
        Dim i As Long
        ' Only a single dropped item is accepted; dropped text gives no files (and Mono no data). If
        ' it is not a folder, GetFolder throws, no folders are listed, and the total reported stays 0.
        If MyFiles Is Nothing OrElse MyFiles.Length <> 1 Then
            MsgBox("Bitte nur ein Element auf die Oberfläche ziehen!")
        Else
            Try
                ofolder = fs.GetFolder(MyFiles(0))
                lbAllFolders.Items.Add(ofolder.Path)
                allFolders(ofolder)
            Catch ex As Exception
            End Try
        End If
        ' Runs after the walk, so lbAllFolders already holds the root and then every reachable
        ' subfolder, depth first.
        oAllFiles(oColl)
        If oColl.Count > 0 Then
            oProgress.Maximum = oColl.Count
            ' Collection indices start at 1, not 0.
            For i = 1 To oColl.Count
                ' Lets the form repaint the label and the progress bar between slow per-file
                ' hashes.
                Application.DoEvents()
                lblFile.Text = oColl(i)
                Dim lvItem As New ListViewItem(CStr(oColl(i)))
                lvItem.SubItems.Add(getOwner(oColl(i)))
                Dim oCS As String = oHash(oColl(i))
                lvItem.SubItems.Add(oCS)
                Try
                    ' The first file with a given hash stays normal, and each later copy counts as
                    ' reclaimable. For example, three copies of a 4 kB file add 8 kB.
                    hashcoll.Add(oCS, oCS)
                Catch ex As Exception
                    oVerlust = oVerlust + osize
                    lvItem.ForeColor = Color.Red
                End Try
                lvItem.SubItems.Add(osize)
                ListView1.Items.Add(lvItem)
                oProgress.Value = i

            Next
        End If
        Dim objCollection As ListView.ColumnHeaderCollection
        objCollection = Me.ListView1.Columns
        'Loop through the ColumnHeader
        Dim objColumnHeader As ColumnHeader
        ' A width of -2 autosizes each column to its heading.
        For Each objColumnHeader In objCollection
            'Set the column width
            objColumnHeader.Width = -2
        Next
        MsgBox("Wenn Sie alle doppelten Dateien löschen können Sie " & oVerlust & " kB freigeben!")
    End Sub

    Private Sub ListView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter
        e.Effect = DragDropEffects.All

    End Sub

    Function oAllFiles(ByVal oColl As Collection)
        Dim i As Integer
        For i = 0 To lbAllFolders.Items.Count - 1
            Dim oFolder As Scripting.Folder
            Dim oFile As Scripting.File
            oFolder = fs.GetFolder(lbAllFolders.Items(i))
            Try
                ' Takes only the files directly inside this folder. Nested files are still covered
                ' because each subfolder has its own entry in the list.
                For Each oFile In oFolder.Files
                    oColl.Add(oFile.Path)
                Next
            Catch ex As Exception
                ' An unreadable folder's files can't be listed; the other folders' still are.
            End Try
        Next
    End Function

    Function getOwner(ByVal ofile As String) As String
        Dim objShell As New Shell32.Shell
        Dim objFolder As Shell32.Folder
        Dim oFolder As String
        Dim ObjCurItem As Object
        Dim i As Integer
        Dim objFile As Scripting.File
        Dim fso As New Scripting.FileSystemObject
        objFile = fso.GetFile(ofile)
        ' Converts to kB using Math.Round's default round-to-even rule, so 1536 bytes gives 1.5 →
        ' 2 and 2560 bytes gives 2.5 → 2.
        osize = Math.Round(objFile.Size / 1024, 0)
        oFolder = objFile.Path
        ' Keeps the trailing separator, so C:\a\b.txt yields C:\a\ as the shell namespace to open.
        oFolder = Strings.Left(oFolder, InStrRev(oFolder, IO.Path.DirectorySeparatorChar))

        objFolder = objShell.NameSpace(oFolder)

        Dim oStr As String

        Try
            Dim ColumnHeaders(34)
            For i = 8 To 8
                ColumnHeaders(i) = objFolder.GetDetailsOf(objFolder.Items, i)
            Next
            ' Takes the detail column 8 text of the item whose path matches the file. The result
            ' stays Nothing if no item matches or the shell call throws.
            For Each ObjCurItem In objFolder.Items
                For i = 8 To 8
                    If i = 8 AndAlso ObjCurItem.Path = objFile.Path Then
                        oStr = objFolder.GetDetailsOf(ObjCurItem, 8)
                    End If
                Next
            Next
        Catch ex As Exception
        End Try
        Return oStr
    End Function

    Function allFolders(ByVal root As Scripting.Folder)
        Dim sfolder As Scripting.Folder

        For Each sfolder In root.SubFolders
            lbAllFolders.Items.Add(sfolder.Path)
            Try
                ' The folder's path has already been listed, even if reading its subfolders
                ' throws.
                If sfolder.SubFolders.Count > 0 Then
                    allFolders(sfolder)
                End If
            Catch ex As Exception
                ' An unreadable subfolder is passed over, and the walk goes on with the next.
            End Try
        Next
    End Function

    Private Function oHash(ByVal oPath As String) As String
        Dim sha1Obj As New System.Security.Cryptography.SHA1CryptoServiceProvider
        Dim oFullHash As String = ""
        Dim hHex As String = ""
        Dim oStream As System.IO.FileStream
        Dim hashBytes As Byte()
        ' A file that can't be opened throws here, and the exception leaves oHash.
        oStream = New System.IO.FileStream(oPath, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, 8192)
        Try
            sha1Obj.ComputeHash(oStream)
        Finally
            oStream.Close()
        End Try
        hashBytes = sha1Obj.Hash
        Dim i As Integer
        For i = 0 To hashBytes.Length - 1
            ' Hex drops leading zeros, so byte 10 gives "A", which is padded to "0A". The 20 hash
            ' bytes therefore always give 40 characters.
            hHex = Hex(hashBytes(i))
            'Eine Stelle dann Null
            If Len(hHex) = 1 Then
                hHex = "0" & hHex
            End If
            oFullHash = oFullHash + hHex
        Next
        Return oFullHash
    End Function
End Class
