' Fills one stress point's soil parameters and design shear from the field records a design
' section points to, assigns p-y section types along the pile, and returns the factored pile
' self-weight. The main routine applies the SPT, DCP and CPT records in that order, then sets
' general soil effects, shaft geometry and baseline design shear; after that, method-specific
' routines may adjust the shear, and a non-redundant-pile adjustment always runs last. Section
' types are written in successive passes, so later passes win where their depth ranges overlap.
' The pile-weight wrapper builds a temporary soil code set for the stage and hands it to the base
' routine.
Imports System.Math
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_Helical
Imports HelixPile.MOD_HelicalPileAnalysisSettings
Imports HelixPile.MOD_HelicalPileResults
Imports HelixPile.MOD_ImportCPT
Imports HelixPile.MOD_XmlResults

Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Works on stress point MyN of STRP in place. Each record-based step runs only when the
        ''' section's index for that record type is zero or more and falls inside the project's
        ''' record list.
        ''' </summary>
        Public Sub CalculateStressPointDesignShearNH _
        (ByRef P3 As CountryLookup.ProjectModel, ByVal MyN As Integer, ByVal MyB As BoringHelpers.Boring, ByVal nF As Integer,
         ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
         ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseSoilBonds As Boolean,
         ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean,
         ByRef tempECHO As String, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef MyXL As FormulaFormatting.FractionBuilder,
         ByRef HP As Helical_Pile, ByRef HA As Helical_Analysis_Settings, ByRef HRES As HelicalPileResults,
         ByVal OptionLimitSVEtoTopOfPile As Boolean, ByRef IsPlugged As Boolean,
         Optional ByRef IsInnerSkinFriction As Boolean = False)

            ' Both stay -1 unless a record was actually applied. SetStressPointSHeffect receives
            ' them, so -1 tells it that no SPT or DCP record was used.
            Dim mySptIndex As Integer = -1
            Dim myDCPindex As Integer = -1

            If P3.SptRecords IsNot Nothing Then
                If DS.SPTindex >= 0 Then
                    If DS.SPTindex <= P3.SptRecords.Count - 1 Then
                        mySptIndex = Min(DS.SPTindex, P3.SptRecords.Count - 1)
                        AdjustStressPointsFromSPTrecord(
                            MyN, DS, P3.SptRecords(DS.SPTindex), tempUserCode, STRP,
                            HA.SoilFrictionFromSPT, HA, HP, HRES)
                    End If

                    ' Lateral parameters come from the same SPT record, but only when the settings
                    ' ask for properties estimated from SPT or CPT.
                    If DS.SPTindex <= P3.SptRecords.Count - 1 Then
                        If HA.LateralAssume.EstimatePropertiesFromSPTOrCPT Then
                            AdjustStressPointsLateralAnalysisParameters(
                                MyN, DS, P3.SptRecords(DS.SPTindex), STRP, HA)
                        End If
                    End If
                End If
            End If

            If DS.DCP_Index >= 0 Then
                If P3.DCP_Records IsNot Nothing Then
                    If DS.DCP_Index <= P3.DCP_Records.Count - 1 Then
                        ' Runs after the SPT step. If both steps write the same stress point
                        ' field, the DCP value remains.
                        AdjustStressPointsFromDCPrecord(
                            MyN, DS, P3.DCP_Records(DS.DCP_Index), tempUserCode, STRP,
                            HA.SoilFrictionFromSPT, HA, HP, HRES)
                        myDCPindex = DS.DCP_Index
                        If HA.LateralAssume.EstimatePropertiesFromSPTOrCPT Then
                            AdjustStressPointsLateralAnalysisParametersDCP(
                                MyN, DS, P3.DCP_Records(DS.DCP_Index), STRP, HA)
                        End If
                    End If
                End If
            End If

            If DS.CPTindex >= 0 Then
                If P3.CptRecords IsNot Nothing Then
                    If DS.CPTindex <= P3.CptRecords.Count - 1 Then
                        ' Unlike the SPT and DCP calls, this one passes HP before HA and also
                        ' receives the whole project.
                        AdjustStressPointsFromCPTlog(
                            MyN, DS, P3.CptRecords(DS.CPTindex), tempUserCode, STRP,
                            HA.SoilFrictionFromSPT, HP, HA, P3)
                    End If
                End If
            End If

            ' Runs after all record adjustments so it sees their results. It also receives the
            ' indexes of the records that were applied.
            SetStressPointSHeffect _
                (MyN, MyB, MySoils, tempUserCode, DS, UseSoilBonds,
                 UseCustomLineMode, UseSlopeCodeB, tempECHO, STRP,
                 HP.IsHelical(), mySptIndex, HP, HA, myDCPindex)

            ' Only general types 0 and 2 set shaft diameters and X/Y widths here. Any other type
            ' leaves those values as they were.
            Select Case HP.GeneralType
                Case 0
                    Set_Dshaft_AtStressPointsNH(STRP, HP)
                    Set_XYwidthsStressPointsNH(STRP, HP, DS.ProjectInfo)
                Case 2
                    Set_Dshaft_AtStressPointsStoneColumns(STRP, HP)
                    Set_XYwidthsStressPointsStoneColumns(STRP, HP, DS.ProjectInfo)
            End Select

            ' Sets the baseline design shear for the pile's anchor, looked up by HP.Index. The
            ' blocks below may override it.
            SetStressPointDesignShearNH _
            (MyN, STRP, UseSoilBonds, DS, HA, tempECHO,
             ModMain.HelicalAnchors(HP.Index), MyXL, HP)

            ' This block does no range check on SptRecords. Any exception, such as an out-of-range
            ' index or a Nothing list, is caught and ignored, and the baseline shear is kept.
            If DS.SPTindex >= 0 Then
                Try
                    If HA.UseTexasDOTcone AndAlso P3.SptRecords(DS.SPTindex).IsTexasCone Then
                        ' TXdotMethod values 0, 1 and 2 pick one of three Texas cone shear
                        ' variants. Any other value changes nothing.
                        Select Case HA.TXdotMethod
                            Case 0
                                SetStressPointDesignShearTexasCone(MyN, STRP, DS, HA, tempECHO,
                                                                   ModMain.HelicalAnchors(HP.Index), MyXL, HP,
                                                                   P3.SptRecords(DS.SPTindex))
                            Case 1
                                SetStressPointDesignShearTexasConeSalman(MyN, STRP, DS,
                                                                         HA, tempECHO,
                                                                         ModMain.HelicalAnchors(HP.Index), MyXL, HP,
                                                                         P3.SptRecords(DS.SPTindex))
                            Case 2
                                SetStressPointDesignShearTexasConeSalman2024(MyN, STRP, DS,
                                                                         HA, tempECHO,
                                                                         ModMain.HelicalAnchors(HP.Index), MyXL, HP,
                                                                         P3.SptRecords(DS.SPTindex))
                        End Select
                    End If
                Catch ex As Exception
                End Try
            End If

            If DS.DCP_Index >= 0 Then
                Try
                    ' Only DCP method 1 has a shear routine. Exceptions are swallowed here just as
                    ' in the Texas cone block.
                    If HA.DCP_Method > 0 Then
                        Select Case HA.DCP_Method
                            Case 1
                                SetStressPointDesignShearTRM_DIP(MyN, STRP, DS, HA, tempECHO,
                                                             ModMain.HelicalAnchors(HP.Index), MyXL, HP,
                                                             P3.DCP_Records(DS.DCP_Index))
                        End Select
                    End If
                Catch ex As Exception
                End Try

            End If

            If DS.CPTindex >= 0 Then
                ' Bounds are checked explicitly here, so no Try block is used. A CPT_fsSideMethod
                ' of 0 skips the CPT side-friction override.
                If P3.CptRecords IsNot Nothing AndAlso DS.CPTindex <= P3.CptRecords.Count - 1 Then
                    If HA.CPT_fsSideMethod > 0 Then
                        AdjustStressPointDesignShearFromCPTlog(HA.CPT_fsSideMethod, MyN, DS, P3.CptRecords(DS.CPTindex),
                                                               tempUserCode, STRP, HA.CPT_fs_PercentToUpper, HP, HA,
                                                               IsPlugged, IsInnerSkinFriction, False)

                    End If

                End If
            End If

            ' Placed last so it works on the final design shear, whichever method produced it.
            AdjustDesignShearForNonRedundantPiles(MyN, STRP, HP, tempUserCode, MyXL)

        End Sub

        ''' <summary>
        ''' Writes a SECTION_TYPE code to every p-y result of STRP. Later passes override earlier
        ''' ones within their depth ranges.
        ''' </summary>
        Sub PassSectionTypeToStressPoints(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef MyN As Integer, ByRef HA As Helical_Anchor,
                                          ByRef HP As Helical_Pile)

            Dim tL As Double

            Dim i As Integer
            ' If the p-y array is empty, the upper bound is -1 and every loop below is skipped.
            Dim xUpper As Integer = STRP.PYpileRES.GetUpperBound(0)

            Dim sType As Integer = 0
            ' A grouted shaft with section type 0 or 2 gets code 1, or code 2 when the grout
            ' diameter exceeds Dp. For example, Dp 0.1 with grout 0.2 gives 2. Any other case
            ' gives 0.
            If (HA.SectionType = 0 Or HA.SectionType = 2) AndAlso HP.ShaftIsGrouted Then
                sType = 1
                If HP.ShaftGroutDiameter > HA.Dp Then sType = 2
            End If
            For i = 0 To xUpper
                STRP.PYpileRES(i).SECTION_TYPE = sType
            Next


            ' Points deeper than the grouted length revert to 0. For example, Lfree 2, Lfix 8 and
            ' offset 1 give tL 9, so a point at 9.5 becomes 0 while a point at 9 keeps its code.
            If HP.ShaftGroutLimitLength And HP.ShaftIsGrouted Then
                tL = HP.Lfree + HP.Lfix - HP.ShaftGrout_Offset
                For i = 0 To xUpper
                    ' Distance of point i as measured by StressPointDistanceFromNodes from index
                    ' 0.
                    Dim myDist As Double = StressPointDistanceFromNodes(0, i, STRP)
                    If myDist > tL Then
                        STRP.PYpileRES(i).SECTION_TYPE = 0
                    End If
                Next
            End If

            ' Runs after the grout-limit pass, so points within Lexternal take code 3, or 4 if
            ' grouted, whatever was set before.
            If HA.HasExternalPipe Then
                tL = HP.Lexternal
                sType = 3
                If HP.ShaftIsGrouted Then sType = 4
                For i = 0 To xUpper
                    Dim myDist As Double = StressPointDistanceFromNodes(0, i, STRP)
                    If myDist <= tL Then
                        STRP.PYpileRES(i).SECTION_TYPE = sType
                    End If
                Next
            End If

            ' Points within Lexternal get code 5, then points within LrcONLY get code 6. Because
            ' the second test comes after the first, 6 wins where both hold.
            If HA.HasExternalRC Then
                Dim rcoptliqud As Integer = 5
                sType = 6
                Dim tLW As Double = HP.Lexternal
                Dim tlrc As Double = HP.LrcONLY
                ' A zero RC length becomes -1, so that a point at distance 0 is not given code 6.
                If tlrc = 0 Then tlrc = -1

                For i = 0 To xUpper
                    Dim myDist As Double = StressPointDistanceFromNodes(0, i, STRP)
                    If myDist <= tLW Then
                        STRP.PYpileRES(i).SECTION_TYPE = rcoptliqud
                    End If

                    If myDist <= tlrc Then
                        STRP.PYpileRES(i).SECTION_TYPE = sType
                    End If

                Next
            End If


        End Sub

        ''' <summary>
        ''' Resets case 0 of a fresh soil code set, fills it from the section's user code for stage
        ''' MyN, and delegates to the base routine.
        ''' </summary>
        Public Function Return_DesignPileWeight(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef LOADTYPE As Integer,
                                                ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef FS_SHAFT As Double,
                                                ByRef HP As Helical_Pile) As Double
            Dim tempUserCode As New SoilCodeDefaults.SoilCodeSet
            tempUserCode.ResetCases(0)
            Dim myUserSoilCode As Integer = DS.Return_UserCodeIndex()
            DS.Return_TempUserCode(MyN, myUserSoilCode, tempUserCode)

            Return Return_DesignPileWeightBase(MyN, DS, LOADTYPE, MyXL, FS_SHAFT, tempUserCode, HP)

        End Function

        Public Function Return_DesignPileWeightBase(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef LOADTYPE As Integer,
                                                    ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef FS_SHAFT As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                    ByRef HP As Helical_Pile) As Double
            Dim z As Double
            Dim zF_tension As Double
            Dim zF_compression As Double

            z = HP.PileWeight
            zF_tension = FS_SHAFT
            zF_compression = FS_SHAFT
            ' The factors default to FS_SHAFT. When the stage uses a soil code or multiple codes,
            ' they come from case 0 (F_LP and F_LPfavor). If IsActive6 is set, the dead-load
            ' maximum and minimum replace them.
            If DS.Stages(MyN).SoilCode_Use Or DS.Stages(MyN).UseMultipleCodes Then
                zF_tension = tempUserCode.Cases(0).F_LP
                zF_compression = tempUserCode.Cases(0).F_LPfavor
                If tempUserCode.IsActive6 Then
                    zF_tension = tempUserCode.Cases(0).FS_DeadLoad.ValMax
                    zF_compression = tempUserCode.Cases(0).FS_DeadLoad.ValMin
                End If
            End If

            ' Logs the unfactored weight before it is multiplied.
            MyXL.Add_SimpleEqual("PILE", "WEIGHT", Round(HP.PileWeight, DS.ProjectInfo.RoundF), DS.ProjectInfo.UnitF)

            ' A LOADTYPE of zero or more multiplies by zF_tension, and a negative one by
            ' zF_compression. For example, a weight of 10 with a factor of 1.2 returns 12.
            If LOADTYPE >= 0 Then
                z *= zF_tension
                MyXL.Add_TwoParameterMultiply _
                ("F", "PILE.WEIGHT.DES.COMP", "PILE", "WEIGHT", "FS", "DL.COMP",
                 Round(z, DS.ProjectInfo.RoundF), DS.ProjectInfo.UnitF)
            Else
                z *= zF_compression
                MyXL.Add_TwoParameterMultiply _
                ("F", "PILE.WEIGHT.DES.TENS", "PILE", "WEIGHT", "FS", "DL.TENSION",
                 Round(z, DS.ProjectInfo.RoundF), DS.ProjectInfo.UnitF)
            End If

            ' Returns the factored local copy. HP.PileWeight itself is not changed.
            Return z
        End Function

    End Class


End Module
