Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        '----------------------------------------------------------------------
        'SOIL STUFF
        '----------------------------------------------------------------------

        Public Function SetTipPlate_StrengthsStoneC(ByRef project As CountryLookup.ProjectModel, ByVal s As Integer, ByRef stageInfo As StageListHelpers.StageSettings, ByRef tiebackData As Calculations.Tieback, ByRef HELcriticalPile As MOD_Helical.Helical_Pile, ByRef boringData As BoringHelpers.Boring, ByRef analysisOpts As FlowBoundaryHelpers.AnalysisOptions, ByVal stepIndex As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef cd As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef qTip As Double, ByRef shaftValue As Double, ByRef theta As Double, ByRef checkLayers As Boolean, ByRef checkTension As Boolean, ByRef ff As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef cc As MOD_HelicalPileResults.HelicalPileResults, Optional ByVal NcFactor As Double = 1) As Double
            ' TanPhi, alph and tip are scratch values for the pile geometry. Of these, only alph
            ' and the final value of tip feed the tip coordinates below.
            Dim TanPhi As Double
            Dim alph As Double
            Dim tip As Double

            TanPhi = Math.Exp(BinaryResources.GetDouble(10) * Math.Tan(tip))
            ' Copies the shaft-friction switch from the analysis settings onto the pile record, so
            ' later steps that read HELcriticalPile follow the same choice as ff.
            HELcriticalPile.IncludeShaftFriction = ff.IncludeShaftFriction
            ' q1 starts as the caller's qTip and is the divisor that turns CAPGEOULT into CAPGEO.
            ' It is replaced only when tip resistance is included and cd.IsActive6 is set. The
            ' local copy is changed, so the caller's qTip is never rewritten here.
            Dim q1 As Double = qTip

            Dim x As Double
            Dim y As Double
            Dim z As Double

            ' theta is a ByRef output. It is seeded here and overwritten at the end with the final
            ' CAPGEO, so the caller gets the same value through theta and through the return
            ' value.
            theta = BinaryResources.GetDouble(8)
            tip = Math.Tan(HELcriticalPile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

            ' This assignment sets the inclination that the coordinate formulas below actually
            ' use: the pile's Angle scaled by the same resource ratio that converts AnglePlan on
            ' the next line.
            tip = HELcriticalPile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            alph = HELcriticalPile.AnglePlan * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            ' The tip lies one full length (Lfix + Lfree) back from the pile head along the pile
            ' axis. The horizontal reach L·cos(tip) is split into x by cos(alph) and y by
            ' sin(alph), and the vertical drop is L·sin(tip). Example: a head at Z = 10 with L =
            ' 10 and an inclination whose sine is 1 gives z = 0, and both horizontal offsets
            ' vanish because the cosine is 0.
            x = HELcriticalPile.X - (HELcriticalPile.Lfix + HELcriticalPile.Lfree) * Math.Cos(tip) * Math.Cos(alph)
            z = HELcriticalPile.Z - (HELcriticalPile.Lfix + HELcriticalPile.Lfree) * Math.Sin(tip)
            y = HELcriticalPile.Y - (HELcriticalPile.Lfix + HELcriticalPile.Lfree) * Math.Cos(tip) * Math.Sin(alph)

            '=========================STONE COLUMN CALCULATION=================

            cc.MyTipPlate.X = x
            ' The coordinates go onto the results plate first. Below, they are copied to the
            ' pile's own plate, so both describe the same tip position.
            cc.MyTipPlate.Z = z
            cc.MyTipPlate.Y = y

            ' The diameter is taken from the stone column section named by NonHelicalIndex of the
            ' Li element found by counting back from Li.Count by a resource offset. Li must hold
            ' that element and the index must exist in StoneColumnSections, or the lookup throws.
            cc.MyTipPlate.D = CountryLookup.Project3D.StoneColumnSections(HELcriticalPile.Li(HELcriticalPile.Li.Count - BinaryResources.GetInt(0)).NonHelicalIndex).Diameter
            ' Ah is computed from the section diameter before D is multiplied by
            ' designSection.ProjectInfo.z on the next line. Moving that scaling above this line
            ' would change the area that every capacity below is multiplied by.
            cc.MyTipPlate.Ah = BinaryResources.GetDouble(10) * Math.Pow(cc.MyTipPlate.D, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15)
            cc.MyTipPlate.D *= designSection.ProjectInfo.z

            ' The pile's tip plate is created on first use. It then receives D, Ah and X/Z/Y from
            ' the results plate, so later code that reads HELcriticalPile.MyTipPlate sees the
            ' scaled diameter and the same position.
            If HELcriticalPile.MyTipPlate Is Nothing Then HELcriticalPile.MyTipPlate = New MOD_Helical.HelicPlatePositioned
            HELcriticalPile.MyTipPlate.D = cc.MyTipPlate.D
            HELcriticalPile.MyTipPlate.Ah = cc.MyTipPlate.Ah
            HELcriticalPile.MyTipPlate.X = cc.MyTipPlate.X
            HELcriticalPile.MyTipPlate.Z = cc.MyTipPlate.Z
            HELcriticalPile.MyTipPlate.Y = cc.MyTipPlate.Y
            cc.MyTipPlate.Pitch = BinaryResources.GetDouble(8)
            ' PileInstallMethod is set here because Return_SoilCodePileType reads it further down
            ' to pick the reinforcement index; this line must stay ahead of that call.
            HELcriticalPile.PileInstallMethod = BinaryResources.GetInt(0)
            ' With tip resistance switched off, CAPGEO and CAPGEOULT for stage s are both set to a
            ' resource value, and the dispatcher and the code-set factor are skipped entirely.
            If ff.IncludeTipResistance = True Then

                ' The ultimate tip value for stage s comes from the dispatcher, which also writes
                ' the plate's report for stage s and stores the soil layer in MySL(s). The pile
                ' object is passed both as criticalPile and as tipPile, and a resource index is
                ' passed as the iWant selector, which decides which capacity arrays the bearing
                ' routine fills.
                cc.MyTipPlate.CAPGEOULT(s) = CalculatePlateCapGEO_ULT(cc.MyTipPlate, s, stageInfo, analysisOpts, boringData, soilLayers, cd, designSection, checkLayers, HELcriticalPile, Nothing, cc.MyTipPlate.MyXML(s), TextDecoder.Decode("", 60048), ff, HELcriticalPile, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0), project)
                ' When the code set is active, q1 becomes a resource value divided by that code
                ' set's tip-resistance entry. The entry is chosen by the reinforcement index from
                ' Return_SoilCodePileType and the soil type of MySL(s). This needs MySL(s) to have
                ' been filled by the dispatcher call just above, and the entry must be nonzero to
                ' give a finite q1.
                If cd.IsActive6 = True Then
                    Dim NrIndex As Integer = designSection.Return_SoilCodePileType(s, designSection, HELcriticalPile.PileInstallMethod)
                    q1 = BinaryResources.GetDouble(9) / cd.Reinforcements(NrIndex).Return_TipResist(cc.MyTipPlate.MySL(s).SoilType, NrIndex)
                    cc.MyTipPlate.MyXML(s).Add_SimpleEqual(TextDecoder.Decode("", 58940) & GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 60942), Math.Round(q1, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62393) & cc.MyTipPlate.MySL(s).Name)
                End If

                ' CAPGEO is the ultimate value divided by q1. For example, CAPGEOULT 300 with q1 =
                ' 2 gives 150. The report line then shows the quotient, the ultimate value and q1,
                ' each rounded.
                cc.MyTipPlate.CAPGEO(s) = cc.MyTipPlate.CAPGEOULT(s) / q1
                cc.MyTipPlate.MyXML(s).Add_TwoParameterFractionExtended(TextDecoder.Decode("", 63363), TextDecoder.Decode("", 63093), TextDecoder.Decode("", 62977), TextDecoder.Decode("", 57635), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 63209), "", Math.Round(cc.MyTipPlate.CAPGEO(s), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.GeneralInfo().b, Math.Round(cc.MyTipPlate.CAPGEOULT(s), CountryLookup.Project3D.GeneralInfo.RoundingDigits), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(q1, BinaryResources.GetInt(2)))
            Else
                cc.MyTipPlate.CAPGEO(s) = BinaryResources.GetDouble(8)
                cc.MyTipPlate.CAPGEOULT(s) = BinaryResources.GetDouble(8)
            End If
            ' The disturbance reduction needs both the settings switch and a loaded PileHandler.
            ' The compression and tension coefficients are looked up with the same argument, and
            ' the block runs when either one differs from the resource reference value.
            If ff.ConsiderDisturbanceEffects = True Then

                If CodeTables.PileHandler IsNot Nothing Then

                    Dim Pcoeff As Double = BinaryResources.GetDouble(9)
                    Dim Pcoeff_T As Double = BinaryResources.GetDouble(9)
                    Pcoeff = CodeTables.PileHandler.Return_Installation_Distrurbance(BinaryResources.GetInt(1))
                    Pcoeff_T = CodeTables.PileHandler.Return_Installation_Distrurbance_Tension(BinaryResources.GetInt(1))
                    If Pcoeff <> BinaryResources.GetDouble(9) Or Pcoeff_T <> BinaryResources.GetDouble(9) Then
                        cc.MyTipPlate.MyXML(s).Add_SimpleText(TextDecoder.Decode("", 62899))

                        cc.MyTipPlate.MyXML(s).Add_SimpleEqual(TextDecoder.Decode("", 63721), TextDecoder.Decode("", 60469), Math.Round(Pcoeff, BinaryResources.GetInt(2)), TextDecoder.Decode("", 62127))

                        cc.MyTipPlate.MyXML(s).Add_SimpleEqual(TextDecoder.Decode("", 63721), TextDecoder.Decode("", 63283), Math.Round(Pcoeff, BinaryResources.GetInt(2)), TextDecoder.Decode("", 60424))

                        ' The old compression value is kept only so the report can show the before
                        ' and after. Compression is scaled by Pcoeff and tension by Pcoeff_T, so
                        ' 400 with Pcoeff 0.8 becomes 320. CAPGEOULT_TENS(s) must already hold a
                        ' value for stage s.
                        Dim compressionOld As Double = cc.MyTipPlate.CAPGEOULT(s)
                        Dim tensionOld As Double = cc.MyTipPlate.CAPGEOULT_TENS(s)
                        cc.MyTipPlate.CAPGEOULT(s) *= Pcoeff
                        cc.MyTipPlate.CAPGEOULT_TENS(s) *= Pcoeff_T
                        cc.MyTipPlate.MyXML(s).Add_TwoParameterMultiply(TextDecoder.Decode("", 63363), TextDecoder.Decode("", 57635), Math.Round(compressionOld, CountryLookup.Project3D.GeneralInfo.RoundingDigits), "", TextDecoder.Decode("", 63721), TextDecoder.Decode("", 60469), Math.Round(cc.MyTipPlate.CAPGEOULT(s), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b)
                    End If

                End If

            End If

            ' NcFactor is 1 when the caller omits it. Whenever it differs from the resource
            ' reference value, it scales both the compression and the tension ultimate values. The
            ' report shows the product before the arrays are updated.
            If NcFactor <> BinaryResources.GetDouble(9) Then
                cc.MyTipPlate.MyXML(s).Add_SimpleEqual(TextDecoder.Decode("", 58339) & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60942), Math.Round(NcFactor, BinaryResources.GetInt(2)), TextDecoder.Decode("", 61224))
                cc.MyTipPlate.MyXML(s).Add_TwoParameterMultiply(TextDecoder.Decode("", 63363), TextDecoder.Decode("", 60505), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60942), TextDecoder.Decode("", 63363), TextDecoder.Decode("", 60505), Math.Round(cc.MyTipPlate.CAPGEOULT(s) * NcFactor, CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b)
                cc.MyTipPlate.CAPGEOULT(s) *= NcFactor
                cc.MyTipPlate.CAPGEOULT_TENS(s) *= NcFactor
            End If

            ' CAPGEO is recomputed after the disturbance and NcFactor scaling, so it follows the
            ' final CAPGEOULT with the same q1. Continuing the example, 320 / 2 = 160. With tip
            ' resistance off, CAPGEO keeps the value set in the Else branch above.
            If ff.IncludeTipResistance = True Then cc.MyTipPlate.CAPGEO(s) = cc.MyTipPlate.CAPGEOULT(s) / q1
            theta = cc.MyTipPlate.CAPGEO(s)

            Return theta
        End Function


        ''' <summary>
        ''' Chooses the ultimate plate capacity routine from pileSettings.BearingCapEquation, after
        ''' writing a heading with the plate's Z, X and the stage name into the report. The function
        ''' name doubles as the result variable, so when no branch assigns it the method returns 0.
        ''' The optional uplift limit runs last.
        ''' </summary>
        Public Function CalculatePlateCapGEO_ULT(ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef s As Integer, ByRef stageInfo As StageListHelpers.StageSettings, ByRef analysisOpts As FlowBoundaryHelpers.AnalysisOptions, ByRef boringData As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef checkLayers As Boolean, ByRef criticalPile As MOD_Helical.Helical_Pile, ByRef tipValue As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef noteText As String, ByRef pileSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef tipPile As MOD_Helical.Helical_Pile, ByRef useEquations As Boolean, ByVal ClayLayerIndex As Integer, ByRef project As CountryLookup.ProjectModel) As Double

            Dim MyXML As FormulaFormatting.FractionBuilder = report
            ' The heading is built in a fixed-size array filled at resource indices and then
            ' concatenated. Any slot left unassigned is Nothing, which String.Concat treats as an
            ' empty string.
            Dim STR As String() = New String(BinaryResources.GetInt(19) - 1) {}
            STR(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59313)
            STR(BinaryResources.GetInt(0)) = Math.Round(plateResults.Z, BinaryResources.GetInt(2))
            STR(BinaryResources.GetInt(3)) = CountryLookup.GeneralInfo().pan
            STR(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61199)
            STR(BinaryResources.GetInt(15)) = Math.Round(plateResults.X, BinaryResources.GetInt(2))
            STR(BinaryResources.GetInt(16)) = CountryLookup.GeneralInfo().pan
            STR(BinaryResources.GetInt(17)) = TextDecoder.Decode("", 62730)
            STR(BinaryResources.GetInt(18)) = stageInfo.Name
            MyXML.Add_SimpleText(String.Concat(STR))

            If (If(pileSettings.BearingCapEquation = BinaryResources.GetInt(3), 1, 0) = BinaryResources.GetInt(1)) And (If(pileSettings.BearingCapEquation = BinaryResources.GetInt(18), 1, 0) = BinaryResources.GetInt(1)) Then
                MyXML.Add_SimpleText(TextDecoder.Decode("", 60911))
                CalculatePlateCapGEO_ULT = CalculatePlateCapGEO_ULT_BearingEquations(plateResults, s, stageInfo, analysisOpts, boringData, soilLayers, codeSet, designSection, checkLayers, criticalPile, tipValue, report, pileSettings, useEquations, ClayLayerIndex, project)

            ElseIf pileSettings.BearingCapEquation = BinaryResources.GetInt(3) Then
                ' The SPT route receives the record selected by designSection.SPTindex, so that
                ' index must be valid for project.SptRecords or the indexer throws before the
                ' method runs.
                MyXML.Add_SimpleText(TextDecoder.Decode("", 63531))
                CalculatePlateCapGEO_ULT = CalculatePlateCapGEO_ULT_SPT(plateResults, s, stageInfo, analysisOpts, boringData, soilLayers, codeSet, designSection, checkLayers, criticalPile, project.SptRecords(designSection.SPTindex), SptAnalysis.Analysis, tipValue, report, noteText, pileSettings, project)

            ElseIf pileSettings.BearingCapEquation = BinaryResources.GetInt(18) Then
                MyXML.Add_SimpleText(TextDecoder.Decode("", 63633))
                ' The cone-test route uses the same SPT record lookup as the branch above, with
                ' the same requirement on SPTindex.
                CalculatePlateCapGEO_ULT = CalculatePlateCapGEO_ULT_TexasCone(plateResults, s, stageInfo, analysisOpts, boringData, soilLayers, codeSet, designSection, checkLayers, criticalPile, project.SptRecords(designSection.SPTindex), SptAnalysis.Analysis, tipValue, report, noteText, pileSettings, project)

            End If

            ' The DCP and CPT tests are separate Ifs after the If/ElseIf chain, so a match here
            ' replaces any value set above. The DCP route runs only when DCP_Index lies between
            ' the resource lower bound and DCP_Records.Count minus a resource offset; otherwise
            ' the earlier result (or 0) stands.
            If pileSettings.BearingCapEquation = BinaryResources.GetInt(20) Then
                If designSection.DCP_Index >= BinaryResources.GetInt(1) AndAlso designSection.DCP_Index <= project.DCP_Records.Count - BinaryResources.GetInt(0) Then
                    CalculatePlateCapGEO_ULT = CalculatePlateCapGEO_ULT_DCP(plateResults, s, stageInfo, analysisOpts, boringData, soilLayers, codeSet, designSection, checkLayers, criticalPile, project.DCP_Records(designSection.DCP_Index), SptAnalysis.Analysis, tipValue, report, noteText, pileSettings, project)
                End If
            End If
            If pileSettings.BearingCapEquation = BinaryResources.GetInt(2) Then
                ' The CPT route gets this function's running result and tipValue as extra ByRef
                ' arguments, together with the plate's Esoil for stage s. It can therefore read or
                ' rewrite them as well as return the new result. CPTindex must be valid for
                ' project.CptRecords.
                CalculatePlateCapGEO_ULT = CalculatePlateCapGEO_ULT_CPT(plateResults, s, stageInfo, analysisOpts, boringData, soilLayers, codeSet, designSection, checkLayers, criticalPile, project.CptRecords(designSection.CPTindex), tipValue, report, noteText, CalculatePlateCapGEO_ULT, tipValue, plateResults.Esoil(s), tipPile, pileSettings, project)       'from CPT section
            End If

            ' The uplift limit receives plateResults and the report, not the local result. The
            ' value returned below is therefore unchanged by it; only the plate's stored values
            ' can be affected.
            If pileSettings.UseMaximumUpliftQultAsPercentageOfSVE = True Then
                LimitTensionToPercentOfVerticalEffectiveStress(plateResults, s, pileSettings, report)

            End If

            Return CalculatePlateCapGEO_ULT
        End Function

    End Class
End Module
