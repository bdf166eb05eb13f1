Partial Module SoilSpringSetup

    ''' <summary>
    ''' MSE part
    ''' </summary>
    Partial Public Class MseCalculator

#Region "1-Rstiffness"

        ''' <summary>
        ''' Computes reinforcement stiffness values and derives design factors from them.
        ''' MSE_Stiffness gives one level's stiffness from its reinforcement type (steel strip, mesh
        ''' or geotextile). The global routine sums those values over the listed levels and divides
        ''' by an area. The local routine divides each value by a vertical arm and averages the
        ''' results per level. This method turns the global average into a factor by a power law
        ''' against a reference stiffness; ComputeBearingFactorZb turns such a factor into z_b, and
        ''' the two DtMax routines map z_b to a d_tmax value on a linear diagram. Each method
        ''' renders its formula steps into the FractionBuilder P when one is given. The Allen
        ''' diagram routine needs P to be set.
        ''' </summary>
        Public Shared Function ComputeReducedFactorPhi(ByRef iYATEL As List(Of Integer), ByRef DEEPOBJ As SummaryTableBuilder.DesignSection, ByRef cDEEPEXDLL As CountryLookup.ProjectModel, ByRef SITE_AREA As Double, ByRef P As FormulaFormatting.FractionBuilder, ByRef MainDir As Integer) As Double

            Dim RSti As Double = MSE_returnAverageRstiffnessGlobal(iYATEL, DEEPOBJ, SITE_AREA, cDEEPEXDLL, P, MainDir)
            Dim RSti_ref As Double = BinaryResources.GetDouble(473)
            If DEEPOBJ.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                RSti_ref *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).SectionModulus / UnitConversions.MaterialTable(DEEPOBJ.ProjectInfo.UnitSystem - BinaryResources.GetInt(0)).SectionModulus
            End If
            Dim MSE_PHIg_p As Double = BinaryResources.GetDouble(460) * (RSti / RSti_ref) ^ BinaryResources.GetDouble(474)

            If P IsNot Nothing Then
                P.Add_OneParameterMergeTwoParameterFractionWithExponent(
                GeometryHelpers.ConfigTextTwo,
                TextDecoder.Decode("", 60622),
                TextDecoder.Decode("", 62471),
                "",
                "",
                TextDecoder.Decode("", 63240),
                TextDecoder.Decode("", 61860),
                TextDecoder.Decode("", 59178),
                TextDecoder.Decode("", 62886),
                Math.Round(MSE_PHIg_p, BinaryResources.GetInt(2)),
                TextDecoder.Decode("", 60069),
                TextDecoder.Decode("", 57912))
            End If

            Return MSE_PHIg_p

        End Function

        ''' <summary>
        ''' z_b is globK times dPHIG raised to a constant exponent, where globK is one of two
        ''' constants chosen by the project unit system. For example, dPHIG = 1 gives z_b = globK
        ''' whatever the exponent is. The returned value is not rounded; only the rendered z_b and
        ''' dPHIG are rounded, each to its own precision.
        ''' </summary>
        Public Shared Function ComputeBearingFactorZb(ByRef insWall As ProjectInfoHelper.ProjectInfo2, ByRef dPHIG As Double, ByRef P As FormulaFormatting.FractionBuilder) As Double
            Dim globK As Double = BinaryResources.GetDouble(169)
            If insWall.UnitSystem > BinaryResources.GetInt(0) Then
                globK = BinaryResources.GetDouble(22)
            End If

            Dim z_b As Double = globK * dPHIG ^ BinaryResources.GetDouble(51) '[M]
            If (P IsNot Nothing) Then
                P.Add_TwoParameterMultiply(
                    TextDecoder.Decode("", 62108),
                    TextDecoder.Decode("", 60781),
                    TextDecoder.Decode("", 62653),
                    TextDecoder.Decode("", 60594),
                    TextDecoder.Decode("", 60420),
                    "",
                    Math.Round(z_b, BinaryResources.GetInt(2)),
                    TextDecoder.Decode("", 61444),
                    Math.Round(globK, BinaryResources.GetInt(3)),
                    Math.Round(dPHIG, BinaryResources.GetInt(2))
                    )
            End If

            Return z_b
        End Function
        ''' <summary>
        ''' Return d_tmax
        ''' </summary>
        ''' <param name="iZb"> average elevation from 2D diagram of stiffness</param>
        Public Shared Function ComputeDtMax(ByRef iZb As Double, ByRef d_t As Double, ByRef iDtmax As Double, ByRef P As FormulaFormatting.FractionBuilder) As Double
            ' Up to depth d_t the result lies on a straight line running from iDtmax at iZb = 0 to
            ' the constant GetDouble(9) at iZb = d_t. Below d_t it stays at that constant, so the
            ' two branches meet at iZb = d_t.
            Dim MSE_DTmax_p As Double
            If iZb <= d_t Then
                ' As a worked case, iZb = d_t / 2 gives iDtmax + (GetDouble(9) - iDtmax) / 2, the
                ' midpoint between the two end values.
                Dim dTmax_line As Double = iDtmax + iZb / d_t * (BinaryResources.GetDouble(9) - iDtmax)
                If P IsNot Nothing Then
                    P.Add_SimpleText(TextDecoder.Decode("", 59142))
                    P.Add_OneParameterMergeTwoParameterFraction(
                    TextDecoder.Decode("", 62334),
                    TextDecoder.Decode("", 62343),
                    TextDecoder.Decode("", 62334),
                    TextDecoder.Decode("", 57962),
                    TextDecoder.Decode("", 61624),
                    TextDecoder.Decode("", 58649),
                    "",
                    TextDecoder.Decode("", 61511),
                    TextDecoder.Decode("", 61129),
                    Math.Round(dTmax_line, BinaryResources.GetInt(2)),
                    TextDecoder.Decode("", 58870)
                    )
                End If
                MSE_DTmax_p = dTmax_line

            Else
                If P IsNot Nothing Then
                    P.Add_SimpleEqual(
                    TextDecoder.Decode("", 62139),
                    TextDecoder.Decode("", 62343),
                    TextDecoder.Decode("", 63109),
                    ""
                    )
                End If
                ' This is the same value the line reaches at iZb = d_t, so the result does not
                ' jump at the branch boundary.
                MSE_DTmax_p = BinaryResources.GetDouble(9)
            End If

            Return MSE_DTmax_p
        End Function

        ''' <summary>
        ''' Sums the stiffness of every level in iYATEL and divides the sum by SITE_AREA.
        ''' MSE_Stiffness receives P, so each level's own formula is rendered before the totals. An
        ''' empty list gives a sum of 0 and an average of 0 for a nonzero area.
        ''' </summary>
        Public Shared Function MSE_returnAverageRstiffnessGlobal(ByRef iYATEL As List(Of Integer), ByRef DEEPOBJ As SummaryTableBuilder.DesignSection, ByRef SITE_AREA As Double, ByRef cDEEPEXDLL As CountryLookup.ProjectModel, ByRef P As FormulaFormatting.FractionBuilder, ByRef MainDir As Integer) As Double

            Dim RSti_sum As Double = 0.0 ' initialize value for summing Stiffness
            For Each EL As Integer In iYATEL 'for each Available Wall

                Dim Lfix As Double = DEEPOBJ.Supports2(EL).Lfix                 ' Fixed Length
                Dim Lfree As Double = DEEPOBJ.Supports2(EL).Lfree               ' Free Length

                ' Each level's stiffness is computed from its own support entry, so levels with
                ' different reinforcement types contribute different formulas.
                Dim sti As Double = MSE_Stiffness(DEEPOBJ.Supports2(EL), cDEEPEXDLL, P, EL)

                ' Writes each level's stiffness into the child support for MainDir and overwrites
                ' the previous value. Code that reads Depths after this call therefore sees these
                ' stiffness values.
                DEEPOBJ.Supports2(EL).ChildSupports(MainDir).Depths = sti
                RSti_sum += sti

            Next

            ' For example, three levels of 2, 3 and 5 give a sum of 10; with SITE_AREA = 5 the
            ' average is 2.
            Dim RSti_aver As Double = RSti_sum / SITE_AREA
            If P IsNot Nothing Then
                P.Add_SimpleEqual(GeometryHelpers.PrimaryLabel, TextDecoder.Decode("", 61893), Math.Round(RSti_sum, BinaryResources.GetInt(2)), TextDecoder.Decode("", 59637))

                P.Add_FractionSimple(
                    TextDecoder.Decode("", 59902),
                    TextDecoder.Decode("", 62802),
                    "",
                    GeometryHelpers.PrimaryLabel,
                    TextDecoder.Decode("", 61893),
                    "",
                    "",
                    TextDecoder.Decode("", 60403),
                    "",
                    "",
                    "",
                    Math.Round(RSti_aver, BinaryResources.GetInt(2)),
                    ""
                    )
            End If

            Return RSti_aver
        End Function

        ''' <summary>
        ''' Averages a per-level stiffness over iYATEL. Each level's MSE_Stiffness value is divided
        ''' by an arm, which is the difference between two entries of Res.RES.EL. The arm's lower
        ''' index iBEDR is found from an elevation el_top built from this level and its neighbour,
        ''' or from the active wall bottom for the level at the end of the list.
        ''' </summary>
        Public Shared Function MSE_ReturnAverageLocalStiffness(ByRef iYATEL As List(Of Integer), ByRef iSTAGE As Integer, ByRef Res As WallAnalysis.WallSolver,
                                                               ByRef DEEPOBJ As SummaryTableBuilder.DesignSection, ByRef AreaL As Double,
                                                               ByRef cDEEPEXDLL As CountryLookup.ProjectModel, ByRef iEL As Integer,
                                                            ByRef iSide As Integer, ByRef INS As StageListHelpers.StageSettings, ByRef el_exc As Double,
                                                               ByRef P As FormulaFormatting.FractionBuilder) As Double

            ' Counter advanced at the start of every pass. Comparing it with 0 and with iTOTAL
            ' picks the branch for one end of the list, for the other end, or for a middle level.
            Dim iPREvious As Integer = -1
            ' Indices into Res.RES.EL for the excavation elevation and the active wall bottom,
            ' located by Find_iAtEL.
            Dim iEDEPTH As Integer = WallDesign.Find_iAtEL(Res.RES.EL, el_exc)
            Dim iBEDR As Integer = WallDesign.Find_iAtEL(Res.RES.EL, INS.WallBottomActive)

            ' The loop reassigns iBEDR, so its starting value is kept here and put back in the
            ' end-of-list branch.
            Dim iBEDR_INITIAL = iBEDR 'copy of the original iBEDR, then argument will change

            Dim iTOTAL As Integer = iYATEL.Count - BinaryResources.GetInt(0)

            'this subroutine use iYATEL because excel counts from bottom...while self.YATEL counts from up.

            Dim sum = 0.0
            For Each El As Integer In iYATEL

                iPREvious = iPREvious + BinaryResources.GetInt(0)
                Dim zi As Double = DEEPOBJ.Supports2(El).Elevation
                Dim el_top As Double = BinaryResources.GetDouble(8)
                Dim whichWall As Integer = DEEPOBJ.Supports2(El).WallIndex

                Dim uWall As WallAnalysis.WallSolver
                ' A support on the wall being solved uses the live result Res; supports on other
                ' walls use the result stored for their wall in DEEPOBJ.WallResult.
                If DEEPOBJ.Supports2(El).WallIndex = iEL Then
                    uWall = Res
                Else
                    uWall = DEEPOBJ.WallResult(DEEPOBJ.Supports2(El).WallIndex)
                End If


                Dim whichSurcharge As Double = DEEPOBJ.Walls(DEEPOBJ.Supports2(El).WallIndex).Stages(iSTAGE).WallTopActive
                If iSide <= BinaryResources.GetInt(1) Then
                    whichSurcharge = Math.Min(whichSurcharge, DEEPOBJ.Walls(DEEPOBJ.Supports2(El).WallIndex).Stages(iSTAGE).GetSurfaceELleft())
                Else
                    whichSurcharge = Math.Min(whichSurcharge, DEEPOBJ.Walls(DEEPOBJ.Supports2(El).WallIndex).Stages(iSTAGE).GetMaxSurfaceELright())
                End If


                If iPREvious = 0 Then
                    ' iEDEPTH is replaced here and never reset, so every later level also uses
                    ' this index instead of the one found for el_exc.
                    iEDEPTH = BinaryResources.GetInt(1)

                    ' el_top and iBEDR change here only when iTOTAL exceeds the threshold.
                    ' Otherwise iBEDR keeps the index found for the wall bottom.
                    If iTOTAL > BinaryResources.GetInt(1) Then
                        ' el_top is a constant factor times the sum of this level's elevation and
                        ' the elevation of the level that follows it in iYATEL.
                        el_top = BinaryResources.GetDouble(17) * (zi + DEEPOBJ.Supports2(iYATEL(iPREvious + BinaryResources.GetInt(0))).Elevation)
                        iBEDR = WallDesign.Find_iAtEL(uWall.RES.EL, el_top) 'EXTrAPOLATION depth
                    End If

                ElseIf iPREvious = iTOTAL Then
                    iBEDR = iBEDR_INITIAL
                    ' For this level el_top combines the active wall bottom with the elevation of
                    ' the support taken from iYATEL(iPREvious), and iBEDR returns to the
                    ' wall-bottom index.
                    el_top = BinaryResources.GetDouble(17) * (INS.WallBottomActive + DEEPOBJ.Supports2(iYATEL(iPREvious)).Elevation)

                Else

                    el_top = BinaryResources.GetDouble(17) * (zi + DEEPOBJ.Supports2(iYATEL(iPREvious + BinaryResources.GetInt(0))).Elevation)
                    iBEDR = WallDesign.Find_iAtEL(uWall.RES.EL, el_top) 'EXTrAPOLATION depth

                End If


                ' The arm is measured on Res's elevation array, while iBEDR may have been found on
                ' uWall's array. If both indices point to the same elevation, the arm is zero and
                ' the Double division that follows gives Infinity or NaN.
                Dim InnerArm = Res.RES.EL(iEDEPTH) - Res.RES.EL(iBEDR)


                Dim sti = MSE_Stiffness(DEEPOBJ.Supports2(El), cDEEPEXDLL, P, El)
                ' For example, a stiffness of 30 over an arm of 3 gives a local stiffness of 10.
                Dim dSTi_local As Double = sti / InnerArm


                If P IsNot Nothing Then
                    P.Add_FractionSimple(TextDecoder.Decode("", 62809),
                                           TextDecoder.Decode("", 59497),
                                           "",
                                           TextDecoder.Decode("", 57623),
                                           TextDecoder.Decode("", 57980),
                                           "",
                                           "",
                                           GeometryHelpers.ConfigTextEleven,
                                           TextDecoder.Decode("", 62790),
                                           "",
                                           "",
                                           Math.Round(dSTi_local, BinaryResources.GetInt(2)),
                                           TextDecoder.Decode("", 63305)
                                           )

                End If

                sum = sum + dSTi_local

            Next

            ' A plain mean over the number of levels, with no weighting by arm. Levels at 10 and
            ' 20 give 15. An empty list gives 0 / 0, which is NaN.
            Dim Rstif_av_p = sum / iYATEL.Count
            If P IsNot Nothing Then

                P.Add_SimpleEqual(
                    GeometryHelpers.PrimaryLabel,
                    TextDecoder.Decode("", 62809),
                    Math.Round(sum, BinaryResources.GetInt(2)),
                    TextDecoder.Decode("", 62809))

                P.Add_FractionSimple(
                    TextDecoder.Decode("", 58994),
                    TextDecoder.Decode("", 60768),
                    "",
                    GeometryHelpers.PrimaryLabel,
                    TextDecoder.Decode("", 62809),
                    "",
                    "",
                    iYATEL.Count,
                    "",
                    "",
                    "",
                    Math.Round(Rstif_av_p, BinaryResources.GetInt(2)),
                    "")


            End If
            Return Rstif_av_p

        End Function
        ''' <param name="iLevel">Each level has different stiffness because of base type: concrete slab / Concrete coping - steel anchor</param>
        Public Shared Function MSE_Stiffness(ByRef sup As SoilReinforcement.Support, ByRef cDEEPEXDLL As CountryLookup.ProjectModel, ByRef P As FormulaFormatting.FractionBuilder, ByRef iLevel As Integer) As Double

            ' A length at or below the threshold constant is treated as unset and replaced by the
            ' support spacing. Only the mesh and geotextile formulas use l.
            Dim l As Double = sup.AnchorLimit '[M] Length of anchor
            If (l <= BinaryResources.GetDouble(8)) Then 'assume 3 D if length is not set
                l = sup.Spacing
            End If

            Dim Rstiffness As Double
            Dim index As Integer = sup.Index
            Dim iType As Integer = sup.Type
            ' After the type is shifted by a constant, 0, 1 and 2 select strip, mesh and
            ' geotextile. Any other value matches no case, so Rstiffness keeps its Double default
            ' of 0 and no formula is rendered.
            Select Case iType - BinaryResources.GetInt(19)
                Case 0 'Strip Ribbed shape 
                    ' The fill-in is written back into the shared strip table, so later calls and
                    ' other readers see the copied E.
                    If (cDEEPEXDLL.SteelStrips(index).E = BinaryResources.GetDouble(8)) Then cDEEPEXDLL.SteelStrips(index).E = cDEEPEXDLL.Steel(BinaryResources.GetInt(1)).E ' if E is not set get the data from the STEEL
                    ' Strip stiffness is E times strip area times GeneralInfo.ac per unit spacing,
                    ' divided by the total length Lfix + Lfree. For example, E·A·ac = 1000,
                    ' spacing 2 and lengths summing to 5 give 100.
                    Rstiffness = cDEEPEXDLL.SteelStrips(index).E * (cDEEPEXDLL.SteelStrips(index).GetArea()) * cDEEPEXDLL.GeneralInfo.ac / sup.Spacing
                    Rstiffness = Rstiffness / (sup.Lfix + sup.Lfree)
                    If P IsNot Nothing Then
                        P.Add_FractionTwoByTwo(
                             TextDecoder.Decode("", 61181),
                             TextDecoder.Decode("", 59334) & iLevel,
                             TextDecoder.Decode("", 61488),
                             "",
                             "",
                             TextDecoder.Decode("", 61124),
                             "",
                             "",
                             TextDecoder.Decode("", 58107),
                             TextDecoder.Decode("", 63510),
                             "",
                             TextDecoder.Decode("", 58055),
                             TextDecoder.Decode("", 58866),
                             "",
                             TextDecoder.Decode("", 61796),
                             TextDecoder.Decode("", 61274))
                    End If
                Case 1 'mesh
                    ' Mesh stiffness is the connection's J times length l per unit spacing. For
                    ' example, J = 500, l = 4 and spacing 2 give 1000.
                    Rstiffness = cDEEPEXDLL.Connections(index).J * (l) / sup.Spacing
                    If P IsNot Nothing Then

                        P.Add_FractionTwoByOne(
                            TextDecoder.Decode("", 61181),
                            TextDecoder.Decode("", 59334) & iLevel,
                            TextDecoder.Decode("", 58137),
                            "",
                            "",
                            TextDecoder.Decode("", 63508),
                            "",
                            "",
                            TextDecoder.Decode("", 58107),
                            TextDecoder.Decode("", 63510),
                            "",
                            Math.Round(Rstiffness, BinaryResources.GetInt(2)),
                            TextDecoder.Decode("", 63075)
                            )
                    End If
                Case 2 'GEOTEXTILE
                    ' Same formula as for mesh, but J is read from the geotextile table at the
                    ' same index.
                    Rstiffness = cDEEPEXDLL.GeoTextiles(index).J * (l) / sup.Spacing
                    If P IsNot Nothing Then
                        P.Add_FractionTwoByOne(
                            TextDecoder.Decode("", 61181),
                            TextDecoder.Decode("", 59334) & iLevel,
                            TextDecoder.Decode("", 58137),
                            "",
                            "",
                            TextDecoder.Decode("", 63508),
                            "",
                            "",
                            TextDecoder.Decode("", 58107),
                            TextDecoder.Decode("", 63510),
                            "",
                            Math.Round(Rstiffness, BinaryResources.GetInt(2)),
                            TextDecoder.Decode("", 63075))

                    End If
            End Select
            Return Rstiffness

        End Function

        ''' <summary>
        ''' Overload for AnchorModule reinforcement that renders nothing. It switches on Type
        ''' directly, with no offset, and takes l from Spacing, falling back to a constant when the
        ''' spacing is not positive. The divisions still use reinf.Spacing itself. An unmatched type
        ''' returns 0.
        ''' </summary>
        Public Shared Function MSE_Stiffness(ByRef reinf As AnchorModule.SoilReinforcement, ByRef cDEEPEXDLL As CountryLookup.ProjectModel) As Double
            Dim l As Double = reinf.Spacing
            If (l <= BinaryResources.GetDouble(8)) Then
                l = BinaryResources.GetDouble(9)
            End If

            Dim Rstiffness As Double
            Dim index As Integer = reinf.Index
            Select Case reinf.Type
                Case 0 'Strip Ribbed shape 
                    If (cDEEPEXDLL.SteelStrips(index).E = BinaryResources.GetDouble(8)) Then cDEEPEXDLL.SteelStrips(index).E = cDEEPEXDLL.Steel(BinaryResources.GetInt(1)).E ' if E is not set get the data from the STEEL
                    ' Same strip formula as the support overload, written as one expression:
                    ' E·A·ac / Spacing / (Lfix + Lfree). It also fills a missing E from the steel
                    ' table first.
                    Rstiffness = cDEEPEXDLL.SteelStrips(index).E * (cDEEPEXDLL.SteelStrips(index).GetArea()) * cDEEPEXDLL.GeneralInfo.ac / reinf.Spacing / (reinf.Lfix + reinf.Lfree)
                Case 1 'mesh
                    Rstiffness = cDEEPEXDLL.Connections(index).J * (l) / reinf.Spacing
                Case 2 'GEOTEXTILE
                    Rstiffness = cDEEPEXDLL.GeoTextiles(index).J * (l) / reinf.Spacing
            End Select
            Return Rstiffness

        End Function

