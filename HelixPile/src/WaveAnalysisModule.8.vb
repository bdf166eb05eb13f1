Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings

        Public Const DesignMethodCode9 As Integer = 9
        Public Const CosinePhaseFactor As Integer = 10
        Public Const DesignMethodCode12 As Integer = 12
        Public Const DesignMethodCode13 As Integer = 13
        Public Const DesignMethodCode14 As Integer = 14
        Public Const CodeFifteen As Integer = 15

        Public Const DesignOptionZero As Integer = 0


        ''' <summary>
        ''' Works out Sainflou wave-pressure values for a footing and hands them back through the
        ''' ByRef outputs p1, poOut, p3 and p2bot and the levels Ihws, Ih1 and Iho. It writes each
        ''' step to Report as it goes. A surface point Xs is placed deep*FootingWidth beyond the
        ''' footing's outer bound point on the side given by Side. The depth DW from that point's
        ''' surface level down to Z then feeds Return_ho.
        ''' </summary>
        Public Sub SetSainFlouValues(ByRef Hw As Double, ByRef Soil As StageListHelpers.StageSettings, ByRef designSection As SummaryTableBuilder.DesignSection,
                                 ByRef IntersectionIndex As Integer, ByRef Footing As FootingModule.Footing,
                                 ByRef FootingWidth As Double, ByRef Z As Double, ByRef D As Double,
                                 ByRef Ihws As Double, ByRef Ih1 As Double, ByRef HBWL As Double, ByRef p1 As Double, ByRef poOut As Double,
                                 ByRef p3 As Double, ByRef Iho As Double,
                                 ByRef Report As FormulaFormatting.FractionBuilder, ByVal OverburdenCase As Integer, ByRef p2bot As Double,
                                 ByRef Bounds As List(Of SlabReinforcement.SlabPoint))

            Dim Xs As Double, hinc As Double

            With Report
                .Add_SimpleText("Sainflou:")
            End With

            ' CurrentH is the instance's WaveHeight. It goes to Return_ho, and twice to Return_po.
            hinc = Me.Return_Hinc(Report, designSection.ProjectInfo)

            Dim CurrentH As Double = Me.WaveHeight

            ' deep scales FootingWidth to give the offset of Xs from the footing. MaxIndex counts
            ' back from Bounds.Count by a resource offset, so Bounds must hold enough points for
            ' that index to exist.
            Dim deep As Double = BinaryResources.GetDouble(101)
            Dim MaxIndex As Integer = Bounds.Count - BinaryResources.GetInt(0)
            'Let z be the current footing's level.


            If Side = -1 Then
                ' On the Side = -1 branch the point starts at a fixed-index bound point and moves
                ' toward smaller X. Math.Max then stops it short of the soil's left surface point.
                ' Example: bound X 10 and deep*FootingWidth 3 give 7, and a surface X of 8 lifts
                ' it back to 8.
                Xs = Bounds(BinaryResources.GetInt(1)).X
                Xs -= deep * FootingWidth
                Xs = Math.Max(Xs, Soil.LeftSurface(BinaryResources.GetInt(1)).X)
            Else
                ' On the other branch it starts at the bound at MaxIndex and moves toward larger
                ' X. Math.Min caps it at the X of the LeftSurface point at that array's upper
                ' bound.
                Xs = Bounds(MaxIndex).X
                Xs += deep * FootingWidth
                Xs = Math.Min(Xs, Soil.LeftSurface(Soil.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).X)
            End If


            ' DW is Z minus the surface level Ys at Xs, so it is positive when Z lies above Ys.
            ' Example: Z 4 and Ys 1 give DW 3.
            Dim Ys As Double = SurfaceCalculations.Y_Surface(IntersectionIndex, Xs, designSection)
            Dim DW As Double = D
            DW = Z - Ys

            With Report
                .Add_SimpleText("Calculate the depth below sea level, the footing is placed at.")
                ' Rounding applies to the reported figures alone. Xs, Ys and DW carry on
                ' unrounded.
                .Add_SimpleEqual("Xs", RH.txt_eq_equal, Math.Round(Xs, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                .Add_SimpleEqual("Ys", RH.txt_eq_equal, Math.Round(Ys, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel & RH.txt_unit_m)
                .Add_SimpleEqual("DW", RH.txt_eq_equal, Math.Round(DW, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel & RH.txt_unit_m)

            End With

            Dim hc As Double = hinc / BinaryResources.GetDouble(11)
            With Report
                .Add_TwoParameterMultiply("hc", RH.txt_eq_equal, "0.5", "", "H", RH.txt_eq_equal, Math.Round(hc, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
            End With

            ' ho and po both depend on DesignMethod. po must exist before the p1 selection because
            ' SainFlou_p1_Alt and SailFlou_p2bot_seaward consume it.
            Dim ho As Double = Return_ho(DesignMethod, hinc, DW, CurrentH, FootingWidth, Report, D, designSection.ProjectInfo)
            Dim po As Double = Return_po(DesignMethod, Hw, CurrentH, hinc, D, CurrentH, FootingWidth, Report, designSection.ProjectInfo)

            Dim p1Calc As Double

            ' One DesignMethod value computes p1 directly as Hw*(ho+hinc). Example: Hw 10, ho 0.5
            ' and hinc 2 give 25. Every other value, including the GetInt(2) case, calls
            ' SainFlou_p1_Alt with po.
            Select Case DesignMethod
                Case BinaryResources.GetInt(3)
                    p1Calc = Hw * (ho + hinc)
                    With Report
                        .Add_SimpleText("")
                    End With
                    With Report
                        ' The p1 figure is rounded to Style plus a resource number of digits and
                        ' labelled with Grade.
                        .Add_ThreeParameterMerge("", "", "", "", "", "", "", "", "", "", "", "", "", "", "", Math.Round(p1Calc, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)), designSection.ProjectInfo.Grade)
                    End With

                Case BinaryResources.GetInt(2)
                    With Report
                        .Add_SimpleText("")
                    End With
                    p1Calc = SainFlou_p1_Alt(Hw, hinc, ho, D, po, Report, designSection.ProjectInfo)

                Case Else
                    With Report
                        .Add_SimpleText("")
                    End With
                    p1Calc = SainFlou_p1_Alt(Hw, hinc, ho, D, po, Report, designSection.ProjectInfo)
            End Select

            ' hoc defaults to ho. For the matching OverburdenCase it is replaced by the
            ' Return_ho_Sainflou_McConnell result, which uses hinc, FootingWidth and D rather than
            ' DW. Any other case just reports ho under the name hoc.
            Dim hoc As Double = ho

            Select Case OverburdenCase
                Case BinaryResources.GetInt(0)
                    hoc = Return_ho_Sainflou_McConnell(hinc, FootingWidth, D, Report, designSection.ProjectInfo)
                Case Else
                    Report.Add_SimpleEqual("hoc", RH.txt_eq_equal, Math.Round(hoc, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel & RH.txt_unit_m)
            End Select


            ' p3 is the one output that sees the overburden-adjusted hoc. p2bot receives
            ' OverburdenCase directly.
            p3 = SainFlou_p3(Hw, hoc, hinc, OverburdenCase, Report, designSection.ProjectInfo, "")

            ' The outputs are written in stages: p3, then p1 and poOut, then p2bot, then the
            ' levels. An exception in a later helper therefore leaves the earlier outputs already
            ' overwritten.
            p1 = p1Calc
            poOut = po

            p2bot = SailFlou_p2bot_seaward(Hw, po, hinc, D, FootingWidth, OverburdenCase, Report, designSection.ProjectInfo, "")


            ' All three levels hang off Z. Example: Z 5, ho 0.4 and hinc 2 give Ihws 7.4, Ih1 5.4
            ' and Iho 3.4, so Ihws and Iho always sit 2*hinc apart.
            Ihws = Z + hinc + ho
            Ih1 = Z + ho
            Iho = Z + ho - hinc


            If Not IsNothing(Report) Then
                With Report
                    .Add_ThreeParameterAdd("Ihws", RH.txt_eq_equal, "H", "hinc", "", "ho", RH.txt_unit_m, "", "", "", "", "", "", Math.Round(Ihws, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel & RH.txt_unit_m)
                    .Add_TwoParameterAdd("Ih1", RH.txt_eq_equal, "H", "ho", RH.txt_unit_m, "", Math.Round(Ih1, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                    .Add_ThreeParameterAdd("Iho", RH.txt_eq_equal, "H", "hinc", "", "ho", RH.txt_unit_m, "", "", "", "", "", "", Math.Round(Iho, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                End With
            End If

        End Sub

        ''' <summary>
        ''' Follows the same sequence for a WallSolver footing. The surface point is measured from
        ''' Footing.RES.x on both sides, the right-hand clamp comes from Soil.GetRightXLimit, and Ys
        ''' comes from Y_SurfaceNoWalls instead of an intersection lookup.
        ''' </summary>
        Public Sub SetSainFlouValues(ByRef Hw As Double, ByRef Soil As StageListHelpers.StageSettings, ByRef designSection As SummaryTableBuilder.DesignSection,
                                 ByRef IntersectionIndex As Integer, ByRef Footing As WallAnalysis.WallSolver,
                                 ByRef FootingWidth As Double, ByRef Z As Double, ByRef D As Double,
                                 ByRef Ihws As Double, ByRef Ih1 As Double, ByRef HBWL As Double, ByRef p1 As Double, ByRef poOut As Double,
                                 ByRef p3 As Double, ByRef Iho As Double,
                                 ByRef Report As FormulaFormatting.FractionBuilder, ByVal OverburdenCase As Integer, ByRef p2bot As Double,
                                 ByRef Model As CountryLookup.ProjectModel)

            Dim Xs As Double, hinc As Double
            With Report
                .Add_SimpleText("Sainflou:")
            End With

            hinc = Me.Return_Hinc(Report, designSection.ProjectInfo)

            Dim CurrentH As Double = Me.WaveHeight

            Dim deep As Double = BinaryResources.GetDouble(101)

            'Let z be the current footing's level.


            If Side = -1 Then
                ' Both branches start from the same x and differ in direction and clamp. Example:
                ' x 20 with deep*FootingWidth 3 gives 17 on the Side = -1 branch and 23 on the
                ' other, before clamping.
                Xs = Footing.RES.x
                Xs -= deep * FootingWidth
                Xs = Math.Max(Xs, Soil.LeftSurface(BinaryResources.GetInt(1)).X)
            Else
                Xs = Footing.RES.x
                Xs += deep * FootingWidth
                Xs = Math.Min(Xs, Soil.GetRightXLimit())
            End If


            ' Y_SurfaceNoWalls receives only Xs and Soil, so IntersectionIndex plays no part in Ys
            ' here.
            Dim Ys As Double = SurfaceCalculations.Y_SurfaceNoWalls(Xs, Soil)
            Dim DW As Double = D
            DW = Z - Ys
            With Report
                .Add_SimpleText("Calculate the depth below sea level, the footing is placed at.")
                .Add_SimpleEqual("Xs", RH.txt_eq_equal, Math.Round(Xs, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                .Add_SimpleEqual("Ys", RH.txt_eq_equal, Math.Round(Ys, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel & RH.txt_unit_m)
                .Add_SimpleEqual("DW", RH.txt_eq_equal, Math.Round(DW, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel & RH.txt_unit_m)
            End With

            Dim hc As Double = hinc / BinaryResources.GetDouble(11)

            With Report
                .Add_TwoParameterMultiply("hc", RH.txt_eq_equal, "0.5", "", "H", RH.txt_eq_equal, Math.Round(hc, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
            End With

            ' From here on the ho, po, p1, hoc, p3, p2bot and level steps match the first overload
            ' line for line. A change to one overload's formulas must be repeated in the other.
            Dim ho As Double = Return_ho(DesignMethod, hinc, DW, CurrentH, FootingWidth, Report, D, designSection.ProjectInfo)
            Dim po As Double = Return_po(DesignMethod, Hw, CurrentH, hinc, D, CurrentH, FootingWidth, Report, designSection.ProjectInfo)

            Dim p1Calc As Double

            Select Case DesignMethod
                Case BinaryResources.GetInt(3)
                    p1Calc = Hw * (ho + hinc)
                    With Report
                        .Add_SimpleText("")
                    End With
                    With Report
                        .Add_ThreeParameterMerge("", "", "", "", "", "", "", "", "", "", "", "", "", "", "", Math.Round(p1Calc, designSection.ProjectInfo.Style + BinaryResources.GetInt(0)), designSection.ProjectInfo.Grade)
                    End With

                Case BinaryResources.GetInt(2)
                    With Report
                        .Add_SimpleText("")
                    End With
                    p1Calc = SainFlou_p1_Alt(Hw, hinc, ho, D, po, Report, designSection.ProjectInfo)

                Case Else
                    With Report
                        .Add_SimpleText("")
                    End With
                    p1Calc = SainFlou_p1_Alt(Hw, hinc, ho, D, po, Report, designSection.ProjectInfo)
            End Select

            Dim hoc As Double = ho

            Select Case OverburdenCase
                Case BinaryResources.GetInt(0)
                    hoc = Return_ho_Sainflou_McConnell(hinc, FootingWidth, D, Report, designSection.ProjectInfo)
                Case Else
                    Report.Add_SimpleEqual("hoc", RH.txt_eq_equal, Math.Round(hoc, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel & RH.txt_unit_m)
            End Select

            ' As in the first overload, p3 is written before p1, poOut and p2bot. A failure
            ' further on leaves p3 already set.
            p3 = SainFlou_p3(Hw, hoc, hinc, OverburdenCase, Report, designSection.ProjectInfo, "")

            p1 = p1Calc
            poOut = po

            p2bot = SailFlou_p2bot_seaward(Hw, po, hinc, D, FootingWidth, OverburdenCase, Report, designSection.ProjectInfo, "")


            ' These levels are Z + hinc + ho, Z + ho and Z + ho - hinc. With Z 5, ho 0.4 and hinc
            ' 2 they give 7.4, 5.4 and 3.4.
            Ihws = Z + hinc + ho
            Ih1 = Z + ho
            Iho = Z + ho - hinc


            If Not IsNothing(Report) Then
                With Report
                    .Add_ThreeParameterAdd("Ihws", RH.txt_eq_equal, "H", "hinc", "", "ho", RH.txt_unit_m, "", "", "", "", "", "", Math.Round(Ihws, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel & RH.txt_unit_m)
                    .Add_TwoParameterAdd("Ih1", RH.txt_eq_equal, "H", "ho", RH.txt_unit_m, "", Math.Round(Ih1, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                    .Add_ThreeParameterAdd("Iho", RH.txt_eq_equal, "H", "hinc", "", "ho", RH.txt_unit_m, "", "", "", "", "", "", Math.Round(Iho, BinaryResources.GetInt(2)), designSection.ProjectInfo.Panel)
                End With
            End If

        End Sub


    End Class
End Module
