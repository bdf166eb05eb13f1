' Builds the text and 3D geometry for one beam or pile section, choosing each result from
' Beam.Type. Every type test uses the same three-way split: type 0, the type equal to
' BinaryResources.GetInt(3), and any other type. quickSummary and getSectionDescription format the
' dimensions held in Beam, adding the unit from CountryLookup.GeneralInfo(). DrawSection3D scales
' those dimensions by SectionDimFactor and passes them to a type-specific drawer.
' DrawSection3DPipe then fills a SectionGraphicsStorage from the vertex and index helpers, whose
' array sizes match the counts that adjustNumVertexes sets for the same type.
Partial Friend Class BeamElement
    Inherits HelixPile.ParentSection

    ''' <summary>
    ''' Picks the text through summaryKind first and through Beam.Type second. Kind 0 returns one
    ''' fixed text whatever the section type is. If summaryKind matches none of the compared values,
    ''' the empty string from the declaration is returned. Bi and Bi2 are passed ByRef but are only
    ''' read here.
    ''' </summary>
    Public Function quickSummary(ByVal summaryKind As Integer, Optional ByVal assign As Boolean = False, Optional ByRef Bi As Single = 0, Optional ByRef Bi2 As Single = 0)
        Dim summary As String = ""
        If summaryKind = 0 Then
            summary = TextDecoder.Decode("", 62846)
        ElseIf summaryKind = BinaryResources.GetInt(0) Then
            ' For this kind the text depends only on the section type. The assign flag has an
            ' effect only when the type is neither 0 nor the GetInt(3) type.
            If Beam.Type = 0 Then
                summary = TextDecoder.Decode("", 57506)
            ElseIf Beam.Type = BinaryResources.GetInt(3) Then
                summary = TextDecoder.Decode("", 58081)
            ElseIf assign Then
                summary = TextDecoder.Decode("", 62908)
            Else
                summary = TextDecoder.Decode("", 59410)
            End If
        ElseIf summaryKind = BinaryResources.GetInt(3) Then
            summary = TextDecoder.Decode("", 59398)
        ElseIf summaryKind = BinaryResources.GetInt(2) Then
            If Beam.Type = 0 Then
                ' Each dimension is joined in its default string form and followed by the same
                ' SectionDimUnit. The displayed value is therefore in the user's unit, not the
                ' scaled value used for drawing.
                summary = TextDecoder.Decode("", 62403) & Beam.D & CountryLookup.GeneralInfo().SectionDimUnit & TextDecoder.Decode("", 60881) & Beam.bf & CountryLookup.GeneralInfo().SectionDimUnit & TextDecoder.Decode("", 63198) & Beam.tf & CountryLookup.GeneralInfo().SectionDimUnit & TextDecoder.Decode("", 63530) & Beam.tw & CountryLookup.GeneralInfo().SectionDimUnit
            ElseIf Beam.Type = BinaryResources.GetInt(3) Then
                summary = TextDecoder.Decode("", 62157) & Beam.D & CountryLookup.GeneralInfo().SectionDimUnit & TextDecoder.Decode("", 57543) & Beam.tP & CountryLookup.GeneralInfo().SectionDimUnit
            ElseIf assign Then
                ' This is the only summary branch that shows Bi and Bi2. For any other kind or
                ' type, values passed for them are ignored.
                summary = TextDecoder.Decode("", 63720) & Beam.D & CountryLookup.GeneralInfo().SectionDimUnit & TextDecoder.Decode("", 61401) & Beam.tP & CountryLookup.GeneralInfo().SectionDimUnit & TextDecoder.Decode("", 59813) & Bi & CountryLookup.GeneralInfo().SectionDimUnit & TextDecoder.Decode("", 60562) & Bi2 & CountryLookup.GeneralInfo().SectionDimUnit
            Else
                summary = TextDecoder.Decode("", 63079) & Beam.D & CountryLookup.GeneralInfo().SectionDimUnit & TextDecoder.Decode("", 57543) & Beam.tP & CountryLookup.GeneralInfo().SectionDimUnit
            End If
        End If
        Return summary
    End Function

    ''' <summary>
    ''' Returns a small string grid sized from GetInt(2) and GetInt(3). In each row, column
    ''' GetInt(1) holds a label and column GetInt(0) holds its value. Row GetInt(1) gives the
    ''' section category, row GetInt(0) gives the shape name and its dimensions, and row GetInt(3)
    ''' gives additional info. Any cell left unassigned stays Nothing.
    ''' </summary>
    Public Overrides Function getSectionDescription(Optional ByVal assign As Boolean = False, Optional ByRef Bi As Single = 0, Optional ByRef Bi2 As Single = 0)
        Dim a(BinaryResources.GetInt(2) - 1, BinaryResources.GetInt(3) - 1) As String
        a(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = "Section Type"
        If Beam.Type = 0 Then
            a(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = "General beam type section"
            a(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Rectangular Steel Section"
            a(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = "D = " & Beam.D & CountryLookup.GeneralInfo().SectionDimUnit & ", BF = " & Beam.bf & CountryLookup.GeneralInfo().SectionDimUnit & ", TF = " & Beam.tf & CountryLookup.GeneralInfo().SectionDimUnit & ", TW = " & Beam.tw & CountryLookup.GeneralInfo().SectionDimUnit
        ElseIf Beam.Type = BinaryResources.GetInt(3) Then
            a(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = "Hollow structural section"
            a(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Round Steel Pipe"
            a(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = "D = " & Beam.D & CountryLookup.GeneralInfo().SectionDimUnit & ", TP = " & Beam.tP & CountryLookup.GeneralInfo().SectionDimUnit
        Else
            ' The two user-defined branches differ only in the value cell. With assign set, the
            ' coated-part perimeter (Bi) and length (Bi2) are appended after D and TP.
            If assign Then
                a(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = "User defined section"
                a(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Round Steel Pipe"
                a(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = "D = " & Beam.D & CountryLookup.GeneralInfo().SectionDimUnit & ", TP = " & Beam.tP & CountryLookup.GeneralInfo().SectionDimUnit & ", Perimeter coated part = " & Bi & CountryLookup.GeneralInfo().SectionDimUnit & ", length of coated part = " & Bi2 & CountryLookup.GeneralInfo().SectionDimUnit
            Else
                a(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) = "User defined section"
                a(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = "Round Steel Pipe"
                a(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) = "D = " & Beam.D & CountryLookup.GeneralInfo().SectionDimUnit & ", TP = " & Beam.tP & CountryLookup.GeneralInfo().SectionDimUnit
            End If

        End If
        a(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = "Additional info"
        ' Depth is compared with a stored threshold. Above it, Depth is reported as the pile group
        ' diameter; at or below it, the row reads "Not Valid Section".
        If Me.Depth > BinaryResources.GetFloat(20) Then
            a(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = "Section belongs to pile group with diameter D = " & Me.Depth & CountryLookup.GeneralInfo().SectionDimUnit
        Else
            a(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) = "Not Valid Section"
        End If
        Return a
    End Function
    ''' <summary>
    ''' Multiplies every dimension by SectionDimFactor before drawing, so the drawers get scaled
    ''' sizes while the text methods show raw ones. The pipe branch passes the outer diameter D and
    ''' an inner diameter made by subtracting a stored multiple of the wall thickness tP from D.
    ''' </summary>
    Public Function DrawSection3D(ByVal RX As Object, ByVal RY As Object, ByVal RZ As Object, ByVal sx As Object, ByVal sy As Object, ByVal sz As Object, ByVal xx As Object, ByVal yy As Object, ByVal Zz As Object, Optional ByVal Scolor As Object = 0)
        If Beam.Type = 0 Then
            Return DrawSection3Dbeam(Beam.bf * CountryLookup.GeneralInfo().SectionDimFactor, Beam.D * CountryLookup.GeneralInfo().SectionDimFactor, Beam.tf * CountryLookup.GeneralInfo().SectionDimFactor, Beam.tw * CountryLookup.GeneralInfo().SectionDimFactor, RX, RY, RZ, sx, sy, sz, xx, yy, Zz, Scolor)
        ElseIf Beam.Type = BinaryResources.GetInt(3) Then
            Return DrawSection3Dhs(Beam.D * CountryLookup.GeneralInfo().SectionDimFactor, Beam.tP * CountryLookup.GeneralInfo().SectionDimFactor, RX, RY, RZ, sx, sy, sz, xx, yy, Zz, Scolor)
        Else
            Return DrawSection3DPipe(Beam.D * CountryLookup.GeneralInfo().SectionDimFactor, (Beam.D - BinaryResources.GetDouble(11) * Beam.tP) * CountryLookup.GeneralInfo().SectionDimFactor, RX, RY, RZ, sx, sy, sz, xx, yy, Zz, Scolor)
        End If
    End Function
    ''' <summary>
    ''' Sets the five buffer counts using the same type split as the drawing code. In the last
    ''' branch, numVertex uses GetInt(169) and numIndices uses GetInt(882), which are the array
    ''' lengths allocated by SectionVerticesPipe and SectionIndicesPipe. Changing a helper's size
    ''' therefore requires changing the matching count here.
    ''' </summary>
    Public Sub adjustNumVertexes()
        If Beam.Type = 0 Then
            numVertex = BinaryResources.GetInt(81)
            numIndices = BinaryResources.GetInt(23)
            numSideNdices = BinaryResources.GetInt(174)
            numWireIndices = BinaryResources.GetInt(70)
            numWireSideIndices = BinaryResources.GetInt(70)
        ElseIf Beam.Type = BinaryResources.GetInt(3) Then
            numVertex = BinaryResources.GetInt(81)
            numIndices = BinaryResources.GetInt(27)
            numSideNdices = BinaryResources.GetInt(77)
            numWireIndices = BinaryResources.GetInt(27)
            numWireSideIndices = BinaryResources.GetInt(27)
        Else
            numVertex = BinaryResources.GetInt(169)
            numIndices = BinaryResources.GetInt(882)
            numSideNdices = BinaryResources.GetInt(1084)
            numWireIndices = BinaryResources.GetInt(882)
            numWireSideIndices = BinaryResources.GetInt(291)
        End If
    End Sub
    ''' <summary>
    ''' B1 and B2 are the scaled outer and inner diameters supplied by DrawSection3D. sx is used as
    ''' the base vertex offset for every index buffer. sy acts as a flag, and Scolor selects the
    ''' section colour.
    ''' </summary>
    Public Function DrawSection3DPipe(ByVal B1 As Object, ByVal B2 As Object, ByVal Rx As Object, ByVal RY As Object, ByVal Rz As Object, ByVal sx As Object, ByVal sy As Object, ByVal sz As Object, ByVal xx As Object, ByVal yy As Object, ByVal zz As Object, Optional ByVal Scolor As Object = 0)
        Dim seg As New HelixPile.SectionGraphicsStorage


        seg.Sectionvertices = SectionVerticesPipe(B1, B2, Rx, RY, Rz, sz, xx, yy)
        seg.Wirevertices = SectionWireVerticesPipe(B1, B2, Rx, RY, Rz, sz, xx, yy, zz)
        seg.Sectionindices = SectionIndicesPipe(sx)
        seg.Sectioncolors = SectionColorsPipe(Scolor)


        seg.Wireindices = WireIndicesPipe(sx)
        seg.Wirecolors = WireColorsPipe()

        ' The side and wire-side index buffers are filled only when sy is truthy. Otherwise those
        ' members keep whatever value SectionGraphicsStorage starts with.
        If sy Then
            seg.SideIndices = SideIndicesPipe(sx)
            seg.WireSideIndices = WireSideIndicesPipe(sx)
        End If

        seg.renderingstyle = BinaryResources.GetInt(1)

        Return seg
    End Function
    ''' <summary>
    ''' Returns a flat array of coordinate triples, with a stride of GetInt(2) per point. The first
    ''' loop places points on a circle of radius B1/GetInt(3) around (Rx, RY) at height Rz. The
    ''' second loop does the same for b2, writing from array offset GetInt(843) so the inner ring
    ''' follows the outer ring. Each point's angle grows with i, scaled by stored constants.
    ''' </summary>
    Public Function SectionVerticesPipe(ByVal B1, ByVal b2, ByVal Rx, ByVal RY, ByVal Rz, ByVal sx, ByVal sy, ByVal sz)
        Dim arr(BinaryResources.GetInt(169) - 1) As Single

        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
            arr(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0))) = (Rx + (B1 / BinaryResources.GetInt(3)) * Math.Cos(i / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))
            arr(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0)) = (RY + (B1 / BinaryResources.GetInt(3)) * Math.Sin(i / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))
            arr(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3)) = Rz
        Next

        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(77) Step BinaryResources.GetInt(0)
            arr(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(843)) = (Rx + (b2 / BinaryResources.GetInt(3)) * Math.Cos(i / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))
            arr(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(0) + BinaryResources.GetInt(843)) = (RY + (b2 / BinaryResources.GetInt(3)) * Math.Sin(i / BinaryResources.GetDouble(135) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))
            arr(BinaryResources.GetInt(2) * (i - BinaryResources.GetInt(0)) + BinaryResources.GetInt(3) + BinaryResources.GetInt(843)) = Rz
        Next

        ' Visits every triple in the array, passing its three consecutive elements to rotatePoint
        ' along with the centre (Rx, RY, Rz) and sx, sy, sz. Both rings are therefore handled by
        ' the same call.
        For ii = BinaryResources.GetDouble(9) To arr.Count / BinaryResources.GetDouble(43) Step BinaryResources.GetDouble(9)
            rotatePoint(arr(CInt(BinaryResources.GetDouble(43) * (ii - BinaryResources.GetDouble(9)))), arr(CInt(BinaryResources.GetDouble(43) * (ii - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(9))), arr(CInt(BinaryResources.GetDouble(43) * (ii - BinaryResources.GetDouble(9)) + BinaryResources.GetDouble(11))), Rx, RY, Rz, sx, sy, sz)
        Next
        Return arr
    End Function
    ''' <summary>
    ''' Builds four-index quads that join neighbouring vertices of the first ring to the matching
    ''' vertices of the second ring. The second ring starts GetInt(77) vertices after the first. The
    ''' offset a is added to every index so the buffer refers to vertices placed after any that come
    ''' before this section.
    ''' </summary>
    Public Function SectionIndicesPipe(ByVal a)
        Dim arr(BinaryResources.GetInt(882) - 1) As Integer

        ' For each i, the quad is written in the order: ring one i, ring one i+1, ring two i+1,
        ' ring two i. Each quad takes the GetInt(15) consecutive slots that start at GetInt(15)*i.
        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(76) Step BinaryResources.GetInt(0)
            arr(BinaryResources.GetInt(15) * i) = a + i
            arr(BinaryResources.GetInt(15) * i + BinaryResources.GetInt(0)) = a + i + BinaryResources.GetInt(0)
            arr(BinaryResources.GetInt(15) * i + BinaryResources.GetInt(3)) = a + BinaryResources.GetInt(77) + i + BinaryResources.GetInt(0)
            arr(BinaryResources.GetInt(15) * i + BinaryResources.GetInt(2)) = a + BinaryResources.GetInt(77) + i
        Next
        Dim b As Integer
        b = BinaryResources.GetInt(43)
        ' The closing quad joins the last vertex index b back to vertex 0 on both rings. Without
        ' it, one gap would remain around the circumference of the tube.
        arr(BinaryResources.GetInt(15) * b) = (a + b)
        arr(BinaryResources.GetInt(15) * b + BinaryResources.GetInt(0)) = (a)
        arr(BinaryResources.GetInt(15) * b + BinaryResources.GetInt(3)) = (a + BinaryResources.GetInt(77))
        arr(BinaryResources.GetInt(15) * b + BinaryResources.GetInt(2)) = (a + BinaryResources.GetInt(77) + b)

        Return arr
    End Function
End Class
