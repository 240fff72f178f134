' Builds and queries the character generator's database: body parts, character categories, sprite
' templates with their layers, mask colors, gradient categories and randomizer rules.
' InitializeDatabaseForMZ fills the empty collections in a fixed order: parts, categories,
' templates, gradients and mask colors, randomizer rules, then the layer-to-part map, then a save.
' Templates and parts are joined through _layerPartAssoc, which maps a layer key to its part and
' must be rebuilt after layers or parts change. Template deletion and renaming also walk
' _resources, so resource files and template folders on disk stay in step with the template
' dictionary.
Imports System.IO

Partial Public Class genDatabase

#Region "Databases and Shortcuts"
    Public Sub InitializeDatabaseForMZ()
        ' Everything below uses raw Add calls and throwing creators, so this expects empty parts,
        ' categories, templates and mask colors; on a filled database _parts gets duplicate
        ' entries and CreateCategory then throws.
        _dbType = DATABASE_TYPE.MZ

#Region "Parts setup"
        _parts.Add("Body")
        _parts.Add("Face")
        _parts.Add("Front Hair")
        _parts.Add("Rear Hair")
        _parts.Add("Beard")
        _parts.Add("Ears")
        _parts.Add("Eyes")
        _parts.Add("Eyebrows")
        _parts.Add("Nose")
        _parts.Add("Mouth")
        _parts.Add("Facial Mark")
        _parts.Add("Beast Ears")
        _parts.Add("Tail")
        _parts.Add("Wing")
        _parts.Add("Clothing")
        _parts.Add("Cloak")
        _parts.Add("Accessory 1")
        _parts.Add("Accessory 2")
        _parts.Add("Glasses")

        Me.CreateCategory("Male")
        Me.CreateCategory("Female")
        Me.CreateCategory("Kid")

        ' Beard is the only part given to a single category; every other part goes to Male, Female
        ' and Kid alike.
        For Each part As String In _parts
            If part = "Beard" Then
                _categories("Male").AddPart(part)
            Else
                _categories("Male").AddPart(part)
                _categories("Female").AddPart(part)
                _categories("Kid").AddPart(part)
            End If
        Next
#End Region

