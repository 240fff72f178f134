' Turns a JSON character-generator settings string into three lookup tables: part to pattern,
' colour mask to gradient id, and part to pixel offset. The constructor deserializes the text and
' checks its identity, version and gender, then calls GetCharacterObjects to fill the tables.
' IsImported turns True only after all three tables are filled, so callers should check it before
' reading the properties, which stay Nothing on failure. The Associate functions then turn part
' keys, mask keys and gradient ids into display and resource names; resource names depend on the
' gender category and the loaded patterns.
Imports System.Drawing
Imports System.Web.Script.Serialization

Public Class mzCharacter
    ''' <summary>
    ''' Starts False and is set True only after GetCharacterObjects returns without an exception.
    ''' </summary>
    Private _importSuccess As Boolean = False 'Flag for importing JSON 
    ''' <summary>
    ''' JavaScriptSerializer returns JSON objects as Dictionary(Of String, Object), so nested
    ''' objects such as "patterns" are read the same way.
    ''' </summary>
    Private _json_definitions As Dictionary(Of String, Object) 'Generic Generator Definition
    Private _gender As String 'Gender cateogry of this character

    'Return Values
    Private _patterns As Dictionary(Of String, String) 'List of part and their character patterns 
    Private _gradients As Dictionary(Of String, Integer) 'List of part and their associated gradient map
    Private _offsets As Dictionary(Of String, Point)

    Public Sub New(json_string As String)
        Try
            Dim serializer As New JavaScriptSerializer
            Dim json_deserial As Object = serializer.DeserializeObject(json_string)

            'Check Validity
            Dim version_accepted As Boolean = False
            ' Implicit cast from Object; if the JSON root is not an object (for example an array),
            ' this throws and the Catch leaves the import failed.
            _json_definitions = json_deserial

            ' All three keys must exist before they are indexed below, otherwise the lookups would
            ' throw.
            If _json_definitions.ContainsKey("identity") And _json_definitions.ContainsKey("version") And _json_definitions.ContainsKey("gender") Then
                If _json_definitions("identity").ToString = "CharacterGeneratorSettings" Then
                    ' Only the first two characters are compared: "2.1" is accepted, while "1.9"
                    ' or "20" are rejected.
                    If Left(_json_definitions("version").ToString, 2) = "2." Then
                        version_accepted = True
                    End If
                End If
            End If

            'Failing any of above, then return false
            If Not version_accepted Then Exit Sub
            ' _gender is set before GetCharacterObjects so the category is known. _importSuccess
            ' is set only after it returns, so an exception while loading still leaves the import
            ' failed. Any other gender string is rejected.
            Select Case _json_definitions("gender").ToString
                Case "male"
                    _gender = "male"
                    GetCharacterObjects()
                    _importSuccess = True
                Case "female"
                    _gender = "female"
                    GetCharacterObjects()
                    _importSuccess = True
                Case "kid"
                    _gender = "kid"
                    GetCharacterObjects()
                    _importSuccess = True
                Case Else
                    _importSuccess = False
            End Select

        Catch ex As Exception
            ' Catches bad JSON, missing "patterns", "colors" or "offsets" keys, unreadable colour
            ' strings, non-numeric values and duplicate keys raised while loading.
            _importSuccess = False
        End Try
    End Sub

    Private Sub GetCharacterObjects()
        'Load patterns
        _patterns = New Dictionary(Of String, String)
        ' Parts with an empty pattern string are skipped, so they are absent from Patterns and,
        ' through the check below, from Offsets too.
        Dim patterns_list As Dictionary(Of String, Object) = _json_definitions("patterns")
        For Each row As KeyValuePair(Of String, Object) In patterns_list
            If row.Value.ToString <> "" Then _patterns.Add(row.Key, row.Value.ToString)
        Next

        'Load gradients
        _gradients = New Dictionary(Of String, Integer)
        Dim color_list As Dictionary(Of String, Object) = _json_definitions("colors")
        For Each row As KeyValuePair(Of String, Object) In color_list
            ' Each key is an HTML colour string such as "#FF0000". It is converted to a Color,
            ' then to a mask key through generatorDatabase. Two colours that map to the same mask
            ' make Add throw, which fails the whole import.
            Dim part_gradient_type As String = generatorDatabase.GetMaskFromColor(ColorTranslator.FromHtml(row.Key)).GetKey
            ' The JSON number is converted implicitly to Integer; a non-numeric value throws.
            Dim id_to_set As Integer = row.Value
            _gradients.Add(part_gradient_type, id_to_set)
        Next

        'Load offsets
        _offsets = New Dictionary(Of String, Point)
        Dim offset_list As Dictionary(Of String, Object) = _json_definitions("offsets")
        For Each row As KeyValuePair(Of String, Object) In offset_list
            Dim part_name As String = row.Key
            Dim offset As Dictionary(Of String, Object) = row.Value
            ' Offsets are kept only for parts that have a pattern. Each offset object needs both
            ' "x" and "y" keys, and their values are converted to Integer for the Point.
            If _patterns.ContainsKey(part_name) Then _offsets.Add(part_name, New Point(offset("x"), offset("y")))
        Next

    End Sub

    ''' <summary>
    ''' Returns the live dictionary, so a caller's changes affect later calls such as
    ''' AssociateMZNameToResources.
    ''' </summary>
    Public ReadOnly Property Patterns As Dictionary(Of String, String)
        Get
            Return _patterns
        End Get
    End Property

    Public ReadOnly Property Gradients As Dictionary(Of String, Integer)
        Get
            Return _gradients
        End Get
    End Property

    Public ReadOnly Property Offsets As Dictionary(Of String, Point)
        Get
            Return _offsets
        End Get
    End Property

    Public ReadOnly Property IsImported As Boolean
        Get
            Return _importSuccess
        End Get
    End Property

    ''' <summary>
    ''' Gives the capitalised category used inside resource names; returns Nothing when the import
    ''' was rejected before a gender was set.
    ''' </summary>
    Public Function GetCategory() As String
        Select Case _gender
            Case "male"
                Return "Male"
            Case "female"
                Return "Female"
            Case "kid"
                Return "Kid"
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' id is zero-based and shown plus one: id 2 with "MZ_Eyes" gives "RMMZ Eye Color 3". For masks
    ''' outside the skin, eye and hair cases, id 0 returns an empty string instead of a name.
    ''' </summary>
    Public Function AssociateMZColorToNames(id As Integer, mask As String) As String
        Dim name As String = "RMMZ "
        Select Case mask
            Case "MZ_Skin"
                name &= "Skin Color " & (id + 1).ToString
            Case "MZ_Eyes"
                name &= "Eye Color " & (id + 1).ToString
            Case "MZ_Hair1", "MZ_Hair2", "MZ_BEar", "MZ_Tail"
                name &= "Hair Color " & (id + 1).ToString
            Case Else
                If id = 0 Then Return ""
                name &= "Clothing Color " & (id + 1).ToString
        End Select
        Return name
    End Function

    ''' <summary>
    ''' Builds "MZ_&lt;Category&gt;_&lt;Part&gt;_&lt;pattern&gt;": a female character with
    ''' "fronthair" pattern "p05" gives "MZ_Female_Front Hair_p05". An unknown part only prints a
    ''' debug line, leaving "MZ_Female__p05". The part must be in Patterns, or the lookup below
    ''' throws.
    ''' </summary>
    Public Function AssociateMZNameToResources(part As String) As String
        Dim name As String = "MZ_" & GetCategory() & "_"
        Select Case part
            Case "body"
                name &= "Body"
            Case "face"
                name &= "Face"
            Case "fronthair"
                name &= "Front Hair"
            Case "rearhair"
                name &= "Rear Hair"
            Case "beard"
                name &= "Beard"
            Case "ears"
                name &= "Ears"
            Case "eyes"
                name &= "Eyes"
            Case "eyebrows"
                name &= "Eyebrows"
            Case "nose"
                name &= "Nose"
            Case "mouth"
                name &= "Mouth"
            Case "facialmark"
                name &= "Facial Mark"
            Case "beastears"
                name &= "Beast Ears"
            Case "tail"
                name &= "Tail"
            Case "wing"
                name &= "Wing"
            Case "clothing"
                name &= "Clothing"
            Case "cloak"
                name &= "Cloak"
            Case "acca"
                name &= "Accessory 1"
            Case "accb"
                name &= "Accessory 2"
            Case "glasses"
                name &= "Glasses"
            Case Else
                Debug.Print("Unknown part : " & part)
        End Select
        name &= "_" & _patterns(part)
        Return name
    End Function

    ''' <summary>
    ''' Lists the mask keys that colour a part; these use the same names as the masks
    ''' AssociateMZColorToNames tests. An unknown part returns an empty list after a debug line.
    ''' </summary>
    Public Function AssociateMZMaskToPart(part As String) As List(Of String)
        Dim masks As New List(Of String)
        Select Case part
            Case "body"
                masks.Add("MZ_Skin")
                masks.Add("MZ_Eyes")
                masks.Add("MZ_Undies")
            Case "face"
                masks.Add("MZ_Skin")
            Case "fronthair"
                masks.Add("MZ_Hair1")
                masks.Add("MZ_Hair2")
            Case "rearhair"
                masks.Add("MZ_Hair1")
                masks.Add("MZ_Hair2")
            Case "beard"
                masks.Add("MZ_Hair1")
                masks.Add("MZ_Hair2")
            Case "ears"
                masks.Add("MZ_Skin")
            Case "eyes"
                masks.Add("MZ_Skin")
                masks.Add("MZ_Eyes")
            Case "eyebrows"
                masks.Add("MZ_Skin")
                masks.Add("MZ_Hair1")
                masks.Add("MZ_Hair2")
            Case "nose"
                masks.Add("MZ_Skin")
            Case "mouth"
                masks.Add("MZ_Skin")
            Case "facialmark"
                masks.Add("MZ_FMark")
            Case "beastears"
                masks.Add("MZ_BEar")
            Case "tail"
                masks.Add("MZ_Tail")
            Case "wing"
                masks.Add("MZ_Wing")
            Case "clothing"
                masks.Add("MZ_Cloth1")
                masks.Add("MZ_Cloth2")
                masks.Add("MZ_Cloth3")
                masks.Add("MZ_Cloth4")
            Case "cloak"
                masks.Add("MZ_Cloak1")
                masks.Add("MZ_Cloak2")
            Case "acca"
                masks.Add("MZ_AccA1")
                masks.Add("MZ_AccA2")
                masks.Add("MZ_AccA3")
            Case "accb"
                masks.Add("MZ_AccB1")
                masks.Add("MZ_AccB2")
                masks.Add("MZ_AccB3")
                masks.Add("MZ_AccB4")
            Case "glasses"
                masks.Add("MZ_Glasses1")
                masks.Add("MZ_Glasses2")
                masks.Add("MZ_Glasses3")
            Case Else
                Debug.Print("Unknown part : " & part)
        End Select

        Return masks
    End Function

End Class
