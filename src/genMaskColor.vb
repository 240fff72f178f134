''' <summary>
''' Describes a named mask colour made of a key, a colour, an affect-all flag and a list of category
''' names. Color.FromArgb with three values gives full alpha. Both constructors copy the given
''' categories through SetCategories, so later changes to the caller's list do not reach this
''' object, but GetCategories returns the stored list itself. RenameCategory puts the new name at
''' the old one's index, which keeps the order. It needs the old name to be present, because IndexOf
''' then gives -1 and RemoveAt throws. RemoveCategory drops only the first match.
''' </summary>
Public Class genMaskColor
    Private _key As String
    Private _name As String
    Private _color As Color
    Private _affectAll As Boolean
    Private _categories As List(Of String)

    Public Sub New(ByVal key As String, ByVal name As String, ByVal r As Integer, ByVal g As Integer, ByVal b As Integer, ByVal affectAll As Boolean, ByVal categ_list As List(Of String))
        _key = key
        _name = name
        _color = Color.FromArgb(r, g, b)
        _affectAll = affectAll
        Me.SetCategories(categ_list)
    End Sub
    Public Sub New(ByVal key As String, ByVal name As String, ByVal color As Color, ByVal affectAll As Boolean, ByVal categ_list As List(Of String))
        _key = key
        _name = name
        _color = color
        _affectAll = affectAll
        Me.SetCategories(categ_list)
    End Sub
    Public Function ContainsCategory(ByVal category As String) As Boolean
        Return (_categories.Contains(category))
    End Function
    Public Sub RemoveCategory(ByVal category As String)
        _categories.Remove(category)
    End Sub
    Public Sub RenameCategory(ByVal old_category As String, ByVal new_category As String)
        Dim index = _categories.IndexOf(old_category)
        _categories.RemoveAt(index)
        _categories.Insert(index, new_category)
    End Sub
    Public Function GetCategories() As List(Of String)
        Return _categories
    End Function
    Public Sub SetCategories(ByVal categories As List(Of String))
        _categories = New List(Of String)
        For Each categ In categories
            _categories.Add(categ)
        Next
    End Sub
    Public Function GetKey() As String
        Return _key
    End Function
    Public Function GetName() As String
        Return _name
    End Function
    Public Function GetArgbColor() As Integer
        Return _color.ToArgb()
    End Function
    Public Function GetColor() As Color
        Return _color
    End Function
    Public Function GetAffectAll() As Boolean
        Return _affectAll
    End Function

End Class
