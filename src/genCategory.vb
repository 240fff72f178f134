' A named category keeps an ordered list of part names, where AddPart refuses a name already
' present. CloneDeep copies the name and builds a fresh list, so later edits to the copy leave
' this category untouched. GetPartList, by contrast, hands out the live list, so changes made
' through it act on this category directly.
Option Explicit On
Option Strict On

Public Class genCategory

    ' Member variables
    '===================================================================================================================
    Private _name As String
    Private _partlist As System.Collections.Generic.List(Of String)

    ' Constructors and Destructors
    '===================================================================================================================
    Public Sub New(ByVal name As String)
        _name = name
        _partlist = New System.Collections.Generic.List(Of String)
    End Sub

    ' List Getters and Setters
    '===================================================================================================================
    Public Sub AddPart(ByVal part_name As String)
        ' List.Contains uses the default string comparison, so names that differ only in case
        ' count as different parts.
        If Not _partlist.Contains(part_name) Then
            _partlist.Add(part_name)
        Else
            Throw New System.Exception("SEVERE - genCategory.AddPart: Part already exists!")
        End If
    End Sub

    Public Function GetName() As String
        Return _name
    End Function

    Public Function GetPartList() As System.Collections.Generic.List(Of String)
        Return _partlist
    End Function

    Public Function GetPartCount() As Integer
        Return _partlist.Count
    End Function

    ''' <summary>
    ''' Only the first match is replaced, at its own index, so order is kept: replacing "b" with "x"
    ''' in a, b, c gives a, x, c. An old_name that is not in the list is ignored.
    ''' </summary>
    Public Sub ReplacePart(ByVal old_name As String, ByVal new_name As String)
        If _partlist.Contains(old_name) Then
            Dim i = _partlist.IndexOf(old_name)
            _partlist.RemoveAt(i)
            _partlist.Insert(i, new_name)
        End If
    End Sub

    ' Setters
    '===================================================================================================================
    Public Sub ClearPartList()
        ' A new list is assigned, so lists handed out earlier by GetPartList keep their old
        ' contents.
        _partlist = New System.Collections.Generic.List(Of String)
    End Sub

    Public Sub SetName(ByVal name As String)
        _name = name
    End Sub


    ' Cloning
    '===================================================================================================================
    Private Function Cloned_name() As String
        Return _name
    End Function

    Private Function Cloned_partlist() As System.Collections.Generic.List(Of String)
        Dim cloned_list As New System.Collections.Generic.List(Of String)
        For Each thing In _partlist
            cloned_list.Add(thing)
        Next
        Return cloned_list
    End Function

    ''' <summary>
    ''' Stores the given list without copying it; CloneDeep passes a fresh list built by
    ''' Cloned_partlist.
    ''' </summary>
    Private Sub New(ByVal name As String, ByVal partlist As System.Collections.Generic.List(Of String))
        _name = name
        _partlist = partlist
    End Sub

    Public Function CloneDeep() As genCategory
        Return New genCategory(Cloned_name(), Cloned_partlist())
    End Function

End Class
