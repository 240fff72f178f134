''' <summary>
''' The export of pictures (File, Export pictures): its options and buttons.
''' </summary>
Public Class ExportPictureTests

    ''' <summary>
    ''' A database without templates opens the export on no template: the options, a click on the
    ''' picture and the buttons leave the form open and throw nothing.
    ''' </summary>
    <Fact>
    Public Sub OptionsAndButtonsWithoutATemplateLeaveTheFormOpen()
        Dim main As frmMain = InitializeThroughFrmInit("Custom")
        Dim failures As New List(Of String)
        WhenShown(Of frmExportPicture)(Sub(f)
                                           For Each click As Action In {Sub() f.chkEraseBehind.Checked = False,
                                                                        Sub() f.chkAutomatic.Checked = False,
                                                                        Sub() f.chkAutomatic.Checked = True,
                                                                        Sub() RaiseMouse(f.picExport, "OnMouseClick", MouseButtons.Left, 10, 10),
                                                                        Sub() f.btnExport.PerformClick(),
                                                                        Sub() f.btnLoadImage.PerformClick()}
                                               Try
                                                   click()
                                               Catch ex As Exception
                                                   failures.Add(ex.GetType().Name & ": " & ex.Message)
                                               End Try
                                           Next
                                           f.Close()
                                       End Sub)
        main.mnuExportPictures.PerformClick()
        Assert.Empty(failures)
    End Sub
End Class
