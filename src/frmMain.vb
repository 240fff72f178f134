' Holds the main form's state as fields only: the lists and current selections for categories,
' parts, elements and colors, color dictionaries keyed by string, an image cache keyed by two
' strings, undo lists with a level index, a save path and a timer counter.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

    Private Const LVM_FIRST As Integer = &H1000
    ''' <summary>
    ''' Win32 list-view message for setting icon spacing: &amp;H1000 + 53 gives &amp;H1035 (4149).
    ''' </summary>
    Private Const LVM_SETICONSPACING As Integer = LVM_FIRST + 53

    Private is_setup_gui As Boolean
    Private initial_gui_setup As Boolean
    Private recent_files As List(Of String)
    Private recent_sets As List(Of String)

    Private gui_listCategories As List(Of genCategory)
    Private gui_listParts As List(Of String)
    Private gui_listElements As List(Of genResource)
    Private gui_listColors As List(Of String)
    Private gui_listviewColors As Dictionary(Of String, ListView)
    Private gui_selectedTemplateKey As String
    Private gui_selectedCategory As genCategory
    Private gui_selectedPart As String
    Private gui_selectedElement As genResource
    Private gui_selectedCharacterData As genCharacter.CharacterElement
    Private gui_selectedTags As List(Of String)

    Private gui_contextTemplateKey As String

    Private existing_colors As Dictionary(Of String, Dictionary(Of String, genGradientColor))
    Private everywhere_colors As Dictionary(Of String, genGradientColor)

    'drawn templates cache
    Private drawn_templates As Dictionary(Of String, Dictionary(Of String, Image))
    ''' <summary>
    ''' Holds one image, apart from the two-level cache above it.
    ''' </summary>
    Private picture_preview As Image

    Private undo_character As List(Of genCharacter)
    Private undo_ecolor As List(Of Dictionary(Of String, genGradientColor))
    Private undo_level As Integer

    Private chara_save_path As String
    Private timer_counter As Integer
    ''' <summary>
    ''' Fixed at 2; only the constant itself is declared here.
    ''' </summary>
    Private Const max_timer_counter As Integer = 2
    Private shift_direction As Point

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Members start at 1, so the default value 0 matches no named member.
    ''' </summary>
    Public Enum EditorMessage As Integer
        LoseCharacter = 1
        DatabaseOpens = 2
    End Enum

End Class
