' Fills a soil layer's engineering properties from averaged borehole test values, shortens long
' layer names, and maps geology names to display colours. ApplyParametersToSoil gathers the
' geology records whose Notes equal the borehole layer's Test. It then decides by lower-cased text
' containment whether the borehole layer belongs to the soil layer, and only then copies averaged
' values onto the layer, deriving N60, elastic modulus, plastic limit and cohesion or Su where
' needed. Several of these steps read values written earlier in the same call, so their order
' matters. SimplifyLongSoilNames renames layers in place using per-soil-type counters, and
' GetGeologyColor is a plain lookup with a grey fallback.
Partial Module BoreholeImport
    Partial Public Class BoreholeRowExtractor

#Region "Numeric Method Layer Parameters"

        ''' <summary>
        ''' Writes straight into the fields of soilLayer. Each property is set only when
        ''' TryGetAverageValue returns a value, so a missing average leaves the layer's existing
        ''' value untouched. The method returns early with nothing changed when paramLayer is
        ''' Nothing or when the identity checks find no link between the two layers.
        ''' </summary>
        Public Shared Sub ApplyParametersToSoil(ByRef soilLayer As EarthPressure.SoilLayer2,
                                                ByRef paramLayer As BoreholeData,
                                                ByRef parameters As List(Of GeologyRecord), ByRef setting As ProjectData2)

            ' A null borehole layer means there is nothing to apply.
            If paramLayer Is Nothing Then Return

            ' 1. Collect the parameters that belong to this layer
            Dim matchingParams As New List(Of GeologyRecord)
            ' A null parameter list is treated like an empty one, which leaves the Description
            ' match below unable to succeed.
            If parameters IsNot Nothing Then
                For Each p In parameters
                    ' Records are tied to this borehole layer only through string equality of
                    ' Notes and Test.
                    If p.Notes = paramLayer.Test Then
                        matchingParams.Add(p)
                    End If
                Next
            End If

            ' 2. Identity Check (Name/Type)
            Dim nameMatched As Boolean = False
            If matchingParams.Count > 0 Then
                ' Check if specifically linked by Description vs SoilName
                For Each p In matchingParams
                    ' Records with an empty Description are skipped. Example: a Description of
                    ' "clay" against the soil name "Stiff CLAY-1" gives "stiff clay-1", which
                    ' contains "clay", so the layers match and the loop stops at the first hit.
                    If Not String.IsNullOrEmpty(p.Description) AndAlso Not String.IsNullOrEmpty(soilLayer.Name) Then
                        Dim pDesc = p.Description.ToLower()
                        Dim sName = soilLayer.Name.ToLower()
                        Dim sDesc As String = ""
                        If Not String.IsNullOrEmpty(soilLayer.Description) Then sDesc = soilLayer.Description.ToLower()

                        ' Either the layer's name or its description may contain the record text,
                        ' and both sides are lower-cased, so the test ignores case.
                        If sName.Contains(pDesc) OrElse sDesc.Contains(pDesc) Then
                            nameMatched = True
                            Exit For
                        End If
                    End If
                Next
            End If

            ' Fall back to simple containment of the group name
            If Not nameMatched AndAlso Not String.IsNullOrEmpty(paramLayer.Batch) Then
                ' This second test uses the borehole layer's Batch text in place of the record
                ' descriptions and runs only when the first test failed.
                Dim pName = paramLayer.Batch.ToLower()
                Dim sName = soilLayer.Name.ToLower()
                Dim sDesc As String = ""
                If Not String.IsNullOrEmpty(soilLayer.Description) Then sDesc = soilLayer.Description.ToLower()

                If sName.Contains(pName) OrElse sDesc.Contains(pName) Then
                    nameMatched = True
                End If
            End If

            ' Strict check on split name (fallback)
            Dim obsName = soilLayer.Name
            ' Only names that contain a hyphen are cut. The name is split on the character given
            ' by resource 1087 and only the first piece is kept.
            If obsName.Contains("-") Then obsName = obsName.Split(ChrW(BinaryResources.GetInt(1087)))(0)

            ' This is the last gate. Without a name match, the borehole Test must equal that
            ' leading name piece exactly, or nothing is applied.
            If Not nameMatched AndAlso paramLayer.Test <> obsName Then Return

            ' 3. Apply Headers
            ' A. Unit weights
            Dim ave = paramLayer.TryGetAverageValue(paramLayer.[Operator])
            ' The single average is written to both the total and the dry unit weight.
            If ave IsNot Nothing Then
                soilLayer.UnitWeightTotal = ave
                soilLayer.UnitWeightDry = ave
            End If

            ' B. Undrained Shear (Su)
            Dim aveySu = paramLayer.TryGetAverageValue(paramLayer.Machine)
            ' Su is applied and the layer is flagged undrained only for SoilType 1. Other types
            ' ignore this average.
            If aveySu IsNot Nothing AndAlso soilLayer.SoilType = 1 Then
                soilLayer.UndrainedShearStrength = aveySu
                soilLayer.IsUndrained = True
            End If

            ' C. Constant-volume Friction (FRcv)
            Dim aveFRcv = paramLayer.TryGetAverageValue(paramLayer.Sieve)
            If aveFRcv IsNot Nothing Then soilLayer.ConstantVolumeFrictionAngle = aveFRcv

            ' D. Peak Friction (FR)
            Dim aveFR = paramLayer.TryGetAverageValue(paramLayer.Moisture)
            If aveFR IsNot Nothing Then
                soilLayer.FrictionAngle = aveFR
                ' FRpeak is filled from the new friction angle only while it still equals the
                ' resource 8 value, so a peak angle that was already set is kept.
                If soilLayer.FRpeak = BinaryResources.GetDouble(8) Then soilLayer.FRpeak = soilLayer.FrictionAngle
            End If

            ' E. Consolidation (Cv)
            Dim aveCv = paramLayer.TryGetAverageValue(paramLayer.Density)
            If aveCv IsNot Nothing Then soilLayer.Cv = aveCv

            ' F. SPT (N60)
            Dim aveSPT = paramLayer.TryGetAverageValue(paramLayer.Porosity)
            ' GWT is captured here, before the (CL05) block can raise SVeff. The SPT branch below
            ' therefore uses the earlier stress.
            Dim GWT = soilLayer.SVeff
            ' An SVeff at or below the resource 8 value is replaced by the resource 137 value for
            ' GWT only. SVeff itself is not changed.
            If soilLayer.SVeff <= BinaryResources.GetDouble(8) Then GWT = BinaryResources.GetDouble(137)

            ' Recalculate stresses when the remarks mark the profile as (CL05)
            If paramLayer.Remarks IsNot Nothing AndAlso paramLayer.Remarks.ToLower().Contains("(cl05)") Then
                ' Only the first shear-box test's Length is used, and only when the project has at
                ' least one.
                If setting.ShearBoxTests IsNot Nothing AndAlso setting.ShearBoxTests.Count > 0 Then
                    Try
                        Dim anchorG As Double = setting.ProjectInfo.Elevation
                        Dim loadGround As Double = setting.ShearBoxTests(0).Length + BinaryResources.GetDouble(11)
                        Dim sv_LoadGround As Double = BinaryResources.GetDouble(318) * loadGround
                        ' The effective stress is the total stress minus the resource 85 factor
                        ' times the depth below the project elevation. That depth is floored at
                        ' the resource 8 value, so a load ground above the elevation removes no
                        ' water pressure.
                        Dim sv_Eff As Double = sv_LoadGround - BinaryResources.GetDouble(85) * Math.Max(BinaryResources.GetDouble(8), loadGround - anchorG)

                        ' Taking the maximum means this recalculation can only raise the stored
                        ' stresses, never lower them. Any exception in the block leaves both
                        ' stresses as they were.
                        soilLayer.SVeff = Math.Max(soilLayer.SVeff, sv_Eff)
                        soilLayer.SVtot = Math.Max(soilLayer.SVtot, sv_LoadGround)

                    Catch ex As Exception
                    End Try
                End If
            End If

            Dim Columnh As Double = BinaryResources.GetDouble(85)

            If aveSPT IsNot Nothing Then
                ' The raw SPT average is kept in nSPT. N60 is seeded with it, then replaced on the
                ' next lines.
                soilLayer.nSPT = aveSPT
                soilLayer.N60 = aveSPT
                Dim Pref As Double = BinaryResources.GetDouble(88)
                Dim Pratm As Double = BinaryResources.GetDouble(98)
                ' N60 comes from the Liao–Whitman estimate using the SVeff as updated above. Int
                ' rounds the result down to a whole number, so a result of 17.8 is stored as 17.
                soilLayer.N60 = Int(EarthPressure.Soil_EST_N60_LiaoWhitman(soilLayer.nSPT, soilLayer.SVeff, Pratm, BinaryResources.GetInt(3), Pref))

                ' Apply settings
                Try

                    ' Both soil types in this test take the SPT-based elasticity and friction
                    ' path. All other types use the stress-adjusted N60 in the Else branch.
                    If soilLayer.SoilType = BinaryResources.GetInt(16) Or soilLayer.SoilType = BinaryResources.GetInt(15) Then

                        ' Elasticity is computed both before and after the friction angle is set.
                        ' The stored value is the one from the second call.
                        soilLayer.ElasticModulus = SptAnalysis.BoringRecord.SetElasticityAtElevationSPTvalue(soilLayer.nSPT, soilLayer, GWT, SoilCodeDefaults.Columns(0))
                        Dim sh As New FormulaFormatting.FractionBuilder
                        Dim kv As Double
                        ' The friction angle here overwrites any averaged peak friction written in
                        ' step D.
                        soilLayer.FrictionAngle = SptAnalysis.BoringRecord.SetFrictionAtElevationSPT(Columnh, soilLayer, GWT, SoilCodeDefaults.Columns(0), BinaryResources.GetInt(15), False, CountryLookup.Project3D.GeneralInfo, sh, kv, soilLayer.nSPT, soilLayer.N60, BinaryResources.GetInt(2), BinaryResources.GetDouble(89))
                        soilLayer.ElasticModulus = SptAnalysis.BoringRecord.SetElasticityAtElevationSPTvalue(soilLayer.nSPT, soilLayer, GWT, SoilCodeDefaults.Columns(0))
                        ' Effective cohesion is written into soilLayer.Cohesion only when the
                        ' description contains "mudy".
                        If soilLayer.Description.ToLower.Contains("mudy") Then
                            SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(soilLayer, soilLayer.nSPT, CountryLookup.Project3D.GeneralInfo, SoilCodeDefaults.Columns(0), soilLayer.Cohesion)
                        End If
                    Else
                        ' N60 is first adjusted for the current effective stress. Elasticity is
                        ' then computed from that adjusted count, with the resource 88 value
                        ' passed where the other branch passes GWT.
                        Dim ANSPT = EarthPressure.AdjustN60ByStress(soilLayer.N60, soilLayer.SVeff, BinaryResources.GetDouble(88), BinaryResources.GetDouble(11))
                        soilLayer.ElasticModulus = SptAnalysis.BoringRecord.SetElasticityAtElevationSPTvalue(ANSPT, soilLayer, BinaryResources.GetDouble(88), SoilCodeDefaults.Columns(0))

                    End If
                Catch ex As Exception
                    ' An exception stops the remaining steps of this block. Any values already
                    ' assigned inside the Try are kept.
                    soilLayer.ElasticModulus = soilLayer.ElasticModulus
                End Try
            End If

            ' G. Atterberg Limits / Clay properties
            Dim aveClayMC = paramLayer.TryGetAverageValue(paramLayer.Saturation)
            If aveClayMC IsNot Nothing Then soilLayer.MC = aveClayMC

            Dim aveClayLL = paramLayer.TryGetAverageValue(paramLayer.VoidRatio)
            If aveClayLL IsNot Nothing Then soilLayer.LLlimit = aveClayLL

            Dim aveClayIP = paramLayer.TryGetAverageValue(paramLayer.Plasticity)
            If aveClayIP IsNot Nothing Then
                soilLayer.PIindex = aveClayIP
                ' The plastic limit is derived only when LL is above the resource 8 value and PL
                ' still equals it. Example: LL 45 and PI 20 give PL 25. Because LL is read after
                ' step G, a fresh LL average from this call is used.
                If soilLayer.LLlimit > BinaryResources.GetDouble(8) AndAlso soilLayer.PLlimit = BinaryResources.GetDouble(8) Then soilLayer.PLlimit = soilLayer.LLlimit - soilLayer.PIindex
            End If

            ' H. Rock Quality (Qu)
            Dim aveQu = paramLayer.TryGetAverageValue(paramLayer.Organic)
            If aveQu IsNot Nothing Then
                ' For these soil types, Qu is stored as rock strength, and cohesion is filled only
                ' when it still equals the resource 8 value.
                If soilLayer.SoilType = BinaryResources.GetInt(16) OrElse soilLayer.SoilType = BinaryResources.GetInt(15) Then
                    soilLayer.RockQu = aveQu
                    ' An existing cohesion is kept. This is the final step, so leaving here skips
                    ' nothing else.
                    If soilLayer.Cohesion <> BinaryResources.GetDouble(8) Then Exit Sub
                    ' Derive the cohesion of the rock from Qu
                    soilLayer.Cohesion = aveQu.Value / BinaryResources.GetDouble(11)

                Else
                    ' Derive Su from Qu when no Su was given
                    If soilLayer.SoilType = 1 AndAlso soilLayer.UndrainedShearStrength = BinaryResources.GetDouble(8) Then soilLayer.UndrainedShearStrength = aveQu.Value / BinaryResources.GetDouble(11)

                End If
            End If

        End Sub
