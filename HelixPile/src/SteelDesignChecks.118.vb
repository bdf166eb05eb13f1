Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

#Region "CIRCULAR STEEL TUBE"

        ''' <summary>
        ''' Optimize and select best pipe section
        ''' </summary>
        Public Function Optimize_Steel_Pipe(ByRef Tcompa As SteelBeamXml.SteelBeamSection, ByRef Two As BeamLoadFunctions.BeamLoad, ByRef TwoLM As SteelBeamXml.BeamCheckData,
                                                      ByRef SastID As String, ByRef report As SteelCodes.SteelCode,
                                                      ByVal Force_redesign As Boolean, ByVal CASTBACK As Boolean,
                                            ByVal Dmax As Double, ByVal Dmin As Double, ByVal ΔD As Double,
                                            ByVal tmin As Double, ByVal tmax As Double, ByVal Δt As Double,
                                            ByRef FilterRange As Integer, ByRef deck As ProjectInfoHelper.ProjectInfo2,
                                            ByRef SelectBestCounter As Integer, ByRef WLRD As Double, ByVal Fy As String, ByVal Fu As String,
                                            ByRef ToCounter() As MaterialRoutines.Material) As Boolean

            ' passed starts as CBool(BinaryResources.GetInt(1)) and is reassigned to
            ' CBool(BinaryResources.GetInt(0)) only after a candidate tube has been chosen and
            ' copied into Tcompa and TwoLM. The return value therefore tells the caller whether
            ' those ByRef arguments were replaced.
            Dim passed As Boolean = CBool(BinaryResources.GetInt(1))
            ' unitSpecificWeight is multiplied by each candidate's area to give its weight W. The
            ' stored default is used unless FilterRange reaches the threshold below.
            Dim unitSpecificWeight As Double = BinaryResources.GetDouble(1633)
            Dim Tcompb As UnitConversions.UnitConversion = Nothing
            Dim D, tP As Double
            ' At or above the threshold, the factor is rebuilt in sequence. A stored base value is
            ' divided by a stored constant, then by deck.Scale raised to a stored power, then
            ' scaled by the ratio of two MaterialTable weights, the second picked from
            ' deck.UnitSystem. Each step acts on the previous result, so the order cannot change.
            If FilterRange >= BinaryResources.GetInt(3) Then
                unitSpecificWeight = BinaryResources.GetDouble(1634)
                unitSpecificWeight /= BinaryResources.GetDouble(665)
                unitSpecificWeight /= deck.Scale ^ BinaryResources.GetDouble(11)
                unitSpecificWeight *= BinaryResources.GetDouble(1635) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Weight / UnitConversions.MaterialTable(deck.UnitSystem - BinaryResources.GetInt(0)).Weight
            End If

            ' Tcompb stays Nothing below the threshold. The default-step code reads Tcompb.Dx only
            ' when FilterRange is strictly greater than the same threshold, so Tcompb is always
            ' assigned whenever it is read.
            If FilterRange >= BinaryResources.GetInt(3) Then Tcompb = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(FilterRange - BinaryResources.GetInt(0)))

            Dim i, iM, k As Integer
            iM = -1
            ' A thickness step equal to the stored value GetDouble(8) is replaced before the loops
            ' use it. FilterRange equal to GetInt(0) gets one stored step. Any other FilterRange
            ' gets another stored step, which is converted by Tcompb.Dx above the threshold.
            If Δt = BinaryResources.GetDouble(8) Then
                If FilterRange = BinaryResources.GetInt(0) Then
                    Δt = BinaryResources.GetDouble(467)
                Else
                    Δt = BinaryResources.GetDouble(1)
                    If FilterRange > BinaryResources.GetInt(3) Then Δt *= Tcompb.Dx
                End If
            End If

            ' Parallel arrays, each indexed by the candidate number i. Every one must be sized to
            ' iM before the fill pass.
            Dim Tcomp() As SteelBeamXml.SteelBeamSection
            Dim Two2() As SteelBeamXml.BeamCheckData
            Dim NNsection(), GLGL() As Integer, CMext() As String
            Dim SectionDesignationList() As String, selectable() As String
            Dim Selactionable() As Boolean, Sectword() As FormulaFormatting.FractionBuilder
            Dim DiameterList() As Double, passedStatus() As Boolean, WList() As Double, tPlist() As Double, casto() As Double
            Dim beamLoads() As BeamLoadFunctions.BeamLoad

            ' This first pass only counts the (D, tP) pairs so the arrays can be sized once. For
            ' example, D from 100 to 200 step 50 and tP from 5 to 10 step 5 visit three diameters
            ' times two thicknesses, so iM advances six times from -1. With Force_redesign, only
            ' thickness is swept.
            If Force_redesign = False Then
                For D = Dmin To Dmax Step ΔD
                    For tP = tmin To tmax Step Δt
                        iM += BinaryResources.GetInt(0)
                    Next tP
                Next D
            Else
                For tP = tmin To tmax Step Δt
                    iM += BinaryResources.GetInt(0)
                Next tP
            End If

            ' The fill pass must run the same Double loops with the same bounds and steps as the
            ' count pass. Otherwise i could run past iM or leave slots empty.
            ReDim Tcomp(iM), Two2(iM), NNsection(iM), GLGL(iM), CMext(iM)
            ReDim Preserve SectionDesignationList(iM), DiameterList(iM), tPlist(iM), casto(iM), passedStatus(iM), WList(iM), beamLoads(iM)

            ' Fill pass for a free search: every diameter/thickness pair becomes one candidate
            ' section. Its properties are computed from the StrutFunctions pipe formulas, with the
            ' third argument taken from different deck settings.
            If Force_redesign = False Then
                i = -1
                For D = Dmin To Dmax Step ΔD
                    For tP = tmin To tmax Step Δt
                        i += BinaryResources.GetInt(0)
                        ' Every candidate carries SelectBestCounter in NNsection, its own index in
                        ' GLGL, and a text label in CMext. These are handed to the batch analysis
                        ' with the sections.
                        NNsection(i) = SelectBestCounter : GLGL(i) = i
                        CMext(i) = CStr(i + BinaryResources.GetInt(0))
                        Tcomp(i).Type = BinaryResources.GetInt(0)
                        Tcomp(i).tP = tP
                        Tcomp(i).D = D
                        Tcomp(i).Sxx = StrutFunctions.PipeSxx(D, tP, deck.Decimals)
                        ' A circular tube is symmetric, so the y-axis moduli and inertia are
                        ' copied from the x-axis values rather than computed again.
                        Tcomp(i).Syy = Tcomp(i).Sxx
                        Tcomp(i).Zxx = StrutFunctions.PipeZ(D, tP, deck.Decimals)
                        Tcomp(i).Zyy = Tcomp(i).Zxx
                        Tcomp(i).A = StrutFunctions.PipeA(D, tP, deck.Precision)
                        Tcomp(i).J = StrutFunctions.PipeJ(D, tP, deck.Rounding)
                        Tcomp(i).Ixx = StrutFunctions.PipeI(D, tP, deck.Rounding)
                        Tcomp(i).Iyy = Tcomp(i).Ixx
                        ' The radius of gyration is sqrt(I/A), reused for all three axes. For
                        ' example, Ixx = 1000 and A = 10 give rX = rY = rT = 10.
                        Tcomp(i).rX = Math.Sqrt(Tcomp(i).Ixx / Tcomp(i).A)
                        Tcomp(i).rY = Tcomp(i).rX
                        Tcomp(i).rT = Tcomp(i).rX
                        Tcomp(i).W = Tcomp(i).A * unitSpecificWeight
                        ' Every candidate gets its own copy of the applied forces from Two. The
                        ' batch analysis then works on independent records rather than the
                        ' caller's load.
                        beamLoads(i).MomentX = Two.MomentX
                        beamLoads(i).MomentY = Two.MomentY
                        beamLoads(i).AxialForce = Two.AxialForce
                        beamLoads(i).ShearX = Two.ShearX
                        beamLoads(i).ShearY = Two.ShearY
                        beamLoads(i).AxialForce = Two.AxialForce
                        ' Buckling lengths, factors and capacities are copied from TwoLM into each
                        ' candidate's check record. The analysis later writes each candidate's
                        ' StressCheck into that record.
                        Two2(i).Ltotal = TwoLM.Ltotal
                        Two2(i).Ly = TwoLM.Ly
                        Two2(i).Lx = TwoLM.Lx
                        Two2(i).Lb = TwoLM.Lb
                        Two2(i).Kx = TwoLM.Kx
                        Two2(i).Ky = TwoLM.Ky
                        Two2(i).IsSwayFrame = TwoLM.IsSwayFrame
                        Two2(i).GoverningClause = TwoLM.GoverningClause
                        Two2(i).CheckCode = TwoLM.CheckCode
                        Two2(i).IsBraced = TwoLM.IsBraced
                        Two2(i).AppliedLoad = TwoLM.AppliedLoad
                        Two2(i).PhiFactor = TwoLM.PhiFactor
                        Two2(i).Eccentricity = TwoLM.Eccentricity
                        Two2(i).FlexuralCapacity = TwoLM.FlexuralCapacity
                        Two2(i).ShearCapacity = TwoLM.ShearCapacity
                        ' For sway frames, DL_Moments adds a self-weight effect based on this
                        ' candidate's own W, scaled by deck.Radius and WLRD. Heavier tubes
                        ' therefore see larger added moments.
                        If TwoLM.IsSwayFrame Then SteelBeamXml.DL_Moments(Two2(i), Tcomp(i).W * deck.Radius * WLRD, beamLoads(i).Offset, beamLoads(i).Spacing)

                        ' Labels and the weight, diameter and thickness lists are filled inside
                        ' the Try. If anything here throws, the exception is swallowed and the
                        ' candidate keeps its other data.
                        Try
                            Tcomp(i).DES = CStr(i + BinaryResources.GetInt(0)) : Tcomp(i).Name = CStr(i + BinaryResources.GetInt(0))
                            ' The designation joins decoded text with D and tP, both rounded to
                            ' GetInt(2) decimals. When deck.UnitSystem reaches the threshold, it
                            ' is rebuilt with D and tP first multiplied by GetDouble(85).
                            SectionDesignationList(i) = TextDecoder.Decode("", 59146) & CStr(Math.Round(D, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59261) & CStr(Math.Round(tP, BinaryResources.GetInt(2)))
                            If deck.UnitSystem >= BinaryResources.GetInt(3) Then SectionDesignationList(i) = TextDecoder.Decode("", 62895) & CStr(Math.Round(D * BinaryResources.GetDouble(85), BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59261) & CStr(Math.Round(tP * BinaryResources.GetDouble(85), BinaryResources.GetInt(2)))
                            WList(i) = Tcomp(i).W : DiameterList(i) = Tcomp(i).D : tPlist(i) = Tcomp(i).tP

                        Catch ex As Exception
                        End Try
                    Next tP
                Next D
            Else
                ' Redesign mode keeps the caller's diameter Tcompa.D and sweeps only thickness.
                ' Its count must match the single-loop count made earlier.
                i = -1 : D = Tcompa.D
                For tP = tmin To tmax Step Δt
                    i += BinaryResources.GetInt(0)
                    NNsection(i) = SelectBestCounter : GLGL(i) = i
                    CMext(i) = CStr(i + BinaryResources.GetInt(0))
                    Tcomp(i).Type = BinaryResources.GetInt(0)
                    Tcomp(i).tP = tP
                    Tcomp(i).D = D
                    Tcomp(i).Sxx = StrutFunctions.PipeSxx(D, tP, deck.Alignment)
                    Tcomp(i).Syy = Tcomp(i).Sxx
                    Tcomp(i).Zxx = StrutFunctions.PipeZ(D, tP, deck.Alignment)
                    Tcomp(i).Zyy = Tcomp(i).Zxx
                    Tcomp(i).A = StrutFunctions.PipeA(D, tP, deck.Alignment)
                    Tcomp(i).J = StrutFunctions.PipeJ(D, tP, deck.Alignment)
                    Tcomp(i).Ixx = StrutFunctions.PipeI(D, tP, deck.Alignment)
                    Tcomp(i).Iyy = Tcomp(i).Ixx
                    Tcomp(i).rX = Math.Sqrt(Tcomp(i).Ixx / Tcomp(i).A)
                    Tcomp(i).rY = Tcomp(i).rX
                    Tcomp(i).rT = Tcomp(i).rX
                    Tcomp(i).W = Tcomp(i).A * unitSpecificWeight
                    beamLoads(i).MomentX = Two.MomentX
                    beamLoads(i).MomentY = Two.MomentY
                    beamLoads(i).AxialForce = Two.AxialForce
                    beamLoads(i).ShearX = Two.ShearX
                    beamLoads(i).ShearY = Two.ShearY
                    beamLoads(i).AxialForce = Two.AxialForce
                    Two2(i).Ltotal = TwoLM.Ltotal
                    Two2(i).Ly = TwoLM.Ly
                    Two2(i).Lx = TwoLM.Lx
                    Two2(i).Lb = TwoLM.Lb
                    Two2(i).Kx = TwoLM.Kx
                    Two2(i).Ky = TwoLM.Ky
                    Two2(i).IsSwayFrame = TwoLM.IsSwayFrame
                    Two2(i).GoverningClause = TwoLM.GoverningClause
                    Two2(i).CheckCode = TwoLM.CheckCode
                    Two2(i).IsBraced = TwoLM.IsBraced
                    Two2(i).AppliedLoad = TwoLM.AppliedLoad
                    Two2(i).PhiFactor = TwoLM.PhiFactor
                    Two2(i).Eccentricity = TwoLM.Eccentricity
                    Two2(i).FlexuralCapacity = TwoLM.FlexuralCapacity
                    Two2(i).ShearCapacity = TwoLM.ShearCapacity
                    ' In redesign mode, the sway self-weight term uses the existing section's
                    ' Tcompa.W for every candidate, not the candidate's own weight.
                    If TwoLM.IsSwayFrame Then SteelBeamXml.DL_Moments(Two2(i), Tcompa.W * deck.Radius * WLRD, beamLoads(i).Offset, beamLoads(i).Spacing)


                    Try
                        Tcomp(i).DES = CStr(i + BinaryResources.GetInt(0)) : Tcomp(i).Name = CStr(i + BinaryResources.GetInt(0))
                        SectionDesignationList(i) = TextDecoder.Decode("", 59146) & CStr(Math.Round(D, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59261) & CStr(Math.Round(tP, BinaryResources.GetInt(2)))
                        If deck.UnitSystem >= BinaryResources.GetInt(3) Then SectionDesignationList(i) = TextDecoder.Decode("", 62895) & CStr(Math.Round(D * BinaryResources.GetDouble(85), BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59261) & CStr(Math.Round(tP * BinaryResources.GetDouble(85), BinaryResources.GetInt(2)))
                        WList(i) = Tcomp(i).W : DiameterList(i) = Tcomp(i).D : tPlist(i) = Tcomp(i).tP

                    Catch ex As Exception
                    End Try
                Next tP
            End If
            ' One batch call checks every candidate. The selection loop below only reads each
            ' Two2(k).StressCheck, so this call must come first.
            Analyze_SteelBeamsMultiple(Tcomp, beamLoads, Two2, selectable, report, deck.UnitSystem, NNsection, CBool(BinaryResources.GetInt(1)),
                             Selactionable, Sectword, ToCounter, deck)

            ' minW starts from the stored bound GetDouble(252). WInt marks the lightest passing
            ' candidate, and WInt2 counts how many passed.
            Dim minW As Double = BinaryResources.GetDouble(252), WInt As Integer = -1, WInt2 As Integer = -1, EL() As Integer, dI() As Double, descA() As String
            For k = BinaryResources.GetInt(1) To Two2.GetUpperBound(BinaryResources.GetInt(1))
                ' A candidate passes when StressCheck lies above GetDouble(8) and at most
                ' GetDouble(9). A ratio exactly at the upper bound passes, while one exactly at
                ' the lower bound is rejected.
                If Two2(k).StressCheck <= BinaryResources.GetDouble(9) And Two2(k).StressCheck > BinaryResources.GetDouble(8) Then
                    ' EL, dI and descA grow together by one entry per passing candidate. They hold
                    ' its index, its area as the sort key, and its label with the rounded ratio.
                    WInt2 += BinaryResources.GetInt(0) : ReDim Preserve EL(WInt2), dI(WInt2), descA(WInt2)
                    EL(WInt2) = k : dI(WInt2) = Tcomp(k).A
                    descA(WInt2) = SectionDesignationList(k) & TextDecoder.Decode("", 58191) & CStr(Math.Round(Two2(k).StressCheck, BinaryResources.GetInt(2)))

                    Try
                        ' Because the test is <=, a later candidate of equal weight replaces an
                        ' earlier one.
                        If WList(k) <= minW Then
                            minW = WList(k) : WInt = k
                        End If

                    Catch ex As Exception

                    End Try
                End If
            Next k

            Dim descB() As String
            ' The lightest-weight index only decides whether any candidate passed. The final
            ' choice is made by the user from the sorted list, and EL(ffrm.MyVAL) maps the chosen
            ' row back to a candidate index.
            If WInt >= BinaryResources.GetInt(1) Then
                Dim ffrm As HelixPile.FRM_OptimizeSlabsSelect
                SteelBeamXml.SortListRedesignList(dI, EL, descA, BinaryResources.GetInt(21), deck, descB, CBool(BinaryResources.GetInt(1)))
                Beep()
                ffrm = New HelixPile.FRM_OptimizeSlabsSelect(EL, dI, descB)
                WInt = EL(ffrm.MyVAL)
                ' The chosen tube's properties are recomputed from its stored D and tP, using
                ' deck.Alignment for the third argument, before being handed back.
                If WInt >= BinaryResources.GetInt(1) Then
                    tP = tPlist(WInt)
                    D = DiameterList(WInt)
                    Tcomp(WInt).tP = tP : Tcomp(WInt).D = D : Tcomp(WInt).DES = SectionDesignationList(WInt)
                    Tcomp(WInt).Sxx = StrutFunctions.PipeSxx(D, tP, deck.Alignment)
                    Tcomp(WInt).Syy = Tcomp(WInt).Sxx
                    Tcomp(WInt).Zxx = StrutFunctions.PipeZ(D, tP, deck.Alignment)
                    Tcomp(WInt).Zyy = Tcomp(WInt).Zxx
                    Tcomp(WInt).A = StrutFunctions.PipeA(D, tP, deck.Alignment)
                    Tcomp(WInt).J = StrutFunctions.PipeJ(D, tP, deck.Alignment)
                    Tcomp(WInt).Ixx = StrutFunctions.PipeI(D, tP, deck.Alignment)
                    Tcomp(WInt).Iyy = Tcomp(WInt).Ixx
                    Tcomp(WInt).rX = Math.Sqrt(Tcomp(WInt).Ixx / Tcomp(WInt).A)
                    Tcomp(WInt).rY = Tcomp(WInt).rX
                    Tcomp(WInt).rT = Tcomp(WInt).rX
                    Tcomp(WInt).W = Tcomp(WInt).A * unitSpecificWeight
                    ' TwoLM receives the chosen candidate's check data, including its StressCheck,
                    ' so the caller sees the result of the analysis.
                    TwoLM = Two2(WInt)
                    Dim flexSteelName As String = Tcomp(WInt).DES
                    ' Tcompa is replaced as a whole. Its Section, DES and Name are then all set to
                    ' the designation text.
                    Tcompa = Tcomp(WInt)
                    Tcompa.Section = flexSteelName
                    Tcompa.DES = flexSteelName
                    Tcompa.Name = flexSteelName
                    passed = CBool(BinaryResources.GetInt(0))
                End If
            End If

            Return passed
        End Function
#End Region

    End Class

End Module
