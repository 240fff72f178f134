' Edits the gradient and gradient-category tables of generatorDatabase in a dialog, staging every
' edit in two lists of change records until Apply. Load fills changes_in_categories and
' changes_in_gradients from the database; each record keeps the values it started with beside its
' current ones. The list controls mirror those lists index for index, and imlGradients holds each
' gradient's icon at its row's index. Each edit handler copies a record out, changes it, writes it
' back, redraws the affected rows and calls RefreshGUI, which compares the start and current
' values to show or hide Apply. UpdateColorWarnings blocks Apply while one category holds two
' equal color strings, and btnApply_Click rebuilds both database tables from the records and saves
' them.
Imports System.IO

Public Class frmGradientColors
    ''' <summary>
    ''' One staged category. The Initial fields hold the loaded values, or the first assigned ones
    ''' for a category created here, and the New fields hold the current edit, so RefreshGUI detects
    ''' changes by comparing the two. Being a Structure, a record read from the list is a copy,
    ''' which is why every edit writes it back with RemoveAt and Insert at the same index.
    ''' </summary>
    Structure CategoryChanges
        Dim IsPersistent As Boolean
        Dim IsNew As Boolean
        Dim HasBeenDeleted As Boolean

        Dim InitialName As String
        Dim NewName As String

        Dim InitialIndex As Integer
        Dim NewIndex As Integer
    End Structure

    ''' <summary>
    ''' One staged gradient. NewColorString is compared with InitialColorString to detect color
    ''' edits, and with other records' strings to find duplicates inside a category.
    ''' CurrentGradientColor is the gradient object that slider edits act on; for loaded gradients
    ''' it is a deep clone, so those edits reach the database only through Apply.
    ''' </summary>
    Structure GradientChanges
        Dim IsNew As Boolean
        Dim HasBeenDeleted As Boolean

        Dim InitialName As String
        Dim NewName As String
        Dim InitialColorString As String
        Dim NewColorString As String

        Dim InitialCategory As String
        Dim NewCategory As String

        Dim InitialIndex As Integer
        Dim NewIndex As Integer

        Dim CurrentGradientColor As genGradientColor
    End Structure

    ''' <summary>
    ''' The lists only grow or have entries swapped or replaced, never shrink: entry i of
    ''' changes_in_gradients is row i of lstGradientColors and image i of imlGradients, and entry i
    ''' of changes_in_categories is item i of lstGradientCategories and of cmbCategory. Deleting
    ''' only toggles HasBeenDeleted.
    ''' </summary>
    Private changes_in_categories As List(Of CategoryChanges)
    Private changes_in_gradients As List(Of GradientChanges)

    ''' <summary>
    ''' Picture recolored with the selected gradient for picPreview; picPreview_Click replaces it.
    ''' </summary>
    Private preview_img As Image = Nothing

    ''' <summary>
    ''' Index into the selected gradient's generated data of the highlighted slider; -1 while an
    ''' imported gradient, which has no sliders, is shown.
    ''' </summary>
    Private selected_slider As Integer = -1
    Private selected_slider_x As Integer = 0
    Private slider_dragging As Boolean = False

    ''' <summary>
    ''' Pixel size of each slider picture box, passed with SLIDER_SHIFT to GetSliderImage.
    ''' </summary>
    Private Const SLIDER_WIDTH As Integer = 11
    Private Const SLIDER_HEIGHT As Integer = 19
    Private Const SLIDER_SHIFT As Integer = 5

    Private Sub frmGradientColors_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' btnCancel.Tag starts as "Close" so FormClosing, which calls ToString on it, has a value
        ' even before RefreshGUI first runs.
        preview_img = My.Resources.preview

        btnCancel.Tag = "Close"
        SetupGradients()
    End Sub

    Private Sub SetupGradients()
        '-----------------------------------------------------------
        ' Sets up the Gradient and Category tables in the GUI.
        '-----------------------------------------------------------
        Dim cur_cat As CategoryChanges
        Dim cur_grad As GradientChanges

        changes_in_categories = New List(Of CategoryChanges)
        changes_in_gradients = New List(Of GradientChanges)

        'Gradient Category Table settings'
        lstGradientCategories.Items.Clear()
        lstGradientCategories.BeginUpdate()

        Dim ncounter As Integer = 0
        For Each newcat As String In generatorDatabase.GetGradientsCategories()
            ' Loaded records start with equal initial and new values and an index equal to their
            ' position, so a fresh load reports no change. IsPersistent compares the name, so only
            ' "Other" is locked; it is the fallback category that Apply moves orphaned gradients
            ' into.
            cur_cat = New CategoryChanges With {
                .HasBeenDeleted = False,
                .IsNew = False,
                .InitialName = newcat,
                .NewName = newcat,
                .InitialIndex = ncounter,
                .NewIndex = ncounter,
                .IsPersistent = newcat = "Other"
            }
            changes_in_categories.Add(cur_cat)
            lstGradientCategories.Items.Add(newcat)

            ncounter += 1
        Next

        lstGradientCategories.EndUpdate()

        'Gradient list Table settings
        lstGradientColors.BeginUpdate()
        lstGradientColors.Items.Clear()
        imlGradients.Images.Clear()

        ncounter = 0
        For Each ngrad As genGradientColor In generatorDatabase.GetGradients()
            ' Each gradient gets a deep clone of the database object, so slider edits stay local
            ' to this dialog until Apply.
            cur_grad = New GradientChanges With {
                .HasBeenDeleted = False,
                .IsNew = False,
                .InitialName = ngrad.GetName(),
                .NewName = ngrad.GetName(),
                .InitialCategory = ngrad.GetCategory(),
                .NewCategory = ngrad.GetCategory(),
                .InitialColorString = ngrad.GetColorString(),
                .NewColorString = ngrad.GetColorString(),
                .InitialIndex = ncounter,
                .NewIndex = ncounter,
                .CurrentGradientColor = ngrad.CloneDeep()
            }
            changes_in_gradients.Add(cur_grad)

            ' The icon is added at index ncounter, the same index the row's ImageIndex uses below.
            imlGradients.Images.Add(ngrad.GetIcon16())

            Dim lvi As New ListViewItem(cur_grad.NewName)
            lvi.ImageIndex = ncounter
            lvi.SubItems.Add(cur_grad.NewCategory)

            lstGradientColors.Items.Add(lvi)

            ncounter += 1
        Next

        lstGradientColors.EndUpdate()

        ' Selecting the first category raises lstGradientCategories_SelectedIndexChanged, which
        ' fills the name box and sets the buttons; with no categories those controls are disabled
        ' here instead.
        If lstGradientCategories.Items.Count > 0 Then
            lstGradientCategories.SelectedIndex = 0
        Else
            txtCategoryName.Enabled = False

            btnEditCategoryName.Enabled = False
            btnCategoryUp.Enabled = False
            btnCategoryDown.Enabled = False
            btnRemoveCategory.Enabled = False
        End If

        ' Selecting row 0 raises lstGradientColors_SelectedIndexChanged, which loads that
        ' gradient's name, category, sliders and preview.
        If lstGradientColors.Items.Count > 0 Then
            lstGradientColors.Items(0).Selected = True
        Else
            cmbCategory.Items.Clear()
            cmbCategory.Enabled = False

            grpGradientProperties.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Tag is set to "Updating" around the text assignment so txtCategoryName_TextChanged ignores
    ''' this programmatic change. The rename button stays off until the text differs, the persistent
    ''' category cannot be renamed or removed, and the move buttons are off at the ends; e.g. with 3
    ''' categories, index 2 disables Down.
    ''' </summary>
    Private Sub lstGradientCategories_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstGradientCategories.SelectedIndexChanged
        If lstGradientCategories.SelectedIndex > -1 Then
            Dim index As Integer = lstGradientCategories.SelectedIndex
            txtCategoryName.Tag = "Updating"
            txtCategoryName.Text = changes_in_categories(index).NewName
            txtCategoryName.Tag = Nothing

            If changes_in_categories(index).HasBeenDeleted Then
                btnRemoveCategory.Text = "Restore category"
            Else
                btnRemoveCategory.Text = "Remove category"
            End If

            txtCategoryName.Enabled = Not changes_in_categories(index).IsPersistent
            btnRemoveCategory.Enabled = Not changes_in_categories(index).IsPersistent
            btnEditCategoryName.Enabled = False
            btnCategoryDown.Enabled = (index < lstGradientCategories.Items.Count - 1)
            btnCategoryUp.Enabled = (index > 0)
        End If
    End Sub

    Private Sub btnEditCategoryName_Click(sender As Object, e As EventArgs) Handles btnEditCategoryName.Click
        'Edits the current category's name
        Dim index As Integer = lstGradientCategories.SelectedIndex
        Dim cur As CategoryChanges = changes_in_categories(index)

        ' Gradients are moved while cur.NewName still holds the old name; doing it after the
        ' rename would leave them pointing at a category name that no longer exists, and
        ' UpdateGradientTable would fail to look it up.
        ChangeAllGradientCategoryNames(cur.NewName, txtCategoryName.Text)

        cur.NewName = txtCategoryName.Text

        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index, cur)

        If cur.HasBeenDeleted Then
            ' A deleted category keeps its "{Removed} " prefix in the list box after a rename.
            lstGradientCategories.Items(lstGradientCategories.SelectedIndex) = "{Removed} " + txtCategoryName.Text
        Else
            lstGradientCategories.Items(lstGradientCategories.SelectedIndex) = txtCategoryName.Text
        End If

        lstGradientCategories.SelectedIndex = index

        ' Every gradient row of this category shows the new name, so the whole table and the
        ' category combo box are rebuilt.
        UpdateGradientTable()
        UpdateGradientCategoryList()

        RefreshGUI()
    End Sub

    Private Sub ChangeAllGradientCategoryNames(oldname As String, newname As String)
        '----------------------------------------------------------
        ' Modifies all the gradients of the "oldname" category
        ' to the new category given by "newname".
        '----------------------------------------------------------
        For i As Integer = 0 To changes_in_gradients.Count - 1
            ' Gradients are matched on NewCategory, their current staged category, not the loaded
            ' one.
            If changes_in_gradients(i).NewCategory = oldname Then
                Dim cur As GradientChanges = changes_in_gradients(i)
                cur.NewCategory = newname
                ' RemoveAt then Insert at the same index writes the changed copy back without
                ' shifting the loop's indices.
                changes_in_gradients.RemoveAt(i)
                changes_in_gradients.Insert(i, cur)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds row gradient_index from its record. categ_index must be the position of the
    ''' gradient's NewCategory in changes_in_categories; a removed category shows as "{Rm} name" and
    ''' a removed gradient as "{Removed} name". The row is replaced at the same index with
    ''' ImageIndex equal to that index, which keeps icon and row aligned.
    ''' </summary>
    Private Sub UpdateGradientTableRow(ByVal gradient_index As Integer, ByVal categ_index As Integer)
        Dim gname As String = changes_in_gradients(gradient_index).NewName
        Dim lvi As ListViewItem

        If changes_in_gradients(gradient_index).HasBeenDeleted Then
            gname = "{Removed} " + gname
        End If

        lvi = New ListViewItem(gname)
        If changes_in_categories(categ_index).HasBeenDeleted Then
            lvi.SubItems.Add("{Rm} " + changes_in_gradients(gradient_index).NewCategory)
        Else
            lvi.SubItems.Add(changes_in_gradients(gradient_index).NewCategory)
        End If

        lvi.ImageIndex = gradient_index

        lstGradientColors.Items.RemoveAt(gradient_index)
        lstGradientColors.Items.Insert(gradient_index, lvi)
    End Sub

    ''' <summary>
    ''' Maps each category's NewName to its position, then redraws all rows (update_index = -1) or
    ''' only one. This needs unique category names and every gradient's NewCategory to name a
    ''' category: Dictionary.Add throws on a duplicate key and the lookup throws on a missing one.
    ''' </summary>
    Private Sub UpdateGradientTable(Optional ByVal update_index As Integer = -1)
        Dim dict_cat As New Dictionary(Of String, Integer)
        For i As Integer = 0 To changes_in_categories.Count - 1
            dict_cat.Add(changes_in_categories(i).NewName, i)
        Next

        If update_index = -1 Then
            Dim sel_index As Integer = -1
            If lstGradientColors.SelectedIndices.Count > 0 Then sel_index = lstGradientColors.SelectedIndices(0)

            'Full list change'
            For i As Integer = 0 To changes_in_gradients.Count - 1
                UpdateGradientTableRow(i, dict_cat(changes_in_gradients(i).NewCategory))
            Next

            ' Replacing a row leaves it unselected, so the selection is restored with
            ' lstGradientColors.Tag set, which makes lstGradientColors_SelectedIndexChanged skip
            ' reloading the properties panel.
            If sel_index > -1 Then
                lstGradientColors.Tag = "Updating"
                lstGradientColors.Items(sel_index).Selected = True
                lstGradientColors.Items(sel_index).EnsureVisible()
                lstGradientColors.Tag = Nothing
            End If
        Else
            'Update only one row'
            UpdateGradientTableRow(update_index, dict_cat(changes_in_gradients(update_index).NewCategory))

            ' The updated row always ends up selected. The gradient swap handlers rely on this:
            ' moving row 3 up redraws row 3 and then row 2, so the moved gradient at row 2 is the
            ' one selected last.
            lstGradientColors.Tag = "Updating"
            lstGradientColors.Items(update_index).Selected = True
            lstGradientColors.Items(update_index).EnsureVisible()
            lstGradientColors.Tag = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fills cmbCategory with every category in list order, removed ones with a "{Removed} "
    ''' prefix, so item i matches changes_in_categories(i), then selects the category of the
    ''' selected gradient. The Tag guard keeps cmbCategory_SelectedIndexChanged from treating this
    ''' programmatic selection as a user choice.
    ''' </summary>
    Private Sub UpdateGradientCategoryList()
        Dim currentcategory As String = ""
        If lstGradientColors.SelectedIndices.Count > 0 Then currentcategory = changes_in_gradients(lstGradientColors.SelectedIndices(0)).NewCategory

        cmbCategory.Tag = "Updating"
        cmbCategory.BeginUpdate()
        cmbCategory.Items.Clear()
        Dim catindex As Integer = -1
        Dim removedindex As Integer = -1
        For i As Integer = 0 To changes_in_categories.Count - 1
            If changes_in_categories(i).NewName = currentcategory Then catindex = i
            If changes_in_categories(i).HasBeenDeleted Then
                cmbCategory.Items.Add("{Removed} " + changes_in_categories(i).NewName)
            Else
                cmbCategory.Items.Add(changes_in_categories(i).NewName)
            End If
            If changes_in_categories(i).NewName = currentcategory Then If Not changes_in_categories(i).HasBeenDeleted Then catindex = i
        Next

        If catindex > -1 Then
            cmbCategory.SelectedIndex = catindex
        ElseIf removedindex > -1 Then
            cmbCategory.SelectedIndex = removedindex
        Else
            cmbCategory.SelectedIndex = -1
        End If

        cmbCategory.EndUpdate()
        cmbCategory.Tag = Nothing
    End Sub

    Private Sub txtCategoryName_TextChanged(sender As Object, e As EventArgs) Handles txtCategoryName.TextChanged
        If lstGradientCategories.SelectedIndex > -1 And txtCategoryName.Tag Is Nothing Then
            Dim index As Integer = lstGradientCategories.SelectedIndex

            ' Trim only rejects blank text; the name itself is compared and later stored
            ' untrimmed.
            If txtCategoryName.Text <> changes_in_categories(index).NewName And Trim(txtCategoryName.Text) <> "" Then
                Dim has_same_name As Boolean = False

                For i As Integer = 0 To changes_in_categories.Count - 1
                    ' Removed categories are compared too, so their names stay reserved; a clash
                    ' turns the text red and keeps the rename button off.
                    If i <> index And txtCategoryName.Text = changes_in_categories(i).NewName Then
                        has_same_name = True
                    End If
                Next

                If has_same_name Then
                    txtCategoryName.ForeColor = Color.Red
                    btnEditCategoryName.Enabled = False
                Else
                    txtCategoryName.ForeColor = SystemColors.ControlText
                    btnEditCategoryName.Enabled = True
                End If
            Else
                txtCategoryName.ForeColor = SystemColors.ControlText
                btnEditCategoryName.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Toggles the flag instead of removing the record, so a second click restores the category.
    ''' Its gradients keep their category name; the table marks it "{Rm} ", and Apply moves them to
    ''' "Other" because a removed category is not saved.
    ''' </summary>
    Private Sub btnRemoveCategory_Click(sender As Object, e As EventArgs) Handles btnRemoveCategory.Click
        Dim index As Integer = lstGradientCategories.SelectedIndex
        Dim cur As CategoryChanges = changes_in_categories(index)
        cur.HasBeenDeleted = Not cur.HasBeenDeleted

        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index, cur)

        If cur.HasBeenDeleted Then
            lstGradientCategories.Items(lstGradientCategories.SelectedIndex) = "{Removed} " + cur.NewName
        Else
            lstGradientCategories.Items(lstGradientCategories.SelectedIndex) = cur.NewName
        End If

        lstGradientCategories.SelectedIndex = index

        UpdateGradientCategoryList()
        UpdateGradientTable()

        RefreshGUI()
    End Sub

    ''' <summary>
    ''' Picks the first free "New category N" from N = 1, checked against all current names
    ''' including removed ones; e.g. with "New category 1" and "New category 2" taken, the result is
    ''' "New category 3".
    ''' </summary>
    Private Sub btnNewCategory_Click(sender As Object, e As EventArgs) Handles btnNewCategory.Click
        Dim dict_new_categ As New List(Of String)
        For Each c As CategoryChanges In changes_in_categories
            dict_new_categ.Add(c.NewName)
        Next

        Dim cur_n As Integer = 1
        Dim cur_name As String = "New category " + cur_n.ToString
        Do While dict_new_categ.Contains(cur_name)
            cur_n += 1
            cur_name = "New category " + cur_n.ToString
        Loop

        ' The record is appended, so both indexes equal the list count before the add, keeping
        ' records and list items aligned.
        Dim cur As New CategoryChanges With {
            .HasBeenDeleted = False,
            .InitialIndex = lstGradientCategories.Items.Count,
            .InitialName = cur_name,
            .IsNew = True,
            .IsPersistent = False,
            .NewIndex = lstGradientCategories.Items.Count,
            .NewName = cur_name
        }

        lstGradientCategories.Items.Add(cur.NewName)
        changes_in_categories.Add(cur)

        lstGradientCategories.SelectedIndex = cur.NewIndex
        UpdateGradientCategoryList()

        RefreshGUI()

        ' Focus moves to the name box so the placeholder name can be replaced at once.
        txtCategoryName.Select()
    End Sub

    ''' <summary>
    ''' Swaps the selected category with the one above, in the records and in the list box. NewIndex
    ''' is set on both records so RefreshGUI sees the move; moving it back down restores NewIndex to
    ''' InitialIndex and the change disappears.
    ''' </summary>
    Private Sub btnCategoryUp_Click(sender As Object, e As EventArgs) Handles btnCategoryUp.Click
        'Moves a category up on the list'
        Dim index As Integer = lstGradientCategories.SelectedIndex
        Dim cur As CategoryChanges = changes_in_categories(index)
        Dim cur_up As CategoryChanges = changes_in_categories(index - 1)
        cur.NewIndex = index - 1
        cur_up.NewIndex = index

        ' First pass puts cur at index - 1, pushing the upper record to index; the second pass
        ' replaces that with cur_up so its new NewIndex is stored. E.g. [A,B,C] with index 2
        ' becomes [A,C,B].
        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index - 1, cur)

        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index, cur_up)

        ' Only the moved item is removed and reinserted; the neighbor shifts by itself.
        lstGradientCategories.Items.RemoveAt(index)
        If cur.HasBeenDeleted Then
            lstGradientCategories.Items.Insert(index - 1, "{Removed} " + cur.NewName)
        Else
            lstGradientCategories.Items.Insert(index - 1, cur.NewName)
        End If

        lstGradientCategories.SelectedIndex = index - 1

        ' cmbCategory follows category order, so it is refilled after a move.
        UpdateGradientCategoryList()

        RefreshGUI()
    End Sub

    ''' <summary>
    ''' Mirror of btnCategoryUp_Click; e.g. [A,B,C] with index 0 becomes [B,A,C].
    ''' </summary>
    Private Sub btnCategoryDown_Click(sender As Object, e As EventArgs) Handles btnCategoryDown.Click
        'Moves a category down on the list'
        Dim index As Integer = lstGradientCategories.SelectedIndex
        Dim cur As CategoryChanges = changes_in_categories(index)
        Dim cur_down As CategoryChanges = changes_in_categories(index + 1)
        cur.NewIndex = index + 1
        cur_down.NewIndex = index

        ' First pass puts cur at index + 1; the second replaces the record now at index with
        ' cur_down carrying its new NewIndex.
        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index + 1, cur)

        changes_in_categories.RemoveAt(index)
        changes_in_categories.Insert(index, cur_down)

        lstGradientCategories.Items.RemoveAt(index)
        If cur.HasBeenDeleted Then
            lstGradientCategories.Items.Insert(index + 1, "{Removed} " + cur.NewName)
        Else
            lstGradientCategories.Items.Insert(index + 1, cur.NewName)
        End If

        lstGradientCategories.SelectedIndex = index + 1

        UpdateGradientCategoryList()

        RefreshGUI()
    End Sub

    Private Sub RefreshGUI()
        '-------------------------------------------------------
        ' Refreshes the GUI depending on the changes that have
        ' been made in the categories and the gradients.
        '-------------------------------------------------------
        'Check if the category has been modified'
        '----------------------------------------'
        Dim has_changes As Boolean = False

        If lstGradientColors.SelectedIndices.Count > 0 Then
            grpGradientProperties.Enabled = True
            cmbCategory.Enabled = True
        Else
            grpGradientProperties.Enabled = False
            cmbCategory.Enabled = False
        End If

        ' A record counts as a change when it is new and kept, or loaded and deleted. A record
        ' both new and deleted falls through to the index and name comparison, as does every
        ' untouched one.
        For Each cur As CategoryChanges In changes_in_categories
            If cur.IsNew And Not cur.HasBeenDeleted Then
                has_changes = True
            ElseIf cur.HasBeenDeleted And Not cur.IsNew Then
                has_changes = True
            Else
                If cur.InitialIndex <> cur.NewIndex Then has_changes = True
                If cur.InitialName <> cur.NewName Then has_changes = True
            End If
        Next

        'Check if the gradients have been modified'
        'Gradient colors list changes'
        '----------------------------'
        For Each cur As GradientChanges In changes_in_gradients
            ' Same rule for gradients, adding category and color string comparisons.
            If cur.IsNew And Not cur.HasBeenDeleted Then
                has_changes = True
            ElseIf cur.HasBeenDeleted And Not cur.IsNew Then
                has_changes = True
            Else
                If cur.InitialIndex <> cur.NewIndex Then has_changes = True
                If cur.InitialName <> cur.NewName Then has_changes = True
                If cur.InitialCategory <> cur.NewCategory Then has_changes = True
                If cur.InitialColorString <> cur.NewColorString Then has_changes = True
            End If
        Next

        ' The cancel button's Tag tells FormClosing whether to ask before discarding.
        If has_changes Then
            btnApply.Visible = True

            btnCancel.Text = "Discard changes"
            btnCancel.Tag = "Discard"
        Else
            btnApply.Visible = False

            btnCancel.Text = "Close"
            btnCancel.Tag = "Close"
        End If

        Me.Select()
    End Sub

    ''' <summary>
    ''' Skipped while lstGradientColors.Tag is set, i.e. during the reselection done by
    ''' UpdateGradientTable. Otherwise it refills the category combo, the name box (Tag-guarded),
    ''' the remove caption and move bounds, then UpdateGradientProperties redraws sliders and
    ''' preview.
    ''' </summary>
    Private Sub lstGradientColors_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstGradientColors.SelectedIndexChanged
        If lstGradientColors.SelectedIndices.Count > 0 And lstGradientColors.Tag Is Nothing Then
            Dim index As Integer = lstGradientColors.SelectedIndices(0)

            UpdateGradientCategoryList()

            txtGradientName.Tag = "Updating"
            txtGradientName.Text = changes_in_gradients(index).NewName
            txtGradientName.Tag = Nothing

            If changes_in_gradients(index).HasBeenDeleted Then
                btnRemoveGradient.Text = "Restore gradient"
            Else
                btnRemoveGradient.Text = "Remove gradient"
            End If

            txtGradientName.Enabled = True
            btnRemoveGradient.Enabled = True
            btnDuplicateGradient.Enabled = True
            btnEditGradientName.Enabled = False

            btnGradientDown.Enabled = (index < lstGradientColors.Items.Count - 1)
            btnGradientUp.Enabled = (index > 0)

            UpdateGradientProperties()
        End If
    End Sub

    ''' <summary>
    ''' Assigns the chosen category to the selected gradient. Items of removed categories carry a
    ''' "{Removed} " prefix, which is stripped to get the category name.
    ''' </summary>
    Private Sub cmbCategory_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbCategory.SelectedIndexChanged
        If cmbCategory.SelectedIndex > -1 And cmbCategory.Tag Is Nothing Then
            If lstGradientColors.SelectedIndices.Count > 0 Then
                Dim index As Integer = lstGradientColors.SelectedIndices(0)
                Dim cur As GradientChanges = changes_in_gradients(index)
                Dim catv As String = cmbCategory.SelectedItem.ToString
                catv = Replace(catv, "{Removed} ", "")
                cur.NewCategory = catv

                changes_in_gradients.RemoveAt(index)
                changes_in_gradients.Insert(index, cur)

                UpdateGradientTable(index)
                RefreshGUI()

                ' Duplicates are checked per category, so moving a gradient can raise or clear the
                ' warning.
                UpdateColorWarnings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same rule as txtCategoryName_TextChanged, compared against every gradient name, including
    ''' removed ones.
    ''' </summary>
    Private Sub txtGradientName_TextChanged(sender As Object, e As EventArgs) Handles txtGradientName.TextChanged
        If lstGradientColors.SelectedIndices.Count > 0 And txtGradientName.Tag Is Nothing Then
            Dim index As Integer = lstGradientColors.SelectedIndices(0)

            If txtGradientName.Text <> changes_in_gradients(index).NewName And Trim(txtGradientName.Text) <> "" Then
                Dim has_same_name As Boolean = False

                For i As Integer = 0 To changes_in_gradients.Count - 1
                    If i <> index And txtGradientName.Text = changes_in_gradients(i).NewName Then
                        has_same_name = True
                    End If
                Next

                If has_same_name Then
                    txtGradientName.ForeColor = Color.Red
                    btnEditGradientName.Enabled = False
                Else
                    txtGradientName.ForeColor = SystemColors.ControlText
                    btnEditGradientName.Enabled = True
                End If
            Else
                txtGradientName.ForeColor = SystemColors.ControlText
                btnEditGradientName.Enabled = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the name txtGradientName_TextChanged has already checked; the button is enabled only
    ''' then.
    ''' </summary>
    Private Sub btnEditGradientName_Click(sender As Object, e As EventArgs) Handles btnEditGradientName.Click
        If lstGradientColors.SelectedIndices.Count > 0 Then
            'Edits the current gradient's name
            Dim index As Integer = lstGradientColors.SelectedIndices(0)
            Dim cur As GradientChanges = changes_in_gradients(index)

            cur.NewName = txtGradientName.Text

            changes_in_gradients.RemoveAt(index)
            changes_in_gradients.Insert(index, cur)

            UpdateGradientTable(index)
            RefreshGUI()
        End If
    End Sub

    Private Sub btnRemoveGradient_Click(sender As Object, e As EventArgs) Handles btnRemoveGradient.Click
        If lstGradientColors.SelectedIndices.Count > 0 Then
            'Toggles the removed gradient state'
            Dim index As Integer = lstGradientColors.SelectedIndices(0)
            ' The caption is set from the state before the toggle, so it names what the next click
            ' will do.
            If changes_in_gradients(index).HasBeenDeleted Then
                btnRemoveGradient.Text = "Remove gradient"
            Else
                btnRemoveGradient.Text = "Restore gradient"
            End If

            Dim cur As GradientChanges = changes_in_gradients(index)
            cur.HasBeenDeleted = Not cur.HasBeenDeleted

            changes_in_gradients.RemoveAt(index)
            changes_in_gradients.Insert(index, cur)

            UpdateGradientTable(index)
            RefreshGUI()

            UpdateColorWarnings()
        End If
    End Sub

    ''' <summary>
    ''' Creates a gradient from one picked color, appended at the end in category "Other".
    ''' </summary>
    Private Sub btnNewGradient_Click(sender As Object, e As EventArgs) Handles btnNewGradient.Click
        Dim cdialog As New ColorDialog

        ' custom_colors is read before and written back after the dialog, as in
        ' GradientSliderDoubleClick, so custom swatches carry over between dialogs.
        cdialog.CustomColors = custom_colors
        cdialog.AllowFullOpen = True
        cdialog.Color = Color.Black
        cdialog.FullOpen = True
        cdialog.ShowHelp = False

        If cdialog.ShowDialog = DialogResult.OK Then
            custom_colors = cdialog.CustomColors

            ' CreateNewGradient supplies a unique "New color N" name, category "Other" and empty
            ' color strings; both strings are filled from the object built next.
            Dim cur As GradientChanges = CreateNewGradient()

            'Creates the new gradient object'
            Dim newgcolor As New genGradientColor("Other", cur.NewName, cdialog.Color)

            Dim new_string As String = newgcolor.GetColorString()
            cur.InitialColorString = new_string
            cur.NewColorString = new_string
            cur.CurrentGradientColor = newgcolor.CloneDeep()

            ' Record, icon and row are appended together, so all three share index y, the row
            ' count before the add.
            changes_in_gradients.Add(cur)

            imlGradients.Images.Add(newgcolor.GetIcon16())

            Dim y As Integer = lstGradientColors.Items.Count
            Dim lvi As New ListViewItem(cur.NewName)
            lvi.ImageIndex = y
            lvi.SubItems.Add(cur.NewCategory)

            lstGradientColors.Items.Add(lvi)
            lstGradientColors.Items(y).Selected = True
            lstGradientColors.Items(y).EnsureVisible()

            RefreshGUI()
            UpdateColorWarnings()

            txtGradientName.Select()
        End If
    End Sub

    ''' <summary>
    ''' The copy is appended at the end of the list, not beside its source.
    ''' </summary>
    Private Sub btnDuplicateGradient_Click(sender As Object, e As EventArgs) Handles btnDuplicateGradient.Click
        If lstGradientColors.SelectedIndices.Count > 0 And lstGradientColors.Tag Is Nothing Then
            Dim position As Integer = lstGradientColors.SelectedIndices(0)
            Dim cur As GradientChanges = DuplicateGradient(changes_in_gradients(position))

            changes_in_gradients.Add(cur)

            imlGradients.Images.Add(cur.CurrentGradientColor.GetIcon16())

            Dim y As Integer = lstGradientColors.Items.Count
            Dim lvi As New ListViewItem(cur.NewName)
            lvi.ImageIndex = y
            lvi.SubItems.Add(cur.NewCategory)

            lstGradientColors.Items.Add(lvi)
            lstGradientColors.Items(y).Selected = True
            lstGradientColors.Items(y).EnsureVisible()

            RefreshGUI()
            UpdateColorWarnings()

            txtGradientName.Select()
        End If
    End Sub

    Private Function CreateNewGradient() As GradientChanges
        '-------------------------------------------
        ' Creates a new GradientChanges structure.
        '-------------------------------------------
        Dim cur As New GradientChanges

        cur.IsNew = True
        cur.HasBeenDeleted = False

        ' Names are checked against every record, deleted ones included; e.g. with "New color 1"
        ' taken, the result is "New color 2".
        Dim dict_new_grad As New List(Of String)
        For Each c As GradientChanges In changes_in_gradients
            dict_new_grad.Add(c.NewName)
        Next

        Dim cur_n As Integer = 1
        Dim cur_name As String = "New color " + cur_n.ToString
        Do While dict_new_grad.Contains(cur_name)
            cur_n += 1
            cur_name = "New color " + cur_n.ToString
        Loop

        cur.InitialName = cur_name
        cur.InitialCategory = "Other"

        cur.NewName = cur.InitialName
        cur.NewCategory = cur.InitialCategory

        cur.InitialColorString = ""
        cur.NewColorString = ""

        ' Left Nothing; callers must set CurrentGradientColor before the record is drawn, because
        ' the table, property and swap code all call methods on it.
        cur.CurrentGradientColor = Nothing

        Return cur
    End Function

    ''' <summary>
    ''' Unlike the other overload, keeps the gradient's own name and category and stores the passed
    ''' object itself rather than a clone.
    ''' </summary>
    Private Function CreateNewGradient(gradient As genGradientColor) As GradientChanges
        '-------------------------------------------
        ' Creates a new GradientChanges structure
        ' from a gradient.
        '-------------------------------------------
        Dim cur As New GradientChanges

        cur.IsNew = True
        cur.HasBeenDeleted = False

        cur.InitialName = gradient.GetName()
        cur.InitialCategory = gradient.GetCategory()

        cur.NewName = cur.InitialName
        cur.NewCategory = cur.InitialCategory

        cur.InitialColorString = gradient.GetColorString()
        cur.NewColorString = cur.InitialColorString

        cur.CurrentGradientColor = gradient

        Return cur
    End Function

    Private Function DuplicateGradient(cur_change As GradientChanges) As GradientChanges
        '-------------------------------------------
        ' Duplicates a Gradient Changes object.
        '-------------------------------------------
        Dim new_cur As GradientChanges

        new_cur.IsNew = True
        new_cur.HasBeenDeleted = False

        Dim dict_new_grad As New List(Of String)
        For Each c As GradientChanges In changes_in_gradients
            dict_new_grad.Add(c.NewName)
        Next

        Dim cur_n As Integer = 1
        ' The name is the source name plus " (Copy N)"; duplicating "Sky" while "Sky (Copy 1)"
        ' exists gives "Sky (Copy 2)", and duplicating "Sky (Copy 1)" gives "Sky (Copy 1) (Copy
        ' 1)".
        Dim cur_name As String = cur_change.NewName + " (Copy " + cur_n.ToString + ")"
        Do While dict_new_grad.Contains(cur_name)
            cur_n += 1
            cur_name = cur_change.NewName + " (Copy " + cur_n.ToString + ")"
        Loop

        new_cur.InitialName = cur_name
        new_cur.NewName = cur_name

        new_cur.InitialCategory = cur_change.NewCategory
        new_cur.NewCategory = cur_change.NewCategory

        ' Category and color string equal the source's, so UpdateColorWarnings reports the pair as
        ' identical until one of them changes.
        new_cur.InitialColorString = cur_change.NewColorString
        new_cur.NewColorString = cur_change.NewColorString

        ' Deep clone, so slider edits on the copy leave the source gradient alone.
        new_cur.CurrentGradientColor = cur_change.CurrentGradientColor.CloneDeep

        Return new_cur
    End Function

    ''' <summary>
    ''' Checks the picture, then adds one new gradient per gradient the database reads from the
    ''' file, each with a fresh "New color N" name in category "Other". A valid picture is 256
    ''' pixels wide with a height that is a multiple of 4: 256x12 passes, 256x10 does not.
    ''' </summary>
    Private Sub ImportGradientPNG(path As String)
        Dim good_format As Boolean = False
        Try
            ' Any exception while loading or measuring the picture is reported as not a picture
            ' and leaves good_format False, so nothing is imported.
            Dim newimg As Image = LoadImage(path)

            'We have to check if the gradient file has the proper dimensions'
            If (newimg.Height Mod 4 = 0) And (newimg.Width = 256) Then
                good_format = True
            Else
                MessageBox.Show("Please import a gradient file picture. It should be a 256 pixels wide picture, with 4-pixels high gradients.",
                                "Wrong picture format", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            newimg.Dispose()
        Catch ex As Exception
            MessageBox.Show("The selected file is not a picture file.",
                            "Wrong file format", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

        If good_format Then
            ' Collects the current color strings, deleted gradients included, to flag file
            ' gradients already present.
            Dim import_dict As New List(Of String)
            For Each c As GradientChanges In changes_in_gradients
                import_dict.Add(c.NewColorString)
            Next

            ' already_imported_gradients holds one flag per file gradient in file order; counter
            ' counts the flagged ones.
            Dim already_imported_gradients As New List(Of Boolean)
            Dim counter As Integer = 0
            Dim newgradients As List(Of genGradientColor) = generatorDatabase.ImportGradientFile(path)
            For Each g As genGradientColor In newgradients
                If import_dict.Contains(g.GetColorString()) Then
                    already_imported_gradients.Add(True)
                    counter += 1
                Else
                    already_imported_gradients.Add(False)
                End If
            Next

            ' Asks only when some file gradients are already present; the three branches differ
            ' only in wording. Answering No skips just the flagged gradients, not the whole file.
            Dim import_same_gradients As Boolean = True
            If counter = newgradients.Count Then
                If MessageBox.Show("All the gradients in this gradient file are already imported. Do you still want to import them? Keep in mind one category cannot have two identical gradients.",
                                    "Importing a gradient file", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    import_same_gradients = False
                End If
            ElseIf counter > 1 Then
                If MessageBox.Show(counter.ToString + " gradients in this gradient file are already imported. Do you still want to import them? Keep in mind one category cannot have two identical gradients.",
                                    "Importing a gradient file", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    import_same_gradients = False
                End If
            ElseIf counter = 1 Then
                If MessageBox.Show("One gradient in this gradient file is already imported. Do you still want to import it? Keep in mind one category cannot have two identical gradients.",
                                    "Importing a gradient file", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    import_same_gradients = False
                End If
            End If

            'Creates the new gradients'
            Dim newgrad_counter As Integer = -1
            For Each newg As genGradientColor In newgradients
                newgrad_counter += 1
                ' newgrad_counter walks the flags in the same order as newgradients.
                If import_same_gradients Or (Not already_imported_gradients(newgrad_counter)) Then
                    Dim new_colstr As String = newg.GetColorString()

                    ' Setting the file gradient's category to "Other" before CloneDeep makes the
                    ' stored object agree with the record's category.
                    Dim cur As GradientChanges = CreateNewGradient()

                    newg.SetCategory("Other")

                    cur.InitialColorString = new_colstr
                    cur.NewColorString = new_colstr
                    cur.CurrentGradientColor = newg.CloneDeep()

                    changes_in_gradients.Add(cur)

                    imlGradients.Images.Add(newg.GetIcon16())

                    Dim y As Integer = lstGradientColors.Items.Count
                    Dim lvi As New ListViewItem(cur.NewName)
                    lvi.ImageIndex = y
                    lvi.SubItems.Add(cur.NewCategory)

                    lstGradientColors.Items.Add(lvi)
                End If
            Next

            'Selects the last item of the gradient list'
            Dim selected_index As Integer = lstGradientColors.Items.Count - 1
            lstGradientColors.Items(selected_index).Selected = True
            lstGradientColors.Items(selected_index).EnsureVisible()
        End If

        RefreshGUI()
        UpdateColorWarnings()
    End Sub

    ''' <summary>
    ''' Imports a gradient file that carries its own categories. Every category named in the file
    ''' but not among the current names is added as a new category, then each file gradient is added
    ''' unless NewGradientExists finds a record with the same category and color string.
    ''' </summary>
    Private Sub ImportGradientRXGG2(path As String)
        Dim gradients As New List(Of genGradientColor)
        Dim good_format As Boolean = False
        'Checks the extension'
        If generatorDatabase.IsRXGG(path) Then
            Try
                gradients = generatorDatabase.ImportRXGG(path)
                good_format = True
            Catch ex As Exception
                MessageBox.Show("The selected file is not a proper RXGG2 file.",
                                "Wrong file format", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        Else
            MessageBox.Show("The selected file is not a proper RXGG2 file.",
                            "Wrong file format", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If

        If good_format Then
            'Retrieves the new categories'
            Dim new_categories As New List(Of String)
            For Each cg As genGradientColor In gradients
                If Not new_categories.Contains(cg.GetCategory) Then new_categories.Add(cg.GetCategory)
            Next

            'Dynamically adds categories
            For Each c As String In new_categories
                Dim already_exists As Boolean = False
                For Each n As CategoryChanges In changes_in_categories
                    If n.NewName = c Then
                        already_exists = True
                    End If
                Next

                If Not already_exists Then
                    Dim cur As CategoryChanges

                    cur.HasBeenDeleted = False
                    cur.InitialIndex = lstGradientCategories.Items.Count
                    cur.InitialName = c
                    cur.IsNew = True
                    cur.IsPersistent = False
                    cur.NewIndex = lstGradientCategories.Items.Count
                    cur.NewName = c

                    lstGradientCategories.Items.Add(cur.NewName)
                    changes_in_categories.Add(cur)

                    lstGradientCategories.SelectedIndex = cur.NewIndex
                End If
            Next

            'Creates the new gradients'
            For Each cg As genGradientColor In gradients
                ' Each added record is seen by the next check, so gradients repeated inside the
                ' file are added once.
                If Not NewGradientExists(cg) Then
                    Dim cur As GradientChanges = CreateNewGradient(cg)

                    changes_in_gradients.Add(cur)
                    imlGradients.Images.Add(cg.GetIcon16())

                    Dim y As Integer = lstGradientColors.Items.Count

                    Dim lvi As New ListViewItem(cur.NewName)
                    lvi.ImageIndex = y
                    lvi.SubItems.Add(cur.NewCategory)

                    lstGradientColors.Items.Add(lvi)
                End If
            Next

            'Selects the last item of the gradient list'
            Dim selected_index As Integer = lstGradientColors.Items.Count - 1
            lstGradientColors.Items(selected_index).Selected = True
            lstGradientColors.Items(selected_index).EnsureVisible()

            ' cmbCategory is refilled because categories may have been added.
            UpdateGradientCategoryList()
            RefreshGUI()
            UpdateColorWarnings()
        End If
    End Sub

    ''' <summary>
    ''' True when any record, deleted or not, has the same NewCategory and NewColorString; this is
    ''' the same pair UpdateColorWarnings treats as a clash, though that check ignores deleted
    ''' records.
    ''' </summary>
    Private Function NewGradientExists(gradient As genGradientColor) As Boolean
        Dim exists As Boolean = False
        Dim newcategory As String = gradient.GetCategory
        Dim newcolorstring As String = gradient.GetColorString

        For Each g As GradientChanges In changes_in_gradients
            If g.NewCategory = newcategory And g.NewColorString = newcolorstring Then exists = True
        Next

        Return exists
    End Function

    ''' <summary>
    ''' Dispatches on the extension of the chosen file to the PNG or RXGG2 importer.
    ''' </summary>
    Private Sub btnImportGradients_Click(sender As Object, e As EventArgs) Handles btnImportGradients.Click
        Dim fdialog As New OpenFileDialog

        fdialog.CheckFileExists = True
        fdialog.CheckPathExists = True
        fdialog.Filter = "Gradient files (*.png, *.rxgg2)|*.png;*.rxgg2|Gradients PNG files (*.png)|*.png|RPG Maker Extended Generator Gradient file (*.rxgg2)|*.rxgg2"
        fdialog.Multiselect = False
        fdialog.ReadOnlyChecked = False
        fdialog.ShowHelp = False
        fdialog.ShowReadOnly = False
        fdialog.Title = "Select a gradient file"

        If fdialog.ShowDialog() = DialogResult.OK Then
            Dim extension As String = Path.GetExtension(fdialog.FileName)

            Select Case extension
                Case ".png"
                    ImportGradientPNG(fdialog.FileName)

                Case ".rxgg2"
                    ImportGradientRXGG2(fdialog.FileName)

                Case Else
                    MessageBox.Show("Please import a gradient file. It should be a PNG file or an RXGG2 file.",
                                    "Wrong gradient file format", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Swaps the selected gradient with the one above, in the records and in imlGradients, then
    ''' redraws both rows. Rows use ImageIndex equal to their position, so the two icons are
    ''' reassigned instead of moved. Up turns off when the gradient lands at row 0.
    ''' </summary>
    Private Sub btnGradientUp_Click(sender As Object, e As EventArgs) Handles btnGradientUp.Click
        If lstGradientColors.SelectedIndices.Count > 0 Then
            Dim index As Integer = lstGradientColors.SelectedIndices(0)
            Dim cur As GradientChanges = changes_in_gradients(index)
            Dim cur_prev As GradientChanges = changes_in_gradients(index - 1)
            cur.NewIndex = index - 1
            cur_prev.NewIndex = index

            ' Same two-step swap as the category buttons; e.g. [A,B,C] with index 1 becomes
            ' [B,A,C].
            changes_in_gradients.RemoveAt(index)
            changes_in_gradients.Insert(index - 1, cur)
            changes_in_gradients.RemoveAt(index)
            changes_in_gradients.Insert(index, cur_prev)
            imlGradients.Images(index - 1) = cur.CurrentGradientColor.GetIcon16()
            imlGradients.Images(index) = cur_prev.CurrentGradientColor.GetIcon16()

            btnGradientUp.Enabled = ((index - 1) > 0)
            btnGradientDown.Enabled = True

            ' index is redrawn first so the second call selects index - 1, where the moved
            ' gradient now is.
            UpdateGradientTable(index)
            UpdateGradientTable(index - 1)

            RefreshGUI()

            lstGradientColors.Select()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of btnGradientUp_Click.
    ''' </summary>
    Private Sub btnGradientDown_Click(sender As Object, e As EventArgs) Handles btnGradientDown.Click
        If lstGradientColors.SelectedIndices.Count > 0 Then
            Dim index As Integer = lstGradientColors.SelectedIndices(0)
            Dim cur As GradientChanges = changes_in_gradients(index)
            Dim cur_next As GradientChanges = changes_in_gradients(index + 1)
            cur.NewIndex = index + 1
            cur_next.NewIndex = index

            changes_in_gradients.RemoveAt(index)
            changes_in_gradients.Insert(index + 1, cur)
            changes_in_gradients.RemoveAt(index)
            changes_in_gradients.Insert(index, cur_next)
            imlGradients.Images(index + 1) = cur.CurrentGradientColor.GetIcon16()
            imlGradients.Images(index) = cur_next.CurrentGradientColor.GetIcon16()

            btnGradientUp.Enabled = True
            ' Down stays on while the new position is before the last row; with 4 rows, moving
            ' from 1 to 2 keeps it on and from 2 to 3 turns it off.
            btnGradientDown.Enabled = (index + 1 < lstGradientColors.Items.Count - 1)

            UpdateGradientTable(index)
            ' Redrawn last so the moved gradient, now at index + 1, ends up selected.
            UpdateGradientTable(index + 1)

            RefreshGUI()

            lstGradientColors.Select()
        End If
    End Sub

    Private Sub UpdateGradientProperties()
        '------------------------------------------------------
        ' Updates the gradient properties display.
        '------------------------------------------------------
        If lstGradientColors.SelectedIndices.Count > 0 Then
            Dim index As Integer = lstGradientColors.SelectedIndices(0)

            ' Imported gradients have no slider data to edit, so their sliders and slider controls
            ' are hidden and selected_slider is reset to -1.
            If changes_in_gradients(index).CurrentGradientColor.GetGradientType() = genGradientColor.GRADIENT_TYPE.Imported Then
                lblGradientProperties.Text = "This gradient has been imported from a gradient file. You cannot edit the colors of imported gradients."

                pnlSliders.Controls.Clear()
                selected_slider = -1
                txtSliderLocation.Visible = False
                btnSliderLocationEdit.Visible = False
                lblSliderLocation.Visible = False
                btnAddSubdivisions.Visible = False
            ElseIf changes_in_gradients(index).CurrentGradientColor.GetGradientType() = genGradientColor.GRADIENT_TYPE.Generated Then
                lblGradientProperties.Text = "This gradient has been generated. Add sliders by double-clicking on the gradient picture. Remove sliders with a right click on them. Click on a selected slider to change the color. To move the slider, edit the color location text box, then click on Set."

                ' Slider 0 is selected before the sliders are built, because
                ' UpdateSlidersProperties highlights the one at selected_slider.
                SetSelectedSlider(0)
                UpdateSlidersProperties()
                txtSliderLocation.Visible = True
                btnSliderLocationEdit.Visible = True
                lblSliderLocation.Visible = True
                btnAddSubdivisions.Visible = True
            End If

            DrawGradientPicture(index)
        End If
    End Sub

    Private Sub UpdateSlidersProperties()
        '----------------------------------------------------------
        ' Updates the sliders positions and color.
        '----------------------------------------------------------
        Dim cur_gindex As Integer = lstGradientColors.SelectedIndices(0)

        ' Slider positions are bytes 0 to 255 scaled to the picture width; with a width of 512 the
        ' ratio is 2, so X = 100 places the slider at pixel 200.
        Dim ratio_x As Double = picGradient.Width / 256.0#

        pnlSliders.Controls.Clear()

        Dim cumul As Integer = 0
        For Each g As genGradientColor.GRADIENT_GENERATION_DATA In changes_in_gradients(cur_gindex).CurrentGradientColor.GetGeneratedData
            Dim newslider As New PictureBox
            newslider.Parent = pnlSliders
            newslider.Size = New Size(SLIDER_WIDTH, SLIDER_HEIGHT)
            newslider.Location = New Point(CInt(Int(g.X * ratio_x)), 0)
            ' cumul counts sliders in data order, so the one at selected_slider is drawn
            ' highlighted.
            newslider.Image = GetSliderImage(g.Color, SLIDER_WIDTH, SLIDER_HEIGHT, SLIDER_SHIFT, (cumul = selected_slider))
            ' Tag keeps the slider's X so the mouse handlers can find its data entry; the add and
            ' move checks keep X values distinct within a gradient.
            newslider.Tag = g.X

            AddHandler newslider.MouseUp, AddressOf GradientSliderMouseUp
            AddHandler newslider.MouseDown, AddressOf GradientSliderMouseDown
            AddHandler newslider.MouseMove, AddressOf GradientSliderMouseMove
            AddHandler newslider.MouseDoubleClick, AddressOf GradientSliderDoubleClick

            cumul += 1
        Next
    End Sub

    Private Sub SetSelectedSlider(gindex As Integer)
        '---------------------------------------------
        ' Selects a slider
        '---------------------------------------------
        Dim cur_gindex As Integer = lstGradientColors.SelectedIndices(0)

        selected_slider = gindex
        txtSliderLocation.Tag = "Updating"
        ' The text box shows the slider's X; the Tag guard keeps txtSliderLocation_TextChanged
        ' from validating this programmatic text.
        txtSliderLocation.Text = changes_in_gradients(cur_gindex).CurrentGradientColor.GetGeneratedData()(gindex).X.ToString
        txtSliderLocation.Tag = Nothing
    End Sub

    Private Sub GradientSliderMouseUp(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            slider_dragging = False
        End If
    End Sub

    ''' <summary>
    ''' On the first move with the left button held, records the press X and marks a drag;
    ''' GradientSliderMouseUp clears the mark.
    ''' </summary>
    Private Sub GradientSliderMouseMove(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            If slider_dragging = False Then
                selected_slider_x = e.X
                slider_dragging = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the clicked slider's data index by matching its Tag against each X; gindex stays -1 if
    ''' none match. A left click selects another slider or, on the selected one, opens the color
    ''' dialog.
    ''' </summary>
    Private Sub GradientSliderMouseDown(sender As Object, e As MouseEventArgs)
        Dim cur_gindex As Integer = lstGradientColors.SelectedIndices(0)

        Dim cur_slider As PictureBox = sender
        Dim gindex As Integer = -1
        For i As Integer = 0 To changes_in_gradients(cur_gindex).CurrentGradientColor.GetGeneratedData().Count - 1
            If changes_in_gradients(cur_gindex).CurrentGradientColor.GetGeneratedData()(i).X = CInt(Val(cur_slider.Tag)) Then gindex = i
        Next

        If e.Button = MouseButtons.Left Then
            If gindex <> selected_slider Then
                SetSelectedSlider(gindex)
            Else
                'Advanced color selection'
                GradientSliderDoubleClick(sender, e)
            End If

            ' Sliders are rebuilt so the highlight follows the new selection.
            UpdateSlidersProperties()
        ElseIf e.Button = MouseButtons.Right Then
            ' Right click removes the slider only while more than two remain, so a generated
            ' gradient keeps at least two.
            If changes_in_gradients(cur_gindex).CurrentGradientColor.GetGeneratedData().Count > 2 Then
                'Removes the slider'
                changes_in_gradients(cur_gindex).CurrentGradientColor.GetGeneratedData().RemoveAt(gindex)

                'Updates the color array'
                changes_in_gradients(cur_gindex).CurrentGradientColor.GenerateColorArray()

                ' Selection resets to slider 0 because the indexes after the removed one have
                ' shifted.
                SetSelectedSlider(0)

                DrawGradientPicture(cur_gindex)

                UpdateSlidersProperties()

                imlGradients.Images(cur_gindex) = changes_in_gradients(cur_gindex).CurrentGradientColor.GetIcon16()
                lstGradientColors.Refresh()

                ' The record is read after the removal, so NewColorString comes from the
                ' regenerated colors that RefreshGUI and UpdateColorWarnings compare.
                Dim cur As GradientChanges = changes_in_gradients(cur_gindex)
                cur.NewColorString = cur.CurrentGradientColor.GetColorString()

                changes_in_gradients.RemoveAt(cur_gindex)
                changes_in_gradients.Insert(cur_gindex, cur)

                RefreshGUI()
                UpdateColorWarnings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recolors the slider at selected_slider through a color dialog. The data entry is copied,
    ''' recolored and reinserted at the same index, then GenerateColorArray rebuilds the gradient's
    ''' colors before the color string is read.
    ''' </summary>
    Private Sub GradientSliderDoubleClick(sender As Object, e As EventArgs)
        Dim cur_gindex As Integer = lstGradientColors.SelectedIndices(0)
        Dim cdialog As New ColorDialog

        cdialog.CustomColors = custom_colors
        cdialog.AllowFullOpen = True
        cdialog.Color = changes_in_gradients(cur_gindex).CurrentGradientColor.GetGeneratedData()(selected_slider).Color
        cdialog.FullOpen = True
        cdialog.ShowHelp = False

        If cdialog.ShowDialog() = DialogResult.OK Then
            custom_colors = cdialog.CustomColors
            Dim cur_c As GradientChanges = changes_in_gradients(cur_gindex)
            Dim cur_g As genGradientColor.GRADIENT_GENERATION_DATA = cur_c.CurrentGradientColor.GetGeneratedData()(selected_slider)

            'Retrieves the new slider values'
            cur_g.Color = cdialog.Color

            'Updates the color array'
            cur_c.CurrentGradientColor.GetGeneratedData().RemoveAt(selected_slider)
            cur_c.CurrentGradientColor.GetGeneratedData().Insert(selected_slider, cur_g)
            cur_c.CurrentGradientColor.GenerateColorArray()

            ' The record is read again after the edit, and its NewColorString is taken from the
            ' regenerated gradient.
            Dim updated_cur As GradientChanges = changes_in_gradients(cur_gindex)
            updated_cur.NewColorString = updated_cur.CurrentGradientColor.GetColorString()

            'Updates the new color string to the Changes changes_in_gradients'
            changes_in_gradients.RemoveAt(cur_gindex)
            changes_in_gradients.Insert(cur_gindex, updated_cur)

            RefreshGUI()
            DrawGradientPicture(cur_gindex)
            UpdateSlidersProperties()

            imlGradients.Images(cur_gindex) = cur_c.CurrentGradientColor.GetIcon16()
            lstGradientColors.Refresh()

            UpdateColorWarnings()
        End If
    End Sub

    Private Sub DrawGradientPicture(ByVal index As Integer)
        '---------------------------------------------------------
        ' Draws the gradient's picture box.
        '---------------------------------------------------------
        Dim gradient_img As Image = changes_in_gradients(index).CurrentGradientColor.GetImage(1)

        ' The 256-pixel first row of the gradient image is stretched across the box on each row
        ' from 1 to Height - 2; the black border is drawn over the edges afterward.
        Dim new_img As New Bitmap(picGradient.Width, picGradient.Height)
        Dim ng As Graphics = Graphics.FromImage(new_img)

        For i As Integer = 1 To new_img.Height - 2

            ng.DrawImage(gradient_img,
                         New Rectangle(1, i, new_img.Width - 1, 1),
                         New Rectangle(0, 0, 256, 1),
                         GraphicsUnit.Pixel)
        Next

        ng.DrawRectangle(Pens.Black, New Rectangle(0, 0, picGradient.Width - 1, picGradient.Height - 1))

        ng.Dispose()

        picGradient.Image = new_img
        ' The preview is recolored with the same gradient object, so it reflects unsaved slider
        ' edits.
        picPreview.Image = generatorDatabase.AlterBitmapWithGradient(preview_img, changes_in_gradients(index).CurrentGradientColor)
    End Sub

    ''' <summary>
    ''' Moves the selected slider to the typed X. The button is enabled only after
    ''' txtSliderLocation_TextChanged accepted the value, so it lies in 0 to 255 and no other slider
    ''' uses it. The entry keeps its place in the data list, so selected_slider still points at it.
    ''' </summary>
    Private Sub btnSliderLocationEdit_Click(sender As Object, e As EventArgs) Handles btnSliderLocationEdit.Click
        'Alters a position'
        Dim index As Integer = lstGradientColors.SelectedIndices(0)
        Dim cur_g As GradientChanges = changes_in_gradients(index)
        Dim new_pos As genGradientColor.GRADIENT_GENERATION_DATA = cur_g.CurrentGradientColor.GetGeneratedData.Item(selected_slider)

        new_pos.X = CByte(Val(txtSliderLocation.Text))
        cur_g.CurrentGradientColor.GetGeneratedData.RemoveAt(selected_slider)
        cur_g.CurrentGradientColor.GetGeneratedData.Insert(selected_slider, new_pos)

        ' Colors are regenerated before the color string is read, so the new string matches the
        ' moved slider.
        cur_g.CurrentGradientColor.GenerateColorArray()

        cur_g.NewColorString = cur_g.CurrentGradientColor.GetColorString()

        changes_in_gradients.RemoveAt(index)
        changes_in_gradients.Insert(index, cur_g)

        DrawGradientPicture(index)
        UpdateSlidersProperties()

        imlGradients.Images(index) = cur_g.CurrentGradientColor.GetIcon16()
        lstGradientColors.Refresh()

        UpdateColorWarnings()
        RefreshGUI()
    End Sub

    Private Sub picGradient_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles picGradient.MouseDoubleClick
        'Adds a slider'
        Dim cur_gindex As Integer = lstGradientColors.SelectedIndices(0)

        ' Scales the click to a 0 to 255 position; clicking x = 300 on a 512-wide box gives
        ' Int(300 * 256 / 512) = 150.
        Dim new_pos As Integer = CInt(Int(e.X * 256 / picGradient.Width))
        If new_pos > 255 Then
            new_pos = 255
            If new_pos < 0 Then new_pos = 0
        End If

        Dim cur As GradientChanges = changes_in_gradients(cur_gindex)
        ' A slider already at that position is kept, since sliders are told apart by their X.
        If cur.CurrentGradientColor.GetGeneratedData().Exists(Function(d) d.X = new_pos) Then Return
        Dim n_grad_data As genGradientColor.GRADIENT_GENERATION_DATA
        n_grad_data.X = CByte(new_pos)
        ' The new slider takes the gradient's current color at that position, so the gradient
        ' looks the same until it is recolored.
        n_grad_data.Color = cur.CurrentGradientColor.GetColorArray()(new_pos)

        'Adds the new gradient slider'
        cur.CurrentGradientColor.GetGeneratedData().Add(n_grad_data)

        changes_in_gradients.RemoveAt(cur_gindex)
        changes_in_gradients.Insert(cur_gindex, cur)

        DrawGradientPicture(cur_gindex)
        ' New data is appended rather than sorted by X, so the new slider's index is Count - 1.
        SetSelectedSlider(cur.CurrentGradientColor.GetGeneratedData().Count - 1)
        UpdateSlidersProperties()

        imlGradients.Images(cur_gindex) = cur.CurrentGradientColor.GetIcon16()
        lstGradientColors.Refresh()

        UpdateColorWarnings()
    End Sub

    ''' <summary>
    ''' Val reads a leading number and yields 0 for text without one. The value must lie in 0 to 255
    ''' and differ from every other slider's X; with sliders at 0, 128 and 255 and the 128 one
    ''' selected, 64 is accepted and 255 is rejected.
    ''' </summary>
    Private Sub txtSliderLocation_TextChanged(sender As Object, e As EventArgs) Handles txtSliderLocation.TextChanged
        If txtSliderLocation.Tag Is Nothing Then
            Dim used_locations As New List(Of Byte)
            Dim cur_gindex As Integer = lstGradientColors.SelectedIndices(0)

            'Retrieves the current locations'
            For i As Integer = 0 To changes_in_gradients(cur_gindex).CurrentGradientColor.GetGeneratedData().Count - 1
                If i <> selected_slider Then
                    Dim curloc As Byte = changes_in_gradients(cur_gindex).CurrentGradientColor.GetGeneratedData()(i).X
                    If Not used_locations.Contains(curloc) Then used_locations.Add(curloc)
                End If
            Next

            Dim can_be_changed As Boolean = True
            Dim new_pos As Integer = CInt(Val(txtSliderLocation.Text))
            If new_pos < 0 Or new_pos > 255 Then
                can_be_changed = False
            Else
                can_be_changed = Not used_locations.Contains(CByte(new_pos))
            End If

            If can_be_changed Then
                btnSliderLocationEdit.Enabled = True
                txtSliderLocation.ForeColor = SystemColors.ControlText
            Else
                btnSliderLocationEdit.Enabled = False
                txtSliderLocation.ForeColor = Color.Red
            End If
        End If
    End Sub

    ''' <summary>
    ''' Closing raises FormClosing, which asks for confirmation while edits are staged.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        loadingForm = New frmLoading

        ' Both files are opened before the database is touched. If either fails, nothing below
        ' runs: the one that opened gets the unchanged database back and the error is reported.
        Dim maskcolorsWriter As StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() + "maskcolors.dat")
        Dim gradientWriter As StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() + "gradient.dat")

        If gradientWriter IsNot Nothing And maskcolorsWriter IsNot Nothing Then
            Dim final_categories As New List(Of String)

            'Sets the new gradient category list
            loadingForm.InitializeForm(Me, "Saving gradient category changes...", changes_in_categories.Count)
            ' The database category list is cleared and rebuilt in record order, so moves take
            ' effect by order alone.
            generatorDatabase.ClearGradientCategory()
            For Each cur As CategoryChanges In changes_in_categories
                loadingForm.IncrementProgressBar()

                ' Loaded categories that were removed are dropped from every mask that contains
                ' them, looked up by InitialName.
                If cur.HasBeenDeleted And Not cur.IsNew Then
                    'Removes the category in the masks'
                    For Each s As String In generatorDatabase.GetMaskList()
                        If generatorDatabase.GetMask(s).ContainsCategory(cur.InitialName) Then generatorDatabase.GetMask(s).RemoveCategory(cur.InitialName)
                    Next
                End If

                If Not cur.HasBeenDeleted Then
                    ' Masks still hold the InitialName, which is renamed to NewName.
                    If cur.InitialName <> cur.NewName Then
                        'Renames the category name in the masks'
                        For Each s As String In generatorDatabase.GetMaskList()
                            If generatorDatabase.GetMask(s).ContainsCategory(cur.InitialName) Then generatorDatabase.GetMask(s).RenameCategory(cur.InitialName, cur.NewName)
                        Next
                    End If

                    ' final_categories collects the kept names for the gradient pass below.
                    final_categories.Add(cur.NewName)
                    generatorDatabase.AddGradientCategory(cur.NewName)
                End If
            Next

            'Sets the new gradients
            loadingForm.InitializeForm(Me, "Saving gradient changes...", changes_in_gradients.Count)
            ' Gradients are rebuilt in record order; deleted ones are skipped.
            generatorDatabase.ClearGradients()
            For Each cur As GradientChanges In changes_in_gradients
                loadingForm.IncrementProgressBar()

                If Not cur.HasBeenDeleted Then
                    Dim new_categ As String = cur.NewCategory
                    ' A gradient whose category was removed is saved under "Other".
                    If Not final_categories.Contains(new_categ) Then new_categ = "Other"

                    ' Imported gradients are rebuilt from name, category and color string only;
                    ' generated ones also carry their slider data.
                    If cur.CurrentGradientColor.GetGradientType() = genGradientColor.GRADIENT_TYPE.Imported Then
                        'The gradient is imported'
                        Dim newgrad As New genGradientColor(new_categ, cur.NewName, cur.NewColorString)
                        generatorDatabase.AddGradient(newgrad)
                    Else
                        'The gradient is generated and can be saved with the sliders info'
                        Dim newgrad As New genGradientColor(new_categ, cur.NewName, cur.NewColorString, cur.CurrentGradientColor.GetGeneratedData())
                        generatorDatabase.AddGradient(newgrad)
                    End If
                End If
            Next

            loadingForm.ResetProgressBar("Database save...", 0)
            ' The files are written only now, after both tables have been rebuilt.
            generatorDatabase.SaveMaskcolorsDatabase(maskcolorsWriter)
            generatorDatabase.SaveGradientDatabase(gradientWriter)

            ' Setting btnApply.Tag lets Me.Close below skip the discard prompt in FormClosing.
            btnApply.Tag = "Saved"

            loadingForm.ResetProgressBar("Refresh...", 0)

            mainForm.ReloadAll()

            loadingForm.Close()

            Me.Close()
        Else
            ' Opening a file emptied it, so it gets the unchanged database back.
            If maskcolorsWriter IsNot Nothing Then generatorDatabase.SaveMaskcolorsDatabase(maskcolorsWriter)
            If gradientWriter IsNot Nothing Then generatorDatabase.SaveGradientDatabase(gradientWriter)
            generatorDatabase.ErrorSavingDatabase()
        End If
    End Sub

    ''' <summary>
    ''' Asks only when RefreshGUI marked staged changes ("Discard") and Apply has not saved;
    ''' answering No keeps the form open.
    ''' </summary>
    Private Sub frmGradientColors_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If btnCancel.Tag.ToString = "Discard" And btnApply.Tag Is Nothing Then
            Dim confirmation As DialogResult = MessageBox.Show(Me, "Are you sure you want to discard all your changes?",
                                                               "Discard all changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If confirmation = DialogResult.No Then
                e.Cancel = True
            Else
                e.Cancel = False
            End If
        Else
            e.Cancel = False
        End If
    End Sub

    Private Sub picPreview_Click(sender As Object, e As EventArgs) Handles picPreview.Click
        'We choose a new preview image'
        Dim fdialog As New OpenFileDialog

        fdialog.CheckFileExists = True
        fdialog.CheckPathExists = True
        fdialog.Filter = "PNG Image (*.png)|*.png"
        fdialog.Multiselect = False
        fdialog.ReadOnlyChecked = False
        fdialog.ShowHelp = False
        fdialog.ShowReadOnly = False
        fdialog.Title = "Select a picture file (preferably 144x144 pixels)"

        If fdialog.ShowDialog() = DialogResult.OK Then
            ' LoadImage returning Nothing is treated as not a picture; otherwise the new picture
            ' is shown recolored when a gradient is selected, plain when none is.
            Dim img As Image = LoadImage(fdialog.FileName)

            If img IsNot Nothing Then
                preview_img = img
                If lstGradientColors.SelectedIndices.Count > 0 Then
                    Dim index As Integer = lstGradientColors.SelectedIndices(0)

                    DrawGradientPicture(index)
                Else
                    picPreview.Image = preview_img
                End If
            Else
                MessageBox.Show("Please select a picture file.",
                                "Incorrect file format", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Groups kept gradients by NewCategory and counts every color string seen a second time in the
    ''' same category. Two gradients in "Hair" with equal strings give numerrors = 1 and a warning
    ''' naming Hair; a third equal one makes it 2, still naming one category. Any error disables
    ''' Apply.
    ''' </summary>
    Private Sub UpdateColorWarnings()
        Dim numerrors As Integer = 0
        Dim errorcats As New List(Of String)

        Dim categ_list_str As New Dictionary(Of String, List(Of String))
        For Each gcolor As GradientChanges In changes_in_gradients
            If gcolor.HasBeenDeleted = False Then
                If categ_list_str.ContainsKey(gcolor.NewCategory) = False Then categ_list_str.Add(gcolor.NewCategory, New List(Of String))
                If categ_list_str(gcolor.NewCategory).Contains(gcolor.NewColorString) = False Then
                    categ_list_str(gcolor.NewCategory).Add(gcolor.NewColorString)
                Else
                    numerrors += 1
                    If Not errorcats.Contains(gcolor.NewCategory) Then errorcats.Add(gcolor.NewCategory)
                End If
            End If
        Next

        If numerrors = 0 Then
            lblColorWarning.Text = ""
            ' Apply is enabled here even while hidden; RefreshGUI decides whether it is visible.
            btnApply.Enabled = True
        Else
            Dim catererr As String = ""
            For i As Integer = 0 To errorcats.Count - 1
                If i > 0 Then catererr += ", "
                catererr += errorcats(i)
            Next

            If errorcats.Count = 1 Then
                lblColorWarning.Text = "Category " + catererr + " has several identical gradients. This is not possible."
            Else
                lblColorWarning.Text = "Categoies " + catererr + " have several identical gradients. This is not possible."
            End If

            btnApply.Enabled = False
        End If
    End Sub

    Private Sub btnExportGradients_Click(sender As Object, e As EventArgs) Handles btnExportGradients.Click
        Dim sdialog As New SaveFileDialog

        sdialog.CheckPathExists = True
        sdialog.Filter = "RPG Maker Extended Generator Gradient File (*.rxgg2)|*.rxgg2"
        sdialog.OverwritePrompt = True
        sdialog.Title = "Enter the export filename"

        If sdialog.ShowDialog() = DialogResult.OK Then
            ' Staged edits are not passed in, so the export covers only what generatorDatabase
            ' already holds.
            generatorDatabase.ExportRXGG(sdialog.FileName)
        End If
    End Sub

    ''' <summary>
    ''' Adds a slider at the midpoint of each gap wider than 5 between neighboring positions,
    ''' colored from the current gradient at that point, so the look is unchanged.
    ''' </summary>
    Private Sub btnAddSubdivisions_Click(sender As Object, e As EventArgs) Handles btnAddSubdivisions.Click
        Dim cur_gindex As Integer = lstGradientColors.SelectedIndices(0)
        Dim cur As GradientChanges = changes_in_gradients(cur_gindex)

        'Gets the current positions
        Dim curpos As New List(Of Byte)
        For Each t As genGradientColor.GRADIENT_GENERATION_DATA In cur.CurrentGradientColor.GetGeneratedData()
            curpos.Add(t.X)
        Next
        ' Positions are sorted here because the data list keeps insertion order.
        curpos.Sort()

        'Inserts an additional subdivision if the interval length > 5'
        For i As Integer = 0 To curpos.Count - 2
            Dim newdivision As genGradientColor.GRADIENT_GENERATION_DATA
            Dim intervallength As Double = Math.Abs(Val(curpos(i + 1)) - Val(curpos(i)))

            ' With sliders at 0, 4 and 100, the gap 0 to 4 is skipped and one slider goes at
            ' Int(0.5 * (4 + 100)) = 52; each press splits each wide gap once.
            If intervallength > 5 Then
                Dim new_pos As Integer = CInt(Int(0.5 * (Val(curpos(i)) + Val(curpos(i + 1)))))
                If new_pos > 255 Then
                    new_pos = 255
                    If new_pos < 0 Then new_pos = 0
                End If
                newdivision.X = CByte(new_pos)
                newdivision.Color = cur.CurrentGradientColor.GetColorArray()(new_pos)
                cur.CurrentGradientColor.GetGeneratedData().Add(newdivision)
            End If
        Next

        'Selects the current slider'
        Dim cur_slider As Integer = selected_slider
        changes_in_gradients.RemoveAt(cur_gindex)
        changes_in_gradients.Insert(cur_gindex, cur)

        DrawGradientPicture(cur_gindex)
        SetSelectedSlider(cur_slider)
        UpdateSlidersProperties()

        imlGradients.Images(cur_gindex) = cur.CurrentGradientColor.GetIcon16()
        lstGradientColors.Refresh()

        UpdateColorWarnings()
    End Sub
End Class