#End Region

#Region "Make 8 SoilProfiles"

        ''' <summary>
        ''' Renames layers in place. Only names longer than the resource 17 value change, and the
        ''' new name is the text before the resource 77 character, a hyphen, and a type-specific
        ''' suffix.
        ''' </summary>
        Public Shared Sub SimplifyLongSoilNames(ByRef allSoilLayers As List(Of EarthPressure.SoilLayer2))
            ' Long layer names get a numbered suffix per soil type
            Dim nClay = 0, nSand = 0, nGWWS = 0, nGWS = 0, nS = 0, nGWNS = 0

            ' The loop starts at index 1, so the first layer in the list is never counted or
            ' renamed.
            For i = 1 To allSoilLayers.Count - 1
                Dim s = allSoilLayers(i)

                Dim NameSuffix = "SOIL-X"
                ' Each soil type keeps its own counter. Example: the second SoilType 1 layer gets
                ' "SAND-X2". Any type outside 0 to 5 keeps the bare "SOIL-X" with no number, and
                ' no counter advances.
                Select Case s.SoilType
                    Case 0
                        nClay += 1
                        NameSuffix = "SOIL-X" & nClay
                    Case 1
                        nSand += 1
                        NameSuffix = "SAND-X" & nSand
                    Case 2
                        nGWWS += 1
                        NameSuffix = "CLAY-X" & nGWWS
                    Case 4
                        nS += 1
                        NameSuffix = "MIXED-X" & nS
                    Case 3
                        nGWS += 1
                        NameSuffix = "FILL-X" & nGWS
                    Case 5
                        nGWNS += 1
                        NameSuffix = "ROCK-X" & nGWNS
                End Select

                ' Apply the suffix renaming
                If s.Name.Length > BinaryResources.GetInt(17) Then
                    Dim tt = s.Name.Split(ChrW(BinaryResources.GetInt(77)))
                    If tt IsNot Nothing Then s.Name = tt(0) & "-" & NameSuffix
                End If
            Next

        End Sub

#End Region

#Region "Get Colors"

        ''' <summary>
        ''' Returns a colour only on an exact match with one of the decoded names. Any other input,
        ''' including Nothing, falls through to the grey in Case Else.
        ''' </summary>
        Public Shared Function GetGeologyColor(cleanName As String) As Color
            Select Case cleanName
                Case TextDecoder.Decode("", 62435) : Return Color.FromArgb(BinaryResources.GetInt(431), BinaryResources.GetInt(337), BinaryResources.GetInt(453))
                Case TextDecoder.Decode("", 60819) : Return Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(469), BinaryResources.GetInt(1105))
                Case TextDecoder.Decode("", 58780) : Return Color.FromArgb(BinaryResources.GetInt(441), BinaryResources.GetInt(398), BinaryResources.GetInt(329))
                Case TextDecoder.Decode("", 62368) : Return Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(1533), BinaryResources.GetInt(870))
                Case TextDecoder.Decode("", 63699) : Return Color.FromArgb(BinaryResources.GetInt(320), BinaryResources.GetInt(1530), BinaryResources.GetInt(1529))
                Case TextDecoder.Decode("", 62055) : Return Color.FromArgb(BinaryResources.GetInt(1528), BinaryResources.GetInt(345), BinaryResources.GetInt(1085))
                Case TextDecoder.Decode("", 58278) : Return Color.FromArgb(BinaryResources.GetInt(387), BinaryResources.GetInt(318), BinaryResources.GetInt(373))
                Case TextDecoder.Decode("", 61991) : Return Color.FromArgb(BinaryResources.GetInt(1531), BinaryResources.GetInt(469), BinaryResources.GetInt(886))
                Case TextDecoder.Decode("", 58467) : Return Color.FromArgb(BinaryResources.GetInt(315), BinaryResources.GetInt(408), BinaryResources.GetInt(1530))
                Case TextDecoder.Decode("", 62351) : Return Color.FromArgb(BinaryResources.GetInt(802), BinaryResources.GetInt(337), BinaryResources.GetInt(64))
                Case TextDecoder.Decode("", 58672) : Return Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(320), BinaryResources.GetInt(870))
                Case TextDecoder.Decode("", 61437) : Return Color.FromArgb(BinaryResources.GetInt(2097), BinaryResources.GetInt(1085), BinaryResources.GetInt(1528))
                Case TextDecoder.Decode("", 57365) : Return Color.FromArgb(BinaryResources.GetInt(315), BinaryResources.GetInt(315), BinaryResources.GetInt(315))
                Case TextDecoder.Decode("", 59616) : Return Color.FromArgb(BinaryResources.GetInt(1199), BinaryResources.GetInt(1525), BinaryResources.GetInt(1105))
                Case TextDecoder.Decode("", 63494) : Return Color.FromArgb(BinaryResources.GetInt(1529), BinaryResources.GetInt(329), BinaryResources.GetInt(384))
                Case TextDecoder.Decode("", 62353) : Return Color.FromArgb(BinaryResources.GetInt(847), BinaryResources.GetInt(407), BinaryResources.GetInt(419))
                Case TextDecoder.Decode("", 60667) : Return Color.FromArgb(BinaryResources.GetInt(873), BinaryResources.GetInt(1527), BinaryResources.GetInt(314))
                Case TextDecoder.Decode("", 57509) : Return Color.FromArgb(BinaryResources.GetInt(870), BinaryResources.GetInt(1533), BinaryResources.GetInt(444))
                Case TextDecoder.Decode("", 59762) : Return Color.FromArgb(BinaryResources.GetInt(802), BinaryResources.GetInt(345), BinaryResources.GetInt(847))
                Case TextDecoder.Decode("", 63260) : Return Color.FromArgb(BinaryResources.GetInt(387), BinaryResources.GetInt(1533), BinaryResources.GetInt(1526))
                Case TextDecoder.Decode("", 60958) : Return Color.FromArgb(BinaryResources.GetInt(870), BinaryResources.GetInt(329), BinaryResources.GetInt(444))
                Case TextDecoder.Decode("", 57520) : Return Color.FromArgb(BinaryResources.GetInt(440), BinaryResources.GetInt(318), BinaryResources.GetInt(325))
                Case TextDecoder.Decode("", 59244) : Return Color.FromArgb(BinaryResources.GetInt(314), BinaryResources.GetInt(407), BinaryResources.GetInt(329))
                Case TextDecoder.Decode("", 60505) : Return Color.FromArgb(BinaryResources.GetInt(337), BinaryResources.GetInt(64), BinaryResources.GetInt(64))
                Case TextDecoder.Decode("", 60629) : Return Color.FromArgb(BinaryResources.GetInt(1529), BinaryResources.GetInt(469), BinaryResources.GetInt(1529))
                Case TextDecoder.Decode("", 59430) : Return Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(802), BinaryResources.GetInt(440))
                Case TextDecoder.Decode("", 59120) : Return Color.FromArgb(BinaryResources.GetInt(469), BinaryResources.GetInt(1527), BinaryResources.GetInt(444))
                Case TextDecoder.Decode("", 61705) : Return Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(319), BinaryResources.GetInt(399))
                Case TextDecoder.Decode("", 63274) : Return Color.FromArgb(BinaryResources.GetInt(432), BinaryResources.GetInt(802), BinaryResources.GetInt(847))
                Case TextDecoder.Decode("", 59692) : Return Color.FromArgb(BinaryResources.GetInt(899), BinaryResources.GetInt(1530), BinaryResources.GetInt(345))
                Case TextDecoder.Decode("", 61793) : Return Color.FromArgb(BinaryResources.GetInt(388), BinaryResources.GetInt(315), BinaryResources.GetInt(438))
                Case TextDecoder.Decode("", 61326) : Return Color.FromArgb(BinaryResources.GetInt(398), BinaryResources.GetInt(330), BinaryResources.GetInt(398))
                Case Else : Return Color.FromArgb(BinaryResources.GetInt(351), BinaryResources.GetInt(351), BinaryResources.GetInt(351)) ' Default Grey
            End Select
        End Function
#End Region

    End Class

End Module