#Region "Templates setup"
        'More templates than needed can be used to make things less repetitive, so you can, for example, separate body and accessories.
        Me.CreateTemplate("FG", "Face", 144, 144)
        ' Layer order is kept as written; the descriptions put front pieces such as the cloak's
        ' front part first and pieces behind the body last. Several layers may share one part, as
        ' Clothing1 and Clothing2 both do.
        With _templates("FG")
            .SetElementsPerSheet(4, 2)
            .SetColorMode(genTemplate.COLOR_MODE.Files)
            .AddLayer("AccB", "Accessory 2", "Accessory 2")
            .AddLayer("Glasses", "Glasses", "Glasses")
            .AddLayer("FrontHair", "Front Hair", "Front Hair")
            .AddLayer("Cloak1", "Cloak, front part", "Cloak")
            .AddLayer("AccA", "Accessory 1", "Accessory 1")
            .AddLayer("BeastEars", "Beast Ears", "Beast Ears")
            .AddLayer("Beard", "Beard", "Beard")
            .AddLayer("Clothing1", "Clothes, in front of the face", "Clothing")
            .AddLayer("Ears", "Ears", "Ears")
            .AddLayer("RearHair1", "Rear hair but in front of body", "Rear Hair")
            .AddLayer("Eyebrows", "Eyebrows", "Eyebrows")
            .AddLayer("Eyes", "Eyes", "Eyes")
            .AddLayer("FacialMark", "Facial Mark", "Facial Mark")
            .AddLayer("Nose", "Nose", "Nose")
            .AddLayer("Mouth", "Mouth", "Mouth")
            .AddLayer("Face", "Face", "Face")
            .AddLayer("Clothing2", "Clothes, below the face", "Clothing")
            .AddLayer("Body", "Neck and Shoulders", "Body")
            .AddLayer("Cloak2", "Cloak, rear part", "Cloak")
            .AddLayer("RearHair2", "Rear hear behind body", "Rear Hair")
        End With

        ' TV sits at y 144 with height 192, so its bottom edge is 336, which is exactly where TVD
        ' starts below.
        Me.CreateTemplate("TV", "Character", 144, 192)
        With _templates("TV")
            .SetScreenLocation(0, 144)
            .SetElementsPerSheet(4, 2)
            .SetColorMode(genTemplate.COLOR_MODE.Mask)
            .AddLayer("Wing1", "Wing, sprites facing up", "Wing")
            .AddLayer("AccB", "Accessory 2", "Accessory 2")
            .AddLayer("FrontHair1", "Front Hair, sprites facing down/left/right", "Front Hair")
            .AddLayer("AccA", "Accessory 1", "Accessory 1")
            .AddLayer("RearHair1", "Rear Hair, sprites facing up", "Rear Hair")
            .AddLayer("Glasses", "Glasses", "Glasses")
            .AddLayer("Ears", "Ears", "Ears")
            .AddLayer("BeastEars", "Beast Ears", "Beast Ears")
            .AddLayer("Cloak1", "Cloak, sprites facing up", "Cloak")
            .AddLayer("Tail1", "Tail, sprites facing up", "Tail")
            .AddLayer("Clothing1", "Clothing (arms), sprites facing left/right", "Clothing")
            .AddLayer("Beard1", "Beard, sprites facing down/left/right", "Beard")
            .AddLayer("Clothing2", "Clothing, all sprites", "Clothing")
            .AddLayer("RearHair2", "Rear Hair, sprites facing down/left/right", "Rear Hair")
            .AddLayer("FacialMark", "Facial Mark", "Facial Mark")
            .AddLayer("Body", "Body", "Body")
            .AddLayer("Beard2", "Beard, sprites facing up", "Beard")
            .AddLayer("FrontHair2", "Front Hair, sprites facing up", "Front Hair")
            .AddLayer("Tail2", "Tail, sprites facing down/left/right", "Tail")
            .AddLayer("Cloak2", "Cloak, sprites facing down/left/right", "Cloak")
            .AddLayer("Wing2", "Wing, sprites facing down/left/right", "Wing")
        End With

        Me.CreateTemplate("TVD", "Damage", 144, 48)
        With _templates("TVD")
            .SetScreenLocation(0, 336)
            .SetElementsPerSheet(4, 8)
            .SetColorMode(genTemplate.COLOR_MODE.Mask)
            .AddLayer("AccB", "Accessory 2", "Accessory 2")
            .AddLayer("FrontHair", "Front Hair", "Front Hair")
            .AddLayer("AccA", "Accessory 1", "Accessory 1")
            .AddLayer("Ears", "Ears", "Ears")
            .AddLayer("BeastEars", "Beast Ears", "Beast Ears")
            .AddLayer("RearHair", "Rear Hair", "Rear Hair")
            .AddLayer("Wing", "Wing", "Wing")
            .AddLayer("Glasses", "Glasses", "Glasses")
            .AddLayer("Cloak", "Cloak", "Cloak")
            .AddLayer("Tail", "Tail", "Tail")
            .AddLayer("Beard", "Beard", "Beard")
            .AddLayer("Clothing", "Clothing", "Clothing")
            .AddLayer("FacialMark", "Facial Mark", "Facial Mark")
            .AddLayer("Body", "Body", "Body")
        End With

        ' SV starts at x 144, to the right of the 144-wide column used by TV and TVD, and spans
        ' 576 by 384, reaching x 720 and y 384.
        Me.CreateTemplate("SV", "Battler", 576, 384)
        With _templates("SV")
            .SetScreenLocation(144, 0)
            .SetColorMode(genTemplate.COLOR_MODE.Mask)
            .AddLayer("AccB", "Accessory 2", "Accessory 2")
            .AddLayer("FrontHair", "Front Hair", "Front Hair")
            .AddLayer("AccA", "Accessory 1", "Accessory 1")
            .AddLayer("Glasses", "Glasses", "Glasses")
            .AddLayer("Ears", "Ears", "Ears")
            .AddLayer("BeastEars", "Beast Ears", "Beast Ears")
            .AddLayer("Cloak1", "Cloak, in front of clothes", "Cloak")
            .AddLayer("Clothing1", "Clothing, front arm", "Clothing")
            .AddLayer("Beard", "Beard", "Beard")
            .AddLayer("Clothing2", "Clothing, body", "Clothing")
            .AddLayer("RearHair1", "Rear Hair", "Rear Hair")
            .AddLayer("FacialMark", "Facial Mark", "Facial Mark")
            ' The key is lowercase "body" here, unlike "Body" in the other templates; the
            ' dictionaries compare case-sensitively, so it is a separate layer key, though it
            ' names the same part.
            .AddLayer("body", "Body", "Body")
            .AddLayer("Tail", "Tail", "Tail")
            .AddLayer("Cloak2", "Cloak, behind the body", "Cloak")
            .AddLayer("Wing", "Wing", "Wing")
        End With
