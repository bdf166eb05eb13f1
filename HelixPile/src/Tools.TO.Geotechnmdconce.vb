' Computes five dimensionless correction factors for a wall in one construction phase and
' multiplies the phase's two earth pressure values (CM.da and CM.db) by their product. The factors
' cover strut prestress, excavation geometry, soil stiffness, strut stiffness and base stability.
' CLOUGH_MOD_Factors derives the inputs from the stage surfaces, the supports and soil sampled at
' one X position. It passes them to the five helper functions, each of which returns 1 when its
' case does not apply. Each factor is also stored on the stage (eh, ej, ef, eg, ek), and when
' DoIreport is set every step is written to the FractionBuilder.
Imports System.Math

Partial Friend Module BasalFootingCalculator
    ''' <summary>
    ''' Returns exp(-TS / (1.5 + 0.35 * Ka)) with TS = 1.3 * prestress / current force, both summed
    ''' as horizontal components over supports attached to wall iW at either end and active in phase
    ''' iPh. Example: prestress 100, force 200, Ka 0.3 gives TS 0.65 and Apl ≈ exp(-0.405) ≈ 0.667.
    ''' It returns 1 when there are no supports, when the summed force is zero, or when an exception
    ''' is raised before Apl is assigned.
    ''' </summary>
    Public Function CLOUGH_Apl(ByVal iPh As Integer, ByRef bT As WallAnalysis.WallSolver, ByRef nq As List(Of SoilReinforcement.Support), ByRef iW As Integer, ByRef Ka As Double, ByRef pRAPTPW As SummaryTableBuilder.DesignSection, ByRef DoIreport As Boolean, ByRef DrawBehavior As FormulaFormatting.FractionBuilder) As Double
        'Calcolo Apl
        Dim Apl As Double = 1

        If nq.Count = 0 Then
            Return 1
        End If

        Try
            Dim sint As Integer = nq.Count - 1
            Dim dimFasi As Integer = nq(0).IsActive.GetUpperBound(0)

            Dim Prestress = 0.0
            Dim Force_actual = 0.0

            For [iS] = 0 To sint
                If nq([iS]).WallIndex = iW Or nq([iS]).WallIndexEnd = iW Then
                    If nq([iS]).IsActive(iPh) Then
                        ' Only the earliest phase up to iPh that carries a prestress counts for
                        ' each support, so a prestress applied again in a later phase is not added
                        ' twice.
                        For iW2 = 0 To iPh
                            If nq([iS]).IsPrestressed(iW2) Then
                                Prestress += Abs(nq([iS]).Prestress(iW2) * Cos(nq([iS]).Angle * Math.PI / 180))
                                Exit For
                            End If
                        Next


                        If Not pRAPTPW.UseRightWall Then
                            Force_actual += Abs(nq([iS]).AxialForces(iPh) * Cos(nq([iS]).Angle * Math.PI / 180))
                        Else
                            ' With a right wall present, a support's start-end force is used when
                            ' this wall is its start wall, otherwise its end-end force.
                            If nq([iS]).WallIndex = iW Then
                                Force_actual += Abs(nq([iS]).FxST(iPh) * Cos(nq([iS]).Angle * Math.PI / 180))
                            Else
                                Force_actual += Abs(nq([iS]).FxEND(iPh) * Cos(nq([iS]).Angle * Math.PI / 180))
                            End If
                        End If
                    End If
                End If
            Next
            If Force_actual > 0.0 Then
                Dim TS As Double = 1.3 * Prestress / Force_actual
                Apl = Exp(-TS / (1.5 + 0.35 * Ka)) 'Eq. 1 pag. 3-75 G. M. Shirole
                If DoIreport Then
                    DrawBehavior.Add_SimpleText("Clough Equation for correcting the representative value of Ep Max depending on the presence of prestressed struts (pag. 3-75 of Shirole et al., 2018)")
                    DrawBehavior.Add_SimpleEqual(" Prestress in present active struts >>> Force_prestress     =", TextDecoder.Decode("", 62312),
                                                 Math.Round(Prestress, pRAPTPW.ProjectInfo.Style), pRAPTPW.ProjectInfo.Material)
                    DrawBehavior.Add_SimpleEqual(" Force_actual     =", TextDecoder.Decode("", 63521),
                                                 Math.Round(Force_actual, pRAPTPW.ProjectInfo.Style), pRAPTPW.ProjectInfo.Material)

                    DrawBehavior.Add_TwoParameterFraction(" Theta_S = ", "", TextDecoder.Decode("", 58456), TextDecoder.Decode("", 62312), TextDecoder.Decode("", 58723), TextDecoder.Decode("", 63521), Math.Round(TS, 3), TextDecoder.Decode("", 59216))
                    DrawBehavior.Add_TwoParameterFraction(" and so                          ", "", TextDecoder.Decode("", 61632), "", TextDecoder.Decode("", 62506), "", Math.Round(TS / (1.5 + 0.35 * Ka), 2), "")
                    DrawBehavior.Add_TwoParameterMultiply("                 APL             = Exp(-", "Theta_S", "", "", ")", TextDecoder.Decode("", 58914), Math.Round(Apl, 2), TextDecoder.Decode("", 61368))
                End If
            End If
        Catch ex As Exception
        End Try

        Return Apl
    End Function

    ''' <summary>
    ''' Returns 0.4 + Cu / (4 * DA) when both inputs are positive, else 1. The caller passes the
    ''' excavation width as DA and the level difference as Cu. Example: DA 10, Cu 20 gives 0.4 + 20
    ''' / 40 = 0.9.
    ''' </summary>
    Public Function Clough_Ab(ByRef DA As Double, ByRef Cu As Double, ByRef DoIreport As Boolean, ByRef DrawBehavior As FormulaFormatting.FractionBuilder, ByRef ReportInfo As ProjectInfoHelper.ProjectInfo2) As Double
        Dim AB As Double = 1
        If DA > 0.0 And Cu > 0.0 Then
            AB = 0.4 + Cu / (4 * DA)
            If DoIreport Then
                DrawBehavior.Add_SimpleEqual("H_c =", TextDecoder.Decode("", 60037), Math.Round(DA, 2), ReportInfo.Panel)
                DrawBehavior.Add_OneParameterMergeTwoParameterFraction("C_u, med " & ChrW(8804) & " ", " 4 ", TextDecoder.Decode("", 59551), "", TextDecoder.Decode("", 62923),
                                                                       TextDecoder.Decode("", 63732), TextDecoder.Decode("", 58675), TextDecoder.Decode("", 62042), TextDecoder.Decode("", 60037), Math.Round(AB, 2), "")
            End If
        End If
        Return AB
    End Function
    ''' <summary>
    ''' S is 1.335 (0.33 + 0.67 * 1.5) for nFase 1, stays 4 for 2 and 3, and above 3 is four times
    ''' the section modulus of table entry nFase - 1. Am = 1.1 * (b * S) ^ 0.12. Example: b 5000, S
    ''' 4 gives 20000 ^ 0.12 ≈ 3.28, so Am ≈ 3.61.
    ''' </summary>
    Public Function Clough_Am(ByRef b As Double, ByVal nFase As Integer, ByRef DoIreport As Boolean, ByRef DrawBehavior As FormulaFormatting.FractionBuilder, ByRef ReportInfo As ProjectInfoHelper.ProjectInfo2) As Double
        Dim S As Double = 4
        If nFase = 1 Then
            S = 0.33 + 0.67 * 1.5
        End If
        If nFase > 3 Then
            S = UnitConversions.MaterialTable(nFase - 1).SectionModulus
            S *= 4
        End If
        Dim Am As Double = 1.1 * (b * S) ^ 0.12
        If DoIreport Then
            DrawBehavior.Add_SimpleEqual("B =", TextDecoder.Decode("", 63505), Math.Round(b, ReportInfo.Style), ReportInfo.Grade)
            DrawBehavior.Add_SimpleEqual(TextDecoder.Decode("", 59712), TextDecoder.Decode("", 62469), Math.Round(b * S, 15), TextDecoder.Decode("", 60037))
            DrawBehavior.Add_TwoParameterMultiplyLastParenthesesPower("        ", "A_m", " ,", "", "", "", "", "", TextDecoder.Decode("", 59712), TextDecoder.Decode("", 62469), Math.Round(0.12, 15), Math.Round(Am, 2), TextDecoder.Decode("", 60611))

        End If

        Return Am
    End Function

    ''' <summary>
    ''' Decays from 12 at B1 = 0 towards 2 as B1 grows. Example: B1 86 gives 2 + 5 * (0.368 + 0.534)
    ''' ≈ 6.51. The caller only uses it for a positive stiffness, so the result lies between 2 and
    ''' 12.
    ''' </summary>
    Public Function Clough_As(ByRef B1 As Double) As Double
        Return 2 + 5 * (Exp(-B1 / 86) + Exp(-B1 / 137))
    End Function
    ''' <summary>
    ''' When IsBottom is set, returns 1 - r / (871 / Bar ^ 5 + r) with r = B1 / b, which lies
    ''' between 0 and 1 for positive inputs; otherwise returns 1. Example: r 2, Bar 2 gives 871 / 32
    ''' ≈ 27.22 and RM ≈ 1 - 2 / 29.22 ≈ 0.932.
    ''' </summary>
    Public Function Clough_Acs(ByVal B1 As Double, ByVal b As Double, ByVal Bar As Double, ByVal IsBottom As Boolean, ByRef DoIreport As Boolean, ByRef DrawBehavior As FormulaFormatting.FractionBuilder, ByRef ReportInfo As ProjectInfoHelper.ProjectInfo2) As Double
        Dim RM As Double = 1
        If IsBottom Then
            RM = 1 - B1 / b / (871 / Bar ^ 5 + B1 / b)
            If DoIreport Then
                DrawBehavior.Add_SimpleEqual("d =", TextDecoder.Decode("", 58616), Math.Round(b, 2), ReportInfo.Grade)
                DrawBehavior.Add_SimpleEqual("B =", TextDecoder.Decode("", 60706), Math.Round(B1, 2), ReportInfo.Grade)
                DrawBehavior.Add_TwoParameterFraction(TextDecoder.Decode("", 57920), "", TextDecoder.Decode("", 58240), TextDecoder.Decode("", 60706), TextDecoder.Decode("", 63548), TextDecoder.Decode("", 58616), Math.Round(B1 / b, 2), "")
                DrawBehavior.Add_TwoParameterFractionExtended("        ", TextDecoder.Decode("", 59591), TextDecoder.Decode("", 62841), "", "", "5", "", " = ", Math.Round(871 / Bar ^ 5, 2), "")
                DrawBehavior.Add_OneParameterMergeTwoParameterFraction("A_cs, med = 1 -", TextDecoder.Decode("", 58122), TextDecoder.Decode("", 59591), "", TextDecoder.Decode("", 60927), TextDecoder.Decode("", 57920), "", TextDecoder.Decode("", 62475), "", Math.Round(RM, 2), "")
            End If
        End If

        Return RM
    End Function

    ''' <summary>
    ''' Works out the geometry of the phase and soil and support inputs, evaluates the five factors
    ''' in sequence, stores each one on CM, then scales CM.da and CM.db by their product. The
    ''' scaling has to come after every factor is known, and the report prints CM.da before it is
    ''' scaled.
    ''' </summary>
    Public Sub CLOUGH_MOD_Factors(ByVal iPh As Integer, ByRef bT As WallAnalysis.WallSolver, ByRef CM As StageListHelpers.StageSettings, ByRef CI As List(Of SoilReinforcement.Support),
                                  ByVal vpi As BoringHelpers.Boring, ByVal iW As Integer, ByVal BIndex As Integer,
                                  ByRef CBs As List(Of EarthPressure.SoilLayer2), ByRef Surfaces As SoilCodeDefaults.SoilCodeSet, ByRef pRAPTPW As SummaryTableBuilder.DesignSection,
                                  ByRef ClB As Boolean, ByRef DoIreport As Boolean, ByRef DrawBehavior As FormulaFormatting.FractionBuilder,
                                  ByRef Sbs As WallAnalysis.RetainingWall, ByRef vPej As CountryLookup.ProjectModel)
        Dim Apl, Ab, Am_M, As_M, Acs_m As Double
        Dim Ciuper As Double
        Dim Ks2P As Double
        Dim DA As Double = bT.RES.x

        Dim CU_fd_Bot As Double

        ' When the left surface ends lower than the right surface starts, the sampling X moves to
        ' the right surface's first point instead of the solver's X.
        If CM.LeftSurface(CM.LeftSurface.GetUpperBound(0)).Y < CM.RightSurface(0).Y Then
            DA = CM.RightSurface(0).X
        End If

        If ClB Then
            ' The equivalent boring is built at DA before the soil sampling further down, which
            ' receives the same CBs list.
            pRAPTPW.SurfaceLines(0).GenerateEquivalentBoringAtX(iPh, DA, pRAPTPW, vpi, CBs, vPej)
        End If
        Dim Exh, Ex2, Ex3 As Double
        Dim z, [iS] As Integer
        Dim Vpt = CM.WallTopActive
        z = CM.LeftSurface.GetUpperBound(0)
        Dim Vpb = CM.LeftSurface(z).Y

        ' Vpb is the lower of the two excavation levels, and only supports above it are collected.
        Vpb = Min(Vpb, CM.RightSurface(0).Y)
        z = CI.Count - 1
        [iS] = -1
        Dim Zv() As Double
        If z >= 0 Then
            For h = 0 To z
                If CI(h).IsActive(iPh) AndAlso (CI(h).WallIndex = iW Or CI(h).WallIndexEnd = iW) AndAlso CI(h).Elevation > Vpb Then
                    [iS] += 1
                    ReDim Preserve Zv([iS])
                    Zv([iS]) = CI(h).Elevation
                End If
            Next
            ' Sorts the collected support elevations from highest to lowest by pairwise swaps, so
            ' consecutive entries are vertical neighbours.
            If [iS] >= 1 Then
                For h = 0 To [iS] - 1
                    For h1 = h + 1 To [iS]
                        If Zv(h1) > Zv(h) Then
                            GeometryHelpers.SwapValues(Zv(h1), Zv(h))
                        End If
                    Next
                Next
            End If
        End If
        ' With no qualifying support, the top entry is the wall top capped at the higher
        ' excavation level, so one gap down to Vpb still exists.
        If [iS] = -1 Then
            [iS] = [iS] + 1
            ReDim Preserve Zv([iS])
            Dim Max_Zpb = Max(CM.LeftSurface(CM.LeftSurface.GetUpperBound(0)).Y, CM.RightSurface(0).Y)
            Zv([iS]) = Min(Vpt, Max_Zpb)
        End If
        If [iS] >= 0 Then
            [iS] = [iS] + 1
            ReDim Preserve Zv([iS])
            Zv([iS]) = Vpb
        End If
        ' CU_fd_Bot ends as the largest vertical gap between consecutive levels. Example: supports
        ' at 10 and 6 with Vpb 1 give the gaps 4 and 5, so CU_fd_Bot is 5.
        If [iS] >= 0 Then
            For i4 = 0 To [iS] - 1
                CU_fd_Bot = Max(CU_fd_Bot, (Zv(i4) - Zv(i4 + 1)))
            Next
        End If

        Exh = CM.cz
        z = CM.LeftSurface.GetUpperBound(0)
        ' Ex3 is the height difference between the two excavation levels, and Yy_Exh is the higher
        ' of them, where soil sampling starts.
        Ex3 = Abs(CM.LeftSurface(z).Y - CM.RightSurface(0).Y)
        Dim Yy_Exh As Double = Max(CM.LeftSurface(z).Y, CM.RightSurface(0).Y)
        Ex2 = CM.RightSurface(CM.RightSurface.GetUpperBound(0)).X - Sbs.X - Sbs.WallWidth()
        If CM.LeftSurface(z).Y < CM.RightSurface(0).Y Then
            Ex2 = bT.RES.x - CM.LeftSurface(0).X
        End If
        ' Without a right wall the width is always scaled by 1.5. With a right wall, wall 0 is
        ' scaled only in the left-lower case and wall 1 only in the other case.
        If pRAPTPW.UseRightWall = False Then
            Ex2 = Ex2 * 1.5
        Else
            Select Case iW
                Case 0
                    Ex2 = CM.RightSurface(CM.RightSurface.GetUpperBound(0)).X - Sbs.X - Sbs.WallWidth()
                    If CM.LeftSurface(z).Y < CM.RightSurface(0).Y Then
                        Ex2 = 1.5 * (bT.RES.x - CM.LeftSurface(0).X)
                    End If

                Case 1
                    Ex2 = 1.5 * (CM.RightSurface(CM.RightSurface.GetUpperBound(0)).X - bT.RES.x - Sbs.WallWidth())
                    If CM.LeftSurface(z).Y < CM.RightSurface(0).Y Then
                        Ex2 = bT.RES.x - CM.LeftSurface(0).X
                    End If
            End Select
        End If

        ' Every factor starts at 1, so a factor whose condition fails leaves the product
        ' unchanged.
        Apl = 1
        Ab = 1
        Am_M = 1
        As_M = 1
        Acs_m = 1

        If DoIreport Then
            DrawBehavior.Add_SimpleText("Behavior maximum lateral earth pressure component (cap. 3 Shirole et al. 2018)" & CM.Name)
        End If

        'Calcolo fattore Apl
        Apl = CLOUGH_Apl(iPh, bT, CI, iW, Exh, pRAPTPW, DoIreport, DrawBehavior)
        CM.eh = Apl


        'Calcolo Ab
        Ab = Clough_Ab(Ex2, Ex3, DoIreport, DrawBehavior, vPej.GeneralInfo)
        CM.ej = Ab

        Dim iA As Integer
        ' The loop sums the elastic modulus times EurRatio at each node from the one found for
        ' Yy_Exh down to the last active spring node, sampling at X = DA.
        iA = WallDesign.Find_iAtEL(bT, Yy_Exh)

        Dim PressSt As EarthPressure.SoilLayer2 = Nothing
        For z = iA To bT.ActiveSpringsA.GetUpperBound(0)
            PressSt = UnitConversions.SoilAt_XYZ(iPh, DA, bT.RES.EL(z), CM, vpi, Sbs, CBs, Surfaces, False, pRAPTPW, False, False, False, vPej.Slabs, vPej, 0.0)

            Dim Gamma_geo_tot = PressSt.ElasticModulus * PressSt.EurRatio
            Ciuper += Gamma_geo_tot
        Next
        ' The sum is divided by the upper bound minus iA, only when iA is above the last node and
        ' the sum is positive. Otherwise Am stays 1 and Ciuper keeps the raw sum, which is also
        ' what the Acs factor receives.
        If iA < bT.ActiveSpringsA.GetUpperBound(0) And Ciuper > 0.0 Then

            Ciuper = Ciuper / (bT.ActiveSpringsA.GetUpperBound(0) - iA)
            'Calcolo Am=1.1 (BxS)^0.12
            Am_M = Clough_Am(Ciuper, BIndex, DoIreport, DrawBehavior, vPej.GeneralInfo)

        End If

        CM.ef = Am_M

        Try
            As_M = 1

            ' The largest gap between support levels found above is passed in here as the spacing
            ' input. A zero or negative stiffness, or an exception from the call, leaves As at 1.
            Ks2P = STORER_EquivalentStrutStiffness(iPh, CI, vPej.Corners, CM, pRAPTPW.ProjectInfo, pRAPTPW.Walls(iW).GroundWater, iW, CU_fd_Bot, DoIreport, DrawBehavior)
            If Ks2P > 0.0 Then
                As_M = Clough_As(Ks2P)
            End If
        Catch ex As Exception
        End Try


        CM.eg = As_M
        ' The length input to the Acs factor is 4, or 6.7 for BIndex 3. From BIndex 3 upwards it
        ' is scaled by the section modulus of table entry 1 over that of entry BIndex - 1.
        Dim l As Double = 4.0
        If BIndex = 3 Then
            l = 6.7
        End If
        If BIndex >= 3 Then
            l = l * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(BIndex - 1).SectionModulus
        End If

        Try
            Acs_m = 1
            ' Acs is applied only when supports are listed in Supports2 and the stage flag dh is
            ' set. Exh is passed as the Bar exponent base.
            If pRAPTPW.Supports2.Count <> 0 Then
                If CM.dh Then
                    Acs_m = Clough_Acs(Ciuper, l, Exh, True, DoIreport, DrawBehavior, vPej.GeneralInfo)
                End If
            End If


        Catch ex As Exception

        End Try

        CM.ek = Acs_m

        ' Only some entries of LineNum are filled, and they serve as the symbol labels of the
        ' corrected pressure equations in the report.
        Dim LineNum(16) As String

        LineNum(0) = DrawBehavior.Return_OneParameter(GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 62852), "")
        LineNum(1) = DrawBehavior.Return_OneParameter("p_", TextDecoder.Decode("", 60373), "")
        LineNum(3) = DrawBehavior.Return_OneParameter("p_", TextDecoder.Decode("", 62622), "")
        LineNum(2) = DrawBehavior.Return_OneParameter("p_", TextDecoder.Decode("", 60852), "")
        LineNum(15) = DrawBehavior.Return_OneParameter("p_", TextDecoder.Decode("", 63163), "")
        LineNum(16) = DrawBehavior.Return_OneParameter("p_", TextDecoder.Decode("", 59307), "")
        If DoIreport Then
            DrawBehavior.Add_SimpleEqual(GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 62852), Math.Round(CM.da, vPej.GeneralInfo.Alignment), vPej.GeneralInfo.Finish)
        End If
        'Correzione con i fattori Apl, Ab, Am, As e Acs
        CM.da *= (Apl * Ab * Am_M * As_M * Acs_m)
        ' Example: factors 0.8, 0.9, 1.1, 2.5 and 0.95 multiply to about 1.881, so a CM.da of 50
        ' becomes about 94.05.
        CM.db *= (Apl * Ab * Am_M * As_M * Acs_m)
        If DoIreport Then
            DrawBehavior.Add_GenericEquations(TextDecoder.Decode("", 60402) & GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 60611), LineNum, Math.Round(CM.da, vPej.GeneralInfo.Alignment), vPej.GeneralInfo.Finish)

            ' Entry 0 is replaced so the same label array describes CM.db in the second equation.
            LineNum(0) = DrawBehavior.Return_OneParameter(GeometryHelpers.ConfigTextTen, TextDecoder.Decode("", 61187), "")
            DrawBehavior.Add_GenericEquations(TextDecoder.Decode("", 60402) & GeometryHelpers.ConfigTextTen, "   =   ", LineNum, Math.Round(CM.db, 3), " kN/m3")
        End If

    End Sub

End Module
