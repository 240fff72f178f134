' Drives a two-sided exchange window for the generator database. On the export side, filter check
' lists narrow the resources shown, and the checked templates and resources are written out
' through generatorDatabase.ExportRXGE2. On the import side, a chosen file is loaded into
' imported_resources and each template is compared with the database; if any template differs,
' nothing is listed. Otherwise resources are sorted into add/upgrade and conflict lists, and the
' import button writes them and saves both database files. The is_setup_gui flag silences the
' check list handlers during programmatic changes, and several lists rely on matching item
' indices.
Imports System.IO

Public Class frmRGXE2

#Region "Variable declaration"

    ''' <summary>
    ''' One candidate top-left position for a newly imported template, with its straight-line
    ''' distance from the origin (0,0) used to rank candidates.
    ''' </summary>
    Public Structure TemplateCoordPossibility

        Public X As Integer
        Public Y As Integer
        Public Distance As Double

    End Structure

    ''' <summary>
    ''' Guard flag. While True, the ItemCheck and SelectedIndexChanged handlers do nothing, so
    ''' programmatic fills and check changes do not recurse or trigger refreshes. Every block that
    ''' sets it back to False must do so before calling anything that relies on the handlers.
    ''' </summary>
    Private is_setup_gui As Boolean = False

    ''' <summary>
    ''' Names currently checked in the author, category and tag filter lists. RefreshResourceList
    ''' reads them to decide which resources are offered for export.
    ''' </summary>
    Private selected_authors As List(Of String)
    Private selected_categories As List(Of String)
    Private selected_tags As List(Of String)
    ''' <summary>
    ''' Template keys in the same order as the chkExportTemplates items, which show full names
    ''' instead. A checked index therefore maps straight to a key.
    ''' </summary>
    Private selected_templates As List(Of String)
    ''' <summary>
    ''' Resource keys in the same order as the chkExportResources items. Rebuilt on every refresh,
    ''' so an index is only valid for the current list contents.
    ''' </summary>
    Private selected_resources As List(Of String)
    ''' <summary>
    ''' Contents of the last loaded import file (templates, resources, raw file bytes, error list
    ''' and format version). Nothing is loaded while it is Nothing.
    ''' </summary>
    Private imported_resources As RXGE2

    ''' <summary>
    ''' Keys of imported templates that do not yet exist in the database. They are created when the
    ''' import runs. list_conflict_templates holds keys whose existing configuration differs.
    ''' </summary>
    Private list_new_templates As List(Of String)
    Private list_conflict_templates As List(Of String)
    ''' <summary>
    ''' Parallel to the chkImportResources items. The same index gives the resource key and, in the
    ''' next list, whether it upgrades an existing resource (True) or adds a new one (False).
    ''' </summary>
    Private list_imported_resources As List(Of String)
    Private list_imported_resources_enhanced As List(Of Boolean)
    ''' <summary>
    ''' Resource keys in the same order as the chkImportConflictResources items.
    ''' </summary>
    Private list_conflict_resources As List(Of String)

    ''' <summary>
    ''' Set once an import has saved the database. FormClosing then reloads the main form.
    ''' </summary>
    Private need_complete_refresh As Boolean = False

#End Region

#Region "GUI setup"

    ''' <summary>
    ''' Refills the four filter lists from the database with every entry checked, so the export list
    ''' starts with nothing filtered out. The guard keeps the ItemCheck handlers inert while items
    ''' are added checked. It is cleared before RefreshResourceList, which manages the guard itself.
    ''' </summary>
    Private Sub SetupGUI()

        is_setup_gui = True

        'Categories
        selected_categories = New List(Of String)
        chkCategories.BeginUpdate()
        chkCategories.Items.Clear()

        'Fill categories
        For Each category As String In generatorDatabase.GetCategoryList()
            ' Each name goes both into the selection list and into the check list, so both start
            ' with the full set.
            selected_categories.Add(category)
            chkCategories.Items.Add(category, True)
        Next

        chkCategories.EndUpdate()

        'Authors
        selected_authors = New List(Of String)
        chkAuthors.BeginUpdate()
        chkAuthors.Items.Clear()

        'Fill authors
        For Each author As String In generatorDatabase.GetAllExistingAuthors()
            selected_authors.Add(author)
            chkAuthors.Items.Add(author, True)
        Next

        chkAuthors.EndUpdate()

        'Tags
        selected_tags = New List(Of String)
        chkTags.BeginUpdate()
        chkTags.Items.Clear()

        'Fill tags
        For Each tag As String In generatorDatabase.GetAllExistingTags()
            selected_tags.Add(tag)
            chkTags.Items.Add(tag, True)
        Next

        chkTags.EndUpdate()

        'Templates
        selected_templates = New List(Of String)
        chkExportTemplates.BeginUpdate()
        chkExportTemplates.Items.Clear()

        'Fill templates
        For Each template As genTemplate In generatorDatabase.GetTemplates.Values
            ' The key is stored for lookups while the display uses the full name. Both lists are
            ' filled in the same loop, so their indices stay aligned.
            selected_templates.Add(template.GetKey)
            chkExportTemplates.Items.Add(template.GetFullName, True)
        Next

        chkExportTemplates.EndUpdate()

        is_setup_gui = False

        RefreshResourceList()

    End Sub

