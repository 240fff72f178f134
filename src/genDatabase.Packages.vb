' Reads and writes the program's binary package files through BinaryReader and BinaryWriter: two
' template-and-resource layouts ("RXGE" and "RXGE2"), plus gradient-color packages ("RXGG2"). Both
' importers build an RXGE2 holding templates by key, resources by name, file bytes keyed
' "resourcename|resourcekey|filename", and a list of error messages. Any file whose name resolves
' outside the resource folder is reported in that list and left out. ExportRXGE2 writes fields in
' the order ImportRXGE2 reads them, so a change to one must be made in the other. Every field is
' read positionally, so even skipped values must still be read to keep later reads aligned.
Imports System.IO

Partial Public Class genDatabase

    Private Enum DATABASE_TYPE
        Custom
        MV
        MZ
    End Enum

    ''' <summary>
    ''' Reads the older layout into a fresh RXGE2, inventing resource names and keys because this
    ''' format stores neither in final form.
    ''' </summary>
    Public Function ImportRXGE(path As String) As RXGE2

        Dim data As New RXGE2
        data.templates = New Dictionary(Of String, genTemplate)
        data.resources = New Dictionary(Of String, genResource)
        data.resource_files = New Dictionary(Of String, Byte())
        data.imported_version = "RXGE"
        data.error_list = New List(Of String)

        Using reader As New BinaryReader(New FileStream(path, FileMode.Open, FileAccess.Read))

            ' The header holds two integer/string pairs whose values are read only to move past
            ' them.
            reader.ReadUInt32()
            reader.ReadString()
            reader.ReadUInt32()
            reader.ReadString()

            ' Template records store the name before the key, the reverse of the RXGE2 layout.
            Dim template_count As Integer = reader.ReadInt32()
            For x As Integer = 1 To template_count

                Dim template_name, key As String
                template_name = reader.ReadString()
                key = reader.ReadString()

                Dim screen_x, screen_y, width, height, sheet_nx, sheet_ny As Integer
                screen_x = reader.ReadInt32()
                screen_y = reader.ReadInt32()
                width = reader.ReadInt32()
                height = reader.ReadInt32()
                sheet_nx = reader.ReadInt32()
                sheet_ny = reader.ReadInt32()

                Dim template As New genTemplate(key, template_name, width, height)
                template.SetScreenLocation(screen_x, screen_y)
                template.SetElementsPerSheet(sheet_nx, sheet_ny)

                Dim layer_count As Integer = reader.ReadInt32()
                For y As Integer = 0 To layer_count - 1

                    Dim layer As String
                    layer = reader.ReadString()

                    ' This layout has no layer description or associated part, so both are set to
                    ' empty strings.
                    template.AddLayer(layer, "", "")

                Next

                ' Here 0 means Files and 1 means Mask; any other value leaves the template's color
                ' mode as genTemplate sets it.
                Dim color_mode As Integer = reader.ReadInt32()
                If color_mode = 0 Then
                    template.SetColorMode(genTemplate.COLOR_MODE.Files)
                ElseIf color_mode = 1 Then
                    template.SetColorMode(genTemplate.COLOR_MODE.Mask)
                End If

                ' Dictionary.Add throws on a repeated template key, which aborts the whole import.
                data.templates.Add(key, template)

            Next

            Dim category_count As Integer = reader.ReadInt32()
            ' Despite the counter's name, each pass reads one complete resource: header strings,
            ' mask table, icon block, then file blocks for every template.
            For x As Integer = 1 To category_count

                Dim cat, res_name, key, author, remarks As String
                cat = reader.ReadString()
                Dim has_icon As Boolean = reader.ReadBoolean()
                res_name = reader.ReadString()
                author = reader.ReadString()
                remarks = reader.ReadString()

                ' The category becomes part of the name, so category "Hair" and name "Long" give
                ' "OR_Hair_Long".
                res_name = "OR_" & cat & "_" & res_name

                ' The key is the current tick count in lowercase hex plus the count of the
                ' database's resources and of those read before this one, plus one. For example,
                ' 255 ticks with 3 resources and none read yet gives "ff-4".
                key = DateTime.Now.Ticks.ToString("X").ToLower & "-" & (_resources.Count + data.resources.Count + 1).ToString
                Dim resource As New genResource(res_name, key)
                If has_icon Then resource.AddIcon()
                ' Prefix shared by every resource_files entry for this resource; the icon is
                ' stored under this prefix plus "icon".
                Dim filekey As String = res_name & "|" & key & "|"

                resource.AddCategory(cat)
                resource.SetPart(remarks)
                resource.AddAuthor(author)
                ' This layout stores no tags, so every imported resource gets the single tag
                ' "Untagged".
                resource.AddTag("Untagged")

                'Create list of masks associated with this resource
                Dim masks As New Dictionary(Of Integer, genMaskColor)

                ' Builds a map from layer id to mask color, used later to fill each file's mask
                ' key.
                Dim unique_count As Integer = reader.ReadInt32()
                For y As Integer = 1 To unique_count
                    Dim key_data As Integer = reader.ReadInt32()
                    ' A negative id ends the record after the integer; only ids of 0 or more carry
                    ' a name, a flag and three color bytes.
                    If key_data > -1 Then
                        Dim key_name As String = reader.ReadString()
                        Dim force_white As Boolean = reader.ReadBoolean()
                        Dim r, g, b As Byte
                        r = reader.ReadByte()
                        g = reader.ReadByte()
                        b = reader.ReadByte()
                        Dim m As genMaskColor = generatorDatabase.GetMaskFromColor(Color.FromArgb(r, g, b))
                        ' The first valid mask for an id wins; a color that GetMaskFromColor does
                        ' not match gives no entry.
                        If masks.ContainsKey(key_data) = False And Not m Is Nothing Then
                            masks.Add(key_data, m)
                        End If
                    End If
                Next

                ' An icon block is present whether or not the flag is set, so it is read either
                ' way and stored only when has_icon is true.
                If has_icon Then
                    data.resource_files.Add(filekey & "icon", ReadFileFromStream(reader))
                Else
                    ReadFileFromStream(reader)
                End If

                ' One group of file records follows for each template read earlier, in the same
                ' order; the loop index itself is not used to pick a template.
                For t As Integer = 1 To template_count

                    Dim file_count As Integer = reader.ReadInt32()

                    ' Numbers the picture files of this template group and restarts at zero for
                    ' the next template.
                    Dim count As Integer = 0
                    For i As Integer = 1 To file_count

                        Dim is_mask_file As Boolean = reader.ReadBoolean()
                        Dim layer_id As Integer = reader.ReadInt32()
                        Dim def_name As String = reader.ReadString()
                        Dim def_key As String = reader.ReadString()
                        Dim def_desc As String = reader.ReadString()

                        Dim mask_key As String = ""
                        ' Files on layers without a mapped mask keep an empty mask key.
                        If masks.ContainsKey(layer_id) Then
                            mask_key = masks(layer_id).GetKey()
                        End If

                        ' The description acts as the folder, and the resource key is appended:
                        ' description "hair", name "front", key "ff-4" give "hair\front_ff-4".
                        def_name = def_desc & "\" & def_name & "_" & key
                        ' Even when the name is rejected, the file data below is still read so the
                        ' stream stays aligned; it is just not stored.
                        Dim name_in_folder As Boolean = IsInsideResourceFolder(def_name)
                        If Not name_in_folder Then
                            data.error_list.Add("File [" & def_name & "] is outside of the resource folder.")
                        End If

                        ' Positive layer ids become numbered Subfile pictures,
                        ' "hair\front_ff-4_pic1.png", then "_pic2.png" and so on within the same
                        ' template group.
                        If layer_id > 0 Then
                            count += 1
                            def_name = def_name & "_pic" & count.ToString & ".png"
                            Dim file_data As Byte() = ReadFileFromStream(reader)
                            If name_in_folder Then
                                resource.AddFile(def_name, genResource.RESOURCE_FILE_TYPE.Subfile, def_desc, def_key, mask_key, False)
                                data.resource_files.Add(filekey & def_name, file_data)
                            End If
                        Else
                            ' Layer id 0 or below becomes a MaskFile named with the plain
                            ' "_pic.png" suffix.
                            Dim file_data As Byte() = ReadFileFromStream(reader)
                            If name_in_folder Then
                                resource.AddFile(def_name & "_pic.png", genResource.RESOURCE_FILE_TYPE.MaskFile, def_desc, def_key, mask_key, False)
                                data.resource_files.Add(filekey & def_name & "_pic.png", file_data)
                            End If
                        End If

                        ' A second data block follows only for mask files; its name is built from
                        ' def_name as changed above, so a positive layer gives
                        ' "..._pic1.png_mask.png".
                        If is_mask_file = True Then
                            Dim mask_data As Byte() = ReadFileFromStream(reader)
                            If name_in_folder Then
                                resource.AddFile(def_name & "_mask.png", genResource.RESOURCE_FILE_TYPE.MaskFile, def_desc, def_key, mask_key, True)
                                data.resource_files.Add(filekey & def_name & "_mask.png", mask_data)
                            End If
                        End If

                    Next

                Next

                ' Resources are keyed by the generated "OR_" name; two resources with the same
                ' category and name make Add throw.
                data.resources.Add(res_name, resource)

            Next

        End Using

        Return data

    End Function

    ''' <summary>
    ''' Reads the newer layout, where names, keys, categories, authors, tags and file names are
    ''' stored as-is.
    ''' </summary>
    Public Function ImportRXGE2(path As String) As RXGE2

        Dim data As New RXGE2
        data.templates = New Dictionary(Of String, genTemplate)
        data.resources = New Dictionary(Of String, genResource)
        data.resource_files = New Dictionary(Of String, Byte())
        data.imported_version = "RXGE2"
        data.error_list = New List(Of String)

        Using reader As New BinaryReader(New FileStream(path, FileMode.Open, FileAccess.Read))

            ' The first string is the format tag and the second the writer's version.
            reader.ReadString()
            Dim version As String = reader.ReadString()

            Dim template_count As Integer = reader.ReadInt32()
            For x As Integer = 1 To template_count

                Dim key, template_name As String
                key = reader.ReadString()
                template_name = reader.ReadString()

                Dim screen_x, screen_y, width, height, sheet_nx, sheet_ny As Integer
                screen_x = reader.ReadInt32()
                screen_y = reader.ReadInt32()
                width = reader.ReadInt32()
                height = reader.ReadInt32()
                sheet_nx = reader.ReadInt32()
                sheet_ny = reader.ReadInt32()

                ' Here 1 means Files and 2 means Mask, matching what ExportRXGE2 writes; other
                ' values leave the default mode.
                Dim color_mode As Byte = reader.ReadByte()

                Dim template As New genTemplate(key, template_name, width, height)
                template.SetScreenLocation(screen_x, screen_y)
                template.SetElementsPerSheet(sheet_nx, sheet_ny)
                If color_mode = 1 Then
                    template.SetColorMode(genTemplate.COLOR_MODE.Files)
                ElseIf color_mode = 2 Then
                    template.SetColorMode(genTemplate.COLOR_MODE.Mask)
                End If

                ' Each layer carries its name, description and associated part.
                Dim layer_count As Integer = reader.ReadInt32()
                For y As Integer = 0 To layer_count - 1

                    Dim layer, desc, part As String
                    layer = reader.ReadString()
                    desc = reader.ReadString()
                    part = reader.ReadString()

                    template.AddLayer(layer, desc, part)

                Next

                data.templates.Add(key, template)

            Next

            Dim category_count As Integer = reader.ReadInt32()
            For x As Integer = 1 To category_count

                Dim name, key As String
                name = reader.ReadString()
                key = reader.ReadString()

                ' Unlike ImportRXGE, name and key come straight from the file, so both are kept
                ' exactly as exported.
                Dim resource As New genResource(name, key)
                Dim filekey As String = name & "|" & key & "|"

                Dim has_icon As Boolean = reader.ReadBoolean()
                If has_icon Then resource.AddIcon()

                Dim cat_count As Integer = reader.ReadInt32()
                For y As Integer = 1 To cat_count
                    resource.AddCategory(reader.ReadString)
                Next

                resource.SetPart(reader.ReadString())

                Dim author_count As Integer = reader.ReadInt32()
                For y As Integer = 1 To author_count
                    resource.AddAuthor(reader.ReadString)
                Next

                Dim tag_count As Integer = reader.ReadInt32()
                For y As Integer = 1 To tag_count
                    resource.AddTag(reader.ReadString)
                Next

                ' In this layout the icon block exists only when has_icon is set.
                If has_icon Then
                    data.resource_files.Add(filekey & "icon", ReadFileFromStream(reader))
                End If

                Dim file_count As Integer = reader.ReadInt32()
                For y As Integer = 1 To file_count

                    Dim res_name As String = reader.ReadString()
                    ' Type 1 is a Subfile and is followed by a mask key string; type 0 is a
                    ' MaskFile and is followed by a masked flag; other values read neither.
                    Dim file_type As Byte = reader.ReadByte()
                    Dim def_temkey As String = reader.ReadString()
                    Dim def_layerkey As String = reader.ReadString()
                    Dim mask_key As String = ""
                    Dim is_masked As Boolean = False
                    If file_type = 1 Then
                        mask_key = reader.ReadString()
                    ElseIf file_type = 0 Then
                        is_masked = reader.ReadBoolean()
                    End If

                    ' The data block is read before the folder check so a rejected file still
                    ' leaves the stream at the next record.
                    Dim data_stream As Byte() = ReadFileFromStream(reader)
                    If Not IsInsideResourceFolder(res_name) Then
                        data.error_list.Add("File [" & res_name & "] is outside of the resource folder.")
                    Else
                        ' A type other than 0 or 1 adds nothing to the resource, but its bytes are
                        ' still stored below.
                        If file_type = 1 Then
                            resource.AddFile(res_name, genResource.RESOURCE_FILE_TYPE.Subfile, def_temkey, def_layerkey, mask_key, is_masked)
                        ElseIf file_type = 0 Then
                            resource.AddFile(res_name, genResource.RESOURCE_FILE_TYPE.MaskFile, def_temkey, def_layerkey, mask_key, is_masked)
                        End If

                        ' A repeated file name in one resource makes Add throw; the error is
                        ' recorded instead, though AddFile above has already run for it.
                        Try
                            data.resource_files.Add(filekey & res_name, data_stream)
                        Catch ex As Exception
                            data.error_list.Add("Key [" & filekey & res_name & "] already exists.")
                        End Try
                    End If

                Next

                ' A repeated resource name is not caught here and aborts the import.
                data.resources.Add(name, resource)

            Next

        End Using

        Return data

    End Function

    ''' <summary>
    ''' Writes the chosen templates and resources in the exact field order ImportRXGE2 expects,
    ''' keeping only files whose template is in template_list.
    ''' </summary>
    Public Sub ExportRXGE2(path As String, template_list As List(Of String), resource_list As List(Of String))

        Using w As New BinaryWriter(New FileStream(path, FileMode.Create, FileAccess.Write))

            'Template data
            w.Write("RXGE2")
            ' Follows the "RXGE2" tag; the importer reads this version string back but does not
            ' act on it.
            w.Write(generatorVersion)

            'Write all templates to database
            w.Write(template_list.Count)
            For i As Integer = 0 To template_list.Count - 1

                'Get template data
                Dim template_id As String = template_list(i)
                ' Each entry must be a key that GetTemplate resolves; the template's fields are
                ' then read from the result.
                Dim template As genTemplate = GetTemplate(template_id)

                'Write template details
                w.Write(template.GetKey)
                w.Write(template.GetName)
                w.Write(template.GetX)
                w.Write(template.GetY)
                w.Write(template.GetWidth)
                w.Write(template.GetHeight)
                w.Write(template.GetSheetNx)
                w.Write(template.GetSheetNy)
                ' Byte 1 for Files and 2 for Mask are the codes ImportRXGE2 decodes.
                If template.GetColorMode() = genTemplate.COLOR_MODE.Files Then
                    w.Write(CByte(1))
                ElseIf template.GetColorMode() = genTemplate.COLOR_MODE.Mask Then
                    w.Write(CByte(2))
                End If

                'Write template layers
                Dim layer_list As List(Of String) = template.GetLayerList
                ' Writes the layer count, then name, description and part for each layer, the
                ' three strings ImportRXGE2 reads per layer.
                w.Write(layer_list.Count)
                For Each l As String In layer_list
                    w.Write(l)
                    w.Write(template.GetLayerData(l).GetDescription())
                    w.Write(template.GetLayerData(l).GetAssociatedPart())
                Next

            Next

            'Now we write all the GCS files that we need to
            w.Write(resource_list.Count)
            For i As Integer = 0 To resource_list.Count - 1

                'Get the resource data
                Dim resource As genResource = GetResourceFromKey(resource_list(i))

                'Write its basic details
                w.Write(resource_list(i))
                ' The list entry goes in the name slot and GetTimeKey in the key slot, which
                ' ImportRXGE2 uses as dictionary key and resource key.
                w.Write(resource.GetTimeKey())
                w.Write(resource.HasIcon())

                'Write all of its categories
                Dim cats As List(Of String) = resource.GetCategories()
                ' The reader takes exactly this many strings, so the count must equal the number
                ' of entries the loop writes; the same holds for authors and tags.
                w.Write(resource.GetCategoryCount())
                For Each c As String In cats
                    w.Write(c)
                Next

                'Write its part
                w.Write(resource.GetPart)

                'Write all of its authors
                Dim auths As List(Of String) = resource.GetAuthors()
                w.Write(resource.GetAuthorCount())
                For Each a As String In auths
                    w.Write(a)
                Next

                'Write all of its tags
                Dim tags As List(Of String) = resource.GetTags()
                w.Write(resource.GetTagCount())
                For Each t As String In tags
                    w.Write(t)
                Next

                'Write its icon
                If resource.HasIcon() Then
                    ' The icon is written only when HasIcon is true, matching the conditional read
                    ' in ImportRXGE2.
                    WriteFileToStream(w, resource.GetIconPath())
                End If

                'Write all files that fit within the given template list, omit templates that have been excluded
                Dim files As List(Of genResource.RESOURCE_FILE_DATA) = resource.GetFiles()
                ' This count must equal the files that pass the Contains check below, or the
                ' importer reads a wrong number of records.
                w.Write(resource.GetFileCountWithTemplates(template_list))
                For Each f As genResource.RESOURCE_FILE_DATA In files

                    ' Files tied to excluded templates are skipped entirely, with no placeholder
                    ' record.
                    If template_list.Contains(f.TemplateKey) Then

                        'Write its name
                        w.Write(f.Name)

                        'Write its type
                        If f.FileType = genResource.RESOURCE_FILE_TYPE.Subfile Then
                            ' Subfile is written as 1 and MaskFile as 0, the same codes the
                            ' importer branches on.
                            w.Write(CByte(1))
                        ElseIf f.FileType = genResource.RESOURCE_FILE_TYPE.MaskFile Then
                            w.Write(CByte(0))
                        End If

                        'Write its assigned template
                        w.Write(f.TemplateKey)

                        'Write its assigned layer
                        w.Write(f.LayerKey)

                        'Write its assigned mask if it has one
                        If f.FileType = genResource.RESOURCE_FILE_TYPE.Subfile Then
                            ' Subfiles carry their mask key and mask files their masked flag, the
                            ' extra field the importer reads for each type.
                            w.Write(f.MaskKey)
                        Else
                            w.Write(f.IsMaskFile)
                        End If

                        'Write its data to file
                        WriteFileToStream(w, GetResourceFolder() & f.Name)

                    End If

                Next

            Next

        End Using

    End Sub

    ''' <summary>
    ''' Reports whether the file's first string is the gradient tag, without reading the rest.
    ''' </summary>
    Public Function IsRXGG(path As String) As Boolean

        Dim result As Boolean = False

        Try
            Using reader As New BinaryReader(New FileStream(path, FileMode.Open, FileAccess.Read))
                Dim version As String = reader.ReadString()
                ' Only the exact tag written by ExportRXGG passes; any other first string gives
                ' False.
                If version = "RXGG2" Then
                    result = True
                End If
            End Using
        Catch ex As Exception
            ' A missing, locked or too-short file raises an exception here, so these cases also
            ' give False.
            result = False
        End Try

        Return result

    End Function
    ''' <summary>
    ''' Reads gradient colors into a new list in file order; it does not touch _gradients.
    ''' </summary>
    Public Function ImportRXGG(path As String) As List(Of genGradientColor)

        Dim result As New List(Of genGradientColor)

        Using reader As New BinaryReader(New FileStream(path, FileMode.Open))

            'Version data
            reader.ReadString()
            ' The tag read before this line is not checked here, so callers can use IsRXGG first.
            Dim version As String = reader.ReadString()

            Dim color_count As Integer = reader.ReadInt32()
            For i As Integer = 1 To color_count

                'Get the data of the color
                Dim cat As String = reader.ReadString()
                Dim name As String = reader.ReadString()
                Dim cs As String = reader.ReadString()
                ' Only generated gradients carry a list of entries; the others are built from
                ' name, category and color string alone.
                Dim is_generated As Boolean = reader.ReadBoolean()

                If is_generated Then

                    Dim entry_count As Integer = reader.ReadInt32()
                    Dim entries As New List(Of genGradientColor.GRADIENT_GENERATION_DATA)

                    For x As Integer = 1 To entry_count
                        Dim e As genGradientColor.GRADIENT_GENERATION_DATA
                        ' Each entry is one position byte followed by a 32-bit ARGB value.
                        e.X = reader.ReadByte()
                        ' Color.FromArgb with one integer restores alpha as well as red, green and
                        ' blue, the inverse of ToArgb used in ExportRXGG.
                        e.Color = Color.FromArgb(reader.ReadInt32())
                        entries.Add(e)
                    Next

                    result.Add(New genGradientColor(name, cat, cs, entries))

                Else

                    result.Add(New genGradientColor(name, cat, cs))

                End If

            Next

        End Using

        Return result

    End Function
    ''' <summary>
    ''' Writes every entry of _gradients; FileMode.Create replaces any existing file at the path.
    ''' </summary>
    Public Sub ExportRXGG(path As String)

        Using w As New BinaryWriter(New FileStream(path, FileMode.Create))

            ' IsRXGG checks for this tag as the file's first string.
            w.Write("RXGG2")
            w.Write(generatorVersion)

            w.Write(_gradients.Count)
            For Each c As genGradientColor In _gradients
                w.Write(c.GetName())
                w.Write(c.GetCategory())
                w.Write(c.GetColorString())
                ' The flag is written before the entry list so the reader knows whether an entry
                ' count follows.
                w.Write(c.GetGradientType() = genGradientColor.GRADIENT_TYPE.Generated)
                If c.GetGradientType() = genGradientColor.GRADIENT_TYPE.Generated Then
                    w.Write(c.GetGeneratedData().Count)
                    For Each item As genGradientColor.GRADIENT_GENERATION_DATA In c.GetGeneratedData()
                        w.Write(item.X)
                        w.Write(item.Color.ToArgb())
                    Next
                End If
            Next

        End Using

    End Sub

    ''' <summary>
    ''' Decides whether a stored file name stays under the resource folder once resolved, so ".."
    ''' segments cannot point elsewhere.
    ''' </summary>
    Private Function IsInsideResourceFolder(name As String) As Boolean
        ' Empty names and rooted names such as full paths are rejected before any path work.
        If String.IsNullOrEmpty(name) OrElse Path.IsPathRooted(name) Then Return False
        Try
            Dim folder As String = GetResourceFolder()
            ' An empty resource folder falls back to the current directory.
            Dim base As String = Path.GetFullPath(If(String.IsNullOrEmpty(folder), ".", folder))
            ' The trailing separator stops a sibling sharing the prefix from passing: with base
            ' "/data/res/", "/data/resources/a.png" fails and "/data/res/hair/a.png" passes.
            If Not base.EndsWith(Path.DirectorySeparatorChar.ToString()) Then base &= Path.DirectorySeparatorChar
            Dim full As String = Path.GetFullPath(Path.Combine(base, name))
            ' GetFullPath collapses "..", so "../x.png" resolves outside the base and fails; the
            ' comparison ignores case.
            Return full.StartsWith(base, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            ' Names GetFullPath cannot handle, such as ones with invalid characters, count as
            ' outside.
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Only shows a modal error box explaining the database file is in use by another process; it
    ''' does no logging or retry.
    ''' </summary>
    Public Sub ErrorSavingDatabase()
        MessageBox.Show("Error - One of the database files is currently in use by another process. The changes cannot be saved.",
                        "Database cannot be saved", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

End Class
