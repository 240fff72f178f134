' Edits the resource catalogue in memory and writes it back to the database and the resource
' folder only when Apply is pressed. SetupVariables copies every database resource into a
' ResourceChange that keeps both its initial and its edited state. Each control handler copies the
' selected entry out of changes_in_resources, edits the copy, writes it back, refreshes the lists
' and calls RefreshWarnings. RefreshWarnings compares initial against new state to decide whether
' Apply is offered, and disables Apply while any red warning remains. The is_setup_gui flag is
' raised whenever code sets controls itself, so change handlers do not treat that as user input.
' btnApply_Click moves, writes or deletes picture files, then rebuilds and saves the resource set
' from the surviving changes.
Imports System.IO
Imports System.Web.Script.Serialization

Public Class frmResources
    ' List of all the changes provided by this form, created at launch (but persistent between each launch)
    Public Structure ResourceChange
        ' State of the resource
        Dim IsNew, HasBeenDeleted As Boolean

        ' Initial state of the resource
        Dim InitialName As String
        ''' <summary>
        ''' When NewHasIcon is True but NewIcon is Nothing, the icon is read from disk by TimeKey
        ''' when the resource is displayed; the pair InitialHasIcon/NewHasIcon is compared by
        ''' RefreshWarnings to detect an icon change.
        ''' </summary>
        Dim InitialHasIcon As Boolean
        ''' <summary>
        ''' The Initial lists are separate List instances from the New lists (see SetupVariables),
        ''' so editing a New list never alters the baseline that RefreshWarnings compares against.
        ''' </summary>
        Dim InitialCategories As List(Of String)
        Dim InitialPart As String
        Dim InitialAuthors, InitialTags As List(Of String)
        ''' <summary>
        ''' InitialFiles holds only file names, in their original order; RefreshWarnings compares it
        ''' position by position with the NewName of each entry in NewFiles, so reordering files
        ''' alone counts as a change.
        ''' </summary>
        Dim InitialFiles As List(Of String)

        ' Identifier key
        Dim TimeKey As String

        ' Final state of the resource
        Dim NewName As String
        ''' <summary>
        ''' NewHasIcon turns True once an icon is picked; the picked picture stays in NewIcon until
        ''' Apply writes it to the icon file named after TimeKey.
        ''' </summary>
        Dim NewHasIcon As Boolean
        Dim NewCategories As List(Of String)
        Dim NewPart As String
        Dim NewAuthors, NewTags As List(Of String)
        ''' <summary>
        ''' NewFiles keeps every file, including ones flagged deleted, so its positions line up with
        ''' the rows of lsvFileList; flagged files are only dropped at Apply.
        ''' </summary>
        Dim NewFiles As List(Of FileChange)
        Dim NewIcon As Image
    End Structure

    ' List of the changes in the resource's files
    Public Structure FileChange
        ' State of the file (values are superior to false when it's modified or should be removed/added later, this will save bandwidth and time)
        ' HasBeenDeleted=True will replace layer/type/etc with "-- None --"
        Dim IsNew, HasBeenDeleted As Boolean

        ' Initial state of the file
        Dim InitialType As genResource.RESOURCE_FILE_TYPE
        ''' <summary>
        ''' Initial template, layer and mask key describe the file as loaded; RefreshWarnings
        ''' compares each against its New counterpart to detect edits.
        ''' </summary>
        Dim InitialTemplate, InitialLayer, InitialMaskKey As String
        Dim InitialIsMaskFile As Boolean

        ' Final state of the file
        Dim NewType As genResource.RESOURCE_FILE_TYPE
        ''' <summary>
        ''' An empty NewLayer means no layer: the file is shown as "-- None --", gets "null" in its
        ''' generated name and is left out at Apply. NewMaskKey is used for Subfile files and
        ''' NewIsMaskFile for MaskFile files.
        ''' </summary>
        Dim NewTemplate, NewLayer, NewMaskKey As String
        Dim NewIsMaskFile As Boolean

        ' The name is always refreshed when modifying other values automatically. This will help instead of re-analyzing the file every time
        Dim InitialName, NewName As String
        ' The new image, if null, means that we keep the same (as initial state is equal to save path)
        Dim NewImage As Image
    End Structure

    ' List of all the changes made by the user. Will be flushed to the database on closeing after a lot of checks
    Dim changes_in_resources As List(Of ResourceChange)

    ' The list of resources currently displayed on the left list. Contains the change id in changes_in_resource, which is the correct value (important to not lose changes and track each and every change, even deleted one)
    Dim displayed_resources_id As List(Of Integer)

    ' Prevents the GUI from being refreshed. This is used when the GUI is changing values at it's own
    Dim is_setup_gui As Boolean = False

    ' Template keys
    Dim template_keys As List(Of String)

    ' ===================================================================================
    ' ================================ [...] FORM LOAD [...] ============================
    ' ===================================================================================

    ''' <summary>
    ''' Executed when the form is loaded
    ''' </summary>
    Private Sub frmResources_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Create variables and load from database
        SetupVariables()

        ' Setup the UI
        SetupGUI()

        ' Check for warnings
        RefreshWarnings("frmResources_Load")
    End Sub

    ' ===================================================================================
    ' ================================ [...] WARNINGS [...] =============================
    ' ===================================================================================

    ''' <summary>
    ''' Updates the warnings list
    ''' </summary>
    Private Sub RefreshWarnings(origin As String)
        ' One pass yields three results: changes_to_save decides whether Apply and "Discard
        ' changes" are offered, warnings_exist marks a blocking red warning that disables Apply,
        ' and warning_id numbers the entries and, when it stays at zero, selects the plain "No
        ' warnings." text.
        Dim changes_to_save As Boolean = False
        Dim warnings_exist As Boolean = False
        Dim warning_id As Integer = 0

        ' The string builder that store the warnings in order to write them in a RTF file
        Dim WarningBuilder As New System.Text.StringBuilder
        ' The RTF colour table makes \cf1 black and \cf2 red; blocking warnings are wrapped in
        ' \cf2 ... \cf1 so the text after each of them returns to black.
        WarningBuilder.Append("{\rtf1\ansi")
        WarningBuilder.Append("{\colortbl;\red0\green0\blue0;\red255\green0\blue0;}")

        ' List of resource names encountered/met in order to detect duplicates
        Dim encountered_resources As New List(Of String)
        ' Duplicated names are only collected during the loop and reported after it, so each name
        ' shared by several resources gets a single warning.
        Dim duplicated_resources As New List(Of String)

        ' Loop on each change made by the user
        For Each change As ResourceChange In changes_in_resources
            ' If the resource is a new one (hasn't been deleted as it's still valid then), then it's not the default state and we can export the changes
            If change.IsNew Xor change.HasBeenDeleted Then
                changes_to_save = True
            End If
            ' Scalar fields are compared directly; each list gets a count check plus Except,
            ' because Except alone misses additions: Initial {a} against New {a, b} gives an empty
            ' Initial.Except(New) and is caught only by the differing counts.
            changes_to_save = changes_to_save Or change.InitialHasIcon <> change.NewHasIcon
            changes_to_save = changes_to_save Or change.InitialName <> change.NewName
            changes_to_save = changes_to_save Or change.InitialPart <> change.NewPart
            changes_to_save = changes_to_save Or change.InitialCategories.Count <> change.NewCategories.Count
            changes_to_save = changes_to_save Or change.InitialCategories.Except(change.NewCategories).Any
            changes_to_save = changes_to_save Or change.InitialAuthors.Count <> change.NewAuthors.Count
            changes_to_save = changes_to_save Or change.InitialAuthors.Except(change.NewAuthors).Any
            changes_to_save = changes_to_save Or change.InitialTags.Count <> change.NewTags.Count
            changes_to_save = changes_to_save Or change.InitialTags.Except(change.NewTags).Any

            ' Check for duplicated resource names. Those are not allowed.
            If Not change.HasBeenDeleted Then
                ' Resources flagged deleted skip the duplicate check and every warning below, so
                ' flagging one of two same-named resources clears the duplicate warning.
                If Not encountered_resources.Contains(change.NewName) Then
                    encountered_resources.Add(change.NewName)
                Else
                    warnings_exist = True
                    If Not duplicated_resources.Contains(change.NewName) Then duplicated_resources.Add(change.NewName)
                End If

                ' If a resource has no part set, it won't be display (can't be aligned)
                If change.NewPart = "" Then
                    ' btnApply_Click treats a resource with an empty NewPart like a deleted one,
                    ' which is what this advisory warning announces.
                    warning_id += 1
                    WarningBuilder.Append(warning_id.ToString & ". Resource " & change.NewName & " isn't associated with any part. Resources without parts will be removed." & "\line ")
                End If

                ' Missing categories and a missing icon are advisory only: they add a numbered
                ' line in black but leave warnings_exist unchanged, so Apply stays enabled.
                If change.NewCategories.Count = 0 Then
                    warning_id += 1
                    WarningBuilder.Append(warning_id.ToString & ". Resource " & change.NewName & " isn't associated with any category. Resources without categories cannot be used." & "\line ")
                End If

                If Not change.NewHasIcon Then
                    warning_id += 1
                    WarningBuilder.Append(warning_id.ToString & ". Resource " & change.NewName & " has not been given an icon. It is advised to add an icon to every resource." & "\line ")
                End If

                ' Check for resources without pictures or without file. Those are a special case.
                Dim file_paths As New List(Of String)
                ' Per-resource counters: resources_without_files counts files with an empty
                ' NewLayer, resources_without_images counts new undeleted files still lacking a
                ' picture, and template_layer_channel_count maps a template/layer name prefix to a
                ' Point whose X counts regular files and Y counts mask files.
                Dim resources_without_files As Integer = 0
                Dim resources_without_images As Integer = 0
                Dim template_layer_channel_count As New Dictionary(Of String, Point)
                For Each file As FileChange In change.NewFiles
                    ' Every file's NewName goes into file_paths, deleted ones included, for the
                    ' positional comparison with InitialFiles further down.
                    file_paths.Add(file.NewName)

                    changes_to_save = changes_to_save Or file.NewIsMaskFile <> file.InitialIsMaskFile
                    changes_to_save = changes_to_save Or file.NewLayer <> file.InitialLayer
                    changes_to_save = changes_to_save Or file.NewTemplate <> file.InitialTemplate
                    changes_to_save = changes_to_save Or file.NewType <> file.InitialType
                    changes_to_save = changes_to_save Or file.NewMaskKey <> file.InitialMaskKey

                    ' A picked picture always counts as a change, and so does flagging a file that
                    ' existed before; flagging a file added in this session does not.
                    If Not file.NewImage Is Nothing Then
                        changes_to_save = True
                    End If

                    If file.HasBeenDeleted And Not file.IsNew Then
                        changes_to_save = True
                    End If

                    ' Check for the combo template/layer/#mask pic <= #pic AND #mask pic <= 1 condition
                    Dim template_and_layer_array() As String = Split(file.NewName, "_")
                    Dim regular_id As String = template_and_layer_array(0) & "_" & template_and_layer_array(1)
                    ' Only undeleted MaskFile-type files that have a layer are counted; Subfile
                    ' files and layerless files never reach the regular/mask count check.
                    If Not file.HasBeenDeleted And file.NewType = genResource.RESOURCE_FILE_TYPE.MaskFile And file.NewLayer <> "" Then
                        If Not template_layer_channel_count.ContainsKey(regular_id) Then
                            template_layer_channel_count.Add(regular_id, New Point(0, 0))
                        End If
                        ' Point is a structure, so the dictionary hands back a copy; the entry is
                        ' removed and re-added to store the incremented counts.
                        Dim channel_count As Point = template_layer_channel_count(regular_id)
                        If file.NewIsMaskFile Then
                            channel_count.Y += 1
                        Else
                            channel_count.X += 1
                        End If
                        template_layer_channel_count.Remove(regular_id)
                        template_layer_channel_count.Add(regular_id, channel_count)
                    End If

                    ' A new, undeleted file that still has no picture is counted toward a red
                    ' warning, which keeps Apply disabled until a picture is given.
                    If file.IsNew And file.NewImage Is Nothing And Not file.HasBeenDeleted Then
                        resources_without_images += 1
                    End If

                    ' Counts every file whose NewLayer is empty, whether or not it is flagged
                    ' deleted.
                    If file.NewLayer = "" Then
                        resources_without_files += 1
                    End If
                Next
                If resources_without_images = 1 Then
                    warning_id += 1
                    warnings_exist = True
                    WarningBuilder.Append("\cf2 " & warning_id.ToString & ". Resource " & change.NewName & " has one file without picture. You have to specify the picture." & "\cf1 \line ")
                ElseIf resources_without_images > 1 Then
                    warning_id += 1
                    warnings_exist = True
                    WarningBuilder.Append("\cf2 " & warning_id.ToString & ". Resource " & change.NewName & " has " & resources_without_images.ToString & " files without picture. You have to specify the pictures." & "\cf1 \line ")
                End If
                ' Tested before the singular and plural branches, so a resource whose files all
                ' lack a layer gets the deletion message; a resource with no files at all gives 0
                ' = 0 and gets the same message, matching Apply, which drops a resource when every
                ' file counts as removed.
                If resources_without_files = change.NewFiles.Count Then
                    warning_id += 1
                    WarningBuilder.Append(warning_id.ToString & ". Resource " & change.NewName & " has no file with a layer. The resource will be deleted." & "\line ")
                ElseIf resources_without_files = 1 Then
                    warning_id += 1
                    WarningBuilder.Append(warning_id.ToString & ". Resource " & change.NewName & " has 1 file without layers. The file will be deleted." & "\line ")
                ElseIf resources_without_files > 1 Then
                    warning_id += 1
                    WarningBuilder.Append(warning_id.ToString & ". Resource " & change.NewName & " has " & resources_without_files.ToString & " files without layers. Those files will be deleted." & "\line ")
                End If

                ' Check for the combo template/layer/#mask pic == #pic AND #mask pic <= 1 condition
                For Each pair As KeyValuePair(Of String, Point) In template_layer_channel_count
                    ' The key is split back apart for the message: "T1\head_1a2b-3" gives template
                    ' "T1" (the text before the backslash) and layer "head" (the text after it up
                    ' to the first underscore).
                    Dim template_key As String = Split(pair.Key, "\")(0)
                    Dim layer_key As String = Split(Split(pair.Key, "\")(1), "_")(0)

                    ' Per template and layer: masks without a regular file, more than one regular
                    ' file, or more than one mask file are red and block Apply; regular files
                    ' without a mask only add an advisory line. Example: X=1, Y=0 gives just the
                    ' advisory; X=2, Y=1 gives one red line.
                    If pair.Value.X = 0 And pair.Value.Y > 0 Then
                        warnings_exist = True
                        warning_id += 1
                        WarningBuilder.Append("\cf2 " & warning_id.ToString & ". Resource " & change.NewName & " has no regular file for template " & template_key & ", layer " & layer_key & ". You must fix that issue." & "\cf1 \line ")
                    End If
                    If pair.Value.X > 1 Then
                        warnings_exist = True
                        warning_id += 1
                        WarningBuilder.Append("\cf2 " & warning_id.ToString & ". Resource " & change.NewName & " has more than one regular file for template " & template_key & ", layer " & layer_key & ". You must fix that issue." & "\cf1 \line ")
                    End If
                    If pair.Value.X > 0 And pair.Value.Y = 0 Then
                        warning_id += 1
                        WarningBuilder.Append(warning_id.ToString & ". Resource " & change.NewName & " has no mask file for template " & template_key & ", layer " & layer_key & ". You won't be able to change colors without a mask file." & "\line ")
                    End If
                    If pair.Value.Y > 1 Then
                        warnings_exist = True
                        warning_id += 1
                        WarningBuilder.Append("\cf2 " & warning_id.ToString & ". Resource " & change.NewName & " has more than one mask file for template " & template_key & ", layer " & layer_key & ". You must fix that issue." & "\cf1 \line ")
                    End If
                Next

                ' Check if the file list has changed
                If file_paths.Count <> change.InitialFiles.Count Then
                    ' Unequal counts mean files were added; with equal counts the loop below
                    ' compares names position by position, so a reorder or a rename also counts as
                    ' a change.
                    changes_to_save = True
                Else
                    For i As Integer = 0 To change.InitialFiles.Count - 1
                        If file_paths(i) <> change.InitialFiles(i) Then
                            changes_to_save = True
                        End If
                    Next
                End If
            End If
        Next

        ' Check for duplicated resources (displayed each time since they are disallowed and cause serious damage to the database)
        For Each duplicate As String In duplicated_resources
            ' Duplicate-name warnings are always red and are numbered after every per-resource
            ' warning.
            warning_id += 1
            warnings_exist = True
            WarningBuilder.Append("\cf2 " & warning_id.ToString & ". Resource name " & duplicate & " is duplicated. Resource names must be unique." & "\cf1 \line ")
        Next

        WarningBuilder.Append("}")

        ' Black and red lines both raise warning_id, so an advisory-only state still shows the
        ' numbered list; only when nothing was appended does the box show plain text.
        If warning_id = 0 Then
            rtfWarnings.Text = "No warnings."
        Else
            rtfWarnings.Rtf = WarningBuilder.ToString
        End If

        ' btnCancel.Tag is read by frmResources_FormClosing: "Discard" makes closing ask for
        ' confirmation, "Close" closes without asking.
        If changes_to_save Then
            btnApply.Visible = True
            btnCancel.Text = "Discard changes"
            btnCancel.Tag = "Discard"
        Else
            btnApply.Visible = False
            btnCancel.Text = "Close"
            btnCancel.Tag = "Close"
        End If

        ' Apply stays visible whenever there is something to save but is disabled while any red
        ' warning exists.
        btnApply.Enabled = Not warnings_exist

        Me.Select()
    End Sub

    ' ===================================================================================
    ' ================================ [...] USER INTERFACE [...] =======================
    ' ===================================================================================

    ''' <summary>
    ''' Setup form user interface
    ''' </summary>
    Private Sub SetupGUI()
        ' is_setup_gui stays raised while the combo boxes are filled and their indexes set, so the
        ' filter handlers do not rebuild the list on each assignment; RefreshResourceList is
        ' called once, explicitly, near the end.
        is_setup_gui = True

        ' Closing button
        btnCancel.Tag = "Close"

        ' Pictures are drag/droppable
        picIcon.AllowDrop = True
        picPreview.AllowDrop = True

        ' Duplicate is disabled
        btnDuplicateResource.Enabled = False

        ' Resource category
        cmbFilterCategory.BeginUpdate()
        ' The four filter combos stay inside BeginUpdate until the end of the method, because
        ' category, part, tag and author entries are appended at different points below; index 0
        ' of each is the "*All ..." entry that RefreshResourceList treats as no filter.
        cmbFilterCategory.Items.Clear()
        cmbFilterCategory.Items.Add("*All categories")
        ' Resource part
        cmbFilterPart.BeginUpdate()
        cmbFilterPart.Items.Clear()
        cmbFilterPart.Items.Add("*All parts")
        ' Resource authors
        cmbFilterAuthor.BeginUpdate()
        cmbFilterAuthor.Items.Clear()
        cmbFilterAuthor.Items.Add("*All authors")
        ' Resource tags
        cmbFilterTag.BeginUpdate()
        cmbFilterTag.Items.Clear()
        cmbFilterTag.Items.Add("*All tags")

        ' Resource categories
        lstCategories.BeginUpdate()
        lstCategories.Items.Clear()
        ' Category keys feed both the editing checklist and the category filter, in the same
        ' order.
        For Each category_key As String In generatorDatabase.GetCategoryList
            lstCategories.Items.Add(category_key, False)
            cmbFilterCategory.Items.Add(category_key)
        Next
        lstCategories.EndUpdate()

        ' Resource part
        cmbPart.BeginUpdate()
        cmbPart.Items.Clear()
        ' Index 0 "-- None --" stands for an empty part; cmbPart_SelectedIndexChanged and
        ' lsvResourceList_EndSelectedIndexChanged translate between it and NewPart = "".
        cmbPart.Items.Add("-- None --")
        For Each part_key As String In generatorDatabase.GetPartList
            cmbPart.Items.Add(part_key)
            cmbFilterPart.Items.Add(part_key)
        Next
        cmbPart.EndUpdate()

        ' File Template and layer
        cmbFileTemplate.BeginUpdate()
        cmbFileTemplate.Items.Clear()
        ' cmbFileTemplate shows full names while template_keys keeps the matching keys at the same
        ' index, so a selected index maps back to a key through template_keys.
        template_keys = New List(Of String)
        For Each template_key As String In generatorDatabase.GetTemplateList
            cmbFileTemplate.Items.Add(generatorDatabase.GetTemplate(template_key).GetFullName)
            template_keys.Add(template_key)
        Next
        cmbFileTemplate.EndUpdate()
        If cmbFileTemplate.Items.Count > 0 Then
            cmbFileTemplate.SelectedIndex = 0
        End If

        ' File mask and layer
        lstMaskColor.BeginUpdate()
        lstMaskColor.Items.Clear()
        imlMask.Images.Clear()
        ' Image 0 and item 0 form the "None" entry, so the mask at position n of GetMaskList sits
        ' at item and image index n+1; lsvFileList_SelectedIndexChanged relies on that offset.
        imlMask.Images.Add(My.Resources.noColor)
        lstMaskColor.Items.Add("None", 0)
        Dim mask_image_index As Integer = 0
        For Each mask_key As String In generatorDatabase.GetMaskList
            mask_image_index += 1
            ' Each swatch is a 16x16 bitmap filled with the mask colour; the item's Name is the
            ' mask key, which lstMaskColor_SelectedIndexChanged reads back into NewMaskKey, while
            ' its text is the display name.
            Dim mask_pic As Image = New Bitmap(16, 16)
            Dim gfx As Graphics = Graphics.FromImage(mask_pic)
            gfx.FillRectangle(New SolidBrush(generatorDatabase.GetMask(mask_key).GetColor), New Rectangle(0, 0, 16, 16))
            gfx.Dispose()
            imlMask.Images.Add(mask_pic)
            lstMaskColor.Items.Add(generatorDatabase.GetMask(mask_key).GetKey, generatorDatabase.GetMask(mask_key).GetName, mask_image_index)
        Next
        lstMaskColor.EndUpdate()

        ' Lists used to filter by tags and by authors
        Dim tag_list As New List(Of String)
        ' The tag and author filters are built from the loaded changes, de-duplicated and sorted;
        ' txtTags_TextChanged and txtAuthors_TextChanged rebuild them the same way after each
        ' edit.
        Dim author_list As New List(Of String)
        For Each change As ResourceChange In changes_in_resources
            For Each tag As String In change.NewTags
                If Not tag_list.Contains(tag) Then tag_list.Add(tag)
            Next
            For Each author As String In change.NewAuthors
                If Not author_list.Contains(author) Then author_list.Add(author)
            Next
        Next
        tag_list.Sort()
        author_list.Sort()

        ' Resource tags
        For Each tag As String In tag_list
            cmbFilterTag.Items.Add(tag)
        Next

        ' Resource authors
        For Each author As String In author_list
            cmbFilterAuthor.Items.Add(author)
        Next

        cmbFilterCategory.EndUpdate()
        cmbFilterPart.EndUpdate()
        cmbFilterAuthor.EndUpdate()
        cmbFilterTag.EndUpdate()

        ' Setting every filter to index 0 shows all resources; with is_setup_gui raised these
        ' assignments do not trigger a refresh of their own.
        cmbFilterCategory.SelectedIndex = 0
        cmbFilterPart.SelectedIndex = 0
        cmbFilterAuthor.SelectedIndex = 0
        cmbFilterTag.SelectedIndex = 0
        RefreshResourceList("SetupGUI")

        ' The flag is lowered before SelectResource so the selection change reaches
        ' lsvResourceList_SelectedIndexChanged and fills the property panel for the first row.
        is_setup_gui = False

        ' Select first resource
        SelectResource(0)
    End Sub

    ''' <summary>
    ''' Returns the category string sepparated by comas
    ''' </summary>
    Private Function GetCategoryString(change As ResourceChange) As String
        ' Joins with ", " and no trailing separator: {"a", "b"} gives "a, b" and an empty list
        ' gives an empty string.
        Dim category_builder As New System.Text.StringBuilder
        For i As Integer = 0 To change.NewCategories.Count - 1
            If i > 0 Then
                category_builder.Append(", ")
            End If
            category_builder.Append(change.NewCategories(i))
        Next
        Return category_builder.ToString
    End Function

    ''' <summary>
    ''' Returns the author string sepparated by comas
    ''' </summary>
    Private Function GetAuthorString(change As ResourceChange) As String
        ' Same joining as GetCategoryString, applied to NewAuthors.
        Dim author_builder As New System.Text.StringBuilder
        For i As Integer = 0 To change.NewAuthors.Count - 1
            If i > 0 Then
                author_builder.Append(", ")
            End If
            author_builder.Append(change.NewAuthors(i))
        Next
        Return author_builder.ToString
    End Function

    ''' <summary>
    ''' Returns the tag string sepparated by comas.
    ''' </summary>
    Private Function GetTagString(change As ResourceChange) As String
        ' Same joining as GetCategoryString, applied to NewTags.
        Dim tag_builder As New System.Text.StringBuilder
        For i As Integer = 0 To change.NewTags.Count - 1
            If i > 0 Then
                tag_builder.Append(", ")
            End If
            tag_builder.Append(change.NewTags(i))
        Next
        Return tag_builder.ToString
    End Function

    ''' <summary>
    ''' Updates the resource list
    ''' </summary>
    Private Sub RefreshResourceList(origin As String)
        ' displayed_resources_id is rebuilt together with the rows: row n of lsvResourceList shows
        ' changes_in_resources(displayed_resources_id(n)). Every handler reading the selection
        ' goes through this map, so it has to be rebuilt whenever the rows are.
        displayed_resources_id = New List(Of Integer)

        lsvResourceList.BeginUpdate()
        lsvResourceList.Items.Clear()

        Dim index As Integer = 0
        ' Loop throught each change
        For Each change As ResourceChange In changes_in_resources
            ' Filters combine with And; a combo at index 0 ("*All ...") adds no condition and the
            ' new-resources checkbox keeps only IsNew entries. Example: category "Hats" with
            ' author "X" shows only resources carrying both.
            Dim is_displayed As Boolean = True

            ' Start filtering
            If cmbFilterCategory.SelectedIndex > 0 Then
                is_displayed = is_displayed And change.NewCategories.Contains(cmbFilterCategory.SelectedItem.ToString)
            End If
            If cmbFilterAuthor.SelectedIndex > 0 Then
                is_displayed = is_displayed And change.NewAuthors.Contains(cmbFilterAuthor.SelectedItem.ToString)
            End If
            If cmbFilterTag.SelectedIndex > 0 Then
                is_displayed = is_displayed And change.NewTags.Contains(cmbFilterTag.SelectedItem.ToString)
            End If
            If cmbFilterPart.SelectedIndex > 0 Then
                is_displayed = is_displayed And change.NewPart = cmbFilterPart.SelectedItem.ToString
            End If
            If chkFilterNewResources.Checked Then
                is_displayed = is_displayed And change.IsNew
            End If

            ' Display if necessary
            If is_displayed Then
                displayed_resources_id.Add(index)

                Dim item_name As String = change.NewName
                ' Deleted resources stay listed with a "{Removed}" prefix, so they can still be
                ' selected and restored.
                If change.HasBeenDeleted Then item_name = "{Removed} " & item_name

                ' The item key is the position in changes_in_resources, not the row number.
                Dim li As ListViewItem = lsvResourceList.Items.Add(index.ToString, item_name, 0)
                li.SubItems.Add(GetCategoryString(change))
                li.SubItems.Add(change.NewPart)
                li.SubItems.Add(GetAuthorString(change))
                li.SubItems.Add(GetTagString(change))
            End If

            ' index advances for every change, shown or not, so it always equals the position in
            ' changes_in_resources.
            index += 1
        Next

        ' Use proper size
        lsvResourceList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lsvResourceList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        lsvResourceList.EndUpdate()

        ' Items.Clear dropped the selection, so both controls end up disabled until a row is
        ' selected again.
        btnRemoveResource.Enabled = lsvResourceList.SelectedIndices.Count > 0
        grpResourceProperties.Enabled = lsvResourceList.SelectedIndices.Count > 0
    End Sub

    ''' <summary>
    ''' Updates the file list. The fucntion will load informations from the change list and write the UI list.
    ''' </summary>
    Private Sub RefreshFileList(origin As String)
        lsvFileList.BeginUpdate()
        lsvFileList.Items.Clear()
        ' Only the first selected resource's files are shown. Rows are added in NewFiles order, so
        ' a row index equals the position in NewFiles, which the file handlers use directly.
        If lsvResourceList.SelectedIndices.Count > 0 Then
            ' If only one is selected, display the file list so the user can browse the resources
            Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
            Dim change_id As Integer = displayed_resources_id(selected_resource_id)

            For Each file_change As FileChange In changes_in_resources(change_id).NewFiles
                ' Prefixes mark state: "{Rmv}" for a file flagged deleted and "{No Pic}" for a
                ' new, undeleted file without a picture, the same condition as the red warning in
                ' RefreshWarnings.
                Dim template_item_name As String = file_change.NewTemplate
                If file_change.HasBeenDeleted Then
                    template_item_name = "{Rmv} " & template_item_name
                End If
                If file_change.IsNew Then
                    If file_change.NewImage Is Nothing And Not file_change.HasBeenDeleted Then
                        template_item_name = "{No Pic} " & template_item_name
                    End If
                End If
                Dim li As New ListViewItem(template_item_name)
                ' The generated file name is shown as a tooltip rather than in a column.
                li.ToolTipText = file_change.NewName
                If file_change.NewLayer = "" Then
                    li.SubItems.Add("-- None --")
                Else
                    li.SubItems.Add(file_change.NewLayer)
                End If
                ' The third column tells a Subfile apart from a regular or mask file; the fourth
                ' shows a mask name for subfiles and "---" otherwise.
                If file_change.NewType = genResource.RESOURCE_FILE_TYPE.Subfile Then
                    li.SubItems.Add("Sub File")
                    If file_change.NewMaskKey = "" Then
                        li.SubItems.Add("-- None --")
                    Else
                        li.SubItems.Add(generatorDatabase.GetMask(file_change.NewMaskKey).GetName)
                    End If
                Else
                    If file_change.NewIsMaskFile Then
                        li.SubItems.Add("Mask file")
                    Else
                        li.SubItems.Add("Regular file")
                    End If
                    li.SubItems.Add("---")
                End If
                lsvFileList.Items.Add(li)
            Next
        End If
        lsvFileList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lsvFileList.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
        lsvFileList.EndUpdate()
    End Sub

    ''' <summary>
    ''' Reads the database and create a change for every existing resource, in the resource change list. Data is pulled again (because the form may have been opened, closed then reopened) each time it's shown in order to allow the user to discard changes and reload the page.
    ''' </summary>
    Private Sub SetupVariables()
        ' Create a new change list (discard all changes previously committed)
        changes_in_resources = New List(Of ResourceChange)

        ' First of all, read each resource from the database
        For Each resource As genResource In generatorDatabase.GetResources.Values
            Dim change As ResourceChange

            ' At the beginning, no file has been changed
            change.IsNew = False
            ' Loaded resources start as neither new nor deleted, so until edited they leave
            ' changes_to_save False in RefreshWarnings.
            change.HasBeenDeleted = False

            ' Pas infos
            change.TimeKey = resource.GetTimeKey
            ' GetKey serves as the resource name; InitialName is what btnApply_Click passes to
            ' DeleteResource when an existing resource is removed.
            change.InitialName = resource.GetKey
            change.NewName = resource.GetKey
            change.InitialHasIcon = resource.HasIcon
            change.NewHasIcon = resource.HasIcon
            ' Duplicate these informations (one for the original state and one for the updated value)
            change.InitialCategories = New List(Of String)
            ' Initial and New lists are filled by the same loops but into separate List instances,
            ' so later edits to the New lists leave the baseline untouched.
            change.NewCategories = New List(Of String)
            For Each categ As String In resource.GetCategories
                change.InitialCategories.Add(categ)
                change.NewCategories.Add(categ)
            Next
            change.InitialPart = resource.GetPart
            change.NewPart = resource.GetPart()
            change.InitialAuthors = New List(Of String)
            change.NewAuthors = New List(Of String)
            For Each author As String In resource.GetAuthors
                change.InitialAuthors.Add(author)
                change.NewAuthors.Add(author)
            Next
            change.InitialTags = New List(Of String)
            change.NewTags = New List(Of String)
            For Each tag As String In resource.GetTags
                change.InitialTags.Add(tag)
                change.NewTags.Add(tag)
            Next

            ' Files are a little longer to setup
            change.InitialFiles = New List(Of String)
            change.NewFiles = New List(Of FileChange)
            ' NewIcon starts empty; a stored icon is loaded from disk by TimeKey only when the
            ' resource is displayed.
            change.NewIcon = Nothing
            For Each file As genResource.RESOURCE_FILE_DATA In resource.GetFiles
                Dim file_change As New FileChange

                ' InitialFiles records names in database order, the baseline for the positional
                ' file comparison in RefreshWarnings.
                change.InitialFiles.Add(file.Name)

                file_change.InitialName = file.Name
                file_change.NewName = file.Name
                file_change.IsNew = False
                file_change.HasBeenDeleted = False
                file_change.InitialType = file.FileType
                file_change.NewType = file.FileType
                file_change.InitialTemplate = file.TemplateKey
                file_change.NewTemplate = file.TemplateKey
                file_change.InitialLayer = file.LayerKey
                file_change.NewLayer = file.LayerKey
                file_change.InitialMaskKey = file.MaskKey
                file_change.NewMaskKey = file.MaskKey
                file_change.InitialIsMaskFile = file.IsMaskFile
                file_change.NewIsMaskFile = file.IsMaskFile
                ' NewImage Nothing means the picture still lives on disk under InitialName; Apply
                ' then only moves it if the name changed.
                file_change.NewImage = Nothing

                change.NewFiles.Add(file_change)
            Next

            changes_in_resources.Add(change)
        Next
    End Sub

    ''' <summary>
    ''' Selects the resource at the specified position
    ''' </summary>
    Private Sub SelectResource(index As Integer)
        ' An out-of-range index, such as row 0 of an empty filtered list, does nothing and leaves
        ' the duplicate button as it was.
        If lsvResourceList.Items.Count > index Then
            btnDuplicateResource.Enabled = True
            lsvResourceList.Items(index).Selected = True
        End If
    End Sub

    ' ===================================================================================
    ' ================================ [...] FILTERING [...] ============================
    ' ===================================================================================

    Private Sub cmbFilterCategory_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFilterCategory.SelectedIndexChanged
        ' is_setup_gui is raised around the rebuild so selection events from the cleared list are
        ' ignored, then lowered so selecting row 0 refreshes the property panel.
        If Not is_setup_gui Then
            is_setup_gui = True
            RefreshResourceList("cmbFilterCategory_SelectedIndexChanged")
            is_setup_gui = False
            SelectResource(0)
        End If
    End Sub

    Private Sub cmbFilterPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFilterPart.SelectedIndexChanged
        ' Same rebuild-then-select pattern as the category filter.
        If Not is_setup_gui Then
            is_setup_gui = True
            RefreshResourceList("cmbFilterPart_SelectedIndexChanged")
            is_setup_gui = False
            SelectResource(0)
        End If
    End Sub

    Private Sub cmbFilterAuthor_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFilterAuthor.SelectedIndexChanged
        If Not is_setup_gui Then
            is_setup_gui = True
            RefreshResourceList("cmbFilterAuthor_SelectedIndexChanged")
            is_setup_gui = False
            SelectResource(0)
        End If
    End Sub

    Private Sub cmbFilterTag_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFilterTag.SelectedIndexChanged
        If Not is_setup_gui Then
            is_setup_gui = True
            RefreshResourceList("cmbFilterTag_SelectedIndexChanged")
            is_setup_gui = False
            SelectResource(0)
        End If
    End Sub

    ' ===================================================================================
    ' ================================ [...] RESOURCE EDITING [...] =====================
    ' ===================================================================================

    ''' <summary>
    ''' When list of resources selected is largely changed, just update multiple selected at one time.
    ''' </summary>
    Private Sub lsvResourceList_EndSelectedIndexChanged()
        ' For single mode (if one resource is selected, the page refresh more informations that when more than one resource is selected at the same time (less data to display)
        If lsvResourceList.SelectedIndices.Count > 0 Then
            ' Fields are filled from the first selected row only; grpResourceProperties is enabled
            ' for exactly one selection, so with several rows the values are shown but cannot be
            ' edited.
            is_setup_gui = True

            ' If only one resource is selected (or if the filtering algorithm tagged the change(s) "displayed")
            Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
            Dim change_id As Integer = displayed_resources_id(selected_resource_id)

            btnRemoveResource.Enabled = lsvResourceList.SelectedIndices.Count > 0
            grpResourceProperties.Enabled = lsvResourceList.SelectedIndices.Count = 1

            txtResourceName.Text = changes_in_resources(change_id).NewName
            ' An empty part selects "-- None --" at index 0; any other part is selected by its
            ' text.
            If changes_in_resources(change_id).NewPart <> "" Then
                cmbPart.SelectedItem = changes_in_resources(change_id).NewPart
            Else
                cmbPart.SelectedIndex = 0
            End If
            ' Setup authors
            Dim author_builder As New System.Text.StringBuilder
            ' Authors and tags are shown one per line, the format that txtAuthors_TextChanged and
            ' txtTags_TextChanged split back into lists.
            For Each author As String In changes_in_resources(change_id).NewAuthors
                author_builder.AppendLine(author)
            Next
            txtAuthors.Text = author_builder.ToString
            ' Setup tags
            Dim tag_builder As New System.Text.StringBuilder
            For Each tag As String In changes_in_resources(change_id).NewTags
                tag_builder.AppendLine(tag)
            Next
            txtTags.Text = tag_builder.ToString
            ' Setup list of categories
            For i As Integer = 0 To lstCategories.Items.Count - 1
                ' Each checklist entry is checked exactly when NewCategories contains it;
                ' is_setup_gui keeps lstCategories_ItemCheck from writing these assignments back.
                If changes_in_resources(change_id).NewCategories.Contains(lstCategories.Items(i).ToString) Then
                    lstCategories.SetItemChecked(i, True)
                Else
                    lstCategories.SetItemChecked(i, False)
                End If
            Next
            ' Setup icon
            If changes_in_resources(change_id).NewHasIcon Then
                ' A freshly picked icon lives only in NewIcon until Apply; otherwise the saved
                ' icon is read from the icon folder by TimeKey.
                If Not changes_in_resources(change_id).NewIcon Is Nothing Then
                    picIcon.Image = changes_in_resources(change_id).NewIcon
                Else
                    picIcon.Image = LoadImage(GetIconFolder() & changes_in_resources(change_id).TimeKey & ".png")
                End If
            Else
                picIcon.Image = Nothing
            End If

            RefreshFileList("lsvResourceList_SelectedIndexChanged")

            ' Remove/restore if necessary
            is_setup_gui = False
            ' The button offers "Restore" only when every selected resource is flagged deleted; a
            ' mixed selection shows "Remove". btnRemoveResource_Click reads this label to pick its
            ' direction.
            Dim has_been_deleted As Boolean = True
            For Each index As Integer In lsvResourceList.SelectedIndices
                has_been_deleted = has_been_deleted And changes_in_resources(displayed_resources_id(index)).HasBeenDeleted
            Next
            If has_been_deleted Then
                btnRemoveResource.Text = "Restore"
            Else
                btnRemoveResource.Text = "Remove"
            End If

            ' Select the first file
            If changes_in_resources(change_id).NewFiles.Count > 0 Then
                ' is_setup_gui is already lowered, so selecting file row 0 runs
                ' lsvFileList_SelectedIndexChanged and fills the file editors.
                grpFiles.Enabled = True
                lsvFileList.Items(0).Selected = True
            Else
                ' No file to pick
                is_setup_gui = True
                ' With no files, the editors are cleared under is_setup_gui and then disabled,
                ' leaving only New file available.
                cmbFileTemplate.SelectedIndex = -1
                chkMaskFile.Checked = False
                lstMaskColor.SelectedIndices.Clear()
                picPreview.Image = Nothing
                is_setup_gui = False
                cmbFileTemplate.Enabled = False
                cmbFileLayer.Enabled = False
                chkMaskFile.Enabled = False
                lstMaskColor.Enabled = False
                btnFileDown.Enabled = False
                btnFileUp.Enabled = False
                btnRemoveFile.Enabled = False
                btnNewFile.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates the UI when the user has selected another resource
    ''' </summary>
    Private Sub lsvResourceList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lsvResourceList.SelectedIndexChanged
        If Not is_setup_gui Then
            ' When it's called, just re-setting all values for the whole list
            If lsvResourceList.SelectedIndices.Count > 1 Then
                ' A multi-row selection raises a burst of events; the timer's Tag marks a pending
                ' refresh so the timer is started once and timTrick_Tick does a single refresh. A
                ' single selection refreshes at once; an empty selection does nothing.
                If timTrick.Tag Is Nothing Then
                    timTrick.Tag = "Selection"
                    timTrick.Start()
                End If
            ElseIf lsvResourceList.SelectedIndices.Count = 1 Then
                ' If one resource is selected (just what we expect) then launch form refresh
                lsvResourceList_EndSelectedIndexChanged()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates the UI when the user selects another file on the fileList
    ''' </summary>
    Private Sub lsvFileList_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lsvFileList.SelectedIndexChanged
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 And lsvFileList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                Dim resource_position As Integer = lsvResourceList.SelectedIndices(0)
                Dim resource_id As Integer = displayed_resources_id(resource_position)
                ' The file row index is used directly as an index into NewFiles, since
                ' RefreshFileList adds rows in that order.
                Dim file_id As Integer = lsvFileList.SelectedIndices(0)

                Dim r As FileChange = changes_in_resources(resource_id).NewFiles(file_id)

                cmbFileTemplate.Enabled = True
                cmbFileLayer.Enabled = True
                ' Preview source: a new file without a picture shows the import placeholder, a
                ' file with a picked picture shows that picture, and an untouched existing file is
                ' read from the resource folder under its InitialName.
                If r.NewImage Is Nothing And r.IsNew Then
                    picPreview.Image = My.Resources.ImportPicture
                ElseIf Not r.NewImage Is Nothing Or r.IsNew Then
                    picPreview.Image = r.NewImage
                Else
                    picPreview.Image = LoadImage(GetResourceFolder() & r.InitialName)
                End If

                ' The position is looked up in GetTemplateList, assuming the order used to fill
                ' cmbFileTemplate in SetupGUI. Setting the index while is_setup_gui is raised
                ' sends cmbFileTemplate_SelectedIndexChanged into its branch that only clears the
                ' layer list.
                For i As Integer = 0 To generatorDatabase.GetTemplateList.Count - 1
                    If generatorDatabase.GetTemplateList(i) = r.NewTemplate Then
                        cmbFileTemplate.SelectedIndex = i
                    End If
                Next

                ' The layer list is rebuilt for this template and the resource's part before the
                ' file's layer is selected; an empty layer selects "-- None --".
                RefreshLayerList()
                If r.NewLayer = "" Then
                    cmbFileLayer.SelectedIndex = 0
                Else
                    cmbFileLayer.SelectedItem = r.NewLayer
                End If

                ' Subfiles pick a colour in lstMaskColor and cannot be mask files; MaskFile-type
                ' files use the mask checkbox instead and no colour.
                If r.NewType = genResource.RESOURCE_FILE_TYPE.Subfile Then
                    chkMaskFile.Checked = False
                    chkMaskFile.Enabled = False
                    lstMaskColor.Enabled = True
                    lstMaskColor.SelectedIndices.Clear()
                    If r.NewMaskKey = "" Then
                        lstMaskColor.Items(0).Selected = True
                        lstMaskColor.Items(0).EnsureVisible()
                    Else
                        For i As Integer = 0 To generatorDatabase.GetMaskList.Count - 1
                            If generatorDatabase.GetMaskList(i) = r.NewMaskKey Then
                                ' i + 1 skips the "None" entry at index 0.
                                lstMaskColor.Items(i + 1).Selected = True
                                lstMaskColor.Items(i + 1).EnsureVisible()
                            End If
                        Next
                    End If
                ElseIf r.NewType = genResource.RESOURCE_FILE_TYPE.MaskFile Then
                    lstMaskColor.SelectedIndices.Clear()
                    lstMaskColor.Enabled = False
                    chkMaskFile.Enabled = True
                    chkMaskFile.Checked = r.NewIsMaskFile
                End If

                ' Up and down are enabled only where a neighbour exists: file 0 cannot move up and
                ' the last file cannot move down.
                btnFileDown.Enabled = file_id < lsvFileList.Items.Count - 1
                btnFileUp.Enabled = file_id > 0
                btnRemoveFile.Enabled = True
                btnNewFile.Enabled = True
                If r.HasBeenDeleted Then
                    btnRemoveFile.Text = "*"
                Else
                    btnRemoveFile.Text = "x"
                End If

                ' Only files added in this session may change template; this overrides the Enabled
                ' = True set above.
                cmbFileTemplate.Enabled = r.IsNew

                is_setup_gui = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the Layer list
    ''' </summary>
    Private Sub cmbFileTemplate_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFileTemplate.SelectedIndexChanged
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 And lsvFileList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the change object and detect the resource/file
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
                Dim selected_file_id As Integer = lsvFileList.SelectedIndices(0)

                ' Change
                Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)
                ' ResourceChange and FileChange are structures, so these are copies. NewFiles is a
                ' reference shared with the stored entry, so replacing the file inside it reaches
                ' the stored resource directly, while the outer RemoveAt/Insert stores the
                ' structure's own fields.
                Dim file_change As FileChange = resource_change.NewFiles(selected_file_id)
                ' template_keys turns the combo index back into a template key.
                file_change.NewTemplate = template_keys(cmbFileTemplate.SelectedIndex)

                ' If color per file, switch to sub-file mode. If color per mask is enabled, switch from sub-file to mask file
                If generatorDatabase.GetTemplate(file_change.NewTemplate).GetColorMode = genTemplate.COLOR_MODE.Files Then
                    file_change.NewType = genResource.RESOURCE_FILE_TYPE.Subfile
                    file_change.NewIsMaskFile = False
                Else
                    file_change.NewType = genResource.RESOURCE_FILE_TYPE.MaskFile
                    file_change.NewMaskKey = ""
                End If

                ' Rename new file name
                file_change.NewName = GenerateNewFileName(resource_change, file_change)

                ' UI refresh
                resource_change.NewFiles.RemoveAt(selected_file_id)
                resource_change.NewFiles.Insert(selected_file_id, file_change)
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, resource_change)

                ' Rebuilding the file list drops the selection, so the row is reselected after
                ' is_setup_gui is lowered, which runs lsvFileList_SelectedIndexChanged and
                ' refreshes the editors for the new type.
                RefreshFileList("cmbFileTemplate_SelectedIndexChanged")
                RefreshLayerList()

                is_setup_gui = False
                lsvFileList.Items(selected_file_id).Selected = True

                ' Warnings check
                RefreshWarnings("cmbFileTemplate_SelectedIndexChanged")
            End If
        Else
            ' When the index is set by code, the layer list is only cleared; the code that set it
            ' refills it through RefreshLayerList.
            cmbFileLayer.Items.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Compute and display the new layer list
    ''' </summary>
    Private Sub RefreshLayerList()
        ' Lists only layers of the selected template whose associated part equals the resource's
        ' NewPart, after a "-- None --" entry at index 0 that cmbFileLayer_SelectedIndexChanged
        ' maps to an empty layer. Example: for part "head" the list holds "-- None --" plus the
        ' layers tied to "head".
        If lsvResourceList.SelectedIndices.Count > 0 And cmbFileTemplate.SelectedIndex > -1 Then
            is_setup_gui = True

            Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
            Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
            ' The template key is taken from GetTemplateList at the combo index, relying on the
            ' order SetupGUI used to fill cmbFileTemplate.
            Dim template_key As String = generatorDatabase.GetTemplateList(cmbFileTemplate.SelectedIndex)
            Dim layer_part As String = changes_in_resources(change_resource_id).NewPart

            cmbFileLayer.BeginUpdate()
            cmbFileLayer.Items.Clear()
            cmbFileLayer.Items.Add("-- None --")
            For Each layer_key As String In generatorDatabase.GetTemplate(template_key).GetLayerList
                Dim layer As genLayer = generatorDatabase.GetTemplate(template_key).GetLayerData(layer_key)
                If layer.GetAssociatedPart = layer_part Then
                    cmbFileLayer.Items.Add(layer_key)
                End If
            Next
            cmbFileLayer.EndUpdate()
        End If
    End Sub

    ''' <summary>
    ''' Check for enabled status, then call the function.
    ''' </summary>
    Private Sub picPreview_Click(sender As Object, e As EventArgs) Handles picPreview.Click
        ' The picture and its surrounding panel both open the same picker.
        AskForPictureReplacement()
    End Sub

    ''' <summary>
    ''' Check for enabled status, then call the function.
    ''' </summary>
    Private Sub pnlPreview_Click(sender As Object, e As EventArgs) Handles pnlPreview.Click
        AskForPictureReplacement()
    End Sub

    ''' <summary>
    ''' Ask for the user to change/replace the current picture
    ''' </summary>
    Private Sub AskForPictureReplacement()
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 And lsvFileList.SelectedIndices.Count > 0 Then
                ' Get the user selection
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
                Dim selected_file_id As Integer = lsvFileList.SelectedIndices(0)

                ' Changes
                Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)
                Dim file_change As FileChange = resource_change.NewFiles(selected_file_id)

                ' Get the correct template
                Dim template_width As Integer = generatorDatabase.GetTemplate(file_change.NewTemplate).GetWidth
                ' The selected file's template dimensions are shown in the dialog title and
                ' checked against the chosen picture.
                Dim template_height As Integer = generatorDatabase.GetTemplate(file_change.NewTemplate).GetHeight

                Dim filechooser As New OpenFileDialog
                filechooser.CheckFileExists = True
                filechooser.CheckPathExists = True
                filechooser.Filter = "PNG Image (*.png)|*.png"
                filechooser.Multiselect = False
                filechooser.ReadOnlyChecked = False
                filechooser.ShowHelp = False
                filechooser.ShowReadOnly = False
                filechooser.Title = "Select the file: " & template_width.ToString & "x" & template_height.ToString & " pixels"
                If filechooser.ShowDialog = DialogResult.OK Then
                    Dim picture As Image = LoadImage(filechooser.FileName)
                    If Not picture Is Nothing Then
                        Dim willreplace As Boolean = True
                        ' Unlike drag and drop, which needs an exact match, a wrong-sized picture
                        ' is accepted here after a Yes/No confirmation; larger and smaller
                        ' pictures get separate messages.
                        If picture.Width > template_width Or picture.Height > template_height Then
                            willreplace = MessageBox.Show("For this template, the file should have a " & template_width.ToString & "x" & template_height.ToString & " dimension. The file will be cropped if you import it. Do you want to continue ?", "Incorrect dimension", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
                        ElseIf picture.Width < template_width Or picture.Height < template_height Then
                            willreplace = MessageBox.Show("For this template, the file should have a " & template_width.ToString & "x" & template_height.ToString & " dimension. The file is smaller than expected. Do you want to continue ?", "Incorrect dimension", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes
                        End If

                        If willreplace Then
                            ' Storing NewImage makes the file count as changed in RefreshWarnings
                            ' and removes its "{No Pic}" mark; the picture is written to disk only
                            ' at Apply.
                            is_setup_gui = True

                            file_change.NewImage = picture
                            resource_change.NewFiles.RemoveAt(selected_file_id)
                            resource_change.NewFiles.Insert(selected_file_id, file_change)
                            changes_in_resources.RemoveAt(change_resource_id)
                            changes_in_resources.Insert(change_resource_id, resource_change)

                            picPreview.Image = picture
                            RefreshFileList("AskForPictureReplacement")
                            lsvFileList.Items(selected_file_id).Selected = True

                            is_setup_gui = False

                            ' Warnings check
                            RefreshWarnings("AskForPictureReplacement")
                        End If
                    Else
                        ' LoadImage returning Nothing is treated as a file that is not a readable
                        ' picture.
                        MessageBox.Show("Please select a picture file.", "Incorrect file format", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
        End If
        RefreshWarnings("AskForPictureReplacement")
    End Sub

    ''' <summary>
    ''' Automatically checks if the dropped data is a picture!
    ''' </summary>
    Private Sub picPreview_DragEnter(sender As Object, e As DragEventArgs) Handles picPreview.DragEnter
        ' Any file drop is accepted as a copy here; whether it is a usable picture is decided in
        ' the DragDrop handler.
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' If dragging a valid file (doesn't check for files without pictures after that), apply!
    ''' </summary>
    Private Sub picPreview_DragDrop(sender As Object, e As DragEventArgs) Handles picPreview.DragDrop
        Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' Only a drop of exactly one file is handled; a drop of several files is ignored.
        If files.Count = 1 Then
            If lsvResourceList.SelectedIndices.Count > 0 And lsvFileList.SelectedIndices.Count > 0 Then
                ' Get the user selection to get the change_object to modify
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
                Dim selected_file_id As Integer = lsvFileList.SelectedIndices(0)

                Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)
                Dim file_change As FileChange = resource_change.NewFiles(selected_file_id)

                ' Check that the picture that is going to be opened has right dimmensions (template-dependant)
                Dim template_width As Integer = generatorDatabase.GetTemplate(file_change.NewTemplate).GetWidth
                Dim template_height As Integer = generatorDatabase.GetTemplate(file_change.NewTemplate).GetHeight

                Dim picture As Image = LoadImage(files(0))
                If Not picture Is Nothing Then
                    ' A dropped picture must match the template size exactly; there is no
                    ' confirmation path as in AskForPictureReplacement.
                    If picture.Width = template_width And picture.Height = template_height Then
                        ' RIGHT DIMENSION
                        is_setup_gui = True

                        file_change.NewImage = picture
                        resource_change.NewFiles.RemoveAt(selected_file_id)
                        resource_change.NewFiles.Insert(selected_file_id, file_change)
                        changes_in_resources.RemoveAt(change_resource_id)
                        changes_in_resources.Insert(change_resource_id, resource_change)

                        picPreview.Image = picture
                        RefreshFileList("picPreview_DragDrop")
                        lsvFileList.Items(selected_file_id).Selected = True

                        is_setup_gui = False

                        ' Warnings check
                        RefreshWarnings("picPreview_DragDrop")
                    Else
                        MessageBox.Show("For this template, the file must have a " & template_width.ToString & "x" & template_height.ToString & " dimension. Please select a file with this size.", "Incorrect dimension", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                Else
                    MessageBox.Show("Please select a picture file.", "Incorrect file format", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If
    End Sub

    ' ===================================================================================
    ' ================================ [...] ADD/REMOVE RESOURCES [...] =================
    ' ===================================================================================

    ''' <summary>
    ''' Creates a new resource
    ''' </summary>
    Private Sub btnNewResource_Click(sender As Object, e As EventArgs) Handles btnNewResource.Click
        ' Every field is assigned below, including empty lists, because RefreshWarnings and the
        ' list code call Count and Contains on them.
        Dim change As ResourceChange

        ' Base permissions
        change.IsNew = True
        change.HasBeenDeleted = False
        change.InitialCategories = New List(Of String)
        change.InitialPart = ""
        change.InitialAuthors = New List(Of String)
        change.InitialTags = New List(Of String)
        change.NewCategories = New List(Of String)
        change.NewPart = ""
        change.NewAuthors = New List(Of String)
        change.NewTags = New List(Of String)

        ' Take "properties from the clonable resources" if any
        If lsvResourceList.SelectedIndices.Count = 1 Then
            ' With exactly one resource selected, its categories, authors, tags and part are
            ' copied into both Initial and New, so they do not count as edits; the resource is
            ' still saved because IsNew alone sets changes_to_save.
            Dim duplicatable_change As ResourceChange = changes_in_resources(displayed_resources_id(lsvResourceList.SelectedIndices(0)))
            For Each category As String In duplicatable_change.NewCategories
                change.InitialCategories.Add(category)
                change.NewCategories.Add(category)
            Next
            For Each author As String In duplicatable_change.NewAuthors
                change.InitialAuthors.Add(author)
                change.NewAuthors.Add(author)
            Next
            For Each tag As String In duplicatable_change.NewTags
                change.InitialTags.Add(tag)
                change.NewTags.Add(tag)
            Next
            change.InitialPart = duplicatable_change.NewPart
            change.NewPart = duplicatable_change.NewPart
        End If

        ' Example: with 7 entries, deleted ones included, the new resource is "New resource 8" and
        ' its TimeKey is the current tick count in lowercase hexadecimal followed by "-8".
        Dim new_res_id As Integer = changes_in_resources.Count + 1

        ' Basic properties
        change.InitialName = "New resource " & new_res_id.ToString
        change.InitialHasIcon = False
        ' TimeKey is embedded in every file name by GenerateNewFileName and names the icon file,
        ' so it is set once here and stays fixed through renames.
        change.TimeKey = (DateTime.Now.Ticks.ToString("X")).ToLower() & "-" & new_res_id.ToString
        change.NewName = change.InitialName
        change.NewHasIcon = False
        change.NewIcon = Nothing
        change.InitialFiles = New List(Of String)
        change.NewFiles = New List(Of FileChange)

        changes_in_resources.Add(change)

        ' Set all filters OFF so the resource is for sure shown
        is_setup_gui = True
        ' Filters are reset under is_setup_gui so no refresh runs per assignment, but the
        ' new-resources filter is switched on, so the list then shows only resources created in
        ' this session, this one included.
        cmbFilterAuthor.SelectedIndex = 0
        cmbFilterTag.SelectedIndex = 0
        cmbFilterCategory.SelectedIndex = 0
        cmbFilterPart.SelectedIndex = 0
        chkFilterNewResources.Checked = True

        ' Refresh the list and automatically select the last resource
        is_setup_gui = False
        RefreshResourceList("btnNewResource_Click")
        ' Rows are matched by name because the row position is only known after filtering; each
        ' displayed row with that name is selected and scrolled into view.
        For i As Integer = 0 To displayed_resources_id.Count - 1
            If changes_in_resources(displayed_resources_id(i)).NewName = change.NewName Then
                lsvResourceList.Items(i).Selected = True
                lsvResourceList.Items(i).EnsureVisible()
            End If
        Next

        ' Warnings check
        RefreshWarnings("btnNewResource_Click")
    End Sub

    Private Sub chkFilterNewResources_CheckedChanged(sender As Object, e As EventArgs) Handles chkFilterNewResources.CheckedChanged
        If Not is_setup_gui Then
            is_setup_gui = True
            RefreshResourceList("chkFilterNewResources_CheckedChanged")
            is_setup_gui = False
            SelectResource(0)
        End If
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' Closing goes through frmResources_FormClosing, which asks for confirmation when there
        ' are unsaved changes.
        Me.Close()
    End Sub

    Private Sub frmResources_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Prompts only when RefreshWarnings set the button to "Discard" and Apply has not tagged
        ' itself "Saved"; answering No cancels the close. Discarding writes nothing, since the
        ' edits live only in changes_in_resources, which SetupVariables rebuilds from the database
        ' on each load.
        If btnCancel.Tag.ToString = "Discard" And btnApply.Tag Is Nothing Then
            Dim result As DialogResult = MessageBox.Show(Me, "Are you sure you want to discard all your changes?", _
                                                           "Discard all changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If result = DialogResult.No Then
                e.Cancel = True
            Else
                e.Cancel = False
            End If
        Else
            e.Cancel = False
        End If
    End Sub

    Private Sub lstCategories_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCategories.ItemCheck
        ' ItemCheck fires before the check state changes, so CheckedIndices would still show the
        ' old state. The handler applies e.NewValue itself first, with Tag set so the nested
        ' ItemCheck raised by SetItemCheckState is ignored, then reads CheckedIndices to rebuild
        ' NewCategories.
        If lstCategories.Tag Is Nothing And Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the selected resource position
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)

                ' Remove the event handler while we manually update the checkbox
                lstCategories.Tag = "Updating"
                lstCategories.SetItemCheckState(e.Index, e.NewValue)
                lstCategories.Tag = Nothing

                ' Get the change object indx
                Dim change As ResourceChange = changes_in_resources(change_resource_id)
                ' NewCategories is replaced by a fresh list in checklist order rather than edited
                ' in place, so InitialCategories stays intact.
                change.NewCategories = New List(Of String)
                For Each index As Integer In lstCategories.CheckedIndices
                    change.NewCategories.Add(lstCategories.Items(index).ToString)
                Next
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, change)

                ' UI Update
                UpdateResourceListAtIndex(selected_resource_id)
                lstCategories.Select()
                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("lstCategories_ItemCheck")
            End If
        End If
    End Sub

    Private Sub cmbPart_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPart.SelectedIndexChanged
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the selected resource position
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)

                ' Get the change object index
                Dim change As ResourceChange = changes_in_resources(change_resource_id)
                ' Index 0 "-- None --" stores an empty part, which RefreshWarnings reports and
                ' Apply treats as removal.
                If cmbPart.SelectedIndex = 0 Then
                    change.NewPart = ""
                Else
                    change.NewPart = cmbPart.SelectedItem.ToString
                End If

                ' Now update subfiles : each file which doesn't match the new part layers should be unchecked
                For i As Integer = 0 To change.NewFiles.Count - 1
                    ' For each file, the layers of its template tied to the new part are
                    ' collected; a file whose layer is not among them loses its layer and is
                    ' renamed, since the layer is part of the name. Example: switching from "head"
                    ' to "body" clears a file on a layer tied to "head".
                    Dim file As FileChange = change.NewFiles(i)
                    Dim template_key As String = file.NewTemplate
                    Dim layers As New List(Of String)
                    For Each layer_key As String In generatorDatabase.GetTemplate(template_key).GetLayerList
                        Dim layer As genLayer = generatorDatabase.GetTemplate(template_key).GetLayerData(layer_key)
                        If layer.GetAssociatedPart = change.NewPart Then
                            If Not layers.Contains(layer_key) Then layers.Add(layer_key)
                        End If
                    Next
                    If Not layers.Contains(file.NewLayer) Then
                        file.NewLayer = ""
                        file.NewName = GenerateNewFileName(change, file)
                        ' FileChange is a structure and file is a copy, so the element inside
                        ' NewFiles is replaced to keep the edit.
                        change.NewFiles.RemoveAt(i)
                        change.NewFiles.Insert(i, file)
                    End If
                Next

                ' UI Update
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, change)
                ' Only this row is redrawn, keeping scroll position; the filters are not
                ' re-evaluated until the next full refresh of the list.
                UpdateResourceListAtIndex(selected_resource_id)
                RefreshFileList("cmbPart_SelectedIndexChanged")

                cmbPart.Select()
                is_setup_gui = False

                ' Warnings Check
                RefreshWarnings("cmbPart_SelectedIndexChanged")
            End If
        End If
    End Sub

    Private Sub txtResourceName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtResourceName.TextChanged
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the selected resource position
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)

                ' Get the change object index
                Dim change As ResourceChange = changes_in_resources(change_resource_id)
                ' The name is stored as typed, without trimming; a name shared with another
                ' undeleted resource is reported by RefreshWarnings as a red warning.
                change.NewName = txtResourceName.Text
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, change)

                ' The caret position is saved before the row is redrawn and restored together with
                ' focus afterwards, so typing continues at the same place.
                Dim cursor As Integer = txtResourceName.SelectionStart

                ' UI Update
                UpdateResourceListAtIndex(selected_resource_id)

                txtResourceName.Focus()
                txtResourceName.SelectionStart = cursor

                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("txtResourceName_TextChanged")
            End If
        End If
    End Sub

    Private Sub txtTags_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTags.TextChanged
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the selected resource position
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)

                ' Get the change object index and clear the array
                Dim change As ResourceChange = changes_in_resources(change_resource_id)
                ' Each non-blank line, trimmed, becomes one tag: the lines " red ", "" and "blue"
                ' give {"red", "blue"}. Repeated lines are kept as repeated tags.
                change.NewTags = New List(Of String)
                For Each str As String In txtTags.Lines
                    ' Ignore empty lines
                    If Trim(str) <> "" Then change.NewTags.Add(Trim(str))
                Next
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, change)

                Dim cursor As Integer = txtTags.SelectionStart

                ' UI Update
                UpdateResourceListAtIndex(selected_resource_id)

                ' Tag filter update
                Dim tag_list As New List(Of String)
                ' The tag filter is rebuilt from all changes, deleted ones included, so tags
                ' introduced or removed by this edit appear in or vanish from it.
                For Each change_item As ResourceChange In changes_in_resources
                    For Each tag As String In change_item.NewTags
                        If Not tag_list.Contains(tag) Then tag_list.Add(tag)
                    Next
                Next
                tag_list.Sort()
                Dim selected_tag As String = ""
                ' The current filter choice is restored by text if that tag still exists,
                ' otherwise the filter falls back to "*All tags"; is_setup_gui keeps these
                ' assignments from re-filtering the list.
                If cmbFilterTag.SelectedIndex > 0 Then selected_tag = cmbFilterTag.SelectedItem.ToString
                cmbFilterTag.BeginUpdate()
                cmbFilterTag.Items.Clear()
                cmbFilterTag.Items.Add("*All tags")
                For Each tag As String In tag_list
                    cmbFilterTag.Items.Add(tag)
                Next
                cmbFilterTag.EndUpdate()
                If selected_tag = "" Then
                    cmbFilterTag.SelectedIndex = 0
                Else
                    If cmbFilterTag.Items.Contains(selected_tag) Then
                        cmbFilterTag.SelectedItem = selected_tag
                    Else
                        cmbFilterTag.SelectedIndex = 0
                    End If
                End If

                txtTags.Focus()
                txtTags.SelectionStart = cursor

                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("txtTags_TextChanged")
            End If
        End If
    End Sub

    Private Sub txtAuthors_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtAuthors.TextChanged
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the selected resource position
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)

                ' Get the change object index and clear the array
                Dim change As ResourceChange = changes_in_resources(change_resource_id)
                ' Same line splitting and filter rebuild as txtTags_TextChanged, applied to
                ' authors.
                change.NewAuthors = New List(Of String)
                For Each str As String In txtAuthors.Lines
                    ' Ignore empty lines
                    If Trim(str) <> "" Then change.NewAuthors.Add(Trim(str))
                Next
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, change)

                Dim cursor As Integer = txtAuthors.SelectionStart

                ' UI Update
                UpdateResourceListAtIndex(selected_resource_id)

                ' Author filter update
                Dim author_list As New List(Of String)
                For Each change_item As ResourceChange In changes_in_resources
                    For Each author As String In change_item.NewAuthors
                        If Not author_list.Contains(author) Then author_list.Add(author)
                    Next
                Next
                author_list.Sort()
                Dim selected_author As String = ""
                If cmbFilterAuthor.SelectedIndex > 0 Then selected_author = cmbFilterAuthor.SelectedItem.ToString
                cmbFilterAuthor.BeginUpdate()
                cmbFilterAuthor.Items.Clear()
                cmbFilterAuthor.Items.Add("*All authors")
                For Each author As String In author_list
                    cmbFilterAuthor.Items.Add(author)
                Next
                cmbFilterAuthor.EndUpdate()
                If selected_author = "" Then
                    cmbFilterAuthor.SelectedIndex = 0
                Else
                    If cmbFilterAuthor.Items.Contains(selected_author) Then
                        cmbFilterAuthor.SelectedItem = selected_author
                    Else
                        cmbFilterAuthor.SelectedIndex = 0
                    End If
                End If

                txtAuthors.Focus()
                txtAuthors.SelectionStart = cursor

                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("txtAuthors_TextChanged")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Updates the resource list at pos <paramref name="index"/>
    ''' </summary>
    Private Sub UpdateResourceListAtIndex(index As Integer)
        ' index is a row of lsvResourceList, mapped through displayed_resources_id to its change.
        Dim change_resource_id As Integer = displayed_resources_id(index)
        Dim change As ResourceChange = changes_in_resources(change_resource_id)

        lsvResourceList.BeginUpdate()
        Dim item_name As String = change.NewName
        If change.HasBeenDeleted Then item_name = "{Removed} " & item_name
        ' The row is replaced by a new item rather than edited; TopItem is saved and restored so
        ' the list does not scroll, and the row is reselected so the selection survives the
        ' replacement.
        Dim li As New ListViewItem(item_name)
        li.SubItems.Add(GetCategoryString(change))
        li.SubItems.Add(change.NewPart)
        li.SubItems.Add(GetAuthorString(change))
        li.SubItems.Add(GetTagString(change))
        Dim current_scroll As Integer = lsvResourceList.TopItem.Index
        lsvResourceList.Items.RemoveAt(index)
        lsvResourceList.Items.Insert(index, li)
        lsvResourceList.Items(index).Selected = True
        lsvResourceList.TopItem = lsvResourceList.Items(current_scroll)
        lsvResourceList.EndUpdate()
    End Sub

    Private Sub picIcon_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picIcon.Click
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 Then

                Dim filechooser As New OpenFileDialog
                filechooser.CheckFileExists = True
                filechooser.CheckPathExists = True
                filechooser.Filter = "PNG Image (*.png)|*.png"
                filechooser.Multiselect = False
                filechooser.ReadOnlyChecked = False
                filechooser.ShowHelp = False
                filechooser.ShowReadOnly = False
                filechooser.Title = "Select the icon file: 64x64 pixels"
                If filechooser.ShowDialog = DialogResult.OK Then
                    Dim picture As Image = LoadImage(filechooser.FileName)
                    If Not picture Is Nothing Then
                        ' Icons must be exactly 64x64; any other size is refused with a message
                        ' and nothing is stored.
                        If picture.Width = 64 And picture.Height = 64 Then
                            ' Get the selected resource position
                            is_setup_gui = True

                            Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                            Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)

                            ' Get the change object index
                            Dim change As ResourceChange = changes_in_resources(change_resource_id)

                            ' The icon is kept in memory and NewHasIcon is set; Apply writes it to
                            ' the icon file named after TimeKey.
                            change.NewIcon = picture
                            change.NewHasIcon = True
                            changes_in_resources.RemoveAt(change_resource_id)
                            changes_in_resources.Insert(change_resource_id, change)

                            picIcon.Image = picture
                            is_setup_gui = False

                            ' Warnings check
                            RefreshWarnings("picIcon_Click")
                        Else
                            MessageBox.Show("Icons must have a 64x64 dimension. Please select a file with this size.", "Incorrect dimension", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        MessageBox.Show("Please select a picture file.", "Incorrect file format", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub picIcon_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picIcon.DragEnter
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub picIcon_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles picIcon.DragDrop
        Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
        ' Same size check and storage as picIcon_Click, for a single dropped file.
        If files.Count = 1 Then
            Dim picture As Image = LoadImage(files(0))
            If Not picture Is Nothing Then
                If picture.Width = 64 And picture.Height = 64 Then
                    ' Get the selected resource position
                    is_setup_gui = True

                    Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                    Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)

                    ' Get the change object index
                    Dim change As ResourceChange = changes_in_resources(change_resource_id)

                    change.NewIcon = picture
                    change.NewHasIcon = True
                    changes_in_resources.RemoveAt(change_resource_id)
                    changes_in_resources.Insert(change_resource_id, change)

                    picIcon.Image = picture
                    is_setup_gui = False

                    ' Warnings check
                    RefreshWarnings("picIcon_DragDrop")
                Else
                    MessageBox.Show("Icons must have a 64x64 dimension. Please select a file with this size.", "Incorrect dimension", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Else
                MessageBox.Show("Please select a picture file.", "Incorrect file format", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End If
    End Sub

    Private Sub btnRemoveResource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveResource.Click
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' For all selected resources
                For Each selected_resource_id As Integer In lsvResourceList.SelectedIndices
                    ' Every selected row gets the same direction, taken from the button label set
                    ' by lsvResourceList_EndSelectedIndexChanged: "Restore" clears HasBeenDeleted
                    ' and any other label sets it. Nothing is removed from disk or database until
                    ' Apply.
                    Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
                    Dim change As ResourceChange = changes_in_resources(change_resource_id)

                    If btnRemoveResource.Text = "Restore" Then
                        change.HasBeenDeleted = False
                    Else
                        change.HasBeenDeleted = True
                    End If

                    changes_in_resources.RemoveAt(change_resource_id)
                    changes_in_resources.Insert(change_resource_id, change)

                    UpdateResourceListAtIndex(selected_resource_id)
                Next

                ' The label is then recomputed from the first selected resource only.
                Dim new_change As ResourceChange = changes_in_resources(displayed_resources_id(lsvResourceList.SelectedIndices(0)))

                If new_change.HasBeenDeleted Then
                    btnRemoveResource.Text = "Restore"
                Else
                    btnRemoveResource.Text = "Remove"
                End If

                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("cmbPart_SelectedIndexChanged")
            End If
        End If
    End Sub

    Private Sub btnRemoveFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveFile.Click
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 And lsvFileList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the user selection
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
                Dim selected_file_id As Integer = lsvFileList.SelectedIndices(0)

                ' Changes
                Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)
                Dim file_change As FileChange = resource_change.NewFiles(selected_file_id)

                ' Toggles the flag, so the same button both removes and restores; the label "*"
                ' means restore and "x" means remove. A flagged file stays in NewFiles until
                ' Apply.
                file_change.HasBeenDeleted = Not file_change.HasBeenDeleted
                resource_change.NewFiles.RemoveAt(selected_file_id)
                resource_change.NewFiles.Insert(selected_file_id, file_change)
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, resource_change)

                If file_change.HasBeenDeleted Then
                    btnRemoveFile.Text = "*"
                Else
                    btnRemoveFile.Text = "x"
                End If

                RefreshFileList("btnRemoveFile_Click")
                lsvFileList.Items(selected_file_id).Selected = True
                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("btnRemoveFile_Click")
            End If
        End If
    End Sub

    Private Sub btnFileUp_Click(sender As Object, e As EventArgs) Handles btnFileUp.Click
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 And lsvFileList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the user selection
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
                Dim selected_file_id As Integer = lsvFileList.SelectedIndices(0)

                ' Changes
                Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)
                Dim file_change As FileChange = resource_change.NewFiles(selected_file_id)
                ' Swap through two remove/insert pairs. Example: files [A, B, C] with B selected:
                ' m = A, then [B, C], [B, B, C], [B, C], and finally [B, A, C].
                Dim file_change_m As FileChange = resource_change.NewFiles(selected_file_id - 1)
                resource_change.NewFiles.RemoveAt(selected_file_id - 1)
                resource_change.NewFiles.Insert(selected_file_id - 1, file_change)
                resource_change.NewFiles.RemoveAt(selected_file_id)
                resource_change.NewFiles.Insert(selected_file_id, file_change_m)
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, resource_change)

                RefreshFileList("btnFileUp_Click")
                lsvFileList.Items(selected_file_id - 1).Selected = True
                ' Up stays enabled only if the moved file is not now first; moving down is always
                ' possible right after moving up.
                btnFileUp.Enabled = selected_file_id - 1 > 0
                btnFileDown.Enabled = True

                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("btnFileUp_Click")
            End If
        End If
    End Sub

    Private Sub btnFileDown_Click(sender As Object, e As EventArgs) Handles btnFileDown.Click
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 And lsvFileList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the user selection
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
                Dim selected_file_id As Integer = lsvFileList.SelectedIndices(0)

                ' Changes
                Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)
                Dim file_change As FileChange = resource_change.NewFiles(selected_file_id)
                ' Same swap the other way. Example: [A, B, C] with B selected: m = C, then [A, B],
                ' [A, B, B], [A, B], and finally [A, C, B].
                Dim file_change_m As FileChange = resource_change.NewFiles(selected_file_id + 1)
                resource_change.NewFiles.RemoveAt(selected_file_id + 1)
                resource_change.NewFiles.Insert(selected_file_id + 1, file_change)
                resource_change.NewFiles.RemoveAt(selected_file_id)
                resource_change.NewFiles.Insert(selected_file_id, file_change_m)
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, resource_change)

                RefreshFileList("btnFileDown_Click")
                lsvFileList.Items(selected_file_id + 1).Selected = True
                btnFileUp.Enabled = True
                ' Down stays enabled only if the moved file is not now last.
                btnFileDown.Enabled = selected_file_id + 1 < lsvFileList.Items.Count - 1

                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("btnFileDown_Click")
            End If
        End If
    End Sub

    Private Sub lstMaskColor_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstMaskColor.SelectedIndexChanged
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 And lsvFileList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the user selection
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
                Dim selected_file_id As Integer = lsvFileList.SelectedIndices(0)

                ' Changes
                Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)
                Dim file_change As FileChange = resource_change.NewFiles(selected_file_id)

                ' With nothing selected the key is left as it was; index 0 "None" stores an empty
                ' key and any other item stores its Name, which SetupGUI set to the mask key.
                If lstMaskColor.SelectedIndices.Count > 0 Then
                    If lstMaskColor.SelectedIndices(0) = 0 Then
                        file_change.NewMaskKey = ""
                    Else
                        file_change.NewMaskKey = lstMaskColor.SelectedItems(0).Name
                    End If
                End If

                ' The file is not renamed here, since GenerateNewFileName does not use the mask
                ' key.
                resource_change.NewFiles.RemoveAt(selected_file_id)
                resource_change.NewFiles.Insert(selected_file_id, file_change)
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, resource_change)

                RefreshFileList("lstMaskColor_SelectedIndexChanged")
                lsvFileList.Items(selected_file_id).Selected = True
                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("lstMaskColor_SelectedIndexChanged")
            End If
        End If
    End Sub

    Private Sub chkMaskFile_CheckedChanged(sender As Object, e As EventArgs) Handles chkMaskFile.CheckedChanged
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 And lsvFileList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the user selection
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
                Dim selected_file_id As Integer = lsvFileList.SelectedIndices(0)

                ' Changes
                Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)
                Dim file_change As FileChange = resource_change.NewFiles(selected_file_id)

                ' The flag decides the "_mask.png" or "_pic.png" ending, so the name is
                ' regenerated: "T1\head_1a2b-3_pic.png" becomes "T1\head_1a2b-3_mask.png".
                file_change.NewIsMaskFile = chkMaskFile.Checked

                ' Rename new file name
                file_change.NewName = GenerateNewFileName(resource_change, file_change)

                resource_change.NewFiles.RemoveAt(selected_file_id)
                resource_change.NewFiles.Insert(selected_file_id, file_change)
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, resource_change)

                RefreshFileList("chkMaskFile_CheckedChanged")
                lsvFileList.Items(selected_file_id).Selected = True
                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("chkMaskFile_CheckedChanged")
            End If
        End If
    End Sub

    Private Sub cmbFileLayer_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbFileLayer.SelectedIndexChanged
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 And lsvFileList.SelectedIndices.Count > 0 Then
                is_setup_gui = True

                ' Get the user selection
                Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)
                Dim selected_file_id As Integer = lsvFileList.SelectedIndices(0)

                ' Changes
                Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)
                Dim file_change As FileChange = resource_change.NewFiles(selected_file_id)

                ' Index 0 "-- None --", and -1 when nothing is selected, store an empty layer. The
                ' layer is part of the name, so the file is renamed, for instance from
                ' "T1\null_..." to "T1\head_...".
                If cmbFileLayer.SelectedIndex < 1 Then
                    file_change.NewLayer = ""
                Else
                    file_change.NewLayer = cmbFileLayer.SelectedItem.ToString
                End If

                ' Rename new file name
                file_change.NewName = GenerateNewFileName(resource_change, file_change)

                resource_change.NewFiles.RemoveAt(selected_file_id)
                resource_change.NewFiles.Insert(selected_file_id, file_change)
                changes_in_resources.RemoveAt(change_resource_id)
                changes_in_resources.Insert(change_resource_id, resource_change)

                RefreshFileList("cmbFileLayer_SelectedIndexChanged")
                lsvFileList.Items(selected_file_id).Selected = True
                is_setup_gui = False

                ' Warnings check
                RefreshWarnings("cmbFileLayer_SelectedIndexChanged")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a new file name! In the case of a subfile, it will re-explore the list in order to find an alternative file name that isn't used yet. This is to prevent overwriting some files and causing the loss of several files information.
    ''' </summary>
    Private Function GenerateNewFileName(rchange As ResourceChange, new_file As FileChange) As String
        ' Builds "template\layer_TimeKey" and then adds an ending by type; the backslash acts as a
        ' folder separator once the name is joined to GetResourceFolder().
        Dim new_name As String

        ' First, get the template and layer name
        new_name = new_file.NewTemplate & "\"
        If new_file.NewLayer = "" Then
            ' An empty layer is written as "null", so layerless files still get a well-formed
            ' name.
            new_name &= "null"
        Else
            new_name &= new_file.NewLayer
        End If
        new_name &= "_" & rchange.TimeKey

        ' Subfiles take the first "_picN.png" not already used by a file of the resource: with
        ' "T2\body_1a2b-3_pic1.png" present, the next subfile on that template and layer becomes
        ' "..._pic2.png". The list includes deleted files and the file's own current name, so
        ' regenerating an unchanged name moves it to the next free number.
        If new_file.NewType = genResource.RESOURCE_FILE_TYPE.Subfile Then
            ' If subfile, get all the file path in order to create a unique file name
            Dim fileList As New List(Of String)
            For Each file As FileChange In rchange.NewFiles
                fileList.Add(file.NewName)
            Next
            Dim i As Integer = 1
            Dim picpath As String = "_pic" & i.ToString & ".png"
            While fileList.Contains(new_name & picpath)
                i += 1
                picpath = "_pic" & i.ToString & ".png"
            End While
            new_name &= picpath
        Else
            ' If it's a regular or layer file, check for _mask.png on the ending
            If new_file.NewIsMaskFile Then
                new_name &= "_mask.png"
            Else
                new_name &= "_pic.png"
            End If

        End If

        Return new_name
    End Function

    Private Sub btnNewFile_Click(sender As Object, e As EventArgs) Handles btnNewFile.Click
        If Not is_setup_gui Then
            If lsvResourceList.SelectedIndices.Count > 0 Then
                ' At least one template is needed, since the new file takes the first template key
                ' and that template's colour mode.
                If generatorDatabase.GetTemplateCount > 0 Then
                    ' Get the user selection
                    Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
                    Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)

                    ' Changes
                    Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)
                    ' The file starts with no layer, no mask and no picture, so RefreshWarnings
                    ' reports it until a picture and a layer are given.
                    Dim file_change As FileChange

                    ' Create new change
                    file_change.HasBeenDeleted = False
                    file_change.IsNew = True

                    file_change.InitialIsMaskFile = False
                    file_change.NewIsMaskFile = False
                    file_change.InitialLayer = ""
                    file_change.NewLayer = ""
                    file_change.InitialMaskKey = ""
                    file_change.NewMaskKey = ""
                    file_change.InitialTemplate = generatorDatabase.GetFirstTemplateKey
                    file_change.NewTemplate = generatorDatabase.GetFirstTemplateKey
                    ' Files mode gives a Subfile and any other mode a MaskFile, the same rule as
                    ' cmbFileTemplate_SelectedIndexChanged.
                    If generatorDatabase.GetTemplate(file_change.InitialTemplate).GetColorMode = genTemplate.COLOR_MODE.Files Then
                        file_change.InitialType = genResource.RESOURCE_FILE_TYPE.Subfile
                        file_change.NewType = genResource.RESOURCE_FILE_TYPE.Subfile
                    Else
                        file_change.InitialType = genResource.RESOURCE_FILE_TYPE.MaskFile
                        file_change.NewType = genResource.RESOURCE_FILE_TYPE.MaskFile
                    End If
                    file_change.NewImage = Nothing
                    file_change.InitialName = ""
                    file_change.NewName = ""
                    ' The file is not yet in NewFiles when named, so a subfile takes the first
                    ' number unused by the existing files; Initial and New names are equal, so
                    ' Apply moves nothing for it unless it is renamed later.
                    file_change.InitialName = GenerateNewFileName(resource_change, file_change)
                    file_change.NewName = file_change.InitialName

                    resource_change.NewFiles.Add(file_change)

                    changes_in_resources.RemoveAt(change_resource_id)
                    changes_in_resources.Insert(change_resource_id, resource_change)

                    ' UI Update
                    RefreshFileList("cmbFileLayer_SelectedIndexChanged")
                    ' The new file is the last row; selecting it loads it into the editors.
                    lsvFileList.Items(resource_change.NewFiles.Count - 1).Selected = True
                    is_setup_gui = False

                    ' Warnings check
                    RefreshWarnings("cmbFileLayer_SelectedIndexChanged")
                Else
                    MessageBox.Show("You cannot create new files for resource until you add templates to your database. Each file must be associated with a template.", "No templates configured - no file can be added", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End If
        End If
    End Sub

    ' Note: In order to avoid conflicts between old and new resource versions, recreate the database!
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ' The database writer is obtained before anything else; when none is obtained, no file or
        ' database change is made and only the error is reported.
        Dim DatabaseFileWriter As StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "resources.dat")
        If Not DatabaseFileWriter Is Nothing Then
            ' Display a loading dialog to show progress
            loadingForm = New frmLoading
            ' First pass: one progress step per change, turning each surviving change into a
            ' genResource and carrying out its file operations on disk.
            loadingForm.InitializeForm(Me, "Analyzing resource changes...", changes_in_resources.Count)

            ' Create a list with the database updated version and another one to store the log
            Dim new_resource_batch As New List(Of genResource)
            For Each change As ResourceChange In changes_in_resources
                loadingForm.IncrementProgressBar()

                ' When the resource is deleted, do not import it (but we display that information in the log)
                If change.HasBeenDeleted Or change.NewPart = "" Then
                    ' If resource has been deleted or is new and immediately deleted, we don't need to delete it on the database even if the initial state exist (it's never 
                    ' been there)
                    ' In other situation (when it's an old resource) we have to delete the resource from the database (not import it to the new version)
                    If Not change.IsNew Then
                        ' Resources without a part are removed like deleted ones; only resources
                        ' that existed before are deleted from the database, by their InitialName.
                        generatorDatabase.DeleteResource(change.InitialName)
                    End If
                Else
                    ' Create a new resource containing the name, has icon and the timekey
                    Dim resource As New genResource(change.NewName, change.TimeKey, change.NewHasIcon)

                    ' Store resource information (authors, tags, part and categories)
                    For Each category As String In change.NewCategories
                        resource.AddCategory(category)
                    Next
                    For Each author As String In change.NewAuthors
                        resource.AddAuthor(author)
                    Next
                    For Each tag As String In change.NewTags
                        resource.AddTag(tag)
                    Next
                    resource.SetPart(change.NewPart)

                    ' Copy the image or check if the resource only will contain files without pictures
                    Dim files_removed As Integer = 0
                    ' Pictures are first written or moved under their new name plus ".tmp", and
                    ' take their new name once every file is done, so two files that swap names
                    ' never meet.
                    Dim placed_files As New List(Of String)
                    For Each change_file As FileChange In change.NewFiles
                        ' A file flagged deleted or without a layer is left out of the resource
                        ' and counted in files_removed; its picture under InitialName is deleted
                        ' only when both the file and the resource existed before.
                        If change_file.HasBeenDeleted Or change_file.NewLayer = "" Then
                            ' Delete links to removed files
                            files_removed += 1
                            If Not change_file.IsNew And Not change.IsNew Then
                                SafeDelete(GetResourceFolder() & change_file.InitialName)
                            End If
                        Else
                            ' Create the new file name
                            If change_file.NewType = genResource.RESOURCE_FILE_TYPE.Subfile Then
                                ' Subfiles are stored with their mask key and exact name;
                                ' MaskFile-type files are stored with the mask flag instead.
                                resource.AddFile(change_file.NewTemplate, change_file.NewLayer, change_file.NewMaskKey, change_file.NewName)
                            ElseIf change_file.NewType = genResource.RESOURCE_FILE_TYPE.MaskFile Then
                                resource.AddFile(change_file.NewTemplate, change_file.NewLayer, change_file.NewIsMaskFile)
                            End If

                            ' Change image if not null and change path if null. The file which per definition is a subfile can never use an image before being 
                            ' replaced or renamed.
                            If Not change_file.NewImage Is Nothing Then
                                ' A picked picture replaces whatever sits under InitialName and is
                                ' saved under the new name plus ".tmp"; an untouched picture is
                                ' moved to the new name plus ".tmp" only when its name changed.
                                SafeDelete(GetResourceFolder() & change_file.InitialName)
                                change_file.NewImage.Save((GetResourceFolder() & change_file.NewName & ".tmp").Replace("\", IO.Path.DirectorySeparatorChar))
                                placed_files.Add(change_file.NewName)
                            Else
                                ' The name is surely different because resource change and file change are enabled as long as the pics are here
                                Dim old_path As String = GetResourceFolder() & change_file.InitialName
                                Dim new_path As String = GetResourceFolder() & change_file.NewName
                                If old_path <> new_path Then
                                    File.Move(old_path, new_path & ".tmp")
                                    placed_files.Add(change_file.NewName)
                                End If
                            End If
                        End If
                    Next
                    For Each placed_file As String In placed_files
                        ' Every ".tmp" placed above for this resource now takes its final name.
                        File.Move(GetResourceFolder() & placed_file & ".tmp", GetResourceFolder() & placed_file)
                    Next

                    ' If all files have been removed, no need to save this resource. Can't display it if there is no file.
                    If files_removed = change.NewFiles.Count Then
                        ' When every file was removed, the resource is not added and its icon file
                        ' is deleted; a resource with no files at all gives 0 = 0 and is dropped
                        ' too, matching the warning shown by RefreshWarnings.
                        SafeDelete(GetResourceFolder() & "Icons\" & change.TimeKey & ".png")
                    Else
                        ' Copy the icon if not empty
                        If Not change.NewIcon Is Nothing Then
                            ' An icon file is written only when an icon was picked in this
                            ' session; otherwise any existing icon file stays as it is.
                            Dim icon_path As String = GetResourceFolder() & "Icons\" & change.TimeKey & ".png"
                            SafeDelete(icon_path)
                            change.NewIcon.Save(icon_path.Replace("\", IO.Path.DirectorySeparatorChar))
                        End If

                        ' Add this resource to the list that is going to be issued with the database
                        new_resource_batch.Add(resource)
                    End If
                End If
            Next

            ' Save resources to the database : delete all resources and reimport them
            loadingForm.ResetProgressBar("Saving resource changes...", new_resource_batch.Count)
            ' The resource set is cleared and refilled from new_resource_batch, so dropped,
            ' deleted and partless resources are all absent from what is saved next.
            generatorDatabase.ClearResources()
            For Each resource As genResource In new_resource_batch
                loadingForm.IncrementProgressBar()
                generatorDatabase.AddResource(resource)
            Next

            ' Write database
            loadingForm.ResetProgressBar("Database save...", 0)
            generatorDatabase.SaveResourceDatabase(DatabaseFileWriter)

            ' Reload database and close the form
            loadingForm.ResetProgressBar("Refresh...", 0)
            ' Tagging Apply as "Saved" lets frmResources_FormClosing close without the discard
            ' prompt.
            Me.btnApply.Tag = "Saved"
            mainForm.ReloadAll()
            loadingForm.Close()
            Me.Close()
        Else
            ' Show the error that shoudl notify that the database isn't saved
            generatorDatabase.ErrorSavingDatabase()
        End If
    End Sub

    Private Sub lsvFileList_DragEnter(sender As Object, e As DragEventArgs) Handles lsvFileList.DragEnter
        If (e.Data.GetDataPresent(DataFormats.FileDrop)) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub lsvFileList_DragDrop(sender As Object, e As DragEventArgs) Handles lsvFileList.DragDrop
        If lsvResourceList.SelectedIndices.Count > 0 Then
            Dim files As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())

            ' Get the user selection
            Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
            Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)

            ' Get the change object index, clear array
            Dim resource_change As ResourceChange = changes_in_resources(change_resource_id)

            ' Check that the picture that is going to be opened has right dimmensions (template-dependant)
            Dim dimmension_template As New Dictionary(Of Point, String)
            ' Maps each template size to a template key; when two templates share a size, the
            ' first one in GetTemplateList wins, so a dropped picture of that size is always
            ' assigned to it.
            For Each template_key As String In generatorDatabase.GetTemplateList
                Dim template As genTemplate = generatorDatabase.GetTemplate(template_key)
                Dim dim_pt As New Point(template.GetWidth, template.GetHeight)
                If Not dimmension_template.ContainsKey(dim_pt) Then dimmension_template.Add(dim_pt, template_key)
            Next

            ' Each dropped file becomes a new file of the selected resource when it loads as a
            ' picture whose size matches a template; other files are skipped without a message.
            For Each file As String In files
                ' Create a image and assign a template key to it (only one template can be assigned to a dimmension so it's not a problem)
                Dim image As Image = LoadImage(file)
                If Not image Is Nothing Then
                    Dim dim_pt As New Point(image.Width, image.Height)
                    If dimmension_template.ContainsKey(dim_pt) Then
                        ' Create a new change
                        Dim template As genTemplate = generatorDatabase.GetTemplate(dimmension_template(dim_pt))
                        Dim file_change As FileChange
                        file_change.HasBeenDeleted = False
                        file_change.IsNew = True
                        file_change.InitialTemplate = template.GetKey
                        file_change.NewTemplate = template.GetKey
                        file_change.InitialLayer = ""
                        file_change.NewLayer = ""
                        file_change.InitialMaskKey = ""
                        file_change.NewMaskKey = ""
                        ' Files-mode templates give a Subfile; Mask-mode templates give a MaskFile
                        ' whose mask flag is guessed from the picture by MayPictureBeMask. Any
                        ' other colour mode sets neither type nor flag here.
                        If template.GetColorMode = genTemplate.COLOR_MODE.Files Then
                            file_change.InitialType = genResource.RESOURCE_FILE_TYPE.Subfile
                            file_change.NewType = genResource.RESOURCE_FILE_TYPE.Subfile
                            file_change.InitialIsMaskFile = False
                            file_change.NewIsMaskFile = False
                        ElseIf template.GetColorMode = genTemplate.COLOR_MODE.Mask Then
                            file_change.InitialType = genResource.RESOURCE_FILE_TYPE.MaskFile
                            file_change.NewType = genResource.RESOURCE_FILE_TYPE.MaskFile
                            file_change.InitialIsMaskFile = MayPictureBeMask(image)
                            file_change.NewIsMaskFile = file_change.InitialIsMaskFile
                        End If
                        file_change.NewImage = image
                        file_change.InitialName = ""
                        file_change.NewName = ""
                        ' Each file is added to NewFiles before the next one is named, so several
                        ' dropped subfiles on the same template get _pic1, _pic2 and so on.
                        file_change.InitialName = GenerateNewFileName(resource_change, file_change)
                        file_change.NewName = file_change.InitialName

                        ' Add the file_change to the resource_change
                        resource_change.NewFiles.Add(file_change)
                    End If
                End If
            Next

            changes_in_resources.RemoveAt(change_resource_id)
            changes_in_resources.Insert(change_resource_id, resource_change)

            ' UI Update
            RefreshFileList("lsvFileList_DragDrop")
            ' The last file is selected, which is the last accepted drop if any file was accepted.
            If resource_change.NewFiles.Count > 0 Then lsvFileList.Items(resource_change.NewFiles.Count - 1).Selected = True
            is_setup_gui = False

            ' Warnings check
            RefreshWarnings("lsvFileList_DragDrop")
        End If
    End Sub

    Private Function MayPictureBeMask(img As Image) As Boolean
        ' Copies the image into a Bitmap and treats it as a likely mask when all four corner
        ' pixels are opaque white (alpha 255 with red, green and blue 255); any other corner
        ' colour, transparent white included, gives False.
        Using bmp As New Bitmap(img)
            If bmp.GetPixel(0, 0) = Color.FromArgb(255, 255, 255) And _
                bmp.GetPixel(bmp.Width - 1, 0) = Color.FromArgb(255, 255, 255) And _
                bmp.GetPixel(0, bmp.Height - 1) = Color.FromArgb(255, 255, 255) And _
                bmp.GetPixel(bmp.Width - 1, bmp.Height - 1) = Color.FromArgb(255, 255, 255) Then
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    Private Sub timTrick_Tick(sender As Object, e As EventArgs) Handles timTrick.Tick
        ' Clearing Tag lets the next multi-selection start the timer again; stopping it makes the
        ' refresh run once per burst.
        timTrick.Tag = Nothing
        timTrick.Stop()
        lsvResourceList_EndSelectedIndexChanged()
    End Sub

    Private Sub btnDuplicateResource_Click(sender As Object, e As EventArgs) Handles btnDuplicateResource.Click
        If lsvResourceList.SelectedIndices.Count > 0 Then
            is_setup_gui = True

            ' Get the selected resource position
            Dim selected_resource_id As Integer = lsvResourceList.SelectedIndices(0)
            Dim change_resource_id As Integer = displayed_resources_id(selected_resource_id)

            ' Create new change
            Dim new_change As ResourceChange = GetClonedResource(changes_in_resources(change_resource_id))
            new_change.IsNew = True
            new_change.HasBeenDeleted = False
            ' Naming follows btnNewResource_Click: with 9 changes the copy is "New resource 10"
            ' and its TimeKey ends in "-10"; the copy is only added to the list further down.
            new_change.InitialName = "New resource " & (changes_in_resources.Count + 1).ToString
            ' Cloned file names still carry the source's TimeKey, so each file becomes a new file
            ' named with the new one and holding a copy of its picture: Apply then never moves,
            ' overwrites or deletes the source's pictures.
            new_change.TimeKey = (DateTime.Now.Ticks.ToString("X")).ToLower() & "-" & (changes_in_resources.Count + 1).ToString
            For i As Integer = 0 To new_change.NewFiles.Count - 1
                Dim file_change As FileChange = new_change.NewFiles(i)
                ' Untouched existing pictures are read from disk now so the copy holds its own
                ' picture data; each file then counts as new and is named with the new TimeKey.
                ' Each renamed file is written back before the next is named, so subfiles are
                ' numbered against the copies already renamed.
                If file_change.NewImage Is Nothing And Not file_change.IsNew Then file_change.NewImage = LoadImage(GetResourceFolder() & file_change.InitialName)
                file_change.IsNew = True
                file_change.InitialName = GenerateNewFileName(new_change, file_change)
                file_change.NewName = file_change.InitialName
                new_change.NewFiles(i) = file_change
            Next
            new_change.NewName = new_change.InitialName
            ' The copy starts without an icon, so RefreshWarnings reports it until one is picked.
            new_change.NewHasIcon = False
            new_change.NewIcon = Nothing

            ' Set all filters OFF so the resource is for sure shown
            is_setup_gui = True
            cmbFilterAuthor.SelectedIndex = 0
            cmbFilterTag.SelectedIndex = 0
            cmbFilterCategory.SelectedIndex = 0
            cmbFilterPart.SelectedIndex = 0
            chkFilterNewResources.Checked = True

            ' Add and refresh
            changes_in_resources.Add(new_change)
            is_setup_gui = False
            RefreshResourceList("btnNewResource_Click")
            ' Rows are matched by name after filtering, as in btnNewResource_Click; each displayed
            ' row with the copy's name is selected and scrolled into view.
            For i As Integer = 0 To displayed_resources_id.Count - 1
                If changes_in_resources(displayed_resources_id(i)).NewName = new_change.NewName Then
                    lsvResourceList.Items(i).Selected = True
                    lsvResourceList.Items(i).EnsureVisible()
                End If
            Next

            ' Warnings check
            RefreshWarnings("btnNewResource_Click")
        End If
    End Sub

    ''' <summary>
    ''' Makes a full copy/clone of the resource
    ''' </summary>
    Public Function GetClonedResource(initial As ResourceChange) As ResourceChange
        ' Both the Initial and New fields of the copy take the source's New values, so the copy's
        ' baseline is the source as currently edited.
        Dim newChange As ResourceChange
        newChange.IsNew = True
        newChange.HasBeenDeleted = False
        newChange.InitialHasIcon = initial.NewHasIcon
        newChange.NewHasIcon = initial.NewHasIcon
        newChange.NewIcon = Nothing
        newChange.InitialName = initial.NewName
        newChange.NewName = initial.NewName
        newChange.InitialPart = initial.NewPart
        newChange.NewPart = initial.NewPart
        newChange.InitialAuthors = New List(Of String)
        newChange.NewAuthors = New List(Of String)
        For Each value As String In initial.NewAuthors
            newChange.InitialAuthors.Add(value)
            newChange.NewAuthors.Add(value)
        Next
        newChange.InitialCategories = New List(Of String)
        newChange.NewCategories = New List(Of String)
        For Each value As String In initial.NewCategories
            newChange.InitialCategories.Add(value)
            newChange.NewCategories.Add(value)
        Next
        newChange.InitialTags = New List(Of String)
        newChange.NewTags = New List(Of String)
        For Each value As String In initial.NewTags
            newChange.InitialTags.Add(value)
            newChange.NewTags.Add(value)
        Next
        newChange.InitialFiles = New List(Of String)
        ' InitialFiles takes each file's InitialName, while NewFiles keeps both names of each
        ' file; btnDuplicateResource_Click overwrites these names afterwards.
        For Each value As FileChange In initial.NewFiles
            newChange.InitialFiles.Add(value.InitialName)
        Next
        newChange.NewFiles = New List(Of FileChange)
        For Each value As FileChange In initial.NewFiles
            Dim newFileChange As FileChange
            newFileChange.InitialName = value.InitialName
            newFileChange.NewName = value.NewName
            newFileChange.IsNew = value.IsNew
            newFileChange.HasBeenDeleted = value.HasBeenDeleted
            newFileChange.InitialType = value.InitialType
            newFileChange.NewType = value.NewType
            newFileChange.InitialTemplate = value.InitialTemplate
            newFileChange.NewTemplate = value.NewTemplate
            newFileChange.InitialLayer = value.InitialLayer
            newFileChange.NewLayer = value.NewLayer
            newFileChange.InitialMaskKey = value.InitialMaskKey
            newFileChange.NewMaskKey = value.NewMaskKey
            newFileChange.InitialIsMaskFile = value.InitialIsMaskFile
            newFileChange.NewIsMaskFile = value.NewIsMaskFile
            If Not value.NewImage Is Nothing Then
                ' Pictures held in memory are cloned and every list is copied into a new instance,
                ' so later edits to either resource do not reach the other.
                newFileChange.NewImage = DirectCast(value.NewImage.Clone, Image)
            Else
                newFileChange.NewImage = Nothing
            End If
            newChange.NewFiles.Add(newFileChange)
        Next
        ' TimeKey is copied unchanged; btnDuplicateResource_Click assigns a fresh one before the
        ' clone is added.
        newChange.TimeKey = initial.TimeKey
        Return newChange
    End Function

End Class
