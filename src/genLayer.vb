''' <summary>
''' Pairs a key and description with an associated part that is set later. IsSameAs compares only
''' the description and the associated part, so two layers with different keys can still count as
''' the same.
''' </summary>
Public Class genLayer
    Private _key As String
    Private _description As String
    Private _associatedPart As String
    Public Sub New(ByVal key As String, ByVal description As String)
        _key = key
        _description = description
    End Sub
    Public Sub SetAssociatedPart(ByVal part As String)
        _associatedPart = part
    End Sub
    Public Function GetDescription() As String
        Return _description
    End Function
    Public Function GetAssociatedPart() As String
        Return _associatedPart
    End Function
    Public Function IsSameAs(ByVal layer As genLayer) As Boolean
        Return (_description = layer.GetDescription And _associatedPart = layer.GetAssociatedPart)
    End Function
End Class