#End Region

#Region "Refresh Resources"

    ''' <summary>
    ''' Rebuilds the export resource list, showing a resource only if at least one of its
    ''' categories, one of its authors and one of its tags is currently selected. Because each flag
    ''' starts False, a resource with an empty category, author or tag list is never shown. Every
    ''' listed resource starts checked.
    ''' </summary>
    Private Sub RefreshResourceList()

        'Init GUI
        is_setup_gui = True
        selected_resources = New List(Of String)
        chkExportResources.BeginUpdate()
        chkExportResources.Items.Clear()

        'Fill resources with selected categories, authors and tags (combination of OR between elements in each sublist and AND between sublists).
        For Each KV As KeyValuePair(Of String, genResource) In generatorDatabase.GetResources

            'Get resource
            Dim item_key As String = KV.Key
            Dim this_resource As genResource = KV.Value

            'Check categories
            Dim filter_category As Boolean = False
            ' OR within one kind of filter. For example, categories {A, B} with only B selected
            ' gives True.
            For Each category As String In this_resource.GetCategories()
                filter_category = filter_category Or selected_categories.Contains(category)
            Next

            'Check authors
            Dim filter_author As Boolean = False
            For Each author As String In this_resource.GetAuthors()
                filter_author = filter_author Or selected_authors.Contains(author)
            Next

            'Check tags
            Dim filter_tags As Boolean = False
            For Each tag As String In this_resource.GetTags()
                filter_tags = filter_tags Or selected_tags.Contains(tag)
            Next

            'Filter
            If filter_category And filter_author And filter_tags Then
                chkExportResources.Items.Add(item_key, True)
                selected_resources.Add(item_key)
            End If

        Next

        'Finish refresh
        chkExportResources.EndUpdate()
        is_setup_gui = False

        'Set information
        If chkExportResources.Items.Count > 0 Then
            chkExportResources.SelectedIndex = 0
            btnExportSelectAll.Enabled = True
            btnExportSelectNone.Enabled = True
            btnExport.Enabled = True
        Else
            ' The picture box is emptied before the old image is disposed, so the control never
            ' holds a disposed image.
            Dim old_icon As Image = picExportIcon.Image
            picExportIcon.Image = Nothing
            If Not old_icon Is Nothing Then old_icon.Dispose()
            lblExportResourceData.Text = ""
            btnExportSelectAll.Enabled = False
            btnExportSelectNone.Enabled = False
            btnExport.Enabled = False
        End If

    End Sub

#End Region

