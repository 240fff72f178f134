' Builds character pictures from layered resource images and writes the generator's databases to
' text files. GenerateTemplateCharacterLayerImages picks a layer builder by the template's color
' mode. Both builders walk the elements of generatorCharacter, load the matching resource files,
' recolor them with a mask or a gradient, center them plus a per-template offset, and draw them
' onto a template-sized bitmap. GetTemplatePictureFromLayers flattens those layers into one
' picture, and the preview methods place each template picture at its rectangle on a sheet the
' size of _templatesRectangle. Each Save method writes two comment lines, generatorVersion, then
' count-prefixed records, and closes the stream it was given.
Partial Public Class genDatabase
    '------------------------------------------------------------------------------------------------------------------------------
    ' GENERATION PROCESS VARIABLES
    '------------------------------------------------------------------------------------------------------------------------------

    Public Function GenerateTemplateCharacterLayerImages(ByVal tkey As String) As Dictionary(Of String, Image)

        ' The Dictionary indexer throws KeyNotFoundException for an unknown template key.
        Dim t As genTemplate = _templates(tkey)
        Dim tList_pic As New Dictionary(Of String, Image)       'Layers
        Dim tlList As List(Of String) = t.GetLayerList()        'Layers list
        Dim layer_pic As Image
        ' Only Mask and Files modes build layers; any other mode returns an empty dictionary.
        If t.GetColorMode() = genTemplate.COLOR_MODE.Mask Then
            'Multi-layer generation
            For tj = tlList.Count To 1 Step -1
                'Generating the layer picture
                layer_pic = GenerateLayerImagesForMaskfiles(t, tlList(tj - 1))
                ' Layers are visited from last to first. A layer that yields Nothing (no part had
                ' a file for it) is left out, so callers must check ContainsKey. A repeated layer
                ' name in the list would make Add throw.
                If layer_pic IsNot Nothing Then tList_pic.Add(tlList(tj - 1), layer_pic)
            Next tj
        ElseIf t.GetColorMode() = genTemplate.COLOR_MODE.Files Then
            For tj = tlList.Count To 1 Step -1
                layer_pic = GenerateLayerImagesForSubfiles(t, tlList(tj - 1))
                If layer_pic IsNot Nothing Then tList_pic.Add(tlList(tj - 1), layer_pic)
            Next tj
        End If

        Return tList_pic
    End Function
    Public Function GenerateLayerImagesForMaskfiles(ByVal template As genTemplate, ByVal layer As String) As Image
        ' The canvas is always template-sized, so GetTemplatePictureFromLayers can copy it 1:1
        ' without scaling.
        Dim t_pic As Image = New Bitmap(template.GetWidth(), template.GetHeight())
        Dim t_g As Graphics = Graphics.FromImage(t_pic)

        Dim templatekey As String = template.GetKey()

        Dim thasData As Boolean = False

        ' Parts are drawn in element order, so a later part paints over an earlier one where they
        ' overlap.
        For Each part In generatorCharacter.GetElements()
            Dim res As genResource = part.resource

            'Getting picture and mask
            Dim tpic As Image = Nothing
            Dim tmask As Image = Nothing

            Dim rList = res.GetFiles()
            ' The scan runs backwards and each match overwrites the last one. When several files
            ' share this template, layer and mask flag, the one with the lowest index wins.
            For i = rList.Count To 1 Step -1
                Dim d As genResource.RESOURCE_FILE_DATA = rList(i - 1)
                If d.TemplateKey = templatekey And d.LayerKey = layer Then
                    If d.IsMaskFile Then
                        tmask = LoadImage(GetResourceFolder() & d.Name)
                    Else
                        'Masked data
                        tpic = LoadImage(GetResourceFolder() & d.Name)
                    End If
                End If
            Next i

            'Check, if this part is providing the base image
            'Matching a position/resource of the picture
            If tpic IsNot Nothing Then

                Dim tAlteredPic As Image = tpic

                'Altering the picture with the mask
                If tmask IsNot Nothing Then
                    ' The mask recolors the picture only when both were found. A mask with no
                    ' picture is ignored, because the whole block needs tpic.
                    tAlteredPic = AlterBitmapWithMask(tAlteredPic, tmask, part.colors)
                End If


                Dim tOffset As New Point(0, 0)
                ' Offsets are per template key. A part with no entry for this template stays
                ' centered.
                If part.offsets.ContainsKey(templatekey) Then
                    tOffset.X = part.offsets(templatekey).X
                    tOffset.Y = part.offsets(templatekey).Y
                End If

                ' The image is centered with Int, which floors. A 48 px picture on a 64 px
                ' template gives Int(8) = 8. A 69 px picture gives Int(-2.5) = -3, so odd
                ' differences lean left or up.
                Dim tdx As Integer = Int(0.5 * (template.GetWidth() - tAlteredPic.Width))
                Dim tdy As Integer = Int(0.5 * (template.GetHeight() - tAlteredPic.Height))

                thasData = True

                ' The destination and source rectangles are the same size, so there is no scaling.
                ' Pixels pushed outside the canvas by the offset are clipped.
                t_g.DrawImage(tAlteredPic, New Rectangle(tdx + tOffset.X, tdy + tOffset.Y, tAlteredPic.Width, tAlteredPic.Height), New Rectangle(0, 0, tAlteredPic.Width, tAlteredPic.Height), GraphicsUnit.Pixel)

                tAlteredPic = Nothing
            End If
        Next part

        t_g.Dispose()

        ' thasData is set once any part has drawn. An empty layer returns Nothing, so the caller
        ' drops it.
        If thasData = True Then
            Return t_pic
        Else
            Return Nothing
        End If
    End Function
    Public Function GenerateLayerImagesForSubfiles(ByVal template As genTemplate, ByVal layer As String) As Image
        Dim t_pic As Image = New Bitmap(template.GetWidth(), template.GetHeight())
        Dim t_g As Graphics = Graphics.FromImage(t_pic)

        Dim thasData As Boolean = False

        'Calculating layer image
        For Each part In generatorCharacter.GetElements()
            Dim res As genResource = part.resource

            Dim rList = res.GetFiles()
            For i = rList.Count To 1 Step -1
                Dim d As genResource.RESOURCE_FILE_DATA = rList(i - 1)
                ' Every matching file of the part is drawn, unlike mask mode, which keeps only one
                ' picture per part.
                If d.TemplateKey = template.GetKey() And d.LayerKey = layer Then
                    'Possible subfile
                    Dim tempImage As Image = LoadImage(GetResourceFolder() & d.Name)
                    Dim tMaskKey As String = d.MaskKey

                    ' Colors are looked up by the file's MaskKey. The gradient is applied only if
                    ' that key exists and its value is not Nothing; otherwise the file is drawn
                    ' with its own colors.
                    If part.colors.ContainsKey(tMaskKey) Then
                        If part.colors(tMaskKey) IsNot Nothing Then
                            tempImage = AlterBitmapWithGradient(tempImage, part.colors(tMaskKey))
                        End If
                    End If

                    Dim tOffset As New Point(0, 0)
                    If part.offsets.ContainsKey(d.TemplateKey) Then
                        tOffset.X = part.offsets(d.TemplateKey).X
                        tOffset.Y = part.offsets(d.TemplateKey).Y
                    End If

                    ' The centering works as in mask mode, but the offset is already folded into
                    ' tdx and tdy here.
                    Dim tdx As Integer = Int(0.5 * (template.GetWidth() - tempImage.Width)) + tOffset.X
                    Dim tdy As Integer = Int(0.5 * (template.GetHeight() - tempImage.Height)) + tOffset.Y

                    thasData = True

                    ' A template-sized window is copied from the source starting at (-tdx, -tdy).
                    ' This puts the image's top-left corner at (tdx, tdy) on the canvas. For
                    ' example, tdx = 8 reads from x = -8, so the image lands 8 px to the right.
                    t_g.DrawImage(tempImage, New Rectangle(0, 0, template.GetWidth(), template.GetHeight()), New Rectangle(0 - tdx, 0 - tdy, template.GetWidth(), template.GetHeight()), GraphicsUnit.Pixel)
                End If
            Next i
        Next

        t_g.Dispose()

        If thasData = True Then
            Return t_pic
        Else
            Return Nothing
        End If
    End Function
    Public Function GetTemplatePictureFromLayers(ByVal template As genTemplate, ByVal layers_pic As Dictionary(Of String, Image)) As Image
        ' A missing layer set gives Nothing. The preview methods rely on this to skip a template.
        If layers_pic Is Nothing Then Return Nothing

        Dim t_pic As Image = New Bitmap(template.GetWidth(), template.GetHeight())
        Dim t_g As Graphics = Graphics.FromImage(t_pic)

        Dim tLayers As List(Of String) = template.GetLayerList()
        ' Going from the end of the layer list, earlier entries are drawn last and so end up on
        ' top.
        For i = tLayers.Count To 1 Step -1
            If layers_pic.ContainsKey(tLayers(i - 1)) Then
                ' The layer bitmaps are expected to be template-sized, which both layer builders
                ' ensure.
                t_g.DrawImage(layers_pic(tLayers(i - 1)), New Rectangle(0, 0, template.GetWidth(), template.GetHeight()), New Rectangle(0, 0, template.GetWidth(), template.GetHeight()), GraphicsUnit.Pixel)
            End If
        Next i

        t_g.Dispose()

        Return t_pic
    End Function
    Public Function GenerateCharacterImagePreviewFromLayers(ByVal layers As Dictionary(Of String, Dictionary(Of String, Image))) As Image
        Dim tWidth As Integer = _templatesRectangle.Width
        Dim tHeight As Integer = _templatesRectangle.Height
        Dim t_pic As Image = New Bitmap(tWidth, tHeight)
        Dim t_g As Graphics = Graphics.FromImage(t_pic)

        ' layers(tKey) throws if any listed template has no entry in the supplied dictionary.
        For Each tKey In GetTemplateList()
            Dim t As genTemplate = _templates(tKey)
            Dim tPic As Image = GetTemplatePictureFromLayers(t, layers(tKey))
            ' The template picture is drawn into the template's rectangle on the sheet. It is
            ' disposed right away because it is only a temporary composite.
            If tPic IsNot Nothing Then t_g.DrawImage(tPic, t.GetRectangle(), New Rectangle(0, 0, t.GetWidth(), t.GetHeight()), GraphicsUnit.Pixel)
            If tPic IsNot Nothing Then tPic.Dispose()
        Next

        t_g.Dispose()

        Return t_pic
    End Function
    Public Function GenerateCharacterImagePreview(Optional ByVal zoom_factor As Double = 1.0) As Image
        '---------------------------------------------------------------
        ' Creating the template images
        '---------------------------------------------------------------
        Dim tImages As New Dictionary(Of String, Image)

        For Each tKey In GetTemplateList()
            ' One picture is built per key in GetTemplateList, and the drawing loop below looks
            ' them up by GetKey.
            tImages.Add(tKey, GenerateTemplateCharacterImage(tKey))
        Next

        '---------------------------------------------------------------
        ' Processing the global character image
        '---------------------------------------------------------------
        Dim totalChara As Image = Nothing
        ' Int truncates the scaled size. A zoom of 0.5 on a 301 px sheet gives 150.
        Dim tWidth As Integer = Int(zoom_factor * _templatesRectangle.Width)
        Dim tHeight As Integer = Int(zoom_factor * _templatesRectangle.Height)
        totalChara = New Bitmap(tWidth, tHeight)
        Dim t_g As Graphics = Graphics.FromImage(totalChara)

        ' The loop runs over _templates.Values. A template whose key is not in GetTemplateList has
        ' no entry in tImages, and the lookup throws.
        For Each t In _templates.Values
            ' GetRectangle(zoom_factor) is the scaled target while the source is the full
            ' template, so DrawImage does the zooming.
            t_g.DrawImage(tImages(t.GetKey()), t.GetRectangle(zoom_factor), New Rectangle(0, 0, t.GetWidth(), t.GetHeight()), GraphicsUnit.Pixel)
        Next

        t_g.Dispose()

        Return totalChara
    End Function
    ''' <summary>
    ''' The write order here sets the file layout. Each template record has a blank line, three "##"
    ''' lines, then key, name, X, Y, width, height, sheet Nx, sheet Ny, color mode and a
    ''' count-prefixed layer list.
    ''' </summary>
    Public Sub SaveTemplateDatabase(ByRef strm As System.IO.StreamWriter)
        strm.WriteLine("## -- Template database for the RPG Maker Extended Generator -- ")
        strm.WriteLine("## Manual modifications of this file can lead to crashes of the generator.")
        strm.WriteLine(generatorVersion)

        strm.WriteLine(_templates.Count)
        For Each tset In _templates
            strm.WriteLine()
            strm.WriteLine("## ---------------------------------------")
            strm.WriteLine("## " + tset.Value.GetFullName())
            strm.WriteLine("## ---------------------------------------")
            strm.WriteLine(tset.Value.GetKey())
            strm.WriteLine(tset.Value.GetName())
            strm.WriteLine(tset.Value.GetX().ToString())
            strm.WriteLine(tset.Value.GetY().ToString())
            strm.WriteLine(tset.Value.GetWidth.ToString())
            strm.WriteLine(tset.Value.GetHeight.ToString())
            strm.WriteLine(tset.Value.GetSheetNx().ToString())
            strm.WriteLine(tset.Value.GetSheetNy().ToString())
            ' Enum ToString writes the member name, such as "Mask", not its number.
            strm.WriteLine(tset.Value.GetColorMode().ToString())

            Dim tLayers As List(Of String) = tset.Value.GetLayerList()
            strm.WriteLine(tLayers.Count.ToString())
            ' Each layer takes three lines: name, description, associated part.
            For Each l In tLayers
                strm.WriteLine(l)
                strm.WriteLine(tset.Value.GetLayerData(l).GetDescription())

                strm.WriteLine(tset.Value.GetLayerData(l).GetAssociatedPart())
            Next
        Next

        ' The stream is closed here, so the caller cannot write to it afterwards. The templates
        ' area is recalculated after saving.
        strm.Close()

        Call CalculateTemplatesArea()
    End Sub
    Public Sub SaveCategoryDatabase(ByRef strm As System.IO.StreamWriter)
        strm.WriteLine("## -- Category database for the RPG Maker Extended Generator -- ")
        strm.WriteLine("## Manual modifications of this file can lead to crashes of the generator.")
        strm.WriteLine(generatorVersion)

        'Items
        strm.WriteLine(_parts.Count)
        ' Each part name takes one line after the count.
        For Each s In _parts
            strm.WriteLine(s)
        Next

        'Categories
        strm.WriteLine()
        strm.WriteLine("## ---------------------------------------")
        strm.WriteLine(_categories.Count)
        For Each c In _categories
            strm.WriteLine()
            strm.WriteLine("## ---------------------------------------")
            strm.WriteLine(c.Value.GetName())
            ' Each category writes its part count before its part names, so a reader knows how
            ' many lines follow.
            strm.WriteLine(c.Value.GetPartCount().ToString())
            For Each cc In c.Value.GetPartList()
                strm.WriteLine(cc)
            Next
        Next

        strm.Close()
    End Sub
    Public Sub SaveMaskcolorsDatabase(ByRef strm As System.IO.StreamWriter)
        strm.WriteLine("## -- Mask colors database for the RPG Maker Extended Generator -- ")
        strm.WriteLine("## Manual modifications of this file can lead to crashes of the generator.")
        strm.WriteLine(generatorVersion)

        'Mask colors
        strm.WriteLine(_maskcolors.Count)
        ' Each mask color takes key, name, color, affect-all flag, then a count-prefixed list of
        ' category keys.
        For Each c In _maskcolors
            strm.WriteLine()
            strm.WriteLine("## ---------------------------------------")
            strm.WriteLine(c.Value.GetKey())
            strm.WriteLine(c.Value.GetName())
            strm.WriteLine(c.Value.GetArgbColor().ToString())
            strm.WriteLine(c.Value.GetAffectAll().ToString())
            strm.WriteLine(c.Value.GetCategories().Count.ToString())
            For Each cks In c.Value.GetCategories()
                strm.WriteLine(cks)
            Next
        Next

        strm.Close()
    End Sub
    Public Sub SaveGradientDatabase(ByRef strm As System.IO.StreamWriter)
        strm.WriteLine("## -- Gradient database for the RPG Maker Extended Generator -- ")
        strm.WriteLine("## Manual modifications of this file can lead to crashes of the generator.")
        strm.WriteLine(generatorVersion)

        'Gradients categories
        strm.WriteLine("## ---------------------------------------")
        ' Gradient categories come first as a count-prefixed list, ahead of the gradient records.
        strm.WriteLine(_gradientsCategories.Count.ToString())
        For Each tKey As String In _gradientsCategories
            strm.WriteLine(tKey)
        Next

        'Gradients
        strm.WriteLine()
        strm.WriteLine("## ---------------------------------------")
        strm.WriteLine(_gradients.Count.ToString())
        For Each tgrad In _gradients
            strm.WriteLine()
            strm.WriteLine("## ---------------------------------------")
            strm.WriteLine(tgrad.GetName())
            strm.WriteLine(tgrad.GetCategory())
            strm.WriteLine(tgrad.GetColorString())
            strm.WriteLine(tgrad.GetGradientType().ToString())
            ' Only Generated gradients write extra data: a stop count, then for each stop its X
            ' and its color as an ARGB integer.
            If tgrad.GetGradientType() = genGradientColor.GRADIENT_TYPE.Generated Then
                strm.WriteLine(tgrad.GetGeneratedData().Count)
                For Each e In tgrad.GetGeneratedData()
                    strm.WriteLine(e.X.ToString())
                    strm.WriteLine(e.Color.ToArgb().ToString)
                Next
            End If
        Next

        strm.Close()
    End Sub
    Public Sub SaveResourceDatabase(ByRef strm As System.IO.StreamWriter)
        strm.WriteLine("## -- Resource database for the RPG Maker Extended Generator -- ")
        strm.WriteLine("## Manual modifications of this file can lead to crashes of the generator.")
        strm.WriteLine(generatorVersion)

        strm.WriteLine(_resources.Count)
        For Each res In _resources
            strm.WriteLine()
            strm.WriteLine("## ---------------------------------------")
            ' The key appears twice, once inside a "##" banner line and once as the record's
            ' actual key line.
            strm.WriteLine("## " + res.Key)
            strm.WriteLine("## ---------------------------------------")
            strm.WriteLine(res.Key)
            strm.WriteLine(res.Value.GetTimeKey())
            strm.WriteLine(res.Value.HasIcon().ToString())

            'Saving the  categories list
            strm.WriteLine(res.Value.GetCategoryCount().ToString())
            For Each tc In res.Value.GetCategories()
                strm.WriteLine(tc)
            Next

            'Saving the  part
            strm.WriteLine(res.Value.GetPart())

            'Saving the  author
            strm.WriteLine(res.Value.GetAuthorCount().ToString())
            For Each ti In res.Value.GetAuthors()
                strm.WriteLine(ti)
            Next

            'Saving the  tags
            strm.WriteLine(res.Value.GetTagCount().ToString())
            For Each tt In res.Value.GetTags()
                strm.WriteLine(tt)
            Next

            'Saving files
            strm.WriteLine(res.Value.GetFileCount().ToString())
            For Each tf In res.Value.GetFiles()
                strm.WriteLine(tf.Name)
                strm.WriteLine(tf.FileType.ToString())
                strm.WriteLine(tf.TemplateKey.ToString())
                strm.WriteLine(tf.LayerKey.ToString())
                ' Subfiles store their MaskKey on the fifth line. Every other type stores
                ' IsMaskFile as "True" or "False".
                If tf.FileType = genResource.RESOURCE_FILE_TYPE.Subfile Then
                    strm.WriteLine(tf.MaskKey.ToString())
                Else
                    strm.WriteLine(tf.IsMaskFile.ToString())
                End If
            Next
        Next

        strm.Close()
    End Sub
    Public Sub SaveRandomizerDatabase(ByRef strm As System.IO.StreamWriter)
        ' Only the key and FillProbability of each part rule are written.
        Dim partRules = _randomRules.GetPartRules()

        strm.WriteLine("## -- Randomizer database for the RPG Maker Extended Generator -- ")
        strm.WriteLine("## Manual modifications of this file can lead to crashes of the generator.")
        strm.WriteLine(generatorVersion)

        strm.WriteLine("## ---------------------------------------")
        strm.WriteLine(partRules.Count.ToString())
        For Each kvp In partRules
            strm.WriteLine(kvp.Key)
            With kvp.Value
                strm.WriteLine(.FillProbability.ToString())
            End With
        Next

        strm.Close()
    End Sub
    Public Sub ExportDatabase(ByVal path As String)
        ' FileMode.Create truncates an existing file. Using closes the writer even if a copy
        ' throws.
        Using strm As New System.IO.BinaryWriter(New System.IO.FileStream(path, IO.FileMode.Create, IO.FileAccess.Write))
            ' BinaryWriter.Write(String) writes each string with a length prefix, so a reader must
            ' read the marker and the version the same way.
            strm.Write("RXGD2")
            strm.Write(generatorVersion)

            ' Five database files are appended in a fixed order. A reader has to take them back in
            ' that same order.
            WriteFileToStream(strm, _dbPath & "category.dat")
            WriteFileToStream(strm, _dbPath & "template.dat")
            WriteFileToStream(strm, _dbPath & "gradient.dat")
            WriteFileToStream(strm, _dbPath & "maskcolors.dat")
            WriteFileToStream(strm, _dbPath & "randomizer.dat")
        End Using
    End Sub
End Class
