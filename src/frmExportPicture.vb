' Builds a sprite-sheet picture for one generator template and saves it as a PNG file. The
' constructor lists every template from generatorDatabase. Picking one makes SelectTemplate work
' out the sheet size from the tile size and tile counts, draw a checkerboard backdrop and call
' RefreshPicture. RefreshPicture layers an optional loaded background sheet, an optionally cleared
' target tile and the template image into exported_picture, then shows that over the checkerboard.
' Clicking the preview, or the free-tile search in CalculatesFreeTile, moves the 1-based target
' tile, and export writes exported_picture to disk.
Imports System.IO

Public Class frmExportPicture

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
    Public Sub SetSelectedTemplate(key As String)
        ' IndexOf gives -1 for an unknown key, which clears the list selection; the
        ' SelectedIndexChanged handler ignores -1, so the current template stays active.
        lstTemplates.SelectedIndex = template_list.IndexOf(key)
    End Sub
    Public Sub SetSelectedTemplate(index As Integer)
        lstTemplates.SelectedIndex = index
    End Sub
    Public Sub AddTemplateImage(tkey As String, img As Image)
        ' RefreshPicture reads template_pics(tkey) with the indexer, so each template needs an
        ' image here before it is selected or the lookup throws. Adding the same key twice makes
        ' Dictionary.Add throw.
        template_pics.Add(tkey, img)
    End Sub

    ''' <summary>
    ''' True only while InitializeComponent runs, so CheckedChanged events raised by the designer's
    ''' initial checkbox values return early.
    ''' </summary>
    Private is_setup_gui As Boolean = False
    Public Sub New()
        is_setup_gui = True
        ' This call is required by the designer.
        InitializeComponent()
        is_setup_gui = False
        ' Add any initialization after the InitializeComponent() call.
        lstTemplates.BeginUpdate()
        lstTemplates.Items.Clear()
        template_list = New List(Of String)
        template_pics = New Dictionary(Of String, Image)
        background_pics = New Dictionary(Of String, Image)
        background_pics_path = New Dictionary(Of String, String)
        ' List item n, template_list(n) and the dictionary entries all come from the same key, so
        ' a list index maps straight to a template key. Placeholder Nothing and "" entries let
        ' later indexer reads and writes work before any background is loaded.
        For Each tkey In generatorDatabase.GetTemplateList()
            lstTemplates.Items.Add(generatorDatabase.GetTemplate(tkey).GetFullName())
            template_list.Add(tkey)
            background_pics.Add(tkey, Nothing)
            background_pics_path.Add(tkey, "")
        Next
        lstTemplates.EndUpdate()
    End Sub
    Private template_list As List(Of String)
    Private template_pics As Dictionary(Of String, Image)
    Private exported_picture As Image = Nothing
    Private background_pics As Dictionary(Of String, Image)
    Private background_pics_path As Dictionary(Of String, String)
    Private fake_bg As Image = Nothing

    ''' <summary>
    ''' Tile size in pixels, taken from the selected template.
    ''' </summary>
    Private template_width, template_height As Integer
    ''' <summary>
    ''' tileX and tileY are the 1-based column and row of the target tile; nX and nY are the tile
    ''' counts across and down the sheet.
    ''' </summary>
    Private tileX, tileY, nX, nY As Integer
    ''' <summary>
    ''' Full sheet size, for example 32-pixel tiles in a 4 by 2 sheet give 128 by 64.
    ''' </summary>
    Private total_width, total_height As Integer
    ''' <summary>
    ''' Key of the selected template; Nothing until the first selection, which the handlers check
    ''' before doing any work.
    ''' </summary>
    Private tkey As String
    Private Sub lstTemplates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstTemplates.SelectedIndexChanged
        If lstTemplates.SelectedIndex <= -1 Then Return
        SelectTemplate(template_list.Item(lstTemplates.SelectedIndex))
    End Sub
    ''' <summary>
    ''' Resets per-template state, rebuilds the checkerboard backdrop to the new sheet size and
    ''' redraws. The stored background for the template is kept, so switching back shows it again.
    ''' </summary>
    Private Sub SelectTemplate(key As String)
        ' Erase image -> generate.
        Dim template As genTemplate = generatorDatabase.GetTemplate(key)
        template_width = template.GetWidth()
        template_height = template.GetHeight()
        nX = template.GetSheetNx()
        nY = template.GetSheetNy()
        total_width = template_width * template.GetSheetNx()
        total_height = template_height * template.GetSheetNy()

        ' Select the first tile possible by default.
        tileX = 1
        tileY = 1
        ' Remember key
        tkey = key

        ' Reset buttons
        btnRemoveImage.Enabled = Not background_pics(tkey) Is Nothing

        ' Generate background
        Dim i, j As Integer
        Dim rowStartsWithBlack As Byte = 1
        Dim startWithBlack As Byte = 0
        fake_bg = New Bitmap(total_width, total_height)
        Dim g As Graphics = Graphics.FromImage(fake_bg)
        ' rowStartsWithBlack flips per row, so each row starts on the other color. startWithBlack
        ' flips per tile, making a checkerboard. Row 1 starts light, row 2 starts dark.
        For i = 1 To nY
            If rowStartsWithBlack = 0 Then
                rowStartsWithBlack = 1
                startWithBlack = 1
            Else
                rowStartsWithBlack = 0
                startWithBlack = 0
            End If
            For j = 1 To nX
                ' Draw tile
                Dim col As Color = Color.Black
                If startWithBlack = 0 Then
                    col = Color.FromArgb(153, 217, 234)
                    startWithBlack = 1
                Else
                    col = Color.FromArgb(112, 146, 190)
                    startWithBlack = 0
                End If
                Dim sBrush As New SolidBrush(col)
                g.FillRectangle(sBrush, New Rectangle((j - 1) * template_width, (i - 1) * template_height, template_width, template_height))
                sBrush.Dispose()
            Next
        Next
        g.Dispose()


        ' Enable loading button if there is more than 1 image
        btnLoadImage.Enabled = ((nX > 1) And (nY > 1)) Or (Not chkEraseBehind.Checked)

        ' Refresh picture
        RefreshPicture()

    End Sub
    ''' <summary>
    ''' Builds the exported image in three layers: the background stretched to the full sheet, an
    ''' optional transparent hole at the target tile, then the template image. The template image is
    ''' copied from its top-left tile-sized region into the tile at (tileX, tileY).
    ''' </summary>
    Private Sub RefreshPicture()
        ' Draw template on top
        If exported_picture IsNot Nothing Then exported_picture.Dispose()
        exported_picture = New Bitmap(total_width, total_height)
        Dim g As Graphics = Graphics.FromImage(exported_picture)
        ' -- background
        If Not background_pics(tkey) Is Nothing Then
            ' Drawn at its pixel size, whatever resolution the file stores.
            g.DrawImage(background_pics(tkey), 0, 0, total_width, total_height)
        End If
        ' --- Clear space
        Dim sourcerect As Rectangle = New Rectangle(0, 0, template_width, template_height)
        ' Tile to pixel offset; for example tileX = 3 with 32-pixel tiles puts the sprite at x =
        ' 64.
        Dim destx As Integer = (tileX - 1) * template_width
        Dim desty As Integer = (tileY - 1) * template_height
        Dim destrect As Rectangle = New Rectangle(destx, desty, template_width, template_height)
        If chkEraseBehind.Checked Then
            ' The clip limits Clear to the target tile, so clearing to Transparent wipes only that
            ' tile of the background; ResetClip restores full drawing before the sprite goes in.
            g.SetClip(destrect)
            g.Clear(Color.Transparent)
            g.ResetClip()
        End If
        ' --- Add sprite
        g.DrawImage(template_pics(tkey), destrect, sourcerect, GraphicsUnit.Pixel)
        g.Dispose()

        ' -- draw a view with everything (here, it's background)
        Dim fake_export As Image = New Bitmap(fake_bg)
        g = Graphics.FromImage(fake_export)
        g.DrawImage(exported_picture, New Point(0, 0))
        g.Dispose()

        ' The old preview is disposed only after the PictureBox has moved to the new one, so the
        ' control never holds a disposed image.
        Dim old_export As Image = picExport.Image
        picExport.Image = fake_export
        If old_export IsNot Nothing Then old_export.Dispose()
    End Sub

    Private Sub picExport_MouseClick(sender As Object, e As MouseEventArgs) Handles picExport.MouseClick
        If tkey Is Nothing Then Return
        ' Pixel to 1-based tile; for example e.X = 70 with 32-pixel tiles gives Int(2.1875) + 1 =
        ' 3.
        tileX = Int(e.X / template_width) + 1
        tileY = Int(e.Y / template_height) + 1
        RefreshPicture()
    End Sub

    Private Sub btnLoadImage_Click(sender As Object, e As EventArgs) Handles btnLoadImage.Click
        If tkey Is Nothing Then Return
        Dim openFileDialog1 As New OpenFileDialog()

        openFileDialog1.CheckFileExists = True
        openFileDialog1.CheckPathExists = True
        openFileDialog1.Filter = "PNG Image (*.png)|*.png"
        openFileDialog1.Multiselect = False
        openFileDialog1.ReadOnlyChecked = False
        openFileDialog1.ShowHelp = False
        openFileDialog1.ShowReadOnly = False
        openFileDialog1.Title = "Select the file: " + (total_width.ToString) + "x" + (total_height.ToString) + " pixels"

        If savedPaths.Templates_Exports.ContainsKey(tkey) Then
            openFileDialog1.InitialDirectory = savedPaths.Templates_Exports.Item(tkey)
        Else
            openFileDialog1.InitialDirectory = ""
        End If

        If openFileDialog1.ShowDialog() = DialogResult.OK Then

            If savedPaths.Templates_Exports.ContainsKey(tkey) Then savedPaths.Templates_Exports.Remove(tkey)
            ' The chosen folder is saved per template before the file is checked, so the next
            ' dialog opens there even if the file is rejected.
            savedPaths.Templates_Exports.Add(tkey, Path.GetDirectoryName(openFileDialog1.FileName))
            SaveSavedPaths()

            Dim temp As Image = LoadImage(openFileDialog1.FileName)

            If temp IsNot Nothing Then
                ' The background must match the sheet size exactly; it is never scaled to fit.
                If (temp.Width = total_width And temp.Height = total_height) Then
                    background_pics_path(tkey) = openFileDialog1.FileName
                    background_pics(tkey) = temp
                    btnRemoveImage.Enabled = True

                    ' Choose best tile
                    If chkAutomatic.Checked Then CalculatesFreeTile()

                    RefreshPicture()

                    If load_warning And chkEraseBehind.Checked Then
                        MessageBox.Show("There is no remaining free space in this file. If you want to use this background file, you'll have to overwrite one of the pictures.", "No space left", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show("For this template, the file must have a " + (total_width.ToString) + "x" + (total_height.ToString) + " dimension. Please select a file with this size.", "Incorrect dimension", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Please select a picture file.", "Incorrect file format", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Set by CalculatesFreeTile when a loaded background has no fully transparent tile; the two
    ''' checkbox handlers also read it.
    ''' </summary>
    Private load_warning As Boolean = False
    ''' <summary>
    ''' Picks the first fully transparent tile of the background, scanning rows top to bottom and
    ''' columns left to right. For example in a 3 by 2 sheet where tiles (1,1) and (2,1) hold
    ''' pixels, the result is tileX = 3, tileY = 1. If no tile is empty, or there is no background,
    ''' the target falls back to (1,1).
    ''' </summary>
    Private Sub CalculatesFreeTile()
        If Not background_pics(tkey) Is Nothing Then
            ' Get bitmap
            Dim bmp As Bitmap = New Bitmap(background_pics(tkey))

            ' Read bitmap data
            Dim bmpData As Imaging.BitmapData = bmp.LockBits(New Rectangle(0, 0, bmp.Width, bmp.Height),
                                    Imaging.ImageLockMode.[ReadOnly],
                                    Imaging.PixelFormat.Format32bppArgb)
            ' The pixels are copied into a managed array and the bitmap is unlocked and disposed
            ' at once, so the scan below works on the copy only.
            Dim bmpBytes(Math.Abs(bmpData.Stride) * bmpData.Height - 1) As Byte
            Runtime.InteropServices.Marshal.Copy(bmpData.Scan0, bmpBytes, 0, bmpBytes.Length)
            bmp.UnlockBits(bmpData)
            bmp.Dispose()

            Dim curX As Integer = 1
            Dim curY As Integer = 1
            Dim i, j As Integer
            Dim currentTileEmpty As Boolean
            Dim foundEmptyTile As Boolean = False
            For curY = 1 To nY
                For curX = 1 To nX
                    ' Explore tile
                    currentTileEmpty = True
                    j = 0
                    ' The scan of a tile stops at its first pixel with nonzero alpha, so busy
                    ' tiles are rejected early.
                    While j < template_height And currentTileEmpty

                        i = 0
                        While i < template_width And currentTileEmpty

                            ' Check tile
                            Dim pixelX, pixelY As Integer
                            pixelX = ((curX - 1) * template_width) + i
                            pixelY = ((curY - 1) * template_height) + j
                            ' Offsets assume rows packed at total_width * 4 bytes, which holds
                            ' because 32bpp rows need no padding. Byte +3 is alpha. Example:
                            ' 32-pixel tiles, tile (2,1), pixel (0,0) gives pixelX = 32, pixelY = 0,
                            ' pos = 128.
                            Dim pos As Integer = ((pixelY * total_width) + pixelX) * 4
                            If bmpBytes(pos + 3) > 0 Then
                                currentTileEmpty = False
                            End If
                            i += 1
                        End While
                        j += 1
                    End While
                    ' Stop if we found a free tile
                    If currentTileEmpty Then
                        foundEmptyTile = True
                        ' Exit For leaves curX on the empty tile and the outer Exit For below
                        ' leaves curY there too, so both counters hold the result after the loops.
                        Exit For
                    End If
                Next
                If foundEmptyTile Then Exit For
            Next
            If foundEmptyTile Then
                load_warning = False
                tileX = curX
                tileY = curY
            Else
                load_warning = True
                tileX = 1
                tileY = 1
            End If
        Else
            load_warning = False
            tileX = 1
            tileY = 1
        End If
    End Sub
    Private Sub btnRemoveImage_Click(sender As Object, e As EventArgs) Handles btnRemoveImage.Click
        ' Only this template's background is cleared; the dictionary entries stay, so later
        ' lookups by tkey still work.
        background_pics(tkey) = Nothing
        background_pics_path(tkey) = ""
        btnRemoveImage.Enabled = False
        tileX = 1
        tileY = 1
        RefreshPicture()
    End Sub

    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click
        If tkey Is Nothing Then Return
        Dim filedialog = New SaveFileDialog
        ' Suggests the loaded background's file name so the export can replace that file;
        ' OverwritePrompt asks before replacing.
        If Not (background_pics_path(tkey) = "") Then
            filedialog.FileName = Path.GetFileName(background_pics_path(tkey))
        End If

        If savedPaths.Templates_Exports.ContainsKey(tkey) Then
            filedialog.InitialDirectory = savedPaths.Templates_Exports.Item(tkey)
        Else
            filedialog.InitialDirectory = ""
        End If

        filedialog.CheckPathExists = True
        filedialog.Filter = "PNG Image (*.png)|*.png"
        filedialog.OverwritePrompt = True
        filedialog.ShowHelp = False
        filedialog.Title = "Select picture destination"
        If filedialog.ShowDialog() = DialogResult.OK Then
            ' Stores folder for later use
            If savedPaths.Templates_Exports.ContainsKey(tkey) Then savedPaths.Templates_Exports.Remove(tkey)
            savedPaths.Templates_Exports.Add(tkey, Path.GetDirectoryName(filedialog.FileName))
            ' Save image
            exported_picture.Save(filedialog.FileName.Replace("\", IO.Path.DirectorySeparatorChar))
            SaveSavedPaths()
        End If
    End Sub

    Private Sub chkAutomatic_CheckedChanged(sender As Object, e As EventArgs) Handles chkAutomatic.CheckedChanged
        If is_setup_gui Or tkey Is Nothing Then Return
        ' Only turning the option on moves the tile; turning it off keeps the current target.
        If chkAutomatic.Checked Then
            CalculatesFreeTile()
            RefreshPicture()

            If load_warning And chkEraseBehind.Checked Then
                MessageBox.Show("There is no remaining free space in this file. If you want to use this background file, you'll have to overwrite one of the pictures.", "No space left", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

    End Sub

    Private Sub chkEraseBehind_CheckedChanged(sender As Object, e As EventArgs) Handles chkEraseBehind.CheckedChanged
        If is_setup_gui Or tkey Is Nothing Then Return

        ' The warning uses load_warning from the last search rather than running a new one.
        If chkAutomatic.Checked And chkEraseBehind.Checked Then
            If load_warning Then
                MessageBox.Show("There is no remaining free space in this file. If you want to use this background file, you'll have to overwrite one of the pictures.", "No space left", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        ' Same rule as in SelectTemplate, recomputed because it depends on this checkbox; the
        ' redraw then adds or removes the cleared tile.
        btnLoadImage.Enabled = ((nX > 1) And (nY > 1)) Or (Not chkEraseBehind.Checked)
        RefreshPicture()

    End Sub
End Class