#Region "Control Click"

    ''' <summary>
    ''' Shows the icon and part of the highlighted export resource. The list index is looked up in
    ''' selected_resources, which was filled in the same order. The guard skips this while the list
    ''' is being rebuilt.
    ''' </summary>
    Private Sub chkExportResources_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkExportResources.SelectedIndexChanged
        'Load image
        If Not is_setup_gui And chkExportResources.SelectedIndex > -1 Then
            Dim r As genResource = generatorDatabase.GetResourceFromKey(selected_resources(chkExportResources.SelectedIndex))
            picExportIcon.Image = r.GetIcon()
            lblExportResourceData.Text = "Part : " & r.GetPart()
        End If
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so the state is applied here under the guard
    ''' (the nested ItemCheck from SetItemCheckState is ignored). The category name is then added to
    ''' or removed from the selection, and the resource list is rebuilt. Unchecking removes one
    ''' occurrence of the name.
    ''' </summary>
    Private Sub chkCategories_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkCategories.ItemCheck
        'CheckList items
        If Not is_setup_gui Then
            is_setup_gui = True
            chkCategories.SetItemCheckState(e.Index, e.NewValue)
            If e.NewValue = CheckState.Checked Then
                selected_categories.Add(chkCategories.Items(e.Index).ToString)
            Else
                selected_categories.Remove(chkCategories.Items(e.Index).ToString)
            End If
            is_setup_gui = False
            RefreshResourceList()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the categories handler, applied to the author selection.
    ''' </summary>
    Private Sub chkAuthors_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkAuthors.ItemCheck
        'CheckList items
        If Not is_setup_gui Then
            is_setup_gui = True
            chkAuthors.SetItemCheckState(e.Index, e.NewValue)
            If e.NewValue = CheckState.Checked Then
                selected_authors.Add(chkAuthors.Items(e.Index).ToString)
            Else
                selected_authors.Remove(chkAuthors.Items(e.Index).ToString)
            End If
            is_setup_gui = False
            RefreshResourceList()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the categories handler, applied to the tag selection.
    ''' </summary>
    Private Sub chkTags_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkTags.ItemCheck
        'CheckList items
        If Not is_setup_gui Then
            is_setup_gui = True
            chkTags.SetItemCheckState(e.Index, e.NewValue)
            If e.NewValue = CheckState.Checked Then
                selected_tags.Add(chkTags.Items(e.Index).ToString)
            Else
                selected_tags.Remove(chkTags.Items(e.Index).ToString)
            End If
            is_setup_gui = False
            RefreshResourceList()
        End If
    End Sub

#End Region

#Region "Buttons Click"

    ''' <summary>
    ''' Checks every shown export resource. chkExportResources has no ItemCheck handler here, so
    ''' nothing refreshes; the export reads the check states when it runs.
    ''' </summary>
    Private Sub btnExportSelectAll_Click(sender As Object, e As EventArgs) Handles btnExportSelectAll.Click
        For i As Integer = 0 To chkExportResources.Items.Count - 1
            chkExportResources.SetItemChecked(i, True)
        Next
    End Sub

    ''' <summary>
    ''' Unchecks every shown export resource; btnExport still stays enabled while items exist.
    ''' </summary>
    Private Sub btnExportSelectNone_Click(sender As Object, e As EventArgs) Handles btnExportSelectNone.Click
        For i As Integer = 0 To chkExportResources.Items.Count - 1
            chkExportResources.SetItemChecked(i, False)
        Next
    End Sub

    ''' <summary>
    ''' Asks for a target file, then maps the checked indices of both export lists to keys and hands
    ''' them to ExportRXGE2. The form is disabled and relabelled while the call runs on the UI
    ''' thread.
    ''' </summary>
    Private Sub btnExport_Click(sender As Object, e As EventArgs) Handles btnExport.Click

        'Setup the save file dialog
        Dim fileDialog As New SaveFileDialog()
        With fileDialog
            .CheckPathExists = True
            .Filter = "RPG Maker Extended Generator Export File (*.rxge2)|*.rxge2"
            .OverwritePrompt = True
            .Title = "Enter the export filename"
        End With

        If fileDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then

            'Init form
            btnExport.Text = "Exporting, please wait..."
            Me.Enabled = False

            'Get templates to save
            Dim exp_templates As New List(Of String)
            ' CheckedIndices positions line up with selected_templates because both were filled in
            ' one loop in SetupGUI.
            For Each index As Integer In chkExportTemplates.CheckedIndices()
                exp_templates.Add(selected_templates(index))
            Next

            'Get resources to save
            Dim exp_resources As New List(Of String)
            For Each index As Integer In chkExportResources.CheckedIndices()
                exp_resources.Add(selected_resources(index))
            Next

            'Save
            generatorDatabase.ExportRXGE2(fileDialog.FileName, exp_templates, exp_resources)

            'Window finished
            btnExport.Text = "Export..."
            Me.Enabled = True
            MessageBox.Show("Exportation complete.", "Exportation complete", MessageBoxButtons.OK, MessageBoxIcon.Information)

        End If

    End Sub

    ''' <summary>
    ''' Loads a file in the older format and lists its resources for import. Compared with
    ''' ImportRXGE2, templates are checked with IsSameRXGEConfigurationAs, unknown templates are not
    ''' queued as new, and resources whose part is not in the database part list are skipped.
    ''' </summary>
    Private Sub ImportRXGE(path As String)

        If generatorDatabase.IsRXGE(path) Then

            'Load RXGE
            imported_resources = generatorDatabase.ImportRXGE(path)

            'Load GUI
            is_setup_gui = True
            lblFile.Text = path
            list_new_templates = New List(Of String)
            list_conflict_templates = New List(Of String)

            'Check if any template conflicts
            For Each template As genTemplate In imported_resources.templates.Values
                ' A template counts as a conflict only if the key already exists with a different
                ' configuration. A single conflict blocks listing any resource from the file.
                If generatorDatabase.TemplatesContainKey(template.GetKey) Then
                    If Not generatorDatabase.GetTemplate(template.GetKey).IsSameRXGEConfigurationAs(template) Then
                        list_conflict_templates.Add(template.GetKey)
                    End If
                End If
            Next

            'Fill part list
            Dim partList As List(Of String) = generatorDatabase.GetPartList()

            'Fill list if no conflicts exist
            If list_conflict_templates.Count = 0 Then

                'Fill lists
                chkImportResources.BeginUpdate()
                chkImportConflictResources.BeginUpdate()
                chkImportResources.Items.Clear()
                chkImportConflictResources.Items.Clear()
                list_imported_resources = New List(Of String)
                list_imported_resources_enhanced = New List(Of Boolean)
                list_conflict_resources = New List(Of String)

                'Fill resources to import
                For Each key As String In imported_resources.resources.Keys

                    'Verify part : if its valid...
                    If partList.Contains(imported_resources.resources(key).GetPart) Then

                        'Check if the resource is an addition or an upgrade to an existing resource
                        If generatorDatabase.ResourceExists(key) Then

                            'Check if the existing resource has any template conflict
                            Dim existing_templates As List(Of String) = generatorDatabase.GetResourceTemplates(key)
                            Dim imported_templates As List(Of String) = imported_resources.resources(key).GetTemplates()
                            Dim templateConflicts As Boolean = False
                            For Each template As String In imported_templates
                                If existing_templates.Contains(template) Then
                                    templateConflicts = True
                                End If
                            Next

                            'Fill list depending on conflicts at templates
                            If templateConflicts Then
                                list_conflict_resources.Add(key)
                                ' Conflicting resources are listed unchecked, so replacing an
                                ' existing resource needs an explicit choice.
                                chkImportConflictResources.Items.Add(key, False)
                            Else
                                list_imported_resources.Add(key)
                                list_imported_resources_enhanced.Add(True)
                                chkImportResources.Items.Add("{Upgrade} " & key, True)
                            End If

                        Else
                            list_imported_resources.Add(key)
                            list_imported_resources_enhanced.Add(False)
                            chkImportResources.Items.Add("{New} " & key, True)
                        End If
                    End If

                Next

                chkImportResources.EndUpdate()
                chkImportConflictResources.EndUpdate()
                ' Import is possible only while at least one item in either list is checked.
                btnImport.Enabled = chkImportResources.CheckedIndices.Count > 0 Or chkImportConflictResources.CheckedIndices.Count > 0

            Else 'Warn conflicts

                If list_conflict_templates.Count = 1 Then
                    MessageBox.Show("The template " & list_conflict_templates(0) & " that was exported is setup differently than your template. If you want to use this RXGE files, please import the correct database, or delete your template first.", "Conflicts between templates", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' Builds a readable list: ["A", "B", "C"] becomes "A, B and C". The last item
                    ' is joined with "and", the earlier ones with commas.
                    Dim tlist As String = list_conflict_templates(0)
                    For i As Integer = 1 To list_conflict_templates.Count - 1
                        If i < list_conflict_templates.Count - 1 Then
                            tlist = tlist & ", " & list_conflict_templates(i)
                        Else
                            tlist = tlist & " and " & list_conflict_templates(i)
                        End If
                    Next
                    MessageBox.Show("The templates " & tlist & " that were exported are setup differently than your template. If you want to use this RXGE files, please import the correct database, or delete your templates first.", "Conflicts between templates", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            End If

            'Fill GUI
            is_setup_gui = False

        Else
            MessageBox.Show("Please a select a proper RXGE file. Those files come from the former versions of the Extended Generator, 0.10 and below.", "Bad RXGE file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Loads a file in the current format. It flags templates whose configuration differs from the
    ''' database and queues unknown templates for creation. If there are no conflicts, it sorts each
    ''' resource into new, upgrade or conflict and reports any elements the loader could not read.
    ''' </summary>
    Private Sub ImportRXGE2(path As String)

        If generatorDatabase.IsRXGE2(path) Then

            'Load RXGE2
            imported_resources = generatorDatabase.ImportRXGE2(path)

            'Load GUI
            is_setup_gui = True
            lblFile.Text = path
            list_new_templates = New List(Of String)
            list_conflict_templates = New List(Of String)

            'Check if any template conflicts
            For Each template As genTemplate In imported_resources.templates.Values
                If generatorDatabase.TemplatesContainKey(template.GetKey) Then
                    If Not generatorDatabase.GetTemplate(template.GetKey).IsSameConfigurationAs(template) Then
                        list_conflict_templates.Add(template.GetKey)
                    End If
                Else
                    list_new_templates.Add(template.GetKey)
                End If
            Next

            'Fill list if no conflicts exist
            If list_conflict_templates.Count = 0 Then

                'Fill lists
                chkImportResources.BeginUpdate()
                chkImportConflictResources.BeginUpdate()
                chkImportResources.Items.Clear()
                chkImportConflictResources.Items.Clear()
                list_imported_resources = New List(Of String)
                list_imported_resources_enhanced = New List(Of Boolean)
                list_conflict_resources = New List(Of String)

                'Fill resources to import
                For Each key As String In imported_resources.resources.Keys

                    'Check if the resource is an addition or an upgrade to an existing resource
                    If generatorDatabase.ResourceExists(key) Then

                        'Check if the existing resource has any template conflict
                        Dim existing_templates As List(Of String) = generatorDatabase.GetResourceTemplates(key)
                        Dim imported_templates As List(Of String) = imported_resources.resources(key).GetTemplates()
                        Dim templateConflicts As Boolean = False
                        For Each template As String In imported_templates
                            If existing_templates.Contains(template) Then
                                templateConflicts = True
                            End If
                        Next

                        'Fill list depending on conflicts at templates
                        If templateConflicts Then
                            list_conflict_resources.Add(key)
                            chkImportConflictResources.Items.Add(key, False)
                        Else
                            list_imported_resources.Add(key)
                            list_imported_resources_enhanced.Add(True)
                            chkImportResources.Items.Add("{Upgrade} " & key, True)
                        End If

                    Else
                        list_imported_resources.Add(key)
                        list_imported_resources_enhanced.Add(False)
                        chkImportResources.Items.Add("{New} " & key, True)
                    End If

                Next

                chkImportResources.EndUpdate()
                chkImportConflictResources.EndUpdate()
                btnImport.Enabled = chkImportResources.CheckedIndices.Count > 0 Or chkImportConflictResources.CheckedIndices.Count > 0

                'Warn for bad imports
                If imported_resources.error_list.Count > 0 Then
                    MessageBox.Show("The selected file contains improprer elements which cannot be imported. Consul trace.log to see which elements have failed.", "Partial failure in RXGE2", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    For Each s As String In imported_resources.error_list
                        AddLog(LOG_FILE.Trace, "RXGE2 import error : " & s)
                    Next
                End If

            Else 'Warn conflicts

                If list_conflict_templates.Count = 1 Then
                    MessageBox.Show("The template " & list_conflict_templates(0) & " that was exported is setup differently than your template. If you want to use this RXGE2 files, please import the correct database, or delete your template first.", "Conflicts between templates", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    ' Same list formatting as the older import, for example "A, B and C".
                    Dim tlist As String = list_conflict_templates(0)
                    For i As Integer = 1 To list_conflict_templates.Count - 1
                        If i < list_conflict_templates.Count - 1 Then
                            tlist = tlist & ", " & list_conflict_templates(i)
                        Else
                            tlist = tlist & " and " & list_conflict_templates(i)
                        End If
                    Next
                    MessageBox.Show("The templates " & tlist & " that were exported are setup differently than your template. If you want to use this RXGE2 files, please import the correct database, or delete your templates first.", "Conflicts between templates", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If

            End If

            'Fill GUI
            is_setup_gui = False

        Else
            MessageBox.Show("Please a select a proper RXGE2 file. Those files come from the new versions of the Extended Generator.", "Bad RXGE2 file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick a file, then clears every import list and check list before loading. This
    ''' keeps stale indices from pointing into the previous file's data. Only the .rxge2 extension
    ''' is routed to ImportRXGE2; anything else is rejected with a message.
    ''' </summary>
    Private Sub btnSelectFile_Click(sender As Object, e As EventArgs) Handles btnSelectFile.Click

        'Ask user for file path
        Dim fileDialog As New OpenFileDialog()
        With fileDialog
            .CheckFileExists = True
            .CheckPathExists = True
            .Filter = "RPG Maker Extended Generator Export File (*.rxge2)|*.rxge2"
            .Multiselect = False
            .ReadOnlyChecked = False
            .ShowHelp = False
            .ShowReadOnly = False
        End With
        If fileDialog.ShowDialog() = DialogResult.OK Then

            'Reset variables
            imported_resources = Nothing
            list_new_templates = New List(Of String)
            list_conflict_templates = New List(Of String)
            list_imported_resources = New List(Of String)
            list_imported_resources_enhanced = New List(Of Boolean)
            list_conflict_resources = New List(Of String)
            ' Clearing under the guard keeps the ItemCheck and SelectedIndexChanged handlers from
            ' reading the lists mid-reset.
            is_setup_gui = True
            chkImportResources.Items.Clear()
            chkImportConflictResources.Items.Clear()
            is_setup_gui = False
            btnImport.Enabled = False

            'Load RXGE2 or error depending on the file extension
            Dim ext As String = Path.GetExtension(fileDialog.FileName).ToLower()
            Select Case ext

                Case ".rxge2"

                    ImportRXGE2(fileDialog.FileName)

                Case Else
                    MessageBox.Show("Please select an RXGE2. These files come from the generator.", "Bad file extension", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Select

        End If

    End Sub

    ''' <summary>
    ''' Opens writers for both database files first. If both open, it creates the new templates,
    ''' then replaces the checked conflicting resources (delete then add), then adds or upgrades the
    ''' other checked resources, and finally saves both databases. Templates therefore exist before
    ''' any resource is written.
    ''' </summary>
    Private Sub btnImport_Click(sender As Object, e As EventArgs) Handles btnImport.Click

        'Start creating template database files
        Dim templateStream As StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "template.dat")
        Dim resourceStream As StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "resources.dat")
        ' Both writers must exist; otherwise the else branch restores whatever file was opened and
        ' reports a save error.
        If Not resourceStream Is Nothing And Not templateStream Is Nothing Then

            loadingForm = New frmLoading()
            loadingForm.InitializeForm(Me, "Adding new templates...", list_new_templates.Count)

            'Import new templates
            For Each template_key As String In list_new_templates

                'Init template
                Dim the_template As genTemplate = imported_resources.templates(template_key)
                ' The position is chosen before creation, so the template is not tested against
                ' itself. Templates created earlier in this loop are already in the database, so
                ' later ones avoid them.
                SetNewTemplateCoordinates(the_template)
                generatorDatabase.CreateTemplate(the_template)

                'Increment progress bar
                loadingForm.IncrementProgressBar()

            Next

            'Replace conflicted resources that were checked
            loadingForm.ResetProgressBar("Addition of conflicted resources...", chkImportConflictResources.CheckedIndices.Count)
            For Each index As Integer In chkImportConflictResources.CheckedIndices()
                ' A conflict is resolved by deleting the existing resource and adding the imported
                ' one as new, not by merging.
                generatorDatabase.DeleteResource(list_conflict_resources(index))
                AddResource(list_conflict_resources(index))
                loadingForm.IncrementProgressBar()
            Next

            'Then, import all other resources
            loadingForm.ResetProgressBar("Addition/Upgrade of resources...", chkImportResources.CheckedIndices.Count)
            For Each index As Integer In chkImportResources.CheckedIndices()

                'Upgrade resource if required
                If list_imported_resources_enhanced(index) Then
                    EnhanceResource(list_imported_resources(index))
                Else 'Directly add the resource
                    AddResource(list_imported_resources(index))
                End If

                loadingForm.IncrementProgressBar()

            Next

            'Save database !
            loadingForm.ResetProgressBar("Database save...", 0)
            generatorDatabase.SaveTemplateDatabase(templateStream)
            generatorDatabase.SaveResourceDatabase(resourceStream)
            ' The main form reload is deferred to FormClosing, so it happens once whichever way
            ' the window is closed.
            need_complete_refresh = True
            loadingForm.Close()

            'Finish importation
            If MessageBox.Show("Importation complete, close window?", "Importation complete", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                Me.Close()
            Else
                SetupGUI()
                is_setup_gui = True
                lblFile.Text = "Please select a file."
                btnImport.Enabled = False
                chkImportResources.Items.Clear()
                chkImportConflictResources.Items.Clear()
                ' The import preview image is detached before it is disposed.
                If Not picImportIcon.Image Is Nothing Then
                    Dim old_image As Image = picImportIcon.Image
                    picImportIcon.Image = Nothing
                    old_image.Dispose()
                End If
                imported_resources = Nothing
                list_new_templates = New List(Of String)
                list_conflict_templates = New List(Of String)
                list_imported_resources = New List(Of String)
                list_imported_resources_enhanced = New List(Of Boolean)
                list_conflict_resources = New List(Of String)
                is_setup_gui = False
            End If

        Else
            ' Opening a file emptied it, so it gets the unchanged database back.
            If Not templateStream Is Nothing Then generatorDatabase.SaveTemplateDatabase(templateStream)
            If Not resourceStream Is Nothing Then generatorDatabase.SaveResourceDatabase(resourceStream)
            generatorDatabase.ErrorSavingDatabase()
        End If

    End Sub

    ''' <summary>
    ''' Upgrades an existing resource. Each imported file whose target path stays inside the
    ''' resource folder is added to the database resource and written from the imported bytes. Bytes
    ''' are looked up by "resource key|time key|file name", using the imported resource's time key.
    ''' </summary>
    Private Sub EnhanceResource(key As String)
        'Get the resource from the imported resources
        Dim resource As genResource = imported_resources.resources(key)
        'Add new files for this resource
        For Each file As genResource.RESOURCE_FILE_DATA In resource.GetFiles()
            Dim filename As String = GetResourceFolder() & file.Name
            If Not IsInResourceFolder(filename) Then Continue For
            'Add the file to the resource
            generatorDatabase.GetResourceFromKey(key).AddFile(file)
            'Write the image
            Dim file_key As String = resource.GetKey & "|" & resource.GetTimeKey() & "|" & file.Name
            WriteImageFromBytes(filename, imported_resources.resource_files(file_key))
        Next
    End Sub

    ''' <summary>
    ''' Adds an imported resource as a new entry, using the add method that matches the file format,
    ''' then writes its icon and frame images. timeKey is read before the add call and used for
    ''' every resource_files lookup, while the icon filename calls GetTimeKey again after the add.
    ''' Targets that resolve outside the resource folder are skipped.
    ''' </summary>
    Private Sub AddResource(key As String)

        'Get the resource from the imported
        Dim resource As genResource = imported_resources.resources(key)
        Dim timeKey As String = resource.GetTimeKey()

        'Add resource
        If imported_resources.imported_version = "RXGE2" Then
            generatorDatabase.AddResourceNewTime(resource)
        ElseIf imported_resources.imported_version = "RXGE" Then
            generatorDatabase.AddResourceNewTimeRXGE(resource)
        End If

        'Write image
        If resource.HasIcon Then
            Dim filename As String = GetResourceFolder() & "Icons\" & resource.GetTimeKey & ".png"
            Dim file As String = resource.GetKey & "|" & timeKey & "|icon"
            If IsInResourceFolder(filename) Then
                WriteImageFromBytes(filename, imported_resources.resource_files(file))
            End If
        End If

        'Write images for each frames of this resource.
        For Each file As genResource.RESOURCE_FILE_DATA In resource.GetFiles()

            'Init file
            Dim filename As String = GetResourceFolder() & file.Name
            If Not IsInResourceFolder(filename) Then Continue For
            ' File names are split on underscores to rebuild the key under which the bytes were
            ' stored.
            Dim name_parts() As String = Split(file.Name, "_")

            'Write file
            If imported_resources.imported_version = "RXGE2" Then
                ' For example, with timeKey 999 and file name walk_123_4.png, the key ends in
                ' walk_999_4.png. Part 0 and part 2 are kept and the middle part is replaced.
                Dim file_key As String = resource.GetKey & "|" & timeKey & "|" & name_parts(0) & "_" & timeKey & "_" & name_parts(2)
                'Write the image
                WriteImageFromBytes(filename, imported_resources.resource_files(file_key))

            ElseIf imported_resources.imported_version = "RXGE" Then

                ' Older names may contain extra underscores, so every part except the last two is
                ' rejoined. For example, my_walk_123_4.png has 4 parts, the loop runs for i = 1
                ' only, imp_name is my_walk, and the key ends in my_walk_999_4.png.
                Dim imp_name As String = name_parts(0)
                Dim imp_key As String
                For i As Integer = 1 To name_parts.Count - 3
                    imp_name &= "_" & name_parts(i)
                Next
                imp_key = resource.GetKey & "|" & timeKey & "|" & imp_name & "_" & timeKey & "_" & name_parts(name_parts.Count - 1)
                'Write the image
                WriteImageFromBytes(filename, imported_resources.resource_files(imp_key))

            End If

        Next

    End Sub

    ''' <summary>
    ''' Returns True only if the fully resolved path lies under the resource folder. The trailing
    ''' separator stops a folder such as Res from matching a sibling folder named Resources. The
    ''' comparison ignores case, an empty folder setting falls back to the current directory, and
    ''' any exception from path resolution gives False.
    ''' </summary>
    Private Function IsInResourceFolder(filename As String) As Boolean
        Try
            Dim baseFolder As String = GetResourceFolder()
            If String.IsNullOrEmpty(baseFolder) Then baseFolder = Directory.GetCurrentDirectory()
            baseFolder = Path.GetFullPath(baseFolder)
            If Not baseFolder.EndsWith(Path.DirectorySeparatorChar) Then baseFolder &= Path.DirectorySeparatorChar
            Return Path.GetFullPath(filename).StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Places a new template beside existing ones without overlap. Around each existing template it
    ''' tries 12 rectangles of the new template's size: above, right, below and left, each aligned
    ''' to both ends of that side, plus the four outer corners. Candidates with negative X or Y, or
    ''' overlapping any existing template, are dropped, and the one nearest the origin wins. With no
    ''' templates or no free candidate, the template goes to (0,0).
    ''' </summary>
    Private Sub SetNewTemplateCoordinates(ByRef template As genTemplate)

        'Init tests
        Dim possibilities As New List(Of TemplateCoordPossibility)
        Dim width As Integer = template.GetWidth()
        Dim height As Integer = template.GetHeight()

        'Get a list of all possible changes
        For Each t As genTemplate In generatorDatabase.GetTemplates.Values

            'Rectangles
            Dim reference_rectangle As Rectangle = t.GetRectangle(1.0)
            Dim zones_check(0 To 11) As Rectangle
            ' Indices 0-2 sit above the reference: left-aligned, right-aligned, then the top-right
            ' corner. The sequence continues clockwise, so indices 3-4 are on the right, 5-7
            ' below, 8-10 on the left and 11 is the top-left corner.
            zones_check(0) = New Rectangle(reference_rectangle.X, reference_rectangle.Y - height, width, height)
            zones_check(1) = New Rectangle(reference_rectangle.X + reference_rectangle.Width - width, reference_rectangle.Y - height, width, height)
            zones_check(2) = New Rectangle(reference_rectangle.X + reference_rectangle.Width, reference_rectangle.Y - height, width, height)
            zones_check(3) = New Rectangle(reference_rectangle.X + reference_rectangle.Width, reference_rectangle.Y, width, height)
            zones_check(4) = New Rectangle(reference_rectangle.X + reference_rectangle.Width, reference_rectangle.Y + reference_rectangle.Height - height, width, height)
            zones_check(5) = New Rectangle(reference_rectangle.X + reference_rectangle.Width, reference_rectangle.Y + reference_rectangle.Height, width, height)
            zones_check(6) = New Rectangle(reference_rectangle.X + reference_rectangle.Width - width, reference_rectangle.Y + reference_rectangle.Height, width, height)
            zones_check(7) = New Rectangle(reference_rectangle.X, reference_rectangle.Y + reference_rectangle.Height, width, height)
            zones_check(8) = New Rectangle(reference_rectangle.X - width, reference_rectangle.Y + reference_rectangle.Height, width, height)
            zones_check(9) = New Rectangle(reference_rectangle.X - width, reference_rectangle.Y + reference_rectangle.Height - height, width, height)
            zones_check(10) = New Rectangle(reference_rectangle.X - width, reference_rectangle.Y, width, height)
            zones_check(11) = New Rectangle(reference_rectangle.X - width, reference_rectangle.Y - height, width, height)

            'Check if coordinates are possible
            For i As Integer = 0 To 11
                ' Candidates are kept only on the non-negative side of both axes.
                If zones_check(i).X >= 0 And zones_check(i).Y >= 0 Then

                    ' Every existing template is tested, including the reference one.
                    Dim occupied As Boolean = False
                    For Each te As genTemplate In generatorDatabase.GetTemplates.Values
                        occupied = occupied Or Overlap(te.GetRectangle(1.0), zones_check(i))
                    Next

                    If Not occupied Then
                        Dim this_one As New TemplateCoordPossibility
                        this_one.X = zones_check(i).X
                        this_one.Y = zones_check(i).Y
                        ' For example, with an existing 100x50 template at (0,0) and a new 40x30
                        ' one, candidate 3 at (100,0) has distance 100 and candidate 7 at (0,50)
                        ' has distance 50. Candidate 7 wins if it is free; candidate 0 is dropped
                        ' because its Y is -30.
                        this_one.Distance = Math.Sqrt(Math.Pow(this_one.X, 2) + Math.Pow(this_one.Y, 2))
                        possibilities.Add(this_one)
                    End If

                End If
            Next

        Next

        'Order by distance
        possibilities.Sort(Function(a As TemplateCoordPossibility, b As TemplateCoordPossibility) a.Distance.CompareTo(b.Distance))

        'Set first possibility
        If possibilities.Count > 0 Then
            template.SetScreenLocation(possibilities(0).X, possibilities(0).Y)
        Else
            template.SetScreenLocation(0, 0)
        End If

    End Sub

    Private Sub frmRGXE2_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetupGUI()
    End Sub

    ''' <summary>
    ''' Runs the deferred main-form reload, behind a loading window, only if an import was saved
    ''' during this session.
    ''' </summary>
    Private Sub frmRGXE2_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        'Refresh app
        If need_complete_refresh Then
            loadingForm = New frmLoading()
            loadingForm.InitializeForm(Me, "Refresh...", 0)
            mainForm.ReloadAll()
            loadingForm.Close()
        End If
    End Sub

    ''' <summary>
    ''' The check state is applied manually because ItemCheck fires before the change. Without this,
    ''' CheckedIndices would not yet include the pending change and the button state would lag one
    ''' click behind.
    ''' </summary>
    Private Sub chkImportResources_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkImportResources.ItemCheck
        'CheckList items
        If Not is_setup_gui Then
            is_setup_gui = True
            chkImportResources.SetItemCheckState(e.Index, e.NewValue)
            is_setup_gui = False
            btnImport.Enabled = chkImportResources.CheckedIndices.Count > 0 Or chkImportConflictResources.CheckedIndices.Count > 0
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the other import list, so the import button reflects both lists after each
    ''' click.
    ''' </summary>
    Private Sub chkImportConflictResources_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles chkImportConflictResources.ItemCheck
        'CheckList items
        If Not is_setup_gui Then
            is_setup_gui = True
            chkImportConflictResources.SetItemCheckState(e.Index, e.NewValue)
            is_setup_gui = False
            btnImport.Enabled = chkImportResources.CheckedIndices.Count > 0 Or chkImportConflictResources.CheckedIndices.Count > 0
        End If
    End Sub

    ''' <summary>
    ''' Previews the highlighted resource's icon from the imported bytes stored under "key|time
    ''' key|icon", falling back to the built-in missing icon. The index maps into
    ''' list_imported_resources, which was filled in the same order as the items.
    ''' </summary>
    Private Sub chkImportResources_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkImportResources.SelectedIndexChanged
        If Not is_setup_gui Then
            Dim resource As genResource = imported_resources.resources(list_imported_resources(chkImportResources.SelectedIndex))
            Dim icon_key As String = resource.GetKey & "|" & resource.GetTimeKey & "|icon"
            If imported_resources.resource_files.ContainsKey(icon_key) Then
                picImportIcon.Image = GetImageFromBytes(imported_resources.resource_files(icon_key))
            Else
                picImportIcon.Image = My.Resources.MissingIcon
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same preview for the conflict list, with the index mapped through list_conflict_resources.
    ''' </summary>
    Private Sub chkImportConflictResources_SelectedIndexChanged(sender As Object, e As EventArgs) Handles chkImportConflictResources.SelectedIndexChanged
        If Not is_setup_gui Then
            Dim resource As genResource = imported_resources.resources(list_conflict_resources(chkImportConflictResources.SelectedIndex))
            Dim icon_key As String = resource.GetKey & "|" & resource.GetTimeKey & "|icon"
            If imported_resources.resource_files.ContainsKey(icon_key) Then
                picImportIcon.Image = GetImageFromBytes(imported_resources.resource_files(icon_key))
            Else
                picImportIcon.Image = My.Resources.MissingIcon
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closing goes through FormClosing, so a pending main-form reload still runs.
    ''' </summary>
    Private Sub btnCloseWindow_Click(sender As Object, e As EventArgs) Handles btnCloseWindow.Click
        Me.Close()
    End Sub

#End Region

End Class
