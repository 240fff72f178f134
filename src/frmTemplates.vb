''' <summary>
''' Edits the generator database's templates and their layers in a dialog, leaving the database
''' untouched until Apply. InitializeVariables copies each template into a TemplateChange record
''' that keeps the loaded values beside the edited ones. Control handlers change only these records,
''' then RefreshWarnings rebuilds the warning text and button state and RefreshGUI redraws a
''' half-scale map of the templates. A record's index in changes_in_templates matches its
''' cmbTemplates item, and two guard flags stop handlers from writing back values the code itself
''' puts into controls. btnDone_Click replays the records into the database, saves both data files
''' and reloads the main form.
''' </summary>
Public Class frmTemplates
    ''' <summary>
    ''' One record per template, in the same order as the items of cmbTemplates; entries are
    ''' replaced in place but not removed, and deletion only sets HasBeenDeleted, so indices stay
    ''' valid while the form is open and a deletion can be undone.
    ''' </summary>
    Private changes_in_templates As List(Of TemplateChange)

    ''' <summary>
    ''' Value type: reading an entry from the list yields a copy, so handlers change the copy and
    ''' put it back with RemoveAt and Insert. The Initial fields hold the state at load or creation
    ''' time and the New fields the edited state; comparing them is how RefreshWarnings detects
    ''' changes and how btnDone_Click picks its database calls. Layers is a List, a reference type,
    ''' so every copy of the structure shares the same layer list.
    ''' </summary>
    Public Structure TemplateChange
        Dim IsNew As Boolean
        Dim HasBeenDeleted As Boolean
        Dim InitialKey As String
        Dim InitialName As String
        Dim InitialRect As Rectangle
        Dim InitialNumExport As Point
        Dim InitialColoring As genTemplate.COLOR_MODE
        ''' <summary>
        ''' Layer keys in their loaded order, compared by position with Layers to detect reordering
        ''' or renaming.
        ''' </summary>
        Dim InitialLayers As List(Of String)
        ''' <summary>
        ''' Layers in drawing order, including those flagged as deleted, which keep their slot so
        ''' they can be restored there.
        ''' </summary>
        Dim Layers As List(Of LayerChange)
        ''' <summary>
        ''' NewRect at half scale, in the picture box's pixel space; used both for drawing and for
        ''' hit testing, so it has to be recomputed whenever NewRect changes.
        ''' </summary>
        Dim ReducedRect As Rectangle

        Dim NewKey As String
        Dim NewName As String
        Dim NewRect As Rectangle
        Dim NewNumExport As Point
        Dim NewColoring As genTemplate.COLOR_MODE
    End Structure

    ''' <summary>
    ''' Per-layer counterpart of TemplateChange, also a value type with Initial and New fields;
    ''' NewPart is an empty string when the layer has no associated part.
    ''' </summary>
    Public Structure LayerChange
        Dim IsNew As Boolean
        Dim HasBeenDeleted As Boolean
        Dim InitialKey As String
        Dim InitialDesc As String
        Dim InitialPart As String

        Dim NewKey As String
        Dim NewDesc As String
        Dim NewPart As String
    End Structure

    Private Sub frmTemplates_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        AddLog(LOG_FILE.Category, "============================================================")
        AddLog(LOG_FILE.Category, "Opening Templates form")
        AddLog(LOG_FILE.Category, "-------------------------------------------")
        ' FormClosing calls Tag.ToString, so the tag must hold a value before the form can close;
        ' Close means no confirmation is asked.
        btnCancel.Tag = "Close"
        SetupGUI()
        ' Also sets the enabled state of the groups, the warning text and the Done and Cancel
        ' buttons for the first time.
        RefreshWarnings()
    End Sub

    '-----------------------------------------------------------------------------------------------------------
    '------------------------------------------ SET UP GUI  AND VARIABLES --------------------------------------
    '-----------------------------------------------------------------------------------------------------------
    Private Sub SetupGUI()
        AddLog(LOG_FILE.Category, "Setup Templates")
        'Clear variables
        InitializeVariables()

        'Set canvas
        Dim canvas_template As New Bitmap(picTemplateProperties.Width, picTemplateProperties.Height)
        ' RefreshGUI draws into this image, so it must exist before SelectTemplate triggers the
        ' first drawing; its size stays fixed until a resize handler replaces it.
        picTemplateProperties.Image = canvas_template

        'Setup templates
        cmbTemplates.BeginUpdate()
        For Each change In changes_in_templates
            ' Items are added in list order, which sets up the rule that a combo index equals an
            ' index into changes_in_templates.
            cmbTemplates.Items.Add("[" + change.NewKey + "] - " + change.NewName)
        Next
        cmbTemplates.EndUpdate()

        'Setup parts
        RefreshAssociatedParts()

        If changes_in_templates.Count > 0 Then
            AddLog(LOG_FILE.Category, "Loaded templates: " + changes_in_templates.Count.ToString)
            AddLog(LOG_FILE.Category, "-------------------------------------------")
            ' Selecting the first template fills the property boxes and the drawing order list and
            ' draws the canvas.
            SelectTemplate(0)
        Else
            AddLog(LOG_FILE.Category, "No templates found")
            AddLog(LOG_FILE.Category, "-------------------------------------------")
            ' With no template there is nothing to edit, so every editing group is disabled.
            cmbTemplates.Enabled = False
            grpTemplateProperties.Enabled = False
            grpEditorPlacement.Enabled = False
            grpSets.Enabled = False
            grpDrawingOrder.Enabled = False
        End If

    End Sub

    Private Sub InitializeVariables()
        ' Rebuilds the change list from the database, so any unsaved edit would be lost if this
        ' ran again.
        changes_in_templates = New List(Of TemplateChange)
        'Load templates
        For Each t In generatorDatabase.GetTemplateList
            Dim current_template As genTemplate = generatorDatabase.GetTemplate(t)
            Dim template_info As TemplateChange
            'Set non modifiable data
            template_info.IsNew = False
            template_info.HasBeenDeleted = False
            template_info.InitialKey = t
            template_info.InitialName = current_template.GetName
            template_info.InitialColoring = current_template.GetColorMode
            template_info.InitialNumExport = New Point(current_template.GetSheetNx, current_template.GetSheetNy)
            template_info.InitialRect = current_template.GetRectangle(1)

            'Set modifiable data
            template_info.NewKey = template_info.InitialKey
            template_info.NewName = template_info.InitialName
            template_info.NewColoring = template_info.InitialColoring
            template_info.NewNumExport = template_info.InitialNumExport
            template_info.NewRect = template_info.InitialRect

            'Prepare layers
            template_info.InitialLayers = New List(Of String)
            template_info.Layers = New List(Of LayerChange)
            ' Declared once and reused: every field is overwritten on each pass and Add stores a
            ' copy of the structure, so earlier layers are not affected.
            Dim layer_info As LayerChange
            For Each l In current_template.GetLayerList
                Dim current_layer As genLayer = current_template.GetLayerData(l)
                'Set non modifiable data
                layer_info.IsNew = False
                layer_info.HasBeenDeleted = False
                layer_info.InitialKey = l
                layer_info.InitialDesc = current_layer.GetDescription
                layer_info.InitialPart = current_layer.GetAssociatedPart
                'Set modifiable data
                layer_info.NewKey = layer_info.InitialKey
                layer_info.NewDesc = layer_info.InitialDesc
                layer_info.NewPart = layer_info.InitialPart
                template_info.Layers.Add(layer_info)
                template_info.InitialLayers.Add(l)
            Next

            ' Int floors before CInt, so odd values round down: X 101 gives 50 and width 145 gives
            ' 72.
            template_info.ReducedRect.X = CInt(Int(template_info.NewRect.X * 0.5))
            template_info.ReducedRect.Y = CInt(Int(template_info.NewRect.Y * 0.5))
            template_info.ReducedRect.Width = CInt(Int(template_info.NewRect.Width * 0.5))
            template_info.ReducedRect.Height = CInt(Int(template_info.NewRect.Height * 0.5))

            'Add template into template changes list
            changes_in_templates.Add(template_info)
        Next

        ' Hover indices point into changes_in_templates, so they are reset together with it.
        prop_mouseoverTemplate = New List(Of Integer)
    End Sub

    ''' <summary>
    ''' Item 0 is a placeholder standing for no part, so part names start at index 1; the layer
    ''' handlers map index 0 to an empty NewPart and an empty NewPart back to index 0.
    ''' </summary>
    Private Sub RefreshAssociatedParts()
        cmbAssociatedPart.BeginUpdate()
        cmbAssociatedPart.Items.Clear()
        cmbAssociatedPart.Items.Add("-- None --")
        For Each p In generatorDatabase.GetPartList
            cmbAssociatedPart.Items.Add(p)
        Next
        cmbAssociatedPart.EndUpdate()
    End Sub

    ''' <summary>
    ''' Shows the record at index in the property boxes and the drawing order list, or clears and
    ''' disables them for -1. is_changing_template is raised while the boxes are filled, so their
    ''' TextChanged handlers do not call ChangeTemplateProperties and the SelectedIndex assignment
    ''' does not re-enter through cmbTemplates_SelectedIndexChanged.
    ''' </summary>
    Private Sub SelectTemplate(index As Integer)

        is_changing_template = True
        'Set combobox value
        cmbTemplates.SelectedIndex = index

        'Set template data
        If index > -1 Then
            Dim current_change As TemplateChange
            current_change = changes_in_templates(index)
            txtName.Text = current_change.NewName
            txtKey.Text = current_change.NewKey
            txtWidth.Text = current_change.NewRect.Width.ToString
            txtHeight.Text = current_change.NewRect.Height.ToString
            txtX.Text = current_change.NewRect.X.ToString
            txtY.Text = current_change.NewRect.Y.ToString
            ' Only the matching option is checked; checking it clears the other, and
            ' optColorMask_CheckedChanged ignores the change because of the guard.
            If current_change.NewColoring = genTemplate.COLOR_MODE.Files Then
                optColorFiles.Checked = True
            ElseIf current_change.NewColoring = genTemplate.COLOR_MODE.Mask Then
                optColorMask.Checked = True
            End If
            txtNX.Text = current_change.NewNumExport.X.ToString
            txtNY.Text = current_change.NewNumExport.Y.ToString

            'Set drawing order
            current_change = Nothing
            lstDrawingOrder.BeginUpdate()
            lstDrawingOrder.Items.Clear()
            For Each l In changes_in_templates(index).Layers
                If l.HasBeenDeleted Then
                    ' Deleted layers stay listed with a prefix, so list indices keep matching the
                    ' indices of Layers.
                    lstDrawingOrder.Items.Add("{Removed} " + l.NewKey)
                Else
                    lstDrawingOrder.Items.Add(l.NewKey)
                End If
            Next
            lstDrawingOrder.EndUpdate()
        Else

            'Clear template properties
            txtName.Text = ""
            txtKey.Text = ""
            txtWidth.Text = ""
            txtHeight.Text = ""
            txtX.Text = ""
            txtY.Text = ""
            optColorFiles.Checked = False
            optColorMask.Checked = False
            txtNX.Text = ""
            txtNY.Text = ""
        End If

        'Enable/disable controls
        txtName.Enabled = index > -1
        txtKey.Enabled = index > -1
        txtWidth.Enabled = index > -1
        txtHeight.Enabled = index > -1
        txtX.Enabled = index > -1
        txtY.Enabled = index > -1
        optColorFiles.Enabled = index > -1
        optColorMask.Enabled = index > -1
        txtNX.Enabled = index > -1
        txtNY.Enabled = index > -1
        btnNewLayer.Enabled = index > -1

        ' Lowered before the layer list is selected, so that the selection change can load the
        ' first layer through lstDrawingOrder_SelectedIndexChanged, which checks only
        ' is_changing_layer.
        is_changing_template = False

        'Set selected layer (from order)
        If lstDrawingOrder.Items.Count > 0 Then
            lstDrawingOrder.SelectedIndex = 0
        End If
        ' The three layer buttons need a selected layer; lstDrawingOrder_SelectedIndexChanged then
        ' narrows Up and Down by position.
        btnLayerDown.Enabled = lstDrawingOrder.SelectedIndex > -1
        btnLayerUp.Enabled = lstDrawingOrder.SelectedIndex > -1
        btnRemoveLayer.Enabled = lstDrawingOrder.SelectedIndex > -1
        If lstDrawingOrder.SelectedIndex = -1 Then
            'Disable associated part from layer
            is_changing_layer = True
            txtLayerKey.Text = ""
            txtLayerDescription.Text = ""
            cmbAssociatedPart.SelectedIndex = 0
            is_changing_layer = False
        End If

        'Refresh image
        RefreshGUI("frmTemplates.SelectTemplate")
    End Sub
    '-----------------------------------------------------------------------------------------------------------
    '------------------------------------------------- REFRESH GUI ---------------------------------------------
    '-----------------------------------------------------------------------------------------------------------
    Private Sub RefreshGUI(origin As String)

        'Get bitmap from picture box
        Dim canvas_template As Image = picTemplateProperties.Image

        'Create graphics
        Dim g As Graphics

        'Transform it in a graphics object
        g = Graphics.FromImage(canvas_template)

        'Clear previous stuff
        Dim r As New Rectangle(0, 0, canvas_template.Width, canvas_template.Height)
        ' Wipes the whole canvas. Templates are then painted in passes so later ones sit on top:
        ' removed ones first, then the other visible ones, and the selected one last, so its red
        ' border is not covered.
        g.FillRectangle(New SolidBrush(SystemColors.Control), r)

        'Draw non-selected, removed templates
        If chkDisplayRemoved.Checked Then
            ' Removed templates appear only while chkDisplayRemoved is checked, and DrawTemplate
            ' crosses them out.
            For t = 0 To changes_in_templates.Count - 1
                If changes_in_templates(t).HasBeenDeleted Then
                    If Not t = cmbTemplates.SelectedIndex Then
                        DrawTemplate(g, t, False, True)
                    End If
                End If
            Next
        End If

        'Draw non-selected, non-removed templates
        For t = 0 To changes_in_templates.Count - 1
            If Not t = cmbTemplates.SelectedIndex And Not changes_in_templates(t).HasBeenDeleted Then
                DrawTemplate(g, t, False, False)
            End If
        Next

        'Draw selected template, first if it is not removed, then if it is
        If Not cmbTemplates.SelectedIndex = -1 Then
            ' A removed selected template is drawn only while removed ones are shown; otherwise
            ' the canvas shows no selection.
            If changes_in_templates(cmbTemplates.SelectedIndex).HasBeenDeleted And chkDisplayRemoved.Checked Then
                DrawTemplate(g, cmbTemplates.SelectedIndex, True, True)
            ElseIf Not changes_in_templates(cmbTemplates.SelectedIndex).HasBeenDeleted Then
                DrawTemplate(g, cmbTemplates.SelectedIndex, True, False)
            End If
        End If

        'Dispose graphics
        g.Dispose()

        'Refresh GUI
        picTemplateProperties.Refresh()

        'Refresh warnings
        RefreshWarnings()
    End Sub

    ''' <summary>
    ''' Recomputes every warning and the button state from changes_in_templates alone, so it can run
    ''' after any edit. enable_apply_button becomes true as soon as any record differs from its
    ''' loaded state, and duplicated_key becomes true on a template key clash, the one condition
    ''' that disables Done.
    ''' </summary>
    Private Sub RefreshWarnings()

        ' Template groups need a selected template; the layer boxes need a selected layer.
        cmbTemplates.Enabled = cmbTemplates.SelectedIndex > -1
        grpTemplateProperties.Enabled = cmbTemplates.SelectedIndex > -1
        grpEditorPlacement.Enabled = cmbTemplates.SelectedIndex > -1
        grpSets.Enabled = cmbTemplates.SelectedIndex > -1
        grpDrawingOrder.Enabled = cmbTemplates.SelectedIndex > -1
        txtLayerKey.Enabled = lstDrawingOrder.SelectedIndex > -1
        txtLayerDescription.Enabled = lstDrawingOrder.SelectedIndex > -1
        cmbAssociatedPart.Enabled = lstDrawingOrder.SelectedIndex > -1

        Dim enable_apply_button As Boolean = False
        Dim duplicated_key As Boolean = False
        Dim warnings As New Text.StringBuilder
        Dim warning_count As Integer = 0

        ' Each record matches at most one case: new and kept, existing and deleted, or existing
        ' and kept. A new record that was deleted again matches none and counts as no change.
        For Each t In changes_in_templates
            'Check if new template has been created
            If t.IsNew And Not t.HasBeenDeleted Then
                enable_apply_button = True

            ElseIf t.HasBeenDeleted And Not t.IsNew Then
                enable_apply_button = True
                warning_count += 1
                warnings.AppendLine(warning_count.ToString + ".You've deleted the template " + t.NewName + ". If you click ''Apply and close'', the resources associated with this template will be permanently removed from your resource folder.")
                'Check if any change has occured
            ElseIf Not t.IsNew And Not t.HasBeenDeleted Then
                enable_apply_button = enable_apply_button Or Not t.NewKey = t.InitialKey
                enable_apply_button = enable_apply_button Or Not t.NewName = t.InitialName
                enable_apply_button = enable_apply_button Or Not t.NewColoring = t.InitialColoring
                enable_apply_button = enable_apply_button Or Not t.NewNumExport = t.InitialNumExport
                enable_apply_button = enable_apply_button Or Not t.NewRect = t.InitialRect
                ' GetResourceCount is called with no template argument; the resource warnings
                ' below appear only when it returns more than zero.
                Dim resource_count As Integer = generatorDatabase.GetResourceCount()
                'Warning if nx or ny = 0
                If t.NewNumExport.X = 0 Or t.NewNumExport.Y = 0 Then
                    warning_count += 1
                    If t.NewNumExport.X = 0 And t.NewNumExport.Y = 0 Then
                        warnings.AppendLine(warning_count.ToString + ". Template " + t.NewName + " : The number of export elements is 0×0. You need at least 1×1 element to be able to export your spritesheets.")
                    ElseIf t.NewNumExport.X = 0 Then
                        warnings.AppendLine(warning_count.ToString + ". Template " + t.NewName + " : The number of export elements is 0 horizontally. You need at least 1 element to be able to export your spritesheet.")
                    Else
                        warnings.AppendLine(warning_count.ToString + ". Template " + t.NewName + " : The number of export elements is 0 vertically. You need at least 1 element to be able to export your spritesheet.")
                    End If
                End If
                'Warning if width and height = 0
                If t.NewRect.Width = 0 Or t.NewRect.Height = 0 Then
                    warning_count += 1
                    If t.NewRect.Width = 0 And t.NewRect.Height = 0 Then
                        warnings.AppendLine(warning_count.ToString + ". Template " + t.NewName + " : The width and height of the template are equal to zero.")
                    ElseIf t.NewRect.Width = 0 Then
                        warnings.AppendLine(warning_count.ToString + ". Template " + t.NewName + " : The width of the template is equal to zero.")
                    Else
                        warnings.AppendLine(warning_count.ToString + ". Template " + t.NewName + " : The height of the template is equal to zero.")
                    End If
                End If
                'Warning if resources will be deleted
                If Not t.NewRect.Width = t.InitialRect.Width Or Not t.NewRect.Height = t.InitialRect.Height Then
                    If resource_count > 0 Then
                        'Warning if subfiles will be deleted
                        warning_count += 1
                        warnings.AppendLine(warning_count.ToString + ". Template " + t.NewName + " : The dimensions have been changed. If you click ''Apply and close'', the subfiles resources associated with this template will be permanently removed from your resource folder. Click Cancel to forfeit all changes.")
                    End If
                End If
                'Warning if the color mode is changed
                If Not t.NewColoring = t.InitialColoring Then
                    enable_apply_button = True
                    If resource_count > 0 Then
                        'Warning if mask/file will be deleted
                        warning_count += 1
                        If t.InitialColoring = genTemplate.COLOR_MODE.Files Then
                            warnings.AppendLine(warning_count.ToString + ". Template " + t.NewName + " : The color mode has been changed from Subfiles to Mask. If you click ''Apply and close'', the subfiles resources associated with this template will be permanently removed from your resource folder. Click Cancel to forfeit all changes.")
                        Else
                            warnings.AppendLine(warning_count.ToString + ". Template " + t.NewName + " : The color mode has been changed from Mask to Subfiles. If you click ''Apply and close'', the mask resources associated with this template will be permanently removed from your resource folder. Click Cancel to forfeit all changes.")
                        End If
                    End If
                End If

                'Detect layers with duplicate keys
                Dim layer_key_list As New List(Of String)
                Dim associated_warnings As New List(Of String)
                For Each l In t.Layers
                    'Check if the key has already been met
                    If Not l.HasBeenDeleted Then
                        If Not layer_key_list.Contains(l.NewKey) Then
                            layer_key_list.Add(l.NewKey)
                        Else
                            'The second occurence of the current key needs a warning.
                            If Not associated_warnings.Contains(l.NewKey) Then
                                associated_warnings.Add(l.NewKey)
                                warning_count += 1
                                warnings.AppendLine(warning_count.ToString + ". Layer " + l.NewKey + " is drawn several times in template " + t.NewName + ". This shouldn't be correct.")
                            End If

                        End If
                    End If

                    ' A new layer that was deleted again falls to the last branch, where it counts
                    ' as a change only if its New values were edited away from its Initial ones.
                    If l.IsNew And Not l.HasBeenDeleted Then
                        enable_apply_button = True
                    ElseIf l.HasBeenDeleted And Not l.IsNew Then
                        enable_apply_button = True
                        warning_count += 1
                        warnings.AppendLine(warning_count.ToString + ". Layer " + l.NewKey + " from template " + t.NewName + " has been deleted. If you click ""Apply and close"", all corresponding resources will be removed.")
                    Else
                        enable_apply_button = enable_apply_button Or Not l.NewKey = l.InitialKey
                        enable_apply_button = enable_apply_button Or Not l.NewDesc = l.InitialDesc
                        enable_apply_button = enable_apply_button Or Not l.NewPart = l.InitialPart
                    End If
                Next

                'Check if the layer order has changed
                If Not t.InitialLayers.Count = t.Layers.Count Then
                    enable_apply_button = True
                Else
                    For l = 0 To t.InitialLayers.Count - 1
                        If Not t.InitialLayers(l) = t.Layers(l).NewKey Then
                            enable_apply_button = True
                        End If
                    Next
                End If

            End If
        Next

        'Check duplicated keys
        Dim original_keys As New List(Of String)
        ' Keys as loaded, including those of deleted templates, since such a key still belongs to
        ' the database until Apply runs.
        For Each t_original In changes_in_templates
            If Not t_original.IsNew Then
                If Not original_keys.Contains(t_original.InitialKey) Then
                    original_keys.Add(t_original.InitialKey)
                End If
            End If
        Next
        Dim new_keys As New List(Of String)
        Dim duplicated_keys_already As New List(Of String)
        For Each t_current In changes_in_templates
            If Not t_current.HasBeenDeleted Then

                ' A template that took another template's loaded key is reported once per key.
                ' Example: TPL1 and TPL2 loaded, TPL2 renamed to TPL1 warns even when TPL1 is
                ' deleted. A template keeping its own loaded key goes to the other branch.
                If original_keys.Contains(t_current.NewKey) And Not t_current.InitialKey = t_current.NewKey Then
                    If Not duplicated_keys_already.Contains(t_current.NewKey) Then
                        duplicated_key = True
                        warning_count += 1
                        warnings.AppendLine(warning_count.ToString + ". /!\ Key " + t_current.NewKey + " was used by another template. You cannot use former name as long as they have not been completely removed with ''Apply and close''.")
                        duplicated_keys_already.Add(t_current.NewKey)
                    End If
                Else
                    ' new_keys catches clashes among the remaining keys, such as two new templates
                    ' both keyed A; duplicated_keys_already stops a third copy from adding another
                    ' warning.
                    If Not new_keys.Contains(t_current.NewKey) Then
                        new_keys.Add(t_current.NewKey)
                    Else
                        If Not duplicated_keys_already.Contains(t_current.NewKey) Then
                            duplicated_keys_already.Add(t_current.NewKey)
                            duplicated_key = True
                            warning_count += 1
                            warnings.AppendLine(warning_count.ToString + ". /!\ Key " + t_current.NewKey + " is duplicated. Each key must be different to allow the save of your changes.")
                        End If
                    End If
                End If
            End If
        Next

        'Check overlaps
        For a = 0 To changes_in_templates.Count - 2
            ' Each unordered pair of non-deleted templates is tested once, n(n-1)/2 tests, e.g. 3
            ' pairs for 3 templates; an overlap only adds a warning.
            For b = a + 1 To changes_in_templates.Count - 1
                If Not (changes_in_templates(a).HasBeenDeleted Or changes_in_templates(b).HasBeenDeleted) Then
                    If Overlap(changes_in_templates(a).NewRect, changes_in_templates(b).NewRect) Then
                        warning_count += 1
                        warnings.AppendLine(warning_count.ToString + ". Templates " + changes_in_templates(a).NewName + " and " + changes_in_templates(b).NewName + " are overlapping.")
                    End If
                End If
            Next
        Next

        'Refresh warning message
        If warning_count > 0 Then
            txtWarnings.Text = warnings.ToString
        Else
            txtWarnings.Text = "No warnings."
        End If

        'Refresh button state
        btnDone.Enabled = Not duplicated_key
        ' A key clash disables Done without hiding it. When nothing differs from the loaded state,
        ' Done is hidden and Cancel becomes a plain Close whose Tag tells FormClosing not to ask
        ' for confirmation.
        If enable_apply_button Then
            btnDone.Visible = True
            btnCancel.Text = "Discard changes"
            btnCancel.Tag = "Discard"
        Else
            btnDone.Visible = False
            btnCancel.Text = "Close"
            btnCancel.Tag = "Close"
        End If

    End Sub

    ''' <summary>
    ''' Paints one template at its half-scale rectangle. The fill shows state: pinkish when hovered,
    ''' bluish when selected, a mix of both when both, the control colour otherwise. Removed
    ''' templates get two diagonals, and the selected one a 3-pixel red border in place of the
    ''' 1-pixel black one.
    ''' </summary>
    Private Sub DrawTemplate(ByRef g As Graphics, index As Integer, selected As Boolean, removed As Boolean)
        Dim template_name As String = changes_in_templates(index).NewName
        Dim template_rect As Rectangle = changes_in_templates(index).ReducedRect

        'Create background
        If prop_mouseoverTemplate.Contains(index) Then
            If selected Then
                g.FillRectangle(New SolidBrush(Color.FromArgb(225, 192, 225)), template_rect)
            Else
                g.FillRectangle(New SolidBrush(Color.FromArgb(225, 192, 192)), template_rect)
            End If
        Else
            If selected Then
                g.FillRectangle(New SolidBrush(Color.FromArgb(192, 192, 225)), template_rect)
            Else
                g.FillRectangle(New SolidBrush(SystemColors.Control), template_rect)
            End If
        End If


        'Create removed lines
        If removed Then
            g.DrawLine(Pens.Black, New Point(template_rect.X, template_rect.Y), New Point(template_rect.X + template_rect.Width, template_rect.Y + template_rect.Height))
            g.DrawLine(Pens.Black, New Point(template_rect.X, template_rect.Y + template_rect.Height), New Point(template_rect.X + template_rect.Width, template_rect.Y))
        End If

        'Put border
        If selected Then
            g.DrawRectangle(New Pen(New SolidBrush(Color.Red), 3), template_rect)
        Else
            g.DrawRectangle(New Pen(New SolidBrush(Color.Black), 1), template_rect)
        End If

        'Draw text
        Dim center As New StringFormat : center.LineAlignment = StringAlignment.Center : center.Alignment = StringAlignment.Center
        ' The name is centred both ways inside the reduced rectangle, in the form's font.
        g.DrawString(template_name, Font, New SolidBrush(Color.Black), template_rect, center)
    End Sub

    '-----------------------------------------------------------------------------------------------------------
    '----------------------------------------------- GUI EVENTS ------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------
    Private is_changing_template As Boolean = False
    ''' <summary>
    ''' Together with is_changing_template, raised while code sets layer controls itself, so the
    ''' layer handlers skip writing those values back into the records.
    ''' </summary>
    Private is_changing_layer As Boolean = False
    ''' <summary>
    ''' Last cursor position over the picture box in canvas pixels; set to -1 when the cursor leaves
    ''' so no rectangle matches.
    ''' </summary>
    Private mouseX As Integer
    Private mouseY As Integer
    Private counter_log_frommove As Boolean = False
    ''' <summary>
    ''' Loads the selected layer into the layer boxes. is_changing_layer is raised so these
    ''' assignments do not fire txtLayerKey_TextChanged and the other layer handlers, which would
    ''' write the same values back.
    ''' </summary>
    Private Sub lstDrawingOrder_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstDrawingOrder.SelectedIndexChanged
        If is_changing_layer = False Then
            Dim selected_template As Integer = cmbTemplates.SelectedIndex
            Dim selected_layer As Integer = lstDrawingOrder.SelectedIndex
            is_changing_layer = True
            'Get layer information
            If selected_layer > -1 And selected_template > -1 Then
                is_changing_template = True
                'Change layer key information
                txtLayerKey.Text = changes_in_templates(selected_template).Layers(selected_layer).NewKey
                'Change layer description
                txtLayerDescription.Text = changes_in_templates(selected_template).Layers(selected_layer).NewDesc
                'Change associated part
                Dim selected_part As String = changes_in_templates(selected_template).Layers(selected_layer).NewPart
                ' An empty part maps to the placeholder at index 0.
                If selected_part = "" Then
                    cmbAssociatedPart.SelectedIndex = 0
                Else
                    cmbAssociatedPart.SelectedItem = selected_part
                End If
                'Set Delete/Restore buton
                If Not changes_in_templates(selected_template).Layers(selected_layer).HasBeenDeleted Then
                    ' One button both deletes and restores; its text shows which action the next
                    ' click takes.
                    btnRemoveLayer.Text = "x"
                Else
                    btnRemoveLayer.Text = "*"
                End If
                'Layer up and down
                btnLayerUp.Enabled = selected_layer > 0
                btnLayerDown.Enabled = selected_layer < lstDrawingOrder.Items.Count - 1
                is_changing_template = False
                'No layer is selected
            Else
                txtLayerKey.Text = ""
                txtLayerKey.Enabled = False
                txtLayerDescription.Text = ""
                txtLayerDescription.Enabled = False
                cmbAssociatedPart.Enabled = False
            End If
            is_changing_layer = False
        End If

    End Sub

    ''' <summary>
    ''' Redraws only when the set of hovered templates changes. Example: [1] to [1, 3] differs in
    ''' count; [1] to [3] has equal counts, and Except finds 1 missing. TemplatesUnderMouse adds
    ''' each index once, so equal counts plus an empty Except mean equal sets.
    ''' </summary>
    Private Sub picTemplateProperties_MouseMove(sender As Object, e As MouseEventArgs) Handles picTemplateProperties.MouseMove
        mouseX = e.X
        mouseY = e.Y
        'Refresh gui only if list member change is found
        Dim initial As List(Of Integer) = prop_mouseoverTemplate
        prop_mouseoverTemplate = TemplatesUnderMouse()
        If initial.Count = prop_mouseoverTemplate.Count Then

            If initial.Except(prop_mouseoverTemplate).Any Then
                RefreshGUI("frmTemplates.picTemplateProperties_MouseMove")
            End If
        Else
            RefreshGUI("frmTemplates.picTemplateProperties_MouseMove")
        End If

    End Sub

    ''' <summary>
    ''' Hit test against the half-scale rectangles with edges included, so a point on a border
    ''' shared by two templates hits both. Removed templates count only while they are displayed.
    ''' </summary>
    Private Function TemplatesUnderMouse() As List(Of Integer)
        Dim t_mouseover As New List(Of Integer)

        For i = 0 To changes_in_templates.Count - 1
            Dim current_rect As Rectangle = changes_in_templates(i).ReducedRect
            If Not (changes_in_templates(i).HasBeenDeleted And Not chkDisplayRemoved.Checked) Then
                If mouseX >= current_rect.X And mouseX <= current_rect.X + current_rect.Width Then
                    If mouseY >= current_rect.Y And mouseY <= current_rect.Y + current_rect.Height Then
                        t_mouseover.Add(i)
                    End If
                End If
            End If
        Next

        Return t_mouseover
    End Function

    ''' <summary>
    ''' SelectTemplate sets SelectedIndex itself under the guard, so only user selections get
    ''' through.
    ''' </summary>
    Private Sub cmbTemplates_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbTemplates.SelectedIndexChanged
        If is_changing_template = False Then
            SelectTemplate(cmbTemplates.SelectedIndex)
        End If
    End Sub

    ''' <summary>
    ''' Each property box routes to ChangeTemplateProperties, which rereads all of them; the guard
    ''' skips the calls caused by SelectTemplate filling the boxes.
    ''' </summary>
    Private Sub txtName_TextChanged(sender As Object, e As EventArgs) Handles txtName.TextChanged
        If is_changing_template = False Then
            ChangeTemplateProperties()
        End If
    End Sub

    Private Sub txtKey_TextChanged(sender As Object, e As EventArgs) Handles txtKey.TextChanged
        If is_changing_template = False Then
            ChangeTemplateProperties()
        End If
    End Sub

    Private Sub txtX_TextChanged(sender As Object, e As EventArgs) Handles txtX.TextChanged
        If is_changing_template = False Then
            ChangeTemplateProperties()
        End If
    End Sub

    Private Sub txtY_TextChanged(sender As Object, e As EventArgs) Handles txtY.TextChanged
        If is_changing_template = False Then
            ChangeTemplateProperties()
        End If
    End Sub

    Private Sub txtWidth_TextChanged(sender As Object, e As EventArgs) Handles txtWidth.TextChanged
        If is_changing_template = False Then
            ChangeTemplateProperties()
        End If
    End Sub

    Private Sub txtHeight_TextChanged(sender As Object, e As EventArgs) Handles txtHeight.TextChanged
        If is_changing_template = False Then
            ChangeTemplateProperties()
        End If
    End Sub

    Private Sub txtNX_TextChanged(sender As Object, e As EventArgs) Handles txtNX.TextChanged
        If is_changing_template = False Then
            ChangeTemplateProperties()
        End If
    End Sub

    Private Sub txtNY_TextChanged(sender As Object, e As EventArgs) Handles txtNY.TextChanged
        If is_changing_template = False Then
            ChangeTemplateProperties()
        End If
    End Sub

    ''' <summary>
    ''' Only the mask option has a handler: checking either option changes optColorMask, so one
    ''' event covers both.
    ''' </summary>
    Private Sub optColorMask_CheckedChanged(sender As Object, e As EventArgs) Handles optColorMask.CheckedChanged
        If is_changing_template = False Then
            ChangeTemplateProperties()
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the selected record's editable fields from every property box, whichever box
    ''' changed, then stores the copy back and refreshes warnings and canvas. The guard stays raised
    ''' while the combo item is rewritten and focus is restored, so those steps cannot re-enter
    ''' through the property handlers or cmbTemplates_SelectedIndexChanged.
    ''' </summary>
    Private Sub ChangeTemplateProperties()
        is_changing_template = True
        'Change template properties according to the textbox
        Dim selected_template As Integer = cmbTemplates.SelectedIndex

        If selected_template > -1 Then
            Dim current_template As TemplateChange
            current_template = changes_in_templates(cmbTemplates.SelectedIndex)
            'Change template name and sync cmbTemplates
            Dim new_name As String = Trim(txtName.Text)
            ' A blank name is stored as this placeholder while the box stays blank, so an edit
            ' cannot leave the record without a name.
            If new_name = "" Then
                new_name = "Non-empty name"
            End If
            If Not new_name = current_template.NewName Then
                ' The caret position is saved around the item rewrite and the Focus call and put
                ' back afterwards, so typing continues at the same place.
                Dim pos As Integer = txtName.SelectionStart
                cmbTemplates.Items(selected_template) = "[" + current_template.NewKey + "] - " + new_name
                txtName.Focus()
                txtName.SelectionStart = pos
            End If
            'Change template key (generate one if empty) and sync cmbTemplates
            Dim new_key As String = Trim(txtKey.Text)


            ' A blank key is replaced by a generated TPL key, which is stored and shown in the
            ' combo item but not written into the box.
            If new_key = "" Then
                new_key = GetAvailableTemplateKey(current_template.NewKey)
            End If
            If Not new_key = current_template.NewKey Then
                Dim pos As Integer = txtKey.SelectionStart
                cmbTemplates.Items(selected_template) = "[" + new_key + "] - " + current_template.NewName
                txtKey.Focus()
                txtKey.SelectionStart = pos
            End If

            'Propagate change from name and key to current_template
            current_template.NewName = new_name
            current_template.NewKey = new_key

            'Change numerical properties (number of sets and screen location)
            current_template.NewNumExport.X = CInt(Val(txtNX.Text))
            current_template.NewNumExport.Y = CInt(Val(txtNY.Text))
            current_template.NewRect.X = CInt(Val(txtX.Text))
            current_template.NewRect.Y = CInt(Val(txtY.Text))
            current_template.NewRect.Width = CInt(Val(txtWidth.Text))
            current_template.NewRect.Height = CInt(Val(txtHeight.Text))
            current_template.ReducedRect.X = CInt(Int(current_template.NewRect.X * 0.5))
            current_template.ReducedRect.Y = CInt(Int(current_template.NewRect.Y * 0.5))
            current_template.ReducedRect.Width = CInt(Int(current_template.NewRect.Width * 0.5))
            current_template.ReducedRect.Height = CInt(Int(current_template.NewRect.Height * 0.5))

            'Change coloring
            If optColorMask.Checked Then
                current_template.NewColoring = genTemplate.COLOR_MODE.Mask
            Else
                current_template.NewColoring = genTemplate.COLOR_MODE.Files
            End If

            'Reapply current_template to changes_in_template
            changes_in_templates.RemoveAt(selected_template)
            changes_in_templates.Insert(selected_template, current_template)

        End If

        is_changing_template = False
        RefreshWarnings()
        RefreshGUI("frmTemplates.ChangeTemplateProperties")
    End Sub

    ''' <summary>
    ''' Indices into changes_in_templates under the cursor, as last computed by TemplatesUnderMouse;
    ''' DrawTemplate uses it for the hover fill and MouseClick for selection.
    ''' </summary>
    Private prop_mouseoverTemplate As New List(Of Integer)
    Private prop_selectedTemplate_onClick As String = ""

    ''' <summary>
    ''' Moves the stored position off the canvas and clears the hover list, redrawing only if
    ''' something was highlighted.
    ''' </summary>
    Private Sub picTemplateProperties_MouseLeave(sender As Object, e As EventArgs) Handles picTemplateProperties.MouseLeave
        mouseX = -1
        mouseY = -1
        If prop_mouseoverTemplate.Count > 0 Then
            prop_mouseoverTemplate = New List(Of Integer)
            RefreshGUI("frmTemplates.picTemplateProperties_MouseLeave")
        End If
    End Sub

    ''' <summary>
    ''' A click selects a template only when exactly one lies under the cursor; on a shared border
    ''' or on empty canvas nothing is selected and the template items of the menu are hidden. The
    ''' menu labels name the template and say whether Remove or Restore applies.
    ''' </summary>
    Private Sub picTemplateProperties_MouseClick(sender As Object, e As MouseEventArgs) Handles picTemplateProperties.MouseClick
        If prop_mouseoverTemplate.Count = 1 Then
            SelectTemplate(prop_mouseoverTemplate(0))
            mnuDuplicateTemplate.Text = "&Duplicate template " + changes_in_templates(prop_mouseoverTemplate(0)).NewName
            If changes_in_templates(prop_mouseoverTemplate(0)).HasBeenDeleted Then
                mnuDeleteTemplate.Text = "&Restore template " + changes_in_templates(prop_mouseoverTemplate(0)).NewName
            Else
                mnuDeleteTemplate.Text = "&Remove template " + changes_in_templates(prop_mouseoverTemplate(0)).NewName
            End If
            mnuDeleteTemplate.Visible = True
            mnuDuplicateTemplate.Visible = True
        Else
            mnuDeleteTemplate.Visible = False
            mnuDuplicateTemplate.Visible = False
        End If
        ' Only a right click opens the context menu, at the screen cursor position; a left click
        ' still selects.
        If e.Button = MouseButtons.Right Then
            mnuContext.Show(Cursor.Position)
        End If
    End Sub

    ''' <summary>
    ''' Acts on cmbTemplates.SelectedIndex, which MouseClick has just set to the clicked template.
    ''' Deleting only toggles the flag, so the record keeps its index and a second click restores
    ''' it; btnDone_Click carries out the deletion.
    ''' </summary>
    Private Sub mnuDeleteTemplate_Click(sender As Object, e As EventArgs) Handles mnuDeleteTemplate.Click
        'Set "HasBeenDeleted" to true or false, depending on delete/undelete
        Dim selected_template As Integer = cmbTemplates.SelectedIndex

        If selected_template > -1 Then
            Dim current_template As TemplateChange
            current_template = changes_in_templates(selected_template)

            'Toggle HasBeenDeleted
            current_template.HasBeenDeleted = Not current_template.HasBeenDeleted

            'Reapply current_template to changes_in_template
            changes_in_templates.RemoveAt(selected_template)
            changes_in_templates.Insert(selected_template, current_template)

            If changes_in_templates(selected_template).HasBeenDeleted Then
                ' The combo label mirrors the flag with a prefix, as the drawing order list does
                ' for layers.
                cmbTemplates.Items(selected_template) = "{Removed} [" + changes_in_templates(selected_template).NewKey + "] - " + changes_in_templates(selected_template).NewName
                AddLog(LOG_FILE.Category, "Template removed: " + changes_in_templates(selected_template).NewKey)
            Else
                cmbTemplates.Items(selected_template) = "[" + changes_in_templates(selected_template).NewKey + "] - " + changes_in_templates(selected_template).NewName
                AddLog(LOG_FILE.Category, "Template restored: " + changes_in_templates(selected_template).NewKey)
            End If
        End If

        RefreshGUI("frmTemplates.mnuDeleteTemplate_Click")
        RefreshWarnings()
    End Sub

    ''' <summary>
    ''' Adds a 144 by 144 template in Mask mode with 1 by 1 export elements, placed by
    ''' GetNewTemplateCoordinates next to the existing ones. Initial and New fields are equal, so
    ''' only IsNew marks it as a change; its folder and database entry are created by btnDone_Click.
    ''' </summary>
    Private Sub mnuNewTemplate_Click(sender As Object, e As EventArgs) Handles mnuNewTemplate.Click
        'Create default element
        Dim new_template_key As String = GetAvailableTemplateKey()

        Dim new_coord As Point = GetNewTemplateCoordinates(144, 144)

        Dim new_element As TemplateChange
        new_element.IsNew = True
        new_element.HasBeenDeleted = False
        new_element.InitialKey = new_template_key
        new_element.NewKey = new_template_key
        new_element.InitialName = "New template " + new_template_key
        new_element.NewName = "New template " + new_template_key
        new_element.InitialColoring = genTemplate.COLOR_MODE.Mask
        new_element.NewColoring = genTemplate.COLOR_MODE.Mask
        new_element.InitialNumExport = New Point(1, 1)
        new_element.NewNumExport = New Point(1, 1)
        new_element.InitialRect = New Rectangle(new_coord.X, new_coord.Y, 144, 144)
        new_element.NewRect = New Rectangle(new_coord.X, new_coord.Y, 144, 144)
        ' Half of 144 is 72, the same halving ReducedRect follows elsewhere.
        new_element.ReducedRect = New Rectangle(CInt(Int(new_coord.X * 0.5)), CInt(Int(new_coord.Y * 0.5)), 72, 72)
        new_element.Layers = New List(Of LayerChange)
        new_element.InitialLayers = New List(Of String)

        'Add new element into list
        changes_in_templates.Add(new_element)

        'Add to template selector
        cmbTemplates.Items.Add("[" + new_element.NewKey + "] - " + new_element.NewName)
        AddLog(LOG_FILE.Category, "New template: " + new_element.NewKey)

        'Select new template
        SelectTemplate(changes_in_templates.Count - 1)

        'Refresh warnings
        RefreshWarnings()
    End Sub

    ''' <summary>
    ''' Only closes; the discard confirmation lives in FormClosing, so closing from the title bar
    ''' asks too.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies every recorded change. Both writers are opened first; if either is Nothing,
    ''' ErrorSavingDatabase is called and the database is left as it is. Otherwise the template list
    ''' is cleared and every kept template is created again from its New values, after the calls
    ''' that carry key changes, resource removals and layer changes for templates that existed
    ''' before.
    ''' </summary>
    Private Sub btnDone_Click(sender As Object, e As EventArgs) Handles btnDone.Click
        'Create streamwriters
        Dim template_dat As IO.StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() + "template.dat")
        Dim resources_dat As IO.StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() + "resources.dat")

        If template_dat IsNot Nothing And resources_dat IsNot Nothing Then

            AddLog(LOG_FILE.Category, "-------------------------------------------")
            AddLog(LOG_FILE.Category, "Applying all changes.")

            'Apply changes to the template database
            generatorDatabase.ClearTemplates()

            ' The progress bar counts one step per record, deleted and new ones included.
            loadingForm = New frmLoading()
            loadingForm.InitializeForm(Me, "Saving template changes...", changes_in_templates.Count)

            For Each t In changes_in_templates
                loadingForm.IncrementProgressBar()
                'remove element if it is not new and has been deleted
                If t.HasBeenDeleted And Not t.IsNew Then
                    ' Deleted templates are addressed by their loaded key; a new template that was
                    ' deleted again matches neither branch and is skipped.
                    generatorDatabase.DeleteTemplate(t.InitialKey)
                ElseIf Not t.HasBeenDeleted Then

                    'if template is new, create folder
                    If t.IsNew Then
                        ' A new template gets a folder under the resource folder, named after its
                        ' key.
                        If Not IO.Directory.Exists(GetResourceFolder() + t.NewKey) Then
                            IO.Directory.CreateDirectory(GetResourceFolder() + t.NewKey)
                        End If
                    Else
                        'Change key if keys are not the same
                        If Not t.InitialKey = t.NewKey Then
                            ' The key is changed first because every later call for this template,
                            ' for resources and layers alike, uses the new key.
                            generatorDatabase.ChangeTemplateKey(t.InitialKey, t.NewKey)
                        End If

                        'Remove unwanted resources from the resources database (coloring change or size change)
                        If Not t.InitialColoring = t.NewColoring Then
                            generatorDatabase.DeleteResourceFilesFromTemplate(t.NewKey)
                        Else
                            If Not t.InitialRect.Width = t.NewRect.Width Or Not t.InitialRect.Height = t.NewRect.Height Then
                                generatorDatabase.DeleteResourceFilesFromTemplate(t.NewKey)
                            End If
                        End If

                        'Handle layer modifications
                        For Each l In t.Layers
                            ' Layer calls find the layer by its loaded key. New layers need no
                            ' call here since AddLayer below includes them, and a new layer
                            ' deleted again is simply left out.
                            If l.HasBeenDeleted And Not l.IsNew Then
                                'Remove layer if it was not new and it is removed
                                generatorDatabase.DeleteTemplateLayer(t.NewKey, l.InitialKey)
                            ElseIf Not (l.IsNew Or l.HasBeenDeleted) Then
                                'Change layer key if it was not new and not removed and if the keys are not equal
                                If Not l.NewKey = l.InitialKey Then
                                    generatorDatabase.ModifyTemplateLayer(t.NewKey, l.InitialKey, l.NewKey)
                                End If
                            End If
                        Next

                    End If

                    'collect properties to create/modify template
                    Dim new_template As New genTemplate(t.NewKey, t.NewName, t.NewRect.Width, t.NewRect.Height)
                    ' The rebuilt template takes the edited name, size, position, colour mode and
                    ' export counts.
                    new_template.SetColorMode(t.NewColoring)
                    new_template.SetScreenLocation(t.NewRect.X, t.NewRect.Y)
                    new_template.SetElementsPerSheet(t.NewNumExport)

                    'Add drawing order if existing
                    For Each l In t.Layers
                        ' Layers are added in the list's current order, so moves made with Up and
                        ' Down become the drawing order.
                        If Not l.HasBeenDeleted Then
                            new_template.AddLayer(l.NewKey, l.NewDesc, l.NewPart)
                        End If
                    Next

                    'Create template if it does not exist
                    generatorDatabase.CreateTemplate(new_template)

                End If
            Next

            'Save
            loadingForm.ResetProgressBar("Database save...", 0)
            ' Both files are written only after every record has been processed.
            generatorDatabase.SaveTemplateDatabase(template_dat)
            generatorDatabase.SaveResourceDatabase(resources_dat)
            loadingForm.ResetProgressBar("Refresh...", 0)

            'Close table without any confirmation
            btnDone.Tag = "Saved"
            ' btnDone.Tag was set just above so that FormClosing, triggered by Me.Close, skips the
            ' discard question; the main form is reloaded before this form closes.
            mainForm.ReloadAll()
            loadingForm.Close()
            Me.Close()
        Else
            generatorDatabase.ErrorSavingDatabase()
        End If
    End Sub

    ''' <summary>
    ''' Writes the edited key into the selected layer and updates its list entry. The layer guard is
    ''' raised while the list item is rewritten and focus restored, so the list's selection handler
    ''' cannot reload the boxes meanwhile.
    ''' </summary>
    Private Sub txtLayerKey_TextChanged(sender As Object, e As EventArgs) Handles txtLayerKey.TextChanged
        If is_changing_layer = False Then
            Dim selected_t_index As Integer = cmbTemplates.SelectedIndex
            Dim selected_l_index As Integer = lstDrawingOrder.SelectedIndex
            'Change layer if properties are changing and if the selected template exists
            If selected_t_index > -1 And selected_l_index > -1 Then
                is_changing_layer = True
                Dim current_t As TemplateChange
                current_t = changes_in_templates(selected_t_index)
                Dim current_l As LayerChange
                current_l = current_t.Layers(selected_l_index)
                'Get the current key
                Dim new_key As String = Trim(txtLayerKey.Text)
                'Generate a unique key if necessary
                If new_key = "" Then
                    ' A blank key becomes the first free Layer_n, and the layer's own current key
                    ' counts as taken: layers Layer_1, Layer_2 and X being cleared give Layer_3.
                    new_key = GetAvailableLayerKey(selected_t_index)
                End If
                'Print changes in GUI and sync text changes only if the key has changed
                If Not new_key = current_l.NewKey Then
                    Dim pos As Integer = txtLayerKey.SelectionStart
                    lstDrawingOrder.Items(selected_l_index) = new_key
                    txtLayerKey.Focus()
                    txtLayerKey.SelectionStart = pos
                End If
                'Change current_l properties
                current_l.NewKey = new_key
                'Put back current_l into list
                current_t.Layers.RemoveAt(selected_l_index)
                ' current_t.Layers is the same List object the stored record holds, so the layer
                ' is already updated there; the record is still put back below.
                current_t.Layers.Insert(selected_l_index, current_l)
                'Put back current_t into list
                changes_in_templates.RemoveAt(selected_t_index)
                changes_in_templates.Insert(selected_t_index, current_t)
                is_changing_layer = False
                RefreshWarnings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Collects both loaded and edited keys, including those of removed templates, so a generated
    ''' key never matches a key a loaded template still holds. Example: TPL1 renamed to TPL5 plus
    ''' TPL2 gives the list TPL1, TPL5, TPL2, so the result is TPL3. own_key, the key that the
    ''' edited template holds, counts as free, so a blank key box keeps the key generated before.
    ''' </summary>
    Private Function GetAvailableTemplateKey(Optional own_key As String = "") As String
        'Get a list of existing keys and anticipate on deletions
        Dim key_list As New List(Of String)
        For Each t In changes_in_templates
            If Not key_list.Contains(t.InitialKey) Then
                key_list.Add(t.InitialKey)
            End If
            If Not key_list.Contains(t.NewKey) Then
                key_list.Add(t.NewKey)
            End If
        Next
        Dim generated_key As String

        'Create a key that is not already present
        Dim i As Integer = 1
        ' Counting restarts at 1 on every call, so the lowest free number is reused.
        Do
            generated_key = "TPL" + i.ToString
            i += 1
        Loop While key_list.Contains(generated_key) And generated_key <> own_key

        Return generated_key
    End Function

    ''' <summary>
    ''' Keys only need to differ within one template; keys of deleted layers count as taken, so
    ''' Layer_1 plus a deleted Layer_2 give Layer_3.
    ''' </summary>
    Private Function GetAvailableLayerKey(t_index As Integer) As String
        'Get windows information
        Dim t As TemplateChange = changes_in_templates(t_index)

        'Create list of keys
        Dim key_list As New List(Of String)
        For Each l In t.Layers
            key_list.Add(l.NewKey)
        Next
        'Create a key that is not already present
        Dim counter As Integer = 1
        Dim generated_key As String = "Layer_" + counter.ToString
        While key_list.Contains(generated_key)
            counter += 1
            generated_key = "Layer_" + counter.ToString
        End While
        Return generated_key
    End Function

    ''' <summary>
    ''' Appends a layer at the end of the drawing order, with its description equal to its key and
    ''' no part.
    ''' </summary>
    Private Sub btnNewLayer_Click(sender As Object, e As EventArgs) Handles btnNewLayer.Click
        Dim selected_t_index As Integer = cmbTemplates.SelectedIndex
        If selected_t_index > -1 Then
            'Get windows information
            Dim t As TemplateChange = changes_in_templates(selected_t_index)

            ' Raised while the list gets the new item, then lowered before the selection so that
            ' lstDrawingOrder_SelectedIndexChanged loads the new layer into the boxes.
            is_changing_layer = True

            'Create a key that is not already present
            Dim new_key As String = GetAvailableLayerKey(selected_t_index)
            'Create new layer
            Dim new_layer As LayerChange
            new_layer.IsNew = True
            new_layer.HasBeenDeleted = False
            new_layer.InitialDesc = new_key
            new_layer.NewDesc = new_key
            new_layer.InitialKey = new_key
            new_layer.NewKey = new_key
            new_layer.InitialPart = ""
            new_layer.NewPart = ""
            ' t.Layers is the same List object the stored record holds, so the layer lands there
            ' directly; the record is still put back below.
            t.Layers.Add(new_layer)
            'Reapply changes
            changes_in_templates.RemoveAt(selected_t_index)
            changes_in_templates.Insert(selected_t_index, t)
            lstDrawingOrder.Items.Add(new_key)
            is_changing_layer = False
            lstDrawingOrder.SelectedIndex = lstDrawingOrder.Items.Count - 1
            ' Focus goes to the key box so the generated key can be typed over at once.
            txtLayerKey.Select()
        End If
        'Refresh GUI
        RefreshWarnings()
    End Sub

    ''' <summary>
    ''' Toggles the deleted flag of the selected layer. The layer keeps its slot, so restoring puts
    ''' it back in the same drawing position; the list label and the button text flip with the flag.
    ''' </summary>
    Private Sub btnRemoveLayer_Click(sender As Object, e As EventArgs) Handles btnRemoveLayer.Click
        Dim selected_t_index As Integer = cmbTemplates.SelectedIndex
        Dim selected_l_index As Integer = lstDrawingOrder.SelectedIndex
        'Change any layer
        If selected_t_index > -1 And selected_l_index > -1 Then
            is_changing_layer = True
            Dim current_t As TemplateChange
            current_t = changes_in_templates(selected_t_index)
            Dim current_l As LayerChange
            current_l = current_t.Layers(selected_l_index)
            'Change layer status
            If current_l.HasBeenDeleted = True Then
                current_l.HasBeenDeleted = False
                lstDrawingOrder.Items(selected_l_index) = current_l.NewKey
                btnRemoveLayer.Text = "x"
            Else
                current_l.HasBeenDeleted = True
                lstDrawingOrder.Items(selected_l_index) = "{Removed} " + current_l.NewKey
                btnRemoveLayer.Text = "*"
            End If
            'Put back current_l into list
            current_t.Layers.RemoveAt(selected_l_index)
            current_t.Layers.Insert(selected_l_index, current_l)
            'Put back current_t into list
            changes_in_templates.RemoveAt(selected_t_index)
            changes_in_templates.Insert(selected_t_index, current_t)
            is_changing_layer = False
            RefreshWarnings()
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is the placeholder and stores an empty part; any other item stores its text as the
    ''' part name.
    ''' </summary>
    Private Sub cmbAssociatedPart_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmbAssociatedPart.SelectedIndexChanged
        If is_changing_layer = False Then
            Dim selected_t_index As Integer = cmbTemplates.SelectedIndex
            Dim selected_l_index As Integer = lstDrawingOrder.SelectedIndex
            'Change layer if properties are changing and if the selected template exists
            If selected_t_index > -1 And selected_l_index > -1 Then
                is_changing_layer = True
                Dim current_t As TemplateChange
                current_t = changes_in_templates(selected_t_index)
                Dim current_l As LayerChange
                current_l = current_t.Layers(selected_l_index)
                'Change current_l New part
                If cmbAssociatedPart.SelectedIndex = 0 Then
                    current_l.NewPart = ""
                Else
                    current_l.NewPart = cmbAssociatedPart.SelectedItem.ToString
                End If
                'Put back current_l into list
                current_t.Layers.RemoveAt(selected_l_index)
                current_t.Layers.Insert(selected_l_index, current_l)
                'Put back current_t into list
                changes_in_templates.RemoveAt(selected_t_index)
                changes_in_templates.Insert(selected_t_index, current_t)
                is_changing_layer = False
                RefreshWarnings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The description is stored as typed, without trimming, and may be empty, unlike the keys.
    ''' </summary>
    Private Sub txtLayerDescription_TextChanged(sender As Object, e As EventArgs) Handles txtLayerDescription.TextChanged
        If is_changing_layer = False Then
            Dim selected_t_index As Integer = cmbTemplates.SelectedIndex
            Dim selected_l_index As Integer = lstDrawingOrder.SelectedIndex
            'Change layer if properties are changing and if the selected template exists
            If selected_t_index > -1 And selected_l_index > -1 Then
                is_changing_layer = True
                Dim current_t As TemplateChange
                current_t = changes_in_templates(selected_t_index)
                Dim current_l As LayerChange
                current_l = current_t.Layers(selected_l_index)
                'Change current_l New description
                current_l.NewDesc = txtLayerDescription.Text
                'Put back current_l into list
                current_t.Layers.RemoveAt(selected_l_index)
                current_t.Layers.Insert(selected_l_index, current_l)
                'Put back current_t into list
                changes_in_templates.RemoveAt(selected_t_index)
                changes_in_templates.Insert(selected_t_index, current_t)
                is_changing_layer = False
                RefreshWarnings()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Asks for confirmation only when Cancel is in Discard mode, meaning RefreshWarnings found
    ''' changes, and Done has not saved; every other close goes through. Answering No cancels the
    ''' close and keeps all edits.
    ''' </summary>
    Private Sub frmTemplates_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        'If this is discard
        If btnCancel.Tag.ToString = "Discard" And btnDone.Tag Is Nothing Then
            'Open dialog to ask confirmation
            Dim responses As DialogResult
            Dim caption As String = "Discard all changes?"
            Dim message As String = "Are you sure you want to discard all your changes?"
            responses = MessageBox.Show(Me, message, caption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If responses = DialogResult.No Then
                e.Cancel = True
            Else
                e.Cancel = False
            End If
        Else
            e.Cancel = False
        End If
    End Sub

    ''' <summary>
    ''' Swaps the selected layer with the one above in both the list box and Layers, keeping the two
    ''' in the same order. The layer guard is raised so the selection change does not reload the
    ''' boxes, which already show the moved layer. Example: index 2 moves to 1 and the former index
    ''' 1 goes to 2.
    ''' </summary>
    Private Sub btnLayerUp_Click(sender As Object, e As EventArgs) Handles btnLayerUp.Click
        Dim t_index As Integer = cmbTemplates.SelectedIndex
        Dim l_index As Integer = lstDrawingOrder.SelectedIndex
        If t_index > -1 And l_index > 0 Then
            is_changing_layer = True
            Dim t_parent As TemplateChange = changes_in_templates(t_index)
            Dim l_orig As LayerChange = t_parent.Layers(l_index)
            Dim l_swap As LayerChange = t_parent.Layers(l_index - 1)

            Dim desc_orig As String = lstDrawingOrder.Items(l_index).ToString
            Dim desc_swap As String = lstDrawingOrder.Items(l_index - 1).ToString
            lstDrawingOrder.Items(l_index - 1) = desc_orig
            lstDrawingOrder.Items(l_index) = desc_swap

            ' Each slot is replaced by RemoveAt then Insert: after the first pair slot l_index-1
            ' holds the moved layer, after the second slot l_index holds the other.
            t_parent.Layers.RemoveAt(l_index - 1)
            t_parent.Layers.Insert(l_index - 1, l_orig)
            t_parent.Layers.RemoveAt(l_index)
            t_parent.Layers.Insert(l_index, l_swap)

            changes_in_templates.RemoveAt(t_index)
            changes_in_templates.Insert(t_index, t_parent)

            lstDrawingOrder.SelectedIndex = l_index - 1
            ' Up stays enabled only if a layer is still above; Down is always possible after a
            ' move up.
            btnLayerUp.Enabled = lstDrawingOrder.SelectedIndex > 0
            btnLayerDown.Enabled = True


            is_changing_layer = False
            RefreshWarnings()
        End If
    End Sub

    ''' <summary>
    ''' Mirror of btnLayerUp: the selected layer trades places with the one below, and the guard
    ''' again keeps the boxes from being reloaded.
    ''' </summary>
    Private Sub btnLayerDown_Click(sender As Object, e As EventArgs) Handles btnLayerDown.Click
        Dim t_index As Integer = cmbTemplates.SelectedIndex
        Dim l_index As Integer = lstDrawingOrder.SelectedIndex
        If t_index > -1 And l_index > -1 And l_index < lstDrawingOrder.Items.Count - 1 Then
            is_changing_layer = True
            Dim t_parent As TemplateChange = changes_in_templates(t_index)
            Dim l_orig As LayerChange = t_parent.Layers(l_index)
            Dim l_swap As LayerChange = t_parent.Layers(l_index + 1)

            Dim desc_orig As String = lstDrawingOrder.Items(l_index).ToString
            Dim desc_swap As String = lstDrawingOrder.Items(l_index + 1).ToString
            lstDrawingOrder.Items(l_index + 1) = desc_orig
            lstDrawingOrder.Items(l_index) = desc_swap

            t_parent.Layers.RemoveAt(l_index + 1)
            t_parent.Layers.Insert(l_index + 1, l_orig)
            t_parent.Layers.RemoveAt(l_index)
            t_parent.Layers.Insert(l_index, l_swap)

            changes_in_templates.RemoveAt(t_index)
            changes_in_templates.Insert(t_index, t_parent)

            lstDrawingOrder.SelectedIndex = l_index + 1
            btnLayerDown.Enabled = lstDrawingOrder.SelectedIndex < lstDrawingOrder.Items.Count - 1
            btnLayerUp.Enabled = True

            is_changing_layer = False
            RefreshWarnings()
        End If
    End Sub


    ''' <summary>
    ''' Creates a new template from the selected one's current edited values: same size, colour
    ''' mode, export counts and layers, but a fresh TPL key, a default name and a position from
    ''' GetNewTemplateCoordinates. Initial fields equal New ones, so only IsNew marks it as a
    ''' change.
    ''' </summary>
    Private Sub mnuDuplicateTemplate_Click(sender As Object, e As EventArgs) Handles mnuDuplicateTemplate.Click
        Dim selected_template As Integer = cmbTemplates.SelectedIndex
        If selected_template > -1 Then
            'Get a new template
            Dim new_template_key As String = GetAvailableTemplateKey()
            Dim parent_template As TemplateChange = changes_in_templates(selected_template)

            Dim new_coord As Point = GetNewTemplateCoordinates(parent_template.NewRect.Width, parent_template.NewRect.Height)

            'Create default element
            Dim new_template As TemplateChange
            new_template.IsNew = True
            new_template.HasBeenDeleted = False
            new_template.InitialKey = new_template_key
            new_template.NewKey = new_template_key
            new_template.InitialName = "New template " + new_template_key
            new_template.NewName = "New template " + new_template_key
            new_template.InitialColoring = parent_template.NewColoring
            new_template.NewColoring = parent_template.NewColoring
            new_template.InitialNumExport = parent_template.NewNumExport
            new_template.NewNumExport = parent_template.NewNumExport
            new_template.InitialRect = New Rectangle(new_coord.X, new_coord.Y, parent_template.NewRect.Width, parent_template.NewRect.Height)
            new_template.NewRect = New Rectangle(new_coord.X, new_coord.Y, parent_template.NewRect.Width, parent_template.NewRect.Height)
            new_template.ReducedRect.X = CInt(Int(new_template.NewRect.X * 0.5))
            new_template.ReducedRect.Y = CInt(Int(new_template.NewRect.Y * 0.5))
            new_template.ReducedRect.Width = CInt(Int(new_template.NewRect.Width * 0.5))
            new_template.ReducedRect.Height = CInt(Int(new_template.NewRect.Height * 0.5))
            new_template.Layers = New List(Of LayerChange)
            new_template.InitialLayers = New List(Of String)
            ' The layer list is a new List and LayerChange is a structure, so Add stores copies
            ' and later layer edits in either template do not reach the other. The copies keep
            ' their flags, and deleted ones are left out when btnDone_Click builds the template.
            For Each l In parent_template.Layers
                new_template.Layers.Add(l)
                new_template.InitialLayers.Add(l.NewKey)
            Next

            'Add new element into list
            changes_in_templates.Add(new_template)

            'Add to template selector
            cmbTemplates.Items.Add("[" + new_template.NewKey + "] - " + new_template.NewName)
            SelectTemplate(changes_in_templates.Count - 1)
            RefreshWarnings()
        End If
    End Sub

    ''' <summary>
    ''' Finds a spot for a rectangle of the given size touching an existing template, as close to
    ''' the canvas origin as possible. Around each non-deleted template it tries 12 positions: two
    ''' above, two to the right, two below and two to the left, aligned with either edge, plus the
    ''' four diagonal corners.
    ''' </summary>
    Private Function GetNewTemplateCoordinates(width As Integer, height As Integer) As Point
        Dim list_possibilities As New List(Of TemplateCoordPossibility)
        'Create a list of available coordinates
        For Each t In changes_in_templates
            If Not t.HasBeenDeleted Then
                Dim t_rect As Rectangle = t.NewRect

                Dim list_target_rect(11) As Rectangle
                'versions currentTemplate#
                list_target_rect(0) = New Rectangle(t_rect.X, t_rect.Y - height, width, height)
                list_target_rect(1) = New Rectangle(t_rect.X + t_rect.Width - width, t_rect.Y - height, width, height)
                list_target_rect(2) = New Rectangle(t_rect.X + t_rect.Width, t_rect.Y - height, width, height)

                list_target_rect(3) = New Rectangle(t_rect.X + t_rect.Width, t_rect.Y, width, height)
                list_target_rect(4) = New Rectangle(t_rect.X + t_rect.Width, t_rect.Y + t_rect.Height - height, width, height)

                list_target_rect(5) = New Rectangle(t_rect.X + t_rect.Width, t_rect.Y + t_rect.Height, width, height)
                list_target_rect(6) = New Rectangle(t_rect.X + t_rect.Width - width, t_rect.Y + t_rect.Height, width, height)

                list_target_rect(7) = New Rectangle(t_rect.X, t_rect.Y + t_rect.Height, width, height)
                list_target_rect(8) = New Rectangle(t_rect.X - width, t_rect.Y + t_rect.Height, width, height)

                list_target_rect(9) = New Rectangle(t_rect.X - width, t_rect.Y + t_rect.Height - height, width, height)
                list_target_rect(10) = New Rectangle(t_rect.X - width, t_rect.Y, width, height)
                list_target_rect(11) = New Rectangle(t_rect.X - width, t_rect.Y - height, width, height)
                For i = 0 To 11
                    ' Candidates with a negative X or Y are dropped, and each remaining one is
                    ' tested against every record, deleted ones included.
                    If list_target_rect(i).X >= 0 And list_target_rect(i).Y >= 0 Then
                        'Check it does not mesh with any change
                        Dim in_conflict As Boolean = False
                        For Each t2 In changes_in_templates
                            in_conflict = in_conflict Or Overlap(t2.NewRect, list_target_rect(i))
                        Next
                        If Not in_conflict Then
                            Dim possibility As TemplateCoordPossibility
                            possibility.X = list_target_rect(i).X
                            possibility.Y = list_target_rect(i).Y
                            ' Distance runs from the canvas origin to the candidate's top-left
                            ' corner: (144, 0) gives 144 and (144, 144) about 203.6.
                            possibility.Distance = Math.Sqrt(Math.Pow(possibility.X, 2) + Math.Pow(possibility.Y, 2))
                            list_possibilities.Add(possibility)
                        End If

                    End If
                Next
            End If
        Next

        ' Ascending distance, so entry 0 is the nearest free candidate.
        list_possibilities.Sort(Function(a, b) a.Distance.CompareTo(b.Distance))

        Dim new_template_coord As Point
        If list_possibilities.Count > 0 Then
            new_template_coord = New Point(list_possibilities(0).X, list_possibilities(0).Y)
        Else
            ' With no template yet, or no free candidate, the origin is returned.
            new_template_coord = New Point(0, 0)
        End If

        Return new_template_coord
    End Function

    ''' <summary>
    ''' One candidate position with its distance to the canvas origin, used for sorting.
    ''' </summary>
    Public Structure TemplateCoordPossibility
        Dim X As Integer
        Dim Y As Integer
        Dim Distance As Double
    End Structure

    ''' <summary>
    ''' RefreshGUI draws into the picture box image, so the call is skipped while that image does
    ''' not exist yet.
    ''' </summary>
    Private Sub chkDisplayRemoved_CheckedChanged(sender As Object, e As EventArgs) Handles chkDisplayRemoved.CheckedChanged
        If is_changing_layer = False And Not picTemplateProperties.Image Is Nothing Then
            RefreshGUI("frmTemplates.chkDisplayRemoved_CheckedChanged")
        End If
    End Sub

    ''' <summary>
    ''' Replaces the canvas with a bitmap of the picture box's new size and disposes the old one
    ''' before redrawing; the half-scale rectangles stay the same, only the visible area changes.
    ''' </summary>
    Private Sub frmTemplates_ResizeEnd(sender As Object, e As EventArgs) Handles Me.ResizeEnd
        If is_changing_layer = False And Not picTemplateProperties.Image Is Nothing Then
            Dim canvas_template As New Bitmap(picTemplateProperties.Width, picTemplateProperties.Height)
            picTemplateProperties.Image.Dispose()
            picTemplateProperties.Image = canvas_template
            RefreshGUI("frmTemplates.frmTemplates_ResizeEnd")
        End If
    End Sub
    ''' <summary>
    ''' The debugger steps over this method, which runs for every window message.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The base handler runs first so the window and picture box already have their new size
        ' when the canvas is rebuilt; this covers size changes from the two system commands
        ' checked below, besides the drag resizes ResizeEnd handles.
        MyBase.WndProc(m)
        If m.Msg = &H112 Then
            ' The system uses the low four bits of the command (a title bar double-click sends
            ' F032), so they are masked off.
            If (m.WParam.ToInt32() And &HFFF0) = &HF030 Or (m.WParam.ToInt32() And &HFFF0) = &HF120 Then
                Dim canvas_template As New Bitmap(picTemplateProperties.Width, picTemplateProperties.Height)
                ' The old image is disposed only when one exists.
                If Not picTemplateProperties.Image Is Nothing Then picTemplateProperties.Image.Dispose()
                picTemplateProperties.Image = canvas_template
                RefreshGUI("frmTemplates.WndProc")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Characters rejected by IsAlphanumericalCharHyphens are dropped before they reach the box, by
    ''' clearing KeyChar and marking the event handled.
    ''' </summary>
    Private Sub txtKey_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtKey.KeyPress
        If Not IsAlphanumericalCharHyphens(e.KeyChar) Then
            e.KeyChar = Nothing
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Shared by all six numeric boxes; characters rejected by IsNumericalChar are dropped before
    ''' Val in ChangeTemplateProperties reads the text.
    ''' </summary>
    Private Sub txtNumerical_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtNX.KeyPress, txtNY.KeyPress, txtX.KeyPress, txtY.KeyPress, txtWidth.KeyPress, txtHeight.KeyPress
        If Not IsNumericalChar(e.KeyChar) Then
            e.KeyChar = Nothing
            e.Handled = True
        End If
    End Sub

    Private Sub txtLayerDescription_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLayerDescription.KeyPress
        ' Characters that IsLineBreakChar accepts are dropped; all others are typed normally.
        If IsLineBreakChar(e.KeyChar) Then
            e.KeyChar = Nothing
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same filter as txtKey, applied to layer keys.
    ''' </summary>
    Private Sub txtLayerKey_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtLayerKey.KeyPress
        If Not IsAlphanumericalCharHyphens(e.KeyChar) Then
            e.KeyChar = Nothing
            e.Handled = True
        End If
    End Sub
End Class
