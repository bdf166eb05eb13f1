Partial Module MOD_PileFins
    Class PileFinConfiguration
        Public NAME As String 'The name of the FIN config
        Public TAG As String 'used to reference fin configs
        ''' <summary>
        ''' Shared by all configurations. It starts at -1, so the first tag ends in 0. It is saved
        ''' and restored with the list, so new tags carry on past the loaded ones.
        ''' </summary>
        Public Shared CounterNextTag As Integer = -1
        Public Shared Function GetNextTag() As String
            CounterNextTag += 1
            ' Tags are matched as whole strings by ReturnIndexFromTag and are stored in
            ' arrangements and files, so the prefix must not change.
            Return "FINCONGIG_" & CounterNextTag
        End Function
        ''' <summary>
        ''' Without SetTag, TAG stays Nothing. Clone relies on this and copies the tag itself.
        ''' </summary>
        Public Sub New(Optional SetTag As Boolean = False)
            If SetTag = True Then
                TAG = GetNextTag()
            End If
        End Sub
        ''' <summary>
        ''' The default of two plates selects the straight-through cases in the perimeter and width
        ''' methods.
        ''' </summary>
        Public NPLATES As Integer = 2
        Public PROFILE_TYPE As Integer = PROF_RECT
        Public Const PROF_RECT As Integer = 0
        Public Const PROF_USER As Integer = 1
        'values for rectangular fin
        Public t As Double
        Public L As Double
        Public D As Double
        'SECTION_PLATE is a Plate shaped (half) profile
        'SECTION_T is for a T shape with top and bottom flanges
        Public SECTION_TYPE As Integer = SECTION_PLATE
        Public Const SECTION_PLATE As Integer = 0
        Public Const SECTION_T As Integer = 1
        ''' <summary>
        ''' Bf is read only in the SECTION_T branches.
        ''' </summary>
        Public Bf As Double = 0 'applicable only to SECTION_TYPE <> SECTION_PLATE
        'list of 3d points (X= fin dim, Z = depth from top, Y = 0)
        Public PT As New List(Of SlabReinforcement.SlabPoint)
        ''' <summary>
        ''' Each item is cloned with its TAG, so arrangements that refer to the originals still
        ''' resolve against the copies.
        ''' </summary>
        Public Shared Function CloneList(ByRef L As List(Of PileFinConfiguration)) As List(Of PileFinConfiguration)
            Dim oL As New List(Of PileFinConfiguration)
            For Each itm As PileFinConfiguration In L
                oL.Add(itm.Clone)
            Next
            Return oL
        End Function
        ''' <summary>
        ''' With CopyTAG False the copy has no TAG, and ReturnIndexFromTag will not find it until
        ''' one is set.
        ''' </summary>
        Public Function Clone(Optional CopyTAG As Boolean = True) As PileFinConfiguration
            Dim R As New PileFinConfiguration
            R.NAME = NAME
            If CopyTAG Then R.TAG = TAG
            R.NPLATES = NPLATES
            R.PROFILE_TYPE = PROFILE_TYPE
            R.t = t
            R.L = L
            R.D = D
            R.Bf = Bf
            R.SECTION_TYPE = SECTION_TYPE
            R.PT = SlabReinforcement.SlabPoint.CloneList(PT)
            Return R
        End Function
        Public Shared Sub WriteListXML(ByRef w As Xml.XmlWriter, ByRef L As List(Of PileFinConfiguration), ByRef ID As String, Optional GENNAME As String = "PileFinConfigurationList")
            ' The second argument of WriteStartElement is the namespace. The readers match on
            ' LocalName only, so it does not affect loading.
            w.WriteStartElement(GENNAME, ID)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("CounterNextTag", CounterNextTag)
            Dim cnt As Integer = -1
            If Not (L Is Nothing) Then
                For Each itm As PileFinConfiguration In L
                    cnt += 1
                    ' The item's position in the list is used as its ID.
                    itm.WriteToXML(w, cnt, "PileFinConfiguration")
                Next
            End If
            w.WriteEndElement()
        End Sub
        Public Shared Sub ReadListXML(ByRef wn As Xml.XmlNodeList, ByRef L As List(Of PileFinConfiguration))
            ' L is always replaced, so an empty node list yields an empty list, not Nothing.
            L = New List(Of PileFinConfiguration)
            For Each ne As Xml.XmlNode In wn
                Dim NodeName As String = ne.LocalName
                Select Case NodeName
                    ' Values are written and parsed with Visual Basic conversions, which follow
                    ' the current culture.
                    Case "CounterNextTag" : CounterNextTag = CInt(ne.InnerText)
                    Case "PileFinConfiguration"
                        Dim itm As New PileFinConfiguration
                        itm.ReadXML(ne.ChildNodes)
                        L.Add(itm)
                End Select
            Next
        End Sub
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "PileFinConfiguration")
            w.WriteStartElement(GENNAME, ID)
            w.WriteAttributeString("ID", ID)
            'CODE HERE
            w.WriteElementString("NAME", NAME)
            w.WriteElementString("TAG", TAG)
            w.WriteElementString("NPLATES", NPLATES)
            w.WriteElementString("PROFILE_TYPE", PROFILE_TYPE)
            w.WriteElementString("t", t)
            w.WriteElementString("L", L)
            w.WriteElementString("D", D)
            w.WriteElementString("Bf", Bf)
            w.WriteElementString("SECTION_TYPE", SECTION_TYPE)
            ' When PT is Nothing, no PT element is written. On reading, PT then keeps the empty
            ' list from its field initialiser.
            If Not (PT Is Nothing) Then SlabReinforcement.SlabPoint.WriteListToXML(w, PT, "PT", "Node3D")
            'END CODE
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Elements missing from the file keep the field defaults: two plates, a rectangular
        ''' profile and a plate section.
        ''' </summary>
        Public Sub ReadXML(ByRef wn As Xml.XmlNodeList)
            For Each ne As Xml.XmlNode In wn
                Dim NodeName As String = ne.LocalName
                Select Case NodeName
                        'CODE HERE
                    Case "NAME" : NAME = ne.InnerText
                    Case "TAG" : TAG = ne.InnerText
                    Case "NPLATES" : NPLATES = CInt(ne.InnerText)
                    Case "PROFILE_TYPE" : PROFILE_TYPE = CInt(ne.InnerText)
                    Case "t" : t = CDbl(ne.InnerText)
                    Case "L" : L = CDbl(ne.InnerText)
                    Case "D" : D = CDbl(ne.InnerText)
                    Case "Bf" : Bf = CDbl(ne.InnerText)
                    Case "SECTION_TYPE" : SECTION_TYPE = CInt(ne.InnerText)
                    Case "PT" : SlabReinforcement.SlabPoint.ReadXMLlist(ne.ChildNodes, PT)

                        'END CODE
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns the first match, so with duplicate tags the later ones are never found. Returns
        ''' -1 for Nothing, an empty list or no match.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef L As List(Of PileFinConfiguration), ByRef TAG_TO_MATCH As String) As Integer
            If L Is Nothing Then Return -1
            If L.Count = 0 Then Return -1
            For i As Integer = 0 To L.Count - 1
                If L(i).TAG = TAG_TO_MATCH Then Return i
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Wetted perimeter: the pile circumference pi · dP plus both faces of every fin. A T
        ''' section adds the flange faces, 2 · Bf less the web thickness t, never below zero.
        ''' Negative NPLATES counts as zero. Example: dP = 0.5, dFIN = 0.1 and two plates give 1.571
        ''' + 0.4 = 1.971.
        ''' </summary>
        Public Function ReturnPerimeterFull(ByRef dP As Double, ByRef dFIN As Double) As Double
            'dp is already in geometric units (i.e. dx conversion)
            Dim Res As Double = Math.PI * dP
            Select Case SECTION_TYPE
                Case SECTION_PLATE
                    Res += Math.Max(NPLATES, 0) * dFIN * 2
                Case SECTION_T
                    ' Bf and t are used as stored here, while ReturnPerimeterFullNH scales them by
                    ' MyI.ConvDX.
                    Res += Math.Max(NPLATES, 0) * (dFIN * 2 + Math.Max(Bf * 2 - t, 0))
            End Select
            Return Res
        End Function
        ''' <summary>
        ''' Takes the pile perimeter PER directly instead of building it from a diameter.
        ''' </summary>
        Public Function ReturnPerimeterFullNH(ByRef PER As Double, ByRef dFIN As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'dp is already in geometric units (i.e. dx conversion)
            Dim Res As Double = PER
            Select Case SECTION_TYPE
                Case SECTION_PLATE
                    Res += Math.Max(NPLATES, 0) * dFIN * 2
                Case SECTION_T
                    Res += Math.Max(NPLATES, 0) * (dFIN * 2 + Math.Max((Bf * 2 - t) * MyI.ConvDX, 0))
            End Select
            Return Res
        End Function
        ''' <summary>
        ''' Works like ReturnPerimeterArroundFins, but takes the pile perimeter PER instead of a
        ''' diameter and scales Bf and t by MyI.ConvDX. With fewer than 2 plates it returns the bare
        ''' perimeter.
        ''' </summary>
        Public Function ReturnPerimeterArroundFinsNH(ByRef PER As Double, ByRef dFIN As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            'Return the length of the perimeter around the fins
            If NPLATES < 2 Then Return PER
            Dim Res As Double
            Select Case NPLATES
                Case 2
                    Select Case SECTION_TYPE
                        Case SECTION_PLATE
                            ' With two plates the wrap follows the pile and both faces of each
                            ' fin, as in ReturnPerimeterFullNH.
                            Res = PER + dFIN * NPLATES * 2
                        Case SECTION_T
                            Res = PER + (dFIN * 2 + Math.Max((Bf * 2 - t) * MyI.ConvDX, 0)) * NPLATES
                    End Select
                Case Else
                    Select Case SECTION_TYPE
                        Case SECTION_PLATE
                            Dim AlphaRAD As Double
                            AlphaRAD = Math.PI / NPLATES
                            ' R is PER / pi, which is the pile diameter, so 0.5 * R + dFIN is the
                            ' distance from the axis to a fin tip.
                            Dim R As Double = PER / Math.PI
                            'equivalent perimeter
                            Dim EqPerimeter As Double
                            ' With three or more plates the wrap is the polygon of straight chords
                            ' joining neighbouring fin tips, each 2 · r · sin(pi / NPLATES) long.
                            ' This polygon replaces PER rather than adding to it. Example: PER =
                            ' pi · 0.4, dFIN = 0.1 and NPLATES = 4 give r = 0.3, a chord of 0.424
                            ' and a result of 1.697.
                            EqPerimeter = (0.5 * R + dFIN) * Math.Sin(AlphaRAD) * 2 * NPLATES
                            Res = EqPerimeter
                        Case SECTION_T
                            'equivalent perimeter
                            Dim EqPerimeter As Double
                            'Assume a 2 side figure with lower Angle 2 x AlphaLowerFlangeRad = pi/nPLates, Lower side Bf·NPLATES, And upper side 2 · R = PER / Math.PI
                            '
                            '                     / \ 
                            '                    /   \
                            '               Dupper\   \  lupper the upper side is a circle arc
                            '                  /   \   \
                            '                 /______\   \
                            '                  -------     \
                            '                     |         \ lupper
                            '                     |          \   \
                            '                    Bf·NPLATES (Bf x Nplates)    \   \
                            '                     |           \   \
                            '                     |____________\   \
                            '                     |   2_ R alpha \   \
                            '                     |____________________\
                            '
                            Dim AlphaLowerFlangeRad As Double = Math.PI / NPLATES
                            Dim Dupper As Double = NPLATES * Bf
                            Dim R As Double = PER / Math.PI
                            ' LUpper is the distance from the axis to a flange corner, with half
                            ' the flange width on one leg and the tip radius on the other.
                            ' AlphaLUpper is the angle that half a flange subtends at the axis.
                            Dim LUpper As Double = Math.Sqrt(Math.Pow(0.5 * Bf * MyI.ConvDX, 2) + Math.Pow(0.5 * R + dFIN, 2))
                            Dim AlphaLUpper As Double = Math.Atan(0.5 * Bf * MyI.ConvDX / (0.5 * R + dFIN))
                            ' AlphaBetween is the angle left between neighbouring flanges. When
                            ' the flanges overlap in angle it turns negative, and LBetwen turns
                            ' negative with it.
                            Dim AlphaBetween = AlphaLowerFlangeRad - 2 * AlphaLUpper
                            ' LBetwen is the chord between the corners of neighbouring flanges at
                            ' radius LUpper.
                            Dim LBetwen As Double = LUpper * Math.Sin(AlphaBetween / 2) * 2
                            EqPerimeter = (Dupper + LBetwen) * NPLATES
                            Res = EqPerimeter
                    End Select
            End Select
            Return Res
        End Function
        Public Function ReturnPerimeterArroundFins(ByRef dp As Double, ByRef dFIN As Double) As Double
            'Return the length of the perimeter around the fins

            If NPLATES < 2 Then Return Math.PI * dp
            Dim Res As Double
            Select Case NPLATES
                Case 2
                    Dim PER As Double = dp * Math.PI
                    Select Case SECTION_TYPE
                        Case SECTION_PLATE
                            Res = PER + dFIN * NPLATES * 2
                        Case SECTION_T
                            ' Bf and t are used unscaled here, unlike in the NH variant, so they
                            ' must be in the same units as dp and dFIN.
                            Res = PER + (dFIN * 2 + Math.Max(Bf * 2 - t, 0)) * NPLATES
                    End Select
                Case Else
                    Select Case SECTION_TYPE
                        Case SECTION_PLATE
                            Dim AlphaRAD As Double
                            AlphaRAD = Math.PI / NPLATES
                            'equivalent perimeter
                            Dim EqPerimeter As Double
                            ' Here dp is the pile diameter, so 0.5 * dp + dFIN is the tip radius.
                            ' The chord polygon replaces the pile circumference rather than adding
                            ' to it.
                            EqPerimeter = (0.5 * dp + dFIN) * Math.Sin(AlphaRAD) * 2 * NPLATES
                            Res = EqPerimeter
                        Case SECTION_T
                            'equivalent perimeter
                            Dim EqPerimeter As Double
                            'Assume a 2 side figure with lower Angle 2 x AlphaLowerFlangeRad = pi/nPLates, Lower side Bf·NPLATES, And upper side 2 · R = PER / Math.PI
                            '
                            '                     / \ 
                            '                    /   \
                            '               Dupper\   \  lupper the upper side is a circle arc
                            '                  /   \   \
                            '                 /______\   \
                            '                  -------     \
                            '                     |         \ lupper
                            '                     |          \   \
                            '                    Bf·NPLATES (Bf x Nplates)    \   \
                            '                     |           \   \
                            '                     |____________\   \
                            '                     |   2_ R alpha \   \
                            '                     |____________________\
                            '
                            Dim AlphaLowerFlangeRad As Double = Math.PI / NPLATES
                            Dim Dupper As Double = NPLATES * Bf
                            ' R holds the diameter here as well, which matches the 0.5 * R in the
                            ' next lines.
                            Dim R As Double = dp
                            Dim LUpper As Double = Math.Sqrt(Math.Pow(0.5 * Bf, 2) + Math.Pow(0.5 * R + dFIN, 2))
                            Dim AlphaLUpper As Double = Math.Atan(0.5 * Bf / (0.5 * R + dFIN))
                            Dim AlphaBetween = AlphaLowerFlangeRad - 2 * AlphaLUpper
                            Dim LBetwen As Double = LUpper * Math.Sin(AlphaBetween / 2) * 2
                            EqPerimeter = (Dupper + LBetwen) * NPLATES
                            Res = EqPerimeter
                    End Select
            End Select
            Return Res
        End Function
        ''' <summary>
        ''' Returns the fin size at MyDepth. The result is 0 outside the range from DepthToFins to
        ''' DepthToFins plus the fin length, and both ends count as inside. convLD converts MyDepth
        ''' and DepthToFins into fin units.
        ''' </summary>
        Public Function ReturnFinAtDepth(ByRef MyDepth As Double, ByRef convLD As Double, ByRef DepthToFins As Double, ByVal ConvertToLengthUnits As Boolean) As Double
            'save time in case of depth < DepthToFins or > DepthToFins + L
            If MyDepth < DepthToFins Then Return 0
            Dim LeffFIN, ConvFIN As Double
            ' GetLength works in fin units, so passing 1 / convLD gives the length in the units of
            ' MyDepth.
            LeffFIN = GetLength(1 / convLD) 'convLD is the convf
            If MyDepth > (DepthToFins + LeffFIN) Then Return 0
            ConvFIN = 1
            If ConvertToLengthUnits Then ConvFIN = 1 / convLD
            Select Case PROFILE_TYPE
                Case PROF_RECT
                    Return D * ConvFIN
                Case PROF_USER
                    'use list of points PT
                    Dim dep As Double
                    ' User points are looked up by X, the depth along the fin, and the size is
                    ' interpolated from Z, so PT must be sorted by rising X. A depth past the last
                    ' point, a list with fewer than two points, or an unknown profile type all
                    ' give 0.
                    dep = (MyDepth - DepthToFins) * convLD
                    For i As Integer = 1 To PT.Count - 1
                        If dep <= PT(i).X Then
                            ' A depth before PT(0).X still uses the first segment, from PT(0) to
                            ' PT(1).
                            Return (GeometryHelpers.Find_VALinBetweenX(dep, PT(i - 1).X, PT(i - 1).Z, PT(i).X, PT(i).Z)) * ConvFIN
                        End If
                    Next
                    Return 0
            End Select
        End Function


        ''' <summary>
        ''' For PROF_USER the length is the last point's X, so the last point must be the deepest.
        ''' An unknown PROFILE_TYPE returns 0.
        ''' </summary>
        Public Function GetLength(ByRef convDX As Double) As Double
            Select Case PROFILE_TYPE
                Case PROF_RECT
                    Return L * convDX
                Case PROF_USER
                    If PT Is Nothing Then Return 0
                    If PT.Count = 0 Then Return 0
                    Return PT(PT.Count - 1).X * convDX
            End Select
        End Function
        ''' <summary>
        ''' Order matters here. The local outline is first squeezed in X, then rotated about the
        ''' origin for pile inclination, and only then moved to PileX, PileZ, so the rotation pivots
        ''' on the pile head.
        ''' </summary>
        Function GenerateDrawNodesPileNH(ByRef PileNodes As List(Of SlabReinforcement.SlabPoint), ByRef PileX As Double, ByRef PileZ As Double, ByRef ANGLE_PILE_VRAD As Double, ByVal FIN_ROTATION_RAD As Double, ByRef LSTART As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, Optional LOCAL_PILE_ROT_RAD As Double = 0) As List(Of SlabReinforcement.SlabPoint)
            'this sub also generate the split points of the PileNodes
            Dim NodesFIN As List(Of SlabReinforcement.SlabPoint)
            NodesFIN = GenerateDrawNodePositionsNHfull(PileNodes, MyI, LSTART, LOCAL_PILE_ROT_RAD)
            If NodesFIN Is Nothing Then Return NodesFIN
            'Finally use the shifting and rotation point, if any
            If (FIN_ROTATION_RAD + LOCAL_PILE_ROT_RAD) <> 0 Then
                'rotation 
                If FIN_ROTATION_RAD + LOCAL_PILE_ROT_RAD <> 0 Then
                    For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                        ' Scaling X by the cosine of the total rotation draws the fin as seen from
                        ' the side: 60 degrees halves the width and 90 degrees collapses it to a
                        ' line.
                        nd.X *= Math.Cos(FIN_ROTATION_RAD + LOCAL_PILE_ROT_RAD)
                    Next
                End If
            End If
            'If the ANGLE_PILE_VRAD <> 90° than rotate for the added angle
            If Math.Round(ANGLE_PILE_VRAD, 4) <> Math.Round(Math.PI / 2, 4) Then
                Dim ANGLE_ROT As Double = (ANGLE_PILE_VRAD - Math.PI / 2)
                Dim sx As Double = 0
                Dim sy As Double = 0
                GeometryHelpers.Rotate_CoordinatesMult(NodesFIN, sx, sy, ANGLE_ROT)
            End If
            'shift by PileX, PileZ
            For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                nd.X += PileX
                nd.Y += PileZ
            Next

            Return NodesFIN
        End Function
        ''' <summary>
        ''' Builds the fin outline in local pile coordinates: X across the fin and Y along the pile.
        ''' Returns Nothing for a user profile with fewer than two points.
        ''' </summary>
        Function GenerateDrawNodePositionsNHfull(ByRef PileNodes As List(Of SlabReinforcement.SlabPoint), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef LSTART As Double, Optional LOCAL_PILE_ROT_RAD As Double = 0) As List(Of SlabReinforcement.SlabPoint)
            'this sub also generate the split points of the PileNodes
            Dim NodesFIN As New List(Of SlabReinforcement.SlabPoint)
            Select Case PROFILE_TYPE
                Case PROF_RECT
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = 0})
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = D * MyI.ConvDX, .Y = 0})
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = D * MyI.ConvDX, .Y = L * MyI.ConvDX})
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = L * MyI.ConvDX})
                Case PROF_USER
                    If PT.Count <= 1 Then Return Nothing
                    ' A user profile whose first or last point has a nonzero size is closed back
                    ' to X = 0 at that depth, so the outline starts and ends on the axis.
                    If PT(0).Z > 0 Then NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = PT(0).X * MyI.ConvDX})
                    For Each pti As SlabReinforcement.SlabPoint In PT
                        NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = pti.Z * MyI.ConvDX, .Y = pti.X * MyI.ConvDX})
                    Next
                    Dim ENDpt As Integer = PT.Count - 1
                    If PT(ENDpt).Z > 0 Then NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = PT(ENDpt).X * MyI.ConvDX})
            End Select
            'divide as per BasePile
            'ONLY for "PROF_RECT" and for NH pile
            Dim LBase As New List(Of Double)
            ' LBase holds the position along the pile of every outline point and must stay
            ' index-aligned with NodesFIN. Every insert below goes into both lists at the same
            ' index.
            For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                nd.Y += LSTART
                LBase.Add(nd.Y)
            Next
            'the last line is outside the circle, so should not be splitted
            For i As Integer = 0 To PileNodes.Count - 2 '1 less than the number of nodes..i.e. max index is NODES.count-2
                Dim L As Double = PileNodes(i).X
                'find the first bigger (abs) value of X
                Dim ID As Integer
                ID = GeometryHelpers.Find_StartPointInX(LBase, L)
                If ID >= 0 Then
                    'the value was found..check that is not equal to ANY other value
                    'return -1 if an additional node should be created
                    If Math.Round(L, 4) <> Math.Round(LBase(ID), 4) Then
                        'create a value in XCustomP by interpolation and break the loop
                        Dim i2 As Integer = i + 1
                        Dim xjp1 = PileNodes(i2).X
                        'verify if found section to split is between the next profile Y and not beyond it [ID+1]
                        If Math.Round(LBase(ID), 4) <> Math.Round(xjp1, 4) Then
                            Dim ph As New SlabReinforcement.SlabPoint
                            ph.Y = L
                            'interpolate value of X along LBase(ID,ID+1)

                            ph.X = GeometryHelpers.Find_VALinBetweenX(L, LBase(ID), NodesFIN(ID).X, LBase(ID + 1), NodesFIN(ID + 1).X)
                            LBase.Insert(ID + 1, L)
                            NodesFIN.Insert(ID + 1, ph) 'add the new point
                        End If
                    End If
                End If
            Next
            'change sign to the Y of the PT nodefin in order to be drawn according to a direct system with Down=pozitive 
            For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                ' This runs after the splitting so that inserted points, whose Y was set from
                ' positive pile positions, are flipped as well.
                nd.Y *= -1
            Next
            'Mirror the NodesFIN for the else part of the user defined if
            For i As Integer = 0 To NodesFIN.Count - 1
                Dim Pval As Double = Math.Abs(NodesFIN(i).Y)
                'for each point in mirrored PT find the position on the pile and the rotation and alter the values in NodesFIN
                For ii As Integer = 0 To PileNodes.Count - 2
                    If Pval >= Math.Abs(PileNodes(ii).X) And Pval <= Math.Abs(PileNodes(ii + 1).X) Then
                        'the point I need to divide is comprised between ii and ii+1
                        'find the Ymirrored value by interpolating between
                        Dim YINT As Double = GeometryHelpers.Find_VALinBetweenX(Pval, PileNodes(ii).X, PileNodes(ii).Y, PileNodes(ii + 1).X, PileNodes(ii + 1).Y)
                        NodesFIN(i).X += 0.5 * YINT
                        Exit For
                    End If
                Next

            Next

            Return NodesFIN
        End Function
        ''' <summary>
        ''' Follows the same steps as GenerateDrawNodePositionsNHfull but keeps only the outer edge:
        ''' two points for a rectangle, or the user points without closing to the axis. The result
        ''' is an open line.
        ''' </summary>
        Function GenerateDrawNodePositionsNHEndPlate(ByRef PileNodes As List(Of SlabReinforcement.SlabPoint), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef LSTART As Double, Optional LOCAL_PILE_ROT_RAD As Double = 0) As List(Of SlabReinforcement.SlabPoint)
            'this sub also generate the split points of the PileNodes
            Dim NodesFIN As New List(Of SlabReinforcement.SlabPoint)
            Select Case PROFILE_TYPE
                Case PROF_RECT
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = D * MyI.ConvDX, .Y = 0})
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = D * MyI.ConvDX, .Y = L * MyI.ConvDX})
                Case PROF_USER
                    If PT.Count <= 1 Then Return Nothing
                    For Each pti As SlabReinforcement.SlabPoint In PT
                        NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = pti.Z * MyI.ConvDX, .Y = pti.X * MyI.ConvDX})
                    Next
            End Select
            'divide as per BasePile
            'ONLY for "PROF_RECT" and for NH pile
            Dim LBase As New List(Of Double)
            For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                nd.Y += LSTART
                LBase.Add(nd.Y)
            Next
            'the last line is outside the circle, so should not be splitted
            For i As Integer = 0 To PileNodes.Count - 2 '1 less than the number of nodes..i.e. max index is NODES.count-2
                Dim L As Double = PileNodes(i).X
                'find the first bigger (abs) value of X
                Dim ID As Integer
                ID = GeometryHelpers.Find_StartPointInX(LBase, L)
                If ID >= 0 Then
                    'the value was found..check that is not equal to ANY other value
                    'return -1 if an additional node should be created
                    If Math.Round(L, 4) <> Math.Round(LBase(ID), 4) Then
                        'create a value in XCustomP by interpolation and break the loop
                        Dim i2 As Integer = i + 1
                        Dim xjp1 = PileNodes(i2).X
                        'verify if found section to split is between the next profile Y and not beyond it [ID+1]
                        If Math.Round(LBase(ID), 4) <> Math.Round(xjp1, 4) Then
                            Dim ph As New SlabReinforcement.SlabPoint
                            ph.Y = L
                            'interpolate value of X along LBase(ID,ID+1)

                            ph.X = GeometryHelpers.Find_VALinBetweenX(L, LBase(ID), NodesFIN(ID).X, LBase(ID + 1), NodesFIN(ID + 1).X)
                            LBase.Insert(ID + 1, L)
                            NodesFIN.Insert(ID + 1, ph) 'add the new point
                        End If
                    End If
                End If
            Next
            'change sign to the Y of the PT nodefin in order to be drawn according to a direct system with Down=pozitive 
            For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                nd.Y *= -1
            Next
            'Mirror the NodesFIN for the else part of the user defined if
            For i As Integer = 0 To NodesFIN.Count - 1
                Dim Pval As Double = Math.Abs(NodesFIN(i).Y)
                'for each point in mirrored PT find the position on the pile and the rotation and alter the values in NodesFIN
                For ii As Integer = 0 To PileNodes.Count - 2
                    If Pval >= Math.Abs(PileNodes(ii).X) And Pval <= Math.Abs(PileNodes(ii + 1).X) Then
                        'the point I need to divide is comprised between ii and ii+1
                        'find the Ymirrored value by interpolating between
                        Dim YINT As Double = GeometryHelpers.Find_VALinBetweenX(Pval, PileNodes(ii).X, PileNodes(ii).Y, PileNodes(ii + 1).X, PileNodes(ii + 1).Y)
                        NodesFIN(i).X += 0.5 * YINT
                        Exit For
                    End If
                Next

            Next

            Return NodesFIN
        End Function
        ''' <summary>
        ''' Builds the closed outline of a T flange seen from the side. The edge line comes from
        ''' GenerateDrawNodePositionsNHEndPlate, so X starts at the pile wall. The steps run in this
        ''' order: squeeze X by the cosine of the rotation, rotate for pile inclination, widen into
        ''' a band, and shift to PileX, PileZ last.
        ''' </summary>
        Function GenerateDrawNodesPileTFlangeExact(ByRef PileNodes As List(Of SlabReinforcement.SlabPoint), ByRef PileX As Double, ByRef PileZ As Double, ByRef ANGLE_PILE_VRAD As Double, ByVal FIN_ROTATION_RAD As Double, ByRef LSTART As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyF As PileFinConfiguration, Optional LOCAL_PILE_ROT_RAD As Double = 0) As List(Of SlabReinforcement.SlabPoint)
            'this sub also generate the split points of the PileNodes
            Dim NodesFIN As List(Of SlabReinforcement.SlabPoint)
            'for tflanges the origin should be at pile wall and in a direct coord system (positive = Down)
            NodesFIN = GenerateDrawNodePositionsNHEndPlate(PileNodes, MyI, LSTART, LOCAL_PILE_ROT_RAD)
            If NodesFIN Is Nothing Then Return NodesFIN
            'Finally use the shifting and rotation point, if any
            If (FIN_ROTATION_RAD + LOCAL_PILE_ROT_RAD) <> 0 Then
                'rotation 
                If FIN_ROTATION_RAD + LOCAL_PILE_ROT_RAD <> 0 Then
                    For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                        nd.X *= Math.Cos(FIN_ROTATION_RAD + LOCAL_PILE_ROT_RAD)
                    Next
                End If
            End If
            'If the ANGLE_PILE_VRAD <> 90° than rotate for the added angle
            If Math.Round(ANGLE_PILE_VRAD, 4) <> Math.Round(Math.PI / 2, 4) Then
                Dim ANGLE_ROT As Double = (ANGLE_PILE_VRAD - Math.PI / 2)
                Dim sx As Double = 0
                Dim sy As Double = 0
                GeometryHelpers.Rotate_CoordinatesMult(NodesFIN, sx, sy, ANGLE_ROT)
            End If

            'add the points shifted by R·cos(theta)

            Dim ALPHAHVRAD As Double = FIN_ROTATION_RAD - Math.PI / 2
            Dim FinalFinNodes As New List(Of SlabReinforcement.SlabPoint)

            'this must be handled with reference to LOCAL_PILE_ROT_RAD=0
            If Math.Round(Math.Abs(Math.Cos(ALPHAHVRAD)), 3) = 0 Then
                'sin angle is = 1 (plus or minus) for ALPHARAD
                'add a series of points which comprise the NodesFINS displaced by t·sin(alpha)
                FinalFinNodes.AddRange(NodesFIN)
                ' In this branch the band is the edge line plus a copy offset in X by t times
                ' sin(ALPHAHVRAD). Sin is ±1 here, so the side of the offset follows the rotation
                ' direction. The copy is walked backwards so the two sides join into one closed
                ' outline.
                For i As Integer = NodesFIN.Count - 1 To 0 Step -1
                    FinalFinNodes.Add(New SlabReinforcement.SlabPoint With {.X = NodesFIN(i).X - t * MyI.ConvDX * Math.Sin(ALPHAHVRAD), .Y = NodesFIN(i).Y})
                Next
            Else
                'the fin X must be shifted along the direction of the beam
                Dim BfSIN = Bf / 2 * MyI.ConvDX '
                ' Otherwise the band is Bf times cos(ALPHAHVRAD) wide, split half to each side of
                ' the edge line, and offset at right angles to the pile axis. Example: Bf = 0.2,
                ' ConvDX = 1, FIN_ROTATION_RAD = 90 degrees and a vertical pile give offsets of
                ' ±0.1 in X and none in Y.
                For i As Integer = 0 To NodesFIN.Count - 1
                    FinalFinNodes.Add(New SlabReinforcement.SlabPoint With {.X = NodesFIN(i).X - BfSIN * Math.Cos(ALPHAHVRAD) * Math.Sin(ANGLE_PILE_VRAD), .Y = NodesFIN(i).Y + BfSIN * Math.Cos(ALPHAHVRAD) * Math.Cos(ANGLE_PILE_VRAD)})
                Next
                ' The second side runs in reverse so its end meets the start of the first side,
                ' closing the outline.
                For i As Integer = NodesFIN.Count - 1 To 0 Step -1
                    FinalFinNodes.Add(New SlabReinforcement.SlabPoint With {.X = NodesFIN(i).X + BfSIN * Math.Cos(ALPHAHVRAD) * Math.Sin(ANGLE_PILE_VRAD), .Y = NodesFIN(i).Y - BfSIN * Math.Cos(ALPHAHVRAD) * Math.Cos(ANGLE_PILE_VRAD)})
                Next
            End If
            'shift by PileX, PileZ
            For Each nd As SlabReinforcement.SlabPoint In FinalFinNodes
                nd.X += PileX
                nd.Y += PileZ
            Next

            Return FinalFinNodes
        End Function
        ''' <summary>
        ''' Flange variant: a rectangle Bf wide centred on X = 0, or the user points as given. An
        ''' empty PT gives an empty list, not Nothing.
        ''' </summary>
        Function GenerateDrawNodePositionsNHfullFlange(ByRef PileNodes As List(Of SlabReinforcement.SlabPoint), ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef LSTART As Double, Optional LOCAL_PILE_ROT_RAD As Double = 0) As List(Of SlabReinforcement.SlabPoint)
            'this sub also generate the split points of the PileNodes
            Dim NodesFIN As New List(Of SlabReinforcement.SlabPoint)
            Select Case PROFILE_TYPE
                Case PROF_RECT
                    'the region is doubled in X to form the central Web profile
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = -Bf / 2 * MyI.ConvDX, .Y = 0})
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = Bf / 2 * MyI.ConvDX, .Y = 0})
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = Bf / 2 * MyI.ConvDX, .Y = L * MyI.ConvDX})
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = -Bf / 2 * MyI.ConvDX, .Y = L * MyI.ConvDX})
                Case PROF_USER
                    For Each pti As SlabReinforcement.SlabPoint In PT
                        NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = pti.Z * MyI.ConvDX, .Y = pti.X * MyI.ConvDX})
                    Next
            End Select
            'divide as per BasePile
            'ONLY for "PROF_RECT" and for NH pile
            Dim LBase As New List(Of Double)
            For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                nd.Y += LSTART
                LBase.Add(nd.Y)
            Next
            'the last line is outside the circle, so should not be splitted
            For i As Integer = 0 To PileNodes.Count - 2 '1 less than the number of nodes..i.e. max index is NODES.count-2
                Dim L As Double = PileNodes(i).X
                'find the first bigger (abs) value of X
                Dim ID As Integer
                ID = GeometryHelpers.Find_StartPointInX(LBase, L)
                If ID >= 0 Then
                    'the value was found..check that is not equal to ANY other value
                    'return -1 if an additional node should be created
                    If Math.Round(L, 4) <> Math.Round(LBase(ID), 4) Then
                        'create a value in XCustomP by interpolation and break the loop
                        Dim i2 As Integer = i + 1
                        Dim xjp1 = PileNodes(i2).X
                        'verify if found section to split is between the next profile Y and not beyond it [ID+1]
                        If Math.Round(LBase(ID), 4) <> Math.Round(xjp1, 4) Then
                            Dim ph As New SlabReinforcement.SlabPoint
                            ph.Y = L
                            'interpolate value of X along LBase(ID,ID+1)

                            ph.X = GeometryHelpers.Find_VALinBetweenX(L, LBase(ID), NodesFIN(ID).X, LBase(ID + 1), NodesFIN(ID + 1).X)
                            LBase.Insert(ID + 1, L)
                            NodesFIN.Insert(ID + 1, ph) 'add the new point
                        End If
                    End If
                End If
            Next
            'change sign to the Y of the PT nodefin in order to be drawn according to a direct system with Down=pozitive 
            For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                nd.Y *= -1
            Next
            'Mirror the NodesFIN for the else part of the user defined if
            For i As Integer = 0 To NodesFIN.Count - 1
                Dim Pval As Double = Math.Abs(NodesFIN(i).Y)
                'for each point in mirrored PT find the position on the pile and the rotation and alter the values in NodesFIN
                For ii As Integer = 0 To PileNodes.Count - 2
                    If Pval >= Math.Abs(PileNodes(ii).X) And Pval <= Math.Abs(PileNodes(ii + 1).X) Then
                        'the point I need to divide is comprised between ii and ii+1
                        'find the Ymirrored value by interpolating between
                        Dim YINT As Double = GeometryHelpers.Find_VALinBetweenX(Pval, PileNodes(ii).X, PileNodes(ii).Y, PileNodes(ii + 1).X, PileNodes(ii + 1).Y)
                        NodesFIN(i).X += 0.5 * YINT
                        Exit For
                    End If
                Next

            Next

            Return NodesFIN
        End Function
        ''' <summary>
        ''' Uses the same transform order as GenerateDrawNodesPileNH: squeeze X, rotate for
        ''' inclination, then translate.
        ''' </summary>
        Function GenerateDrawNodePositionsHelicalFull(ByRef LEXT As Double, ByRef Dext As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef ANGLE_PILE_VRAD As Double, ByRef PILEZ As Double, ByRef PILEX As Double, ByRef LSTART As Double, ByRef DMAIN As Double, ByVal FIN_ROTATION_RAD As Double, Optional LOCAL_PILE_ROT_RAD As Double = 0) As List(Of SlabReinforcement.SlabPoint)
            'this sub also generate the split points of the PileNodes
            Dim NodesFIN As List(Of SlabReinforcement.SlabPoint)
            NodesFIN = GenerateDrawNodePositionsHelical(LEXT, Dext, MyI, LSTART, DMAIN)
            If NodesFIN Is Nothing Then Return NodesFIN
            'Finally use the shifting and rotation point, if any
            If (FIN_ROTATION_RAD + LOCAL_PILE_ROT_RAD) <> 0 Then
                'rotation 
                If FIN_ROTATION_RAD + LOCAL_PILE_ROT_RAD <> 0 Then
                    For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                        nd.X *= Math.Cos(FIN_ROTATION_RAD + LOCAL_PILE_ROT_RAD)
                    Next
                End If
            End If
            'If the ANGLE_PILE_VRAD <> 90° than rotate for the added angle
            If Math.Round(ANGLE_PILE_VRAD, 4) <> Math.Round(Math.PI / 2, 3) Then
                Dim ANGLE_ROT As Double = (ANGLE_PILE_VRAD - Math.PI / 2)
                Dim sx As Double = 0
                Dim sy As Double = 0
                GeometryHelpers.Rotate_CoordinatesMult(NodesFIN, sx, sy, ANGLE_ROT)
            End If
            'shift by PileX, PileZ
            For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                nd.X += PILEX
                nd.Y += PILEZ
            Next

            Return NodesFIN
        End Function
        ''' <summary>
        ''' Builds the helical plate outline with Y already negative downward and shifted by LSTART,
        ''' so no later flip is needed.
        ''' </summary>
        Function GenerateDrawNodePositionsHelical(ByRef LEXT As Double, ByRef Dext As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef LSTART As Double, ByRef Dmain As Double) As List(Of SlabReinforcement.SlabPoint)
            Dim NodesFIN As New List(Of SlabReinforcement.SlabPoint)

            Select Case PROFILE_TYPE
                Case PROF_RECT
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = 0})
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = D * MyI.ConvDX, .Y = 0})
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = D * MyI.ConvDX, .Y = -L * MyI.ConvDX})
                    NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = -L * MyI.ConvDX})
                Case PROF_USER
                    If PT.Count <= 1 Then Return Nothing
                    If PT(0).Z > 0 Then NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = -PT(0).X * MyI.ConvDX})
                    For Each pti As SlabReinforcement.SlabPoint In PT
                        NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = pti.Z * MyI.ConvDX, .Y = -pti.X * MyI.ConvDX})
                    Next
                    Dim ENDpt As Integer = PT.Count - 1
                    If PT(ENDpt).Z > 0 Then NodesFIN.Add(New SlabReinforcement.SlabPoint With {.X = PT(ENDpt).Z * MyI.ConvDX, .Y = -PT(ENDpt).X * MyI.ConvDX})
            End Select
            'shift by LSTART
            For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                nd.Y += -LSTART
            Next
            ' Only this path adds half the main diameter to X. The paths below return the outline
            ' without that offset.
            If LEXT <= 0 Or Dext = 0 Then
                Dim Dmainpc As Double = Dmain * 0.5 * MyI.ConvDX
                For Each nd As SlabReinforcement.SlabPoint In NodesFIN
                    nd.X += Dmainpc
                Next
                Return NodesFIN
            End If
            Dim LastNode As Integer = NodesFIN.Count - 1
            ' Nothing is inserted when LEXT lies at or beyond the depth of the last point, or
            ' before the depth of the first point. Depths are compared as absolute values of Y, so
            ' LEXT is measured from the same origin as LSTART.
            If LEXT >= Math.Abs(NodesFIN(LastNode).Y) Or LEXT < Math.Abs(NodesFIN(0).Y) Then
                Return NodesFIN
            End If
            'extended pile diameter shall be served
            'add a point at LEXT, -LEXT
            For iH As Integer = 1 To NodesFIN.Count - 1
                If LEXT <= Math.Abs(NodesFIN(iH).Y) Then
                    Dim DMAGAIN As Double = GeometryHelpers.Find_VALinBetweenX(LEXT, Math.Abs(NodesFIN(iH - 1).Y), NodesFIN(iH - 1).X, Math.Abs(NodesFIN(iH).Y), NodesFIN(iH).X)
                    Dim ptADD As New SlabReinforcement.SlabPoint With {.X = DMAGAIN, .Y = -LEXT}
                    NodesFIN.Insert(iH, ptADD)
                    Exit For
                End If
            Next
            Return NodesFIN
        End Function

        ''' <summary>
        ''' LFINS and L are parallel: entry i of LFINS is the start of config L(i), so L needs at
        ''' least as many items. Returns the first fin whose span, ends included, holds LPOS, or -1.
        ''' </summary>
        Shared Function ReturnFinConfigIndexAtLength(ByRef LFINS As List(Of Double), ByRef L As List(Of PileFinConfiguration), ByRef LPOS As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Integer
            Dim id As Integer = -1
            For Each dta As Double In LFINS
                id += 1
                Dim LEND As Double = dta + L(id).GetLength(MyI.ConvDX)
                If LPOS >= dta And LPOS <= LEND Then 'LPOS is between FIN limits
                    Return id
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' valx and valy only grow, since each call keeps the larger of the passed value and this
        ''' fin's extent. Callers seed them and can accumulate over several fins.
        ''' </summary>
        Public Sub SetWidthXY(FinStartRotationDEG As Double, ByRef dfIN As Double, ByRef dPILE As Double, ByRef valx As Double, ByRef valy As Double)
            'return the used area excluded the pile perimeter DEG is with reference to Theta = 0 (below the pile)
            If NPLATES = 2 Then
                'only one element
                Dim DTotFin As Double = 2 * dfIN + dPILE
                Dim xproj As Double = Math.Abs(DTotFin * Math.Cos(GeometryHelpers.ToRadians(FinStartRotationDEG)))
                Dim yproj As Double = Math.Abs(DTotFin * Math.Sin(GeometryHelpers.ToRadians(FinStartRotationDEG)))
                valx = Math.Max(valx, xproj)
                valy = Math.Max(valy, yproj)
            Else
                'start with the SMALLER ANGLE TO BE CHECKED in the interval of the finstrartROtationDeg and this angle + 360/NPLATES
                Dim smaAngle As Double = GeometryHelpers.ToRadians(FinStartRotationDEG)
                Dim Dang As Double = Math.PI * 2 / NPLATES
                Dim DTotFin As Double = dPILE + 2 * dfIN
                Dim minx, maxx, miny, maxy As Double
                For i As Integer = 1 To NPLATES
                    'is the x from 0 to dpile/2+dfin
                    Dim valind As Double = 0.5 * DTotFin * Math.Cos(smaAngle)
                    Dim valind2 As Double = 0.5 * DTotFin * Math.Sin(smaAngle)
                    minx = Math.Min(valind, minx)
                    maxx = Math.Max(valind, maxx)
                    miny = Math.Min(valind2, miny)
                    maxy = Math.Max(valind2, maxy)
                    smaAngle += Dang
                Next
                valx = Math.Max(valx, Math.Abs(maxx - minx))
                valy = Math.Max(valy, Math.Abs(maxy - miny))
            End If
        End Sub
        ''' <summary>
        ''' Scales t, D, L and every PT coordinate by convDX, and leaves Bf as it is. Calling it
        ''' twice compounds the factor. Rounding to iRDX decimals happens after the scaling.
        ''' </summary>
        Public Sub ModifyUnits(ByRef convDX As Double, ByVal DoRound As Boolean, ByVal iRDX As Integer)
            'modidy the units
            t *= convDX
            D *= convDX
            L *= convDX
            'Bf is already in DX units
            For Each nd As SlabReinforcement.SlabPoint In PT
                nd.X *= convDX
                nd.Y *= convDX
                nd.Z *= convDX
            Next
            If DoRound Then
                t = Math.Round(t, iRDX)
                D = Math.Round(D, iRDX)
                L = Math.Round(L, iRDX)
                For Each nd As SlabReinforcement.SlabPoint In PT
                    nd.X = Math.Round(nd.X, iRDX)
                    nd.Y = Math.Round(nd.Y, iRDX)
                    nd.Z = Math.Round(nd.Z, iRDX)
                Next
            End If

        End Sub
        ''' <summary>
        ''' The first index picks the field and the second the entry. Entry 0 holds the headers, so
        ''' each field has PT.Count + 1 entries.
        ''' </summary>
        Function GenerateUserPTtable(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim NitemPT As Integer = PT.Count
            Dim res(2, NitemPT) As String
            Dim cnt As Integer = 0
            res(0, cnt) = "Point"
            res(1, cnt) = "Fin size (" & MyI.UnitD & ")"
            res(2, cnt) = "Depth from start (" & MyI.UnitD & ")"
            For Each pti As SlabReinforcement.SlabPoint In PT
                cnt += 1
                res(0, cnt) = cnt
                res(1, cnt) = Math.Round(pti.X, MyI.RoundDX)
                res(2, cnt) = Math.Round(pti.Z, MyI.RoundDX)
            Next
            Return res
        End Function
    End Class
End Module
