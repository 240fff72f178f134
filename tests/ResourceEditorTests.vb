Public Class ResourceEditorTests
    ''' <summary>
    ''' Tags and authors typed one a line, joined by LF as Mono's box gives them: each line is one
    ''' item in resources.dat, which the next start reads back.
    ''' </summary>
    <Fact>
    Public Sub EachLineOfTagsAndAuthorsIsOneItem()
        OpenMainFormWithResources()
        Dim form As New frmResources
        form.Show()
        form.lsvResourceList.Items(0).Selected = True
        Dim key As String = form.lsvResourceList.Items(0).Text
        form.txtTags.Text = "Heroes" & vbLf & "Test" & vbLf
        form.txtAuthors.Text = "Me" & vbCrLf & "You"
        form.btnApply.PerformClick()

        Dim read As New genDatabase
        read.ReadDatabase()
        Assert.Equal({"Heroes", "Test"}, read.GetResourceFromKey(key).GetTags())
        Assert.Equal({"Me", "You"}, read.GetResourceFromKey(key).GetAuthors())
    End Sub

    Private Function OpenOnFirstResource() As frmResources
        OpenMainFormWithResources()
        Dim form As New frmResources
        form.Show()
        form.lsvResourceList.Items(0).Selected = True
        Return form
    End Function

    Private Sub SelectFile(form As frmResources, index As Integer)
        form.lsvFileList.SelectedItems.Clear()
        form.lsvFileList.Items(index).Selected = True
    End Sub

    ''' <summary>
    ''' Drops the files onto the control as a user's drag and drop does.
    ''' </summary>
    Private Sub Drop(control As Control, ParamArray files As String())
        Dim data As New DataObject(DataFormats.FileDrop, files)
        GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
    End Sub

    Private Function SavedPicture(width As Integer, height As Integer, fill As Color) As String
        Dim file As String = TempFile(".png")
        Using bmp As New Bitmap(width, height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(fill)
            End Using
            bmp.Save(file, Imaging.ImageFormat.Png)
        End Using
        Return file
    End Function

    Private Function FilesOf(key As String) As Dictionary(Of String, Byte())
        Dim read As New genDatabase
        read.ReadDatabase()
        Return read.GetResourceFromKey(key).GetFiles().ToDictionary(Function(f) f.Name, Function(f) IO.File.ReadAllBytes(GetResourceFolder() & f.Name))
    End Function

    ''' <summary>
    ''' The picture and the mask of a resource swap their mask flags, so their names: Apply swaps
    ''' the pictures on disk.
    ''' </summary>
    <Fact>
    Public Sub TwoFilesThatSwapNamesSwapTheirPictures()
        Dim form As frmResources = OpenOnFirstResource()
        Dim key As String = form.lsvResourceList.Items(0).Text
        Dim before As Dictionary(Of String, Byte()) = FilesOf(key)
        Assert.Equal(2, before.Count)
        For i As Integer = 0 To 1
            SelectFile(form, i)
            form.chkMaskFile.Checked = Not form.chkMaskFile.Checked
        Next
        form.btnApply.PerformClick()

        Dim after As Dictionary(Of String, Byte()) = FilesOf(key)
        Assert.Equal(before.Keys.OrderBy(Function(n) n), after.Keys.OrderBy(Function(n) n))
        Assert.Equal(before(before.Keys.ElementAt(0)), after(before.Keys.ElementAt(1)))
        Assert.Equal(before(before.Keys.ElementAt(1)), after(before.Keys.ElementAt(0)))
    End Sub

    ''' <summary>
    ''' A picture of no template's size dropped onto the file list of a new resource is skipped.
    ''' </summary>
    <Fact>
    Public Sub AWrongSizePictureDroppedOnAResourceWithNoFilesIsSkipped()
        Dim form As frmResources = OpenOnFirstResource()
        form.btnNewResource.PerformClick()
        Assert.Empty(form.lsvFileList.Items)
        Drop(form.lsvFileList, SavedPicture(10, 10, Color.Red))
        Assert.Empty(form.lsvFileList.Items)
    End Sub
End Class
