' Holds a 256-step colour ramp, read from a bitmap row or a "#"-separated ARGB string, or computed
' from colour stops at byte positions. For generated ramps, GenerateColorArray sorts the stops and
' interpolates RGB linearly between neighbours, writing by index into a colour list that must
' already hold 256 entries. GetColorString writes the same format the string constructors parse,
' so a ramp can be saved and rebuilt. CloneDeep copies both lists so that a copy can be edited on
' its own.
Imports System.Text
Public Class genGradientColor
    Private _category As String = ""
    Public Enum GRADIENT_TYPE
        Undefined = 0
        Imported = 1
        Generated = 2
    End Enum
    ''' <summary>
    ''' One colour stop. Because X is a Byte, a stop can only sit at 0 to 255, which are exactly the
    ''' indexes of a 256-entry ramp.
    ''' </summary>
    Public Structure GRADIENT_GENERATION_DATA
        Public X As Byte
        Public Color As Color
    End Structure

    Private _name As String = ""
    Private _colorArray As New List(Of Color)
    Private _type As GRADIENT_TYPE = GRADIENT_TYPE.Imported
    Private _gdata As New List(Of GRADIENT_GENERATION_DATA)

    ''' <summary>
    ''' Takes one colour per column from row y, so the ramp length equals the bitmap width. Name and
    ''' category stay empty, and the type stays Imported.
    ''' </summary>
    Public Sub New(ByVal gradient_file As Bitmap, y As Integer)
        For i = 0 To gradient_file.Width - 1
            _colorArray.Add(gradient_file.GetPixel(i, y))
        Next
    End Sub
    Public Sub New(ByVal category As String, ByVal colorString As String)
        _category = category
        ' A string such as "#a#b" splits into an empty piece, a and b, and starting at 1 skips the
        ' piece before the first "#". Each piece is read with Val as a signed ARGB integer, which
        ' is the form GetColorString writes.
        Dim strArray As String() = Split(colorString, "#")
        For i = 1 To strArray.Count - 1
            _colorArray.Add(Color.FromArgb(CInt(Val(strArray(i)))))
        Next
    End Sub
    Public Sub New(ByVal category As String, ByVal name As String, ByVal colorString As String, ByVal gdata As List(Of GRADIENT_GENERATION_DATA))
        _name = name
        _category = category
        _type = GRADIENT_TYPE.Generated
        ' The caller's list is kept, not copied, so a later GenerateColorArray sorts that same
        ' list. The colours come from the string unchanged and are not rebuilt here.
        _gdata = gdata
        Dim strArray As String() = Split(colorString, "#")
        For i = 1 To strArray.Count - 1
            _colorArray.Add(Color.FromArgb(CInt(Val(strArray(i)))))
        Next
    End Sub
    Public Sub New(ByVal category As String, ByVal name As String, ByVal colorString As String)
        _name = name
        _category = category
        Dim strArray As String() = Split(colorString, "#")
        For i = 1 To strArray.Count - 1
            _colorArray.Add(Color.FromArgb(CInt(Val(strArray(i)))))
        Next
    End Sub
    Public Sub New(ByVal category As String, ByVal name As String, ByVal argb_color As Color)
        _type = GRADIENT_TYPE.Generated
        _name = name
        _category = category
        ' The default ramp has three stops: white at 0, the given colour at 127 and black at 255.
        Dim gd As GRADIENT_GENERATION_DATA
        gd.X = 0
        gd.Color = Color.White
        _gdata.Add(gd)
        gd.X = 127
        gd.Color = argb_color
        _gdata.Add(gd)
        gd.X = 255
        gd.Color = Color.Black
        _gdata.Add(gd)
        ' GenerateColorArray only assigns by index, so 256 placeholder entries are added first to
        ' make indexes 0 to 255 exist.
        For i = 0 To 255
            _colorArray.Add(Color.Black)
        Next
        GenerateColorArray()
    End Sub
    ''' <summary>
    ''' Does nothing unless the type is Generated. With no stops every entry becomes black, and with
    ''' one stop every entry takes its colour. Otherwise the stops are sorted, the entries before
    ''' the first stop and after the last stop take the end colours, and each pair of neighbours is
    ''' interpolated.
    ''' </summary>
    Public Sub GenerateColorArray()
        If _type = GRADIENT_TYPE.Generated Then
            If _gdata.Count = 0 Then
                For i = 0 To 255
                    _colorArray(i) = Color.Black
                Next
            ElseIf _gdata.Count = 1 Then
                For i = 0 To 255
                    _colorArray(i) = _gdata(0).Color
                Next
            Else
                With _gdata
                    ' After sorting, neighbours in the list are neighbours on the ramp.
                    .Sort(
                        Function(a As GRADIENT_GENERATION_DATA, b As GRADIENT_GENERATION_DATA)
                            Return a.X.CompareTo(b.X)
                        End Function)
                    ' With a first stop at X 10, entries 0 to 10 get its colour. A first stop at 0
                    ' skips this step.
                    If .Item(0).X > 0 Then
                        For p As Integer = 0 To .Item(0).X
                            _colorArray(p) = .Item(0).Color
                        Next
                    End If
                    For i = 0 To _gdata.Count - 2
                        ' Two stops at the same X span no entry; the next segment or the fill
                        ' after the last stop writes that position.
                        If .Item(i + 1).X = .Item(i).X Then Continue For
                        Dim red1 As Integer = .Item(i).Color.R
                        Dim green1 As Integer = .Item(i).Color.G
                        Dim blue1 As Integer = .Item(i).Color.B
                        Dim red2 As Integer = .Item(i + 1).Color.R
                        Dim green2 As Integer = .Item(i + 1).Color.G
                        Dim blue2 As Integer = .Item(i + 1).Color.B
                        ' Slope per step between neighbouring stops; the divisor is their X
                        ' distance, never zero after the check above. Red 255 at X 0 to
                        ' red 0 at X 127 gives -255/127 ≈ -2.008; at z = 64, Int(126.496) = 126.
                        Dim redSlope As Double = (red2 - red1) / (.Item(i + 1).X - .Item(i).X)
                        Dim greenSlope As Double = (green2 - green1) / (.Item(i + 1).X - .Item(i).X)
                        Dim blueSlope As Double = (blue2 - blue1) / (.Item(i + 1).X - .Item(i).X)
                        ' Both ends are inclusive, so an inner stop's position is written twice.
                        ' The later segment starts there with z = 0 and writes the stop's own
                        ' colour last.
                        For j As Integer = .Item(i).X To .Item(i + 1).X
                            Dim z As Integer = j - .Item(i).X

                            Dim r As Double = Int(redSlope * z + red1)
                            Dim g As Double = Int(greenSlope * z + green1)
                            Dim b As Double = Int(blueSlope * z + blue1)
                            If r < 0 Then
                                r = 0
                                If r > 255 Then
                                    r = 255
                                End If
                            End If
                            If g < 0 Then
                                g = 0
                                If g > 255 Then
                                    g = 255
                                End If
                            End If
                            If b < 0 Then
                                b = 0
                                If b > 255 Then
                                    b = 255
                                End If
                            End If
                            _colorArray(j) = Color.FromArgb(CInt(r), CInt(g), CInt(b))
                        Next
                    Next
                    ' A last stop at 200 fills entries 200 to 255 with its colour. At 255 the
                    ' final segment has already written that entry.
                    If .Item(.Count - 1).X < 255 Then
                        For p As Integer = .Item(.Count - 1).X To 255
                            _colorArray(p) = .Item(.Count - 1).Color
                        Next
                    End If
                End With

            End If

        End If
    End Sub
    ''' <summary>
    ''' Keeps the caller's list by reference and rebuilds at once, but the rebuild only happens if
    ''' the type is already Generated.
    ''' </summary>
    Public Sub SetGeneratedData(ByVal gdata As List(Of GRADIENT_GENERATION_DATA))
        _gdata = gdata
        GenerateColorArray()
    End Sub
    Public Function GetGeneratedData() As List(Of GRADIENT_GENERATION_DATA)
        Return _gdata
    End Function
    ''' <summary>
    ''' Changing the type does not rebuild the colours, so call GenerateColorArray after switching
    ''' to Generated.
    ''' </summary>
    Public Sub SetGradientType(type As GRADIENT_TYPE)
        _type = type
    End Sub
    Public Function GetGradientType() As GRADIENT_TYPE
        Return _type
    End Function
    Public Sub SetName(name As String)
        _name = name
    End Sub
    Public Function GetName() As String
        Return _name
    End Function
    Public Function GetCategory() As String
        Return _category
    End Function
    Public Function GetColorArray() As List(Of Color)
        Return _colorArray
    End Function
    ''' <summary>
    ''' Puts "#" before each colour's signed ARGB value, which is what the string constructors split
    ''' and parse back.
    ''' </summary>
    Public Function GetColorString() As String
        Dim sb As New StringBuilder
        For Each clr In _colorArray
            sb.Append("#")
            sb.Append(clr.ToArgb.ToString())
        Next
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Paints entries 0 to 255 into a 256 by 22 strip and shrinks it to 64 pixels wide, four
    ''' entries per pixel. Columns 8 to 29 are then copied inside a one-pixel black frame, so the
    ''' icon shows roughly entries 32 to 119. Fewer than 256 colours makes Item throw.
    ''' </summary>
    Public Function GetIcon() As Image
        Dim preimage As New Bitmap(256, 22)
        For i = 1 To 256
            For j = 1 To 22
                preimage.SetPixel(i - 1, j - 1, _colorArray.Item(i - 1))
            Next
        Next
        Dim img As Bitmap = New Bitmap(64, 22)
        Dim gphs As Graphics = Graphics.FromImage(img)
        gphs.DrawImage(preimage, New Rectangle(0, 0, 64, 22), New Rectangle(0, 0, 256, 22), GraphicsUnit.Pixel)
        gphs.Dispose()
        preimage.Dispose()

        Dim img24 As Bitmap = New Bitmap(24, 24)
        gphs = Graphics.FromImage(img24)
        gphs.DrawImage(img, New Rectangle(1, 1, 22, 22), New Rectangle(8, 0, 22, 22), GraphicsUnit.Pixel)
        gphs.DrawRectangle(Pens.Black, New Rectangle(0, 0, 23, 23))
        gphs.Dispose()
        img.Dispose()
        Return img24
    End Function

    ''' <summary>
    ''' Uses the same scaling as GetIcon at height 16. Columns 8 to 23, roughly entries 32 to 95,
    ''' fill the whole icon with no frame.
    ''' </summary>
    Public Function GetIcon16() As Image
        Dim preimage As New Bitmap(256, 16)
        For i = 1 To 256
            For j = 1 To 16
                preimage.SetPixel(i - 1, j - 1, _colorArray.Item(i - 1))
            Next
        Next
        Dim img As Bitmap = New Bitmap(64, 16)
        Dim gphs As Graphics = Graphics.FromImage(img)
        gphs.DrawImage(preimage, New Rectangle(0, 0, 64, 16), New Rectangle(0, 0, 256, 16), GraphicsUnit.Pixel)
        gphs.Dispose()
        preimage.Dispose()

        Dim img16 As Bitmap = New Bitmap(16, 16)
        gphs = Graphics.FromImage(img16)
        gphs.DrawImage(img, New Rectangle(0, 0, 16, 16), New Rectangle(8, 0, 16, 16), GraphicsUnit.Pixel)
        gphs.Dispose()
        img.Dispose()
        Return img16
    End Function

    Public Function GetImage(Optional ByVal height As Integer = 1) As Image
        Dim preview As New Bitmap(256, height)
        For y = 1 To height
            For i = 1 To 256
                preview.SetPixel(i - 1, y - 1, _colorArray.Item(i - 1))
            Next
        Next
        Return preview
    End Function

    Public Sub SetCategory(category As String)
        _category = category
    End Sub
    Private Function Cloned_category() As String
        Return _category
    End Function

    Private Function Cloned_name() As String
        Return _name
    End Function
    Private Function Cloned_colorArray() As List(Of Color)
        Dim list As New List(Of Color)
        For Each clr In _colorArray
            list.Add(clr)
        Next
        Return list
    End Function
    Private Function Cloned_type() As GRADIENT_TYPE
        Return _type
    End Function
    ''' <summary>
    ''' The copy goes into a new list, so sorting or editing the clone's stops leaves this object's
    ''' list unchanged.
    ''' </summary>
    Private Function Cloned_gdata() As List(Of GRADIENT_GENERATION_DATA)
        Dim list As New List(Of GRADIENT_GENERATION_DATA)
        For Each gd In _gdata
            Dim g As GRADIENT_GENERATION_DATA
            g.X = gd.X
            g.Color = gd.Color
            list.Add(g)
        Next
        Return list
    End Function

    Private Sub New(ByVal category As String, ByVal name As String, ByVal colorArray As List(Of Color), ByVal type As GRADIENT_TYPE, ByVal gdata As List(Of GRADIENT_GENERATION_DATA))
        _category = category
        _name = name
        _colorArray = colorArray
        _type = type
        _gdata = gdata
    End Sub
    ''' <summary>
    ''' The strings and the type are reused as they are, while both lists are new. The copy can
    ''' therefore be regenerated or edited without touching this one.
    ''' </summary>
    Public Function CloneDeep() As genGradientColor
        Return New genGradientColor(Cloned_category(), Cloned_name(), Cloned_colorArray(), Cloned_type(), Cloned_gdata())
    End Function
End Class
