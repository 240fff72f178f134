Imports System.Drawing.Imaging

''' <summary>
''' What the tests share: the program's data folders put back to a first run, the state that
''' frmStartup prepares, small RPG Maker generator folders, and answers to modal dialogs.
''' </summary>
Public Module TestEnv

    ''' <summary>
    ''' Removes Database\, Resources\ and the lists kept beside the executable, and gives the
    ''' program a new database and character, as at a first start.
    ''' </summary>
    Public Sub ResetProgram()
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            f.Dispose()
        Next
        For Each folder As String In {GetDatabaseFolder(), GetResourceFolder()}
            If Directory.Exists(folder) Then Directory.Delete(folder, True)
        Next
        For Each file As String In {GetRecentfilesFile(), GetRecentsetsFile(), GetSavedPathsFile()}
            If IO.File.Exists(file) Then IO.File.Delete(file)
        Next
        SafeDirectoryCreation(GetLogFolder())
        generatorDatabase = New genDatabase
        generatorCharacter = New genCharacter
        mainForm = Nothing
        loadingForm = New frmLoading
        CreateAlphaBrush(16)
    End Sub

    ''' <summary>
    ''' A first run through frmInit with the given choice; the resource import dialog that MZ and
    ''' MV open is closed at once. Returns the main window that frmInit opened.
    ''' </summary>
    Public Function InitializeThroughFrmInit(choice As String) As frmMain
        ResetProgram()
        Dim init As New frmInit
        init.Show()
        init.lstMaker.SelectedItem = choice
        WhenShown(Of frmImportMZ)(Sub(f) f.Close())
        WhenShown(Of frmImportMV)(Sub(f) f.Close())
        init.btnDone.PerformClick()
        Return mainForm
    End Function

    ''' <summary>
    ''' An MZ database with the resources of MakeGeneratorFolder imported, and the main window
    ''' open on it.
    ''' </summary>
    Public Function OpenMainFormWithResources() As frmMain
        ResetProgram()
        CreateBasicFolders()
        generatorDatabase.InitializeDatabaseForMZ()
        generatorDatabase.ImportMZFolder(MakeGeneratorFolder("MZ"), Nothing, New Label)
        mainForm = New frmMain
        mainForm.Show()
        Return mainForm
    End Function

    ''' <summary>
    ''' The skin color of the MZ and MV databases, which the test masks are painted with.
    ''' </summary>
    Public ReadOnly SkinMask As Color = Color.FromArgb(249, 193, 157)
    Public ReadOnly BodyGray As Color = Color.FromArgb(128, 128, 128)
    ''' <summary>
    ''' Hair color 2 of the MZ and MV databases, a mask that doesn't color every element.
    ''' </summary>
    Public ReadOnly Hair2Mask As Color = Color.FromArgb(184, 146, 197)

    ''' <summary>
    ''' A generator folder of RPG Maker MZ ("MZ") or MV ("MV") with two Male bodies for the
    ''' Character template (TV): each a gray picture whose left half is masked with the skin
    ''' color (p02's right half with hair color 2), and its icon; and gradient pictures whose gradient n goes from black to a color
    ''' that is red for n = 0 and green for n = 1.
    ''' </summary>
    Public Function MakeGeneratorFolder(kind As String) As String
        Dim root As String = Path.Combine(Path.GetTempPath(), "rxg-" & kind & "-" & Guid.NewGuid().ToString("N"))
        Dim bodies As String = Path.Combine(root, "TV", "Male")
        Dim icons As String = Path.Combine(root, "Variation", "Male")
        Directory.CreateDirectory(bodies)
        Directory.CreateDirectory(icons)

        SaveFilled(Path.Combine(bodies, "TV_Body_p01_c.png"), 144, 192, Color.Black, SkinMask)
        SaveFilled(Path.Combine(bodies, "TV_Body_p02_c.png"), 144, 192, Hair2Mask, SkinMask)
        For Each variation As String In {"p01", "p02"}
            SaveFilled(Path.Combine(bodies, "TV_Body_" & variation & ".png"), 144, 192, BodyGray, Nothing)
            SaveFilled(Path.Combine(icons, "icon_Body_" & variation & ".png"), 64, 64, Color.Blue, Nothing)
        Next

        If kind = "MZ" Then
            For Each name As String In {"grad_common", "grad_eyes", "grad_hair", "grad_skin"}
                SaveGradients(Path.Combine(root, name & ".png"))
            Next
        Else
            SaveGradients(Path.Combine(root, "gradients.png"))
        End If
        Return root
    End Function

    ''' <summary>
    ''' A picture filled with one color, whose left half takes the other color when given.
    ''' </summary>
    Private Sub SaveFilled(file As String, width As Integer, height As Integer, fill As Color, leftHalf As Color?)
        Using bmp As New Bitmap(width, height)
            Using g As Graphics = Graphics.FromImage(bmp)
                g.Clear(fill)
                If leftHalf.HasValue Then g.FillRectangle(New SolidBrush(leftHalf.Value), 0, 0, width \ 2, height)
            End Using
            bmp.Save(file, ImageFormat.Png)
        End Using
    End Sub

    Private Sub SaveGradients(file As String)
        Using bmp As New Bitmap(256, 8)
            For x As Integer = 0 To 255
                For y As Integer = 0 To 7
                    If y < 4 Then bmp.SetPixel(x, y, Color.FromArgb(x, 0, 0)) Else bmp.SetPixel(x, y, Color.FromArgb(0, x, 0))
                Next
            Next
            bmp.Save(file, ImageFormat.Png)
        End Using
    End Sub

    ''' <summary>
    ''' Runs the action on the first visible form of type T, from a timer of the UI thread, so that
    ''' a test can answer a modal dialog that the code under test opens.
    ''' </summary>
    Public Sub WhenShown(Of T As Form)(action As Action(Of T))
        WhenShown(Function(f) TypeOf f Is T, Sub(f) action(CType(f, T)))
    End Sub

    ''' <summary>
    ''' The same for the first visible form that matches, such as Mono's own dialog forms
    ''' (MessageBoxForm, and DialogForm of the file dialogs).
    ''' </summary>
    Public Sub WhenShown(match As Func(Of Form, Boolean), action As Action(Of Form))
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   For Each f As Form In Application.OpenForms
                                       If match(f) AndAlso f.Visible Then
                                           timer.Stop()
                                           action(f)
                                           Exit For
                                       End If
                                   Next
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Types the file's path into the next file dialog that opens and clicks Open, as a user does.
    ''' </summary>
    Public Sub OpenInFileDialog(file As String)
        WhenShown(Function(f) f.GetType().Name = "DialogForm",
                  Sub(f)
                      f.Controls.OfType(Of ComboBox).First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
                      f.Controls.OfType(Of Button).First(Function(b) b.Text = "Open").PerformClick()
                  End Sub)
    End Sub

    ''' <summary>
    ''' Selects the resource of that key in the main window's element list.
    ''' </summary>
    Public Sub SelectElement(main As frmMain, key As String)
        main.lstElements.Items.Cast(Of ListViewItem).First(Function(i) i.Text = key).Selected = True
    End Sub

    Public Sub AddElement(main As frmMain, key As String)
        SelectElement(main, key)
        main.btnAddElement.PerformClick()
    End Sub

    ''' <summary>
    ''' A new path in the temporary folder with the given extension.
    ''' </summary>
    Public Function TempFile(extension As String) As String
        Return Path.Combine(Path.GetTempPath(), "rxg-" & Guid.NewGuid().ToString("N") & extension)
    End Function

    ''' <summary>
    ''' Raises a mouse event of a control (OnMouseDown, OnMouseUp, OnMouseClick) as a user's click
    ''' does.
    ''' </summary>
    Public Sub RaiseMouse(control As Control, handler As String, button As MouseButtons, x As Integer, y As Integer)
        GetType(Control).GetMethod(handler, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(control, {New MouseEventArgs(button, 1, x, y, 0)})
    End Sub

    ''' <summary>
    ''' A pixel of the main window's preview picture, at zoom 1 (slider at 4).
    ''' </summary>
    Public Function PreviewPixel(form As frmMain, x As Integer, y As Integer) As Color
        Return CType(form.picPreview.Image, Bitmap).GetPixel(x, y)
    End Function
End Module
