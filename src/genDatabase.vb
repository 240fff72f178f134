' Holds the generator's database in memory: body parts, character categories, sprite templates
' with their layers, mask colors, gradient categories, randomizer rules and a part-to-layer map.
' The constructor leaves every collection empty and marks the database Custom, then one of the two
' Initialize methods fills it. Both end by calling SaveDatabaseAfterInit, which writes categories,
' templates, mask colors, gradients and randomizer rules to five .dat files in the database
' folder. InitializeDatabaseForMV works in a fixed order: parts first, then categories and
' templates that refer to them by name, gradient categories before the mask colors that name them,
' then random rules, the part-layer association and finally the save.
Partial Public Class genDatabase
    ''' <summary>
    ''' Custom from the constructor and InitializeDatabaseForCustom, MV only after
    ''' InitializeDatabaseForMV.
    ''' </summary>
    Private _dbType As DATABASE_TYPE
    ''' <summary>
    ''' Read from GetDatabaseFolder once at construction; SaveDatabaseAfterInit calls
    ''' GetDatabaseFolder again for its file paths instead of using this field.
    ''' </summary>
    Private _dbPath As String

    ''' <summary>
    ''' Holds one value per part name, filled through SetPartRule and written to randomizer.dat.
    ''' </summary>
    Private _randomRules As genRandomizer

    'RMXG database data
    Private _parts As List(Of String)
    ''' <summary>
    ''' Keyed by the name given to CreateCategory, so lookups such as _categories("Male") only work
    ''' after that call.
    ''' </summary>
    Private _categories As Dictionary(Of String, genCategory)
    ''' <summary>
    ''' Keyed by the template id given to CreateTemplate, such as "FG" or "SV".
    ''' </summary>
    Private _templates As Dictionary(Of String, genTemplate)
    ''' <summary>
    ''' The key is always the same string as the id passed first to the genMaskColor constructor,
    ''' such as "MV_Skin".
    ''' </summary>
    Private _maskcolors As Dictionary(Of String, genMaskColor)

    ''' <summary>
    ''' Includes image resources used by the program.
    ''' </summary>
    Private _resources As Dictionary(Of String, genResource)

    ''' <summary>
    ''' Only _gradientsCategories is filled by the initializers here; the mask colors name these
    ''' categories, so they must exist first.
    ''' </summary>
    Private _gradients As List(Of genGradientColor)
    Private _gradientsCategories As List(Of String)

    ''' <summary>
    ''' A dictionary that defines which layers can the parts be drawn.
    ''' The key is the part, based on genDatabase._parts, and the value is the layer based on genDatabase._maskcolors
    ''' </summary>
    Private _layerPartAssoc As Dictionary(Of String, String)

    ''' <summary>
    ''' Starts as an empty rectangle at the origin.
    ''' </summary>
    Private _templatesRectangle As Rectangle

    ''' <summary>
    ''' Every collection starts empty, so a new database has no parts, categories or templates until
    ''' one of the Initialize methods runs.
    ''' </summary>
    Sub New()
        _dbPath = GetDatabaseFolder()
        _dbType = DATABASE_TYPE.Custom

        'The following information is stored in the database
        _parts = New List(Of String)
        _categories = New Dictionary(Of String, genCategory)
        _templates = New Dictionary(Of String, genTemplate)
        _maskcolors = New Dictionary(Of String, genMaskColor)

        _resources = New Dictionary(Of String, genResource)

        _gradients = New List(Of genGradientColor)
        _gradientsCategories = New List(Of String)

        _randomRules = New genRandomizer()
        _layerPartAssoc = New Dictionary(Of String, String)
        _templatesRectangle = New Rectangle(0, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Writes to fixed file names under the database folder, so saving again replaces whatever
    ''' those five files held. The parts list and resources are not among the files written.
    ''' </summary>
    Sub SaveDatabaseAfterInit()

        Dim catWriter = GetSafeStreamWriter(GetDatabaseFolder() & "category.dat")
        Dim tempWriter = GetSafeStreamWriter(GetDatabaseFolder() & "template.dat")
        Dim maskWriter = GetSafeStreamWriter(GetDatabaseFolder() & "maskcolors.dat")
        Dim gradWriter = GetSafeStreamWriter(GetDatabaseFolder() & "gradient.dat")

        Dim randWriter = GetSafeStreamWriter(GetDatabaseFolder() & "randomizer.dat")

        ' All five writers must open before any file is written. If one is Nothing, none of the
        ' five is saved, those that opened are closed and ErrorSavingDatabase runs instead.
        If catWriter IsNot Nothing And tempWriter IsNot Nothing And maskWriter IsNot Nothing And gradWriter IsNot Nothing And randWriter IsNot Nothing Then
            ' Each Save method gets its own writer; the five writes run in this fixed order, all
            ' after every writer has opened.
            SaveCategoryDatabase(catWriter)
            SaveTemplateDatabase(tempWriter)
            SaveMaskcolorsDatabase(maskWriter)
            SaveGradientDatabase(gradWriter)
            SaveRandomizerDatabase(randWriter)
        Else
            ' The array literal may hold Nothing entries for writers that failed to open, so each
            ' one is checked before Close.
            For Each writer In {catWriter, tempWriter, maskWriter, gradWriter, randWriter}
                If writer IsNot Nothing Then writer.Close()
            Next
            ' Runs after the opened writers are closed, so no file handle is left open when the
            ' error is reported.
            ErrorSavingDatabase()
        End If
    End Sub

    ''' <summary>
    ''' Makes sure that the custom database has the basic predefined colors.
    ''' See InitializeDatabaseForMV() to understand what you get, then later check out genMaskColor and genGradientColor to understand their actual purpose.
    ''' </summary>
    Sub InitializeDatabaseForCustom()
        ' Unlike the MV setup, this adds no parts, categories, templates, mask colors or random
        ' rules; only the single gradient category below is created before saving.
        _dbType = DATABASE_TYPE.Custom

        ''Since gradients is only used when making new categories, this is the only category from MV's database's that's missing.
        AddGradientCategory("Other")

        'Save the database data
        SaveDatabaseAfterInit()
    End Sub

    ''' <summary>
    ''' Makes sure that the custom database has the basic predefined parts, categories and templates that should be found in the mainline game.
    ''' More details:
    '''   * Creates the the parts: _database.parts
    '''   * Creates the maskcolors _database.maskcolors
    '''   * Creates the categories: _database.categories
    '''   * Creates the templates: _database.templates
    '''   * Creates gradient categories _database.gradients
    ''' </summary>
    ''' <remarks>
    ''' The index at _parts is EXTREMELY important as it affects how parts are displayed in the panel.
    ''' </remarks>
    Sub InitializeDatabaseForMV()

        _dbType = DATABASE_TYPE.MV

        'Set default parts: must be exactly in order
        _parts.Add("Body")
        ' Body gets index 0, Face index 1 and so on, down to Glasses at index 18, nineteen parts
        ' in all.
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

        'Create categories
        CreateCategory("Male")
        CreateCategory("Female")
        CreateCategory("Kid")

        'Add a choice to each part
        For Each iPart In _parts
            ' Beard goes only to Male, so Male ends with all 19 parts while Female and Kid get 18.
            ' Any part not named here falls to Case Else and is added to all three categories.
            Select Case iPart
                Case "Beard"
                    _categories("Male").AddPart(iPart)
                Case Else
                    _categories("Male").AddPart(iPart)
                    _categories("Female").AddPart(iPart)
                    _categories("Kid").AddPart(iPart)
            End Select
        Next

        'Create templates
        CreateTemplate("FG", "Face", 144, 144)
        ' Each AddLayer takes a layer id, a display label and a part name, and the part name must
        ' match an entry in _parts. One part can feed several layers, as Cloak does here through
        ' Cloak1 and Cloak2. FG is the only template set to COLOR_MODE.Files; TV, TVD and SV use
        ' Mask.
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

        ' The screen location (0, 144) puts TV directly below FG, since 144 is the last number
        ' given to FG's CreateTemplate.
        CreateTemplate("TV", "Character", 144, 192)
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

        ' The y of 336 equals 144 plus 192, the last numbers given to FG and TV, so TVD sits below
        ' both. It also gets 4 by 8 elements per sheet, where FG and TV get 4 by 2.
        CreateTemplate("TVD", "Damage", 144, 48)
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

        ' The x of 144 places SV beside the FG/TV/TVD column. SV is the only template here with no
        ' SetElementsPerSheet call.
        CreateTemplate("SV", "Battler", 576, 384)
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
            .AddLayer("body", "Body", "Body")
            .AddLayer("Tail", "Tail", "Tail")
            .AddLayer("Cloak2", "Cloak, behind the body", "Cloak")
            .AddLayer("Wing", "Wing", "Wing")

        End With

        'Setup gradients
        AddGradientCategory("Skin")
        ' These names must match the gradient category names listed in the mask colors below:
        ' Skin, Eyes, Hair and Clothes. Other is not used by any MV mask color.
        AddGradientCategory("Eyes")
        AddGradientCategory("Clothes")
        AddGradientCategory("Hair")
        AddGradientCategory("Other")

        'Setup masked colors
        _maskcolors.Add("MV_Skin", New genMaskColor("MV_Skin", "Skin color", 249, 193, 157, True, {"Skin"}.ToList))
        ' Each mask color takes its key, a label, three 0 to 255 color values, a Boolean and a
        ' list of gradient categories. The Boolean is True only for MV_Skin, MV_Eyes and MV_Hair1.
        ' Dictionary.Add throws on a duplicate key, so running this setup twice on the same
        ' instance fails here.
        _maskcolors.Add("MV_Eyes", New genMaskColor("MV_Eyes", "Eyes color", 44, 128, 203, True, {"Eyes"}.ToList))
        _maskcolors.Add("MV_Hair1", New genMaskColor("MV_Hair1", "Hair color 1", 252, 203, 10, True, {"Hair"}.ToList))
        _maskcolors.Add("MV_Hair2", New genMaskColor("MV_Hair2", "Hair color 2", 184, 146, 197, False, {"Hair"}.ToList))
        _maskcolors.Add("MV_FMark", New genMaskColor("MV_FMark", "Facial Mark color", 0, 146, 150, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_BEar", New genMaskColor("MV_BEar", "Beast Ear color", 211, 206, 199, False, {"Hair"}.ToList))
        _maskcolors.Add("MV_Cloth1", New genMaskColor("MV_Cloth1", "Clothing color 1", 174, 134, 130, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_Cloth2", New genMaskColor("MV_Cloth2", "Clothing color 2", 254, 157, 30, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_Cloth3", New genMaskColor("MV_Cloth3", "Clothing color 3", 28, 118, 208, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_Cloth4", New genMaskColor("MV_Cloth4", "Clothing color 4", 217, 164, 4, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_Cloak1", New genMaskColor("MV_Cloak1", "Cloak color 1", 216, 172, 0, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_Cloak2", New genMaskColor("MV_Cloak2", "Cloak color 2", 163, 7, 8, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_AccA1", New genMaskColor("MV_AccA1", "Accessory A color 1", 211, 206, 194, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_AccA2", New genMaskColor("MV_AccA2", "Accessory A color 2", 218, 52, 110, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_AccA3", New genMaskColor("MV_AccA3", "Accessory A color 3", 164, 201, 17, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_AccB1", New genMaskColor("MV_AccB1", "Accessory B color 1", 199, 132, 7, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_AccB2", New genMaskColor("MV_AccB2", "Accessory B color 2", 192, 211, 210, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_AccB3", New genMaskColor("MV_AccB3", "Accessory B color 3", 65, 85, 182, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_AccB4", New genMaskColor("MV_AccB4", "Accessory B color 4", 186, 59, 69, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_Glasses1", New genMaskColor("MV_Glasses1", "Glasses color 1", 153, 153, 153, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_Glasses2", New genMaskColor("MV_Glasses2", "Glasses color 2", 204, 186, 210, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_Glasses3", New genMaskColor("MV_Glasses3", "Glasses color 3", 96, 126, 75, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_Tail", New genMaskColor("MV_Tail", "Tail color", 230, 214, 189, False, {"Hair"}.ToList))
        _maskcolors.Add("MV_Wing", New genMaskColor("MV_Wing", "Wing color", 167, 214, 214, False, {"Clothes"}.ToList))
        _maskcolors.Add("MV_Undies", New genMaskColor("MV_Undies", "Undergarments color", 79, 65, 60, False, {"Clothes"}.ToList))

        ' One rule per part, using the same names as _parts. Core parts such as Body and Face get
        ' 100, Cloak and both accessories get 50, Beard, Facial Mark and Beast Ears get 10, and
        ' Tail, Wing and Glasses get 5.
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

        ' Runs only after parts, templates and mask colors all exist, since _layerPartAssoc maps
        ' part names to mask color keys. It also runs before the save, so the association is in
        ' place when the files are written.
        AssociateLayersAndParts()

        'Save the database data
        SaveDatabaseAfterInit()
    End Sub


End Class
