Imports System.IO

Public Class frmRandomizeRules
    Private parts As List(Of String)

    ''' <summary>
    ''' Structure holding the initial and the new probability defined by the user.
    ''' </summary>
    Structure RuleChange
        Dim InitialProbability As Integer
        Dim NewProbability As Integer
    End Structure

    ''' <summary>
    ''' When initialized with the dialog is created, it holds the initial values for each rule.
    ''' During the execution, it is constantly updated with the user data in order to be able
    ''' to compare the N-value with the N+1-value.
    ''' </summary>
    Private changes_in_rules As List(Of RuleChange)

    ''' <summary>
    ''' Structure holding the current set and the eventual new set defined by the user.
    ''' </summary>
    Structure SetChange
        Dim InitialPath As String
        Dim NewPath As String
        Dim InitialParts As List(Of String)
        Dim NewParts As List(Of String)
    End Structure

    ''' <summary>
    ''' When initizialized with the dialog is created, it holds the initial values.
    ''' </summary>
    Private changes_in_set As SetChange

    ''' <summary>
    ''' Holds all the parts contained in the loaded set.
    ''' </summary>
    Private complete_set_parts As List(Of String)

#Region "Form"

    Private Sub frmRandomizeRules_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set GUI state
        btnCancel.Tag = "Close"
        SetupGUI()
        ' This must run after SetupGUI, which creates the InitialParts and NewParts lists it
        ' reads.
        CheckChanges()
    End Sub

    Private Sub CheckChanges()
        Dim has_changes As Boolean = False
        has_changes = has_changes Or (changes_in_set.InitialPath <> changes_in_set.NewPath)
        ' The count check catches parts that were only added. The Except test catches swaps with
        ' equal counts: initial {A, B} and new {A, C} both have 2 items, but Except returns {B}.
        has_changes = has_changes Or (changes_in_set.InitialParts.Count <> changes_in_set.NewParts.Count)
        If changes_in_set.InitialParts.Except(changes_in_set.NewParts).Any Then
            has_changes = True
        End If
        For Each r As RuleChange In changes_in_rules
            has_changes = has_changes Or (r.InitialProbability <> r.NewProbability)
        Next

        If has_changes Then
            btnApply.Visible = True
            btnCancel.Text = "Discard changes"
            btnCancel.Tag = "Discard"
        Else
            btnApply.Visible = False
            btnCancel.Text = "Close"
            btnCancel.Tag = "Close"
        End If
    End Sub

    ''' <summary>
    ''' Sets the GUI according to the actual rules set details.
    ''' </summary>
    Private Sub SetupGUI()
        ' Get and store the data
        Dim part_list As List(Of String) = generatorDatabase.GetPartList()
        Dim rules As Dictionary(Of String, genRandomizer.PartRandomRules) = generatorDatabase.GetRandomRules.GetPartRules()
        changes_in_rules = New List(Of RuleChange)

        Dim current_set As String = generatorDatabase.GetRandomRules.GetSetPath()
        Dim fixed_parts As List(Of String) = generatorDatabase.GetRandomRules.GetSetParts()
        complete_set_parts = New List(Of String)

        changes_in_set.InitialParts = New List(Of String)
        changes_in_set.NewParts = New List(Of String)
        ' An empty path, a missing file or a file that is not a set all fall back to an empty
        ' path. Initial and new values stay equal, so none of these cases shows a pending change.
        If current_set <> "" Then
            If File.Exists(current_set) Then
                Dim ch As New genCharacter()
                If ch.IsSetFile(current_set) Then
                    complete_set_parts = ch.ReadPartsFromSet(current_set)
                    For Each part As String In complete_set_parts
                        ' Only stored fixed parts that still exist in the set file are kept, in
                        ' the order of the file.
                        If fixed_parts.Contains(part) Then
                            changes_in_set.InitialParts.Add(part)
                            changes_in_set.NewParts.Add(part)
                        End If
                    Next
                    changes_in_set.InitialPath = current_set
                    changes_in_set.NewPath = current_set
                Else
                    changes_in_set.InitialPath = ""
                    changes_in_set.NewPath = ""
                End If
            Else
                changes_in_set.InitialPath = ""
                changes_in_set.NewPath = ""
            End If
        Else
            changes_in_set.InitialPath = ""
            changes_in_set.NewPath = ""
        End If


        RefreshSetData()

        ' Fill the data
        lstPartsData.BeginUpdate()
        lstPartsData.Items.Clear()

        Me.parts = New List(Of String)

        For i As Integer = 0 To part_list.Count - 1
            ' Parts without an entry in the rules dictionary get no row, no RuleChange and no
            ' place in Me.parts.
            If rules.ContainsKey(part_list(i)) Then
                Me.parts.Add(part_list(i))

                ' Initial and new values start equal, so the part counts as changed only after the
                ' slider moves. Each entry is added in the same step as its list row, so the
                ' indexes of both match.
                Dim added_rule As New RuleChange With {
                    .InitialProbability = rules(part_list(i)).FillProbability,
                    .NewProbability = rules(part_list(i)).FillProbability
                }
                changes_in_rules.Add(added_rule)

                Dim tmp_item As ListViewItem = New ListViewItem(part_list(i))
                ' Shown as a percentage, for example 35 becomes "35 %".
                tmp_item.SubItems.Add(rules(part_list(i)).FillProbability.ToString & " %")
                lstPartsData.Items.Add(tmp_item)
            End If
        Next
        lstPartsData.EndUpdate()

        ' Set the first selected element and se up the slider for it
        If lstPartsData.Items.Count > 0 Then
            lstPartsData.Items(0).Selected = True
            sldProba.Enabled = True
        Else
            ' Sets it disabled to be sure
            sldProba.Enabled = False
        End If
    End Sub

    Private Sub lstPartsData_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstPartsData.SelectedIndexChanged
        If lstPartsData.Tag Is Nothing Then
            If lstPartsData.SelectedIndices.Count > 0 Then
                Dim selected_index As Integer = lstPartsData.SelectedIndices(0)
                ' The Tag tells sldProba_Scroll to ignore this programmatic change, so it is not
                ' recorded as a user edit.
                sldProba.Tag = "Updating"
                ' A stored probability outside the slider's 0 to 100 range makes the TrackBar
                ' throw.
                sldProba.Value = changes_in_rules(selected_index).NewProbability
                sldProba.Tag = Nothing
            End If
        End If
    End Sub

    Private Sub sldProba_Scroll(sender As Object, e As EventArgs) Handles sldProba.Scroll
        If sldProba.Tag Is Nothing Then
            If lstPartsData.SelectedIndices.Count > 0 Then
                Dim selected_index As Integer = lstPartsData.SelectedIndices(0)

                ' Update the list of changes
                Dim ch As RuleChange = changes_in_rules(selected_index)
                ch.NewProbability = sldProba.Value
                ' RuleChange is a Structure, so the copy in ch is edited and then written back
                ' into the same slot; changing ch alone would leave the list untouched.
                changes_in_rules.RemoveAt(selected_index)
                changes_in_rules.Insert(selected_index, ch)

                ' Update the item list
                lstPartsData.Tag = "Updating"
                lstPartsData.BeginUpdate()
                Dim updated_item As New ListViewItem(parts(selected_index))
                updated_item.SubItems.Add(sldProba.Value.ToString & " %")
                lstPartsData.Items.RemoveAt(selected_index)
                lstPartsData.Items.Insert(selected_index, updated_item)
                lstPartsData.Items(selected_index).Selected = True
                lstPartsData.EndUpdate()
                lstPartsData.Tag = Nothing

                ' Redraw the focus on the slider (otherwise user can't use it with the keyboard)
                sldProba.Select()

                ' Check for changes
                CheckChanges()
            End If
        End If
    End Sub

    Private Sub RefreshSetData()
        If changes_in_set.NewPath = "" Then
            btnRemoveSet.Enabled = False
            lblSet.Text = "No set selected."
            grpSetPart.Visible = False
        Else
            btnRemoveSet.Enabled = True
            lblSet.Text = "Set " & Path.GetFileName(changes_in_set.NewPath) & " loaded. Check the parts you want to set as fixed for randomization."

            ' Any ItemCheck raised while the list is refilled is ignored, so NewParts is not
            ' edited during the rebuild.
            lstSetParts.Tag = "Updating"
            lstSetParts.BeginUpdate()
            lstSetParts.Items.Clear()
            For i As Integer = 0 To complete_set_parts.Count - 1
                lstSetParts.Items.Add(complete_set_parts(i), changes_in_set.NewParts.Contains(complete_set_parts(i)))
            Next
            lstSetParts.EndUpdate()
            lstSetParts.Tag = Nothing

            grpSetPart.Visible = True
        End If
    End Sub

    Private Sub btnRemoveSet_Click(sender As Object, e As EventArgs) Handles btnRemoveSet.Click
        changes_in_set.NewPath = ""
        ' Initial parts are cleared as well, so the pending change comes only from the path now
        ' differing from the initial one.
        changes_in_set.InitialParts = New List(Of String)
        changes_in_set.NewParts = New List(Of String)

        RefreshSetData()
        CheckChanges()
    End Sub

    Private Sub btnLoadSet_Click(sender As Object, e As EventArgs) Handles btnLoadSet.Click
        ' Loading the set
        Dim fileDialog As New OpenFileDialog()
        fileDialog.CheckFileExists = True
        fileDialog.CheckPathExists = True
        fileDialog.Filter = "RMX-Gen Set file|*.rxgs2"
        fileDialog.Multiselect = False
        fileDialog.ReadOnlyChecked = False
        fileDialog.ShowHelp = False
        fileDialog.ShowReadOnly = False
        fileDialog.Title = "Select a character set"
        If fileDialog.ShowDialog() = DialogResult.OK Then
            ' Test if the file is a valid set file
            Dim ch As New genCharacter()
            If ch.IsSetFile(fileDialog.FileName) Then
                ' A newly loaded set starts with every part fixed. Initial parts stay the stored
                ' ones, so loading the stored set again with other fixed parts is a pending change.
                changes_in_set.NewPath = fileDialog.FileName
                complete_set_parts = ch.ReadPartsFromSet(fileDialog.FileName)
                changes_in_set.NewParts = New List(Of String)
                For Each part_key As String In complete_set_parts
                    changes_in_set.NewParts.Add(part_key)
                Next
            Else
                MessageBox.Show("The selected file is not a valid set file. Please select a true RXGS2 file.", "Invalid file", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ch = Nothing
        End If

        RefreshSetData()
        CheckChanges()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnApply_Click(sender As Object, e As EventArgs) Handles btnApply.Click

        Dim sw As StreamWriter = GetSafeStreamWriter(GetDatabaseFolder() & "randomizer.dat")

        ' The database is changed only after the file has opened. If it cannot be opened, the
        ' in-memory rules are left as they were.
        If sw IsNot Nothing Then
            ' Fills all the the values on the rules

            ' First, the set part
            generatorDatabase.ChangeRulesSetPath(changes_in_set.NewPath)
            generatorDatabase.ChangeRulesSetParts(changes_in_set.NewParts)

            ' Then the randomization parts
            For i As Integer = 0 To parts.Count - 1
                ' Every part with a row gets its new probability, even if it was not changed.
                generatorDatabase.AddPartToRules(parts(i), changes_in_rules(i).NewProbability)
            Next

            generatorDatabase.SaveRandomizerDatabase(sw)
            Me.Close()
        Else
            ' We can't open the file
            generatorDatabase.ErrorSavingDatabase()
        End If

    End Sub

    Private Sub lstSetParts_ItemCheck(sender As Object, e As ItemCheckEventArgs) Handles lstSetParts.ItemCheck

        If (lstSetParts.Tag Is Nothing) And (e.Index > -1) Then
            lstSetParts.Tag = "Updating"
            lstSetParts.SetItemCheckState(e.Index, e.NewValue)
            lstSetParts.Tag = Nothing

            If lstSetParts.CheckedIndices.Contains(e.Index) Then
                If Not changes_in_set.NewParts.Contains(complete_set_parts(e.Index)) Then
                    changes_in_set.NewParts.Add(complete_set_parts(e.Index))
                End If
            Else
                If changes_in_set.NewParts.Contains(complete_set_parts(e.Index)) Then
                    changes_in_set.NewParts.Remove(complete_set_parts(e.Index))
                End If
            End If

            CheckChanges()
        End If

    End Sub

    Private Sub lstSetParts_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstSetParts.SelectedIndexChanged
    End Sub

#End Region

End Class