#End Region

#Region "2-d2"

        ''' <summary>
        ''' Piecewise diagram on iZb in three zones. Below GetDouble(5) and above GetDouble(155),
        ''' the value is interpolated by Find_VALinBetweenX between constant end points. Between
        ''' those bounds it is the constant GetDouble(9). Every branch calls P without a Nothing
        ''' check, so callers must pass a builder.
        ''' </summary>
        Public Shared Function MSE_DTmax_AllenDiagramGeosynthetics(ByRef iZb As Double, ByRef P As FormulaFormatting.FractionBuilder) As Double
            Dim Dtmax_p As Double
            If (iZb < BinaryResources.GetDouble(5)) Then

                Dim d_tmax As Double = GeometryHelpers.Find_VALinBetweenX(iZb, BinaryResources.GetDouble(8), BinaryResources.GetDouble(82), BinaryResources.GetDouble(9), BinaryResources.GetDouble(5))
                P.Add_SimpleEqual(
                TextDecoder.Decode("", 60648),
                TextDecoder.Decode("", 60186),
                TextDecoder.Decode("", 59124) & Math.Round(d_tmax, BinaryResources.GetInt(2)),
                TextDecoder.Decode("", 60573))
                Dtmax_p = d_tmax

            ElseIf (iZb > BinaryResources.GetDouble(155)) Then 'this should be the REAL diagram.
                ' Upper zone: interpolation over a second pair of constant end points. An extra
                ' text line is also rendered in this zone.
                Dim d_tmax As Double = GeometryHelpers.Find_VALinBetweenX(iZb, BinaryResources.GetDouble(155), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), BinaryResources.GetDouble(17))
                P.Add_SimpleEqual(
                TextDecoder.Decode("", 60648),
                TextDecoder.Decode("", 60186),
                TextDecoder.Decode("", 61345) & Math.Round(d_tmax, BinaryResources.GetInt(2)),
                TextDecoder.Decode("", 60347))
                P.Add_SimpleText(
               TextDecoder.Decode("", 60896))
                Dtmax_p = d_tmax

            Else
                P.Add_SimpleEqual(
                TextDecoder.Decode("", 60648),
                TextDecoder.Decode("", 60186),
                TextDecoder.Decode("", 59347),
                TextDecoder.Decode("", 60110))
                ' Middle zone: a fixed value, the same constant that ComputeDtMax returns beyond
                ' d_t.
                Dtmax_p = BinaryResources.GetDouble(9)
            End If
            Return Dtmax_p
        End Function


#End Region

    End Class

End Module
