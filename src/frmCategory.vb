''' <summary>
''' Edits the generator's categories and parts as a pending change set, and writes it to the
''' database only when Apply is pressed. On load, SetupCategoriesAndParts copies each part and
''' category into changes_in_parts and changes_in_categories, one entry per list-box row, and
''' categories refer to parts by their index in changes_in_parts. The edit handlers (rename, add,
''' remove or restore, reorder, tick) update an entry and its matching row, then call RefreshGUI,
''' which uses HasAnythingChanged to choose between Apply/Discard and Close and rebuilds the
''' warnings. Removed entries stay in the lists, flagged HasBeenDeleted, so indices never shift;
''' btnApply_Click clears the database's categories and parts, rebuilds them from the lists and
''' saves three files. The Tag properties of the list boxes and name boxes act as guards, so event
''' handlers ignore changes the code makes itself.
''' </summary>
Public Class frmCategory

    Private logged As Boolean = False

    Private Sub frmCategory_Load(sender As Object, e As EventArgs) Handles Me.Load
        AddLog(LOG_FILE.Category, "============================================================")
        AddLog(LOG_FILE.Category, "Opening Categories and Parts")
        AddLog(LOG_FILE.Category, "-------------------------------------------")
        ' FormClosing reads btnCancel.Tag through ToString, so the tag gets a value here, before
        ' the form can close; RefreshGUI later switches it between Close and Discard.
        btnCancel.Tag = "Close"
        ' This must run before RefreshGUI, which walks changes_in_categories and changes_in_parts;
        ' both stay Nothing until SetupCategoriesAndParts creates them.
        SetupCategoriesAndParts()
        RefreshGUI()
    End Sub

    ''' <summary>
    ''' Builds the working copy in three steps: it collects the part names, fills lstParts and
    ''' changes_in_parts with one unchanged entry per part, then fills lstCategories and
    ''' changes_in_categories with each category's parts stored as indices, and finally sets the
    ''' starting state of the edit buttons. Row i of each list box shows entry i of its change list.
    ''' </summary>
    Private Sub SetupCategoriesAndParts()
        AddLog(LOG_FILE.Category, "Setup Categories and Parts")
        'Start by getting all PART into a list, in the database's order, which Apply saves.
        Dim PartList As New List(Of String)(generatorDatabase.GetPartList())
        ' Appends each part that a category names but the database's part list lacks, in
        ' first-seen order. Example: database parts [Head, Body] and a category using Body and
        ' Tail give [Head, Body, Tail].
        For Each CurrentCategory As String In generatorDatabase.GetCategoryList
            Dim ThisCategory As genCategory = generatorDatabase.GetCategory(CurrentCategory)
            For Each Part As String In ThisCategory.GetPartList
                If Not PartList.Contains(Part) Then
                    PartList.Add(Part)
                Else
                    'Part already in the list, so we don't add it twice.
                End If
            Next
        Next
        'Now that we have the list of Parts ready, let's add them into the list + changes
        lstParts.BeginUpdate()
        lstParts.Items.Clear()
        changes_in_parts = New List(Of PartChanges)
        Dim numberOfItems As Integer = 0
        For Each Part As String In PartList
            Dim toAdd As PartChanges
            toAdd.HasBeenDeleted = False
            toAdd.IsNew = False
            toAdd.InitialName = Part
            toAdd.NewName = Part
            ' Both indices start at the row position; only moving a part changes NewIndex, and
            ' HasAnythingChanged compares the two.
            toAdd.InitialIndex = numberOfItems
            toAdd.NewIndex = numberOfItems
            changes_in_parts.Add(toAdd)
            lstParts.Items.Add(Part)
            numberOfItems += 1
        Next
        lstParts.EndUpdate()
        'Now let's add the categories into the list + changes
        lstCategories.BeginUpdate()
        lstCategories.Items.Clear()
        changes_in_categories = New List(Of CategoryChanges)
        Dim categoryNumber As Integer = 0
        For Each CurrentCategory As String In generatorDatabase.GetCategoryList
            Dim ThisCategory As genCategory = generatorDatabase.GetCategory(CurrentCategory)
            Dim toAdd As CategoryChanges
            toAdd.HasBeenDeleted = False
            toAdd.IsNew = False
            toAdd.InitialName = ThisCategory.GetName
            toAdd.NewName = ThisCategory.GetName
            toAdd.InitialIndex = categoryNumber
            toAdd.NewIndex = categoryNumber
            ' Two separate lists with the same content: ticking edits NewParts, while InitialParts
            ' keeps the loaded state for HasAnythingChanged.
            toAdd.InitialParts = New List(Of Integer)
            toAdd.NewParts = New List(Of Integer)
            For Each CurrentPart As String In ThisCategory.GetPartList
                ' IndexOf always finds the part, because the loop above added every part that a
                ' category names; the value is the part's row in lstParts and its index in
                ' changes_in_parts.
                toAdd.InitialParts.Add(PartList.IndexOf(CurrentPart))
                toAdd.NewParts.Add(PartList.IndexOf(CurrentPart))
            Next
            changes_in_categories.Add(toAdd)
            lstCategories.Items.Add(ThisCategory.GetName)
            categoryNumber += 1
        Next
        lstCategories.EndUpdate()
        AddLog(LOG_FILE.Category, "Loaded categories: " & changes_in_categories.Count.ToString)
        AddLog(LOG_FILE.Category, "Loaded parts: " & changes_in_parts.Count.ToString)
        AddLog(LOG_FILE.Category, "-------------------------------------------")
        'Category editing enabled
        If lstCategories.Items.Count > 0 Then
            ' Selecting the first row raises SelectedIndexChanged, which ticks that category's
            ' parts; lstParts is already filled, so the ticks land on existing rows. Up starts off
            ' because the first row has nothing above it.
            lstCategories.SelectedIndex = 0
            txtCategoryName.Enabled = True
            btnCategoryNameEdit.Enabled = True
            btnCategoryUp.Enabled = False
            btnCategoryDown.Enabled = (lstCategories.Items.Count > 1)
        Else
            btnCategoryUp.Enabled = False
            btnCategoryDown.Enabled = False
            txtCategoryName.Enabled = False
            btnCategoryNameEdit.Enabled = False
            btnRemoveCategory.Enabled = False
        End If
        'Part editing enabled
        If lstParts.Items.Count > 0 Then
            ' Selecting the first part raises SelectedIndexChanged, which fills the part name box
            ' through UpdatePartData.
            lstParts.SelectedIndex = 0
            txtPartName.Enabled = True
            btnPartNameEdit.Enabled = True
            btnSelectAllParts.Enabled = True
            btnSelectNoParts.Enabled = True
            btnPartUp.Enabled = False
            btnPartDown.Enabled = (lstParts.Items.Count > 1)
        Else
            btnPartUp.Enabled = False
            btnPartDown.Enabled = False
            txtPartName.Enabled = False
            btnPartNameEdit.Enabled = False
            btnRemovePart.Enabled = False
            btnSelectAllParts.Enabled = False
            btnSelectNoParts.Enabled = False
        End If
    End Sub

    ' Structures to save any and all changes
    Private changes_in_categories As List(Of CategoryChanges)
    ''' <summary>
    ''' One pending category. Because this is a structure, an entry read from changes_in_categories
    ''' is a copy, so handlers edit the copy and store it back with RemoveAt and Insert or the
    ''' indexer. The two part lists are references, so every copy of an entry shares them.
    ''' </summary>
    Public Structure CategoryChanges
        ''' <summary>
        ''' These hold indices into changes_in_parts, not names: InitialParts is the loaded state
        ''' and NewParts the ticked state.
        ''' </summary>
        Dim InitialParts As List(Of Integer)
        Dim NewParts As List(Of Integer)
        ''' <summary>
        ''' InitialName is empty for a category created in this form; NewName is the name shown in
        ''' the list and saved.
        ''' </summary>
        Dim InitialName As String
        Dim NewName As String
        Dim HasBeenDeleted As Boolean
        Dim IsNew As Boolean
        ''' <summary>
        ''' InitialIndex is the loaded row; the Up and Down buttons set NewIndex to the row the
        ''' entry moves to.
        ''' </summary>
        Dim InitialIndex As Integer
        Dim NewIndex As Integer
    End Structure
    ''' <summary>
    ''' Indexed like the lstParts rows, and every category's part lists point into it. Entries are
    ''' only flagged as deleted and never taken out for good, so those indices stay valid.
    ''' </summary>
    Private changes_in_parts As List(Of PartChanges)
    Public Structure PartChanges
        Dim InitialName As String
        Dim NewName As String
        Dim HasBeenDeleted As Boolean
        Dim IsNew As Boolean
        Dim InitialIndex As Integer
        Dim NewIndex As Integer
    End Structure

    ''' <summary>
    ''' Scans every pending entry without stopping early and reports whether Apply would change
    ''' anything. An entry counts as changed when it is a removed original, a new entry still
    ''' present, or an original that was renamed or moved. A category also counts when its ticked
    ''' part set differs from its loaded one, so a new category that was removed again counts only
    ''' through its parts.
    ''' </summary>
    Public Function HasAnythingChanged() As Boolean
        Dim SomethingWasChanged As Boolean = False
        For Each category As CategoryChanges In changes_in_categories
            ' Has anything been changed in the category?
            If category.HasBeenDeleted And (Not category.IsNew) Then
                ' There is no need to check for names if it has been removed
                SomethingWasChanged = True
            ElseIf category.IsNew And (Not category.HasBeenDeleted) Then
                SomethingWasChanged = True
            ElseIf category.InitialName <> category.NewName And (Not (category.IsNew Or category.HasBeenDeleted)) Then
                SomethingWasChanged = True
            ElseIf (category.InitialIndex <> category.NewIndex) And (Not (category.IsNew Or category.HasBeenDeleted)) Then
                SomethingWasChanged = True
            End If
            ' Are there any changes in the parts?
            For Each part As Integer In category.InitialParts
                ' The two loops compare the part lists as sets in both directions, so order does
                ' not matter. Loaded {0,2} against ticked {2,0} is no change; against {0} it is a
                ' change.
                If Not category.NewParts.Contains(part) Then
                    SomethingWasChanged = True
                End If
            Next
            For Each part As Integer In category.NewParts
                If Not category.InitialParts.Contains(part) Then
                    SomethingWasChanged = True
                End If
            Next
        Next
        For Each part As PartChanges In changes_in_parts
            If part.HasBeenDeleted And (Not part.IsNew) Then
                ' There is no need to check for names if it has been removed
                SomethingWasChanged = True
            ElseIf part.IsNew And (Not part.HasBeenDeleted) Then
                SomethingWasChanged = True
            ElseIf part.InitialName <> part.NewName And (Not (part.IsNew Or part.HasBeenDeleted)) Then
                SomethingWasChanged = True
            ElseIf (part.InitialIndex <> part.NewIndex) And (Not (part.IsNew Or part.HasBeenDeleted)) Then
                SomethingWasChanged = True
            End If
        Next
        Return SomethingWasChanged
    End Function

    ''' <summary>
    ''' Brings the window in line with the pending changes. Apply and the cancel button's text and
    ''' tag follow HasAnythingChanged; the select-all buttons need parts and a selected category;
    ''' txtWarnings is rebuilt from the lists and from counts asked of the database.
    ''' </summary>
    Private Sub RefreshGUI()
        'Button apply and close of part E and category E.
        If HasAnythingChanged() Then
            btnApply.Visible = True
            btnCancel.Text = "Discard changes"
            ' The Discard tag makes FormClosing ask for confirmation before the pending changes
            ' are dropped.
            btnCancel.Tag = "Discard"
        Else
            btnApply.Visible = False
            btnCancel.Text = "Close"
            btnCancel.Tag = "Close"
        End If
        If (lstParts.Items.Count > 0) And (lstCategories.SelectedIndex > -1) Then
            btnSelectAllParts.Enabled = True
            btnSelectNoParts.Enabled = True
        Else
            btnSelectAllParts.Enabled = False
            btnSelectNoParts.Enabled = False
        End If
        'Refresh warning on txt_warnings
        ' -> Category with no part
        Me.Select()
        Dim warningText As New Text.StringBuilder
        Dim numberOfWarnings As Integer = 0
        For Each category As CategoryChanges In changes_in_categories
            ' Only parts not flagged as deleted count, because Apply adds a category's parts only
            ' when they are not deleted. Example: a category whose only ticked part was removed
            ' gets a warning.
            If category.HasBeenDeleted = False Then
                Dim partCount As Integer = 0
                For Each part As Integer In category.NewParts
                    If changes_in_parts(part).HasBeenDeleted = False Then partCount += 1
                Next
                If partCount = 0 Then
                    numberOfWarnings += 1
                    warningText.AppendLine(numberOfWarnings.ToString & ". Category """ & category.NewName & """ has no parts associated.")
                End If
            End If
        Next
        ' -> Part with no category
        For p As Integer = 0 To changes_in_parts.Count - 1
            ' p is the same index that categories store in NewParts, so Contains(p) tests whether
            ' a category ticks this part; removed categories are not counted.
            If Not changes_in_parts(p).HasBeenDeleted Then
                Dim c_count As Integer = 0
                For Each c In changes_in_categories
                    If c.HasBeenDeleted = False Then
                        If c.NewParts.Contains(p) = True Then
                            c_count += 1
                        End If
                    End If
                Next
                If c_count = 0 Then
                    numberOfWarnings += 1
                    warningText.AppendLine(numberOfWarnings.ToString & ". Part """ & changes_in_parts(p).NewName & """ isn't used in any category and will be removed.")
                End If
            End If
        Next
        ' -> Number of resource that will be left without category
        Dim CategoriesToDelete As New List(Of String)
        ' Only removed originals are collected, and by their loaded name, which is the name the
        ' database knows.
        For Each category As CategoryChanges In changes_in_categories
            If category.HasBeenDeleted And (Not category.IsNew) Then
                CategoriesToDelete.Add(category.InitialName)
            End If
        Next
        ' The database counts the resources that would be left with no category if the listed
        ' categories go; a count of one and a count above one get different wording.
        Dim numberOfResources As Integer = generatorDatabase.GetResourcesWithoutCategories(CategoriesToDelete)
        If numberOfResources = 1 Then
            numberOfWarnings += 1
            warningText.AppendLine(numberOfWarnings.ToString & ". 1 resource will be without category.")
        ElseIf numberOfResources > 1 Then
            numberOfWarnings += 1
            warningText.AppendLine(numberOfWarnings.ToString & ". " & numberOfResources.ToString & "  resources will be without category.")
        End If
        ' -> Number of resources that will be deleted through part removal
        For Each part As PartChanges In changes_in_parts
            If part.HasBeenDeleted And (Not part.IsNew) Then
                ' Of the two counts returned, the one at position 1 is reported as resources and
                ' takes precedence. The one at position 0 is reported as files only when the first
                ' is zero. The database is asked by the loaded name, while the message shows
                ' NewName.
                Dim deletedFiles As Integer() = generatorDatabase.GetDeletedFileWithPartRemoval(part.InitialName)
                If deletedFiles(1) > 0 Then
                    numberOfWarnings += 1
                    warningText.AppendLine(numberOfWarnings.ToString & ". Removal of part " & part.NewName & " will incur removal of " & deletedFiles(1).ToString & " resource(s).")
                ElseIf deletedFiles(0) > 0 Then
                    numberOfWarnings += 1
                    warningText.AppendLine(numberOfWarnings.ToString & ". Removal of part " & part.NewName & " will incur removal of " & deletedFiles(0).ToString & " file(s).")
                End If
            End If
        Next
        If numberOfWarnings = 0 Then
            txtWarnings.Text = "No warnings."
        Else
            txtWarnings.Text = warningText.ToString
        End If
    End Sub

    ''' <summary>
    ''' Label for a category entry: a renamed original shows as "New (formerly Old)", a new entry
    ''' shows its current name, and an unchanged original shows its loaded name.
    ''' </summary>
    Private Function GetCategoryDisplayedName(change As CategoryChanges) As String
        If change.NewName <> change.InitialName And (Not change.IsNew) Then
            Return (change.NewName & " (formerly " & change.InitialName & ")")
        ElseIf change.IsNew Then
            Return change.NewName
        Else
            Return change.InitialName
        End If
    End Function
    ''' <summary>
    ''' Applies the same labelling rule to a part entry.
    ''' </summary>
    Private Function GetPartDisplayedName(change As PartChanges) As String
        If change.NewName <> change.InitialName And (Not change.IsNew) Then
            Return (change.NewName & " (formerly " & change.InitialName & ")")
        ElseIf change.IsNew Then
            Return change.NewName
        Else
            Return change.InitialName
        End If
    End Function
    ''' <summary>
    ''' Works like the overload above, reading the entry by its index in changes_in_parts.
    ''' </summary>
    Private Function GetPartDisplayedName(part As Integer) As String
        If changes_in_parts(part).NewName <> changes_in_parts(part).InitialName And (Not changes_in_parts(part).IsNew) Then
            Return (changes_in_parts(part).NewName & " (formerly " & changes_in_parts(part).InitialName & ")")
        ElseIf changes_in_parts(part).IsNew Then
            Return changes_in_parts(part).NewName
        Else
            Return changes_in_parts(part).InitialName
        End If
    End Function

    ''' <summary>
    ''' Writes the pending state to the database. All three files are opened first, so nothing in
    ''' memory is touched unless every writer opened. Categories and parts are then cleared and
    ''' rebuilt from the change lists in their current order; resources, template layers and rules
    ''' are updated for renames and removals; the three databases are saved before the main form
    ''' reloads.
    ''' </summary>
    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ' Save all changes! 
        Dim categoryWriter As IO.StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "category.dat")
        Dim randomizerWriter As IO.StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "randomizer.dat")
        Dim resourcesWriter As IO.StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "resources.dat")
        If (categoryWriter IsNot Nothing) And (randomizerWriter IsNot Nothing) And (resourcesWriter IsNot Nothing) Then
            AddLog(LOG_FILE.Category, "-------------------------------------------")
            AddLog(LOG_FILE.Category, "Applying all changes.")
            ' Because everything is cleared and then re-added, the saved order is the order of the
            ' lists, which is how moves take effect.
            generatorDatabase.ClearCategories()
            generatorDatabase.ClearParts()
            loadingForm = New frmLoading
            loadingForm.InitializeForm(Me, "Saving category changes...", changes_in_categories.Count)
            For Each cat As CategoryChanges In changes_in_categories
                loadingForm.IncrementProgressBar()
                'This change has been deleted. Remove it.
                ' No need to check if it's an initial or new category, just run the removal.
                If cat.HasBeenDeleted Then
                    ' A removed category is stripped from resources by its loaded name and is not
                    ' recreated after the clear above.
                    generatorDatabase.DeleteCategoryFromAllResources(cat.InitialName)
                    Continue For
                Else
                    'This change hasn't been deleted. Save it.
                    generatorDatabase.CreateCategory(cat.NewName)
                    'Add the parts associated with it.
                    For Each part As Integer In cat.NewParts
                        ' Parts are added by their new name, and removed parts are skipped, so
                        ' categories already point at renamed parts before the part loop below
                        ' runs.
                        If Not changes_in_parts(part).HasBeenDeleted Then
                            generatorDatabase.GetCategory(cat.NewName).AddPart(changes_in_parts(part).NewName)
                        End If
                    Next
                    ' Fake an updated name by changing it from its initial name.
                    If cat.InitialName <> cat.NewName Then
                        ' Resources still hold the loaded category name, so they are moved over to
                        ' the new one.
                        generatorDatabase.ModifyAllResourcesCategoryNames(cat.InitialName, cat.NewName)
                    End If
                End If
            Next
            'Save the parts
            loadingForm.ResetProgressBar("Saving part changes...", changes_in_parts.Count)
            ' Second pass, over parts. Removed originals are purged, and renamed originals are
            ' renamed in template layers, rules and resources. New parts get a rule entry. Every
            ' part not removed is re-added to the part list.
            For Each part As PartChanges In changes_in_parts
                loadingForm.IncrementProgressBar()
                If Not part.IsNew Then
                    If part.HasBeenDeleted Then
                        generatorDatabase.DeletePartFromAllResources(part.InitialName)
                        'Remove the part from the Categorizer if it's not new - already passed through the update with initialName
                        generatorDatabase.RemovePartFromRules(part.InitialName)
                    ElseIf part.NewName <> part.InitialName Then
                        ' Fake an updated name by changing it from its initial name.
                        'Find template layers that used to call the old part name and update them with the new part name
                        generatorDatabase.ModifyAllTemplateLayersAssociatedParts(part.InitialName, part.NewName)
                        'Modify the occurence of the part and replace the old part name by the new name in the Categorizer
                        generatorDatabase.RenamePartFromRules(part.InitialName, part.NewName)
                        'Like category name, fake an updated name by changing its old name.
                        generatorDatabase.ModifyAllResourcesPartNames(part.InitialName, part.NewName)
                    End If
                ElseIf part.IsNew And (Not part.HasBeenDeleted) Then
                    'Add the part to the Categorizer randomizer with a temp frequency of 100 - we don't know all the categories yet
                    generatorDatabase.AddPartToRules(part.NewName, 100)
                End If
                If Not part.HasBeenDeleted Then
                    'Add the part to the part database if it hasn't been deleted
                    generatorDatabase.AddPart(part.NewName)
                End If
            Next
            loadingForm.ResetProgressBar("Database save...", 0)
            generatorDatabase.SaveCategoryDatabase(categoryWriter)
            generatorDatabase.SaveRandomizerDatabase(randomizerWriter)
            generatorDatabase.SaveResourceDatabase(resourcesWriter)
            ' Marks the save, so the FormClosing raised by Me.Close below does not ask to discard
            ' changes, even though the cancel tag still reads Discard.
            btnApply.Tag = "Saved"
            loadingForm.ResetProgressBar("Refresh...", 0)
            ' The main form reloads from the saved database before this form closes.
            mainForm.ReloadAll()
            loadingForm.Close()
            Me.Close()
        Else
            ' Each writer that did open has emptied its file: it gets the unchanged database back
            ' and is closed.
            If categoryWriter IsNot Nothing Then generatorDatabase.SaveCategoryDatabase(categoryWriter)
            If randomizerWriter IsNot Nothing Then generatorDatabase.SaveRandomizerDatabase(randomizerWriter)
            If resourcesWriter IsNot Nothing Then generatorDatabase.SaveResourceDatabase(resourcesWriter)
            ' Reports the failure after the opened files have been rewritten; the form stays open
            ' with the pending edits.
            generatorDatabase.ErrorSavingDatabase()
        End If
    End Sub
    ''' <summary>
    ''' Closing goes through frmCategory_FormClosing, which asks for confirmation when there are
    ''' pending changes.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub lstCategories_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstCategories.SelectedIndexChanged
        UpdateCategoryData()
    End Sub

    ''' <summary>
    ''' Shows the selected part in the name box and sets the part buttons. The Updating tag stops
    ''' txtPartName_TextChanged from validating while the text is set from code. Edit stays disabled
    ''' until the user types; a removed part gets a disabled name box and a Restore button.
    ''' </summary>
    Private Sub UpdatePartData()
        If lstParts.SelectedIndex > -1 Then
            Dim index As Integer = lstParts.SelectedIndex
            If changes_in_parts(index).HasBeenDeleted Then
                txtPartName.Enabled = False
                btnRemovePart.Text = "Restore"
            Else
                txtPartName.Enabled = True
                btnRemovePart.Text = "Remove"
            End If
            txtPartName.Tag = "Updating"
            txtPartName.Text = changes_in_parts(index).NewName
            txtPartName.ForeColor = System.Drawing.SystemColors.ControlText
            btnPartNameEdit.Enabled = False
            btnRemovePart.Enabled = True
            txtPartName.Tag = Nothing
            ' Up is off on the first row and Down on the last, which btnPartUp_Click and
            ' btnPartDown_Click rely on.
            btnPartUp.Enabled = (lstParts.SelectedIndex > 0)
            btnPartDown.Enabled = (lstParts.SelectedIndex < lstParts.Items.Count - 1)
        Else
            txtPartName.Enabled = False
            btnPartNameEdit.Enabled = False
            btnRemovePart.Enabled = False
            btnPartDown.Enabled = False
            btnPartUp.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' Re-ticks lstParts from the selected category's NewParts and fills the category name box. The
    ''' Updating tag on lstParts keeps lstParts_ItemCheck from writing these ticks back into the
    ''' category. While lstCategories.Tag is set, as during a rename, only the unticking runs.
    ''' </summary>
    Private Sub UpdateCategoryData()
        lstParts.Tag = "Updating"
        ' All rows are unticked first, so parts of the previously selected category do not stay
        ' ticked.
        For i As Integer = 0 To lstParts.Items.Count - 1
            lstParts.SetItemCheckState(i, CheckState.Unchecked)
        Next
        Dim index As Integer
        If lstCategories.SelectedIndex > -1 Then
            If lstCategories.Tag Is Nothing Then
                index = lstCategories.SelectedIndex
                For Each partIndex As Integer In changes_in_categories(index).NewParts
                    lstParts.SetItemCheckState(partIndex, CheckState.Checked)
                Next
                If changes_in_categories(index).HasBeenDeleted Then
                    txtCategoryName.Enabled = False
                    btnRemoveCategory.Text = "Restore"
                Else
                    txtCategoryName.Enabled = True
                    btnRemoveCategory.Text = "Remove"
                End If
                For Each partIndex As Integer In changes_in_categories(index).NewParts
                    lstParts.SetItemCheckState(partIndex, CheckState.Checked)
                Next
                ' The Updating tag keeps txtCategoryName_TextChanged from reacting to the text set
                ' here.
                txtCategoryName.Tag = "Updating"
                txtCategoryName.Text = changes_in_categories(index).NewName
                txtCategoryName.ForeColor = System.Drawing.SystemColors.ControlText
                btnCategoryNameEdit.Enabled = False
                btnRemoveCategory.Enabled = True
                txtCategoryName.Tag = Nothing
                btnCategoryUp.Enabled = (lstCategories.SelectedIndex > 0)
                btnCategoryDown.Enabled = (lstCategories.SelectedIndex < lstCategories.Items.Count - 1)
            End If
        Else
            txtCategoryName.Enabled = False
            btnRemoveCategory.Enabled = False
            btnCategoryUp.Enabled = False
            btnCategoryDown.Enabled = False
        End If
        lstParts.Tag = Nothing
    End Sub

    ''' <summary>
    ''' Ticks every row with the guard on, so lstParts_ItemCheck does not rebuild the category once
    ''' per row, then stores the result once. The log line reads the selected category, so one must
    ''' be selected; RefreshGUI enables this button only when one is.
    ''' </summary>
    Private Sub btnSelectAllParts_Click(sender As Object, e As EventArgs) Handles btnSelectAllParts.Click
        lstParts.Tag = "Updating"
        For i As Integer = 0 To lstParts.Items.Count - 1
            lstParts.SetItemCheckState(i, CheckState.Checked)
        Next
        lstParts.Tag = Nothing
        AddLog(LOG_FILE.Category, "Selecting all parts for category " & changes_in_categories(lstCategories.SelectedIndex).NewName)
        UpdateCategoryParts()
    End Sub

    ''' <summary>
    ''' Works like select-all, but unticks every row.
    ''' </summary>
    Private Sub btnSelectNoParts_Click(sender As Object, e As EventArgs) Handles btnSelectNoParts.Click
        lstParts.Tag = "Updating"
        For i As Integer = 0 To lstParts.Items.Count - 1
            lstParts.SetItemCheckState(i, CheckState.Unchecked)
        Next
        lstParts.Tag = Nothing
        AddLog(LOG_FILE.Category, "Deselecting all parts for category " & changes_in_categories(lstCategories.SelectedIndex).NewName)
        UpdateCategoryParts()
    End Sub

    ''' <summary>
    ''' ItemCheck fires before the box changes its state, so the handler applies e.NewValue itself
    ''' with the guard on. CheckedIndices then already shows the new tick when UpdateCategoryParts
    ''' reads it. Ticks made from code while the Tag is set are ignored here.
    ''' </summary>
    Private Sub lstParts_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstParts.ItemCheck
        If lstParts.Tag Is Nothing Then
            lstParts.Tag = "Updating"
            lstParts.SetItemCheckState(e.Index, e.NewValue)
            If lstCategories.SelectedIndex = -1 Then
                ' No category to log; UpdateCategoryParts stores nothing either.
            ElseIf e.NewValue = CheckState.Checked Then
                AddLog(LOG_FILE.Category, "Selecting part " & changes_in_parts(e.Index).NewName & " for category " & changes_in_categories(lstCategories.SelectedIndex).NewName)
            ElseIf e.NewValue = CheckState.Unchecked Then
                AddLog(LOG_FILE.Category, "Deselecting part " & changes_in_parts(e.Index).NewName & " for category " & changes_in_categories(lstCategories.SelectedIndex).NewName)
            End If
            lstParts.Tag = Nothing
            UpdateCategoryParts()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the selected category's NewParts from the ticked rows, in row order, and stores the
    ''' copied structure back at the same position; row i is part i of changes_in_parts. Example:
    ''' rows 0 and 2 ticked give NewParts {0,2}. RefreshGUI runs even when no category is selected.
    ''' </summary>
    Private Sub UpdateCategoryParts()
        If lstCategories.SelectedIndex > -1 Then
            Dim index As Integer = lstCategories.SelectedIndex
            Dim this_cat As CategoryChanges = changes_in_categories(index)
            this_cat.NewParts = New List(Of Integer)
            For i As Integer = 0 To lstParts.Items.Count - 1
                If lstParts.CheckedIndices.Contains(i) Then
                    this_cat.NewParts.Add(i)
                End If
            Next
            changes_in_categories.RemoveAt(index)
            changes_in_categories.Insert(index, this_cat)
        End If
        RefreshGUI()
    End Sub

    ''' <summary>
    ''' Stores the name box text as the category's NewName and relabels its row.
    ''' txtCategoryName_TextChanged enables Edit only for a trimmed, non-empty name that matches no
    ''' entry's NewName. While lstCategories.Tag is set, selection events raised by the relabel only
    ''' untick the parts; the UpdateCategoryData call after the tag is cleared restores the ticks
    ''' and fields.
    ''' </summary>
    Private Sub btnCategoryNameEdit_Click(sender As Object, e As EventArgs) Handles btnCategoryNameEdit.Click
        Dim index As Integer = lstCategories.SelectedIndex
        Dim this_cat As CategoryChanges = changes_in_categories(index)
        AddLog(LOG_FILE.Category, "Category name change: " & this_cat.NewName & " -> " & txtCategoryName.Text)
        this_cat.NewName = txtCategoryName.Text
        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index, this_cat)
        lstCategories.Tag = "Updating"
        lstCategories.Items(index) = txtCategoryName.Text
        lstCategories.SelectedIndex = index
        lstCategories.Tag = Nothing
        UpdateCategoryData()
        RefreshGUI()
    End Sub

    ''' <summary>
    ''' Follows the same steps for the selected part; lstParts.Tag keeps lstParts_ItemCheck quiet
    ''' while the row label is replaced.
    ''' </summary>
    Private Sub btnPartNameEdit_Click(sender As Object, e As EventArgs) Handles btnPartNameEdit.Click
        Dim index As Integer = lstParts.SelectedIndex
        Dim this_part As PartChanges = changes_in_parts(index)
        AddLog(LOG_FILE.Category, "Part name change: " & this_part.NewName & " -> " & txtPartName.Text)
        this_part.NewName = txtPartName.Text
        changes_in_parts.RemoveAt(index)
        changes_in_parts.Insert(index, this_part)
        lstParts.Tag = "Updating"
        lstParts.Items(index) = txtPartName.Text
        lstParts.SelectedIndex = index
        lstParts.Tag = Nothing
        UpdatePartData()
        RefreshGUI()
    End Sub

    ''' <summary>
    ''' Validates the typed name as it changes. Edit is enabled only for a trimmed name that differs
    ''' from every entry's NewName, removed entries included. A clash with another entry also turns
    ''' the text red, while retyping the current name just leaves Edit disabled. Example: renaming
    ''' "Hats" to "Shoes" when another category is "Shoes" gives red text.
    ''' </summary>
    Private Sub txtCategoryName_TextChanged(sender As Object, e As EventArgs) Handles txtCategoryName.TextChanged
        If (txtCategoryName.Tag Is Nothing) And (lstCategories.SelectedIndex > -1) Then
            Dim currentCategory As Integer = lstCategories.SelectedIndex
            Dim newName As String = Trim(txtCategoryName.Text)
            If newName = "" Then
                btnCategoryNameEdit.Enabled = False
            Else
                txtCategoryName.ForeColor = System.Drawing.SystemColors.ControlText
                btnCategoryNameEdit.Enabled = True
                For i As Integer = 0 To changes_in_categories.Count - 1
                    If newName = changes_in_categories(i).NewName Then
                        btnCategoryNameEdit.Enabled = False
                        If i <> currentCategory Then
                            txtCategoryName.ForeColor = Color.Red
                        End If
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies the same rules to part names, checked against changes_in_parts.
    ''' </summary>
    Private Sub txtPartName_TextChanged(sender As Object, e As EventArgs) Handles txtPartName.TextChanged
        If (txtPartName.Tag Is Nothing) And (lstParts.SelectedIndex > -1) Then
            Dim currentPart As Integer = lstParts.SelectedIndex
            Dim newName As String = Trim(txtPartName.Text)
            If newName = "" Then
                btnPartNameEdit.Enabled = False
            Else
                txtPartName.ForeColor = System.Drawing.SystemColors.ControlText
                btnPartNameEdit.Enabled = True
                For i As Integer = 0 To changes_in_parts.Count - 1
                    If newName = changes_in_parts(i).NewName Then
                        btnPartNameEdit.Enabled = False
                        If i <> currentPart Then
                            txtPartName.ForeColor = Color.Red
                        End If
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a new, empty category at the end of both lists and selects it, which triggers
    ''' UpdateCategoryData, then puts focus in the name box for renaming.
    ''' </summary>
    Private Sub btnNewCategory_Click(sender As Object, e As EventArgs) Handles btnNewCategory.Click
        Dim newCategory As CategoryChanges
        newCategory.HasBeenDeleted = False
        newCategory.IsNew = True
        newCategory.InitialParts = New List(Of Integer)
        newCategory.NewParts = New List(Of Integer)
        Dim newName As String = "New category 1"
        Dim hasConflict As Boolean = True
        Dim i As Integer = 1
        ' Repeats full passes over the list until one pass finds no clash, bumping the number on
        ' each match. Example: with "New category 1" and "New category 2" present, in either
        ' order, the result is "New category 3".
        While hasConflict
            hasConflict = False
            For n As Integer = 0 To changes_in_categories.Count - 1
                If newName = changes_in_categories(n).NewName Then
                    i += 1
                    hasConflict = True
                    newName = "New category " & i.ToString
                End If
            Next
        End While
        ' An empty InitialName together with IsNew marks an entry created here; its indices keep
        ' the structure default of 0.
        newCategory.InitialName = ""
        newCategory.NewName = newName
        AddLog(LOG_FILE.Category, "New category: " & newCategory.NewName)
        changes_in_categories.Add(newCategory)
        lstCategories.Items.Add(newCategory.NewName)
        lstCategories.SelectedIndex = lstCategories.Items.Count - 1
        RefreshGUI()
        txtCategoryName.Select()
    End Sub

    ''' <summary>
    ''' Works like adding a category. The part goes at the end, so its index in changes_in_parts
    ''' equals its new row, and no category refers to it yet.
    ''' </summary>
    Private Sub btnNewPart_Click(sender As Object, e As EventArgs) Handles btnNewPart.Click
        Dim newPart As PartChanges
        newPart.HasBeenDeleted = False
        newPart.IsNew = True
        Dim newName As String = "New part 1"
        Dim hasConflict As Boolean = True
        Dim i As Integer = 1
        While hasConflict
            hasConflict = False
            For n As Integer = 0 To changes_in_parts.Count - 1
                If newName = changes_in_parts(n).NewName Then
                    i += 1
                    hasConflict = True
                    newName = "New part " & i.ToString
                End If
            Next
        End While
        newPart.InitialName = ""
        newPart.NewName = newName
        AddLog(LOG_FILE.Category, "New part: " & newPart.NewName)
        changes_in_parts.Add(newPart)
        lstParts.Items.Add(newPart.NewName, False)
        lstParts.SelectedIndex = lstParts.Items.Count - 1
        RefreshGUI()
        txtPartName.Select()
    End Sub

    ''' <summary>
    ''' Swaps the selected category with the one above, in changes_in_categories and in the list
    ''' box, and records each one's new row in NewIndex. Categories are not referred to by index
    ''' elsewhere, so no remapping is needed. Example: [A,B,C] with C selected becomes [A,C,B], with
    ''' C.NewIndex 1, B.NewIndex 2, and C still selected.
    ''' </summary>
    Private Sub btnCategoryUp_Click(sender As Object, e As EventArgs) Handles btnCategoryUp.Click
        Dim index As Integer = lstCategories.SelectedIndex
        Dim lowerCategory As CategoryChanges = changes_in_categories(index)
        Dim higherCategory As CategoryChanges = changes_in_categories(index - 1)
        lowerCategory.NewIndex = index - 1
        higherCategory.NewIndex = index
        ' After the moved entry is removed at index and inserted one row higher, the unmodified
        ' copy of the other entry sits at index; the second RemoveAt and Insert replace it with
        ' the copy that carries the new NewIndex.
        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index - 1, lowerCategory)
        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index, higherCategory)
        ' Both row labels are rebuilt, keeping the {Removed} prefix for removed entries.
        If higherCategory.HasBeenDeleted Then
            lstCategories.Items(index) = "{Removed} " & higherCategory.NewName
        Else
            lstCategories.Items(index) = higherCategory.NewName
        End If
        If lowerCategory.HasBeenDeleted Then
            lstCategories.Items(index - 1) = "{Removed} " & lowerCategory.NewName
        Else
            lstCategories.Items(index - 1) = lowerCategory.NewName
        End If
        lstCategories.SelectedIndex = index - 1
        RefreshGUI()
    End Sub

    ''' <summary>
    ''' Mirrors the move up, swapping with the row below; it relies on a row below existing.
    ''' </summary>
    Private Sub btnCategoryDown_Click(sender As Object, e As EventArgs) Handles btnCategoryDown.Click
        Dim index As Integer = lstCategories.SelectedIndex
        Dim lowerCategory As CategoryChanges = changes_in_categories(index)
        Dim higherCategory As CategoryChanges = changes_in_categories(index + 1)
        lowerCategory.NewIndex = index + 1
        higherCategory.NewIndex = index
        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index + 1, lowerCategory)
        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index, higherCategory)
        If higherCategory.HasBeenDeleted Then
            lstCategories.Items(index) = "{Removed} " & higherCategory.NewName
        Else
            lstCategories.Items(index) = higherCategory.NewName
        End If
        If lowerCategory.HasBeenDeleted Then
            lstCategories.Items(index + 1) = "{Removed} " & lowerCategory.NewName
        Else
            lstCategories.Items(index + 1) = lowerCategory.NewName
        End If
        lstCategories.SelectedIndex = index + 1
        RefreshGUI()
    End Sub

    ''' <summary>
    ''' This requires a selection above index 0. It relies on btnPartUp being enabled only in that
    ''' case.
    ''' </summary>
    Private Sub btnPartUp_Click(sender As Object, e As EventArgs) Handles btnPartUp.Click
        SwapParts(lstParts.SelectedIndex, lstParts.SelectedIndex - 1)
    End Sub

    ''' <summary>
    ''' This requires a selection below the last item. It relies on btnPartDown being disabled on
    ''' the last item.
    ''' </summary>
    Private Sub btnPartDown_Click(sender As Object, e As EventArgs) Handles btnPartDown.Click
        SwapParts(lstParts.SelectedIndex, lstParts.SelectedIndex + 1)
    End Sub

    ''' <summary>
    ''' Swaps the selected part with its neighbour in changes_in_parts and in the list box, and
    ''' selects it at its new place. Categories hold parts by their index in changes_in_parts, so
    ''' both indices are swapped in every category's InitialParts and NewParts too: [A,B] with
    ''' category {0} ticking A becomes [B,A] with {1}.
    ''' </summary>
    Private Sub SwapParts(index As Integer, target As Integer)
        Dim movedPart As PartChanges = changes_in_parts(index)
        Dim otherPart As PartChanges = changes_in_parts(target)
        movedPart.NewIndex = target
        otherPart.NewIndex = index
        changes_in_parts(target) = movedPart
        changes_in_parts(index) = otherPart
        For Each category As CategoryChanges In changes_in_categories
            ' The array holds references to the entry's own lists, so changing them in place
            ' updates the stored category without writing the structure back.
            For Each parts As List(Of Integer) In {category.InitialParts, category.NewParts}
                For k As Integer = 0 To parts.Count - 1
                    ' ElseIf keeps an index from being swapped twice in one pass.
                    If parts(k) = index Then
                        parts(k) = target
                    ElseIf parts(k) = target Then
                        parts(k) = index
                    End If
                Next
            Next
        Next
        ' Both row labels are rebuilt with the guard on, so lstParts_ItemCheck ignores check
        ' changes raised while the items are replaced.
        lstParts.Tag = "Updating"
        For Each i As Integer In {index, target}
            If changes_in_parts(i).HasBeenDeleted Then
                lstParts.Items(i) = "{Removed} " & changes_in_parts(i).NewName
            Else
                lstParts.Items(i) = changes_in_parts(i).NewName
            End If
        Next
        lstParts.Tag = Nothing
        ' Re-ticks the list box from the remapped NewParts of the selected category.
        UpdateCategoryData()
        ' Selecting the new row runs UpdatePartData through SelectedIndexChanged, which resets Up
        ' and Down for the new position.
        lstParts.SelectedIndex = target
        RefreshGUI()
    End Sub

    ''' <summary>
    ''' Toggles the removed flag rather than taking the entry out, so row positions stay aligned.
    ''' The row gains or loses the {Removed} prefix, and UpdateCategoryData switches the button
    ''' between Remove and Restore. The category is dropped only when Apply runs.
    ''' </summary>
    Private Sub btnRemoveCategory_Click(sender As Object, e As EventArgs) Handles btnRemoveCategory.Click
        If lstCategories.SelectedIndex > -1 Then
            Dim listBoxIndex As Integer = lstCategories.SelectedIndex
            Dim this_cat As CategoryChanges = changes_in_categories(listBoxIndex)
            this_cat.HasBeenDeleted = (Not this_cat.HasBeenDeleted)
            changes_in_categories.RemoveAt(listBoxIndex)
            changes_in_categories.Insert(listBoxIndex, this_cat)
            If this_cat.HasBeenDeleted Then
                AddLog(LOG_FILE.Category, "Category removed: " & this_cat.NewName)
                lstCategories.Items(listBoxIndex) = "{Removed} " & changes_in_categories(listBoxIndex).NewName
            Else
                AddLog(LOG_FILE.Category, "Category restored: " & this_cat.NewName)
                lstCategories.Items(listBoxIndex) = changes_in_categories(listBoxIndex).NewName
            End If
            UpdateCategoryData()
            RefreshGUI()
        End If
    End Sub
    ''' <summary>
    ''' Applies the same toggle to a part. Keeping the entry means the part indices stored in
    ''' categories remain valid, and RefreshGUI then warns about categories left with no parts.
    ''' </summary>
    Private Sub btnRemovePart_Click(sender As Object, e As EventArgs) Handles btnRemovePart.Click
        If lstParts.SelectedIndex > -1 Then
            Dim listBoxIndex As Integer = lstParts.SelectedIndex
            Dim part As PartChanges = changes_in_parts(listBoxIndex)
            part.HasBeenDeleted = (Not part.HasBeenDeleted)
            changes_in_parts.RemoveAt(listBoxIndex)
            changes_in_parts.Insert(listBoxIndex, part)
            If part.HasBeenDeleted Then
                AddLog(LOG_FILE.Category, "Part removed: " & part.NewName)
                lstParts.Items(listBoxIndex) = "{Removed} " & changes_in_parts(listBoxIndex).NewName
            Else
                AddLog(LOG_FILE.Category, "Part restored: " & part.NewName)
                lstParts.Items(listBoxIndex) = changes_in_parts(listBoxIndex).NewName
            End If
            UpdatePartData()
            RefreshGUI()
        End If
    End Sub
    Private Sub lstParts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstParts.SelectedIndexChanged
        UpdatePartData()
    End Sub
    ''' <summary>
    ''' Asks before closing only when RefreshGUI has marked pending changes with the Discard tag and
    ''' Apply has not tagged itself Saved. Answering No cancels the close and keeps the edits.
    ''' </summary>
    Private Sub frmCategory_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If (btnCancel.Tag.ToString = "Discard") And (btnApply.Tag Is Nothing) Then
            ' Open confirmation that we're throwing all those precious changes
            Dim decision As DialogResult = MessageBox.Show(Me, "Are you sure you want to discard all your changes?", "Discard all changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If decision = DialogResult.No Then
                e.Cancel = True
                Exit Sub
            Else
                AddLog(LOG_FILE.Category, "Closing form - all changes discarded.")
                AddLog(LOG_FILE.Category, "-------------------------------------------")
                e.Cancel = False
            End If
        Else
            AddLog(LOG_FILE.Category, "Closing form.")
            AddLog(LOG_FILE.Category, "-------------------------------------------")
            e.Cancel = False
        End If
    End Sub
    ''' <summary>
    ''' Drops any typed character that IsAlphanumericalCharSpace rejects; setting KeyChar to the
    ''' null character and Handled keeps it out of the box.
    ''' </summary>
    Private Sub txtCategoryName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtCategoryName.KeyPress
        If Not IsAlphanumericalCharSpace(e.KeyChar) Then
            e.KeyChar = ChrW(0)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Part names accept what IsAlphanumericalCharHyphens allows, plus a space; other characters
    ''' are dropped the same way.
    ''' </summary>
    Private Sub txtPartName_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtPartName.KeyPress
        If (Not IsAlphanumericalCharHyphens(e.KeyChar)) And (Not e.KeyChar = " "c) Then
            e.KeyChar = ChrW(0)
            e.Handled = True
        End If
    End Sub

End Class
