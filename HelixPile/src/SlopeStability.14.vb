Partial Module SlopeStability

    ''' <summary>
    ''' Below was the original method used to generate the ELPL3 code for input of a heelblock on elastic supports.
    ''' </summary>
    Public Function RakersAdjustAbyL_ForHeelblocks(ByRef S_Heel As SoilReinforcement.Support,
                                                   ByRef sp As HeelBlockModule.HeelBlock,
                                                   ByRef A_L_HeelAdjust As Double,
                                                   ByRef p As SummaryTableBuilder.DesignSection,
                                                   ByRef Text As String,
                                                   ByRef OutputSpacing As String,
                                                   ByRef MultiThread As CountryLookup.ProjectModel) As Double

        Text = Text & OutputSpacing & ("'calculating adjustments for the heelblock")
        Dim sc As New SoilCodeDefaults.SoilCodeSet
        SoilCodeDefaults.Reset_SoilCode(sc)

        'find the stage
        Dim Stageindex As Integer
        For i = 0 To S_Heel.IsActive.GetUpperBound(0)
            If S_Heel.IsActive(i) Then
                Stageindex = i
            End If
        Next

        Text = Text & OutputSpacing & "'set soil code to " & p.Walls(0).Stages(Stageindex).Name & " kN/m"

        'find the soil support
        'code from Determine_A_L_Adjust_ForAllSupports
        ''Determine the a/L adjust for the ref SoilSpringSupport

        'A) find K in the stage of concern
        Dim K_HeelblockGirtSteel = MultiThread.Steel(MultiThread.Corners(S_Heel.Index).SteelMatIndex).E * p.ProjectInfo.Spacing * p.ProjectInfo.Span ^ 4 * p.ProjectInfo.Width 'kN/m
        Dim KEI_HeelblockGirt = K_HeelblockGirtSteel * A_L_HeelAdjust  'kN/m


        Text = Text & OutputSpacing & "'The Equivalent Area Stiffness for the heelblock girt = " & Math.Round(KEI_HeelblockGirt, 5) & " kN/m"

        'K_soil
        'For each rebar in the support, solve for the soil stuffness
        'A. determine the soilID for the E and Vo of concern




        'B. then use this function Determine_K_SoilSpringSupportRebar
        Dim K_soilSoftStiff As Double = sp.EquivalentPassiveSoilStiffness(Stageindex,
                                                                          p,
                                                                          MultiThread.Borings(p.BoringIndex),
                                                                          MultiThread.Sleeves,
                                                                          sc,
                                                                          p.UseCustomLineMode,
                                                                          MultiThread)


        Text = Text & OutputSpacing & "'the passive soil stiffness = " & Math.Round(K_soilSoftStiff, 5) & " kN/m"
        'implemented 5/12/2014. each support in the plane-frame can represent the support for up to 10 m of tunllel length...divide it by that length of tunnel it is representing.
        'C. divide by the tributary width

        Dim n As Integer = 0
        For i = 0 To p.Supports2.Count - 1
            If (p.Supports2(i).IsActive(Stageindex) = True And p.Supports2(i).Type = SupportType.Spring) Then
                If p.Supports2(i).IsConnectedToHeelBlock = True And p.Supports2(i).HeelBlockConnectionIndex = S_Heel.HeelBlockConnectionIndex Then
                    n = n + 1

                End If
            End If
        Next i
        K_soilSoftStiff = K_soilSoftStiff * (1 / n)
        Text = Text & OutputSpacing & "'There are " & n & " supports connected to the heelblock, to the left of the ground line. This is used to compute the effect of the tributary length of each heelblock girt = " & Math.Round(K_soilSoftStiff, 5) & " kN/m"


        'K_eq

        'A. equivalent stiffness
        Dim K_eq As Double
        'K_eq = K_Rebar * K_soil / (K_rebar + K_soil)
        K_eq = 1 / (1 / KEI_HeelblockGirt + 1 / K_soilSoftStiff)

        Text = Text & OutputSpacing & "'the equivalent stiffness of the heelblock girt and the soil = " & Math.Round(K_eq, 5) & " kN/m"

        'B. equivalent elastic modulus
        Dim ElasticModulus As Double
        'E_eq = K_eq / (A * Length = 1)
        ElasticModulus = K_eq / K_HeelblockGirtSteel

        Text = Text & OutputSpacing & "'the equivalent elastic modulus of the heelblock girt and the soil = " & Math.Round(ElasticModulus, 10) & " kN/m"
        ElasticModulus = Math.Round(ElasticModulus, 10)
        Return ElasticModulus

    End Function

    Public Function RakersAdjustAbyL_ForHeelblocksTiebacks(ByRef S_Heel As SoilReinforcement.Support,
                                                           ByRef sp As HeelBlockModule.HeelBlock,
                                                           ByRef A_L_HeelAdjust As Double,
                                                           ByRef p As SummaryTableBuilder.DesignSection,
                                                           ByRef Text As String,
                                                           ByRef OutputSpacing As String,
                                                           ByRef MultiThread As CountryLookup.ProjectModel) As Double
        'I apologize for the multipe steps here between what is done for the TOE BLOCK connection and the HEELBLOCK connection. It would be simpler to code, but more convoluted to use if it was the same procedure.

        Text = Text & OutputSpacing & ("'calculating adjustments for the heelblock")
        Dim sc As New SoilCodeDefaults.SoilCodeSet
        SoilCodeDefaults.Reset_SoilCode(sc)

        'find the stage
        Dim Stageindex As Integer
        For i = 0 To S_Heel.IsActive.GetUpperBound(0)
            If S_Heel.IsActive(i) Then
                Stageindex = i
            End If
        Next

        Text = Text & OutputSpacing & "'set soil code to " & p.Walls(0).Stages(Stageindex).Name & " kN/m"

        'find the soil support
        'code from Determine_A_L_Adjust_ForAllSupports
        ''Determine the a/L adjust for the ref SoilSpringSupport

        'A) find K in the stage of concern
        Dim K_HeelblockTieBackSteel = MultiThread.RebarSteel(MultiThread.Slots(S_Heel.Index).RebarMatIndex).E * p.ProjectInfo.Spacing * p.ProjectInfo.Span ^ 4 * p.ProjectInfo.Width 'kN/m
        Dim KEI_HeelblockTieBack = K_HeelblockTieBackSteel * A_L_HeelAdjust  'kN/m


        Text = Text & OutputSpacing & "'The Equivalent Area Stiffness for the heelblock tieback tendon = " & Math.Round(KEI_HeelblockTieBack, 5) & " kN/m"

        'K_soil
        'For each rebar in the support, solve for the soil stuffness
        'A. determine the soilID for the E and Vo of concern




        'B. then use this function Determine_K_SoilSpringSupportRebar
        Dim K_soilSoftStiff As Double = sp.EquivalentPassiveSoilStiffness(Stageindex,
                                                                          p,
                                                                          MultiThread.Borings(p.BoringIndex),
                                                                          MultiThread.Sleeves,
                                                                           sc,
                                                                          p.UseCustomLineMode,
                                                                          MultiThread)



        Text = Text & OutputSpacing & "'the passive soil stiffness = " & Math.Round(K_soilSoftStiff, 5) & " kN/m"

        'implemented 5/12/2014. each support in the plane-frame can represent the support for up to 10 m of tunllel length...divide it by that length of tunnel it is representing.
        'C. divide by the tributary width

        Dim n As Integer = 0
        For i = 0 To p.Supports2.Count - 1
            If (p.Supports2(i).IsActive(Stageindex) = True And p.Supports2(i).Type = SupportType.TieBack And p.Supports2(i).WallIndexEnd < 0) Then
                If p.Supports2(i).IsConnectedToHeelBlock = True And p.Supports2(i).HeelBlockConnectionIndex = S_Heel.HeelBlockConnectionIndex Then
                    n = n + 1

                End If
            End If
        Next i
        K_soilSoftStiff = K_soilSoftStiff * (1 / n)
        Text = Text & OutputSpacing & "'There are " & n & " supports connected to the heelblock, to the left of the ground line. This is used to compute the effect of the tributary length of each heelblock tieback = " & Math.Round(K_soilSoftStiff, 5) & " kN/m"


        'K_eq

        'A. equivalent stiffness
        Dim K_eq As Double
        'K_eq = K_Rebar * K_soil / (K_rebar + K_soil)
        K_eq = 1 / (1 / KEI_HeelblockTieBack + 1 / K_soilSoftStiff)

        Text = Text & OutputSpacing & "'the equivalent stiffness of the heelblock tieback tendon and the soil = " & Math.Round(K_eq, 5) & " kN/m"

        'B. equivalent elastic modulus
        Dim ElasticModulus As Double
        'E_eq = K_eq / (A * Length = 1)
        ElasticModulus = K_eq / K_HeelblockTieBackSteel

        Text = Text & OutputSpacing & "'the equivalent elastic modulus of the heelblock tiebacks and the soil = " & Math.Round(ElasticModulus, 10) & " kN/m"
        Return Math.Round(ElasticModulus, 10)

    End Function
    Public Function PAR_GEN_ELPL_FromSPRING(ByVal SupportName As String,
                                            ByVal ConnectionName As String,
                                            ByRef s As SoilReinforcement.Support,
                                            ByVal MaterialName As String,
                                            ByVal StageIndex As Integer,
                                            ByRef Tributary As Double,
                                            ByVal Spacing As Integer,
                                            ByRef SoilName() As String,
                                            ByRef GirtName() As String,
                                            ByRef DiaphragmName() As String,
                                            ByRef tieBackNames() As String,
                                            ByRef Sp As String,
                                            ByRef psProjSetting As ProjectInfoHelper.ProjectInfo2) As String
        Dim Output As String = ""
        Dim mat_ELPL As Double
        Dim FAC_ps As Double = 1
        Dim FSPMIN As Double = s.FSP_MIN
        Dim FSPMAX As Double = s.FSP_MAX
        Dim Prestress As Double = s.Prestress(StageIndex) / s.Spacing
        If s.IsPrestressed(StageIndex) = False Then
            Prestress = 0
        End If

        If s.UseMaterialStiff = False Then
            FAC_ps = psProjSetting.Span
            mat_ELPL = s.TranslationalStiffness / psProjSetting.Span / (Tributary * psProjSetting.Width * psProjSetting.Depth)
            'We must make this adjustment as the material defined in the input file and in the GUI is in t/m (instead of t/m2 adjusted for tributary width), and so must be converted.
            mat_ELPL = mat_ELPL * (1 / s.Spacing)
            Output = Output & "'kt = stiffness = " & s.TranslationalStiffness & " " & psProjSetting.Material & " " & psProjSetting.Finish & ". Convert the stiffness we computed to the software like the input stiffness of the GUI = stiffness/unitweightwater/lengthfactor^4/springfactor'shorefactor = " & FAC_ps & " " & Tributary & " " & Math.Round(psProjSetting.Width * psProjSetting.Depth, 2) & " " & s.Spacing & ". Adjust for the actual spacing " & mat_ELPL
        Else
            Select Case s.MatType
                Case SpringSupportMaterialType.Girt
                    MaterialName = GirtName(s.MatIndex)
                Case SpringSupportMaterialType.Soil
                    MaterialName = SoilName(s.MatIndex)
                Case SpringSupportMaterialType.Diaphragm
                    MaterialName = DiaphragmName(s.MatIndex)
                Case SpringSupportMaterialType.Rebar
                    MaterialName = tieBackNames(s.MatIndex)
            End Select
            mat_ELPL = s.ELPL_stiff
        End If
        Dim IsSlave As String = ""
        If s.IsSlave = True Then
            IsSlave = "'master and slave support"
        End If

        Output = Output & Sp & SupportName & " " & ConnectionName & " " & s.Elevation & " " & MaterialName & " " & mat_ELPL & " " & Prestress & " " & FSPMIN & " " & FSPMAX & " " & s.Angle & IsSlave

        Return Output
    End Function



    ''' <summary>Material list a spring support's MatIndex points into (its MatType)</summary>
    Private Enum SpringSupportMaterialType
        Girt = 0
        Soil = 1
        Diaphragm = 2
        Rebar = 3
    End Enum
    ' Support.Type codes as the support form lists them (0 tieback, 5 spring)
    Private Enum SupportType
        TieBack = 0
        Spring = 5
    End Enum
End Module
