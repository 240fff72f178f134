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
End Class
