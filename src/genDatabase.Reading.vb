' Loads the application's database from line-oriented text files into this class's collections,
' and imports data from two other sources. ReadDatabase calls one reader per file in a fixed
' order. Each reader replaces its collection before filling it, so running it again discards what
' was loaded earlier. Every reader depends on count lines that say how many lines follow, so the
' file layout must match these reads line for line. Importv010 rebuilds templates, categories,
' parts, randomizer rules, mask colors and resources from one older text file, copies the images
' it names, and then saves the database. ImportDatabase unpacks a binary package into the .dat
' files, and IsRXGD2 tests a file's leading marker string.
Partial Public Class genDatabase

    ''' <summary>
    ''' Parses the text file at path in a fixed section order: templates, categories, part rules,
    ''' mask colors, resources. Each section starts with a count. The images the file refers to are
    ''' expected as PNG files in the same folder. No image is copied until every section has been
    ''' parsed. pbar only has its properties set here and is then passed on to ParallelFileCopy.
    ''' </summary>
    Public Sub Importv010(ByVal path As String, ByRef pbar As ProgressBar)
        Dim copylist As New List(Of FILE_COPY_DATA)
        ' Only these five .dat files are deleted first. resources.dat is not deleted here; it is
        ' written again at the end.
        Call SafeDelete(_dbPath & "category.dat")
        Call SafeDelete(_dbPath & "template.dat")
        Call SafeDelete(_dbPath & "gradient.dat")
        Call SafeDelete(_dbPath & "maskcolors.dat")
        Call SafeDelete(_dbPath & "randomizer.dat")

        'Get gradients first
        Dim dirpath As String = IO.Path.GetDirectoryName(path)
        ' GetDirectoryName returns the folder without a trailing separator, so one is added and
        ' file names can be appended directly. For example, "D:\export" becomes "D:\export\".
        If Right(dirpath, 1) <> "\" Then dirpath &= "\"
        Dim gradientfile As String = dirpath & "gradients.png"
        ' The gradients come from gradients.png next to the import file, and every one is placed
        ' in the "Other" category.
        Dim TempGradients As List(Of genGradientColor) = ImportGradientFile(gradientfile)
        Call AddGradientCategory("Other")
        For Each grad As genGradientColor In TempGradients
            grad.SetCategory("Other")
            ' A gradient is skipped when one with the same category and color string is already
            ' present, so repeated entries are added only once.
            If GradientsContain(grad.GetCategory, grad.GetColorString) = False Then _gradients.Add(grad)
        Next

        Dim i As Integer
        Dim j As Integer
        Dim sw As IO.StreamWriter

        Using sr As New IO.StreamReader(path)
            ' The first line of the import file is a header and is read without being used.
            sr.ReadLine()

            'Templates
            _templates = New Dictionary(Of String, genTemplate)
            ' Val returns 0 for text that is not a number, so an unreadable count line makes the
            ' loop run zero times instead of throwing.
            Dim tempCount As Integer = Val(sr.ReadLine)
            For i = 1 To tempCount
                Dim _Tname As String = sr.ReadLine
                Dim _Tkey As String = sr.ReadLine        'It also was called category in previous versions
                Dim _TX As Integer = Val(sr.ReadLine)
                Dim _TY As Integer = Val(sr.ReadLine)
                Dim _pW As Integer = Val(sr.ReadLine)
                Dim _pH As Integer = Val(sr.ReadLine)
                Dim _eX As Integer = Val(sr.ReadLine)
                Dim _eY As Integer = Val(sr.ReadLine)

                ' The constructor already receives the key and name, and both are set again just
                ' below.
                Dim tempObj As New genTemplate(_Tkey, _Tname, _pW, _pH)
                tempObj.SetScreenLocation(_TX, _TY)
                tempObj.SetName(_Tname)
                tempObj.SetKey(_Tkey)
                tempObj.SetElementsPerSheet(_eX, _eY)

                Dim layerCount As Integer = Val(sr.ReadLine)
                Dim layers As New List(Of String)
                For j = 1 To layerCount
                    layers.Add(sr.ReadLine)
                Next

                ' Layers are added in the reverse of their file order: if the file lists A, B, C,
                ' AddLayer receives C, B, A. Each layer's name also serves as its description. The
                ' associated part stays empty until the tempRandom pass after the randomizer
                ' section.
                For j = layerCount - 1 To 0 Step -1
                    tempObj.AddLayer(layers(j), layers(j), "")
                Next


                ' 0 selects Files and 1 selects Mask. Any other number leaves the color mode the
                ' constructor set.
                Dim _mode As Integer = Val(sr.ReadLine)
                If _mode = 0 Then
                    tempObj.SetColorMode(genTemplate.COLOR_MODE.Files)
                ElseIf _mode = 1 Then
                    tempObj.SetColorMode(genTemplate.COLOR_MODE.Mask)
                End If
                ' Dictionary.Add throws ArgumentException when a template key appears twice.
                _templates.Add(_Tkey, tempObj)

                ' Each template gets a folder named by its key under the resource folder.
                ' GetResourcePathChecked throws if that key resolves outside the folder.
                Dim templateFolder As String = GetResourcePathChecked(_Tkey)
                If IO.Directory.Exists(templateFolder) = False Then Call IO.Directory.CreateDirectory(templateFolder)
            Next

            'Categories
            _categories = New Dictionary(Of String, genCategory)
            Dim categoryCount As Integer = Val(sr.ReadLine)
            For i = 1 To categoryCount

                ' Each category is written as its name line, a part count, and that many part
                ' lines.
                Dim catObj As New genCategory(sr.ReadLine())
                Dim partCount As Integer = Val(sr.ReadLine)
                For j = 1 To partCount
                    catObj.AddPart(sr.ReadLine())
                Next
                _categories.Add(catObj.GetName(), catObj)
            Next

            'Randomizer
            Dim tempRandom As New Dictionary(Of String, String)
            ' Each rule consists of a part name, one line that is skipped, a category count and
            ' that many category names. ClearParts empties the part list so that AddPart rebuilds
            ' it in rule order.
            Dim partRules As Integer = Val(sr.ReadLine)
            _randomRules = New genRandomizer()
            ClearParts()

            For i = 1 To partRules
                Dim partName As String = sr.ReadLine
                AddPart(partName)
                sr.ReadLine()

                For Each categoty As genCategory In _categories.Values
                    ' The zero-based rule index is passed as text, for example "0" for the first
                    ' rule, together with the part name to ReplacePart on every category.
                    categoty.ReplacePart((i - 1).ToString, partName)
                Next

                Dim categoryCount2 As Integer = Val(sr.ReadLine)
                For j = 1 To categoryCount2
                    Dim catname As String = sr.ReadLine
                    ' When several parts list the same category name, only the first one is kept.
                    If tempRandom.ContainsKey(catname) = False Then _
                        tempRandom.Add(catname, partName)
                Next

                ' Every imported part gets the rule value 100.
                _randomRules.SetPartRule(partName, 100)
            Next

            ' This runs after all rules are read. It links each template layer whose name exactly
            ' equals a category name from the randomizer section to the part that listed it first.
            For Each template As genTemplate In _templates.Values
                For Each layer As String In template.GetLayerList
                    If tempRandom.ContainsKey(layer) Then template.SetLayerAssociatedPart(layer, tempRandom(layer))
                Next
            Next

            'Mask colors
            _maskcolors = New Dictionary(Of String, genMaskColor)
            Dim maskCount As Integer = Val(sr.ReadLine)
            For i = 1 To maskCount
                ' Mask keys come from position in the file: the third mask becomes "OXG_Mask_3".
                ' Resource files refer to masks by zero-based index, and _TMask + 1 later turns
                ' index 2 into the same key.
                Dim key As String = "OXG_Mask_" & i.ToString
                Dim name As String = sr.ReadLine
                Dim R As Integer = Val(sr.ReadLine)
                Dim G As Integer = Val(sr.ReadLine)
                Dim B As Integer = Val(sr.ReadLine)
                Dim multi As Integer = Val(sr.ReadLine)

                ' Only the value 1 marks a multi mask; 0 or any other number gives a single mask.
                Dim isMulti As Boolean = If(multi = 1, True, False)
                Dim cat As New List(Of String)
                cat.Add("Other")

                Dim maskColor As New genMaskColor(key, name, R, G, B, isMulti, cat)
                _maskcolors.Add(key, maskColor)
            Next

            _resources = New Dictionary(Of String, genResource)
            ' resourceCopyData is filled with a source and a destination before each copylist.Add.
            Dim resourceCopyData As FILE_COPY_DATA = Nothing
            Dim resourceCount As Integer = Val(sr.ReadLine)
            For kcounter As Integer = 1 To resourceCount
                Dim file As String = sr.ReadLine
                Dim author As String = sr.ReadLine
                Dim category As String = sr.ReadLine
                ' The key joins category and file name; for example, category "Hair" and file
                ' "long" give "Hair_long". A repeated pair makes the final _resources.Add throw.
                Dim key As String = category & "_" & file
                ' The ID is the current tick count in lower-case hexadecimal plus the 1-based
                ' position. The position suffix keeps two IDs apart even when both are made within
                ' the same tick.
                Dim resourceID As String = DateTime.Now.Ticks.ToString("X").ToLower & "-" & (_resources.Count + 1).ToString
                Dim part As String = sr.ReadLine
                ' CBool accepts "True"/"False" or numeric text. Any other text throws
                ' InvalidCastException.
                Dim hasIcon As Boolean = CBool(sr.ReadLine)

                Dim resObj As New genResource(key, resourceID, hasIcon)
                resObj.AddCategory(category)
                resObj.SetPart(part)
                resObj.AddAuthor(author)
                resObj.AddTag("Old Version Import")

                ' These compatibility values still have to be read so that the lines after them
                ' are read at the right position.
                Dim compatCount As Integer = Val(sr.ReadLine)
                Dim compatList As New List(Of Integer)
                For i = 1 To compatCount
                    compatList.Add(Val(sr.ReadLine))
                Next

                If hasIcon Then
                    ' The icon source is named category_file_icon.png in the import folder and is
                    ' copied to the resource's icon path.
                    resourceCopyData.source = dirpath & category & "_" & file & "_icon.png"
                    resourceCopyData.destination = resObj.GetIconPath
                    copylist.Add(resourceCopyData)
                End If


                ' One layer-file block is read per imported template, so the file must hold
                ' exactly _templates.Count blocks for each resource.
                For kcounter2 As Integer = 1 To _templates.Count
                    Dim layerFileCount As Integer = Val(sr.ReadLine)
                    Dim layercounter As Integer = 0
                    For i = 1 To layerFileCount
                        Dim _TType As String = sr.ReadLine
                        Dim _TKey As String = sr.ReadLine
                        Dim _TName As String = sr.ReadLine
                        Dim _TColor As Boolean = If(Val(sr.ReadLine) = 0, False, True)
                        Dim _TMask As Integer = Val(sr.ReadLine)
                        ' layercounter numbers the files inside one template block from 1 and
                        ' starts again for the next block.
                        layercounter += 1

                        ' For template key "Shirt", layer "Front" and ID "abc-1", the path is
                        ' "Shirt\Front_abc-1". In Files mode the second file becomes
                        ' "Shirt\Front_abc-1_pic2.png". _TKey must be an imported template key, or
                        ' the dictionary lookup throws KeyNotFoundException.
                        Dim resourceFilePath As String = _TKey & "\" & _TName & "_" & resourceID
                        If _templates(_TKey).GetColorMode = genTemplate.COLOR_MODE.Files Then

                            resourceFilePath &= "_pic" & layercounter.ToString & ".png"
                            ' A mask value of -1 means no mask. Values from 0 upward map to keys
                            ' from OXG_Mask_1 upward.
                            If _TMask > -1 Then
                                resObj.AddFile(resourceFilePath, genResource.RESOURCE_FILE_TYPE.Subfile, _TKey, _TName, "OXG_Mask_" & (_TMask + 1).ToString, False)
                            Else
                                resObj.AddFile(resourceFilePath, genResource.RESOURCE_FILE_TYPE.Subfile, _TKey, _TName, "", False)
                            End If
                            ' The source image is named category_file_TType.png and is copied into
                            ' the resource folder.
                            resourceCopyData.source = dirpath & category & "_" & file & "_" & _TType & ".png"
                            resourceCopyData.destination = GetResourcePathChecked(resourceFilePath)
                            copylist.Add(resourceCopyData)
                        ElseIf _templates(_TKey).GetColorMode = genTemplate.COLOR_MODE.Mask Then
                            ' Mask mode records two MaskFile entries for one layer. The picture
                            ' comes from TType.png with the mask flag False, and the mask comes
                            ' from TType_c.png with the flag True.
                            resObj.AddFile(resourceFilePath & "_pic.png", genResource.RESOURCE_FILE_TYPE.MaskFile, _TKey, _TName, "", False)
                            resourceCopyData.source = dirpath & category & "_" & file & "_" & _TType & ".png"
                            resourceCopyData.destination = GetResourcePathChecked(resourceFilePath & "_pic.png")
                            copylist.Add(resourceCopyData)
                            resObj.AddFile(resourceFilePath & "_mask.png", genResource.RESOURCE_FILE_TYPE.MaskFile, _TKey, _TName, "", True)
                            resourceCopyData.source = dirpath & category & "_" & file & "_" & _TType & "_c.png"
                            resourceCopyData.destination = GetResourcePathChecked(resourceFilePath & "_mask.png")
                            copylist.Add(resourceCopyData)
                        End If
                    Next
                Next
                ' The resource is stored only after all its template blocks have been read.
                _resources.Add(key, resObj)
            Next
        End Using


        ' The progress bar maximum is the number of copies, and it starts from zero again for a
        ' second import. DoEvents lets the form repaint before the copy starts.
        pbar.Minimum = 0
        pbar.Maximum = copylist.Count
        pbar.Value = 0
        Application.DoEvents()
        ' Copying happens only after the reader is closed, so every source and destination path is
        ' already known.
        Call ParallelFileCopy(copylist, pbar)

        ' resources.dat is written separately through a stream writer. If GetSafeStreamWriter
        ' returns Nothing, the resources are not saved.
        Call SaveDatabaseAfterInit()
        sw = GetSafeStreamWriter(GetDatabaseFolder() & "resources.dat")
        If sw IsNot Nothing Then
            Call SaveResourceDatabase(sw)
        End If
    End Sub


    ''' <summary>
    ''' The order matters: AssociateLayersAndParts runs only after categories and templates are
    ''' loaded. The category, template and mask-color readers open their files without checking that
    ''' they exist, so a missing file throws. The gradient, resource and randomizer readers skip a
    ''' missing file and leave an empty collection.
    ''' </summary>
    Public Sub ReadDatabase()
        Call AddLog(LOG_FILE.Database, "===========================================")
        Call AddLog(LOG_FILE.Database, "Reading database")
        Call ReadCategoryDatabase()
        Call ReadTemplateDatabase()
        Call AssociateLayersAndParts()
        Call ReadGradientDatabase()
        Call ReadMaskcolorDatabase()
        Call ReadResourceDatabase()
        Call ReadRandomizerDatabase()
    End Sub

    ''' <summary>
    ''' Replaces the five .dat files with the contents of a binary package. Nothing is loaded into
    ''' memory here, and resources.dat is left as it is.
    ''' </summary>
    Public Sub ImportDatabase(ByVal path As String)
        Call SafeDelete(_dbPath & "category.dat")
        Call SafeDelete(_dbPath & "template.dat")
        Call SafeDelete(_dbPath & "gradient.dat")
        Call SafeDelete(_dbPath & "maskcolors.dat")
        Call SafeDelete(_dbPath & "randomizer.dat")

        Using br As New IO.BinaryReader(New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read))
            ' The two leading strings are read so that the position moves past the package header.
            Dim version As String = br.ReadString()
            Dim versionCheck As String = br.ReadString()
            ' The files are read back in this fixed order, so each WriteFileFromStream call must
            ' consume exactly one file's data from br.
            Call WriteFileFromStream(br, _dbPath & "category.dat")
            Call WriteFileFromStream(br, _dbPath & "template.dat")
            Call WriteFileFromStream(br, _dbPath & "gradient.dat")
            Call WriteFileFromStream(br, _dbPath & "maskcolors.dat")
            Call WriteFileFromStream(br, _dbPath & "randomizer.dat")
        End Using
    End Sub


    ''' <summary>
    ''' BinaryReader.ReadString reads a length-prefixed string. Any exception, such as a missing
    ''' file or too little data, gives False, as does a first string other than "RXGD2".
    ''' </summary>
    Public Function IsRXGD2(ByVal path As String) As Boolean
        Dim returnval As Boolean = False
        Try
            Using br As New IO.BinaryReader(New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read))
                Dim rxgd As String = br.ReadString()
                If rxgd = "RXGD2" Then returnval = True
            End Using
        Catch ex As Exception
            returnval = False
        End Try
        IsRXGD2 = returnval

    End Function

    ''' <summary>
    ''' Layout: two skipped lines, a version line, a part count with part lines, two skipped lines,
    ''' then a category count. Each category has two skipped lines, its name, an item count and item
    ''' lines.
    ''' </summary>
    Public Sub ReadCategoryDatabase()
        _parts = New List(Of String)
        _categories = New Dictionary(Of String, genCategory)
        Call AddLog(LOG_FILE.Database, "------------------------------")
        Call AddLog(LOG_FILE.Database, "Reading category.dat")

        Using sr As New IO.StreamReader(_dbPath & "category.dat")
            sr.ReadLine()
            sr.ReadLine()
            Dim versionStringFull As String = sr.ReadLine
            Call AddLog(LOG_FILE.Database, "Version: " & versionStringFull)

            Dim partCount As Integer = Val(sr.ReadLine)
            Call AddLog(LOG_FILE.Database, "· Part found: " & partCount.ToString)
            For i As Integer = 1 To partCount
                _parts.Add(sr.ReadLine)
                ' The list was reset above, so index i - 1 is the part just added.
                Call AddLog(LOG_FILE.Database, "·· " & _parts(i - 1))
            Next
            sr.ReadLine()
            sr.ReadLine()
            Dim categoryCount As Integer = Val(sr.ReadLine)
            Call AddLog(LOG_FILE.Database, "· Categories found: " & categoryCount.ToString)
            For i As Integer = 1 To categoryCount
                sr.ReadLine()
                sr.ReadLine()
                Dim catObj As New genCategory(sr.ReadLine())
                Dim itemCount As Integer = Val(sr.ReadLine)
                Call AddLog(LOG_FILE.Database, "·· " & catObj.GetName() & " - " & itemCount.ToString & " parts")
                For j As Integer = 1 To itemCount
                    catObj.AddPart(sr.ReadLine())
                Next
                ' A category name that appears twice makes Add throw.
                _categories.Add(catObj.GetName(), catObj)

            Next
        End Using

    End Sub

    ''' <summary>
    ''' Each template starts with four skipped lines. The key comes before the name, the reverse of
    ''' the import file. The color mode is stored as the text "Files" or "Mask".
    ''' </summary>
    Public Sub ReadTemplateDatabase()
        _templates = New Dictionary(Of String, genTemplate)
        Call AddLog(LOG_FILE.Database, "------------------------------")
        Call AddLog(LOG_FILE.Database, "Reading template.dat")

        Using sr As New IO.StreamReader(_dbPath & "template.dat")
            sr.ReadLine()
            sr.ReadLine()
            Dim versionStringFull As String = sr.ReadLine
            Call AddLog(LOG_FILE.Database, "Version: " & versionStringFull)

            Dim tempCount As Integer = Val(sr.ReadLine)
            Call AddLog(LOG_FILE.Database, "· Template found: " & tempCount.ToString)
            For i As Integer = 1 To tempCount
                sr.ReadLine()
                sr.ReadLine()
                sr.ReadLine()
                sr.ReadLine()
                Dim _Tkey As String = sr.ReadLine     'It also was called category in previous versions
                Dim _Tname As String = sr.ReadLine
                Dim _TX As Integer = Val(sr.ReadLine)
                Dim _TY As Integer = Val(sr.ReadLine)
                Dim _pW As Integer = Val(sr.ReadLine)
                Dim _pH As Integer = Val(sr.ReadLine)

                Dim _eX As Integer = Val(sr.ReadLine)
                Dim _eY As Integer = Val(sr.ReadLine)

                Dim _mode As String = sr.ReadLine

                Dim tempObj As New genTemplate(_Tkey, _Tname, _pW, _pH)
                ' Any other mode text leaves the constructor's default color mode.
                If _mode = "Files" Then
                    tempObj.SetColorMode(genTemplate.COLOR_MODE.Files)
                ElseIf _mode = "Mask" Then
                    tempObj.SetColorMode(genTemplate.COLOR_MODE.Mask)
                End If
                tempObj.SetScreenLocation(_TX, _TY)
                tempObj.SetName(_Tname)
                tempObj.SetKey(_Tkey)
                tempObj.SetElementsPerSheet(_eX, _eY)

                Call AddLog(LOG_FILE.Database, "·· " & tempObj.GetLogName)


                Dim layerCount As Integer = Val(sr.ReadLine)
                For j As Integer = 1 To layerCount
                    Dim layerName As String = sr.ReadLine
                    Dim layerDescription As String = sr.ReadLine
                    Dim layerAsso As String = sr.ReadLine
                    ' Here layers keep their file order and carry their own description and
                    ' associated part, unlike in the import.
                    tempObj.AddLayer(layerName, layerDescription, layerAsso)
                    Call AddLog(LOG_FILE.Database, "····· " & layerName & " -- " & layerAsso)
                Next

                _templates.Add(_Tkey, tempObj)

                Dim templateFolder As String = GetResourcePathChecked(_Tkey)
                If IO.Directory.Exists(templateFolder) = False Then
                    Call AddLog(LOG_FILE.Resource, "CREATE FOLDER " & templateFolder)
                    Call IO.Directory.CreateDirectory(templateFolder)
                End If
            Next

            'Checking for Icons folder
            If IO.Directory.Exists(GetResourceFolder() & "Icons") = False Then
                Call AddLog(LOG_FILE.Resource, "CREATE FOLDER " & GetResourceFolder() & "Icons")
                Call IO.Directory.CreateDirectory(GetResourceFolder() & "Icons")
            End If

        End Using
        ' Runs after the file is closed, so it works on the complete template set.
        Call CalculateTemplatesArea()
    End Sub

    ''' <summary>
    ''' Each mask has two skipped lines, then key, name, one ARGB integer, a multi flag and a
    ''' category list.
    ''' </summary>
    Public Sub ReadMaskcolorDatabase()
        Call AddLog(LOG_FILE.Database, "------------------------------")
        Call AddLog(LOG_FILE.Database, "Reading maskcolors.dat")
        _maskcolors = New Dictionary(Of String, genMaskColor)
        Using sr As New IO.StreamReader(_dbPath & "maskcolors.dat")
            sr.ReadLine()
            sr.ReadLine()
            Dim versionStringFull As String = sr.ReadLine
            Call AddLog(LOG_FILE.Database, "Version: " & versionStringFull)

            Dim maskCount As Integer = Val(sr.ReadLine)
            Call AddLog(LOG_FILE.Database, "· Mask color found: " & maskCount.ToString)
            For i As Integer = 1 To maskCount
                sr.ReadLine()
                sr.ReadLine()
                Dim _key As String = sr.ReadLine
                Dim _name As String = sr.ReadLine
                ' Color.FromArgb takes a packed integer; for example, 16711680 gives R 255, G 0, B
                ' 0. Only R, G and B are passed on to genMaskColor.
                Dim _color As Color = Color.FromArgb(CInt(Val(sr.ReadLine)))
                Dim _multi As Boolean = CBool(sr.ReadLine)
                Dim _catCount As Integer = Val(sr.ReadLine)
                Dim catList As New List(Of String)
                If _multi = True Then
                    Call AddLog(LOG_FILE.Database, "·· " & _key & " (Multi) - R:" & _color.R.ToString & " G:" & _color.G.ToString & " B:" & _color.B.ToString)
                Else
                    Call AddLog(LOG_FILE.Database, "·· " & _key & " (Single) - R:" & _color.R.ToString & " G:" & _color.G.ToString & " B:" & _color.B.ToString)
                End If

                For j As Integer = 1 To _catCount
                    catList.Add(sr.ReadLine())
                    Call AddLog(LOG_FILE.Database, "···· " & catList(j - 1))
                Next
                Dim maskColorObj As New genMaskColor(_key, _name, _color.R, _color.G, _color.B, _multi, catList)
                _maskcolors.Add(_key, maskColorObj)
            Next
        End Using
    End Sub

    ''' <summary>
    ''' When gradient.dat is missing, both lists stay empty and "Other" is not added.
    ''' </summary>
    Public Sub ReadGradientDatabase()
        Call AddLog(LOG_FILE.Database, "------------------------------")
        Call AddLog(LOG_FILE.Database, "Reading gradient.dat")
        _gradientsCategories = New List(Of String)
        _gradients = New List(Of genGradientColor)

        If IO.File.Exists(_dbPath & "gradient.dat") Then
            Using sr As New IO.StreamReader(_dbPath & "gradient.dat")
                sr.ReadLine()
                sr.ReadLine()
                Dim versionStringFull As String = sr.ReadLine
                sr.ReadLine()
                Call AddLog(LOG_FILE.Database, "Version: " & versionStringFull)

                Dim gradientCategoriesCount As Integer = Val(sr.ReadLine)
                Call AddLog(LOG_FILE.Database, "· Gradient category found: " & gradientCategoriesCount.ToString)
                For i As Integer = 1 To gradientCategoriesCount
                    _gradientsCategories.Add(sr.ReadLine)
                    Call AddLog(LOG_FILE.Database, "·· " & _gradientsCategories(i - 1))
                Next
                ' "Other" is added when absent because gradients imported without a category are
                ' placed there.
                If _gradientsCategories.Contains("Other") = False Then
                    _gradientsCategories.Add("Other")
                    Call AddLog(LOG_FILE.Database, "·· Adding gradient category Other")
                End If

                sr.ReadLine()
                sr.ReadLine()
                Dim gradientCount As Integer = Val(sr.ReadLine)
                Call AddLog(LOG_FILE.Database, "· Gradient found: " & gradientCount.ToString)
                For i As Integer = 1 To gradientCount
                    sr.ReadLine()
                    sr.ReadLine()
                    Dim gradientKey As String = sr.ReadLine
                    Dim gradientCategory As String = sr.ReadLine
                    Dim gradientColor As String = sr.ReadLine
                    ' Only "Generated" entries are followed by a point count and pairs of X and
                    ' ARGB lines. The other branch reads no further lines.
                    Dim gradientType As String = sr.ReadLine
                    Dim gradientValue As genGradientColor.GRADIENT_TYPE
                    If gradientType = "Imported" Then gradientValue = genGradientColor.GRADIENT_TYPE.Imported
                    If gradientType = "Generated" Then gradientValue = genGradientColor.GRADIENT_TYPE.Generated
                    If gradientValue = genGradientColor.GRADIENT_TYPE.Generated Then
                        Dim points As Integer = Val(sr.ReadLine)
                        Dim GradList As New List(Of genGradientColor.GRADIENT_GENERATION_DATA)
                        For j As Integer = 1 To points
                            Dim newdata As genGradientColor.GRADIENT_GENERATION_DATA
                            ' CByte throws OverflowException for a value outside 0 to 255.
                            newdata.X = CByte(Val(sr.ReadLine))
                            newdata.Color = Color.FromArgb(CInt(Val(sr.ReadLine)))
                            GradList.Add(newdata)
                        Next
                        _gradients.Add(New genGradientColor(gradientCategory, gradientKey, gradientColor, GradList))
                        Call AddLog(LOG_FILE.Database, "·· [Generated] " & gradientCategory & " / " & gradientKey)
                    Else
                        _gradients.Add(New genGradientColor(gradientCategory, gradientKey, gradientColor))
                        Call AddLog(LOG_FILE.Database, "·· [Imported] " & gradientCategory & " / " & gradientKey)
                    End If
                Next
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Each resource has four skipped lines, then key, ID, icon flag, a category list, the part, an
    ''' author list, a tag list and a file list. Each list is preceded by its count.
    ''' </summary>
    Public Sub ReadResourceDatabase()
        Call AddLog(LOG_FILE.Database, "------------------------------")
        Call AddLog(LOG_FILE.Database, "Reading resources.dat")
        _resources = New Dictionary(Of String, genResource)
        If IO.File.Exists(_dbPath & "resources.dat") Then
            Using sr As New IO.StreamReader(_dbPath & "resources.dat")
                Dim version As String = sr.ReadLine
                sr.ReadLine()
                Dim versionStringFull As String = sr.ReadLine
                Call AddLog(LOG_FILE.Database, "Version: " & versionStringFull)

                Dim resourceCount As Integer = Val(sr.ReadLine)
                Call AddLog(LOG_FILE.Database, "· Resource found: " & resourceCount.ToString)
                For i As Integer = 1 To resourceCount
                    sr.ReadLine()
                    sr.ReadLine()
                    sr.ReadLine()
                    sr.ReadLine()
                    Dim key As String = sr.ReadLine
                    Dim rescourceID As String = sr.ReadLine
                    Dim hasIcon As Boolean = CBool(sr.ReadLine)
                    Dim resObj As New genResource(key, rescourceID, hasIcon)
                    Dim catCount As Integer = Val(sr.ReadLine)
                    For j As Integer = 1 To catCount
                        resObj.AddCategory(sr.ReadLine)
                    Next
                    resObj.SetPart(sr.ReadLine)
                    Dim authorCount As Integer = Val(sr.ReadLine)
                    For j As Integer = 1 To authorCount
                        resObj.AddAuthor(sr.ReadLine)
                    Next
                    Dim tagsCount As Integer = Val(sr.ReadLine)
                    For j As Integer = 1 To tagsCount
                        resObj.AddTag(sr.ReadLine)
                    Next
                    Dim fileCount As Integer = Val(sr.ReadLine)
                    Call AddLog(LOG_FILE.Database, "·· " & key & " [" & rescourceID & "] - " & fileCount.ToString & " files")
                    For j As Integer = 1 To fileCount
                        Dim filePath As String = sr.ReadLine
                        Dim fileType As String = sr.ReadLine
                        Dim template As String = sr.ReadLine
                        Dim layerKey As String = sr.ReadLine
                        Dim isMaskFile As Boolean = False
                        Dim maskKey As String = ""
                        ' Each file record has four lines plus one that depends on the type:
                        ' Subfile adds a mask key line, MaskFile adds a mask flag line. A record
                        ' with any other type reads no extra line and adds no file.
                        If fileType = "Subfile" Then
                            maskKey = sr.ReadLine
                            resObj.AddFile(filePath, genResource.RESOURCE_FILE_TYPE.Subfile, template, layerKey, maskKey, isMaskFile)
                        ElseIf fileType = "MaskFile" Then
                            isMaskFile = CBool(sr.ReadLine)
                            resObj.AddFile(filePath, genResource.RESOURCE_FILE_TYPE.MaskFile, template, layerKey, maskKey, isMaskFile)
                        End If

                    Next
                    _resources.Add(key, resObj)
                Next
            End Using
        End If

    End Sub

    ''' <summary>
    ''' Returns the base folder concatenated with relativePath, unresolved, after checking that the
    ''' resolved full path stays inside the base. Comparisons ignore case. With base "Res\", the
    ''' relative path "..\x" resolves outside and throws InvalidDataException. An empty base folder
    ''' is resolved as the current directory.
    ''' </summary>
    Private Function GetResourcePathChecked(ByVal relativePath As String) As String
        Dim baseFolder As String = GetResourceFolder()
        Dim fullBase As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(baseFolder), ".", baseFolder))
        ' The trailing separator stops a sibling folder such as "Res2" from passing a StartsWith
        ' test against "Res".
        If Not fullBase.EndsWith(IO.Path.DirectorySeparatorChar.ToString) Then fullBase &= IO.Path.DirectorySeparatorChar
        Dim combined As String = baseFolder & relativePath
        Dim fullPath As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(combined), ".", combined))
        ' Covers a path that resolves to the base folder itself without a trailing separator,
        ' which would otherwise fail the StartsWith test.
        If Not fullPath.EndsWith(IO.Path.DirectorySeparatorChar.ToString) AndAlso
            String.Equals(fullPath & IO.Path.DirectorySeparatorChar, fullBase, StringComparison.OrdinalIgnoreCase) Then
            Return combined
        End If
        If Not fullPath.StartsWith(fullBase, StringComparison.OrdinalIgnoreCase) Then
            Throw New IO.InvalidDataException("Path outside the resource folder: " & relativePath)
        End If
        Return combined
    End Function

    ''' <summary>
    ''' Layout: two skipped lines, a version line, one skipped line, a rule count, then a part name
    ''' and a percentage for each rule. When the file is missing, the randomizer stays empty.
    ''' </summary>
    Public Sub ReadRandomizerDatabase()
        Call AddLog(LOG_FILE.Database, "------------------------------")
        Call AddLog(LOG_FILE.Database, "Reading randomizer.dat")
        _randomRules = New genRandomizer
        If IO.File.Exists(_dbPath & "randomizer.dat") Then
            Using sr As New IO.StreamReader(_dbPath & "randomizer.dat")
                sr.ReadLine()
                sr.ReadLine()
                Dim versionStringFull As String = sr.ReadLine
                Call AddLog(LOG_FILE.Database, "Version: " & versionStringFull)
                sr.ReadLine()
                Dim rulesCount As Integer = Val(sr.ReadLine)
                Call AddLog(LOG_FILE.Database, "· Rules found: " & rulesCount.ToString)
                For j As Integer = 1 To rulesCount
                    Dim partName As String = sr.ReadLine
                    Dim percentage As Integer = Val(sr.ReadLine)
                    _randomRules.SetPartRule(partName, percentage)
                    Call AddLog(LOG_FILE.Database, "·· " & partName & " - " & percentage.ToString & " %")
                Next
            End Using
        End If
    End Sub
End Class
