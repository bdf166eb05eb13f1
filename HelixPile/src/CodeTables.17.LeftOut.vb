Imports System.Math

Partial Module CodeTables
    Partial Public Class PileModel

        Public Const ColumnZero As Integer = 0
        Public Const ShaftSegmentCount As Integer = 3
        Public Const MaxPileLevels As Integer = 5
        Public Const InitialCount As Integer = 0
        ' The settlement effective-area divisor and floor, and the check value of a pile result without a
        ' capacity, as the twins Kaxial_Shaft (PileAnalysisModule4.35) and PerformSTRcheckMOBILIZED
        ' (PileAnalysisModule4.43) read them by id.
        Private Shared ReadOnly Pile_Aeffect_ZFR As Double = BinaryResources.GetDouble(88)
        Private Shared ReadOnly Aeffect_Minim_FactorOfSafety As Double = BinaryResources.GetDouble(240)
        ''' <summary>
        ''' Reads the same resource id as Pile_Aeffect_ZFR and NORMAL_WEAK_ROCK_DFRC, so all three
        ''' hold one value.
        ''' </summary>
        Private Shared ReadOnly NEGATIVE_TWELVE_PERCENT_DFRC As Double = BinaryResources.GetDouble(88)
        ' The DFR the cast-in-place installs recommend, as the twin RecommendedNHmethods (PileAnalysisModule3.4) reads it.
        Private Shared ReadOnly NORMAL_WEAK_ROCK_DFRC As Double = BinaryResources.GetDouble(88)

        ''' <summary>
        ''' Fills aa with 11 rows of lateral results, one column per soil layer. When EXTRA_ROW is
        ''' set, columns 0 and 1 hold labels and unit texts, and the data shift right by e0 = 2.
        ''' Five layers (UB 4) with EXTRA_ROW give aa(10, 6) with data in columns 2 to 6. With no
        ''' layers and no EXTRA_ROW, aa stays Nothing.
        ''' </summary>
        Public Sub GenerateLateralAnalysisPointResultsTable(ByRef sp As PileResultCopier.StressPoint, ByRef aa(,) As String, ByRef EXTRA_ROW As Boolean, ByRef FORMATING As ProjectInfoHelper.ProjectInfo2, ByRef INJECT_COL As Integer)
            aa = Nothing
            Dim UB As Integer
            If sp.SoilLayers Is Nothing Then
                UB = -1
            Else
                UB = sp.SoilLayers.GetUpperBound(0)
            End If
            Dim usedRow As Integer = UB
            Dim e0 As Integer
            If EXTRA_ROW Then
                e0 = 2
                usedRow += e0
            End If
            If usedRow >= 0 Then
                ReDim aa(10, usedRow)
            End If
            Dim uc As Integer
            If EXTRA_ROW Then
                uc = 0
                aa(0, uc) = "Pile Structural"
                aa(1, uc) = "Soil Springs"
                aa(2, uc) = GeometryHelpers.ConfigTextTen & "Pile Soil Interaction"
                aa(3, uc) = "Pile Str Check"
                aa(4, uc) = "Pile Bending Moment"
                aa(5, uc) = "Pile Shear Force"
                aa(6, uc) = GeometryHelpers.ConfigTextFour & "Pile Bending Stress"
                aa(7, uc) = "Pile Flexural Rigidity"
                aa(8, uc) = "Soil Friction"
                aa(9, uc) = "Pile Fd Ratio"
                aa(10, uc) = "Drag Load"

                uc = uc + 1

                ' Unit cells append FORMATING unit fields (Panel, Finish, Packaging, Material,
                ' Grade) in brackets; row 5 has no unit.
                aa(0, uc) = "P_y_max1 [" & FORMATING.Panel & "]"
                aa(1, uc) = "P_y_max1 [" & FORMATING.Panel & "]"
                aa(2, uc) = "Pile Soil dX [" & FORMATING.Finish & "]"
                aa(3, uc) = "Pile Soil X/dX_ult [" & FORMATING.Packaging & "]"
                aa(4, uc) = "Bending Moment [" & FORMATING.Material & "]"
                aa(5, uc) = "Shear force"
                aa(6, uc) = "Bending Stress [" & FORMATING.Grade & "]"
                aa(7, uc) = "Pile Flexural Rigidity [" & FORMATING.Material & "] [" & FORMATING.Finish & "]"
                aa(8, uc) = "Soil Friction [" & FORMATING.Material & "]"
                aa(9, uc) = "Fd Ratio [" & FORMATING.Grade & "]"
                aa(10, uc) = "Drag Load [" & FORMATING.Material & "] [" & FORMATING.Panel & "]"
            End If

            If UB >= 0 Then
                For i As Integer = 0 To UB
                    uc = i + e0
                    aa(0, uc) = Math.Round(sp.ZCoord(i), 3)
                    aa(1, uc) = Math.Round(sp.XCoord(i), 3)
                    ' Rounding digits come from FORMATING (Flags, Style, Alignment), except a
                    ' fixed 3 for the coordinates and 7 for THETA. Stiffness is also multiplied by
                    ' FORMATING.Scale squared.
                    aa(2, uc) = Math.Round(sp.PYpileRES(i).DX, FORMATING.Flags)
                    aa(3, uc) = Math.Round(sp.PYpileRES(i).MomentBottom, FORMATING.Flags)
                    aa(4, uc) = Math.Round(sp.PYpileRES(i).ShearBottom, FORMATING.Style)
                    aa(5, uc) = Math.Round(sp.PYpileRES(i).THETA, 7)
                    aa(6, uc) = Math.Round(sp.SVtot(i), FORMATING.Style)
                    aa(7, uc) = Math.Round(sp.PYpileRES(i).Stiffness * Math.Pow(FORMATING.Scale, 2), FORMATING.Alignment)
                    aa(8, uc) = Math.Round(sp.PYpileRES(i).SoilReactionX, FORMATING.Style)
                    ' Row 9 divides SoilForce by sp.i(i). A zero divisor gives an infinite or NaN
                    ' Double rather than an exception, and Math.Round passes it through.
                    aa(9, uc) = Math.Round(sp.PYpileRES(i).SoilForce / sp.i(i), FORMATING.Style + 1)
                    aa(10, uc) = Math.Round(sp.PYpileRES(i).SoilForce, FORMATING.Style + 1)
                Next

            End If
        End Sub

        ''' <summary>
        ''' Lists three description rows per pile section, taken from that section's
        ''' NonHelicalSections entry through GetLengthFeet. For section i, rows 3(i-1) to 3(i-1)+2
        ''' hold the LowerBound-to-UpperBound text plus base(k, 0) in column 0 and base(k, 1) in
        ''' column 1. Two sections give aa(5, 1), with the second section in rows 3 to 5; with no
        ''' sections the array has no rows. base is late bound and needs at least three rows and two
        ''' columns.
        ''' </summary>
        Public Function GetPileDescriptionTable()
            Dim aa(3 * Sections.Count - 1, 1) As String
            For i As Integer = 1 To Sections.Count
                Dim base As Object = CountryLookup.NonHelicalSections(Sections(i - 1).NonHelicalIndex).GetLengthFeet()
                aa(3 * (i - 1), 0) = Sections(i - 1).LowerBound & CountryLookup.GeneralInfo.Panel & " to " & Sections(i - 1).UpperBound & CountryLookup.GeneralInfo.Panel & "=" & base(0, 0)
                aa(3 * (i - 1), 1) = base(0, 1)

                aa(3 * (i - 1) + 1, 0) = Sections(i - 1).LowerBound & CountryLookup.GeneralInfo.Panel & " to " & Sections(i - 1).UpperBound & CountryLookup.GeneralInfo.Panel & "=" & base(1, 0)
                aa(3 * (i - 1) + 1, 1) = base(1, 1)

                aa(3 * (i - 1) + 2, 0) = Sections(i - 1).LowerBound & CountryLookup.GeneralInfo.Panel & " to " & Sections(i - 1).UpperBound & CountryLookup.GeneralInfo.Panel & "=" & base(2, 0)
                aa(3 * (i - 1) + 2, 1) = base(2, 1)

            Next


            Return aa

        End Function
        ''' <summary>
        ''' For a helical pile, finds the section containing the stress point's distance from the
        ''' start. It returns that entry's Dx0 when its SectionType is 3, and Dp otherwise. The
        ''' first section whose isWithIn accepts the distance wins; if none does, GoodIndex stays 0
        ''' and the first section is used. When IsHelical() is false no Return runs and the caller
        ''' gets Nothing.
        ''' </summary>
        Public Function GetPropertiesForSP(ByRef sp As PileResultCopier.StressPoint, ByRef sn As Integer)
            Dim hl As Double
            Dim GoodIndex As Integer
            If IsHelical() Then
                hl = PileAnalysisModule4.StressPointDistanceFromStart(sn, sp)
                For j As Integer = 1 To Sections.Count
                    If Sections(j - 1).isWithIn(hl) Then
                        GoodIndex = j - 1
                        Exit For
                    End If
                Next
                If CountryLookup.NonHelicalSections(Sections(GoodIndex).NonHelicalIndex).SectionType = 3 Then
                    Return CountryLookup.NonHelicalSections(Sections(GoodIndex).NonHelicalIndex).Dx0
                Else

                    Return CountryLookup.NonHelicalSections(Sections(GoodIndex).NonHelicalIndex).Dp

                End If

            End If
        End Function

        ''' <summary>
        ''' Returns True only when wf agrees with every recommendation. Formulation, shaft friction
        ''' (against CInt(IncludeShaftFriction)) and adhesion are always compared. The swap mode is
        ''' compared only when it is not -1, and DfrCurrent only when the recommended value is above
        ''' Zero. A weak-rock recommendation requires Soil_EstimateOCR_FromSPT to be True. The call
        ''' also writes the recommended NorlandAdjustmentMethod into wf.
        ''' </summary>
        Public Function RecommendedNHmethodsAreSame(ByRef wf As PileAnalysisModule3.PileAnalysisSettings) As Boolean

            Dim b1 As Boolean
            b1 = True
            Dim R, Sh, AD, swapMode As Integer
            Dim dfrcValue As Double
            Dim useWeakRock As Boolean
            Dim oFm As Integer
            ' The locals start at 0 and False, and RecommendedNHmethods leaves the three method
            ' codes untouched for a non-helical install method it does not list, so they are then
            ' compared as 0.
            RecommendedNHmethods(R, AD, Sh, swapMode, useWeakRock, dfrcValue, oFm)
            If R <> wf.BearingCapacityFormulation Then b1 = False
            If Sh <> CInt(wf.IncludeShaftFriction) Then b1 = False
            If AD <> wf.Adhesion.Adhesion_Mode Then b1 = False
            If useWeakRock And wf.Soil_EstimateOCR_FromSPT = False Then b1 = False
            If swapMode >= 0 Then
                If swapMode <> wf.SoilFrictionFromSPT Then b1 = False
            End If
            If dfrcValue > Zero Then
                If Not wf.DfrCurrent = dfrcValue Then b1 = False
            End If
            wf.NorlandAdjustmentMethod = oFm
            Return b1
        End Function
        ''' <summary>
        ''' Writes the recommendation into wf. Formulation, shaft friction method, adhesion mode and
        ''' NorlandAdjustmentMethod are always written; swap mode and DfrCurrent only when one is
        ''' recommended. The weak-rock option is only switched on here, never off.
        ''' </summary>
        Public Sub ApplyRecommendedNHmethods(ByRef wf As PileAnalysisModule3.PileAnalysisSettings)
            Dim R, AD, Sh, swapMode As Integer
            Dim dfrcValue As Double
            Dim useWeakRock As Boolean
            Dim oFm As Integer
            RecommendedNHmethods(R, AD, Sh, swapMode, useWeakRock, dfrcValue, oFm)
            wf.BearingCapacityFormulation = R
            wf.Shaft_Friction_Method = Sh
            wf.Adhesion.Adhesion_Mode = AD
            wf.NorlandAdjustmentMethod = oFm
            If swapMode >= 0 Then wf.SoilFrictionFromSPT = swapMode
            If useWeakRock Then
                wf.Soil_EstimateOCR_FromSPT = True
            End If
            If dfrcValue > Zero Then wf.DfrCurrent = dfrcValue
        End Sub
        ''' <summary>
        ''' Returns the recommended calculation settings through ByRef outputs. The defaults are
        ''' swap mode -1, a DFRC of FIVE_PERCENT_DFRC times 1.3, and CorridorFSMethod.NONE. Helical
        ''' piles always get formulation 0, shaft friction 1 and adhesion 0 with the default DFRC.
        ''' For a non-helical pile with an unlisted install method, and for the weak-rock flag
        ''' outside method 1, outputs keep what the caller passed.
        ''' </summary>
        Public Sub RecommendedNHmethods(ByRef BearingCapacityFormulation As Integer, ByRef AdhesionMode As Integer, ByRef ShaftFrictionMthod As Integer, ByRef bALPHA_BETA_SWAP_NCCPT As Integer, ByRef USE_WEAK_ROCK_ALGORITHM_FROM_NCCPT As Boolean, ByRef DFRC As Double, ByRef outFM As Integer)
            bALPHA_BETA_SWAP_NCCPT = -1
            DFRC = FIVE_PERCENT_DFRC * 1.3
            outFM = CorridorFSMethod.NONE
            If Not IsHelical() Then
                ' Install methods 1, 5 and 6 replace the default DFRC with NORMAL_WEAK_ROCK_DFRC.
                ' Only method 1 also recommends swap mode 3 and the weak-rock algorithm.
                Select Case PileInstallMethod
                    Case 2
                        BearingCapacityFormulation = 5
                        ShaftFrictionMthod = 4
                        AdhesionMode = 11
                    Case 1
                        BearingCapacityFormulation = 4
                        ShaftFrictionMthod = 3
                        AdhesionMode = 4
                        bALPHA_BETA_SWAP_NCCPT = 3
                        USE_WEAK_ROCK_ALGORITHM_FROM_NCCPT = True
                        DFRC = NORMAL_WEAK_ROCK_DFRC
                    Case 5
                        BearingCapacityFormulation = 3
                        ShaftFrictionMthod = 2
                        AdhesionMode = 3
                        DFRC = NORMAL_WEAK_ROCK_DFRC
                    Case 6
                        BearingCapacityFormulation = 3
                        ShaftFrictionMthod = 6
                        AdhesionMode = 3
                        DFRC = NORMAL_WEAK_ROCK_DFRC
                    Case 3
                        BearingCapacityFormulation = 4
                        ShaftFrictionMthod = 3
                        AdhesionMode = 4
                    Case 4
                        BearingCapacityFormulation = 4
                        ShaftFrictionMthod = 3
                        AdhesionMode = 4
                End Select

                Exit Sub
            End If
            BearingCapacityFormulation = 0
            ShaftFrictionMthod = 1
            AdhesionMode = 0
        End Sub

        ''' <summary>
        ''' Stores a mobilized ratio in StressCheckP for each PY result and returns the largest. The
        ''' ratio is the larger of |Paxial / Pcap| and |AxialLoad / Pcap|, and a result with Pcap
        ''' not above Zero gets NEGATIVE_TWELVE_PERCENT_DFRC. Pcap returns the capacity of the
        ''' result that last raised the maximum, so ties keep the earlier one, and Pcap stays Zero
        ''' if no ratio exceeds 0. Example: 50, 40 over 100 gives 0.5; then -90, 30 over 120 gives
        ''' 0.75, so the function returns 0.75 with Pcap 120.
        ''' </summary>
        Public Function PerformSTRcheckMOBILIZED(ByRef sp As PileResultCopier.StressPoint, ByRef Pcap As Double) As Double
            PerformSTRcheckMOBILIZED = 0
            Pcap = Zero
            With sp
                For i As Integer = 0 To .PYpileRES.GetUpperBound(0)
                    If .PYpileRES(i).Pcap > Zero Then
                        Dim axialRatio As Double = Math.Abs(.PYpileRES(i).Paxial / .PYpileRES(i).Pcap)
                        Dim loadRatio As Double = Math.Abs(.PYpileRES(i).AxialLoad / .PYpileRES(i).Pcap)
                        .PYpileRES(i).StressCheckP = Math.Max(axialRatio, loadRatio)
                    Else
                        .PYpileRES(i).StressCheckP = NEGATIVE_TWELVE_PERCENT_DFRC
                    End If
                    If .PYpileRES(i).StressCheckP > PerformSTRcheckMOBILIZED Then
                        Pcap = .PYpileRES(i).Pcap
                    End If
                    PerformSTRcheckMOBILIZED = Math.Max(PerformSTRcheckMOBILIZED, .PYpileRES(i).StressCheckP)
                Next
            End With
        End Function


        ''' <summary>
        ''' Forwards GeneralInfo, ExtraSettings (as the anchor array) and NonHelicalSections of dsn
        ''' to the overload below.
        ''' </summary>
        Public Function GetDiameterBasic(ByRef sn As Integer, ByRef dsn As CountryLookup.ProjectModel) As Double
            Return GetDiameterBasic(sn, dsn.GeneralInfo, dsn.ExtraSettings, dsn.NonHelicalSections)
        End Function
        ''' <summary>
        ''' Picks the shaft diameter by GeneralType. DefaultSectionCode uses the anchor's pipe
        ''' diameter, replaced by the external pipe's outer diameter and then by the concrete
        ''' height, so an external RC wins. DefaultIndex uses the Dp of section sn's entry. Both are
        ''' scaled by GeneralInfo.Span. GeneralTypeBelled returns the stone column diameter
        ''' unscaled, and any other type returns 0.
        ''' </summary>
        Public Function GetDiameterBasic(ByRef sn As Integer, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef anchors() As HelicalAnchor, ByRef NonHelicalSections As List(Of Object)) As Double
            Select Case GeneralType
                Case DefaultSectionCode
                    Dim ddf As Double = anchors(Index).PipeDiameter
                    If anchors(Index).HasExternalPipe Then
                        ddf = anchors(Index).ExternalPipe.OuterDiameter
                    End If
                    If anchors(Index).HasExternalRC Then
                        ddf = anchors(Index).ConcreteSection.Height
                    End If
                    Return ddf * GeneralInfo.Span
                Case DefaultIndex
                    Return NonHelicalSections(Sections(sn).NonHelicalIndex).Dp * GeneralInfo.Span
                Case GeneralTypeBelled
                    Return MOD_3D_Project.Project3D.StoneColumnSections(Sections(sn).NonHelicalIndex).Diameter
            End Select
        End Function


        ''' <summary>
        ''' Bearing counterpart of GetDiameterBasic. The helical value reads
        ''' CountryLookup.HelicalAnchors and is raised to the largest helix diameter: pipe 0.1 with
        ''' helices 0.3 and 0.25 gives 0.3 times Span. With UseBelledCaisson set, a larger
        ''' BelledDiam replaces the scaled Dp. Any other GeneralType returns 0.
        ''' </summary>
        Public Function GetBearingDiameterBasic(ByRef sn As Integer, ByRef oGeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Select Case GeneralType
                Case DefaultSectionCode
                    Dim ddf As Double = CountryLookup.HelicalAnchors(Index).PipeDiameter
                    If CountryLookup.HelicalAnchors(Index).HasExternalPipe Then
                        ddf = CountryLookup.HelicalAnchors(Index).ExternalPipe.OuterDiameter
                    End If
                    If CountryLookup.HelicalAnchors(Index).HasExternalRC Then
                        ddf = CountryLookup.HelicalAnchors(Index).ConcreteSection.Height
                    End If
                    If CountryLookup.HelicalAnchors(Index).Helices IsNot Nothing Then
                        For i As Integer = 0 To CountryLookup.HelicalAnchors(Index).Helices.GetUpperBound(0)
                            ddf = Math.Max(ddf, CountryLookup.HelicalAnchors(Index).Helices(i).HelixDiameter)
                        Next
                    End If

                    Return ddf * oGeneralInfo.Span
                Case DefaultIndex
                    Dim ddf As Double = CountryLookup.NonHelicalSections(Sections(sn).NonHelicalIndex).Dp * oGeneralInfo.Span
                    If UseBelledCaisson Then ddf = Math.Max(ddf, BelledDiam)
                    Return ddf
                Case GeneralTypeBelled
                    Return MOD_3D_Project.Project3D.StoneColumnSections(Sections(sn).NonHelicalIndex).Diameter
            End Select
        End Function

        ''' <summary>
        ''' Helical-type piles use Lfree + Lfix, sectioned types sum the Increment of every section,
        ''' and an unlisted GeneralType returns Zero.
        ''' </summary>
        Public Function GetLength() As Double
            Select Case GeneralType
                Case DefaultSectionCode
                    Return Lfree + Lfix
                Case DefaultIndex
                    Dim L2 As Double = 0
                    For i As Integer = 0 To Sections.Count() - 1
                        L2 = L2 + Sections(i).Increment
                    Next
                    Return L2
                Case GeneralTypeBelled
                    Dim L2 As Double = 0
                    For i As Integer = 0 To Sections.Count() - 1
                        L2 = L2 + Sections(i).Increment
                    Next
                    Return L2
            End Select
            Return Zero
        End Function
        ''' <summary>
        ''' Returns axial stiffness as ep times ElasticModulus times u.Ratio over Ltot times
        ''' u.Scale. ep is a steel-equivalent area, with concrete and rebar converted by their
        ''' modulus ratio to ElasticModulus. A non-positive Ltot returns Zero before any area is
        ''' computed.
        ''' </summary>
        Public Function Kaxial_Shaft(ByRef sn As Integer, ByRef Pcc As HelicalAnchor, ByRef Ltot As Double, ByRef Anchor As PileAnalysisModule3.PileAnalysisSettings, ByRef u As ProjectInfoHelper.ProjectInfo2, ByRef adjforDL As Boolean, _
                                     ByRef ReduceShaftAPEF As Boolean, ByRef DistanceFromPileTop As Double, ByRef sswht As PileResultCopier.PileAnalysis) As Double
            Dim Dpt, Tpt As Double
            Dim ep As Double = Pcc.CrossSectionArea
            If Ltot <= Zero Then
                Kaxial_Shaft = Zero
                Exit Function
            End If
            ' Within Lexternal of the pile top, an external pipe adds its own area plus the
            ' concrete inside it, converted by ConcreteModulus / ElasticModulus.
            If Pcc.HasExternalPipe AndAlso DistanceFromPileTop <= Lexternal Then
                ep = Pcc.ExternalPipe.Area + Pcc.CrossSectionArea
                Dim ss9 As Double = Math.PI * (((Pcc.ExternalPipe.OuterDiameter - Pcc.ExternalPipe.WallThickness) ^ 2))
                ss9 = (ss9 - Pcc.CrossSectionArea)
                ss9 = ss9 * (Pcc.ConcreteModulus / Pcc.ElasticModulus)
                ep += ss9
                ' ReduceShaftAPEF scales ep by Settlement_Aeffect / Pile_Aeffect_ZFR, but never by
                ' less than Aeffect_Minim_FactorOfSafety.
                If ReduceShaftAPEF Then ep = ep * Math.Max(Anchor.Settlement_Aeffect / Pile_Aeffect_ZFR, Aeffect_Minim_FactorOfSafety)
            Else
                If Pcc.HasExternalRC Then
                    If DistanceFromPileTop <= Lexternal Then
                        Dim rcap As Double = Pcc.ConcreteSection.Area - Pcc.CrossSectionArea
                        ' Within LrcONLY of the top, when LrcONLY is positive, the core steel is
                        ' dropped and the full concrete area counts instead of the net area.
                        If DistanceFromPileTop < LrcONLY And LrcONLY > Zero Then
                            ep = Zero
                            rcap = Pcc.ConcreteSection.Area
                        End If
                        Dim ds As Double = Pcc.ConcreteSection.ReturnTotalLongBarArea()
                        ' Concrete and rebar are summed as area times their own E, then divided by
                        ' ElasticModulus to give an equivalent steel area.
                        Dim df As Double = rcap * CountryLookup.Concrete(Pcc.ConcreteSection.ConcMatIndex).E + ds * CountryLookup.RebarSteel(Pcc.ConcreteSection.RebarMatIndex).E
                        df = df / Pcc.ElasticModulus
                        ep = ep + df
                        If ReduceShaftAPEF Then ep = ep * Math.Max(Anchor.Settlement_Aeffect / Pile_Aeffect_ZFR, Aeffect_Minim_FactorOfSafety)
                    End If
                End If
                If Pcc.SectionType = 0 Then
                    Dpt = Pcc.PipeDiameter
                    Tpt = Pcc.PipeThickness
                    ' With design-life checks on, type 0 loses sswht.aq(sn) from the wall and
                    ' twice that from the diameter. The area is scaled by PipeA of the reduced
                    ' over the original dimensions, and a wall reduced to zero or below gives ep =
                    ' Zero.
                    If Anchor.ExamineDesignLife And adjforDL Then
                        Dpt = Dpt - sswht.aq(sn) * 2
                        Tpt = Tpt - sswht.aq(sn)
                        If Tpt <= Zero Then
                            ep = Zero
                        Else
                            Dim dr As Double = PipeA(Dpt, Tpt, 6)
                            Dim Origdr As Double = PipeA(Pcc.PipeDiameter, Pcc.PipeThickness, 6)
                            ep = Pcc.CrossSectionArea * dr / Origdr
                        End If
                    End If
                    If ReduceShaftAPEF Then ep = ep * Math.Max(Anchor.Settlement_Aeffect / Pile_Aeffect_ZFR, Aeffect_Minim_FactorOfSafety)
                    ' The grout term is added after the ReduceShaftAPEF step, so that step does
                    ' not scale it.
                    If ShaftIsGrouted Then
                        Dim dg As Double = (Math.PI * ((Pcc.PipeDiameter - Pcc.PipeThickness) ^ 2))
                        dg = (dg * (Pcc.ConcreteModulus / Pcc.ElasticModulus))
                        ep = ep + dg
                    End If
                ElseIf Pcc.SectionType = 1 Then

                    ' Type 1 scales the area by the squared ratio of reduced to original diameter.
                    ' Diameter 0.1 with sswht.aq(sn) 0.005 gives 0.09 and a factor of 0.0081 /
                    ' 0.01 = 0.81.
                    If Anchor.ExamineDesignLife And adjforDL Then
                        Dpt = Pcc.PipeDiameter - (sswht.aq(sn) * 2)
                        Dpt = Math.Max(Dpt, Zero)
                        Dim dFac As Double = Math.Pow(Dpt, 2)
                        Dim dFac2 As Double = Math.Pow(Pcc.PipeDiameter, 2)
                        ep = Pcc.CrossSectionArea * dFac / dFac2
                    End If
                    If ReduceShaftAPEF Then ep = ep * Math.Max(Anchor.Settlement_Aeffect / Pile_Aeffect_ZFR, Aeffect_Minim_FactorOfSafety)
                ElseIf Pcc.SectionType = 2 Then
                    ' Type 2 scales the area by a ratio of squared-difference terms, clipped at
                    ' Zero so a fully consumed section adds no area.
                    If Anchor.ExamineDesignLife And adjforDL Then
                        Dpt = Pcc.PipeDiameter - sswht.aq(sn)
                        Dpt = Math.Max(Dpt, Zero)
                        Dim dFac As Double = Math.Pow(Dpt, 2) - Math.Pow((Pcc.PipeDiameter - Pcc.PipeThickness + sswht.aq(sn)), 2)
                        Dim dFac2 As Double = Math.Pow(Pcc.PipeDiameter, 2) - Math.Pow((Pcc.PipeDiameter - Pcc.PipeThickness), 2)
                        ep = Pcc.CrossSectionArea * Math.Max(dFac / dFac2, Zero)
                    End If
                    If ReduceShaftAPEF Then ep = ep * Math.Max(Anchor.Settlement_Aeffect / Pile_Aeffect_ZFR, Aeffect_Minim_FactorOfSafety)
                End If
            End If
            ' Example: ep 0.002, ElasticModulus 200000000, u.Ratio 1, Ltot 10 and u.Scale 1 give
            ' 40000.
            Kaxial_Shaft = (((ep * Pcc.ElasticModulus) * u.Ratio) / (Ltot * u.Scale))
        End Function
        ''' <summary>
        ''' Non-helical counterpart: uses the section's GetAp(False) area times its own E, with the
        ''' same unit factors, and returns Zero for a non-positive Ltot.
        ''' </summary>
        Public Function Kaxial_ShaftNH(ByRef sn As Integer, ByRef Ltot As Double, ByVal pileIndolder As Integer, ByRef Anchor As PileAnalysisModule3.PileAnalysisSettings, ByRef u As ProjectInfoHelper.ProjectInfo2, ByRef adjforDL As Boolean, ByRef ReduceShaftAPEF As Boolean, ByRef DistanceFromPileTop As Double) As Double
            Kaxial_ShaftNH = CountryLookup.NonHelicalSections(pileIndolder).GetAp(False)
            If Ltot <= Zero Then
                Kaxial_ShaftNH = Zero
            Else
                Kaxial_ShaftNH = ((Kaxial_ShaftNH * CountryLookup.NonHelicalSections(pileIndolder).E) * u.Ratio) / (Ltot * u.Scale)
            End If
        End Function
        Public Function calculateCost() As Double
            If Not IsHelical() Then
                calculateCostNH()

            End If

        End Function
        Public Function calculateCostNH() As Double
            Dim d2 As Double
            For i As Integer = 0 To Sections.Count - 1
            Next
            Return d2
        End Function

        Public Function CalculatesinglepileCostGradient() As Double(,)
        End Function

    End Class


End Module
