''' <summary>
''' Keeps randomiser settings: a character set path, its part names and a fill probability for each
''' part name. The constructor and Clear reset these to an empty path and new empty collections.
''' SetPartRule replaces any existing rule for a part by removing it and adding it again.
''' RenamePartRule moves a probability to a new name, so the old name must exist and the new one
''' must not, or the lookup or Add throws. The getters return the live collections, and SetSetParts
''' keeps the caller's list.
''' </summary>
Public Class genRandomizer

    Private _characterSetPath As String
    Private _characterSetParts As List(Of String)
    Public Structure PartRandomRules
        Public FillProbability As Integer
    End Structure

    Private _partRules As Dictionary(Of String, PartRandomRules)

    Public Sub New()
        Me.Clear()
    End Sub
    Public Function GetSetPath() As String
        Return _characterSetPath
    End Function
    Public Sub SetSetPath(ByVal path As String)
        _characterSetPath = path
    End Sub

    Public Function GetSetParts() As List(Of String)
        Return _characterSetParts
    End Function
    Public Sub SetSetParts(ByVal parts As List(Of String))
        _characterSetParts = parts
    End Sub

    Public Sub Clear()
        _characterSetPath = ""
        _characterSetParts = New List(Of String)
        _partRules = New Dictionary(Of String, PartRandomRules)
    End Sub

    Public Sub SetPartRule(ByVal part As String, ByVal probability As Integer)
        Dim rules As PartRandomRules
        rules.FillProbability = probability
        If (_partRules.ContainsKey(part)) Then
            _partRules.Remove(part)
            _partRules.Add(part, rules)
        Else
            _partRules.Add(part, rules)
        End If
    End Sub

    Public Function GetPartRules() As Dictionary(Of String, PartRandomRules)
        Return _partRules
    End Function

    Public Sub RemovePartRule(ByVal part As String)
        _partRules.Remove(part)
    End Sub
    Public Sub RenamePartRule(ByVal old_part As String, ByVal new_part As String)
        Dim rules As PartRandomRules
        rules.FillProbability = _partRules(old_part).FillProbability
        _partRules.Remove(old_part)
        _partRules.Add(new_part, rules)
    End Sub

End Class
