' Manages the resource side of the generator database: the registry of mask colours, the
' randomizer rules, and the keyed dictionary of resources with their files, icons, categories,
' parts and tags. It also builds the current character's picture for each template. The shared
' state is _resources, _maskcolors, _templates, _randomRules and the elements of
' generatorCharacter. Composition goes layer by layer, then element by element, then file by file,
' and recolours pixels through a gradient strip. In Files mode the mask key of a file picks the
' gradient; in Mask mode a separate mask image does. The redraw methods refresh only the affected
' entries of a caller-owned cache of layer images per template.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Web.Script.Serialization

Partial Public Class genDatabase

    Public Sub AddGradient(gradient As genGradientColor)
        _gradients.Add(gradient)
    End Sub

    Public Sub ClearMasks()
        _maskcolors.Clear()
    End Sub

    ''' <summary>
    ''' Builds a new list from the registry keys, so the caller can change the list without touching
    ''' _maskcolors.
    ''' </summary>
    Public Function GetMaskList() As List(Of String)
        Dim ls As New List(Of String)
        For Each mask In _maskcolors.Keys
            ls.Add(mask)
        Next
        Return ls
    End Function

    ''' <summary>
    ''' An unknown key throws KeyNotFoundException; nothing checks the key first.
    ''' </summary>
    Public Function GetMask(key As String) As genMaskColor
        Return _maskcolors(key)
    End Function

    ''' <summary>
    ''' Scans every mask, so when two masks share a colour the last one enumerated wins, and Nothing
    ''' comes back when none matches. Color's = compares more than the ARGB value, so a named colour
    ''' does not equal an identical FromArgb colour.
    ''' </summary>
    Public Function GetMaskFromColor(color As Color) As genMaskColor
        Dim mask_color As genMaskColor = Nothing

        For Each dbMask In _maskcolors
            If dbMask.Value.GetColor = color Then mask_color = dbMask.Value
        Next

        Return mask_color
    End Function

    Public Sub CreateMask(key As String, name As String, color As Color, affect As Boolean, categ As List(Of String))
        Dim newMask As New genMaskColor(key, name, color, affect, categ)

        ' Dictionary.Add throws ArgumentException if the key is already registered.
        _maskcolors.Add(key, newMask)
    End Sub

    Public Function GetRandomRules() As genRandomizer
        Return _randomRules
    End Function

    ''' <summary>
    ''' These rule members only forward to _randomRules and add no checks of their own.
    ''' </summary>
    Public Sub RemovePartFromRules(part As String)
        _randomRules.RemovePartRule(part)
    End Sub

    Public Sub RenamePartFromRules(old_part As String, new_part As String)
        _randomRules.RenamePartRule(old_part, new_part)
    End Sub

    Public Sub AddPartToRules(part As String, fill_probability As Integer)
        _randomRules.SetPartRule(part, fill_probability)
    End Sub

    Public Sub ChangeRulesSetPath(filename As String)
        _randomRules.SetSetPath(filename)
    End Sub

    Public Sub ChangeRulesSetParts(parts As List(Of String))
        _randomRules.SetSetParts(parts)
    End Sub

    Public Sub ClearResources()
        ' Swaps in a fresh dictionary without deleting any files or icons. A caller still holding
        ' the dictionary from GetResources keeps the old contents.
        _resources = New Dictionary(Of String, genResource)
    End Sub

    Public Sub ClearResourcesAndFiles()
        ' Keys are copied to a list first, because deleting while enumerating _resources.Keys or
        ' _templates.Keys would throw InvalidOperationException.
        Dim resourcelist As New List(Of String)
        For Each resourcekey In _resources.Keys
            resourcelist.Add(resourcekey)
        Next
        For Each resourcekey In resourcelist
            DeleteResource(resourcekey)
        Next
        resourcelist = New List(Of String)
        For Each templatekey In _templates.Keys
            resourcelist.Add(templatekey)
        Next
        For Each templatekey In resourcelist
            DeleteTemplate(templatekey)
        Next
    End Sub

    Public Function GetResourceCount() As Integer
        Return _resources.Count
    End Function

    Public Sub AddResource(resource As genResource)
        _resources.Add(resource.GetKey, resource)
    End Sub

    Public Sub AddResourceNewTime(resource As genResource)
        ' The key is the current tick count in lowercase hex plus "-" and the count plus one. With
        ' 4 resources already stored, the suffix is "-5". GetKey is read only after the change, so
        ' the dictionary entry uses the new key, and a collision still throws on Add.
        resource.ChangeTimeKey(DateTime.Now.Ticks.ToString("X").ToLower & "-" & (GetResourceCount() + 1).ToString)
        _resources.Add(resource.GetKey, resource)
    End Sub

    Public Sub AddResourceNewTimeRXGE(resource As genResource)
        ' Same tick-and-count scheme as AddResourceNewTime, applied through ChangeTimeKeyRXGE.
        resource.ChangeTimeKeyRXGE(DateTime.Now.Ticks.ToString("X").ToLower & "-" & (GetResourceCount() + 1).ToString)
        _resources.Add(resource.GetKey, resource)
    End Sub

    ''' <summary>
    ''' Returns the live dictionary, not a copy, so changes made by callers act on the database
    ''' directly.
    ''' </summary>
    Public Function GetResources() As Dictionary(Of String, genResource)
        Return _resources
    End Function

    Public Sub DeleteResource(key As String)
        ' Walks the files from last index to first, so removing an entry never shifts the ones
        ' still to be visited. Once the resource is empty, DeleteEmptyResource accepts it.
        Dim count As Integer = _resources(key).GetFileCount - 1

        For i = count To 0 Step -1
            _resources(key).RemoveFile(_resources(key).GetFiles(i))
        Next

        DeleteEmptyResource(key)
    End Sub

    Public Sub DeleteEmptyResource(key As String)
        ' Refuses to remove a resource that still has files. Its icon file is found at the
        ' resource folder plus "Icons\" plus the time key plus ".png".
        If _resources(key).GetFileCount = 0 Then
            If _resources(key).HasIcon Then
                SafeDelete(GetResourceFolder() & "Icons\" & _resources(key).GetTimeKey() & ".png")
            End If
            _resources.Remove(key)
        Else
            Throw New Exception("ERROR - Resource is not empty and cannot be deleted by DeleteEmptyResource function")
        End If
    End Sub

    Public Function GetMatchingResources(category As String, part As String, tags As List(Of String)) As List(Of genResource)
        Dim list As New List(Of genResource)
        For Each resource In _resources
            ' Uses And, not AndAlso, so all three tests always run. The category only needs to be
            ' one of the resource's categories, but the part must match exactly.
            If resource.Value.GetCategories.Contains(category) And resource.Value.GetPart = part And resource.Value.HasMatchingTag(tags) Then
                list.Add(resource.Value)
            End If
        Next
        Return list
    End Function

    ''' <summary>
    ''' Returns part name → resource keys. A requested part with no matching resource gets no entry
    ''' at all, not an empty list, so callers must check ContainsKey.
    ''' </summary>
    Public Function GetPossibleRNDResources(category As String, parts As List(Of String)) As Dictionary(Of String, List(Of String))
        Dim res_list As New Dictionary(Of String, List(Of String))
        For Each resource In _resources
            Dim partname As String = resource.Value.GetPart
            If resource.Value.GetCategories.Contains(category) And parts.Contains(partname) Then
                If Not res_list.ContainsKey(partname) Then
                    res_list.Add(partname, New List(Of String))
                End If
                res_list(partname).Add(resource.Key)
            End If
        Next
        Return res_list
    End Function

    Public Function GetAllExistingTags() As List(Of String)
        ' Keeps the first-seen order and skips duplicates with a linear Contains. The authors
        ' method below works the same way.
        Dim tlist As New List(Of String)
        For Each resource In _resources.Values
            For Each tag In resource.GetTags
                If Not tlist.Contains(tag) Then tlist.Add(tag)
            Next
        Next
        Return tlist
    End Function

    Public Function GetAllExistingAuthors() As List(Of String)
        Dim authorlist As New List(Of String)
        For Each resource In _resources.Values
            For Each author In resource.GetAuthors
                If Not authorlist.Contains(author) Then authorlist.Add(author)
            Next
        Next
        Return authorlist
    End Function

    ''' <summary>
    ''' The key is removed and added again on each element that already uses it. Elements without
    ''' the key are left alone. The returned list holds only the changed elements, so the caller
    ''' knows what to redraw.
    ''' </summary>
    Public Function UpdateEverywhereMaskColor(key As String, new_value As genGradientColor) As List(Of genCharacter.CharacterElement)
        Dim FilesToUpdate As New List(Of genCharacter.CharacterElement)

        For Each element In generatorCharacter.GetElements
            If element.colors.ContainsKey(key) Then
                element.colors.Remove(key)
                element.colors.Add(key, new_value)
                FilesToUpdate.Add(element)
            End If
        Next

        Return FilesToUpdate
    End Function

    Public Function GetResourceFromKey(key As String) As genResource
        ' Unlike indexing _resources directly, an unknown key gives Nothing instead of an
        ' exception.
        If _resources.ContainsKey(key) Then
            Return _resources(key)
        Else
            Return Nothing
        End If
    End Function

    Public Function ResourceExists(key As String) As Boolean
        Return _resources.ContainsKey(key)
    End Function

    Public Function GetResourceTemplates(key As String) As List(Of String)
        ' Distinct template keys, in the order their files first appear.
        Dim templist As New List(Of String)
        For Each subfile In _resources(key).GetFiles
            If Not templist.Contains(subfile.TemplateKey) Then templist.Add(subfile.TemplateKey)
        Next
        Return templist
    End Function

    Public Function GetAllPrefixes() As List(Of String)
        Dim prefixes As New List(Of String)
        For Each reskey In _resources.Keys
            ' Takes the text before the first underscore. A key with no underscore counts as its
            ' own prefix: "abc" gives "abc", and "hair_01" gives "hair".
            Dim prefix As String = Split(reskey, "_")(0)
            If Not prefixes.Contains(prefix) Then prefixes.Add(prefix)
        Next
        Return prefixes
    End Function

    Public Sub ModifyAllResourcesPartNames(oldpart As String, newpart As String)
        For Each resource In _resources.Values
            If resource.GetPart = oldpart Then
                resource.SetPart(newpart)
            End If
        Next
    End Sub

    Public Sub ModifyAllResourcesCategoryNames(oldname As String, newname As String)
        For Each resource In _resources.Values
            ' Only resources that carry oldname are touched; oldname is replaced by removing it
            ' and then adding newname.
            If resource.GetCategories.Contains(oldname) Then
                resource.RemoveCategory(oldname)
                resource.AddCategory(newname)
            End If
        Next
    End Sub

    Public Sub DeleteCategoryFromAllResources(category As String)
        For Each resource In _resources.Values
            If resource.GetCategories.Contains(category) Then
                resource.RemoveCategory(category)
            End If
        Next
    End Sub

    Public Function GetResourcesWithoutCategories(removed_categories As List(Of String)) As Integer
        Dim count As Integer = 0
        ' Counts the resources that would be left with no category. For example, categories {A,B}
        ' with A and B removed counts, but {A,C} does not. A resource with no categories at all
        ' also counts, because all_removed stays True.
        For Each resource In _resources.Values
            Dim all_removed As Boolean = True
            For Each resource_categ In resource.GetCategories
                If Not removed_categories.Contains(resource_categ) Then
                    all_removed = False
                End If
            Next
            If all_removed Then count += 1
        Next
        Return count
    End Function

    Public Function GetDeletedFileWithPartRemoval(part As String) As Integer()
        ' Element 0 counts only the files taken out of resources that survive. A resource that
        ' would lose all its files counts in element 1, and its files are taken back out of
        ' element 0. For example, a 3-file resource with 1 matching file adds 1 to element 0,
        ' while one with 3 matching files adds 1 to element 1 and 0 to element 0.
        Dim count(1) As Integer
        '0 = number of files to be deleted
        '1 = number of resources to be deleted because of that
        For Each Resource In _resources.Values
            Dim files_to_delete As Integer = 0
            For Each subfile In Resource.GetFiles
                ' Every file's template key must exist in _templates, or the lookup throws
                ' KeyNotFoundException.
                Dim layer As genLayer = _templates(subfile.TemplateKey).GetLayerData(subfile.LayerKey)
                If layer.GetAssociatedPart = part Then
                    files_to_delete += 1
                    count(0) += 1
                End If
            Next
            If Resource.GetFileCount - files_to_delete = 0 Then
                count(1) += 1
                count(0) -= files_to_delete
            End If
        Next
        Return count
    End Function

    Public Sub DeletePartFromAllResources(part As String)
        Dim rlist As New List(Of genResource)
        For Each resource In _resources.Values
            ' Matching files are collected first and removed afterwards, so RemoveFile never
            ' changes the list that GetFiles is being enumerated from.
            Dim filelist As New List(Of genResource.RESOURCE_FILE_DATA)
            For Each subfile In resource.GetFiles
                Dim layer As genLayer = _templates(subfile.TemplateKey).GetLayerData(subfile.LayerKey)
                If layer.GetAssociatedPart = part Then
                    filelist.Add(subfile)
                End If
            Next
            For Each subfile In filelist
                resource.RemoveFile(subfile)
                SafeDelete(GetResourceFolder() & subfile.Name)
            Next
            If resource.GetFileCount = 0 Then
                rlist.Add(resource)
            End If
        Next
        ' Emptied resources are removed only after the loop over _resources.Values ends, because
        ' removing during that enumeration would throw.
        For Each resource In rlist
            _resources.Remove(resource.GetKey)
            SafeDelete(resource.GetIconPath)
        Next
    End Sub

    Public Sub DeleteMaskFromAllResources(mkey As String)
        For Each resource In _resources.Values
            ' Each resource strips the mask key from its own files.
            resource.RemoveMaskFromFiles(mkey)
        Next
    End Sub

    Public Function AlterBitmapWithGradient(src_img As Image, gradient As genGradientColor) As Image
        ' The source is copied into a new Bitmap, so src_img itself is not altered.
        Dim srcbmp As New Bitmap(src_img)

        Dim srcrect As Rectangle = New Rectangle(0, 0, srcbmp.Width, srcbmp.Height)
        Dim srcdata As Imaging.BitmapData = srcbmp.LockBits(srcrect, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
        ' With 32bppArgb the stride is width × 4, so the buffer holds 4 bytes per pixel in B, G,
        ' R, A order.
        Dim srcbuff As Byte() = New Byte(Math.Abs(srcdata.Stride) * srcdata.Height - 1) {}
        Marshal.Copy(srcdata.Scan0, srcbuff, 0, srcbuff.Length)
        srcbmp.UnlockBits(srcdata)

        ' The gradient strip is read at x from 0 to 255 on row 0, so GetImage(1) must return an
        ' image at least 256 pixels wide.
        Dim gradbmp As New Bitmap(gradient.GetImage(1))

        ' Byte i+3, the alpha, is never written, so transparency is kept.
        For i = 0 To srcbuff.Length - 4 Step 4
            Dim blue As Double = srcbuff(i)
            Dim green As Double = srcbuff(i + 1)
            Dim red As Double = srcbuff(i + 2)
            ' The brightness average runs from 0 to 255, and 255 minus it picks the strip column,
            ' so light pixels sample the left end. For example, B=30, G=60, R=90 averages 60 and
            ' reads column 195; white reads column 0.
            Dim gradientaverage As Integer = Int((blue + green + red) / 3)
            Dim newcolor As Color = gradbmp.GetPixel(255 - gradientaverage, 0)

            srcbuff(i) = newcolor.B
            srcbuff(i + 1) = newcolor.G
            srcbuff(i + 2) = newcolor.R
        Next
        gradbmp.Dispose()

        ' The pixels go into a fresh bitmap through a write-only lock, and both source and
        ' gradient bitmaps are disposed before returning.
        Dim dstbmp As New Bitmap(srcbmp.Width, srcbmp.Height)
        Dim dstrect As Rectangle = New Rectangle(0, 0, srcbmp.Width, srcbmp.Height)
        Dim dstdata As System.Drawing.Imaging.BitmapData = dstbmp.LockBits(dstrect, Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppArgb)
        Marshal.Copy(srcbuff, 0, dstdata.Scan0, srcbuff.Length)
        dstbmp.UnlockBits(dstdata)
        srcbmp.Dispose()

        Return dstbmp
    End Function

    ''' <summary>
    ''' Recolours only the pixels whose mask pixel exactly matches a registered mask colour in B, G
    ''' and R. Alpha is ignored, and each gradient applies only to its own colour's pixels.
    ''' </summary>
    Public Function AlterBitmapWithMask(src_img As Image, mask_img As Image, maskcolors As Dictionary(Of String, genGradientColor)) As Image
        Dim srcbmp As New Bitmap(src_img)
        Dim maskbmp As New Bitmap(mask_img)

        Dim srcrect As Rectangle = New Rectangle(0, 0, srcbmp.Width, srcbmp.Height)
        Dim srcdata As Imaging.BitmapData = srcbmp.LockBits(srcrect, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
        Dim srcbuff As Byte() = New Byte(Math.Abs(srcdata.Stride) * srcdata.Height - 1) {}
        Marshal.Copy(srcdata.Scan0, srcbuff, 0, srcbuff.Length)
        srcbmp.UnlockBits(srcdata)

        Dim maskrect As Rectangle = New Rectangle(0, 0, maskbmp.Width, maskbmp.Height)
        Dim maskdata As Imaging.BitmapData = maskbmp.LockBits(maskrect, Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
        ' The mask buffer is indexed with the source buffer's positions, so the mask image needs
        ' at least as many pixels as the source, in practice the same size.
        Dim maskbuff As Byte() = New Byte(Math.Abs(maskdata.Stride) * maskdata.Height - 1) {}
        Marshal.Copy(maskdata.Scan0, maskbuff, 0, maskbuff.Length)
        maskbmp.UnlockBits(maskdata)
        maskbmp.Dispose()

        ' Each key in maskcolors must be registered in _maskcolors, or the lookup throws. A
        ' Nothing value skips that colour, leaving its pixels unchanged.
        For Each maskcolor In maskcolors
            If maskcolor.Value IsNot Nothing Then
                Dim targetcolor As Color = _maskcolors(maskcolor.Key).GetColor
                Dim gradbmp As New Bitmap(maskcolor.Value.GetImage(1))
                For i = 0 To srcbuff.Length - 4 Step 4
                    ' The mask buffer is never modified, so each pass tests the original mask. A
                    ' pixel is recoloured at most once unless two registered masks share a colour.
                    If maskbuff(i) = targetcolor.B Then
                        If maskbuff(i + 1) = targetcolor.G Then
                            If maskbuff(i + 2) = targetcolor.R Then
                                'Gradient affected layer
                                Dim blue As Double = srcbuff(i)
                                Dim green As Double = srcbuff(i + 1)
                                Dim red As Double = srcbuff(i + 2)
                                Dim gradientaverage As Integer = Int((blue + green + red) / 3)
                                Dim newcolor As Color = gradbmp.GetPixel(255 - gradientaverage, 0)

                                srcbuff(i) = newcolor.B
                                srcbuff(i + 1) = newcolor.G
                                srcbuff(i + 2) = newcolor.R
                                'End Gradient affected layer
                            End If
                        End If
                    End If
                Next
                gradbmp.Dispose()
            End If
        Next

        Dim dstbmp As New Bitmap(srcbmp.Width, srcbmp.Height)
        Dim dstrect As Rectangle = New Rectangle(0, 0, srcbmp.Width, srcbmp.Height)
        Dim dstdata As Imaging.BitmapData = dstbmp.LockBits(dstrect, Imaging.ImageLockMode.WriteOnly, Imaging.PixelFormat.Format32bppArgb)
        Marshal.Copy(srcbuff, 0, dstdata.Scan0, srcbuff.Length)
        dstbmp.UnlockBits(dstdata)
        srcbmp.Dispose()

        Return dstbmp
    End Function

    ''' <summary>
    ''' Files-mode composition. Each file carries a mask key; if the element has a non-Nothing
    ''' gradient under that key, the whole file image is recoloured.
    ''' </summary>
    Public Function GenerateTemplateCharacterImageForSubFiles(template As genTemplate) As Image
        Dim imgOutcome As Image = New Bitmap(template.GetWidth, template.GetHeight)
        Dim gphcs As Graphics = Graphics.FromImage(imgOutcome)
        Dim lays As List(Of String) = template.GetLayerList

        ' Layers are painted from the last in the list to the first, so layer 0 ends up on top.
        ' Within a layer, later elements paint over earlier ones.
        For i = lays.Count To 1 Step -1
            Dim layerkey As String = lays(i - 1)

            For Each element In generatorCharacter.GetElements
                Dim res As genResource = element.resource
                Dim files As List(Of genResource.RESOURCE_FILE_DATA) = res.GetFiles
                ' An element's files go back to front, and only those whose template and layer
                ' keys both match are drawn.
                For j = files.Count To 1 Step -1
                    Dim subfile As genResource.RESOURCE_FILE_DATA = files(j - 1)
                    If subfile.TemplateKey = template.GetKey And subfile.LayerKey = layerkey Then
                        Dim img As Image = LoadImage(GetResourceFolder() & subfile.Name)
                        Dim maskkey As String = subfile.MaskKey
                        If element.colors.ContainsKey(maskkey) Then
                            If element.colors(maskkey) IsNot Nothing Then
                                img = AlterBitmapWithGradient(img, element.colors(maskkey))
                            End If

                        End If
                        ' The element's offset for this template shifts the drawing; without one
                        ' the image sits at 0,0.
                        Dim point As New Point(0, 0)
                        If element.offsets.ContainsKey(subfile.TemplateKey) Then
                            point.X = element.offsets(subfile.TemplateKey).X
                            point.Y = element.offsets(subfile.TemplateKey).Y
                        End If
                        ' Source and destination rectangles have the template's size, so the image
                        ' is moved by the offset but never scaled. Whatever lies beyond the
                        ' template size is cropped.
                        gphcs.DrawImage(img, New Rectangle(point.X, point.Y, template.GetWidth, template.GetHeight), New Rectangle(0, 0, template.GetWidth, template.GetHeight), GraphicsUnit.Pixel)
                    End If
                Next
            Next
        Next
        gphcs.Dispose()

        Return imgOutcome
    End Function

    ''' <summary>
    ''' Mask-mode composition. Each element contributes at most one image per layer: its resource
    ''' file, recoloured by its mask file when one exists.
    ''' </summary>
    Public Function GenerateTemplateCharacterImageForMaskedFiles(template As genTemplate) As Image
        Dim imgOutcome As Image = New Bitmap(template.GetWidth, template.GetHeight)
        Dim gphcs As Graphics = Graphics.FromImage(imgOutcome)
        Dim templatekey As String = template.GetKey
        Dim lays As List(Of String) = template.GetLayerList

        For i = lays.Count To 1 Step -1
            Dim layerkey As String = lays(i - 1)

            For Each element In generatorCharacter.GetElements
                Dim res As genResource = element.resource
                Dim mask_img As Image = Nothing
                Dim resource_img As Image = Nothing

                Dim files As List(Of genResource.RESOURCE_FILE_DATA) = res.GetFiles
                ' Files are scanned back to front, and each match overwrites the earlier one. If
                ' several mask or resource files match the same layer, the one at the lowest index
                ' is kept.
                For j = files.Count To 1 Step -1
                    Dim file As genResource.RESOURCE_FILE_DATA = files(j - 1)
                    If file.TemplateKey = templatekey And file.LayerKey = layerkey Then
                        If file.IsMaskFile Then
                            mask_img = LoadImage(GetResourceFolder() & file.Name)
                        Else
                            resource_img = LoadImage(GetResourceFolder() & file.Name)
                        End If
                    End If
                Next

                ' An element with only a mask file for this layer draws nothing.
                If resource_img IsNot Nothing Then
                    Dim img As Image = resource_img
                    If mask_img IsNot Nothing Then
                        img = AlterBitmapWithMask(img, mask_img, element.colors)
                    End If

                    Dim point As New Point(0, 0)
                    If element.offsets.ContainsKey(templatekey) Then
                        point.X = element.offsets(templatekey).X
                        point.Y = element.offsets(templatekey).Y
                    End If
                    gphcs.DrawImage(img, New Rectangle(point.X, point.Y, template.GetWidth, template.GetHeight), New Rectangle(0, 0, template.GetWidth, template.GetHeight), GraphicsUnit.Pixel)
                End If
            Next
        Next

        gphcs.Dispose()


        Return imgOutcome
    End Function

    ''' <summary>
    ''' Chooses the builder by the template's colour mode. Any other mode returns Nothing.
    ''' </summary>
    Public Function GenerateTemplateCharacterImage(tkey As String) As Image
        Dim template As genTemplate = GetTemplate(tkey)

        If template.GetColorMode = genTemplate.COLOR_MODE.Mask Then
            Return GenerateTemplateCharacterImageForMaskedFiles(template)
        ElseIf template.GetColorMode = genTemplate.COLOR_MODE.Files Then
            Return GenerateTemplateCharacterImageForSubFiles(template)
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Visits every template, so each cached layer touched by the element is rebuilt.
    ''' </summary>
    Public Sub RedrawElementAllTemplates(element As genCharacter.CharacterElement, ByRef drawn_layers As Dictionary(Of String, Dictionary(Of String, Image)))
        'Redraws ALL the relevant layers for all templates
        For Each templatekey In GetTemplateList()
            RedrawElementOfTemplate(element, templatekey, drawn_layers)
        Next
    End Sub

    ''' <summary>
    ''' Same as the one-element overload, but layers used by the replaced element are refreshed as
    ''' well.
    ''' </summary>
    Public Sub RedrawElementAllTemplates(element As genCharacter.CharacterElement, oldelement As genCharacter.CharacterElement, ByRef drawn_layers As Dictionary(Of String, Dictionary(Of String, Image)))
        'Compares elements before/after
        'Redraws ALL the relevant layers for all templates
        For Each templatekey In GetTemplateList()
            RedrawElementOfTemplate(element, oldelement, templatekey, drawn_layers)
        Next
    End Sub


    ''' <summary>
    ''' Collects the distinct layer keys of this template that the element's resource has files in,
    ''' then rebuilds only those.
    ''' </summary>
    Public Sub RedrawElementOfTemplate(element As genCharacter.CharacterElement, tkey As String, ByRef drawn_layers As Dictionary(Of String, Dictionary(Of String, Image)))
        Dim template As genTemplate = _templates(tkey)
        Dim layer_to_redraw As New List(Of String)
        For Each subfile In element.resource.GetFiles
            If Not layer_to_redraw.Contains(subfile.LayerKey) And subfile.TemplateKey = tkey Then
                layer_to_redraw.Add(subfile.LayerKey)
            End If
        Next

        RedrawingTemplate(template, layer_to_redraw, drawn_layers)
    End Sub

    ''' <summary>
    ''' Layer keys come from the files of both the new and the old resource, whatever template those
    ''' files belong to. Layers the old resource occupied are redrawn and can be dropped if they are
    ''' now empty.
    ''' </summary>
    Public Sub RedrawElementOfTemplate(element As genCharacter.CharacterElement, oldelement As genCharacter.CharacterElement, tkey As String, ByRef drawn_layers As Dictionary(Of String, Dictionary(Of String, Image)))
        Dim template As genTemplate = _templates(tkey)
        Dim layer_to_redraw As New List(Of String)
        For Each subfile In element.resource.GetFiles
            If Not layer_to_redraw.Contains(subfile.LayerKey) Then
                layer_to_redraw.Add(subfile.LayerKey)
            End If
        Next
        For Each subfile In oldelement.resource.GetFiles
            If Not layer_to_redraw.Contains(subfile.LayerKey) Then
                layer_to_redraw.Add(subfile.LayerKey)
            End If
        Next

        RedrawingTemplate(template, layer_to_redraw, drawn_layers)
    End Sub

    ''' <summary>
    ''' drawn_layers(tkey) must already hold a dictionary for this template, or the lookup throws
    ''' KeyNotFoundException. Entries are replaced in place, added, or removed.
    ''' </summary>
    Private Sub RedrawingTemplate(template As genTemplate, layer_to_redraw As List(Of String), ByRef drawn_layers As Dictionary(Of String, Dictionary(Of String, Image)))
        Dim img As Image = Nothing
        Dim tkey As String = template.GetKey

        ' The generators of the two branches differ; the cache update that follows is the same.
        If template.GetColorMode = genTemplate.COLOR_MODE.Mask Then
            'Masks are separated, redraw all alter layers with redraw = true:
            For Each layerkey In layer_to_redraw
                img = GenerateLayerImagesForMaskfiles(template, layerkey)
                If img IsNot Nothing Then
                    ' A non-Nothing image replaces or adds the cached layer.
                    If drawn_layers(tkey).ContainsKey(layerkey) Then
                        drawn_layers(tkey)(layerkey) = img
                    Else
                        drawn_layers(tkey).Add(layerkey, img)
                    End If
                Else
                    ' Nothing from the generator means the layer has nothing left to show, so any
                    ' stale cached image is dropped.
                    If drawn_layers(tkey).ContainsKey(layerkey) Then
                        drawn_layers(tkey).Remove(layerkey)
                    End If
                End If
            Next
        Else
            For Each layerkey In layer_to_redraw
                img = GenerateLayerImagesForSubfiles(template, layerkey)
                If img IsNot Nothing Then
                    If drawn_layers(tkey).ContainsKey(layerkey) Then
                        drawn_layers(tkey)(layerkey) = img
                    Else
                        drawn_layers(tkey).Add(layerkey, img)
                    End If
                Else
                    ' Same removal rule as in the mask branch.
                    If drawn_layers(tkey).ContainsKey(layerkey) Then
                        drawn_layers(tkey).Remove(layerkey)
                    End If
                End If
            Next
        End If

    End Sub

End Class
