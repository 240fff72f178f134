''' <summary>
''' Parses a JSON settings string into lists of character definitions grouped by category, and
''' supplies shared helpers that turn category, part, variation and color identifiers into resource
''' name strings. The constructor deserializes the JSON, checks an identity and version header, and
''' then calls GetCharacterObjects once for each "male", "female" or "kid" key it finds to fill
''' _characters. GetCharacter reads from that map only after a successful import. The shared naming
''' functions keep no state and need no instance; AssociateMVNameToResources takes its prefix from
''' GetRealCategoryName.
''' </summary>
Public Class mvCharacter
    Public Structure CharacterObject
        Dim variation As Integer
        Dim name As String
        Dim gradient As Dictionary(Of String, CharacterGradient)
        Dim layers As List(Of String)
    End Structure
    Public Structure CharacterGradient
        Dim index As Integer
        Dim color As Color
    End Structure

    ''' <summary>
    ''' Stays False unless the header check passes and at least one category loads, and the
    ''' constructor's catch sets it back to False on any exception.
    ''' </summary>
    Dim _importSuccess As Boolean = False
    Dim _json_definitions As Dictionary(Of String, Object)
    ''' <summary>
    ''' Keyed by the raw lower-case JSON category key, which is what GetCharacter callers must pass.
    ''' </summary>
    Dim _characters As New Dictionary(Of String, List(Of CharacterObject))

    Sub New(json_string As String)
        Try
            Dim deserialized = New System.Web.Script.Serialization.JavaScriptSerializer().DeserializeObject(json_string)
            Dim identityCheck As Boolean = False

            _json_definitions = CType(deserialized, Dictionary(Of String, Object))

            ' The header must carry identity "CharacterGeneratorSettings" and a version whose
            ' first two characters are "1.", so "1.4" passes while "10.2" fails because Left gives
            ' "10".
            If _json_definitions.ContainsKey("identity") And _json_definitions.ContainsKey("version") Then
                If _json_definitions("identity").ToString = "CharacterGeneratorSettings" Then
                    If Left(_json_definitions("version").ToString, 2) = "1." Then
                        identityCheck = True
                    End If
                End If
            End If

            If identityCheck Then
                ' Only the three known category keys are loaded and any other key is ignored; JSON
                ' object keys are unique, so the Add call below never meets a duplicate.
                For Each item In _json_definitions.Keys
                    Select Case item
                        Case "male", "female", "kid"
                            _characters.Add(item, GetCharacterObjects(item))
                    End Select
                Next

                ' A valid header with none of the three category keys still leaves the import
                ' marked as failed.
                If _characters.Count = 0 Then
                    _importSuccess = False
                Else
                    _importSuccess = True
                End If
            End If
        Catch ex As Exception
            ' Malformed JSON, a missing key or a failed cast inside GetCharacterObjects all land
            ' here, so one bad entry fails the whole import even if some categories were already
            ' added.
            _importSuccess = False
        End Try
    End Sub

    ''' <summary>
    ''' Each array element must hold a "gradient" object, a "layer" array, "name" and "variation"; a
    ''' missing key or wrong shape throws, and the constructor catches it.
    ''' </summary>
    Private Function GetCharacterObjects(category As String) As List(Of CharacterObject)
        Dim toReturn As New List(Of CharacterObject)
        Dim objects = CType(_json_definitions(category), Object())

        For Each item In objects
            Dim cur_obj = CType(item, Dictionary(Of String, Object))
            Dim gradients = CType(cur_obj("gradient"), Dictionary(Of String, Object))
            Dim layers = CType(cur_obj("layer"), Object())
            Dim nu_char As New CharacterObject

            nu_char.gradient = New Dictionary(Of String, CharacterGradient)

            ' Each gradient keeps its JSON key as the dictionary key, and R, G and B become a
            ' fully opaque color; a channel outside 0 to 255 makes Color.FromArgb throw
            ' ArgumentException.
            For Each gradItem As String In gradients.Keys
                Dim momentGrad = CType(gradients(gradItem), Dictionary(Of String, Object))
                Dim R As Integer = momentGrad("R")
                Dim G As Integer = momentGrad("G")
                Dim B As Integer = momentGrad("B")
                Dim nu_gradient As New CharacterGradient

                nu_gradient.index = momentGrad("index")
                nu_gradient.color = Color.FromArgb(R, G, B)
                nu_char.gradient.Add(gradItem, nu_gradient)
            Next

            nu_char.layers = New List(Of String)
            For Each layerItem In layers
                nu_char.layers.Add(layerItem)
            Next

            nu_char.name = cur_obj("name")
            nu_char.variation = cur_obj("variation")

            toReturn.Add(nu_char)
        Next

        Return toReturn
    End Function

    ''' <summary>
    ''' Returns the stored list itself, or Nothing when the import failed or the category is absent,
    ''' so callers must test for Nothing.
    ''' </summary>
    Public Function GetCharacter(category As String) As List(Of CharacterObject)
        If _importSuccess AndAlso _characters.ContainsKey(category) Then
            Return _characters(category)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing for any other key, and string concatenation treats Nothing as empty, so an
    ''' unknown category yields a prefix of "MV__".
    ''' </summary>
    Public Shared Function GetRealCategoryName(category As String) As String
        Select Case category
            Case "male"
                Return "Male"
            Case "female"
                Return "Female"
            Case "kid"
                Return "Kid"
        End Select
        Return Nothing
    End Function

    ''' <summary>
    ''' Ids 0 to 22 number hair from 1 (0 gives "Hair Color 1"), 23 to 35 number eyes from 0 (23
    ''' gives "Eye Color 0"), 36 to 52 number skin from 1, and 53 upward number clothing from 1.
    ''' </summary>
    Public Shared Function AssociateMVColorToNames(id As Integer) As String
        Dim toReturn As String = "RMMV "

        If id < 23 Then
            toReturn += "Hair Color " + (id + 1).ToString
        ElseIf id < 36 Then
            toReturn += "Eye Color " + (id - 23).ToString
        ElseIf id < 53 Then
            toReturn += "Skin Color " + (id - 35).ToString
        Else
            toReturn += "Clothing Color " + (id - 52).ToString
        End If

        Return toReturn
    End Function

    Public Shared Function AssociateMVNameToResources(name As String, category As String, variation As Integer) As String
        Dim toReturn As String = "MV_" + GetRealCategoryName(category) + "_"

        ' An unknown part adds no text and only prints a debug line, so the result looks like
        ' "MV_Male__p01".
        Select Case name
            Case "body"
                toReturn += "Body"
            Case "face"
                toReturn += "Face"
            Case "frontHair"
                toReturn += "Front Hair"
            Case "rearHair"
                toReturn += "Rear Hair"
            Case "beard"
                toReturn += "Beard"
            Case "ears"
                toReturn += "Ears"
            Case "eyes"
                toReturn += "Eyes"
            Case "eyebrows"
                toReturn += "Eyebrows"
            Case "nose"
                toReturn += "Nose"
            Case "mouth"
                toReturn += "Mouth"
            Case "tattoo"
                toReturn += "Facial Mark"
            Case "kemono"
                toReturn += "Beast Ears"
            Case "tail"
                toReturn += "Tail"
            Case "wing"
                toReturn += "Wing"
            Case "cloth"
                toReturn += "Clothing"
            Case "cloak"
                toReturn += "Cloak"
            Case "accessoryA"
                toReturn += "Accessory 1"
            Case "accessoryB"
                toReturn += "Accessory 2"
            Case "glasses"
                toReturn += "Glasses"
            Case Else
                ' Unknown part
                Debug.Print("Unknown part : " + name)
        End Select

        ' Kid variations below each part's threshold move down by one before numbering: kid cloth
        ' 13 becomes 12 and gives "_p13", while 14 stays 14 and gives "_p15".
        If category = "kid" Then
            ' Handle replacement part
            Select Case name
                Case "cloth"
                    If variation < 14 Then
                        variation -= 1
                    End If
                Case "ears"
                    If variation < 1 Then
                        variation -= 1
                    End If
                Case "eyebrows"
                    If variation < 13 Then
                        variation -= 1
                    End If
                Case "eyes"
                    If variation < 10 Then
                        variation -= 1
                    End If
                Case "frontHair"
                    If variation < 14 Then
                        variation -= 1
                    End If
                Case "mouth"
                    If variation < 7 Then
                        variation -= 1
                    End If
                Case "nose"
                    If variation < 2 Then
                        variation -= 1
                    End If
                Case "rearHair"
                    If variation < 15 Then
                        variation -= 1
                    End If
            End Select
        End If

        ' The suffix is the variation plus one, padded to two digits: 8 gives "_p09" and 9 gives
        ' "_p10".
        If variation < 9 Then
            toReturn += "_p0" + (variation + 1).ToString
        Else
            toReturn += "_p" + (variation + 1).ToString
        End If

        Return toReturn
    End Function
End Class
