''' <summary>
''' genResource keeps one resource's metadata (key, time key, categories, authors, tags, icon flag,
''' part) along with a list of file records, each tied to a template key and a layer key. File names
''' are relative paths built as "template\layer_timekey_suffix.png", so the timekey, template-key
''' and layer-key operations rewrite those names to keep them consistent. RESOURCE_FILE_DATA is a
''' structure, so every in-place edit copies an entry, changes the copy and puts it back at the same
''' index. CloneDeep builds an independent copy by passing freshly copied lists to the private
''' constructor. genTemplate describes a rectangular template area with its size, screen position,
''' sheet element counts and colour mode. It also holds layers in a dictionary and keeps their
''' modification order in a separate key list.
''' </summary>
Public Class genResource
    Private _key As String 'Resource key
    Private _categories As List(Of String) 'Subcategory in which resource belongs. categories are retrieved from the text files, so besides any new additions, no deletion or key modification is tolerated by the program
    Private _authors As List(Of String)
    Private _tags As List(Of String)
    Private _hasIcon As Boolean
    Private _files As List(Of RESOURCE_FILE_DATA)
    Private _ctime As String
    Private _part As String

    ''' <summary>
    ''' Starts with empty lists and no icon, so lists added later never meet a Nothing reference.
    ''' </summary>
    Public Sub New(key As String, timekey As String) 'The timekey is a static code composed of 3 time variables, to keep track of the real creation time even with user cache operations
        _key = key
        _categories = New List(Of String)
        _authors = New List(Of String)
        _tags = New List(Of String)
        _files = New List(Of RESOURCE_FILE_DATA)
        _hasIcon = False
        _ctime = timekey
    End Sub

    Public Sub New(key As String, timekey As String, hasicon As Boolean)
        _key = key
        _ctime = timekey
        _hasIcon = hasicon
        _categories = New List(Of String)
        _authors = New List(Of String)
        _tags = New List(Of String)
        _files = New List(Of RESOURCE_FILE_DATA)
    End Sub

    ''' <summary>
    ''' Rewrites the second "_"-separated segment of every file name. For example,
    ''' "T\body_123_pic2.png" with new key 999 splits into "T\body", "123" and "pic2.png", and
    ''' becomes "T\body_999_pic2.png". Only the stored names change, and no file on disk is renamed
    ''' here.
    ''' </summary>
    Public Sub ChangeTimeKey(new_timekey As String)

        _ctime = new_timekey

        For i = 0 To _files.Count - 1
            Dim dat As RESOURCE_FILE_DATA = _files(i)
            Dim s = Split(dat.Name, "_")
            dat.Name = s(0) & "_" & new_timekey
            For j = 2 To s.Count - 1
                dat.Name &= "_" & s(j)
            Next
            ' The list indexer hands back a copy of the structure, so the edited copy has to
            ' replace the entry at the same index.
            _files.RemoveAt(i)
            _files.Insert(i, dat)
        Next

    End Sub

    ''' <summary>
    ''' Counts segments from the end instead of the start, so underscores inside earlier segments
    ''' survive. For example, "T\my_layer_123_pic.png" splits into four parts; "my" and "layer" are
    ''' kept, the second-to-last part is replaced, and the result is "T\my_layer_999_pic.png".
    ''' </summary>
    Public Sub ChangeTimeKeyRXGE(new_timekey As String)

        _ctime = new_timekey

        For i = 0 To _files.Count - 1
            Dim dat As RESOURCE_FILE_DATA = _files(i)
            Dim s = Split(dat.Name, "_")
            dat.Name = s(0)
            For j = 1 To s.Count - 3
                dat.Name &= "_" & s(j)
            Next
            dat.Name &= "_" & new_timekey & "_" & s(s.Count - 1)
            _files.RemoveAt(i)
            _files.Insert(i, dat)
        Next

    End Sub

    Public Sub AddIcon()
        _hasIcon = True
    End Sub

    Public Sub RemoveIcon()
        _hasIcon = False
    End Sub

    Public Function GetCategoryCount() As Integer
        Return _categories.Count
    End Function

    Public Function GetAuthorCount() As Integer
        Return _authors.Count
    End Function

    Public Function GetTagCount() As Integer
        Return _tags.Count
    End Function

    ''' <summary>
    ''' Returns the internal list itself rather than a copy, so a caller that changes it changes
    ''' this resource. The same holds for GetAuthors, GetTags and GetFiles.
    ''' </summary>
    Public Function GetCategories() As List(Of String)
        Return _categories
    End Function

    Public Function GetAuthors() As List(Of String)
        Return _authors
    End Function

    Public Function GetTags() As List(Of String)
        Return _tags
    End Function

    ''' <summary>
    ''' Returns True if at least one requested tag is on this resource. An empty request list also
    ''' returns True, so an empty tag filter lets every resource through.
    ''' </summary>
    Public Function HasMatchingTag(taglist As List(Of String)) As Boolean
        Dim result As Boolean = False
        For Each s In taglist
            If _tags.Contains(s) Then
                result = True
            End If
        Next
        Return result Or taglist.Count = 0
    End Function

    Public Function GetPart() As String
        Return _part
    End Function

    ''' <summary>
    ''' Collects the distinct template keys across all files, in the order they first appear.
    ''' </summary>
    Public Function GetTemplates() As List(Of String)
        Dim tlist As New List(Of String)
        For Each f In _files
            If Not tlist.Contains(f.TemplateKey) Then
                tlist.Add(f.TemplateKey)
            End If
        Next
        Return tlist
    End Function

    ''' <summary>
    ''' Counts files, not templates: a template with three files adds three to the result.
    ''' </summary>
    Public Function GetFileCountWithTemplates(tlist As List(Of String)) As Integer
        Dim i As Integer = 0
        For Each f In _files
            If tlist.Contains(f.TemplateKey) Then
                i += 1
            End If
        Next
        Return i
    End Function

    Public Function GetFileCount() As Integer
        Return _files.Count
    End Function

    Public Function GetFiles() As List(Of RESOURCE_FILE_DATA)
        Return _files
    End Function

    ''' <summary>
    ''' Collects the distinct layer keys across all files, in first-seen order, whatever template
    ''' each file belongs to.
    ''' </summary>
    Public Function GetLayers() As List(Of String)
        Dim ll As New List(Of String)
        For Each f In _files
            If Not ll.Contains(f.LayerKey) Then
                ll.Add(f.LayerKey)
            End If
        Next
        Return ll
    End Function

    Public Function HasIcon() As Boolean
        Return _hasIcon
    End Function

    Public Function GetKey() As String
        Return _key
    End Function

    Public Function GetTimeKey() As String
        Return _ctime
    End Function

    ''' <summary>
    ''' The icon is named after the time key rather than the resource key. After ChangeTimeKey, this
    ''' path points at a file named by the new key.
    ''' </summary>
    Public Function GetIconPath() As String
        Return GetResourceFolder() & "Icons\" & _ctime & ".png"
    End Function

    ''' <summary>
    ''' Returns Nothing when no icon file exists on disk, whatever _hasIcon says.
    ''' </summary>
    Public Function GetIcon() As Image
        If IO.File.Exists(GetIconPath) Then
            Return LoadImage(GetIconPath)
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Rebuilds the whole list with edited copies instead of editing in place. Because _files is
    ''' replaced, a list obtained earlier from GetFiles no longer reflects this resource.
    ''' </summary>
    Public Sub RemoveMaskFromFiles(mkey As String)

        Dim flist As New List(Of RESOURCE_FILE_DATA)

        For Each fi In _files
            Dim dat As RESOURCE_FILE_DATA = fi
            If dat.MaskKey = mkey Then dat.MaskKey = ""
            flist.Add(dat)
        Next

        _files = flist

    End Sub

    ''' <summary>
    ''' The file name is resolved relative to the resource folder, and Nothing is returned when that
    ''' file is missing.
    ''' </summary>
    Public Function GetImage(file As RESOURCE_FILE_DATA) As Image
        If IO.File.Exists(GetResourceFolder() & file.Name) Then
            Return LoadImage(GetResourceFolder() & file.Name)
        Else
            Return Nothing
        End If
    End Function

    Public Sub AddFile(filename As String, filetype As RESOURCE_FILE_TYPE, tkey As String, lkey As String, maskkey As String, ismask As Boolean)

        Dim file_data As RESOURCE_FILE_DATA
        file_data.Name = filename
        file_data.FileType = filetype
        file_data.TemplateKey = tkey
        file_data.LayerKey = lkey
        file_data.Name = filename
        file_data.MaskKey = maskkey
        file_data.IsMaskFile = ismask

        _files.Add(file_data)

    End Sub

    ''' <summary>
    ''' Creates a Subfile entry named after the next free counter for the template. For example,
    ''' template "T", layer "hair", time key "abc" and counter 3 give "T\hair_abc_pic3.png". The
    ''' counter is computed before this entry is added.
    ''' </summary>
    Public Sub AddFile(tkey As String, lkey As String, maskkey As String)

        Dim newfilename As String = tkey & "\" & lkey & "_" & _ctime & "_pic" & GetNextSubFileNewCounter(tkey).ToString & ".png"

        Dim file_data As RESOURCE_FILE_DATA
        file_data.TemplateKey = tkey
        file_data.LayerKey = lkey
        file_data.Name = newfilename
        file_data.MaskKey = maskkey
        file_data.FileType = RESOURCE_FILE_TYPE.Subfile
        file_data.IsMaskFile = False

        _files.Add(file_data)

    End Sub

    ''' <summary>
    ''' Same as the overload above, but the caller supplies the name, so no counter is consumed and
    ''' the name is not checked.
    ''' </summary>
    Public Sub AddFile(tkey As String, lkey As String, maskkey As String, filename As String)

        Dim file_data As RESOURCE_FILE_DATA
        file_data.TemplateKey = tkey
        file_data.LayerKey = lkey
        file_data.Name = filename
        file_data.MaskKey = maskkey
        file_data.FileType = RESOURCE_FILE_TYPE.Subfile
        file_data.IsMaskFile = False

        _files.Add(file_data)

    End Sub

    ''' <summary>
    ''' Both the mask image and its picture are recorded with FileType MaskFile. IsMaskFile tells
    ''' which of the two images is the mask, and the name ends in "_mask.png" or "_pic.png" to
    ''' match. These names carry no counter, so adding a second one for the same template and layer
    ''' gives a duplicate name.
    ''' </summary>
    Public Sub AddFile(tkey As String, lkey As String, ismaskfile As Boolean)

        Dim newfilename As String = tkey & "\" & lkey & "_" & _ctime
        If ismaskfile Then
            newfilename &= "_mask.png"
        Else
            newfilename &= "_pic.png"
        End If

        Dim file_data As RESOURCE_FILE_DATA
        file_data.TemplateKey = tkey
        file_data.LayerKey = lkey
        file_data.Name = newfilename
        file_data.MaskKey = ""
        file_data.FileType = RESOURCE_FILE_TYPE.MaskFile
        file_data.IsMaskFile = ismaskfile

        _files.Add(file_data)

    End Sub

    Public Sub AddFile(file As RESOURCE_FILE_DATA)

        _files.Add(file)

    End Sub

    ''' <summary>
    ''' Deletes the file on disk first, then drops the first list entry whose fields all equal the
    ''' given record, using the structure's value equality.
    ''' </summary>
    Public Sub RemoveFile(file As RESOURCE_FILE_DATA)

        SafeDelete(GetResourceFolder() & file.Name)
        _files.Remove(file)

    End Sub

    ''' <summary>
    ''' Expects at least one file; on an empty list the index -1 throws. It relies on AddFile always
    ''' appending to the end.
    ''' </summary>
    Public Function GetLatestAddedFileName() As String

        Return _files(_files.Count - 1).Name

    End Function

    Private Function GetNextSubFileNewCounter(tkey As String) As Integer

        ' Counts every file of the template, including mask-type entries, then skips any number
        ' that a file of the template still uses, since a removed file lowers the count.
        GetNextSubFileNewCounter = 1
        For Each fi In _files
            If fi.TemplateKey = tkey Then
                GetNextSubFileNewCounter += 1
            End If
        Next
        Do While _files.Exists(Function(fi) fi.TemplateKey = tkey And fi.Name.EndsWith("_pic" & GetNextSubFileNewCounter.ToString & ".png"))
            GetNextSubFileNewCounter += 1
        Loop

    End Function

    ''' <summary>
    ''' Gathers the distinct, sorted mask keys the resource uses. A Subfile adds its non-empty
    ''' MaskKey directly. A mask image adds the key of each of its colours that the database maps to
    ''' a mask; colours with no mapped mask are skipped. This reads image files, so its cost grows
    ''' with the number of mask images.
    ''' </summary>
    Public Function GetMasksList() As List(Of String)

        Dim ll As New List(Of String)
        For i = 1 To _files.Count
            Dim fi As RESOURCE_FILE_DATA = _files(i - 1)
            If fi.FileType = RESOURCE_FILE_TYPE.Subfile Then
                If Not ll.Contains(fi.MaskKey) And Not fi.MaskKey = "" Then
                    ll.Add(fi.MaskKey)
                End If
            ElseIf fi.FileType = RESOURCE_FILE_TYPE.MaskFile Then
                If fi.IsMaskFile Then
                    For Each coli In GetColorsFromImage(GetImage(fi))
                        Dim m As genMaskColor = generatorDatabase.GetMaskFromColor(coli)
                        If Not m Is Nothing Then
                            If Not ll.Contains(m.GetKey) Then
                                ll.Add(m.GetKey)
                            End If
                        End If
                    Next
                End If
            End If
        Next
        ll.Sort()

        Return ll

    End Function

    ''' <summary>
    ''' Adding a duplicate is ignored, so each tag, author or category appears at most once.
    ''' </summary>
    Public Sub AddTag(tag As String)
        If Not _tags.Contains(tag) Then
            _tags.Add(tag)
        End If
    End Sub

    Public Sub AddAuthor(author As String)
        If Not _authors.Contains(author) Then
            _authors.Add(author)
        End If
    End Sub

    Public Sub AddCategory(category As String)
        If Not _categories.Contains(category) Then
            _categories.Add(category)
        End If
    End Sub

    Public Sub RemoveCategory(category As String)
        If _categories.Contains(category) Then
            _categories.Remove(category)
        End If
    End Sub

    ''' <summary>
    ''' Copies the entries into a new list, so later changes to the caller's list do not reach this
    ''' resource. Unlike AddCategory, it keeps any duplicates that were passed in.
    ''' </summary>
    Public Sub SetCategories(categories As List(Of String))
        _categories = New List(Of String)
        For Each c In categories
            _categories.Add(c)
        Next
    End Sub

    Public Sub SetPart(part As String)
        _part = part
    End Sub

    ''' <summary>
    ''' Moves every file of the old template to the new key and rewrites each "oldkey\" occurrence
    ''' in its name to "newkey\". Files on disk are not moved here.
    ''' </summary>
    Public Sub ChangeTemplateKey(oldkey As String, newkey As String)

        For i = 0 To _files.Count - 1
            If _files(i).TemplateKey = oldkey Then
                Dim d As RESOURCE_FILE_DATA = _files(i)
                d.TemplateKey = newkey
                d.Name = Replace(d.Name, oldkey & "\", newkey & "\")
                _files.RemoveAt(i)
                _files.Insert(i, d)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Changes only the layer key; the stored file name keeps the old layer key in its text.
    ''' </summary>
    Public Sub ModifyTemplateLayer(tkey As String, old_lkey As String, new_lkey As String)

        For i = 0 To _files.Count - 1
            If _files(i).TemplateKey = tkey And _files(i).LayerKey = old_lkey Then
                Dim d As RESOURCE_FILE_DATA = _files(i)
                d.LayerKey = new_lkey
                _files.RemoveAt(i)
                _files.Insert(i, d)
            End If
        Next

    End Sub

    Private Function Cloned_key() As String

        Return _key

    End Function

    Private Function Cloned_categories() As List(Of String)

        Dim result As New List(Of String)

        For Each c In _categories
            result.Add(c)
        Next

        Return result

    End Function

    Private Function Cloned_authors() As List(Of String)

        Dim result As New List(Of String)

        For Each a In _authors
            result.Add(a)
        Next

        Return result

    End Function

    Private Function Cloned_tags() As List(Of String)

        Dim result As New List(Of String)

        For Each t In _tags
            result.Add(t)
        Next

        Return result

    End Function

    Private Function Cloned_hasIcon() As Boolean

        Return _hasIcon

    End Function

    Private Function Cloned_ctime() As String

        Return _ctime

    End Function

    Private Function Cloned_part() As String

        Return _part

    End Function

    ''' <summary>
    ''' Copies each field into a new structure so the clone's list shares no entries with this one.
    ''' The strings themselves are immutable, so sharing them is harmless.
    ''' </summary>
    Private Function Cloned_files() As List(Of RESOURCE_FILE_DATA)

        Dim result As New List(Of RESOURCE_FILE_DATA)

        For Each file In _files
            Dim newfile As RESOURCE_FILE_DATA
            newfile.TemplateKey = file.TemplateKey
            newfile.LayerKey = file.LayerKey
            newfile.Name = file.Name
            newfile.MaskKey = file.MaskKey
            newfile.FileType = file.FileType
            newfile.IsMaskFile = file.IsMaskFile
            result.Add(newfile)
        Next

        Return result

    End Function

    ''' <summary>
    ''' Stores the given lists as they are, without copying, so CloneDeep depends on the Cloned_
    ''' helpers for independence.
    ''' </summary>
    Private Sub New(key As String, categories As List(Of String), authors As List(Of String), tags As List(Of String), hasIcon As Boolean, files As List(Of RESOURCE_FILE_DATA), ctime As String, part As String)

        _key = key
        _categories = categories
        _authors = authors
        _tags = tags
        _hasIcon = hasIcon
        _files = files
        _ctime = ctime
        _part = part

    End Sub

    Public Function CloneDeep() As genResource

        Return New genResource(Cloned_key(), Cloned_categories(), Cloned_authors(), Cloned_tags(), Cloned_hasIcon(), Cloned_files(), Cloned_ctime(), Cloned_part())

    End Function

    Public Structure RESOURCE_FILE_DATA
        Public TemplateKey As String
        Public LayerKey As String
        Public Name As String 'Stores the relative path within sub directory Files\ of the master directory of the original pic (sheet)
        Public MaskKey As String
        Public FileType As RESOURCE_FILE_TYPE 'Stores whether the file is the mask or an actual coloring/pattern file
        ''' <summary>
        ''' Set for the mask image of a MaskFile pair; GetMasksList only scans images where this is
        ''' True.
        ''' </summary>
        Public IsMaskFile As Boolean
    End Structure
    Public Enum RESOURCE_FILE_TYPE
        MaskFile 'Contains mask for templates
        Subfile 'Contains actual template provisions for a layer. Has to be linked to a mask
    End Enum

End Class

Public Class genTemplate
    Private _name As String
    ''' <summary>
    ''' Also used as the template's folder name under the resource folder and as the path prefix in
    ''' resource file names.
    ''' </summary>
    Private _key As String 'Any alphanumerics
    Private _width As Integer
    Private _height As Integer
    Private _screenX As Integer
    Private _screenY As Integer
    Private _numExportElemX As Integer 'Used for selecting sheets in RPG Maker - Used when resource n/a
    Private _numExportElemY As Integer 'Used for selecting sheets in RPG Maker
    ''' <summary>
    ''' Maps layer key to layer data, and AddLayer keeps it in step with _layerOrder. Every key in
    ''' _layerOrder has an entry here, and the comparison methods depend on that.
    ''' </summary>
    Private _layers As Dictionary(Of String, genLayer)
    Private _layerOrder As List(Of String) 'This is mostly just a list of layer keys, but the order matters: Please note that this is the modification order, unlike the export order which is dictated by where in the order of layers the "files" keyword appears in the mask file.
    Private _coloring As COLOR_MODE
    Private _locked As Boolean

    Public Sub New(key As String, name As String, width As Integer, height As Integer)
        _key = key
        _name = name
        _width = width
        _height = height
        _screenX = 0
        _screenY = 0
        _numExportElemX = 1
        _numExportElemY = 1
        _layers = New Dictionary(Of String, genLayer)
        _layerOrder = New List(Of String)
        _coloring = COLOR_MODE.Files
        _locked = False
    End Sub

    Public Sub SetName(name As String)
        _name = name
    End Sub

    Public Sub SetKey(key As String)
        _key = key
    End Sub

    Public Sub SetScreenLocation(x As Integer, y As Integer)
        _screenX = x
        _screenY = y
    End Sub

    Public Sub SetElementsPerSheet(numX As Integer, numY As Integer)
        _numExportElemX = numX
        _numExportElemY = numY
    End Sub

    Public Sub SetElementsPerSheet(num As Point)
        _numExportElemX = num.X
        _numExportElemY = num.Y
    End Sub

    Public Sub SetColorMode(colorMode As COLOR_MODE)
        _coloring = colorMode
    End Sub

    Public Sub Lock()
        _locked = True
    End Sub

    Public Sub Unlock()
        _locked = False
    End Sub

    ''' <summary>
    ''' Compares every scalar setting and the layer key order, but not the contents of the layers.
    ''' Checking the counts first keeps the indexed loop within range.
    ''' </summary>
    Public Function IsSameAs(template As genTemplate) As Boolean
        'Checks whether both templates are actually the same originals (pointing at the same address of the memory), or baseline imports from serialization
        Dim result As Boolean = True
        result = result And _name = template.GetName
        result = result And _key = template.GetKey
        result = result And _width = template.GetWidth
        result = result And _height = template.GetHeight
        result = result And _screenX = template.GetX
        result = result And _screenY = template.GetY
        result = result And _numExportElemX = template.GetSheetNx
        result = result And _numExportElemY = template.GetSheetNy
        result = result And _coloring = template.GetColorMode
        result = result And _layerOrder.Count = template.GetLayerList.Count
        If result Then
            Dim olist As List(Of String) = template.GetLayerList
            For i = 0 To olist.Count - 1
                result = result And _layerOrder(i) = olist(i)
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Unlike IsSameAs, it ignores name, screen position and sheet counts, but also compares each
    ''' layer's associated part. Both templates must have data for their listed keys, or the
    ''' dictionary lookup throws.
    ''' </summary>
    Public Function IsSameConfigurationAs(template As genTemplate) As Boolean
        'Checks whether both templates have the same configuration, considering stored data: width, height, mask/file color mode and layer list order. RPGMaker MV concerns
        Dim result As Boolean = True
        result = result And _key = template.GetKey
        result = result And _width = template.GetWidth
        result = result And _height = template.GetHeight
        result = result And _coloring = template.GetColorMode
        result = result And _layerOrder.Count = template.GetLayerList.Count
        If result Then
            Dim olist As List(Of String) = template.GetLayerList
            For i = 0 To olist.Count - 1
                result = result And _layerOrder(i) = olist(i)
                result = result And _layers(_layerOrder(i)).GetAssociatedPart = template.GetLayerData(olist(i)).GetAssociatedPart
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' Only the number of layers is compared, so templates whose layers have different keys or a
    ''' different order can still match.
    ''' </summary>
    Public Function IsSameRXGEConfigurationAs(template As genTemplate) As Boolean
        'Checks whether both templates have the same configuration, considering stored data: width, height, mask/file color mode and layer count. RPGMaker XG concerns
        Dim result As Boolean = True
        result = result And _key = template.GetKey
        result = result And _width = template.GetWidth
        result = result And _height = template.GetHeight
        result = result And _coloring = template.GetColorMode
        result = result And _layerOrder.Count = template.GetLayerList.Count
        Return result
    End Function

    ''' <summary>
    ''' A duplicate key throws instead of overwriting. The associated part is stored only when it is
    ''' non-empty and the database knows it; otherwise the layer is added without one. The key goes
    ''' to the end of the modification order.
    ''' </summary>
    Public Sub AddLayer(key As String, description As String, Optional associatedPart As String = "")
        If Not _layers.ContainsKey(key) Then
            _layers.Add(key, New genLayer(key, description))
            If Not associatedPart = "" And generatorDatabase.PartExists(associatedPart) Then
                _layers(key).SetAssociatedPart(associatedPart)
            End If
            _layerOrder.Add(key)
        Else
            Throw New Exception("SEVERE - genTemplate.CreateLayer: Layer " & key & " already exists in template " & _key & "!")
        End If
    End Sub

    ''' <summary>
    ''' An unknown layer key is silently ignored. Unlike AddLayer, the part is not checked against
    ''' the database.
    ''' </summary>
    Public Sub SetLayerAssociatedPart(lkey As String, associatedPart As String)
        If _layers.ContainsKey(lkey) Then
            _layers(lkey).SetAssociatedPart(associatedPart)
        End If
    End Sub

    Public Function GetLayers() As Dictionary(Of String, genLayer)
        Return _layers
    End Function

    Public Function GetLCaseLayerList() As List(Of String)
        Dim result As New List(Of String)
        For Each l In _layerOrder
            result.Add(LCase(l))
        Next
        Return result
    End Function

    ''' <summary>
    ''' Maps a lower-case layer name back to its stored spelling. If nothing matches, the input is
    ''' returned unchanged, and if several layers differ only by case, the last one in order wins.
    ''' </summary>
    Public Function GetLayerRealNameFromLCase(lcase_layer As String) As String
        GetLayerRealNameFromLCase = lcase_layer
        For Each l In _layerOrder
            If LCase(l) = lcase_layer Then GetLayerRealNameFromLCase = l
        Next
    End Function

    Public Function GetLayerList() As List(Of String)
        Return _layerOrder
    End Function

    ''' <summary>
    ''' Throws KeyNotFoundException for an unknown key; GetLayers can be checked first.
    ''' </summary>
    Public Function GetLayerData(layer_key As String) As genLayer
        Return _layers(layer_key)
    End Function

    Public Function GetResourcePath() As String
        Return GetResourceFolder() & _key & "\"
    End Function

    ''' <summary>
    ''' Scales position and size, then rounds each value down with Int. For example, x = 15 at zoom
    ''' 0.5 gives 7, and width 33 at zoom 1.5 gives 49.
    ''' </summary>
    Public Function GetRectangle(Optional zoom_factor As Double = 1) As Rectangle
        GetRectangle.X = CInt(Int(_screenX * zoom_factor))
        GetRectangle.Y = CInt(Int(_screenY * zoom_factor))
        GetRectangle.Width = CInt(Int(_width * zoom_factor))
        GetRectangle.Height = CInt(Int(_height * zoom_factor))
    End Function

    Public Sub SetDimensions(rect As Rectangle)
        _screenX = rect.X
        _screenY = rect.Y
        _width = rect.Width
        _height = rect.Height
    End Sub

    ''' <summary>
    ''' For example: "[k] Name (0,0,32,48) - 1×1 - Files".
    ''' </summary>
    Public Function GetLogName() As String
        Return "[" & _key & "] " & _name & " (" & _screenX.ToString & "," & _screenY.ToString & "," & _width.ToString & "," & _height.ToString & ") - " & _numExportElemX.ToString & "×" & _numExportElemY.ToString & " - " & _coloring.ToString
    End Function

    Public Function GetFullName() As String
        Return "[" & _key & "] " & _name
    End Function

    Public Function GetName() As String
        Return _name
    End Function

    Public Function GetKey() As String
        Return _key
    End Function

    Public Function GetColorMode() As COLOR_MODE
        Return _coloring
    End Function

    Public Function GetSheetNx() As Integer
        Return _numExportElemX
    End Function

    Public Function GetSheetNy() As Integer
        Return _numExportElemY
    End Function

    Public Function GetX() As Integer
        Return _screenX
    End Function

    Public Function GetY() As Integer
        Return _screenY
    End Function

    Public Function GetWidth() As Integer
        Return _width
    End Function

    Public Function GetHeight() As Integer
        Return _height
    End Function

    ''' <summary>
    ''' The comparisons are strict, so points on the border count as outside. With X = 10 and Width
    ''' = 20, x = 10 and x = 30 give False while x = 29 gives True.
    ''' </summary>
    Public Function AreCoordinatesInTemplate(x As Integer, y As Integer, zoom_factor As Double) As Boolean

        Dim r As Rectangle = GetRectangle(zoom_factor)
        Return x > r.X And x < r.X + r.Width And y > r.Y And y < r.Y + r.Height

    End Function

    ''' <summary>
    ''' New templates start in Files mode.
    ''' </summary>
    Public Enum COLOR_MODE
        Files = 1
        Mask = 2
    End Enum
End Class
