Public Class genCharacter

    ''' <summary>
    ''' True for a set (RXGS2) and False for a character (RXGC2); Open takes it from the file's type
    ''' line, Save from the file extension, and it decides which type line Save writes.
    ''' </summary>
    Private _isSet As Boolean
    ''' <summary>
    ''' Unsaved-changes flag; callers can also set or clear it directly through HasBeenChanged.
    ''' </summary>
    Private _needSave As Boolean
    ''' <summary>
    ''' Path of the last file opened or saved, or of one given to SetSavePath; an empty string until
    ''' then.
    ''' </summary>
    Private _saveFilePath As String
    ''' <summary>
    ''' Ordered element list; Save writes it in this order, the readers rebuild it in file order,
    ''' and ReplaceElement keeps a replaced element in its slot.
    ''' </summary>
    Private _elements As List(Of CharacterElement)

    ''' <summary>
    ''' Created only in Randomize; RandomizeColor reads it, so Randomize must run before any color
    ''' is drawn.
    ''' </summary>
    Private _random As Random

    ''' <summary>
    ''' Starts empty: no elements, no path, not a set and nothing to save.
    ''' </summary>
    Public Sub New()
        _elements = New List(Of CharacterElement)
        _needSave = False
        _isSet = False
        _saveFilePath = ""
    End Sub

    ''' <summary>
    ''' Checks only the third line, which Save writes as the type marker after two comment lines. A
    ''' file shorter than three lines gives Nothing there, which does not equal "RXGS2", so the
    ''' result is False; a path that cannot be opened makes the StreamReader throw.
    ''' </summary>
    Public Function IsSetFile(path As String) As Boolean

        Dim toreturn As Boolean = False

        Using sr As New IO.StreamReader(path)
            sr.ReadLine()
            sr.ReadLine()

            Dim _type As String = sr.ReadLine()

            toreturn = _type = "RXGS2"
        End Using

        Return toreturn

    End Function

    ''' <summary>
    ''' Same third-line check as IsSetFile, but either marker passes. Nothing past the marker is
    ''' examined, so a file accepted here can still fail partway through Open.
    ''' </summary>
    Public Function IsValidFile(path As String) As Boolean

        Dim toreturn As Boolean = False

        Using sr As New IO.StreamReader(path)
            sr.ReadLine()
            sr.ReadLine()

            Dim _type As String = sr.ReadLine()

            toreturn = _type = "RXGC2" Or _type = "RXGS2"
        End Using

        Return toreturn

    End Function

    ''' <summary>
    ''' Replaces the whole character with the file's contents and returns warnings for resources and
    ''' masks the database does not know. Those parts are left out, but their lines are still read
    ''' so the reader stays aligned with the next block. everycolor and existing_colors are changed
    ''' in place and remain shared with the caller.
    ''' </summary>
    Public Function Open(path As String, ByRef everycolor As Dictionary(Of String, genGradientColor), ByRef existing_colors As Dictionary(Of String, Dictionary(Of String, genGradientColor))) As List(Of String)

        Dim messages As New List(Of String) 'Error messages
        Dim message As String = "" 'Buffer message for error messages

        'First, we clear everything.
        _saveFilePath = path
        ' The reset happens before the file is opened, so if reading throws, the new path is
        ' already stored and the element list is empty or partly filled.
        _needSave = False
        _elements = New List(Of CharacterElement)

        Using sr As New IO.StreamReader(path)
            sr.ReadLine() 'File comments.
            sr.ReadLine()

            'Read the file type.
            Dim _type As String = sr.ReadLine

            ' A third line matching neither marker aborts with an exception, and in that case
            ' _isSet keeps its earlier value.
            If _type = "RXGC2" Then
                _isSet = False
            ElseIf _type = "RXGS2" Then
                _isSet = True
            Else
                Throw New Exception("Error : Not a character/set file.")
            End If

            'Version of file (not too important here)
            Dim version As String = sr.ReadLine()
            'Blank line
            sr.ReadLine()

            'Here we go recreating the elements.
            sr.ReadLine() 'Comment

            ' Val reads the leading number of the line and gives 0 for text with none, so a
            ' missing or garbled count means zero elements and the loop body never runs.
            Dim elementcount As Integer = Val(sr.ReadLine())
            'For every element,...
            modMain.loadingForm.InitializeForm(modMain.mainForm, "Reading character data", elementcount)
            ' Each element block is: blank line, comment, name, resource key, comment, offset
            ' count, three lines (key, X, Y) per offset, comment, color count, then per color a
            ' mask key followed by either "-1" or a category line and a color line.
            For i As Integer = 1 To elementcount
                modMain.loadingForm.UpdateForm("Reading character data", i)
                Dim character As New CharacterElement

                'Blank line and comment
                sr.ReadLine()
                sr.ReadLine()

                'Name
                character.name = sr.ReadLine()

                'Resource; if it doesn't exist, skip it.
                Dim resource_val As String = sr.ReadLine()
                ' Returns Nothing for a key the database doesn't have, which sends the element to
                ' the skip branch below.
                Dim resource As genResource = modMain.generatorDatabase.GetResourceFromKey(resource_val)

                If Not resource Is Nothing Then
                    character.resource = resource

                    'comment
                    sr.ReadLine()

                    'Offsets
                    character.offsets = New Dictionary(Of String, Point)
                    ' Offsets whose template key the database lacks are read and dropped, so their
                    ' three lines are still consumed; with two offsets where only the first key is
                    ' known, one Point is stored.
                    Dim offsetcount As Integer = Val(sr.ReadLine)
                    For q As Integer = 1 To offsetcount
                        Dim offset_key As String = sr.ReadLine
                        Dim offset_x As Integer = Val(sr.ReadLine)
                        Dim offset_y As Integer = Val(sr.ReadLine)

                        If modMain.generatorDatabase.TemplatesContainKey(offset_key) = True Then
                            character.offsets.Add(offset_key, New Point(offset_x, offset_y))
                        End If

                    Next

                    'comment
                    character.colors = New Dictionary(Of String, genGradientColor)
                    ' Pre-filling every mask of the resource with Nothing lets the resource, not
                    ' the file, decide which keys exist: file entries for other keys are rejected
                    ' below, and masks the file omits stay uncolored.
                    For Each mask As String In resource.GetMasksList
                        character.colors.Add(mask, Nothing)
                    Next

                    sr.ReadLine()

                    'colors
                    Dim colorlinkcount As Integer = Val(sr.ReadLine)
                    For l As Integer = 1 To colorlinkcount
                        Dim color_key As String = sr.ReadLine()

                        ' This test decides how many more lines belong to the entry; both branches
                        ' must read the category line and, unless it is "-1", the value line.
                        If character.colors.ContainsKey(color_key) = True Then
                            Dim color_category As String = sr.ReadLine

                            ' "-1" is what Save writes for a mask with no gradient; the entry then
                            ' keeps the Nothing from the prefill.
                            If color_category <> "-1" Then
                                Dim color_value As String = sr.ReadLine()
                                Dim currentgradient As genGradientColor = Nothing

                                ' Going through the cache makes every element naming the same
                                ' category and color string hold the same genGradientColor
                                ' instance.
                                If existing_colors.ContainsKey(color_category) = True Then
                                    If existing_colors(color_category).ContainsKey(color_value) = True Then
                                        currentgradient = existing_colors(color_category)(color_value)
                                    Else
                                        currentgradient = New genGradientColor(color_category, color_value)
                                        existing_colors(color_category).Add(color_value, currentgradient)
                                    End If
                                Else
                                    ' A category the cache has never seen is registered with the
                                    ' database before its cache entry is created.
                                    generatorDatabase.AddGradientCategory(color_category)
                                    currentgradient = New genGradientColor(color_category, color_value)

                                    existing_colors.Add(color_category, New Dictionary(Of String, genGradientColor))
                                    existing_colors(color_category).Add(color_value, currentgradient)
                                End If

                                character.colors(color_key) = currentgradient

                                ' Only keys everycolor already holds are updated; new keys are not
                                ' added here. When several elements color the same key, the last
                                ' one read wins.
                                If everycolor.ContainsKey(color_key) = True Then everycolor(color_key) = currentgradient
                            End If
                        Else
                            message = "Mask color " & color_key & " doesn't exist in the database, and won't be imported."
                            If messages.Contains(message) = False Then messages.Add(message)

                            ' Even for an unknown mask the category line is consumed, and the
                            ' value line too unless the category is "-1".
                            If sr.ReadLine <> "-1" Then sr.ReadLine()
                        End If
                    Next

                    'Add to the list.
                    _elements.Add(character)
                Else
                    ' The message text doubles as the duplicate check, so a resource missing for
                    ' several elements is reported once.
                    message = "Resource " & resource_val & " doesn't exist in the database, and won't be imported."
                    If messages.Contains(message) = False Then messages.Add(message)

                    ' Skips the rest of the block in the same order as the success path: offsets
                    ' comment, count and triples, colors comment, count, then per color the key,
                    ' the category and, unless it is "-1", the value.
                    sr.ReadLine()

                    Dim offset_count As Integer = Val(sr.ReadLine)
                    For q As Integer = 1 To offset_count
                        sr.ReadLine()
                        sr.ReadLine()
                        sr.ReadLine()
                    Next

                    sr.ReadLine()

                    Dim color_count As Integer = Val(sr.ReadLine)
                    For l As Integer = 1 To color_count
                        sr.ReadLine()

                        Dim color_value As String = sr.ReadLine
                        If color_value <> "-1" Then sr.ReadLine()
                    Next
                End If
            Next
        End Using

        ' Messages come back in the order first met; the list is empty when everything in the file
        ' matched the database.
        Return messages
    End Function

    ''' <summary>
    ''' Appends a set file's elements to the current list without clearing it and without touching
    ''' the save path or _isSet; unlike Open it accepts only RXGS2. affect_ui turns the progress
    ''' form on or off. Gradients the set gives to masks already present in everycolor are
    ''' afterwards pushed onto every element holding those masks, including elements that were there
    ''' before the call.
    ''' </summary>
    Public Function AddSet(path As String, ByRef everycolor As Dictionary(Of String, genGradientColor), ByRef existing_colors As Dictionary(Of String, Dictionary(Of String, genGradientColor)), affect_ui As Boolean) As List(Of String)

        Dim messages As New List(Of String) 'Error messages
        Dim message As String = "" 'Buffer message for error messages

        ' For each mask key already in everycolor, holds the first gradient the set assigns to it,
        ' for the propagation pass after reading.
        Dim changed_colors As New Dictionary(Of String, genGradientColor)

        ' The character is marked dirty before the file is read, so it stays dirty even if reading
        ' throws.
        _needSave = True

        Using sr As New IO.StreamReader(path)
            sr.ReadLine() 'File comments.
            sr.ReadLine()

            'Read the file type.
            Dim _type As String = sr.ReadLine

            ' Character files are refused here; only set files can be appended.
            If _type <> "RXGS2" Then
                Throw New Exception("Error : Not a set file.")
            End If

            'Version of file (not too important here)
            Dim version As String = sr.ReadLine()
            'Blank line
            sr.ReadLine()

            'Here we go recreating the elements.
            sr.ReadLine() 'Comment

            Dim elementcount As Integer = Val(sr.ReadLine())
            'For every element,...
            If affect_ui = True Then modMain.loadingForm.InitializeForm(modMain.mainForm, "Reading character data", elementcount)
            For i As Integer = 1 To elementcount
                If affect_ui Then modMain.loadingForm.UpdateForm("Reading character data", i)
                Dim character As New CharacterElement

                'Blank line and comment
                sr.ReadLine()
                sr.ReadLine()

                'Name
                character.name = sr.ReadLine()

                'Resource; if it doesn't exist, skip it.
                Dim resource_val As String = sr.ReadLine()
                Dim resource As genResource = modMain.generatorDatabase.GetResourceFromKey(resource_val)

                If Not resource Is Nothing Then
                    character.resource = resource

                    'comment
                    sr.ReadLine()

                    'Offsets
                    character.offsets = New Dictionary(Of String, Point)
                    Dim offsetcount As Integer = Val(sr.ReadLine)
                    For q As Integer = 1 To offsetcount
                        Dim offset_key As String = sr.ReadLine
                        Dim offset_x As Integer = Val(sr.ReadLine)
                        Dim offset_y As Integer = Val(sr.ReadLine)

                        If modMain.generatorDatabase.TemplatesContainKey(offset_key) = True Then
                            character.offsets.Add(offset_key, New Point(offset_x, offset_y))
                        End If
                    Next

                    'comment
                    character.colors = New Dictionary(Of String, genGradientColor)
                    For Each mask As String In resource.GetMasksList
                        character.colors.Add(mask, Nothing)
                    Next

                    sr.ReadLine()

                    'colors
                    Dim colorlinkcount As Integer = Val(sr.ReadLine)
                    For l As Integer = 1 To colorlinkcount
                        Dim color_key As String = sr.ReadLine()

                        If character.colors.ContainsKey(color_key) = True Then
                            Dim color_category As String = sr.ReadLine

                            If color_category <> "-1" Then
                                Dim color_value As String = sr.ReadLine()
                                Dim currentgradient As genGradientColor = Nothing

                                If existing_colors.ContainsKey(color_category) = True Then
                                    If existing_colors(color_category).ContainsKey(color_value) = True Then
                                        currentgradient = existing_colors(color_category)(color_value)
                                    Else
                                        currentgradient = New genGradientColor(color_category, color_value)
                                        existing_colors(color_category).Add(color_value, currentgradient)
                                    End If
                                Else
                                    generatorDatabase.AddGradientCategory(color_category)
                                    currentgradient = New genGradientColor(color_category, color_value)

                                    existing_colors.Add(color_category, New Dictionary(Of String, genGradientColor))
                                    existing_colors(color_category).Add(color_value, currentgradient)
                                End If

                                character.colors(color_key) = currentgradient

                                ' Unlike Open, the change is also recorded for propagation; the
                                ' guard keeps the first gradient per key in changed_colors, while
                                ' everycolor ends with the last.
                                If everycolor.ContainsKey(color_key) = True Then
                                    everycolor(color_key) = currentgradient

                                    If changed_colors.ContainsKey(color_key) = False Then
                                        changed_colors.Add(color_key, currentgradient)
                                    End If
                                End If
                            End If
                        Else
                            message = "Mask color " & color_key & " doesn't exist in the database, and won't be imported."
                            If messages.Contains(message) = False Then messages.Add(message)

                            If sr.ReadLine <> "-1" Then sr.ReadLine()
                        End If
                    Next

                    'Add to the list.
                    _elements.Add(character)
                Else
                    ' As in Open, the missing resource is reported once and its block is skipped
                    ' line by line.
                    message = "Resource " & resource_val & " doesn't exist in the database, and won't be imported."
                    If messages.Contains(message) = False Then messages.Add(message)

                    sr.ReadLine()

                    Dim offset_count As Integer = Val(sr.ReadLine)
                    For q As Integer = 1 To offset_count
                        sr.ReadLine()
                        sr.ReadLine()
                        sr.ReadLine()
                    Next

                    sr.ReadLine()

                    Dim color_count As Integer = Val(sr.ReadLine)
                    For l As Integer = 1 To color_count
                        sr.ReadLine()

                        Dim color_value As String = sr.ReadLine
                        If color_value <> "-1" Then sr.ReadLine()
                    Next
                End If
            Next
        End Using

        'Special.
        For Each kvp As KeyValuePair(Of String, genGradientColor) In changed_colors
            ' Every element in the whole list that has a changed mask takes the recorded gradient:
            ' if an older element had mask A colored one way and the set colors A as G, both old
            ' and new elements end with G.
            For Each element As CharacterElement In _elements
                If element.colors.ContainsKey(kvp.Key) = True Then
                    element.colors(kvp.Key) = kvp.Value
                End If
            Next
        Next

        Return messages
    End Function

    ''' <summary>
    ''' Works like AddSet without the progress form, but keeps only elements whose resource part is
    ''' among the random rules' set parts. Elements of other parts are skipped without a message,
    ''' while resources missing from the database are still reported.
    ''' </summary>
    Public Function AddRandomSet(path As String, ByRef everycolor As Dictionary(Of String, genGradientColor), ByRef existing_colors As Dictionary(Of String, Dictionary(Of String, genGradientColor))) As List(Of String)

        Dim messages As New List(Of String) 'Error messages
        Dim message As String = "" 'Buffer message for error messages

        Dim changed_colors As New Dictionary(Of String, genGradientColor)

        _needSave = True

        ' The approved part list is fetched once before the file is read and applies to every
        ' element.
        Dim approvedparts As List(Of String) = generatorDatabase.GetRandomRules.GetSetParts

        Using sr As New IO.StreamReader(path)
            sr.ReadLine() 'File comments.
            sr.ReadLine()

            'Read the file type.
            Dim _type As String = sr.ReadLine

            If _type <> "RXGS2" Then
                Throw New Exception("Error : Not a set file.")
            End If

            'Version of file (not too important here)
            Dim version As String = sr.ReadLine()
            'Blank line
            sr.ReadLine()

            'Here we go recreating the elements.
            sr.ReadLine() 'Comment

            Dim elementcount As Integer = Val(sr.ReadLine())
            'For every element,...
            For i As Integer = 1 To elementcount
                Dim character As New CharacterElement

                'Blank line and comment
                sr.ReadLine()
                sr.ReadLine()

                'Name
                character.name = sr.ReadLine()

                'Resource; if it doesn't exist, skip it.
                Dim resource_val As String = sr.ReadLine()
                Dim resource As genResource = modMain.generatorDatabase.GetResourceFromKey(resource_val)

                If Not resource Is Nothing Then
                    ' The part filter applies only to resources the database knows; unknown ones
                    ' fall to the reporting branch below.
                    If approvedparts.Contains(resource.GetPart) = True Then
                        character.resource = resource

                        'comment
                        sr.ReadLine()

                        'Offsets
                        character.offsets = New Dictionary(Of String, Point)
                        Dim offsetcount As Integer = Val(sr.ReadLine)
                        For q As Integer = 1 To offsetcount
                            Dim offset_key As String = sr.ReadLine
                            Dim offset_x As Integer = Val(sr.ReadLine)
                            Dim offset_y As Integer = Val(sr.ReadLine)

                            If modMain.generatorDatabase.TemplatesContainKey(offset_key) = True Then
                                character.offsets.Add(offset_key, New Point(offset_x, offset_y))
                            End If
                        Next

                        'comment
                        character.colors = New Dictionary(Of String, genGradientColor)
                        For Each mask As String In resource.GetMasksList
                            character.colors.Add(mask, Nothing)
                        Next

                        sr.ReadLine()

                        'colors
                        Dim colorlinkcount As Integer = Val(sr.ReadLine)
                        For l As Integer = 1 To colorlinkcount
                            Dim color_key As String = sr.ReadLine()

                            If character.colors.ContainsKey(color_key) = True Then
                                Dim color_category As String = sr.ReadLine

                                If color_category <> "-1" Then
                                    Dim color_value As String = sr.ReadLine()
                                    Dim currentgradient As genGradientColor = Nothing

                                    If existing_colors.ContainsKey(color_category) = True Then
                                        If existing_colors(color_category).ContainsKey(color_value) = True Then
                                            currentgradient = existing_colors(color_category)(color_value)
                                        Else
                                            currentgradient = New genGradientColor(color_category, color_value)
                                            existing_colors(color_category).Add(color_value, currentgradient)
                                        End If
                                    Else
                                        generatorDatabase.AddGradientCategory(color_category)
                                        currentgradient = New genGradientColor(color_category, color_value)

                                        existing_colors.Add(color_category, New Dictionary(Of String, genGradientColor))
                                        existing_colors(color_category).Add(color_value, currentgradient)
                                    End If

                                    character.colors(color_key) = currentgradient

                                    If everycolor.ContainsKey(color_key) = True Then
                                        everycolor(color_key) = currentgradient

                                        If changed_colors.ContainsKey(color_key) = False Then
                                            changed_colors.Add(color_key, currentgradient)
                                        End If
                                    End If
                                End If
                            Else
                                message = "Mask color " & color_key & " doesn't exist in the database, and won't be imported."
                                If messages.Contains(message) = False Then messages.Add(message)

                                If sr.ReadLine <> "-1" Then sr.ReadLine()
                            End If
                        Next

                        'Add to the list.
                        _elements.Add(character)
                    Else
                        ' Silent skip of an element whose part isn't approved, consuming its lines
                        ' in the same order as the other skip branches.
                        sr.ReadLine()

                        Dim offset_count As Integer = Val(sr.ReadLine)
                        For q As Integer = 1 To offset_count
                            sr.ReadLine()
                            sr.ReadLine()
                            sr.ReadLine()
                        Next

                        sr.ReadLine()

                        Dim color_count As Integer = Val(sr.ReadLine)
                        For l As Integer = 1 To color_count
                            sr.ReadLine()

                            Dim color_value As String = sr.ReadLine
                            If color_value <> "-1" Then sr.ReadLine()
                        Next
                    End If
                Else
                    ' Same report-once message as in Open and AddSet.
                    message = "Resource " & resource_val & " doesn't exist in the database, and won't be imported."
                    If messages.Contains(message) = False Then messages.Add(message)

                    sr.ReadLine()

                    Dim offset_count As Integer = Val(sr.ReadLine)
                    For q As Integer = 1 To offset_count
                        sr.ReadLine()
                        sr.ReadLine()
                        sr.ReadLine()
                    Next

                    sr.ReadLine()

                    Dim color_count As Integer = Val(sr.ReadLine)
                    For l As Integer = 1 To color_count
                        sr.ReadLine()

                        Dim color_value As String = sr.ReadLine
                        If color_value <> "-1" Then sr.ReadLine()
                    Next
                End If
            Next
        End Using

        'Special.
        For Each kvp As KeyValuePair(Of String, genGradientColor) In changed_colors
            For Each element As CharacterElement In _elements
                If element.colors.ContainsKey(kvp.Key) = True Then
                    element.colors(kvp.Key) = kvp.Value
                End If
            Next
        Next

        Return messages
    End Function

    'Reads the parts available in this set file.
    'Does not check for validity!
    Public Function ReadPartsFromSet(path As String) As List(Of String)
        ' Distinct parts in the order first met. Every element's lines are consumed in full
        ' whether or not its resource exists, because nothing is kept but the part.
        Dim parts As New List(Of String)

        Using sr As New IO.StreamReader(path)
            sr.ReadLine() 'File comments.
            sr.ReadLine()

            'Read the file type.
            Dim _type As String = sr.ReadLine

            If _type <> "RXGS2" Then
                Throw New Exception("Error : Not a set file.")
            End If

            'Version of file (not too important here)
            Dim version As String = sr.ReadLine()
            'Blank line
            sr.ReadLine()

            'Here we go recreating the elements.
            sr.ReadLine() 'Comment

            Dim elementcount As Integer = Val(sr.ReadLine())
            'For every element,...
            For i As Integer = 1 To elementcount
                Dim character As New CharacterElement

                'Blank line and comment
                sr.ReadLine()
                sr.ReadLine()

                'Name
                character.name = sr.ReadLine()

                'Resource
                Dim resource_val As String = sr.ReadLine()
                ' May be Nothing; it is only tested after the rest of the block has been consumed.
                Dim resource As genResource = modMain.generatorDatabase.GetResourceFromKey(resource_val)

                'comment
                sr.ReadLine()

                'Offsets
                Dim offsetcount As Integer = Val(sr.ReadLine)
                For q As Integer = 1 To offsetcount
                    sr.ReadLine()
                    sr.ReadLine()
                    sr.ReadLine()
                Next

                'comment
                sr.ReadLine()

                'colors
                Dim colorlinkcount As Integer = Val(sr.ReadLine)
                For l As Integer = 1 To colorlinkcount
                    Dim color_key As String = sr.ReadLine()

                    Dim color_category As String = sr.ReadLine

                    If color_category <> "-1" Then
                        Dim color_value As String = sr.ReadLine()
                    End If
                Next

                ' Elements with parts A, B, A give [A, B]; elements with unknown resources add
                ' nothing.
                If resource IsNot Nothing AndAlso parts.Contains(resource.GetPart) = False Then parts.Add(resource.GetPart)
            Next
        End Using

        Return parts
    End Function

    ''' <summary>
    ''' Writes the exact layout the readers parse, stores the path and clears the dirty flag.
    ''' Whether the file is a set or a character is decided by the extension, not by the current
    ''' _isSet, and the version line is written from generatorVersion while the readers read it
    ''' without checking it.
    ''' </summary>
    Public Sub Save(path As String)

        _saveFilePath = path
        _needSave = False

        ' Only the extension ".rxgs2" marks a set; saving a loaded set under any other extension
        ' turns it into a character file.
        If IO.Path.GetExtension(path) = ".rxgs2" Then
            _isSet = True
        Else
            _isSet = False
        End If

        Using sw As New IO.StreamWriter(path)
            sw.WriteLine("## -- Character save for the RPG Maker Extended Generator -- ")
            sw.WriteLine("## Manual modifications of this file can lead to crashes of the generator.")
            If _isSet Then sw.WriteLine("RXGS2")
            If _isSet = False Then sw.WriteLine("RXGC2")
            sw.WriteLine(generatorVersion)

            sw.WriteLine("")
            sw.WriteLine("## Elements count")
            ' The count precedes the blocks so readers know how many to parse; it must equal the
            ' number of blocks the loop writes.
            sw.WriteLine(_elements.Count.ToString)

            For Each character As CharacterElement In _elements
                sw.WriteLine("")
                sw.WriteLine("## Element data")

                'Name then resource.
                sw.WriteLine(character.name)
                sw.WriteLine(character.resource.GetKey)

                'Offsets
                sw.WriteLine("## Offsets")
                ' Count, then key, X and Y on three lines each, matching the triples the readers
                ' consume.
                sw.WriteLine(character.offsets.Count)
                For Each kvp As KeyValuePair(Of String, Point) In character.offsets
                    sw.WriteLine(kvp.Key)
                    sw.WriteLine(kvp.Value.X)
                    sw.WriteLine(kvp.Value.Y)
                Next

                'Colors
                sw.WriteLine("## Colors")
                ' Every mask key is written, uncolored ones included, so the count matches the
                ' entries that follow.
                sw.WriteLine(character.colors.Count)
                For Each kvp As KeyValuePair(Of String, genGradientColor) In character.colors
                    sw.WriteLine(kvp.Key)
                    ' A colored mask takes two lines (category, color string) and an uncolored one
                    ' the single line "-1"; readers test for "-1" to know whether a second line
                    ' follows.
                    If kvp.Value Is Nothing = False Then
                        sw.WriteLine(kvp.Value.GetCategory)
                        sw.WriteLine(kvp.Value.GetColorString)
                    Else
                        sw.WriteLine("-1")
                    End If
                Next
            Next
        End Using
    End Sub

    Public Function IsSet() As Boolean
        Return _isSet
    End Function

    ''' <summary>
    ''' Sets the flag either way, so callers can mark the character clean without saving it.
    ''' </summary>
    Public Sub HasBeenChanged(value As Boolean)
        _needSave = value
    End Sub

    Public Function NeedSave() As Boolean
        Return _needSave
    End Function

    Public Function GetSavePath() As String
        Return _saveFilePath
    End Function

    Public Sub SetSavePath(path As String)
        _saveFilePath = path
    End Sub

    ''' <summary>
    ''' Returns the live list rather than a copy; changes made through it do not touch _needSave.
    ''' </summary>
    Public Function GetElements() As List(Of CharacterElement)
        Return _elements
    End Function

    ''' <summary>
    ''' A value type: List.Contains, IndexOf and Remove match elements by comparing their field
    ''' values, so a copy returned by AddElement or ReplaceElement still finds the stored entry.
    ''' Copies share the same colors and offsets dictionaries.
    ''' </summary>
    Public Structure CharacterElement
        Public name As String
        Public resource As genResource

        Public colors As Dictionary(Of String, genGradientColor)
        Public offsets As Dictionary(Of String, Point)
    End Structure

    ''' <summary>
    ''' Each mask of the resource takes its color from everycolor when the key is present and
    ''' Nothing otherwise, so with masks [A, B] and everycolor holding only A→G the element gets {A:
    ''' G, B: Nothing}. Offsets start empty, and the element is appended at the end.
    ''' </summary>
    Public Function AddElement(resource As genResource, name As String, everycolor As Dictionary(Of String, genGradientColor)) As CharacterElement
        Dim info As New CharacterElement
        info.name = name
        info.resource = resource

        info.colors = New Dictionary(Of String, genGradientColor)
        Dim masklist As List(Of String) = info.resource.GetMasksList
        Dim masktotal As Integer = masklist.Count

        For i As Integer = 0 To masktotal - 1
            Dim key As String = masklist(i)

            If everycolor.ContainsKey(key) = True Then
                info.colors.Add(key, everycolor(key))
            Else
                info.colors.Add(key, Nothing)
            End If
        Next

        info.offsets = New Dictionary(Of String, Point)

        _elements.Add(info)
        _needSave = True

        Return info
    End Function

    ''' <summary>
    ''' Colors are rebuilt from everycolor as in AddElement, while the old element's offsets are
    ''' copied into a new dictionary; Point is a value type, so the two elements share no offset
    ''' data.
    ''' </summary>
    Public Function ReplaceElement(oldelement As CharacterElement, resource As genResource, name As String, everycolor As Dictionary(Of String, genGradientColor)) As CharacterElement
        Dim info As New CharacterElement
        info.name = name
        info.resource = resource

        info.colors = New Dictionary(Of String, genGradientColor)
        For Each mask As String In info.resource.GetMasksList
            If everycolor.ContainsKey(mask) = True Then
                info.colors.Add(mask, everycolor(mask))
            Else
                info.colors.Add(mask, Nothing)
            End If
        Next

        info.offsets = New Dictionary(Of String, Point)
        For Each kvp As KeyValuePair(Of String, Point) In oldelement.offsets
            info.offsets.Add(kvp.Key, kvp.Value)
        Next

        ' The index is taken before Remove so the new element returns to the same slot: replacing
        ' Q in [P, Q, R] gives index 1, then [P, R], then [P, Q', R]. If oldelement isn't in the
        ' list, IndexOf gives -1 and Insert throws ArgumentOutOfRangeException.
        Dim index As Integer = _elements.IndexOf(oldelement)
        _elements.Remove(oldelement)
        _elements.Insert(index, info)

        _needSave = True

        Return info
    End Function

    ''' <summary>
    ''' The dirty flag is set only when a matching element was found; Remove takes out the first
    ''' match.
    ''' </summary>
    Public Sub RemoveElement(element As CharacterElement)
        If _elements.Contains(element) Then
            _elements.Remove(element)
            _needSave = True
        End If
    End Sub

    ''' <summary>
    ''' Collects each author once across all elements and sorts them with the default string
    ''' comparison; no elements give an empty list.
    ''' </summary>
    Public Function GetCredits() As List(Of String)
        Dim totalcredits As New List(Of String)

        For Each element As CharacterElement In _elements
            For Each author As String In element.resource.GetAuthors
                If totalcredits.Contains(author) = False Then totalcredits.Add(author)
            Next
        Next

        totalcredits.Sort()

        Return totalcredits
    End Function

    Public Function IsEmpty() As Boolean
        If _elements.Count = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    'Randomize stuff; add everything
    Public Sub Randomize(ByRef loadForm As frmLoading, category As genCategory, ByRef everywhere_colors As Dictionary(Of String, genGradientColor))
        ' Rebuilds the list from scratch: decides which parts of the category to fill, picks one
        ' random resource per filled part, then assigns a color to each of its masks. A new Random
        ' is created on each call.
        _random = New Random
        _needSave = True
        _elements = New List(Of CharacterElement)

        Dim accepted_parts As New List(Of String)
        Dim approved_setparts As New List(Of String)

        ' Set parts are excluded only when the rules' set file exists and really is a set file;
        ' otherwise approved_setparts stays empty and no part is excluded for that reason.
        Dim setfilename As String = generatorDatabase.GetRandomRules.GetSetPath
        If IO.File.Exists(setfilename) = True Then
            If Me.IsSetFile(setfilename) = True Then
                approved_setparts = generatorDatabase.GetRandomRules.GetSetParts
            End If
        End If

        'Check all parts.
        Dim partrules As Dictionary(Of String, genRandomizer.PartRandomRules) = generatorDatabase.GetRandomRules.GetPartRules

        For Each part As String In category.GetPartList
            ' Parts held by the random-rules set file are skipped here, and so are never put in
            ' accepted_parts.
            If approved_setparts.Contains(part) = False Then
                ' Defaults to refused, so a part with no entry in partrules is never filled.
                Dim refused_part As Boolean = True

                'If we have rules, check if the part can be added.
                If partrules.ContainsKey(part) Then
                    ' Next(1, 100) yields 1 to 99 and a roll above FillProbability refuses; with
                    ' FillProbability 30, rolls 1 to 30 accept, 30 chances in 99. A value of 0 or
                    ' less always refuses and 99 or more always accepts.
                    refused_part = _random.Next(1, 100) > partrules(part).FillProbability
                End If

                'If not, then add it.
                If refused_part = False Then
                    accepted_parts.Add(part)
                End If
            End If
        Next

        'Prepare a list of masks already used.
        Dim existing_masks As New Dictionary(Of String, genGradientColor)

        ' Only the mask keys carry over, not the character's current colors: the first element
        ' using such a mask draws a random gradient and later elements reuse it, keeping that mask
        ' consistent across elements.
        For Each mask As String In everywhere_colors.Keys
            existing_masks(mask) = Nothing
        Next

        ' Maps each accepted part to the resource keys it may draw from; a part with an empty list
        ' is left out of the character.
        Dim stuffToRandomize As Dictionary(Of String, List(Of String)) = generatorDatabase.GetPossibleRNDResources(category.GetName, accepted_parts)

        For Each part As String In stuffToRandomize.Keys
            If stuffToRandomize(part).Count > 0 Then

                ' Next(1, Count + 1) yields 1 to Count and the minus one makes it zero-based; with
                ' four candidates the roll is 1 to 4 and picks items 0 to 3.
                Dim get_resource As Integer = _random.Next(1, stuffToRandomize(part).Count + 1)
                Dim resource As genResource = generatorDatabase.GetResourceFromKey(stuffToRandomize(part).Item(get_resource - 1))

                Dim element_colors As New Dictionary(Of String, genGradientColor)

                Dim masklist As List(Of String) = resource.GetMasksList

                'Get random colors.
                For Each mask As String In masklist
                    If existing_masks.ContainsKey(mask) = True Then
                        ' If an earlier draw returned Nothing, the entry is still Nothing here and
                        ' this element draws again.
                        If existing_masks(mask) Is Nothing Then
                            existing_masks.Remove(mask)
                            existing_masks.Add(mask, RandomizeColor(mask))
                        End If

                        element_colors.Add(mask, existing_masks(mask))
                    Else
                        ' Masks the character didn't already have get an independent draw per
                        ' element, so two elements sharing such a mask can end with different
                        ' colors.
                        element_colors.Add(mask, RandomizeColor(mask))
                    End If
                Next

                ' Uses the category-mode overload, which neither updates a color map nor touches
                ' the dirty flag; the flag was already set at the start.
                AddElement(resource, category.GetName, part, element_colors)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Keeps the database gradients whose category the mask allows, then picks one uniformly or,
    ''' with equal weight, no color at all; Nothing also comes back when no gradient qualifies.
    ''' </summary>
    Private Function RandomizeColor(mask As String) As genGradientColor

        'Find the gradients compatible with the mask.
        Dim allowedGradients As New List(Of genGradientColor)
        Dim allowedCategories As List(Of String) = generatorDatabase.GetMask(mask).GetCategories
        Dim allGradients As List(Of genGradientColor) = generatorDatabase.GetGradients

        For i As Integer = 0 To allGradients.Count - 1
            If allowedCategories.Contains(allGradients(i).GetCategory) Then
                allowedGradients.Add(allGradients(i))
            End If
        Next

        If allowedGradients.Count > 0 Then
            'Then, get the random height of gradients
            Dim randindex As Integer = _random.Next(-1, allowedGradients.Count)

            If randindex > -1 Then
                Return allowedGradients(randindex)
            Else
                Return Nothing
            End If
        Else
            Return Nothing
        End If
    End Function

    'Add for category mode
    Public Sub AddElement(resource As genResource, category As String, part As String, randomColors As Dictionary(Of String, genGradientColor))
        ' The name is built as category\part\time key of the resource. randomColors is stored as
        ' the element's own dictionary rather than copied, and neither everycolor nor the dirty
        ' flag is touched.
        Dim info As New CharacterElement
        info.name = category & "\" & part & "\" & resource.GetTimeKey()
        info.resource = resource
        info.colors = randomColors
        info.offsets = New Dictionary(Of String, Point)
        _elements.Add(info)
    End Sub

    'Add for random mode
    Public Sub AddElement(resource As genResource, category As String, part As String, randomColors As Dictionary(Of String, genGradientColor), ByRef everycolor As Dictionary(Of String, genGradientColor))
        ' Same as the category-mode overload, then copies each of the resource's masks found in
        ' randomColors into everycolor, overwriting earlier values, Nothing included.
        Dim info As New CharacterElement
        info.name = category & "\" & part & "\" & resource.GetTimeKey()
        info.resource = resource
        info.colors = randomColors
        info.offsets = New Dictionary(Of String, Point)
        _elements.Add(info)

        'Add colors that appear here to the total list.
        Dim masklist As List(Of String) = info.resource.GetMasksList
        Dim masktotal As Integer = masklist.Count

        For i As Integer = 0 To masktotal - 1
            Dim key As String = masklist(i)
            ' Masks missing from randomColors leave everycolor unchanged for that key, and keys of
            ' randomColors that aren't masks of the resource are ignored.
            If info.colors.ContainsKey(key) = True Then
                If everycolor.ContainsKey(key) = True Then
                    everycolor(key) = info.colors(key)
                Else
                    everycolor.Add(key, info.colors(key))
                End If
            End If
        Next
    End Sub

    'Add for sheet mode
    Public Sub AddElement(resource As genResource, category As String, part As String, fg_offset As Point, randomColors As Dictionary(Of String, genGradientColor), ByRef everycolor As Dictionary(Of String, genGradientColor))
        ' As the random-mode overload, with the given Point stored as the element's only offset
        ' under the key "FG".
        Dim info As New CharacterElement
        info.name = category & "\" & part & "\" & resource.GetTimeKey()
        info.resource = resource
        info.colors = randomColors
        info.offsets = New Dictionary(Of String, Point)
        info.offsets.Add("FG", fg_offset)
        _elements.Add(info)

        'Add colors that appear here to the total list.
        Dim masklist As List(Of String) = info.resource.GetMasksList
        Dim masktotal As Integer = masklist.Count

        For i As Integer = 0 To masktotal - 1
            Dim key As String = masklist(i)
            If info.colors.ContainsKey(key) = True Then
                If everycolor.ContainsKey(key) = True Then
                    everycolor(key) = info.colors(key)
                Else
                    everycolor.Add(key, info.colors(key))
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Copies the flags and path and deep-copies every element through the private constructor, so
    ''' the clone's elements share no dictionaries with the original.
    ''' </summary>
    Public Function CloneDeep() As genCharacter
        Return New genCharacter(Cloned_isSet(), Cloned_needSave(), Cloned_saveFilePath(), Cloned_elements())
    End Function

    Private Function Cloned_isSet() As Boolean
        Return _isSet
    End Function

    Private Function Cloned_needSave() As Boolean
        Return _needSave
    End Function

    Private Function Cloned_saveFilePath() As String
        Return _saveFilePath
    End Function

    Private Function Cloned_elements() As List(Of CharacterElement)
        Dim toreturn As New List(Of CharacterElement)

        ' Declared once outside the loop, which works because Add stores a copy of the structure
        ' and each pass assigns fresh dictionaries, so stored entries never alias one another.
        Dim newchar As CharacterElement
        For Each character As CharacterElement In _elements
            newchar.name = character.name
            newchar.resource = character.resource.CloneDeep()

            newchar.offsets = New Dictionary(Of String, Point)
            For Each kvp As KeyValuePair(Of String, Point) In character.offsets
                newchar.offsets.Add(kvp.Key, New Point(kvp.Value.X, kvp.Value.Y))
            Next

            newchar.colors = New Dictionary(Of String, genGradientColor)
            For Each kvp As KeyValuePair(Of String, genGradientColor) In character.colors
                ' Uncolored masks stay Nothing in the copy; colored ones are cloned through the
                ' gradient's own CloneDeep.
                If kvp.Value Is Nothing Then
                    newchar.colors.Add(kvp.Key, Nothing)
                Else
                    newchar.colors.Add(kvp.Key, kvp.Value.CloneDeep())
                End If
            Next

            toreturn.Add(newchar)
        Next

        Return toreturn
    End Function

    ''' <summary>
    ''' Private and called by CloneDeep; it stores the given list itself without copying it.
    ''' </summary>
    Private Sub New(isSet As Boolean, needSave As Boolean, saveFilePath As String, elements As List(Of CharacterElement))
        _isSet = isSet
        _needSave = needSave
        _saveFilePath = saveFilePath
        _elements = elements
    End Sub
End Class