#End Region

#Region "Gradients setup"
        ' Every gradient category that the mask colors below refer to (Skin, Eyes, Hair, Clothes)
        ' is added here; "Other" is registered but not used by any mask color in this setup.
        Me.AddGradientCategory("Skin")
        Me.AddGradientCategory("Eyes")
        Me.AddGradientCategory("Clothes")
        Me.AddGradientCategory("Hair")
        Me.AddGradientCategory("Other")

        ' Each mask color repeats its dictionary key as its own key, then takes a display name, an
        ' RGB triple, a flag and the gradient categories it draws from; Dictionary.Add throws if a
        ' key repeats.
        _maskcolors.Add("MZ_Skin", New genMaskColor("MZ_Skin", "Skin color", 249, 193, 157, True, {"Skin"}.ToList))
        _maskcolors.Add("MZ_Eyes", New genMaskColor("MZ_Eyes", "Eyes color", 44, 128, 203, True, {"Eyes"}.ToList))
        _maskcolors.Add("MZ_Hair1", New genMaskColor("MZ_Hair1", "Hair color 1", 252, 203, 10, True, {"Hair"}.ToList))
        _maskcolors.Add("MZ_Hair2", New genMaskColor("MZ_Hair2", "Hair color 2", 184, 146, 197, False, {"Hair"}.ToList))
        _maskcolors.Add("MZ_FMark", New genMaskColor("MZ_FMark", "Facial Mark color", 0, 146, 150, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_BEar", New genMaskColor("MZ_BEar", "Beast Ear color", 211, 206, 199, False, {"Hair"}.ToList))
        _maskcolors.Add("MZ_Cloth1", New genMaskColor("MZ_Cloth1", "Clothing color 1", 174, 134, 130, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_Cloth2", New genMaskColor("MZ_Cloth2", "Clothing color 2", 254, 157, 30, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_Cloth3", New genMaskColor("MZ_Cloth3", "Clothing color 3", 28, 118, 208, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_Cloth4", New genMaskColor("MZ_Cloth4", "Clothing color 4", 217, 164, 4, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_Cloak1", New genMaskColor("MZ_Cloak1", "Cloak color 1", 216, 172, 0, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_Cloak2", New genMaskColor("MZ_Cloak2", "Cloak color 2", 163, 7, 8, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_AccA1", New genMaskColor("MZ_AccA1", "Accessory A color 1", 211, 206, 194, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_AccA2", New genMaskColor("MZ_AccA2", "Accessory A color 2", 218, 52, 110, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_AccA3", New genMaskColor("MZ_AccA3", "Accessory A color 3", 164, 201, 17, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_AccB1", New genMaskColor("MZ_AccB1", "Accessory B color 1", 199, 132, 7, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_AccB2", New genMaskColor("MZ_AccB2", "Accessory B color 2", 192, 211, 210, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_AccB3", New genMaskColor("MZ_AccB3", "Accessory B color 3", 65, 85, 182, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_AccB4", New genMaskColor("MZ_AccB4", "Accessory B color 4", 186, 59, 69, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_Glasses1", New genMaskColor("MZ_Glasses1", "Glasses color 1", 153, 153, 153, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_Glasses2", New genMaskColor("MZ_Glasses2", "Glasses color 2", 204, 186, 210, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_Glasses3", New genMaskColor("MZ_Glasses3", "Glasses color 3", 96, 126, 75, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_Tail", New genMaskColor("MZ_Tail", "Tail color", 230, 214, 189, False, {"Hair"}.ToList))
        _maskcolors.Add("MZ_Wing", New genMaskColor("MZ_Wing", "Wing color", 167, 214, 214, False, {"Clothes"}.ToList))
        _maskcolors.Add("MZ_Undies", New genMaskColor("MZ_Undies", "Undergarments color", 79, 65, 60, False, {"Clothes"}.ToList))
#End Region

#Region "Randomizer setup"
        ' Exactly one rule is set per entry in _parts, with matching names, so all 19 parts are
        ' covered; the numbers go to _randomRules unchanged.
        _randomRules.SetPartRule("Body", 100)
        _randomRules.SetPartRule("Face", 100)
        _randomRules.SetPartRule("Front Hair", 100)
        _randomRules.SetPartRule("Rear Hair", 100)
        _randomRules.SetPartRule("Beard", 10)
        _randomRules.SetPartRule("Ears", 100)
        _randomRules.SetPartRule("Eyes", 100)
        _randomRules.SetPartRule("Eyebrows", 100)
        _randomRules.SetPartRule("Nose", 100)
        _randomRules.SetPartRule("Mouth", 100)
        _randomRules.SetPartRule("Facial Mark", 10)
        _randomRules.SetPartRule("Beast Ears", 10)
        _randomRules.SetPartRule("Tail", 5)
        _randomRules.SetPartRule("Wing", 5)
        _randomRules.SetPartRule("Clothing", 100)
        _randomRules.SetPartRule("Cloak", 50)
        _randomRules.SetPartRule("Accessory 1", 50)
        _randomRules.SetPartRule("Accessory 2", 50)
        _randomRules.SetPartRule("Glasses", 5)
#End Region

        ' Runs after all templates exist so the map covers every layer key defined above.
        Me.AssociateLayersAndParts()

        Me.SaveDatabaseAfterInit()
    End Sub

    ''' <summary>
    ''' Names are unique; a repeated name throws rather than replacing the existing category.
    ''' </summary>
    Public Sub CreateCategory(name As String)
        If Not _categories.ContainsKey(name) Then
            _categories.Add(name, New genCategory(name))
        Else
            Throw New Exception("SEVERE - genDatabase.CreateCategory: Category already exists!")
        End If
    End Sub

    ''' <summary>
    ''' Returns a new list of keys, so callers can change it without touching _categories.
    ''' </summary>
    Public Function GetCategoryList() As List(Of String)
        Dim returnlist As New List(Of String)
        For Each cat In _categories
            returnlist.Add(cat.Key)
        Next
        Return returnlist
    End Function

    ''' <summary>
    ''' Throws for an unknown key instead of returning Nothing, so callers should check
    ''' GetCategoryList first when unsure.
    ''' </summary>
    Public Function GetCategory(key As String) As genCategory
        If _categories.ContainsKey(key) Then
            Return _categories(key)
        Else
            Throw New Exception("SEVERE - genDatabase.GetCategory: Category " & key & " doesn't exist!")
        End If
    End Function

    ''' <summary>
    ''' Replaces the dictionary rather than clearing it, so a category obtained earlier stays usable
    ''' but is no longer held by the database.
    ''' </summary>
    Public Sub ClearCategories()
        _categories = New Dictionary(Of String, genCategory)
    End Sub

    Public Sub ClearParts()
        _parts = New List(Of String)
    End Sub

    ''' <summary>
    ''' A missing key is ignored silently.
    ''' </summary>
    Public Sub RemoveCategory(key As String)
        If _categories.ContainsKey(key) Then
            _categories.Remove(key)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the raw Add calls in InitializeDatabaseForMZ, this skips a name already present.
    ''' </summary>
    Public Sub AddPart(name As String)
        If Not _parts.Contains(name) Then
            _parts.Add(name)
        End If
    End Sub
#End Region

#Region "Template Handling"
    ''' <summary>
    ''' Finds the smallest left and top edges and the largest right and bottom edges over all
    ''' templates. With the MZ setup, TV, TVD and SV give x from 0 to 720 (144+576) and y up to 384
    ''' (336+48 and 0+384). With no templates, xmin and ymin stay at Integer.MaxValue and the maxima
    ''' stay 0.
    ''' </summary>
    Public Sub CalculateTemplatesArea()
        Dim xmin As Integer = Integer.MaxValue
        Dim xmax As Integer = 0

        Dim ymin As Integer = Integer.MaxValue
        Dim ymax As Integer = 0

        For Each template In _templates.Values
            xmin = Math.Min(xmin, template.GetX)
            ymin = Math.Min(ymin, template.GetY)

            xmax = Math.Max(xmax, template.GetX + template.GetWidth)
            ymax = Math.Max(ymax, template.GetY + template.GetHeight)
        Next

        ' The largest right and bottom edges are passed as the third and fourth arguments, which
        ' Drawing.Rectangle reads as width and height.
        _templatesRectangle = New Drawing.Rectangle(xmin, ymin, xmax, ymax)
    End Sub

    ''' <summary>
    ''' Creates the template's resource folder when it is missing, so files can be stored for it
    ''' right away; a repeated key throws before anything touches the disk.
    ''' </summary>
    Public Sub CreateTemplate(key As String, name As String, width As Integer, height As Integer)
        If Not _templates.ContainsKey(key) Then
            Dim template = New genTemplate(key, name, width, height)
            _templates.Add(key, template)
            If Not Directory.Exists(template.GetResourcePath) Then
                Directory.CreateDirectory(template.GetResourcePath)
            End If
        Else
            Throw New Exception("SEVERE - genDatabase.CreateTemplate: Template already exists!")
        End If
    End Sub

    ''' <summary>
    ''' Same as the overload above, but takes an already built template and uses its own key.
    ''' </summary>
    Public Sub CreateTemplate(new_template As genTemplate)
        If Not _templates.ContainsKey(new_template.GetKey) Then
            _templates.Add(new_template.GetKey, new_template)
            If Not Directory.Exists(new_template.GetResourcePath) Then
                Directory.CreateDirectory(new_template.GetResourcePath)
            End If
        Else
            Throw New Exception("SEVERE - genDatabase.CreateTemplate: Template " & new_template.GetKey & " already exists!")
        End If
    End Sub
    ''' <summary>
    ''' Gets the amount of templates
    ''' </summary>
    Public Function GetTemplateCount() As Integer
        Return _templates.Count
    End Function

    ''' <summary>
    ''' Gets a list of template keys.
    ''' </summary>
    Public Function GetTemplateList() As List(Of String)
        Dim returnlist As New List(Of String)
        For Each template In _templates
            returnlist.Add(template.Key)
        Next
        Return returnlist
    End Function

    Public Function GetTemplate(key As String) As genTemplate
        If _templates.ContainsKey(key) Then
            Return _templates(key)
        Else
            Throw New Exception("SEVERE - genDatabase.Template: Template " & key & " doesn't exist!")
        End If
    End Function

    ''' <summary>
    ''' Returns the live dictionary, so changes made by callers change the database directly.
    ''' </summary>
    Public Function GetTemplates() As Dictionary(Of String, genTemplate)
        Return _templates
    End Function

    ''' <summary>
    ''' Returns Nothing when there are no templates; otherwise the first key in the dictionary's
    ''' enumeration order.
    ''' </summary>
    Public Function GetFirstTemplateKey() As String
        If _templates.Count > 0 Then
            Return _templates.First.Key
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' A dictionary obtained earlier from GetTemplates keeps its old contents after this.
    ''' </summary>
    Public Sub ClearTemplates()
        _templates = New Dictionary(Of String, genTemplate)
    End Sub

    ''' <summary>
    ''' Removes every resource file tied to the template, deletes resources left with no files, then
    ''' removes the template's folder. The entry in _templates itself is not removed here.
    ''' </summary>
    Public Sub DeleteTemplate(tkey As String)
        Dim EmptyKeys As New List(Of String)
        For Each resourcegroup In _resources
            Dim RemoveList As New List(Of genResource.RESOURCE_FILE_DATA)
            For Each filedata In resourcegroup.Value.GetFiles
                If filedata.TemplateKey = tkey Then
                    RemoveList.Add(filedata)
                End If
            Next
            ' Removal runs after the scan so the file list isn't changed while it is being
            ' enumerated.
            For Each removedata In RemoveList
                resourcegroup.Value.RemoveFile(removedata)
            Next
            If resourcegroup.Value.GetFiles.Count = 0 Then
                EmptyKeys.Add(resourcegroup.Key)
            End If
        Next
        ' Empty resources are deleted only after the loop over _resources has finished, so that
        ' loop isn't disturbed by the deletion.
        For Each key In EmptyKeys
            Me.DeleteEmptyResource(key)
        Next
        SafeDirectoryRemoval(modMain.GetResourceFolder() & tkey)
    End Sub

    ''' <summary>
    ''' Like DeleteTemplate but limited to one layer of one template; both keys must match, and the
    ''' template folder is kept.
    ''' </summary>
    Public Sub DeleteTemplateLayer(tkey As String, lkey As String)
        Dim EmptyKeys As New List(Of String)
        For Each resourcegroup In _resources
            Dim RemoveList As New List(Of genResource.RESOURCE_FILE_DATA)
            For Each filedata In resourcegroup.Value.GetFiles
                If filedata.TemplateKey = tkey And filedata.LayerKey = lkey Then
                    RemoveList.Add(filedata)
                End If
            Next
            For Each removedata In RemoveList
                resourcegroup.Value.RemoveFile(removedata)
            Next
            If resourcegroup.Value.GetFiles.Count = 0 Then
                EmptyKeys.Add(resourcegroup.Key)
            End If
        Next
        For Each key In EmptyKeys
            Me.DeleteEmptyResource(key)
        Next
    End Sub

    ''' <summary>
    ''' Each resource renames its own references; _layerPartAssoc isn't rebuilt here.
    ''' </summary>
    Public Sub ModifyTemplateLayer(tkey As String, old_lkey As String, new_lkey As String)
        For Each resource In _resources.Values
            resource.ModifyTemplateLayer(tkey, old_lkey, new_lkey)
        Next
    End Sub

    ''' <summary>
    ''' Only resources and the folder on disk are rekeyed; the entry in _templates keeps its old
    ''' key. RenameDirectory throws if the old folder is missing or the new name is already taken.
    ''' </summary>
    Public Sub ChangeTemplateKey(oldkey As String, newkey As String)
        For Each resource In _resources.Values
            resource.ChangeTemplateKey(oldkey, newkey)
        Next
        My.Computer.FileSystem.RenameDirectory(modMain.GetResourceFolder & oldkey, newkey)
    End Sub

    ''' <summary>
    ''' Same cleanup as DeleteTemplate, but the template's folder on disk is left in place.
    ''' </summary>
    Public Sub DeleteResourceFilesFromTemplate(tkey As String)
        Dim EmptyResources As List(Of String)
        EmptyResources = New List(Of String)
        For Each resourcegroup In _resources
            Dim RemoveList As New List(Of genResource.RESOURCE_FILE_DATA)
            For Each filedata In resourcegroup.Value.GetFiles
                If filedata.TemplateKey = tkey Then
                    RemoveList.Add(filedata)
                End If
            Next
            For Each removedata In RemoveList
                resourcegroup.Value.RemoveFile(removedata)
            Next
            If resourcegroup.Value.GetFiles.Count = 0 Then
                EmptyResources.Add(resourcegroup.Key)
            End If
        Next
        For Each key In EmptyResources
            Me.DeleteEmptyResource(key)
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds the map from scratch. A layer key found in several templates keeps the part from
    ''' the first template enumerated; AccB, for example, appears in all four MZ templates and
    ''' always maps to Accessory 2, so the choice makes no difference there.
    ''' </summary>
    Public Sub AssociateLayersAndParts()
        _layerPartAssoc = New Dictionary(Of String, String)
        For Each template In _templates
            For Each layer In template.Value.GetLayerList
                If Not _layerPartAssoc.ContainsKey(layer) Then
                    _layerPartAssoc.Add(layer, template.Value.GetLayerData(layer).GetAssociatedPart)
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Tests every template, and the last one that contains the point wins where templates overlap;
    ''' returns an empty string when none does.
    ''' </summary>
    Public Function GetTemplateKeyAtCoordinates(x As Integer, y As Integer, Optional zoom_factor As Double = 1) As String
        Dim returntemplate As genTemplate = Nothing

        For Each template In _templates.Values
            If template.AreCoordinatesInTemplate(x, y, zoom_factor) Then
                returntemplate = template
            End If
        Next

        If returntemplate IsNot Nothing Then
            Return returntemplate.GetKey
        Else
            Return ""
        End If
    End Function

    Public Function TemplatesContainKey(key As String) As Boolean
        Return _templates.ContainsKey(key)
    End Function

    ''' <summary>
    ''' Only template layers are changed; _layerPartAssoc keeps the old part until
    ''' AssociateLayersAndParts runs again.
    ''' </summary>
    Public Sub ModifyAllTemplateLayersAssociatedParts(oldpart As String, newpart As String)
        For Each template In _templates.Values
            For Each layer In template.GetLayerList
                If template.GetLayerData(layer).GetAssociatedPart = oldpart Then
                    template.SetLayerAssociatedPart(layer, newpart)
                End If
            Next
        Next
    End Sub
#End Region

#Region "Parts Handling"
    ''' <summary>
    ''' Case-sensitive, as List.Contains uses default string equality.
    ''' </summary>
    Public Function PartExists(part As String) As Boolean
        Return _parts.Contains(part)
    End Function

    ''' <summary>
    ''' Returns the live list, not a copy.
    ''' </summary>
    Public Function GetPartList() As List(Of String)
        Return _parts
    End Function

    ''' <summary>
    ''' Throws KeyNotFoundException for a layer that is not in the map, for example one added after
    ''' the last AssociateLayersAndParts.
    ''' </summary>
    Public Function GetPartFromLayer(layer As String) As String
        Return _layerPartAssoc(layer)
    End Function

    ''' <summary>
    ''' Only the stored keys are lowercased, so the argument must already be lowercase. Both "Body"
    ''' and SV's "body" match "body", and the last match wins; returns an empty string when nothing
    ''' matches.
    ''' </summary>
    Public Function GetPartFromLCaseLayer(layer As String) As String
        Dim returnpart As String = ""
        For Each assoc In _layerPartAssoc
            If LCase(assoc.Key) = layer Then
                returnpart = assoc.Value
            End If
        Next
        Return returnpart
    End Function
#End Region

#Region "Gradients Handling"
    ''' <summary>
    ''' Clears the same list instance, so a list obtained earlier from GetGradients becomes empty
    ''' too.
    ''' </summary>
    Public Sub ClearGradients()
        _gradients.Clear()
    End Sub

    Public Sub ClearGradientCategory()
        _gradientsCategories.Clear()
    End Sub

    ''' <summary>
    ''' Duplicate names are skipped, so calling it twice with the same category is harmless.
    ''' </summary>
    Public Sub AddGradientCategory(category As String)
        If Not _gradientsCategories.Contains(category) Then
            _gradientsCategories.Add(category)
        End If
    End Sub

    ''' <summary>
    ''' Both category and color string must match; the scan doesn't stop early and only reports
    ''' whether any match exists.
    ''' </summary>
    Public Function GradientsContain(category As String, color_string As String) As Boolean
        Dim found As Boolean = False
        For Each col In _gradients
            If col.GetCategory = category And col.GetColorString = color_string Then
                found = True
            End If
        Next
        Return found
    End Function

    ''' <summary>
    ''' Returns the last gradient matching both category and color string, or Nothing if none does.
    ''' </summary>
    Public Function GetGradientFromString(category As String, color_string As String) As genGradientColor
        Dim returncol As genGradientColor = Nothing
        For Each col In _gradients
            If col.GetCategory = category And col.GetColorString = color_string Then
                returncol = col
            End If
        Next
        Return returncol
    End Function

    ''' <summary>
    ''' Matches on name only, across all categories; the last match wins, and the result is Nothing
    ''' when there is none.
    ''' </summary>
    Public Function GetGradientFromName(name As String) As genGradientColor
        Dim returncol As genGradientColor = Nothing
        For Each col In _gradients
            If col.GetName = name Then
                returncol = col
            End If
        Next
        Return returncol
    End Function

    ''' <summary>
    ''' Returns the live list, so callers see and make changes in place.
    ''' </summary>
    Public Function GetGradients() As List(Of genGradientColor)
        Return _gradients
    End Function

    Public Function GetGradientsCategories() As List(Of String)
        Return _gradientsCategories
    End Function
#End Region

End Class
