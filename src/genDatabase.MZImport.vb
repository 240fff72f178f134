' Imports a folder of layered character images and gradient strips into the generator's resource
' and gradient databases. ImportMZFolder walks each template folder except "Variation", then its
' category subfolders, and parses each file name into template ID, layer ID, index and suffix. It
' registers accepted files in the shared _resources dictionary and queues their copies; after the
' scan it copies everything in one parallel batch and saves resources.dat, then reads four
' gradient images into _gradients and saves gradient.dat. The mask-key lookups turn a numeric
' suffix into a key from _maskcolors, and the layer-to-icon mappers build icon file names. The two
' header checks read the start of a binary file to recognise its format.
Partial Public Class genDatabase

    ''' <summary>
    ''' lbl must not be Nothing, since its Text is set unconditionally; pbar may be Nothing, and
    ''' then every progress update is skipped. Both output writers are opened before anything else,
    ''' and the import runs only when the resources writer was obtained.
    ''' </summary>
    Public Sub ImportMZFolder(path As String, pbar As ProgressBar, lbl As Label)
        Dim resourceWriter As IO.StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "resources.dat")
        Dim gradWriter As IO.StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "gradient.dat")

        Dim usepbar As Boolean

        If resourceWriter IsNot Nothing Then
            ' A trailing backslash is added so that later concatenations such as path &
            ' "Variation\" and path & "grad_skin.png" form valid paths; a path already ending in
            ' "\" is left as is.
            If Microsoft.VisualBasic.Right(path, 1) <> "\" Then path = path & "\"

            usepbar = (pbar IsNot Nothing)
            Dim createdResources As New List(Of String)

            ' This first pass only counts files to size the progress bar. It visits the same
            ' folders as the import pass, so ifile ends at maxfiles; files in a template folder
            ' itself, or deeper than the category level, are neither counted nor imported.
            Dim maxfiles As Integer = 0
            For Each tempFolder As String In IO.Directory.GetDirectories(path)
                If IO.Path.GetFileName(tempFolder) <> "Variation" Then
                    For Each catFolder As String In IO.Directory.GetDirectories(tempFolder)
                        maxfiles += (IO.Directory.GetFiles(catFolder).Count)
                    Next
                End If
            Next
            If usepbar Then
                pbar.Minimum = 0
                pbar.Maximum = maxfiles
                pbar.Visible = True
            End If
            ' ifile counts every file seen, including skipped ones, so the bar also advances
            ' through ignored files.
            Dim ifile As Integer = 0

            Dim folders() As String = IO.Directory.GetDirectories(path)
            ' In name order, as Windows lists them: the first file met gives a resource its icon.
            Array.Sort(folders, StringComparer.OrdinalIgnoreCase)
            ' Copies are deferred until the scan ends because each destination name exists only
            ' once AddFile has registered the file; one batch lets ParallelFileCopy handle them
            ' all together.
            Dim totfiles As New List(Of FILE_COPY_DATA)

            For i = 1 To folders.Count
                Dim templatePath As String = folders(i - 1)

                If IO.Path.GetFileName(templatePath) <> "Variation" Then
                    Dim catFolders() As String = IO.Directory.GetDirectories(templatePath)
                    For j = 1 To catFolders.Count
                        Dim catPath As String = catFolders(j - 1)

                        Dim catName As String = IO.Path.GetFileName(catPath)
                        ' The label is not repainted here; the new text appears only when the next
                        ' DoEvents call pumps messages.
                        lbl.Text = "Reading of resources from template " & templatePath & " - Category " & catName

                        Dim catFiles() As String = IO.Directory.GetFiles(catPath)
                        For k = 1 To catFiles.Count
                            Dim filePath As String = catFiles(k - 1)
                            ifile += 1

                            ' Messages are pumped and the bar is updated only on every 20th file
                            ' (20, 40, 60, ...), which keeps the window responsive without
                            ' per-file overhead; the last partial batch is covered by setting the
                            ' bar to its maximum at the end.
                            If ifile Mod 20 = 0 And usepbar Then
                                Application.DoEvents()
                                pbar.Value = ifile
                            End If

                            ' The name without extension is split on underscores. Piece 0 is the
                            ' template ID, piece 1 the layer ID and piece 2 the index, and the
                            ' last piece is read as a type suffix. Names with fewer than three
                            ' pieces are skipped without a log entry.
                            Dim namePieces() As String = Split(IO.Path.GetFileNameWithoutExtension(filePath), "_")
                            If namePieces.Count < 3 Then
                                'skip...
                            Else
                                Dim mtemplateID As String = namePieces(0)
                                Dim mlayerID As String = namePieces(1)

                                Dim mpart As String = ""
                                Dim resourceKey As String = "MZ_" & catName & "_"
                                Dim mmask As String = ""
                                Dim isMaskFile As Boolean = False
                                Dim isSubfile As Boolean = False
                                Dim processThis As Boolean = False

                                ' A file is imported only if its template ID is known and that
                                ' template lists its layer; any other file is dropped, with no
                                ' resource and no copy. For category Female, part Body and index
                                ' p01 the key becomes MZ_Female_Body_p01.
                                If _templates.ContainsKey(mtemplateID) Then
                                    If _templates(mtemplateID).GetLayerList().Contains(mlayerID) Then
                                        mpart = GetPartFromLayer(mlayerID)

                                        resourceKey = resourceKey & mpart & "_" & namePieces(2)
                                        processThis = True
                                    End If
                                End If
                                If processThis Then
                                    'file must be added to the database...

                                    Dim stype As String = namePieces(namePieces.Count - 1)
                                    Dim finalName As String = ""
                                    ' The suffix decides the file kind and which pieces form
                                    ' finalName. Exactly "c" marks the mask file, any other "c..."
                                    ' a subfile without a mask, "m..." a subfile whose mask key
                                    ' comes from GetMaskKeyFromID, and anything else a plain file.
                                    ' With pieces T, L, p01, c, m003 the m branch joins pieces 2
                                    ' to Count-2, giving p01. With only three pieces the index is
                                    ' also the suffix, so an index starting with "c" or "m" is
                                    ' read as one.
                                    If stype = "c" Then
                                        isMaskFile = True
                                        isSubfile = False
                                        mmask = ""

                                        For x = 3 To namePieces.Count - 1
                                            If finalName.Length > 0 Then finalName = finalName & "_"
                                            finalName = finalName & namePieces(x - 1)
                                        Next
                                    ElseIf Microsoft.VisualBasic.Left(stype, 1) = "c" Then
                                        isSubfile = True
                                        isMaskFile = False
                                        mmask = ""

                                        For x = 3 To namePieces.Count - 1
                                            If finalName.Length > 0 Then finalName = finalName & "_"
                                            finalName = finalName & namePieces(x - 1)
                                        Next
                                    ElseIf Microsoft.VisualBasic.Left(stype, 1) = "m" Then
                                        isSubfile = True
                                        isMaskFile = False
                                        mmask = GetMaskKeyFromID(stype)

                                        For x = 3 To namePieces.Count - 2
                                            If finalName.Length > 0 Then finalName = finalName & "_"
                                            finalName = finalName & namePieces(x - 1)
                                        Next
                                    Else
                                        isSubfile = False
                                        isMaskFile = False
                                        mmask = ""
                                        For x = 3 To namePieces.Count
                                            If finalName.Length > 0 Then finalName = finalName & "_"
                                            finalName = finalName & namePieces(x - 1)
                                        Next
                                    End If

                                    ' A key already present from an earlier import, but not yet
                                    ' created in this run, is deleted, so re-importing replaces
                                    ' the old resource instead of merging into it. Later files
                                    ' with the same key skip this step because the key is already
                                    ' in createdResources.
                                    If _resources.ContainsKey(resourceKey) And Not createdResources.Contains(resourceKey) Then
                                        DeleteResource(resourceKey)
                                    End If
                                    ' createdResources holds the keys created in this run, so later
                                    ' files for the same key are added to that resource.
                                    If Not createdResources.Contains(resourceKey) Then
                                        ' The ID is the current tick count in lowercase hex plus
                                        ' the resource count and the count of keys created in this
                                        ' run, plus one. With 41 resources and none created yet the
                                        ' suffix is -42. It grows with each key even when a
                                        ' re-import deletes one first, which separates resources
                                        ' created within the same tick.
                                        Dim rsID As String = DateTime.Now().Ticks.ToString("X").ToLower & "-" & (_resources.Count + createdResources.Count + 1).ToString
                                        createdResources.Add(resourceKey)
                                        ' Category, part, author and tag are set only when the key
                                        ' is first created; since the key contains the category
                                        ' and the part, every later file for it shares them.
                                        _resources.Add(resourceKey, New genResource(resourceKey, rsID))
                                        _resources(resourceKey).AddCategory(catName)
                                        _resources(resourceKey).SetPart(mpart)
                                        _resources(resourceKey).AddAuthor("Kadokawa")
                                        _resources(resourceKey).AddTag("RPG Maker MZ")

                                        ' Example: layer Cloak1 in category Female with finalName p01
                                        ' gives path\Variation\Female\icon_Cloak_p01.png. An
                                        ' unknown layer maps to "", giving icon__p01.png.
                                        Dim iconPath As String = path & "Variation\" & catName & "\icon_" & ConvertMZLayerToIcon(mlayerID) & "_" & finalName & ".png"
                                        ' The icon is resolved only at creation, so finalName
                                        ' matters only for the first file of each key. A found
                                        ' icon is queued for copying to the path GetIconPath gives
                                        ' after AddIcon. Otherwise three body keys get a built-in
                                        ' bitmap saved at once, and any other key keeps no icon
                                        ' and only logs a warning.
                                        If IO.File.Exists(iconPath) Then
                                            _resources(resourceKey).AddIcon()
                                            Dim iconCopy As FILE_COPY_DATA
                                            iconCopy.source = iconPath
                                            iconCopy.destination = _resources(resourceKey).GetIconPath()
                                            totfiles.Add(iconCopy)
                                        Else
                                            If resourceKey = "MZ_Female_Body_p01" Then
                                                _resources(resourceKey).AddIcon()
                                                ' Backslashes in the icon path are swapped for the
                                                ' platform separator, because this bitmap is written
                                                ' directly rather than through the copy batch.
                                                My.Resources.bodyF.Save(_resources(resourceKey).GetIconPath().Replace("\", IO.Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Png)
                                            ElseIf resourceKey = "MZ_Kid_Body_p01" Then
                                                _resources(resourceKey).AddIcon()
                                                My.Resources.bodyK.Save(_resources(resourceKey).GetIconPath().Replace("\", IO.Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Png)
                                            ElseIf resourceKey = "MZ_Male_Body_p01" Then
                                                _resources(resourceKey).AddIcon()
                                                My.Resources.bodyM.Save(_resources(resourceKey).GetIconPath().Replace("\", IO.Path.DirectorySeparatorChar), System.Drawing.Imaging.ImageFormat.Png)
                                            Else
                                                AddLog(LOG_FILE.Trace, "WARNING - Imported icon not found for resource " & resourceKey)
                                            End If

                                        End If
                                    End If
                                    ' Subfiles pass the mask key, which is empty for
                                    ' c-prefixed suffixes. All others pass whether they are the
                                    ' plain "c" mask file.
                                    If isSubfile Then
                                        _resources(resourceKey).AddFile(mtemplateID, mlayerID, mmask)
                                    Else
                                        _resources(resourceKey).AddFile(mtemplateID, mlayerID, isMaskFile)
                                    End If

                                    ' GetLatestAddedFileName must be read right after AddFile,
                                    ' since it names the file just registered; reordering these
                                    ' steps would give the copy the wrong destination.
                                    Dim fileCopy As FILE_COPY_DATA
                                    fileCopy.source = filePath
                                    fileCopy.destination = GetResourceFolder() & _resources(resourceKey).GetLatestAddedFileName()
                                    totfiles.Add(fileCopy)
                                End If
                            End If
                        Next
                    Next
                End If
            Next

            ' The bar is rescaled to the number of queued copies, icons included, and is set to
            ' its maximum only at the end of the import.
            If usepbar Then
                pbar.Minimum = 0
                pbar.Maximum = totfiles.Count
            End If
            lbl.Text = "Copying images to the generator folder..."
            Application.DoEvents()
            ' Images are copied before SaveResourceDatabase writes resources.dat, so the saved
            ' records refer to files already in place.
            ParallelFileCopy(totfiles, Nothing)

            SaveResourceDatabase(resourceWriter)

            lbl.Text = "Reading gradient files..."
            Dim pathGrad As String
            Dim gradList As List(Of genGradientColor)

            ' Each gradient image yields one entry per four pixel rows, and entries are named from
            ' 1 in row order. An entry whose category and colour string already exist in
            ' _gradients is not added, so re-importing does not duplicate colours.
            pathGrad = path & "grad_skin.png"
            gradList = ImportGradientFile(pathGrad)
            AddGradientCategory("Skin")
            For cl = 0 To gradList.Count - 1
                gradList(cl).SetCategory("Skin")
                gradList(cl).SetName("RMMZ Skin Color " & (cl + 1).ToString)
                If Not GradientsContain(gradList(cl).GetCategory(), gradList(cl).GetColorString()) Then
                    _gradients.Add(gradList(cl))
                End If
            Next

            pathGrad = path & "grad_eyes.png"
            gradList = ImportGradientFile(pathGrad)
            AddGradientCategory("Eyes")
            For cl = 0 To gradList.Count - 1
                gradList(cl).SetCategory("Eyes")
                gradList(cl).SetName("RMMZ Eye Color " & (cl + 1).ToString)
                If Not GradientsContain(gradList(cl).GetCategory(), gradList(cl).GetColorString()) Then
                    _gradients.Add(gradList(cl))
                End If
            Next

            ' Entry 0 of the common image gets the Other category and its own name. The loop below
            ' then starts at 1, so the clothing colours added here are numbered from 2; the second
            ' strip row becomes Clothing Color 2.
            pathGrad = path & "grad_common.png"
            gradList = ImportGradientFile(pathGrad)
            AddGradientCategory("Clothes")
            AddGradientCategory("Other")
            gradList(0).SetCategory("Other")
            gradList(0).SetName("RMMZ Unusable color")
            For cl = 1 To gradList.Count - 1
                gradList(cl).SetCategory("Clothes")
                gradList(cl).SetName("RMMZ Clothing Color " & (cl + 1).ToString)
                If Not GradientsContain(gradList(cl).GetCategory(), gradList(cl).GetColorString()) Then
                    _gradients.Add(gradList(cl))
                End If
            Next

            pathGrad = path & "grad_hair.png"
            gradList = ImportGradientFile(pathGrad)
            AddGradientCategory("Hair")
            For cl = 0 To gradList.Count - 1
                gradList(cl).SetCategory("Hair")
                gradList(cl).SetName("RMMZ Hair Color " & (cl + 1).ToString)
                If Not GradientsContain(gradList(cl).GetCategory(), gradList(cl).GetColorString()) Then
                    _gradients.Add(gradList(cl))
                End If
            Next

            ' gradient.dat is written after all four images are merged, so it holds the gradients
            ' already loaded plus the new ones.
            SaveGradientDatabase(gradWriter)

            If usepbar Then pbar.Value = pbar.Maximum
        Else
            ' Opening gradient.dat emptied it, so it gets the unchanged gradients back.
            If gradWriter IsNot Nothing Then SaveGradientDatabase(gradWriter)
            ' This branch runs when the resources writer is Nothing: nothing is imported, and the
            ' error is reported through generatorDatabase.
            generatorDatabase.ErrorSavingDatabase()
        End If
    End Sub

    'this function is needed because the masks ID are hardcoded in the layer arrays in RMMMZ, and changed compared to RMMV
    Public Function GetMaskKeyFromID(maskID As String) As String
        ' The MV and MZ lists are parallel, with 24 entries each, so one index names the same mask
        ' slot in both; both lists are rebuilt on every call.
        Dim mvKeys As List(Of String) = {"MV_Skin", "MV_Eyes", "MV_Hair1", "MV_Hair2", "MV_FMark", "MV_BEar", "MV_Cloth1", "MV_Cloth2", "MV_Cloth3", "MV_Cloth4",
                                 "MV_Cloak1", "MV_Cloak2", "MV_AccA1", "MV_AccA2", "MV_AccA3", "MV_AccB1", "MV_AccB2", "MV_AccB3", "MV_AccB4",
                                 "MV_Glasses1", "MV_Glasses2", "MV_Glasses3", "MV_Tail", "MV_Wing"}.ToList
        Dim mzKeys As List(Of String) = {"MZ_Skin", "MZ_Eyes", "MZ_Hair1", "MZ_Hair2", "MZ_FMark", "MZ_BEar", "MZ_Cloth1", "MZ_Cloth2", "MZ_Cloth3", "MZ_Cloth4",
                                 "MZ_Cloak1", "MZ_Cloak2", "MZ_AccA1", "MZ_AccA2", "MZ_AccA3", "MZ_AccB1", "MZ_AccB2", "MZ_AccB3", "MZ_AccB4",
                                 "MZ_Glasses1", "MZ_Glasses2", "MZ_Glasses3", "MZ_Tail", "MZ_Wing"}.ToList
        ' The index is the number in the last three characters, minus one: "m003" gives Val("003")
        ' = 3 and index 2, which is MZ_Hair1. A shorter or non-numeric ending such as "m1" gives
        ' Val("m1") = 0 and index -1, so the result is "".
        Dim ind As Integer = CInt(Val(Microsoft.VisualBasic.Right(maskID, 3))) - 1
        ' For an index from 0 to 23, the MZ key is preferred and the MV key at the same index is
        ' the fallback. A key missing from both gives an empty string, just as an out-of-range
        ' index does.
        If ind > -1 And ind < mzKeys.Count Then
            If _maskcolors.ContainsKey(mzKeys(ind)) Then
                'new was found
                Return _maskcolors(mzKeys(ind)).GetKey()
            ElseIf _maskcolors.ContainsKey(mvKeys(ind)) Then
                'old was found
                Return _maskcolors(mvKeys(ind)).GetKey()
            Else
                'nothing is found...?
                Return ("")
            End If
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' The suffix is decoded as in GetMaskKeyFromID, but only MZ keys are tried, so a mask stored
    ''' only under its MV key gives "".
    ''' </summary>
    Public Function GetMZMaskKeyFromID(maskID As String) As String
        Dim mzKeys As List(Of String) = {"MZ_Skin", "MZ_Eyes", "MZ_Hair1", "MZ_Hair2", "MZ_FMark", "MZ_BEar", "MZ_Cloth1", "MZ_Cloth2", "MZ_Cloth3", "MZ_Cloth4",
                                 "MZ_Cloak1", "MZ_Cloak2", "MZ_AccA1", "MZ_AccA2", "MZ_AccA3", "MZ_AccB1", "MZ_AccB2", "MZ_AccB3", "MZ_AccB4",
                                 "MZ_Glasses1", "MZ_Glasses2", "MZ_Glasses3", "MZ_Tail", "MZ_Wing"}.ToList
        Dim ind As Integer = CInt(Val(Microsoft.VisualBasic.Right(maskID, 3))) - 1
        If ind > -1 And ind < mzKeys.Count Then
            If _maskcolors.ContainsKey(mzKeys(ind)) Then
                'new was found
                Return _maskcolors(mzKeys(ind)).GetKey()
            Else
                'nothing is found...?
                Return ("")
            End If
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' The suffix is decoded the same way, but only MV keys are tried; "m024" gives index 23, which
    ''' is MV_Wing.
    ''' </summary>
    Public Function GetMVMaskKeyFromID(maskID As String) As String
        Dim mvKeys As List(Of String) = {"MV_Skin", "MV_Eyes", "MV_Hair1", "MV_Hair2", "MV_FMark", "MV_BEar", "MV_Cloth1", "MV_Cloth2", "MV_Cloth3", "MV_Cloth4",
                                 "MV_Cloak1", "MV_Cloak2", "MV_AccA1", "MV_AccA2", "MV_AccA3", "MV_AccB1", "MV_AccB2", "MV_AccB3", "MV_AccB4",
                                 "MV_Glasses1", "MV_Glasses2", "MV_Glasses3", "MV_Tail", "MV_Wing"}.ToList
        Dim ind As Integer = CInt(Val(Microsoft.VisualBasic.Right(maskID, 3))) - 1
        If ind > -1 And ind < mvKeys.Count Then
            If _maskcolors.ContainsKey(mvKeys(ind)) Then
                'old was found
                Return _maskcolors(mvKeys(ind)).GetKey()
            Else
                'nothing is found...?
                Return ("")
            End If
        Else
            Return ""
        End If
    End Function
    ''' <summary>
    ''' Maps a layer name to the part used in icon file names. The numbered layers Cloak1,
    ''' Clothing1, Clothing2 and RearHair1 drop their number, the other listed names map to
    ''' themselves, and an unknown name gives "" after a debug message.
    ''' </summary>
    Public Function ConvertMVLayerToIcon(layer As String) As String
        Dim out As String = ""
        Select Case layer
            Case "AccA"
                out = "AccA"
            Case "AccB"
                out = "AccB"
            Case "Beard"
                out = "Beard"
            Case "BeastEars"
                out = "BeastEars"
            Case "Body"
                out = "Body"
            Case "Cloak1"
                out = "Cloak"
            Case "Clothing1"
                out = "Clothing"
            Case "Clothing2"
                out = "Clothing"
            Case "Ears"
                out = "Ears"
            Case "Eyebrows"
                out = "Eyebrows"
            Case "Eyes"
                out = "Eyes"
            Case "Face"
                out = "Face"
            Case "FacialMark"
                out = "FacialMark"
            Case "FrontHair"
                out = "FrontHair"
            Case "Glasses"
                out = "Glasses"
            Case "Mouth"
                out = "Mouth"
            Case "Nose"
                out = "Nose"
            Case "RearHair1"
                out = "RearHair"
            Case "Tail"
                out = "Tail"
            Case "Wing"
                out = "Wing"
            Case Else
                Debug.Print("Unknown layer " & layer)
        End Select
        Return out
    End Function
    ''' <summary>
    ''' The mapping is the same as in ConvertMVLayerToIcon. The import uses it to build icon paths,
    ''' where an unknown layer leaves the part empty.
    ''' </summary>
    Public Function ConvertMZLayerToIcon(layer As String) As String
        Dim out As String = ""
        Select Case layer
            Case "AccA"
                out = "AccA"
            Case "AccB"
                out = "AccB"
            Case "Beard"
                out = "Beard"
            Case "BeastEars"
                out = "BeastEars"
            Case "Body"
                out = "Body"
            Case "Cloak1"
                out = "Cloak"
            Case "Clothing1"
                out = "Clothing"
            Case "Clothing2"
                out = "Clothing"
            Case "Ears"
                out = "Ears"
            Case "Eyebrows"
                out = "Eyebrows"
            Case "Eyes"
                out = "Eyes"
            Case "Face"
                out = "Face"
            Case "FacialMark"
                out = "FacialMark"
            Case "FrontHair"
                out = "FrontHair"
            Case "Glasses"
                out = "Glasses"
            Case "Mouth"
                out = "Mouth"
            Case "Nose"
                out = "Nose"
            Case "RearHair1"
                out = "RearHair"
            Case "Tail"
                out = "Tail"
            Case "Wing"
                out = "Wing"
            Case Else
                Debug.Print("Unknown layer " & layer)
        End Select
        Return out
    End Function



    ''' <summary>
    ''' One gradient is read every four pixel rows, starting at row 0. A 40-pixel-high image gives
    ''' rows 0, 4, ..., 36, ten entries; a 42-pixel one also samples row 40, giving eleven.
    ''' </summary>
    Public Function ImportGradientFile(path As String) As List(Of genGradientColor)
        Dim gl As New List(Of genGradientColor)
        Dim fimg As Image = LoadImage(path)
        ' The loaded image is copied into a Bitmap, and each genGradientColor is built from that
        ' bitmap before both images are disposed.
        Dim bmpg As New Bitmap(fimg)

        For j = 0 To bmpg.Height - 1 Step 4
            gl.Add(New genGradientColor(bmpg, j))
        Next
        bmpg.Dispose()
        fimg.Dispose()

        Return gl

    End Function

    ''' <summary>
    ''' A file counts as this format when its first four bytes read as UInt32.MaxValue (all bits
    ''' set), followed by a length-prefixed string equal to "RXGE". Any exception, such as a missing
    ''' or too short file, yields False, and Using closes the reader and its stream.
    ''' </summary>
    Public Function IsRXGE(path As String) As Boolean
        Dim res As Boolean = False
        Try
            Using bsr As New IO.BinaryReader(New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read))
                Dim bh As UInt32 = bsr.ReadUInt32()
                If bh = UInt32.MaxValue Then
                    Dim header As String = bsr.ReadString()
                    If header = "RXGE" Then
                        res = True
                    End If
                End If
            End Using
        Catch
            res = False
        End Try
        Return res
    End Function
    ''' <summary>
    ''' Here the file must start directly with the length-prefixed string "RXGE2", with no four-byte
    ''' marker before it; any read error gives False.
    ''' </summary>
    Public Function IsRXGE2(path As String) As Boolean
        Dim res As Boolean = False
        Try
            Using bsr As New IO.BinaryReader(New IO.FileStream(path, IO.FileMode.Open, IO.FileAccess.Read))
                Dim header As String = bsr.ReadString
                If header = "RXGE2" Then
                    res = True
                End If
            End Using
        Catch
            res = False
        End Try
        Return res
    End Function
End Class
