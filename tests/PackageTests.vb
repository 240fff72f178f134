''' <summary>
''' The import and export of RXGE2 packages (Resources, Import/Export RXGE2 files).
''' </summary>
Public Class PackageTests

    ''' <summary>
    ''' An RXGE2 package of the MZ test bodies, with every template.
    ''' </summary>
    Private Function ExportPackage() As String
        Dim file As String = TempFile(".rxge2")
        generatorDatabase.ExportRXGE2(file, generatorDatabase.GetTemplateList(), {"MZ_Male_Body_p01", "MZ_Male_Body_p02"}.ToList())
        Return file
    End Function

    Private Sub SelectPackage(form As frmRGXE2, file As String)
        OpenInFileDialog(file)
        form.btnSelectFile.PerformClick()
    End Sub

    ''' <summary>
    ''' Filters that leave no resource to export clear the resource's icon, and its picture box
    ''' paints again.
    ''' </summary>
    <Fact>
    Public Sub FiltersThatLeaveNoResourceClearTheIcon()
        OpenMainFormWithResources()
        Dim form As New frmRGXE2
        form.Show()
        form.TabControl1.SelectedTab = form.TabPage2
        Assert.NotNull(form.picExportIcon.Image)

        For i As Integer = 0 To form.chkAuthors.Items.Count - 1
            form.chkAuthors.SetItemChecked(i, False)
        Next
        Assert.Equal(0, form.chkExportResources.Items.Count)
        Assert.False(form.btnExport.Enabled)
        Using shot As New Bitmap(64, 64), g As Graphics = Graphics.FromImage(shot)
            GetType(PictureBox).GetMethod("OnPaint", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(form.picExportIcon, {New PaintEventArgs(g, New Rectangle(0, 0, 64, 64))})
        End Using
    End Sub

    ''' <summary>
    ''' After a valid package, a file that isn't one leaves nothing of the first package to import:
    ''' its items are gone and Import is off.
    ''' </summary>
    <Fact>
    Public Sub ARejectedFileClearsThePreviousPackage()
        OpenMainFormWithResources()
        Dim package As String = ExportPackage()
        generatorDatabase.DeleteResource("MZ_Male_Body_p01")
        Dim junk As String = TempFile(".rxge2")
        IO.File.WriteAllText(junk, "not a package")

        Dim form As New frmRGXE2
        form.Show()
        SelectPackage(form, package)
        Assert.Equal({"{New} MZ_Male_Body_p01"}, form.chkImportResources.Items.Cast(Of String)())
        Assert.True(form.btnImport.Enabled)

        Dim caption As String = Nothing
        WhenShown(Function(f) f.GetType().Name = "MessageBoxForm", Sub(f)
                                                                       caption = f.Text
                                                                       f.Close()
                                                                   End Sub)
        SelectPackage(form, junk)
        Assert.Equal("Bad RXGE2 file", caption)
        form.btnImport.PerformClick()
        Assert.Empty(form.chkImportResources.Items)
        Assert.Empty(form.chkImportConflictResources.Items)
        Assert.False(form.btnImport.Enabled)
    End Sub

    ''' <summary>
    ''' A conflicting resource packaged without an icon shows the missing-icon picture when
    ''' selected.
    ''' </summary>
    <Fact>
    Public Sub AConflictWithoutAnIconShowsTheMissingIcon()
        OpenMainFormWithResources()
        generatorDatabase.GetResourceFromKey("MZ_Male_Body_p01").RemoveIcon()
        Dim package As String = ExportPackage()

        Dim form As New frmRGXE2
        form.Show()
        SelectPackage(form, package)
        form.chkImportConflictResources.SelectedItem = "MZ_Male_Body_p01"
        Assert.NotNull(form.picImportIcon.Image)
    End Sub
End Class
