' Each test goes through Form1 as the program joins it: the form is shown and the drop is raised on
' its list. MsgBox is modal, so a timer reads and closes each message box.
Public Class DropTests
    Implements IDisposable

    ''' <summary>
    ''' Tests drive the form by reflection, calling Control's protected drag handlers on the
    ''' ListView, then compare its rows and the captured message texts with what the built files
    ''' should give. Each test case gets a fresh random folder under the temp path, filled by
    ''' MakeFile, and Dispose deletes it recursively. Message texts gather in the messages list
    ''' until a test clears it.
    ''' </summary>
    Private ReadOnly root As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Private ReadOnly form As New DoubleCheck.Form1()
    Private ReadOnly list As ListView
    Private ReadOnly messages As New List(Of String)

    ''' <summary>
    ''' Changes the effective user id. The test that uses it switches back to 0 afterwards, which
    ''' succeeds only when the run started as root.
    ''' </summary>
    Private Declare Function seteuid Lib "libc" (ByVal euid As Integer) As Integer

    Public Sub New()
        Directory.CreateDirectory(root)
        form.Show()
        list = CType(form.Controls("ListView1"), ListView)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Close()
        Directory.Delete(root, True)
    End Sub

    Private Shared Function FileDrop(ByVal ParamArray paths As String()) As DataObject
        Return New DataObject(DataFormats.FileDrop, paths)
    End Function

    Private Function Raise(ByVal handler As String, ByVal data As IDataObject) As DragEventArgs
        Dim args As New DragEventArgs(data, 0, 0, 0, DragDropEffects.All, DragDropEffects.None)
        ' OnDragEnter and OnDragDrop are protected members of Control, so they are reached by
        ' reflection. Invoking them on the list runs whatever handlers the form attached there.
        ' The args are returned so a caller can read the Effect the handler set.
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(list, {args})
        Return args
    End Function

    Private Sub Drop(ByVal data As IDataObject)
        ' This is a WinForms timer, so its ticks run inside the message loop that each modal box
        ' spins. That lets it close one box after another while Raise has not yet returned.
        Using timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick,
                Sub()
                    ' Mono's message box is found by its internal type name, and its text is read
                    ' from the private msgbox_text field.
                    Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.GetType().Name = "MessageBoxForm")
                    If box Is Nothing Then Return
                    messages.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                    box.Close()
                End Sub
            timer.Start()
            Raise("OnDragDrop", data)
        End Using
    End Sub

    Private Function MakeFile(ByVal name As String, ByVal size As Integer, ByVal seed As Byte) As String
        Dim file = Path.Combine(root, name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' Bytes are (i * seed) Mod 251, so files with the same size and seed are identical and
        ' share a hash. Here a.bin and sub/c.bin are duplicates, and so are b.bin and
        ' sub/deep/e.bin.
        IO.File.WriteAllBytes(file, Enumerable.Range(0, size).Select(Function(i) CByte((i * seed) Mod 251)).ToArray())
        Return file
    End Function

    Private Shared Function Sha1(ByVal file As String) As String
        Using algorithm = Security.Cryptography.SHA1.Create()
            Return BitConverter.ToString(algorithm.ComputeHash(IO.File.ReadAllBytes(file))).Replace("-", "")
        End Using
    End Function

    <Fact>
    Public Sub DraggingOntoTheListIsAccepted()
        Assert.Equal(DragDropEffects.All, Raise("OnDragEnter", FileDrop(root)).Effect)
    End Sub

    <Fact>
    Public Sub DroppedFolderListsEveryFileAndPaintsLaterCopiesRed()
        ' In the order that the form reads them: the root's files, then each subfolder's.
        Dim files = {MakeFile("a.bin", 1536, 3), MakeFile("b.bin", 5000, 7), MakeFile("sub/c.bin", 1536, 3),
                     MakeFile("sub/deep/d.bin", 3000, 5), MakeFile("sub/deep/e.bin", 5000, 7)}
        ' Sizes are in rounded kB: 1536 bytes gives 2, 5000 gives 5 and 3000 gives 3.
        Dim sizes = {"2", "5", "2", "3", "5"}
        Dim red = {False, False, True, False, True}
        ' Changing the owner needs privileges; row 3 must then show "nobody".
        Process.Start("chown", "nobody " & files(3)).WaitForExit()

        Drop(FileDrop(root))

        Assert.Equal(files, list.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text))
        For i = 0 To files.Length - 1
            Dim row = list.Items(i)
            Assert.Equal(If(i = 3, "nobody", Environment.UserName), row.SubItems(1).Text)
            Assert.Equal(Sha1(files(i)), row.SubItems(2).Text)
            Assert.Equal(sizes(i), row.SubItems(3).Text)
            Assert.Equal(red(i), row.ForeColor = Drawing.Color.Red)
        Next
        ' The 7 kB is the two later copies added up: c.bin's 2 and e.bin's 5.
        Assert.Equal({"Wenn Sie alle doppelten Dateien löschen können Sie 7 kB freigeben!"}, messages)
    End Sub

    <Fact>
    Public Sub WrongDropsListNothing()
        Dim file = MakeFile("a.bin", 2048, 3)

        ' Two dropped paths give the one-element warning, then the total message still follows.
        Drop(FileDrop(root, file))
        Assert.Equal({"Bitte nur ein Element auf die Oberfläche ziehen!",
                      "Wenn Sie alle doppelten Dateien löschen können Sie 0 kB freigeben!"}, messages)
        messages.Clear()

        ' A single file rather than a folder lists nothing, and the total message still appears.
        Drop(FileDrop(file))
        Assert.Equal({"Wenn Sie alle doppelten Dateien löschen können Sie 0 kB freigeben!"}, messages)
        Assert.Empty(list.Items)

        ' Dropped text: Mono's drag and drop hands no data for it.
        For Each dropped In {New DataObject(DataFormats.Text, root), Nothing}
            messages.Clear()
            Drop(dropped)
            Assert.Equal({"Bitte nur ein Element auf die Oberfläche ziehen!",
                          "Wenn Sie alle doppelten Dateien löschen können Sie 0 kB freigeben!"}, messages)
        Next
    End Sub

    <Fact>
    Public Sub UnreadableSubfolderIsPassedOverAndTheWalkGoesOn()
        Dim files = {MakeFile("a.bin", 2048, 3), MakeFile("d/e.bin", 2048, 3)}
        MakeFile("b/c.bin", 2048, 3)
        ' With mode 000, folder b cannot be listed, so c.bin is missing from the expected rows.
        Process.Start("chmod", "000 " & Path.Combine(root, "b")).WaitForExit()

        ' As an ordinary user: root reads every folder.
        seteuid(65534)
        Try
            Drop(FileDrop(root))
        Finally
            ' Finally restores the id even if the drop throws, so Dispose and later tests still
            ' run with the old rights.
            seteuid(0)
        End Try

        Assert.Equal(files, list.Items.Cast(Of ListViewItem)().Select(Function(item) item.Text))
        Assert.Equal(Drawing.Color.Red, list.Items(1).ForeColor)
        ' e.bin copies a.bin, so its 2048 bytes round to 2 kB.
        Assert.Equal({"Wenn Sie alle doppelten Dateien löschen können Sie 2 kB freigeben!"}, messages)
    End Sub

End Class
