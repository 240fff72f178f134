Imports System.IO

Public Class frmMaskColors

    ''' <summary>
    ''' Pending edit of one mask, kept at the same index as its row in lstMasks. Initial values are
    ''' what the database held when the form opened; New values are the edited ones. The key of an
    ''' existing mask never changes, because resources and their mask files refer to it and the
    ''' database cannot rename it there. HasBeenDeleted only flags the entry, so a removal can be
    ''' undone until Apply.
    ''' </summary>
    Structure MaskChanges
        Dim IsNew As Boolean
        Dim HasBeenDeleted As Boolean

        Dim InitialKey As String
        Dim NewKey As String
        Dim InitialName As String
        Dim NewName As String
        Dim InitialColor As Color
        Dim NewColor As Color
        Dim InitialAffectAll As Boolean
        Dim NewAffectAll As Boolean
        Dim InitialCategories As List(Of String)
        Dim NewCategories As List(Of String)
    End Structure

    ''' <summary>
    ''' Nothing reaches the database before btnApply_Click. Until then every edit lives only here.
    ''' </summary>
    Private changes_in_masks As List(Of MaskChanges)

    ''' <summary>
    ''' Set while the form fills its controls, so their change handlers leave the pending edits
    ''' alone.
    ''' </summary>
    Private is_updating As Boolean = False

    Private Sub frmMaskColors_Load(sender As Object, e As EventArgs) Handles Me.Load
        AddLog(LOG_FILE.Database, "============================================================")
        AddLog(LOG_FILE.Database, "Opening Mask colors")
        ' FormClosing calls btnCancel.Tag.ToString, so the tag needs a value before the form can
        ' close.
        btnCancel.Tag = "Close"
        SetupMasks()
        RefreshGUI()
    End Sub

    Private Sub SetupMasks()
        is_updating = True
        lstCategories.Items.Clear()
        For Each gcat As String In generatorDatabase.GetGradientsCategories()
            lstCategories.Items.Add(gcat)
        Next

        changes_in_masks = New List(Of MaskChanges)
        lstMasks.BeginUpdate()
        lstMasks.Items.Clear()
        For Each mkey As String In generatorDatabase.GetMaskList()
            Dim mask As genMaskColor = generatorDatabase.GetMask(mkey)
            ' Both category lists are copies, so ticking a category never reaches the database
            ' mask before Apply.
            Dim cur As New MaskChanges With {
                .InitialKey = mkey,
                .NewKey = mkey,
                .InitialName = mask.GetName(),
                .NewName = mask.GetName(),
                .InitialColor = mask.GetColor(),
                .NewColor = mask.GetColor(),
                .InitialAffectAll = mask.GetAffectAll(),
                .NewAffectAll = mask.GetAffectAll(),
                .InitialCategories = New List(Of String)(mask.GetCategories()),
                .NewCategories = New List(Of String)(mask.GetCategories())
            }
            changes_in_masks.Add(cur)
            lstMasks.Items.Add(GetMaskDisplayedName(cur))
        Next
        lstMasks.EndUpdate()
        is_updating = False
        AddLog(LOG_FILE.Database, "Loaded mask colors: " & changes_in_masks.Count.ToString)

        ' Selecting the first mask fills the properties through lstMasks_SelectedIndexChanged.
        If lstMasks.Items.Count > 0 Then lstMasks.SelectedIndex = 0 Else UpdateMaskProperties()
    End Sub

    Private Function GetMaskDisplayedName(change As MaskChanges) As String
        Dim text As String = change.NewName & " (" & change.NewKey & ")"
        If change.HasBeenDeleted Then text = "{Removed} " & text
        Return text
    End Function

    ''' <summary>
    ''' Rewrites the row of the mask at index and keeps it selected, without refilling the
    ''' properties, so typing in a box is not disturbed.
    ''' </summary>
    Private Sub RefreshMaskRow(index As Integer)
        is_updating = True
        lstMasks.Items(index) = GetMaskDisplayedName(changes_in_masks(index))
        lstMasks.SelectedIndex = index
        is_updating = False
    End Sub

    Private Sub lstMasks_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstMasks.SelectedIndexChanged
        If Not is_updating Then UpdateMaskProperties()
    End Sub

    Private Sub UpdateMaskProperties()
        Dim index As Integer = lstMasks.SelectedIndex
        btnRemoveMask.Enabled = index > -1
        If index = -1 Then
            grpMaskProperties.Enabled = False
            Exit Sub
        End If

        Dim cur As MaskChanges = changes_in_masks(index)
        is_updating = True
        ' Only a new mask's key can be typed, since nothing could carry a changed key to the
        ' resources.
        txtKey.Text = cur.NewKey
        txtKey.Enabled = cur.IsNew
        txtKey.ForeColor = SystemColors.ControlText
        txtName.Text = cur.NewName
        nudRed.Value = cur.NewColor.R
        nudGreen.Value = cur.NewColor.G
        nudBlue.Value = cur.NewColor.B
        picColor.BackColor = cur.NewColor
        chkAffectAll.Checked = cur.NewAffectAll
        For i As Integer = 0 To lstCategories.Items.Count - 1
            lstCategories.SetItemChecked(i, cur.NewCategories.Contains(lstCategories.Items(i).ToString))
        Next
        is_updating = False

        ' A removed mask is shown but cannot be edited until it is restored.
        grpMaskProperties.Enabled = Not cur.HasBeenDeleted
        If cur.HasBeenDeleted Then btnRemoveMask.Text = "Restore mask" Else btnRemoveMask.Text = "Remove mask"
    End Sub

    ''' <summary>
    ''' An entry that is both new and removed counts as no change. Categories are compared as sets.
    ''' </summary>
    Private Function HasAnythingChanged() As Boolean
        For Each cur As MaskChanges In changes_in_masks
            If cur.IsNew Or cur.HasBeenDeleted Then
                If cur.IsNew <> cur.HasBeenDeleted Then Return True
            ElseIf cur.InitialName <> cur.NewName Or cur.InitialColor.ToArgb <> cur.NewColor.ToArgb Or cur.InitialAffectAll <> cur.NewAffectAll Then
                Return True
            ElseIf cur.InitialCategories.Count <> cur.NewCategories.Count Or cur.InitialCategories.Except(cur.NewCategories).Any() Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub RefreshGUI()
        If HasAnythingChanged() Then
            btnApply.Visible = True
            ' The "Discard" tag is what makes FormClosing ask for confirmation.
            btnCancel.Text = "Discard changes"
            btnCancel.Tag = "Discard"
        Else
            btnApply.Visible = False
            btnCancel.Text = "&Close"
            btnCancel.Tag = "Close"
        End If
    End Sub

    Private Sub txtKey_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtKey.KeyPress
        If Not IsAlphanumericalCharHyphens(e.KeyChar) Then
            e.KeyChar = ChrW(0)
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' A key is taken only when it is not empty and no other mask has it, removed ones included,
    ''' since Apply strips a removed key from the resources. Otherwise the text turns red and the
    ''' mask keeps its last valid key.
    ''' </summary>
    Private Sub txtKey_TextChanged(sender As Object, e As EventArgs) Handles txtKey.TextChanged
        If is_updating Or lstMasks.SelectedIndex = -1 Then Exit Sub
        Dim index As Integer = lstMasks.SelectedIndex
        Dim is_valid As Boolean = txtKey.Text <> ""
        For i As Integer = 0 To changes_in_masks.Count - 1
            If i <> index And (changes_in_masks(i).NewKey = txtKey.Text Or changes_in_masks(i).InitialKey = txtKey.Text) Then is_valid = False
        Next
        If is_valid Then
            txtKey.ForeColor = SystemColors.ControlText
            Dim cur As MaskChanges = changes_in_masks(index)
            cur.NewKey = txtKey.Text
            changes_in_masks(index) = cur
            RefreshMaskRow(index)
            RefreshGUI()
        Else
            txtKey.ForeColor = Color.Red
        End If
    End Sub

    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If is_updating Or lstMasks.SelectedIndex = -1 Then Exit Sub
        If Trim(txtName.Text) = "" Then Exit Sub
        Dim index As Integer = lstMasks.SelectedIndex
        Dim cur As MaskChanges = changes_in_masks(index)
        cur.NewName = txtName.Text
        changes_in_masks(index) = cur
        RefreshMaskRow(index)
        RefreshGUI()
    End Sub

    Private Sub nudColor_ValueChanged(sender As Object, e As EventArgs) Handles nudRed.ValueChanged, nudGreen.ValueChanged, nudBlue.ValueChanged
        If is_updating Or lstMasks.SelectedIndex = -1 Then Exit Sub
        Dim index As Integer = lstMasks.SelectedIndex
        Dim cur As MaskChanges = changes_in_masks(index)
        ' Built from R, G and B like the masks read from maskcolors.dat, so the color compares
        ' equal in GetMaskFromColor.
        cur.NewColor = Color.FromArgb(CInt(nudRed.Value), CInt(nudGreen.Value), CInt(nudBlue.Value))
        changes_in_masks(index) = cur
        picColor.BackColor = cur.NewColor
        RefreshGUI()
    End Sub

    Private Sub picColor_Click(sender As Object, e As EventArgs) Handles picColor.Click
        Dim cdialog As New ColorDialog
        cdialog.CustomColors = custom_colors
        cdialog.AllowFullOpen = True
        cdialog.Color = picColor.BackColor
        cdialog.FullOpen = True
        cdialog.ShowHelp = False

        If cdialog.ShowDialog = DialogResult.OK Then
            ' custom_colors is kept between dialogs so user-defined swatches carry over.
            custom_colors = cdialog.CustomColors
            ' Each value change stores the color through nudColor_ValueChanged.
            nudRed.Value = cdialog.Color.R
            nudGreen.Value = cdialog.Color.G
            nudBlue.Value = cdialog.Color.B
        End If
    End Sub

    Private Sub chkAffectAll_CheckedChanged(sender As Object, e As EventArgs) Handles chkAffectAll.CheckedChanged
        If is_updating Or lstMasks.SelectedIndex = -1 Then Exit Sub
        Dim index As Integer = lstMasks.SelectedIndex
        Dim cur As MaskChanges = changes_in_masks(index)
        cur.NewAffectAll = chkAffectAll.Checked
        changes_in_masks(index) = cur
        RefreshGUI()
    End Sub

    ''' <summary>
    ''' ItemCheck runs before the tick changes, so the new state is read from e.NewValue.
    ''' Categories the mask holds that are no longer gradient categories stay as they are.
    ''' </summary>
    Private Sub lstCategories_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstCategories.ItemCheck
        If is_updating Or lstMasks.SelectedIndex = -1 Then Exit Sub
        Dim categories As List(Of String) = changes_in_masks(lstMasks.SelectedIndex).NewCategories
        Dim gcat As String = lstCategories.Items(e.Index).ToString
        If e.NewValue = CheckState.Checked Then
            If Not categories.Contains(gcat) Then categories.Add(gcat)
        Else
            categories.Remove(gcat)
        End If
        ' The list is the entry's own, so the pending edit is already stored.
        RefreshGUI()
    End Sub

    Private Sub btnNewMask_Click(sender As Object, e As EventArgs) Handles btnNewMask.Click
        Dim i As Integer = 1
        Dim newKey As String = "New_mask_1"
        ' The whole list is rescanned after each bump, as for new categories.
        Dim hasConflict As Boolean = True
        While hasConflict
            hasConflict = False
            For Each cur As MaskChanges In changes_in_masks
                If newKey = cur.NewKey Or newKey = cur.InitialKey Then
                    i += 1
                    hasConflict = True
                    newKey = "New_mask_" & i.ToString
                End If
            Next
        End While

        Dim newMask As New MaskChanges With {
            .IsNew = True,
            .InitialKey = "",
            .NewKey = newKey,
            .InitialName = "",
            .NewName = "New mask " & i.ToString,
            .InitialColor = Color.FromArgb(0, 0, 0),
            .NewColor = Color.FromArgb(0, 0, 0),
            .InitialCategories = New List(Of String),
            .NewCategories = New List(Of String)
        }
        AddLog(LOG_FILE.Database, "New mask color: " & newKey)
        changes_in_masks.Add(newMask)
        lstMasks.Items.Add(GetMaskDisplayedName(newMask))
        lstMasks.SelectedIndex = lstMasks.Items.Count - 1
        RefreshGUI()
        txtKey.Select()
    End Sub

    Private Sub btnRemoveMask_Click(sender As Object, e As EventArgs) Handles btnRemoveMask.Click
        If lstMasks.SelectedIndex = -1 Then Exit Sub
        Dim index As Integer = lstMasks.SelectedIndex
        Dim cur As MaskChanges = changes_in_masks(index)
        ' Remove and Restore toggle the same flag. Nothing leaves the list, so indices stay stable.
        cur.HasBeenDeleted = Not cur.HasBeenDeleted
        changes_in_masks(index) = cur
        If cur.HasBeenDeleted Then
            AddLog(LOG_FILE.Database, "Mask color removed: " & cur.NewKey)
        Else
            AddLog(LOG_FILE.Database, "Mask color restored: " & cur.NewKey)
        End If
        RefreshMaskRow(index)
        UpdateMaskProperties()
        RefreshGUI()
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click
        ' resources.dat is only written when an existing mask is removed, since only then do the
        ' resources change.
        Dim removes_masks As Boolean = changes_in_masks.Exists(Function(m) m.HasBeenDeleted And Not m.IsNew)
        Dim maskcolorsWriter As StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "maskcolors.dat")
        Dim resourcesWriter As StreamWriter = Nothing
        If removes_masks Then resourcesWriter = GetSafeStreamWriter(GetDatabaseFolder() & "resources.dat")

        If maskcolorsWriter IsNot Nothing And (resourcesWriter IsNot Nothing Or Not removes_masks) Then
            AddLog(LOG_FILE.Database, "-------------------------------------------")
            AddLog(LOG_FILE.Database, "Applying mask color changes.")
            ' The masks are rebuilt in list order, which becomes the saved order.
            generatorDatabase.ClearMasks()
            For Each cur As MaskChanges In changes_in_masks
                If cur.HasBeenDeleted Then
                    ' A new mask that was removed never reached any resource.
                    If Not cur.IsNew Then generatorDatabase.DeleteMaskFromAllResources(cur.InitialKey)
                Else
                    generatorDatabase.CreateMask(cur.NewKey, cur.NewName, cur.NewColor, cur.NewAffectAll, cur.NewCategories)
                End If
            Next
            generatorDatabase.SaveMaskcolorsDatabase(maskcolorsWriter)
            If resourcesWriter IsNot Nothing Then generatorDatabase.SaveResourceDatabase(resourcesWriter)
            ' Stops FormClosing from asking to discard changes that were just saved.
            btnApply.Tag = "Saved"
            mainForm.ReloadAll()
            Me.Close()
        Else
            ' Opening maskcolors.dat emptied it, so it gets the unchanged masks back.
            If maskcolorsWriter IsNot Nothing Then generatorDatabase.SaveMaskcolorsDatabase(maskcolorsWriter)
            generatorDatabase.ErrorSavingDatabase()
        End If
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub frmMaskColors_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If btnCancel.Tag.ToString = "Discard" And btnApply.Tag Is Nothing Then
            Dim decision As DialogResult = MessageBox.Show(Me, "Are you sure you want to discard all your changes?",
                                                           "Discard all changes?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If decision = DialogResult.No Then
                e.Cancel = True
                Exit Sub
            End If
            AddLog(LOG_FILE.Database, "Closing mask colors - all changes discarded.")
        Else
            AddLog(LOG_FILE.Database, "Closing mask colors.")
        End If
        e.Cancel = False
    End Sub

End Class
