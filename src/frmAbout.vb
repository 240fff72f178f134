''' <summary>
''' Sets the version label from the uptodate status code and makes the site label one link that
''' passes its own text to OpenUrl when clicked.
''' </summary>
Public Class frmAbout

    Private Sub frmAbout_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Codes other than U, Y, A or N leave the designer text unchanged.
        Select Case uptodate
            Case "U", "Y"
                lblVersion.Text = "Version " & generatorVersion
            Case "A"
                lblVersion.Text = "Version " & generatorVersion & vbNewLine & "Last release: " & serverVersion
            Case "N"
                lblVersion.Text = "Version " & generatorVersion & vbNewLine & "New release online: " & serverVersion
        End Select
        Dim siteLink As New LinkLabel.Link
        siteLink.LinkData = urlSite.Text
        urlSite.Links.Add(siteLink)
        ' Start stays 0, so this length makes the link span the whole label.
        siteLink.Length = urlSite.Text.Length
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub urlSite_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles urlSite.LinkClicked
        OpenUrl(e.Link.LinkData.ToString)
    End Sub

End Class
