' Imports a folder of layered character images into the generator's resource database, and
' ImportMVFolder also imports gradient colors. Both import methods walk the template folders under
' the import root, skipping the one named Variation, and then walk each template's category
' subfolders. Each image file name is split into template, layer, part id and a suffix, and the
' file is grouped under a resource key built from a prefix, the category, the part and the part
' id. A key is rebuilt the first time it is met in a run, takes its icon from the Variation
' folder, and collects each matching file. Copy jobs are queued during the scan and run together
' afterwards, before the resource list is written through the writer opened at the start.
Imports System.IO
Imports System.IO.Directory
Imports System.IO.Path
Imports System.Linq.Enumerable
Imports System.Text.RegularExpressions
Imports System.Drawing
Imports System.Drawing.Image
Imports System.Drawing.Imaging

Partial Public Class genDatabase

    ''' <summary>
    ''' Imports with a caller-chosen key prefix, authors and tags. Layer names are matched
    ''' case-insensitively, and only categories already in the database are accepted. Each skipped
    ''' file is recorded and later sent to the trace log, and a message box appears at the end if
    ''' anything was skipped. pbar may be Nothing to run without progress, but lbl is written to
    ''' unconditionally, so a label must be passed.
    ''' </summary>
    Public Sub ImportMVLikeFolder(path As String, prefix As String, tags As String, authors As String, pbar As ProgressBar, lbl As Label)
        ' resources.dat is opened before anything is read. If no writer is obtained, the whole
        ' import is skipped and the save error is reported instead.
        Dim writer As StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "resources.dat")
        Dim logTrace As New List(Of String)
        Dim mAuthors As New List(Of String)
        Dim mTags As New List(Of String)

        ' authors and tags are comma-separated lists, with each entry trimmed, so "A, B" gives "A"
        ' and "B". An empty string still yields one empty entry, which is then added like any
        ' other.
        For Each author As String In Split(authors, ",")
            mAuthors.Add(Trim(author))
        Next

        For Each tag As String In Split(tags, ",")
            mTags.Add(Trim(tag))
        Next

        If (writer IsNot Nothing) Then
            ' A trailing backslash is added so that later concatenations such as path &
            ' "Variation\" produce valid paths.
            If (Right(path, 1) <> "\") Then
                path = path & "\"
            End If

            Dim useProgress As Boolean = pbar IsNot Nothing
            Dim resourcesDealt As New List(Of String)
            Dim fileTotal As Integer = 0

            ' This first pass only counts files, taken from the category folders of every
            ' non-Variation folder. That makes the progress bar maximum equal to the number of
            ' files the second pass visits.
            For Each dir As String In GetDirectories(path)
                If GetFileName(dir) <> "Variation" Then
                    For Each cat As String In GetDirectories(dir)
                        fileTotal += (From f In GetFiles(cat) Select f).Count
                    Next
                End If
            Next

            If useProgress Then
                pbar.Minimum = 0
                pbar.Maximum = fileTotal
                pbar.Visible = True
            End If

            Dim filesDealt As Integer = 0
            Dim dirList() As String = GetDirectories(path)
            ' In name order, as in ImportMZFolder.
            Array.Sort(dirList, StringComparer.OrdinalIgnoreCase)
            ' Each queued entry pairs a source image with its destination in the resource folder.
            ' Nothing is copied until the whole scan has finished.
            Dim copyFiles As New List(Of FILE_COPY_DATA)
            Dim templateList As List(Of String) = GetTemplateList()
            ' Only category folders whose name appears in this list are imported.
            Dim categoryList As List(Of String) = GetCategoryList()

            For Each dirPath As String In dirList
                Dim dirName As String = GetFileName(dirPath)

                If dirName <> "Variation" Then
                    For Each catPath As String In GetDirectories(dirPath)
                        Dim catName As String = GetFileName(catPath)

                        If categoryList.Contains(catName) Then
                            ' The label is updated once per category folder, so it shows which
                            ' template and category are being read.
                            lbl.Text = "Reading of resources from template " & dirPath & " - Category " & catName

                            ' Read all files from there
                            For Each filePath As String In GetFiles(catPath)
                                filesDealt += 1

                                ' Every 20th file, pending UI messages are processed and the bar
                                ' is moved, which keeps the window responsive during long scans.
                                ' After 40 files, for example, the bar shows 40.
                                If filesDealt Mod 20 = 0 And useProgress Then
                                    Application.DoEvents()
                                    pbar.Value = filesDealt
                                End If

                                ' A name such as "T_Face_p01_c1" splits into "T", "Face", "p01"
                                ' and "c1": template, layer, part id and suffix.
                                Dim nameExploded() As String = Split(GetFileNameWithoutExtension(filePath), "_")

                                ' Names with fewer than three segments are ignored without a log
                                ' entry, although they were already counted for the progress bar.
                                If Not (nameExploded.Count < 3) Then
                                    Dim templateName As String = nameExploded(0)
                                    Dim layerName As String = nameExploded(1)
                                    Dim lcaseLayer As String = LCase(layerName)
                                    Dim partName As String = ""
                                    ' The key starts as prefix_category_ and is later extended
                                    ' with part and part id. Prefix "X", category "Face", part "P"
                                    ' and part id "p01" give "X_Face_P_p01".
                                    Dim resourcePrefix As String = prefix & "_" & catName & "_"
                                    Dim mask As String = ""
                                    Dim isMaskFile As Boolean = False
                                    Dim isSubfile As Boolean = False
                                    Dim processThis As Boolean = False

                                    ' The template must exist and must list the layer in lowercase
                                    ' form. The layer name is then replaced by the template's own
                                    ' spelling, so the stored file entry and the icon lookup use
                                    ' that spelling.
                                    If _templates.ContainsKey(templateName) Then
                                        If _templates(templateName).GetLCaseLayerList.Contains(lcaseLayer) Then
                                            partName = GetPartFromLCaseLayer(lcaseLayer)
                                            layerName = _templates(templateName).GetLayerRealNameFromLCase(lcaseLayer)
                                            resourcePrefix = resourcePrefix & partName & "_" & nameExploded(2)
                                            processThis = True
                                        Else
                                            ' Both skip reasons are collected in logTrace and
                                            ' written to the trace log only after the scan has
                                            ' finished.
                                            logTrace.Add("Layer " & layerName & " isn't associated with template " & dirName & ". The File " & filePath & " has been skipped.")
                                        End If
                                    Else
                                        logTrace.Add("Template " & dirName & "doesn't exist. The File " & filePath & " has been skipped.")
                                    End If

                                    If processThis Then
                                        ' The last underscore segment decides how a file is
                                        ' registered. Exactly "c" marks the mask file, a "c"
                                        ' prefix a plain layer, an "m" prefix a masked layer, and
                                        ' anything else the picture. finalName joins the
                                        ' segments from index 2 on, minus the trailing ones. For
                                        ' "T_Face_p01_c1" it is "p01". For "T_Face_p01_c1_m2" the
                                        ' mask branch drops the last two segments and also gives
                                        ' "p01". For "T_Face_p01_x" nothing is dropped, giving
                                        ' "p01_x".
                                        Dim lastPart As String = nameExploded(nameExploded.Count - 1)
                                        ' With exactly three segments, both "c" branches and the
                                        ' "m" branch leave finalName empty, because their loops do
                                        ' not run. The last branch gives the part id itself.
                                        Dim finalName As String = ""
                                        If lastPart = "c" Then
                                            isMaskFile = True
                                            isSubfile = False
                                            mask = ""
                                            For i As Integer = 3 To nameExploded.Count - 1
                                                If finalName.Length > 0 Then
                                                    finalName = finalName & "_"
                                                End If
                                                finalName = finalName & nameExploded(i - 1)
                                            Next
                                        ElseIf Left(lastPart, 1) = "c" Then
                                            isSubfile = True
                                            isMaskFile = False
                                            mask = ""
                                            For i As Integer = 3 To nameExploded.Count - 1
                                                If finalName.Length > 0 Then
                                                    finalName = finalName & "_"
                                                End If
                                                finalName = finalName & nameExploded(i - 1)
                                            Next
                                        ElseIf Left(lastPart, 1) = "m" Then
                                            isSubfile = True
                                            isMaskFile = False
                                            ' The mask key is derived from the whole last segment,
                                            ' for example "m2", and is stored with the file entry.
                                            mask = GetMaskKeyFromID(lastPart)
                                            For i As Integer = 3 To nameExploded.Count - 2
                                                If finalName.Length > 0 Then
                                                    finalName = finalName & "_"
                                                End If
                                                finalName = finalName & nameExploded(i - 1)
                                            Next
                                        Else
                                            isSubfile = False
                                            isMaskFile = False
                                            mask = ""
                                            For i As Integer = 3 To nameExploded.Count
                                                If finalName.Length > 0 Then
                                                    finalName = finalName & "_"
                                                End If
                                                finalName = finalName & nameExploded(i - 1)
                                            Next
                                        End If
                                        ' A key already in the database from an earlier import is
                                        ' deleted only the first time it is met in this run. The
                                        ' resource is then rebuilt from the current files rather
                                        ' than merged with the old ones.
                                        If _resources.ContainsKey(resourcePrefix) And Not resourcesDealt.Contains(resourcePrefix) Then
                                            DeleteResource(resourcePrefix)
                                        End If

                                        If Not resourcesDealt.Contains(resourcePrefix) Then
                                            ' The second identifier is the current tick count in
                                            ' lowercase hex, a dash, then the resource count plus
                                            ' the count of keys dealt with in this run, plus one.
                                            ' For example, ticks 0x1F with 41 resources and none
                                            ' dealt with give "1f-42".
                                            Dim resourceID As String = DateTime.Now.Ticks.ToString("X").ToLower & "-" & (_resources.Count + resourcesDealt.Count + 1).ToString

                                            ' Recording the key before adding the resource means
                                            ' later files with the same key skip this block and
                                            ' only add their own file entry.
                                            resourcesDealt.Add(resourcePrefix)
                                            ' Categories, part, authors and tags are set only
                                            ' here, so they come from whichever file first creates
                                            ' the key.
                                            _resources.Add(resourcePrefix, New genResource(resourcePrefix, resourceID))
                                            _resources(resourcePrefix).AddCategory(catName)
                                            _resources(resourcePrefix).SetPart(partName)

                                            For Each author As String In mAuthors
                                                _resources(resourcePrefix).AddAuthor(author)
                                            Next
                                            For Each tag As String In mTags
                                                _resources(resourcePrefix).AddTag(tag)
                                            Next

                                            ' Get Icon file here
                                            Dim iconFile As String = path & "Variation\" & catName & "\icon_" & ConvertMVLayerToIcon(layerName) & "_" & finalName & ".png"
                                            If File.Exists(iconFile) Then
                                                ' The icon is registered on the resource before
                                                ' GetIconPath is read, and the actual file is copied
                                                ' later with the other queued jobs.
                                                _resources(resourcePrefix).AddIcon()
                                                Dim cData As New FILE_COPY_DATA
                                                cData.source = iconFile
                                                cData.destination = _resources(resourcePrefix).GetIconPath
                                                ' In the resource folder
                                                copyFiles.Add(cData)
                                            Else
                                                logTrace.Add("Imported icon not found for resource " & resourcePrefix)
                                            End If
                                        End If

                                        ' Two AddFile overloads are used. Suffixes starting with
                                        ' "c" or "m" add a subfile carrying a mask key, which is
                                        ' empty for "c". The plain and mask files pass a flag
                                        ' saying whether this is the mask file.
                                        If isSubfile Then
                                            _resources(resourcePrefix).AddFile(templateName, layerName, mask)
                                        Else
                                            _resources(resourcePrefix).AddFile(templateName, layerName, isMaskFile)
                                        End If

                                        Dim copyData As New FILE_COPY_DATA
                                        copyData.source = filePath
                                        ' The destination depends on the entry AddFile just
                                        ' created, so this call must come after AddFile.
                                        copyData.destination = GetResourceFolder() & _resources(resourcePrefix).GetLatestAddedFileName()

                                        ' In the resource folder
                                        copyFiles.Add(copyData)
                                    End If
                                End If
                            Next
                        Else
                            ' A category not in the database skips its whole folder, and the skip
                            ' is recorded for the trace log.
                            logTrace.Add("Category " & catName & " doesn't exist in your database. The directory " & dirName & "\" & catPath & " has been skipped.")
                            ' The skipped folder's files are still counted as dealt with, so the
                            ' bar stays in step with the total counted in the first pass.
                            filesDealt += (From f In GetFiles(catPath) Select f).Count
                        End If
                    Next
                End If
            Next

            ' The collected warnings are flushed to the trace log only once the scan is complete.
            If logTrace.Count > 0 Then
                For Each log As String In logTrace
                    modMain.AddLog(LOG_FILE.Trace, log)
                Next
            End If

            ' The bar is reused for the copy phase, with one step per queued copy.
            If useProgress Then
                pbar.Minimum = 0
                pbar.Maximum = copyFiles.Count
            End If
            lbl.Text = "Copying images to the generator folder..."

            ' Pending messages are processed here so the new label text is painted before the copy
            ' starts.
            Application.DoEvents()

            ' Icons and images are copied only after all resources have been registered, so every
            ' destination path is already known.
            ParallelFileCopy(copyFiles, Nothing)

            ' The resource list is saved through the writer opened at the start, after the copies
            ' have run.
            SaveResourceDatabase(writer)

            If useProgress Then
                pbar.Value = pbar.Maximum
            End If

            ' The message is shown only when at least one warning was recorded. A run without
            ' skips finishes silently.
            If logTrace.Count > 0 Then
                MessageBox.Show("The importations has been completed, but with some warnings for skipped files that didn't match your database. Consult the trace.log if you want to see those files.", "Importation completed with warnings", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Else
            ' Reached when resources.dat could not be opened. No folder is read and no resource is
            ' changed.
            generatorDatabase.ErrorSavingDatabase()
        End If

    End Sub

    ''' <summary>
    ''' Same scan as ImportMVLikeFolder, but with a fixed "MV_" key prefix and a fixed author and
    ''' tag. Layer names are matched exactly, every category folder is accepted, and files that fail
    ''' the checks are skipped without logging. After the resources are saved, it also reads
    ''' gradients.png from the import root into the gradient database.
    ''' </summary>
    Public Sub ImportMVFolder(path As String, pbar As ProgressBar, lbl As Label)
        Dim writer As StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "resources.dat")
        ' gradient.dat is opened at the start as well, so both database files stay open for the
        ' whole import.
        Dim gradWriter As StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "gradient.dat")

        If (writer IsNot Nothing) Then
            If (Right(path, 1) <> "\") Then
                path = path & "\"
            End If

            Dim useProgress As Boolean = pbar IsNot Nothing
            Dim resourcesDealt As New List(Of String)
            Dim fileTotal As Integer = 0

            For Each dir As String In GetDirectories(path)
                If GetFileName(dir) <> "Variation" Then
                    For Each cat As String In GetDirectories(dir)
                        fileTotal += (From f In GetFiles(cat) Select f).Count
                    Next
                End If
            Next

            If useProgress Then
                pbar.Minimum = 0
                pbar.Maximum = fileTotal
                pbar.Visible = True
            End If

            Dim filesDealt As Integer = 0
            Dim dirList() As String = GetDirectories(path)
            ' In name order, as in ImportMZFolder.
            Array.Sort(dirList, StringComparer.OrdinalIgnoreCase)
            Dim copyFiles As New List(Of FILE_COPY_DATA)

            For Each dirPath As String In dirList
                Dim dirName As String = GetFileName(dirPath)

                If dirName <> "Variation" Then
                    For Each catPath As String In GetDirectories(dirPath)
                        Dim catName As String = GetFileName(catPath)

                        ' Unlike ImportMVLikeFolder, there is no category check here, so every
                        ' category folder under a template is read.
                        lbl.Text = "Reading of resources from template " & dirPath & " - Category " & catName

                        For Each filePath As String In GetFiles(catPath)
                            filesDealt += 1

                            If filesDealt Mod 20 = 0 And useProgress Then
                                Application.DoEvents()
                                pbar.Value = filesDealt
                            End If

                            Dim nameExploded() As String = Split(GetFileNameWithoutExtension(filePath), "_")

                            ' Names with fewer than three segments are skipped silently but still
                            ' count toward progress.
                            If Not (nameExploded.Count < 3) Then
                                Dim templateName As String = nameExploded(0)
                                Dim layerName As String = nameExploded(1)
                                Dim partName As String = ""
                                Dim resourcePrefix As String = "MV_" & catName & "_"
                                Dim mask As String = ""
                                Dim isMaskFile As Boolean = False
                                Dim isSubfile As Boolean = False
                                Dim processThis As Boolean = False

                                ' The layer must appear in the template's layer list with exactly
                                ' the same spelling. Otherwise processThis stays False and the
                                ' file is dropped without a trace entry.
                                If _templates.ContainsKey(templateName) Then
                                    If _templates(templateName).GetLayerList.Contains(layerName) Then
                                        partName = GetPartFromLayer(layerName)
                                        resourcePrefix = resourcePrefix & partName & "_" & nameExploded(2)
                                        processThis = True
                                    End If
                                End If

                                If processThis Then
                                    Dim lastPart As String = nameExploded(nameExploded.Count - 1)
                                    Dim finalName As String = ""
                                    ' The copy entry is created before the suffix is examined, but
                                    ' it is filled only after AddFile has named the destination.
                                    Dim copyData As New FILE_COPY_DATA
                                    ' The suffix rules and finalName results match
                                    ' ImportMVLikeFolder. "T_Face_p01_c1_m2", for example, yields
                                    ' mask key data from "m2" and finalName "p01".
                                    If lastPart = "c" Then
                                        isMaskFile = True
                                        isSubfile = False
                                        mask = ""
                                        For i As Integer = 3 To nameExploded.Count - 1
                                            If finalName.Length > 0 Then
                                                finalName = finalName & "_"
                                            End If
                                            finalName = finalName & nameExploded(i - 1)
                                        Next
                                    Else
                                        If Left(lastPart, 1) = "c" Then
                                            isSubfile = True
                                            isMaskFile = False
                                            mask = ""
                                            For i As Integer = 3 To nameExploded.Count - 1
                                                If finalName.Length > 0 Then
                                                    finalName = finalName & "_"
                                                End If
                                                finalName = finalName & nameExploded(i - 1)
                                            Next
                                        Else
                                            If Left(lastPart, 1) = "m" Then
                                                isSubfile = True
                                                isMaskFile = False
                                                mask = GetMaskKeyFromID(lastPart)
                                                For i As Integer = 3 To nameExploded.Count - 2
                                                    If finalName.Length > 0 Then
                                                        finalName = finalName & "_"
                                                    End If
                                                    finalName = finalName & nameExploded(i - 1)
                                                Next
                                            Else
                                                isSubfile = False
                                                isMaskFile = False
                                                mask = ""
                                                For i As Integer = 3 To nameExploded.Count
                                                    If finalName.Length > 0 Then
                                                        finalName = finalName & "_"
                                                    End If
                                                    finalName = finalName & nameExploded(i - 1)
                                                Next
                                            End If
                                        End If
                                    End If


                                    ' Keys from an earlier import are removed once per run, so
                                    ' re-importing the same folder rebuilds those resources
                                    ' instead of duplicating them.
                                    If _resources.ContainsKey(resourcePrefix) And Not resourcesDealt.Contains(resourcePrefix) Then
                                        DeleteResource(resourcePrefix)
                                    End If

                                    ' The ID combines the current tick count in hex with a
                                    ' counter, as in ImportMVLikeFolder. Only the first file of
                                    ' each key creates the resource.
                                    If Not resourcesDealt.Contains(resourcePrefix) Then
                                        Dim resourceID As String = DateTime.Now.Ticks.ToString("X").ToLower & "-" & (_resources.Count + resourcesDealt.Count + 1).ToString

                                        resourcesDealt.Add(resourcePrefix)
                                        _resources.Add(resourcePrefix, New genResource(resourcePrefix, resourceID))
                                        _resources(resourcePrefix).AddCategory(catName)
                                        _resources(resourcePrefix).SetPart(partName)
                                        _resources(resourcePrefix).AddAuthor("Kadokawa")
                                        _resources(resourcePrefix).AddTag("RPG Maker MV")
                                        ' Get Icon file here
                                        Dim iconFile As String = path & "Variation\" & catName & "\icon_" & ConvertMVLayerToIcon(layerName) & "_" & finalName & ".png"
                                        ' An icon file in Variation is preferred. If it is
                                        ' missing, only the three body keys fall back to a
                                        ' built-in image, and any other key just gets a trace
                                        ' entry.
                                        If File.Exists(iconFile) Then
                                            _resources(resourcePrefix).AddIcon()
                                            Dim cData As New FILE_COPY_DATA
                                            cData.source = iconFile
                                            cData.destination = _resources(resourcePrefix).GetIconPath
                                            ' In the resource folder
                                            copyFiles.Add(cData)
                                        Else
                                            If resourcePrefix = "MV_Female_Body_p01" Then
                                                _resources(resourcePrefix).AddIcon()
                                                ' The icon path is built with backslashes, so they
                                                ' are replaced with the platform separator before
                                                ' the bitmap is saved as PNG directly, without going
                                                ' through the copy queue.
                                                My.Resources.bodyF.Save(_resources(resourcePrefix).GetIconPath.Replace("\", IO.Path.DirectorySeparatorChar), ImageFormat.Png)
                                            ElseIf resourcePrefix = "MV_Kid_Body_p01" Then
                                                _resources(resourcePrefix).AddIcon()
                                                My.Resources.bodyK.Save(_resources(resourcePrefix).GetIconPath.Replace("\", IO.Path.DirectorySeparatorChar), ImageFormat.Png)
                                            ElseIf resourcePrefix = "MV_Male_Body_p01" Then
                                                _resources(resourcePrefix).AddIcon()
                                                My.Resources.bodyM.Save(_resources(resourcePrefix).GetIconPath.Replace("\", IO.Path.DirectorySeparatorChar), ImageFormat.Png)
                                            Else
                                                ' The warning is written to the trace log
                                                ' immediately, and no summary message box is shown
                                                ' at the end.
                                                AddLog(LOG_FILE.Trace, "WARNING - Imported icon not found for resource " & resourcePrefix)
                                            End If
                                        End If
                                    End If


                                    ' The file entry is added to the resource for every processed
                                    ' file, not only to the one that created the key.
                                    If isSubfile Then
                                        _resources(resourcePrefix).AddFile(templateName, layerName, mask)
                                    Else
                                        _resources(resourcePrefix).AddFile(templateName, layerName, isMaskFile)
                                    End If

                                    copyData.source = filePath
                                    ' The destination relies on AddFile having just been called
                                    ' for this file.
                                    copyData.destination = GetResourceFolder() & _resources(resourcePrefix).GetLatestAddedFileName()

                                    ' In the resource folder
                                    copyFiles.Add(copyData)
                                End If
                            End If
                        Next
                    Next
                End If
            Next

            If useProgress Then
                pbar.Minimum = 0
                pbar.Maximum = copyFiles.Count
            End If
            lbl.Text = "Copying images to the generator folder..."

            Application.DoEvents()

            ' All queued icon and image copies run here, after the scan, while the bar shows the
            ' copy count as its maximum.
            ParallelFileCopy(copyFiles, Nothing)

            ' Resources are saved before gradients are touched, so a failure reading gradients.png
            ' does not affect the resource database.
            SaveResourceDatabase(writer)

            lbl.Text = "Reading gradient file..."
            ' The gradient image is expected at the root of the import folder, next to the
            ' template folders.
            Dim gradientFile As String = path & "gradients.png"
            Dim gradientResults As List(Of genGradientColor) = ImportGradientFile(gradientFile)
            ' Names and categories are assigned only when exactly 70 gradients are read. Otherwise
            ' the results are still added below, without these names and categories being set
            ' here.
            If gradientResults.Count = 70 Then
                ' Create the categories
                AddGradientCategory("Skin")
                ' The five gradient categories are added before any gradient is assigned to them.
                AddGradientCategory("Eyes")
                AddGradientCategory("Clothes")
                AddGradientCategory("Hair")
                AddGradientCategory("Other")

                ' Indexes 0 to 22 are 23 hair colors, numbered from 1, so index 0 becomes hair
                ' color 1 and index 22 hair color 23.
                For i As Integer = 0 To 22
                    gradientResults(i).SetCategory("Hair")
                    gradientResults(i).SetName("RMMV Hair Color " & (i + 1).ToString)
                Next

                ' Index 23 is the single gradient placed in the Other category.
                gradientResults(23).SetCategory("Other")
                gradientResults(23).SetName("RMMV Unusable color")

                ' Indexes 24 to 35 give 12 eye colors. Subtracting 23 numbers them from 1, so
                ' index 24 is eye color 1.
                For i As Integer = 24 To 35
                    gradientResults(i).SetCategory("Eyes")
                    gradientResults(i).SetName("RMMV Eye Color " & (i - 23).ToString)
                Next

                ' Indexes 36 to 52 give 17 skin colors, numbered from 1 by subtracting 35.
                For i As Integer = 36 To 52
                    gradientResults(i).SetCategory("Skin")
                    gradientResults(i).SetName("RMMV Skin Color " & (i - 35).ToString)
                Next

                ' Indexes 53 to 69 give the remaining 17 clothing colors, numbered from 1 by
                ' subtracting 52.
                For i As Integer = 53 To 69
                    gradientResults(i).SetName("RMMV Clothing Color " & (i - 52).ToString)
                    gradientResults(i).SetCategory("Clothes")
                Next
            End If

            ' Only add if not exists already
            For Each grad As genGradientColor In gradientResults
                ' A gradient is skipped when its category already holds the same color string, so
                ' re-importing the same gradients.png adds no duplicates.
                If Not GradientsContain(grad.GetCategory, grad.GetColorString) Then
                    _gradients.Add(grad)
                End If
            Next

            ' The gradient database is rewritten through the writer opened at the start, including
            ' gradients that existed before this import.
            SaveGradientDatabase(gradWriter)

            ' The bar is set to full only after both databases have been saved.
            If useProgress Then
                pbar.Value = pbar.Maximum
            End If
        Else
            ' Opening gradient.dat emptied it, so it gets the unchanged gradients back.
            If gradWriter IsNot Nothing Then SaveGradientDatabase(gradWriter)
            ' The save error is reported after gradient.dat has been restored, and no import work
            ' is done.
            generatorDatabase.ErrorSavingDatabase()
        End If

    End Sub
End Class
