Imports System.Math

Partial Module SlopeStability2
#Region "Custom Classes"
    Partial Public Class BearingPlate

        'storage of shape type, 0 - round, 1 - square

        ''' <summary>
        ''' Returns plate design bending strength assigned based on SteelUlt or SteelSLS material options for fy and for Sxx (section modulus)
        ''' </summary>
        ''' <param name="ProjInfo">Project information</param>
        ''' <param name="UseSLS">Use SLS steel code</param>
        ''' <remarks></remarks>
        Public Function BendingStrengthPlate(ByRef ProjInfo As SummaryTableBuilder.DesignSection, ByRef UseSLS As Boolean, ByRef Outstr As String, ByRef MaterialListSteelCurrent() As MaterialRoutines.Material) As Double
            ' The starting value is always replaced. UseSLS picks the yield of the SteelCodes
            ' entry at MySupportSteelCodeALL; otherwise it picks the entry at
            ' MySupportSteelCodeULT.
            Dim fyusi As Double = BinaryResources.GetDouble(9)
            If UseSLS Then
                fyusi = SteelCodes.CodeRecords(ProjInfo.MySupportSteelCodeALL).Yield
            Else
                fyusi = SteelCodes.CodeRecords(ProjInfo.MySupportSteelCodeULT).Yield
            End If

            'section modulus
            SectionModulus = (Width - Dopen) * (Thickness ^ BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(92)

            ' Outstr is replaced here, so text left from earlier calls is lost, and the following
            ' lines append to it. SectionModulus has just been written to the plate's own field
            ' from Width minus Dopen and Thickness. Any later reader of that field sees the value
            ' from the most recent call.
            Outstr = "Strength per unit width fy = " & Round(fyusi, 3) & " MPa"

            Outstr &= "Section modulus Sxx = " & Round(SectionModulus, 6) & " mm" & ProjInfo.ProjectInfo.Finish & TextDecoder.Decode("", 59324)

            ' The result is the product of the yield, the stored section modulus, the first
            ' Stresses entry of the material at SteelMatIndex, and the project Height, Width and
            ' Geometry.Span. SteelMatIndex must be a valid index into MaterialListSteelCurrent, or
            ' this line throws IndexOutOfRangeException.
            Dim bendingStrength As Double = fyusi * SectionModulus * MaterialListSteelCurrent(SteelMatIndex).Stresses(0) * ProjInfo.ProjectInfo.Height * ProjInfo.ProjectInfo.Width * ProjInfo.Geometry.Span

            ' The report repeats each factor rounded (yield and the stress factor to 3 places,
            ' modulus to 6, result to 4), so the printed product can be checked by hand against
            ' the returned value.
            Outstr &= TextDecoder.Decode("", 57509) & Round(fyusi, 3) & TextDecoder.Decode("", 62929) & Round(SectionModulus, 6) & TextDecoder.Decode("", 62929) & Round(MaterialListSteelCurrent(SteelMatIndex).Stresses(0), 3) & TextDecoder.Decode("", 57645) & Round(bendingStrength, 4) & " MPa"

            Return bendingStrength
        End Function


        ''' <summary>
        ''' Based on induced moment of pressure distribution, calculate effective bending strength for square plate
        ''' </summary>
        ''' <param name="M">Moment in t-m/L</param>
        ''' <param name="ProjectInfo">Project info</param>
        Public Function PlateBendingFromR(ByRef M As Double, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Outstr As String) As Double
            ' M is divided by the loaded width Width·Span raised to the resource 11 power. The
            ' arithmetic is Double, so a zero Width or Span gives infinity or NaN here rather than
            ' an exception.
            Dim A As Double = M / ((Width * ProjectInfo.Span) ^ BinaryResources.GetDouble(11)) 'max stress, local units

            ' Sa uses the net width Width minus Dopen, squared, so a plate whose Dopen equals its
            ' Width returns zero whatever M is.
            Dim Sa As Double = A * (Width * ProjectInfo.Span) * (Width - Dopen) * (Width - Dopen) / BinaryResources.GetDouble(11)  'section modulus, local units

            ' After A has been formed from Span-scaled widths, Sa is rescaled by Span to the same
            ' resource power; the rounded A, Width and Dopen written to Outstr come from the same
            ' values.
            Sa *= ProjectInfo.Span ^ BinaryResources.GetDouble(11)


            ' Outstr is overwritten, not appended, so a caller must keep any earlier text before
            ' calling.
            Outstr = "From M = " & Round(M, 3) & TextDecoder.Decode("", 57523) & Round(Width, 3) & TextDecoder.Decode("", 58384) & Round(A, 4) & TextDecoder.Decode("", 60251)
            Outstr &= "Required Plastic Sxx = " & Round(A, 4) & TextDecoder.Decode("", 60508) & Round(Width, 3) & " * (" & Round(Width, 3) & " - " & Round(Dopen, 3) & ") ^2 / 6 = " & Round(Sa, 4)

            Return Sa
        End Function

        ''' <summary>
        ''' To prevent punching failure tension T_RD controls
        ''' </summary>
        ''' <remarks></remarks>
        Public Function Return_T_RD(ByRef fck As Double, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2) As Double


            ' fck is brought to the reference system by the ratio of MaterialTable Gravity
            ' entries. For UnitSystem 2, the index UnitSystem - 1 is 1, the ratio is 1 and fck
            ' passes unchanged. The inverse ratio is applied after the lookup, so T_RD comes back
            ' in project units.
            Dim _fck As Double = fck * UnitConversions.MaterialTable(ProjectInfo.UnitSystem - 1).Gravity / UnitConversions.MaterialTable(1).Gravity
            ' Nothing for a Double is 0. An _fck above the end of the last band matches no Case,
            ' so after conversion the method returns 0.
            Dim T_RD As Double = Nothing
            ' There are nine consecutive bands, each read through Find_VALinBetweenX from the
            ' (fck, T_RD) points at its two ends. Select Case takes the first matching Case, so a
            ' value exactly on a shared boundary uses the lower band, and anything below the first
            ' threshold falls into the first Case.
            Select Case _fck
                Case Is < BinaryResources.GetDouble(95)
                    T_RD = GeometryHelpers.Find_VALinBetweenX(_fck, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(95), BinaryResources.GetDouble(1012))
                Case BinaryResources.GetDouble(95) To BinaryResources.GetDouble(487)
                    T_RD = GeometryHelpers.Find_VALinBetweenX(_fck, BinaryResources.GetDouble(95), BinaryResources.GetDouble(1012), BinaryResources.GetDouble(487), BinaryResources.GetDouble(7))
                Case BinaryResources.GetDouble(487) To BinaryResources.GetDouble(97)
                    T_RD = GeometryHelpers.Find_VALinBetweenX(_fck, BinaryResources.GetDouble(487), BinaryResources.GetDouble(7), BinaryResources.GetDouble(97), BinaryResources.GetDouble(474))
                Case BinaryResources.GetDouble(97) To BinaryResources.GetDouble(288)
                    T_RD = GeometryHelpers.Find_VALinBetweenX(_fck, BinaryResources.GetDouble(97), BinaryResources.GetDouble(474), BinaryResources.GetDouble(288), BinaryResources.GetDouble(5))
                Case BinaryResources.GetDouble(288) To BinaryResources.GetDouble(195)
                    T_RD = GeometryHelpers.Find_VALinBetweenX(_fck, BinaryResources.GetDouble(288), BinaryResources.GetDouble(5), BinaryResources.GetDouble(195), BinaryResources.GetDouble(1028))
                Case BinaryResources.GetDouble(195) To BinaryResources.GetDouble(316)
                    T_RD = GeometryHelpers.Find_VALinBetweenX(_fck, BinaryResources.GetDouble(195), BinaryResources.GetDouble(1028), BinaryResources.GetDouble(316), BinaryResources.GetDouble(186))
                Case BinaryResources.GetDouble(316) To BinaryResources.GetDouble(359)
                    T_RD = GeometryHelpers.Find_VALinBetweenX(_fck, BinaryResources.GetDouble(316), BinaryResources.GetDouble(186), BinaryResources.GetDouble(359), BinaryResources.GetDouble(3255))
                Case BinaryResources.GetDouble(359) To BinaryResources.GetDouble(309)
                    T_RD = GeometryHelpers.Find_VALinBetweenX(_fck, BinaryResources.GetDouble(359), BinaryResources.GetDouble(3255), BinaryResources.GetDouble(309), BinaryResources.GetDouble(26))
                Case BinaryResources.GetDouble(309) To BinaryResources.GetDouble(87)
                    T_RD = GeometryHelpers.Find_VALinBetweenX(_fck, BinaryResources.GetDouble(309), BinaryResources.GetDouble(26), BinaryResources.GetDouble(87), BinaryResources.GetDouble(188))
            End Select
            T_RD = T_RD * UnitConversions.MaterialTable(1).Gravity / UnitConversions.MaterialTable(ProjectInfo.UnitSystem - 1).Gravity

            Return T_RD
        End Function
        Public Function Return_K(ByRef fck As Double, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim K As Double
            ' The input is scaled by the ratio of MaterialTable Dx entries, divided by resource
            ' 88, and then subtracted from resource 230.
            Dim _fck As Double = fck * UnitConversions.MaterialTable(ProjectInfo.UnitSystem - 1).Dx / UnitConversions.MaterialTable(1).Dx
            _fck = _fck / BinaryResources.GetDouble(88)
            K = (BinaryResources.GetDouble(230) - _fck)

            ' K is never returned below resource value 9; an input large enough to push it under
            ' is clamped to that floor.
            If K < BinaryResources.GetDouble(9) Then K = BinaryResources.GetDouble(9)
            Return K
        End Function
        Public Function Return_Pl_X_Y(ByRef Asl As Double, ByRef bwy As Double) As Double
            ' The quantity is divided by the width or area passed in; a zero bwy gives infinity or
            ' NaN in Double arithmetic.
            Return Asl / bwy
        End Function
        Public Function Return_Pl(ByRef pl_X As Double, ByRef pl_Y As Double) As Double
            ' Returns the geometric mean of the two ratios: for example, 0.01 and 0.04 give
            ' Sqrt(0.0004) = 0.02. A negative product gives NaN.
            Return Sqrt(pl_X * pl_Y)
        End Function
        Public Function Calculate_VRD1(ByRef T_RD As Double, ByRef K As Double, ByRef PL As Double, ByRef d As Double, ByRef b0 As Double, ByRef P As ProjectInfoHelper.ProjectInfo2, ByRef outstr As String) As Double
            ' VRD1 grows linearly with T_RD, K, d and b0, and with PL through the bracket. The
            ' P.Height·P.Width product then scales it, and outstr is replaced with the value
            ' rounded to P.Style places followed by P.Material.
            Dim VRD1 As Double = (T_RD * K * (BinaryResources.GetDouble(51) + BinaryResources.GetDouble(359) * PL)) * d * b0
            VRD1 *= P.Height * P.Width
            outstr = TextDecoder.Decode("", 59585) & Round(VRD1, P.Style) & P.Material
            Return VRD1
        End Function
        Public Function Calculate_VRD2(ByRef b0 As Double) As Double
            ' VRD2 depends only on b0, scaled by resource 230.
            Return BinaryResources.GetDouble(230) * b0
        End Function
        Public Function Calculate_VRD3(ByRef VRD1 As Double, ByRef Asw As Double, ByRef d As Double, ByRef sr As Double, ByRef Fyd As Double) As Double
            ' Adds d·Asw times the sine of sr/Fyd. Math.Sin takes radians, so the ratio itself is
            ' used as the angle.
            Return VRD1 + d * Asw * Sin(sr / Fyd)
        End Function
#End Region
#Region "Analysis segments for SLab"

        ''' <summary>
        ''' Sums SteelArea times Position2 over the top bars (RStop) when Top is set, otherwise over
        ''' the bottom bars (RSbot), then divides each directional sum by SLab.Area and returns
        ''' their geometric mean. Both sums take the same terms. For example, a sum of 100 over an
        ''' Area of 10000 gives 0.01 in each direction, and Sqrt(0.01 × 0.01) = 0.01.
        ''' </summary>
        Public Function Return_Slab_Pl(ByRef SLab As SectionModule.ConcreteSection, ByVal Top As Boolean) As Double

            Dim plX As Double = BinaryResources.GetDouble(8)
            Dim plY As Double = BinaryResources.GetDouble(8)
            Dim Asl As Double = SLab.Area

            If Top Then
                ' An empty bar array has upper bound -1, so the loop is skipped and both sums keep
                ' their starting value; a Nothing array throws here.
                For n = 0 To SLab.RStop.GetUpperBound(0)
                    plX = plX + SLab.RStop(n).Bar.SteelArea * SLab.RStop(n).Position2
                    plY = plY + SLab.RStop(n).Bar.SteelArea * SLab.RStop(n).Position2

                Next
                Dim Pl_X As Double = Return_Pl_X_Y(plX, Asl)
                Dim Pl_Y As Double = Return_Pl_X_Y(plY, Asl)
                Return Return_Pl(Pl_X, Pl_Y)
            Else
                For n = 0 To SLab.RSbot.GetUpperBound(0)
                    plX = plX + SLab.RSbot(n).Bar.SteelArea * SLab.RSbot(n).Position2
                    plY = plY + SLab.RSbot(n).Bar.SteelArea * SLab.RSbot(n).Position2
                Next
                Dim Pl_X As Double = Return_Pl_X_Y(plX, Asl)
                Dim Pl_Y As Double = Return_Pl_X_Y(plY, Asl)
                Return Return_Pl(Pl_X, Pl_Y)

            End If
        End Function
        ''' <summary>
        ''' Chains the helpers in order: T_RD from the slab's ConcreteStrength, PL from the chosen
        ''' bar layer, K evaluated from d, then VRD1. Unlike the helpers, it appends to outstring,
        ''' prefixing each block twice with outstringStart. The Double result is returned boxed as
        ''' Object.
        ''' </summary>
        Public Function Calculate_Slab_VRD1(ByRef SLab As SectionModule.ConcreteSection, ByRef d As Double, ByRef b0 As Double, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2, ByRef Top As Boolean, ByRef outstring As String, ByRef outstringStart As String) As Object


            Dim fck As Double = SLab.ConcreteStrength
            Dim T_RD As Double = Return_T_RD(fck, ProjInfo)
            Dim PL As Double = Return_Slab_Pl(SLab, Top)
            Dim K As Double = Return_K(d, ProjInfo)
            outstring = outstring & outstringStart & outstringStart & "fck = " & Round(fck, ProjInfo.Style) & ProjInfo.Solvent & "T_RD = " & Round(T_RD, ProjInfo.Style + 2) & ProjInfo.Solvent & "K = " & Round(K, 4) & TextDecoder.Decode("", 60468)
            Dim VRD1Text As String
            ' VRD1Text holds only this call's line and is appended after the parameter line, so
            ' the report reads inputs first, then the resistance.
            Dim VRD1 As Double = Calculate_VRD1(T_RD, K, PL, d, b0, ProjInfo, VRD1Text)
            outstring = outstring & outstringStart & outstringStart & VRD1Text & TextDecoder.Decode("", 60468)

            Return VRD1
        End Function
#End Region

#Region "Lists"

        ''' <summary>
        ''' The tag comparison ignores case because both sides go through ToUpper, and the first
        ''' plate in list order wins: "p1" finds an earlier "P1". Returns Nothing for an empty list
        ''' or when no tag matches. A plate whose TAG is Nothing throws when the loop reaches it.
        ''' </summary>
        Public Shared Function ReturnPlateBasedOnTag(ByRef Plates As List(Of BearingPlate), ByVal plateTag As String) As BearingPlate
            If Plates.Count = 0 Then
                Return Nothing

            Else
                For i = 0 To Plates.Count - 1
                    If Plates(i).TAG.ToUpper = plateTag.ToUpper Then
                        Return Plates(i)
                    End If
                Next
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Same search as ReturnPlateBasedOnTag, but it returns the position. It returns -1 for an
        ''' empty list or no match, so callers must test for -1 before indexing.
        ''' </summary>
        Public Shared Function ReturnPlateBasedIndexOnTag(ByRef Plates As List(Of BearingPlate), ByVal plateTag As String) As Integer
            If Plates.Count = 0 Then
                Return -1

            Else
                For i = 0 To Plates.Count - 1
                    If Plates(i).TAG.ToUpper = plateTag.ToUpper Then
                        Return i
                    End If
                Next
                Return -1
            End If
        End Function

        Public Shared Sub SetDefaultUSplates(ByRef Plates As List(Of BearingPlate), ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2)
            'Creates full list of plates that exist in USA

            'Thickness range
            Dim T As New List(Of Double) From {BinaryResources.GetDouble(17), BinaryResources.GetDouble(234), BinaryResources.GetDouble(9), BinaryResources.GetDouble(50)}
            ' Bs is crossed with the first thickness list to make square plates, whose Btop equals
            ' Width.
            Dim Bs As New List(Of Double)
            'B sizes in range
            Bs.Add(BinaryResources.GetDouble(92))
            Bs.Add(BinaryResources.GetDouble(93))
            Bs.Add(BinaryResources.GetDouble(85))
            Bs.Add(BinaryResources.GetDouble(95))
            Bs.Add(BinaryResources.GetDouble(368))
            Bs.Add(BinaryResources.GetDouble(487))

            ' Plates are collected here first and appended to the caller's list only at the end.
            ' There are 4 × 6 = 24 square plates and 5 × 6 × 6 = 180 round ones, 204 new entries
            ' added after whatever Plates already holds.
            Dim Plts As New List(Of BearingPlate)

            ' AddPlateRangeRect reads T immediately, so clearing and refilling T afterwards does
            ' not alter the square plates already created.
            AddPlateRangeRect(Plts, T, Bs)

            'thickness range
            T.Clear()
            T.Add(BinaryResources.GetDouble(234))
            T.Add(BinaryResources.GetDouble(9))
            T.Add(BinaryResources.GetDouble(50))
            T.Add(BinaryResources.GetDouble(83))
            T.Add(BinaryResources.GetDouble(11))
            'Btop Values
            Dim Btops As New List(Of Double)
            Btops.Add(BinaryResources.GetDouble(377))
            Btops.Add(BinaryResources.GetDouble(306))
            Btops.Add(BinaryResources.GetDouble(195))
            Btops.Add(BinaryResources.GetDouble(325))
            Btops.Add(BinaryResources.GetDouble(651))
            Btops.Add(BinaryResources.GetDouble(307))
            'Added duplicates for series with round plates
            Dim RTops As New List(Of Double)
            RTops.Add(BinaryResources.GetDouble(377))
            RTops.Add(BinaryResources.GetDouble(306))
            RTops.Add(BinaryResources.GetDouble(195))
            RTops.Add(BinaryResources.GetDouble(325))
            RTops.Add(BinaryResources.GetDouble(651))
            RTops.Add(BinaryResources.GetDouble(307))


            'Add btops
            AddPlateRange(Plts, T, Btops, RTops)


            'Convert this list to the project units
            If ProjectInfo.UnitSystem <> 1 Then


                ' The catalogue values are in unit system 1. Only when the project uses another
                ' system is each plate converted through ModifyUnits, using the converter from
                ' system 1 to the project system, before the list is appended.
                Dim Conv As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, ProjectInfo.UnitSystem)
                For Each c In Plts
                    c.ModifyUnits(c, Conv, True)
                Next
            End If
            'Finally add the list
            Plates.AddRange(Plts)


        End Sub
        ''' <summary>
        ''' The loops run in thickness, Btop, Width order, so the output is grouped by thickness.
        ''' Each plate is round and named from its Btop, width and thickness, so any combination
        ''' appears exactly once per input triple.
        ''' </summary>
        Public Shared Sub AddPlateRange(ByRef Plates As List(Of BearingPlate), ByRef TRange As List(Of Double), ByRef BtopRange As List(Of Double), ByRef BRange As List(Of Double))
            For Each t In TRange
                For Each btop As Double In BtopRange
                    For Each b In BRange
                        Dim n As New BearingPlate(True)
                        n.Thickness = t
                        n.Btop = btop
                        n.Width = b
                        n.ShapeType = 0 'round plate
                        n.Name = "Plt BT=" & btop & "," & b & " t=" & t
                        Plates.Add(n)
                    Next
                Next
            Next
        End Sub
        ''' <summary>
        ''' Makes one square plate per thickness and size pair, with Btop and Width both set to the
        ''' size.
        ''' </summary>
        Public Shared Sub AddPlateRangeRect(ByRef Plates As List(Of BearingPlate), ByRef TRange As List(Of Double), ByRef BRange As List(Of Double))
            For Each t In TRange
                For Each b In BRange

                    Dim n As New BearingPlate(True)
                    n.Thickness = t
                    n.Btop = b
                    n.Width = b
                    n.ShapeType = 1 'square plate
                    n.Name = "Pltsq B=" & b & ",B=" & b & " t=" & t
                    Plates.Add(n)

                Next
            Next
        End Sub

        ''' <summary>
        ''' Returns indices into Plates rather than plates, so they stay valid only while the list
        ''' is not reordered or shortened. An empty list gives an empty List, never Nothing.
        ''' </summary>
        Public Shared Function ReturnListOfMatchingPlates(ByRef Plates As List(Of BearingPlate), ByRef MinB As Double, ByRef MaxB As Double, ByRef MinBtop As Double, ByRef MaxBtop As Double, ByRef MinT As Double, ByRef MaxT As Double) As List(Of Integer)
            Dim Matches As New List(Of Integer)
            If Plates.Count = 0 Then
                Return Matches
            Else
                For i = 0 To Plates.Count - 1
                    If Plates(i).PlateMatchesDimensionLimits(MinB, MaxB, MinBtop, MaxBtop, MinT, MaxT) Then
                        Matches.Add(i)
                    End If
                Next
                Return Matches
            End If
        End Function

        Public Function PlateMatchesDimensionLimits(ByRef MinB As Double, ByRef MaxB As Double, ByRef MinBtop As Double, ByRef MaxBtop As Double, ByRef MinT As Double, ByRef MaxT As Double) As Boolean
            ' Every bound is inclusive and all three dimensions must be in range. Setting MinT
            ' equal to MaxT keeps only that exact thickness, and any minimum above its maximum
            ' matches nothing.
            If (Btop >= MinBtop And Btop <= MaxBtop) AndAlso (Width >= MinB And Width <= MaxB) AndAlso (Thickness >= MinT And Thickness <= MaxT) Then
                Return True
            Else
                Return False
            End If
        End Function


#End Region
        ''' <summary>
        ''' Draws steel plate on plan
        ''' </summary>
        ''' <param name="g"></param>
        ''' <param name="ProjectInfo">Plate uses Btop and thickness</param>
        ''' <param name="Center"></param>
        ''' <remarks></remarks>
        Public Sub DrawPlan(ByRef g As Graphics, ByRef Center As NodeTools.Node, ByRef ModelExtend As GraphDrawing2.GraphSettings, ByRef dx As Integer, ByRef dy As Integer, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Rotation As Double, ByRef CustomColor As Color, ByRef Path As System.Drawing.Drawing2D.GraphicsPath)

            ' Corners of the plate section in local coordinates: the top edge is at the resource 8
            ' Y value, the bottom edge Thickness·Span below it, and the horizontal extent is
            ' ±Btop·resource 17·Span.
            Dim points(3) As Point 'needed for 2D polygons
            Dim halfTop As Double = Btop * BinaryResources.GetDouble(17) * ProjectInfo.Span
            Dim plateThick As Double = Thickness * ProjectInfo.Span
            Dim cords As New List(Of SlabReinforcement.SlabPoint) From {
                New SlabReinforcement.SlabPoint With {.X = -halfTop, .Y = BinaryResources.GetDouble(8)},
                New SlabReinforcement.SlabPoint With {.X = halfTop, .Y = BinaryResources.GetDouble(8)},
                New SlabReinforcement.SlabPoint With {.X = halfTop, .Y = -plateThick},
                New SlabReinforcement.SlabPoint With {.X = -halfTop, .Y = -plateThick}
            }

            ' The rotation is applied in local coordinates before MoveList shifts the corners by
            ' Center's X and Y. Swapping the two calls would rotate the plate about a different
            ' point.
            GeometryHelpers.Rotate_CoordinatesMult(cords, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Rotation)
            SlabReinforcement.SlabPoint.MoveList(cords, Center.X, Center.Y, BinaryResources.GetDouble(8))
            For i = 0 To 3
                ' Maps model to screen. X is measured from Xmin and Y from Ymax downward, because
                ' screen Y grows down; each is multiplied by its scale, offset by dx or dy, and
                ' rounded by CInt.
                points(i).X = CInt(dx + (cords(i).X - ModelExtend.Xmin) * ModelExtend.XScale)
                points(i).Y = CInt(dy + (ModelExtend.Ymax - cords(i).Y) * ModelExtend.YScale)
            Next
            ' Path belongs to the caller: this figure is added to whatever it already holds, and
            ' FillPath and DrawPath paint the whole path, so earlier figures are repainted in
            ' CustomColor too.
            Path.AddLines(points)
            Path.CloseFigure()
            g.FillPath(New SolidBrush(CustomColor), Path)
            g.DrawPath(Pens.Black, Path)
        End Sub
    End Class

    Partial Public Class NailFacing

        Public Name As String
        ''' <summary>
        ''' Slab index
        ''' </summary>
        ''' <remarks></remarks>
        Public SlabIndex As Integer
        ''' <summary>
        ''' This array contains booleans for each stage to define if slope is active in this stage
        ''' </summary>
        ''' <remarks></remarks>
        Public IsActive() As Boolean

        ''' <summary>
        ''' BaseLine is the input alignment. DrawingLine, ExcavationSurface and
        ''' BottomReinforcementLine are offset copies rebuilt from it by GenerateDrawingLine and
        ''' GenerateReinforcementLines.
        ''' </summary>
        Public BaseLine As SurfaceLineModule.SurfaceLine
        Public DrawingLine As SurfaceLineModule.SurfaceLine
        Public ExcavationSurface As SurfaceLineModule.SurfaceLine
        Public BottomReinforcementLine As SurfaceLineModule.SurfaceLine

        ''' <summary>
        ''' Per-stage flags kept the same length as IsActive and CustomEL by ResetStages, CopyStage
        ''' and DeleteStage.
        ''' </summary>
        Public IncludeInShearCap() As Boolean

        ''' <summary>
        ''' Right reference
        ''' </summary>
        ''' <remarks></remarks>
        Public ReferenceRight As Boolean
        Public Type As Integer


        Public ActivationType As Integer
        ''' <summary>
        ''' Per-stage elevation; GenerateFromLine fills every entry with the Y of BaseLine's last
        ''' point.
        ''' </summary>
        Public CustomEL() As Double

        Public IsPermanent As Boolean

        ''' <summary>
        ''' Per-stage results, reallocated to indices 0 to the stage count by ResetResults.
        ''' </summary>
        Public HorizontalSpacings() As Double
        Public Moments() As Double
        Public AxialForces() As Double
        Public PeakVerticalStresses() As Double

        Public BaseHeight As Double
        Public MaxDeflectionEnvelope As Double
        Public CapacityJ As Double
        Public CapacityK As Double
        Public CapacityL As Double
        Public CapacityM As Double
        Public GlobalAxialEnvelope As Double
        Public GlobalShearEnvelope As Double

        Public FacingThicknesses() As Double

        Public EndSections() As BeamLoadFunctions.BeamLoad
        Public NegativeMomentCapacities() As BeamLoadFunctions.BeamLoad
        Public LeftSections() As SlabDesign.ConcreteCheckResults
        Public NegativeStressChecks() As SlabDesign.ConcreteCheckResults
        Public MomentEnvelopeCheck As SlabDesign.ConcreteCheckResults
        Public ShearEnvelopeCheck As SlabDesign.ConcreteCheckResults
        Public GlobalMomentCheck As SlabDesign.ConcreteCheckResults
        Public GlobalShearCheck As SlabDesign.ConcreteCheckResults
        Public CapacityBuffer() As SlabDesign.ConcreteCheckResults
        Public AxialEnvelopeCheck As SlabDesign.ConcreteCheckResults
        Public GlobalAxialCheck As SlabDesign.ConcreteCheckResults

        Public HorizontalControllingSpans() As Double
        Public VerticalControllingSpans() As Double

        ''' <summary>
        ''' Grids indexed (nail, stage), sized by ResetResults to the design section's nail and
        ''' stage counts, or set to Nothing when there are no nails.
        ''' </summary>
        Public IsCritical(,) As Boolean
        Public NailWidths(,) As Double
        ''' <summary>
        ''' For nails that are not tied to this facing in a stage, DetermineCriticalSpacings stores
        ''' -1 in NailWidths and CriticalSpacings.
        ''' </summary>
        Public CriticalSpacings(,) As Double
        Public FlagGrid(,) As Boolean
        Public MomentGrid(,) As Double
        Public NailNormalForces(,) As Double
        Public NailStresses(,) As Double
        Public CompressionGrid(,) As Double
        Public PressureGrid(,) As Double
        Public ReducedMomentsX(,) As Double
        Public DisplacementGrid(,) As Double
        Public MaxMomentsX(,) As Double
        Public BendingStressX(,) As Double
        Public BendingStressY(,) As Double
        Public Angles(,) As Double

        Public DesignData As New WallAnalysis.WallSolver
        Public DesignCriteria As PathDetection.PathShape

        ''' <summary>
        ''' stageCount is an upper bound, so New NailFacing(0) gives one-element stage arrays. All
        ''' four lines are created here, so Copy and the Generate methods find a target.
        ''' </summary>
        Public Sub New(ByVal stageCount As Integer)
            Name = ""
            ResetStages(stageCount)
            BaseLine = New SurfaceLineModule.SurfaceLine
            DrawingLine = New SurfaceLineModule.SurfaceLine
            BottomReinforcementLine = New SurfaceLineModule.SurfaceLine
            ExcavationSurface = New SurfaceLineModule.SurfaceLine
        End Sub
        Public Sub ResetStages(ByRef stageCount As Integer)
            ' Preserve keeps existing stage values when growing and drops the trailing ones when
            ' shrinking; new entries start as False or 0.
            ReDim Preserve IsActive(stageCount)
            ReDim Preserve IncludeInShearCap(stageCount)
            ReDim Preserve CustomEL(stageCount)
        End Sub

    End Class

End Module
