Partial Friend Module SoilReinforcement
    Partial Public Class Support
        ''' <summary>
        ''' Works out, for one excavation stage, the structural and geotechnical capacities of the
        ''' soil reinforcement and how heavily it is used, and writes the results into per-stage
        ''' arrays on this Support. The structural capacity comes first. Then UseFE picks a path:
        ''' the tabular path divides the stage's AxialForces by the capacities, and the FEM path
        ''' divides forces read from FemResults. On both paths the facing connection resistance set
        ''' by MSE_ConnectionStrengthType can raise UtilizationStr, and each step is written to the
        ''' report builder. The two ReturnMSEfaceConnectionStrength functions repeat that resistance
        ''' formula from the stored PallSTR/PultSTR, so they give meaningful values only after this
        ''' sub has run for the stage. The shared surcharge sub passes user surcharges, line
        ''' footings, buildings and train loads for a stage to their own placement routines.
        ''' </summary>
        Public Sub SetSoilReinforcementCapacities(ByRef stage As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef project As CountryLookup.ProjectModel, ByRef boringData As BoringHelpers.Boring, ByRef builder As FormulaFormatting.FractionBuilder)
            Dim stageParams As AnchorModule.ReinforcementParameters
            Dim foundIndex As Integer
            Dim foundValue As Double
#Region "Strength And Stress Check for this find by using SAP || ΒΡΙΣΚΩ ΤΟΥΣ ΕΦΕΛΚΥΣΜΟΥΣ ΚΑΙ ΤΗΝ ΑΝΤΟΧΗ ΠΟΥ ΑΝΤΙΣΤΟΙΧΟΥΝ ΜΕ Τη ΧΡΗΣΗ ΤΟΥ SAP"

#Region "Allowable Strength || ΒΡΙΣΚΩ ΤΗΝ ΑΝΤΟΧΗ ΑΥΤΟΥ ΤΟΥ ΤΥΠΟΥ ΤΗΣ ΑΓΚΥΡΑΣ"

            'Calculating the Uniaxial capacity of each soil reinforcement as they were laid on this stage

            'Select Select Structural Parameters of Reinforcement
            With section.Walls(Me.WallIndex).Stages(stage)

                ' The load mode picks where the stage's reinforcement parameters come from: the
                ' single global definition held in LoadSettings, or the per-stage entry in
                ' SoilReinfStageParam. If the mode matches neither case, stageParams is left
                ' unassigned before it is passed on.
                Select Case .LoadSettings.Mode
                    Case 0
                        '1) GLOBAL THE REINFORCEMENT ARE INITIALLY DEFINED ONCE. 
                        '2) THE DATA FOR EACH STAGE ARE DEFINED DIRECTLY ON THEM AUTOMATICALLY DEFINING THAT THIS AMMOUNT OF REINFORCEMENTS WILL BE LAIED DOWN ALSO AT EACH STAGE OF EXCAVATION PROCCESS
                        'WHEN THE COMMAN DEFINITION MODE is selected the reinforce dataare defined systematicaly even on the STEP DEFINITIONS 
                        'BUT THE EACH SOIL REINFORCMENT IN EACH STEP OF EXCAVATION IS EXACTLY THE SAME AS DEFINED IN THE GLOBAL  DEFINITION
                        'STORE THE STRUCTURAL PARAMETERS OF THE SOIL REINFORCEMENT AS THEY WERE DEFILED ON THE GLOBAL DEFINITION
                        stageParams = .LoadSettings.Clone
                    ' This case label is read from BinaryResources at run time, not a literal, so
                    ' which mode value reaches it depends on that stored value.
                    Case BinaryResources.GetInt(0)
                        'THIS IS THE DEFINITION MODE FOR MULTIPLE STAGES WALL BUILDUP
                        stageParams = SoilReinfStageParam(stage).Clone
                End Select
            End With

            'STRUCTURAL MATERIAL STRENGTH FOR THIS UNIAXIAL FORCE FOR THE CORRESPONDING STAGE NO
            PallSTR(stage) = CalculateSTR_OneStage_OneSoilReinf(stage, section, codeSet, project, stageParams, PultSTR(stage), builder)
            ' PallSTR is already filled at this point, so both branches can take minimums against
            ' it after the skin-friction routine runs.
            If Not section.UseFE Then
                'DO NOT CALCULATE THE SOILREINFORCEMENT CAPACITIES USING THE FEM METHOD
                'CALCULATE THEM USING THE TABULAR METHOD AND THE RESULTS OF THE TABULAR METHOD EARTHPRESSSURE CABLASE CALCULATIONS

                'MSE for connection with facing
                '-----------------------------------
                SetSoilReinfSkinFrictionsAtEachNode(stage, section, boringData, project.Sleeves, codeSet, section.UseCustomLineMode, CBool(BinaryResources.GetInt(1)), project, ChildSupports(stage), builder, BinaryResources.GetInt(1))

                ' The governing capacity is the smaller of the geotechnical and structural values.
                ' For example, PallGEO 120 and PallSTR 90 give Pall 90. Pult is found the same way
                ' from the ultimate values.
                Pall(stage) = Math.Min(PallGEO(stage), PallSTR(stage))
                Pult(stage) = Math.Min(PultGEO(stage), PultSTR(stage))

                ' The geotechnical ratio is |axial force / PallGEO|. The threshold guard keeps a
                ' zero or near-zero capacity from being used as a divisor, and in that case a
                ' fixed resource value is stored instead.
                If PallGEO(stage) > BinaryResources.GetDouble(8) Then
                    SubgradeReactions(stage) = Math.Abs(AxialForces(stage) / PallGEO(stage))
                Else
                    SubgradeReactions(stage) = BinaryResources.GetDouble(88)
                End If
                ' Structural utilization uses the same guarded ratio against PallSTR. The
                ' facing-connection check below may still raise it.
                If PallSTR(stage) > BinaryResources.GetDouble(8) Then
                    UtilizationStr(stage) = Math.Abs(AxialForces(stage) / PallSTR(stage))
                Else
                    UtilizationStr(stage) = BinaryResources.GetDouble(88)
                End If

                ' This default stays in place when the connection type is ConnectionTypeZero or
                ' any value other than 1 or 2. In that case the facing check below is skipped
                ' unless the default passes the threshold.
                Dim connectionResistance As Double = BinaryResources.GetDouble(3)

                ' Type 1 scales the allowable structural capacity by a percentage. Type 2 scales
                ' the user's connection strength by PallSTR/PultSTR and by Spacing. For example,
                ' user 50, PallSTR 60, PultSTR 120 and Spacing 1.5 give 50 × 0.5 × 1.5 = 37.5.
                Select Case MSE_ConnectionStrengthType
                    Case ConnectionTypeZero
                    ' The percentage result is also added to the report through builder, with
                    ' rounded values and the project's unit text.
                    Case 1
                        'MSE (% Normalized To the strength of the reinforcement)
                        '------------------------------------------------------------
                        connectionResistance = PallSTR(stage) * MSE_ConnectionPercent / BinaryResources.GetDouble(88)
                        'Details
                        builder.Add_TwoParameterMultiply(TextDecoder.Decode("Η Αντίσταση της Σύνδεσης αυτής της Χαλύβδινης Ταινίας της ΟΙΚ αποτελεί ποσοστό ", 59592), TextDecoder.Decode("", 60089), Math.Round(MSE_ConnectionPercent, BinaryResources.GetInt(2)) & TextDecoder.Decode(" επί της Εφελκυστικής Ικανότητας αυτής της Χαλύβδινης Ταινίας και Υπολογίζεται:", 59367), "", TextDecoder.Decode("Qp", 62726), TextDecoder.Decode(" * ", 61000), Math.Round(connectionResistance, BinaryResources.GetInt(2)), project.GeneralInfo.b)
                    ' With type 2, a PultSTR of zero makes the division non-finite, so this path
                    ' relies on the structural calculation having produced a nonzero ultimate
                    ' capacity.
                    Case 2
                        'USER DETERMIND STRENGTH OF THE CONNECTION
                        '----------------------------------------------------------
                        connectionResistance = MSE_ConnectionStrengthUser * PallSTR(stage) / PultSTR(stage) * Spacing
                        'Details
                        builder.Add_FractionTwoByOne(TextDecoder.Decode("Η Αντίσταση της Σύνδεσης αυτής της Χαλύβδινης Ταινίας της ΟΙΚ αποτελεί ποσοστό ", 59592), TextDecoder.Decode("", 60089), TextDecoder.Decode("s * Qp", 63098), TextDecoder.Decode("s", 63194), "", TextDecoder.Decode("Qp", 62726), TextDecoder.Decode("A3 = ", 60533), "", TextDecoder.Decode("Qp", 62726), TextDecoder.Decode("", 62398), "", Math.Round(connectionResistance, BinaryResources.GetInt(2)), project.GeneralInfo.b)
                End Select

                ' The force at the facing is checked against the connection only when a meaningful
                ' resistance exists.
                If connectionResistance > BinaryResources.GetDouble(8) Then
                    ' The force acting at the facing is the larger of the first two Buffer entries
                    ' of the child support for this stage.
                    Dim St_AttachToFace_AllowableForce_wall As Double = Math.Max(ChildSupports(stage).Buffer(BinaryResources.GetInt(1)), ChildSupports(stage).Buffer(BinaryResources.GetInt(0)))
                    If St_AttachToFace_AllowableForce_wall > BinaryResources.GetDouble(8) Then
                        'equatation the allowable force
                        builder.Add_SimpleEqual(TextDecoder.Decode("Επιτρεπόμενη Δύναμη Σύνδεσης A3:", 62921), TextDecoder.Decode("Qp,a3", 58276), Math.Round(St_AttachToFace_AllowableForce_wall, project.GeneralInfo.ai), project.GeneralInfo.b & TextDecoder.Decode("", 60847))
                    Else
                        ' When neither Buffer entry passes the threshold, the stage axial force is
                        ' used as the force at the facing instead.
                        St_AttachToFace_AllowableForce_wall = AxialForces(stage)
                        builder.Add_SimpleEqual(TextDecoder.Decode("Επιτρεπόμενη Δύναμη Σύνδεσης A3:", 62921), TextDecoder.Decode("Qp,a3", 58276), Math.Round(St_AttachToFace_AllowableForce_wall, project.GeneralInfo.ai), project.GeneralInfo.b & TextDecoder.Decode("", 63542))
                    End If

                    ' The connection ratio is force at the facing over resistance. For example, 30
                    ' / 37.5 = 0.8.
                    Dim StressCheckRatio As Double = St_AttachToFace_AllowableForce_wall / connectionResistance
                    'Add To Description 
                    builder.Add_FractionSimple(TextDecoder.Decode("Έλεγχος τασεων όπλισης στο πέρας της χάλκινης ταινίας 3", 61701), TextDecoder.Decode("", 61547), TextDecoder.Decode("Έλεγχος Φορτίου Εφλεσιμότητας Χαλύβδινης Ταινίας 3= ", 58722), TextDecoder.Decode("Qp,a3", 58276), TextDecoder.Decode("(3)", 60215), TextDecoder.Decode("", 60089), Math.Round(StressCheckRatio, BinaryResources.GetInt(2)), TextDecoder.Decode(" < pd1 || ok!", 60964))
                    ' Utilization keeps whichever is worse. With a prior 0.6 and a connection
                    ' ratio of 0.8, UtilizationStr becomes 0.8.
                    UtilizationStr(stage) = Math.Max(UtilizationStr(stage), StressCheckRatio)
                    builder.Add_TwoParameterMaxComma(TextDecoder.Decode("Έλεγχος τασεων όπλισης στο πέρας της χάλκινης ταινίας 3", 61701), TextDecoder.Decode("= max(", 61319), TextDecoder.Decode("Έλεγχος τασεων όπλισης στο πέρας της χάλκινης ταινίας 3", 61701), TextDecoder.Decode("= max(", 61319), TextDecoder.Decode("Έλεγχος τασεων όπλισης στο πέρας της χάλκινης ταινίας 3", 61701), TextDecoder.Decode("", 61547), UtilizationStr(stage), TextDecoder.Decode("max(d1, d3)", 58654))
                End If
                ' The connection resistance is stored on the child support's Spacing field.
                ' ReturnMSEfaceConnectionStrength reads the class-level Spacing instead.
                ChildSupports(stage).Spacing = connectionResistance
            Else
                'CALCULATE THE SOILREINFORCEMENT CAPACITIES USING THE FEM METHOD
                '1. MSE INTEGRATED TABULAR PILE STRENGTH CALCULATION MODULE 

                SetSoilReinfSkinFrictionsAtEachNode(stage, section, boringData, project.Sleeves, codeSet, section.UseCustomLineMode, CBool(BinaryResources.GetInt(1)), project, ChildSupports(stage), builder, BinaryResources.GetInt(1))

                ' This first pass runs before any FEM forces are applied, so Pall and Pult are
                ' defined even when FemResults is absent.
                Pall(stage) = Math.Min(PallGEO(stage), PallSTR(stage))
                Pult(stage) = Math.Min(PultGEO(stage), PultSTR(stage))

                '2. MSE INTEGRATED SAP 2000 WALL PRESSURE CALCULATION MODULE
                If FemResults IsNot Nothing Then
                    ' Negating the minimum normal force turns a negative Nmin into a positive
                    ' force magnitude for the threshold test and the ratios below.
                    Dim Av_CableForces As Double = -FemResults(stage).Nmin
                    ' The index starts at a resource default and is replaced by the location of
                    ' the minimum TopNormal value only when the FEM force passes the threshold.
                    Dim CablesResultsAtMin As Integer = BinaryResources.GetInt(1)
                    If Av_CableForces > BinaryResources.GetDouble(8) Then
                        ' The index where TopNormal is smallest is used to look up the x and z
                        ' coordinates of that point.
                        CablesResultsAtMin = GeometryHelpers.Array_FindMinPoint(FemResults(stage).TopNormal)
                        ' The FEM force is stored in the child support's Exponent field. It is
                        ' scaled further only when a global multiplier applies.
                        ChildSupports(stage).Exponent = Av_CableForces
                        'Additional Cable Forces from the SAP 2000 Module
                        If codeSet.Cases(BinaryResources.GetInt(1)).UseGlobalMultiplierInParatie = True Or codeSet.Cases(BinaryResources.GetInt(1)).FEM_GlobalMultiplierMode > BinaryResources.GetInt(1) Then
                            ' When the load case asks for a global multiplier, either by its flag
                            ' or by a multiplier mode above the resource threshold, the stored
                            ' force is multiplied by F_DriveEarth.
                            ChildSupports(stage).Exponent *= codeSet.Cases(BinaryResources.GetInt(1)).F_DriveEarth
                        End If

                        ' The x coordinate of the minimum point is used to search the child
                        ' support's X/Y curve. Only the success of that lookup and the first Y
                        ' value decide whether the depth is updated.
                        Dim minX As Double = FemResults(stage).x(CablesResultsAtMin)
                        If GeometryHelpers.Find_VALatX(ChildSupports(stage).XValues, ChildSupports(stage).YValues, minX, foundValue, foundIndex) AndAlso ChildSupports(stage).YValues(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then

                            ' MaxDepth becomes the distance from (BaseOffset, Elevation) to the
                            ' FEM point: the root of the summed powered x and z offsets.
                            ChildSupports(stage).MaxDepth = Math.Sqrt((FemResults(stage).x(CablesResultsAtMin) - BaseOffset) ^ BinaryResources.GetDouble(11) + (FemResults(stage).z(CablesResultsAtMin) - Elevation) ^ BinaryResources.GetDouble(11))
                            'Observations at the earth pressure are also applied to the faces of the wall
                            'So we apply the anchor force
                            SetSoilReinfSkinFrictionsAtEachNode(stage, section, boringData, project.Sleeves, codeSet, section.UseCustomLineMode, CBool(BinaryResources.GetInt(1)), project, ChildSupports(stage), builder, BinaryResources.GetInt(1))

                            ' Pall and Pult are taken again after the repeated skin-friction pass,
                            ' so they reflect whatever capacities are stored after MaxDepth
                            ' changed.
                            Pall(stage) = Math.Min(PallGEO(stage), PallSTR(stage))
                            Pult(stage) = Math.Min(PultGEO(stage), PultSTR(stage))
                        End If
                    End If

                    ' These two ratios use the FEM force instead of AxialForces. When FemResults
                    ' is Nothing they are not refreshed and keep their earlier values.
                    If PallGEO(stage) > BinaryResources.GetDouble(8) Then
                        SubgradeReactions(stage) = Math.Abs(Av_CableForces / PallGEO(stage))
                    Else
                        SubgradeReactions(stage) = BinaryResources.GetDouble(88)
                    End If
                    If PallSTR(stage) > BinaryResources.GetDouble(8) Then
                        UtilizationStr(stage) = Math.Abs(Av_CableForces / PallSTR(stage))
                    Else
                        UtilizationStr(stage) = BinaryResources.GetDouble(88)
                    End If
                End If

                'MSE for connection with facing
                '-----------------------------------
                Dim SAP_ALL As Double = BinaryResources.GetDouble(237)
                'the Status fo the stress check is algway relative to the allowable forces
                If ChildSupports(stage).MinimumRatio >= SAP_ALL Then
                    ' The ratio compares the child support's MinimumRatio with a fixed resource
                    ' value. For example, 150 against 100 gives 1.5, which then competes in the
                    ' max with UtilizationStr.
                    Dim TotalJack_ALL As Double = ChildSupports(stage).MinimumRatio / SAP_ALL
                    ' The report gets the rounded MinimumRatio and then the resulting ratio,
                    ' before utilization is updated.
                    builder.Add_SimpleEqual(TextDecoder.Decode("Ομοιόμορφη Δύναμη Προεντατήρων A3:", 57484) & GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("Qa,", 62615), Math.Round(ChildSupports(stage).MinimumRatio, BinaryResources.GetInt(3)), TextDecoder.Decode(" επί της Εφελκυστικής Ικανότητας αυτής της Χαλύβδινης Ταινίας και Υπολογίζεται:", 59367))
                    builder.Add_FractionSimple(TextDecoder.Decode("Πληρωτικό Ποσοστό Υπαρκτής Προεντασης Σε Σχέση με το Εντατικό Ικανότητας", 59380), TextDecoder.Decode(" = ", 63064), "", GeometryHelpers.ConfigTextTwelve, TextDecoder.Decode("Qa,", 62615), "", "", TextDecoder.Decode("", 61166), "", "", "", Math.Round(TotalJack_ALL, BinaryResources.GetInt(2)), TextDecoder.Decode("max(d1, d3)", 58654))
                    ' As on the tabular path, utilization only grows here and is never lowered by
                    ' this check.
                    UtilizationStr(stage) = Math.Max(UtilizationStr(stage), TotalJack_ALL)
                    builder.Add_TwoParameterMaxComma(TextDecoder.Decode("Έλεγχος τασεων όπλισης στο πέρας της χάλκινης ταινίας 3", 61701), TextDecoder.Decode("= max(", 61319), TextDecoder.Decode("Έλεγχος τασεων όπλισης στο πέρας της χάλκινης ταινίας 3", 61701), TextDecoder.Decode("= max(", 61319), TextDecoder.Decode("Πληρωτικό Ποσοστό Υπαρκτής Προεντασης Σε Σχέση με το Εντατικό Ικανότητας", 59380), TextDecoder.Decode(" = ", 63064), UtilizationStr(stage), TextDecoder.Decode("", 61560))
                End If

                ' The connection resistance is computed exactly as on the tabular path. Here,
                ' though, it is saved to Spacing before the facing check rather than after.
                Dim connectionResistance As Double = BinaryResources.GetDouble(3)

                Select Case MSE_ConnectionStrengthType
                    Case ConnectionTypeZero
                    Case 1
                        'MSE (% Normalized To the strength of the reinforcement)
                        '------------------------------------------------------------
                        connectionResistance = PallSTR(stage) * MSE_ConnectionPercent / BinaryResources.GetDouble(88)
                        'Details
                        builder.Add_TwoParameterMultiply(TextDecoder.Decode("Η Αντίσταση της Σύνδεσης αυτής της Χαλύβδινης Ταινίας της ΟΙΚ αποτελεί ποσοστό ", 59592), TextDecoder.Decode("", 60089), Math.Round(MSE_ConnectionPercent, BinaryResources.GetInt(2)) & TextDecoder.Decode(" επί της Εφελκυστικής Ικανότητας αυτής της Χαλύβδινης Ταινίας και Υπολογίζεται:", 59367), "", TextDecoder.Decode("Qp", 62726), TextDecoder.Decode(" * ", 61000), Math.Round(connectionResistance, BinaryResources.GetInt(2)), project.GeneralInfo.b)
                    Case 2
                        'USER DETERMIND STRENGTH OF THE CONNECTION
                        '----------------------------------------------------------
                        connectionResistance = MSE_ConnectionStrengthUser * PallSTR(stage) / PultSTR(stage) * Spacing
                        'Details
                        builder.Add_FractionTwoByOne(TextDecoder.Decode("Η Αντίσταση της Σύνδεσης αυτής της Χαλύβδινης Ταινίας της ΟΙΚ αποτελεί ποσοστό ", 59592), TextDecoder.Decode("", 60089), TextDecoder.Decode("s * Qp", 63098), TextDecoder.Decode("s", 63194), "", TextDecoder.Decode("Qp", 62726), TextDecoder.Decode("A3 = ", 60533), "", TextDecoder.Decode("Qp", 62726), TextDecoder.Decode("", 62398), "", Math.Round(connectionResistance, BinaryResources.GetInt(2)), project.GeneralInfo.b)
                End Select
                ' The resistance is stored on the child support before the check, so it is saved
                ' even when the check below is skipped.
                ChildSupports(stage).Spacing = connectionResistance

                If connectionResistance > BinaryResources.GetDouble(8) Then

                    ' The force at the facing is the larger of the negated first two TopNormal
                    ' entries of the stage's FEM results. Unlike the tabular path, there is no
                    ' fallback when both are small.
                    Dim St_AttachToFace_AllowableForce_wall As Double = Math.Max(-FemResults(stage).TopNormal(BinaryResources.GetInt(1)), -FemResults(stage).TopNormal(BinaryResources.GetInt(0)))
                    builder.Add_SimpleEqual(TextDecoder.Decode("Επιτρεπόμενη Δύναμη Σύνδεσης A3:", 62921), TextDecoder.Decode("Qp,a3", 58276), Math.Round(St_AttachToFace_AllowableForce_wall, project.GeneralInfo.ai), project.GeneralInfo.b & TextDecoder.Decode("", 63080))

                    Dim StressCheckRatio As Double = St_AttachToFace_AllowableForce_wall / connectionResistance 'My Be changed!!!! if the multilayer FEM Calculations are applied ==> GetMax of each Layer
                    'Add To Description
                    builder.Add_FractionSimple(TextDecoder.Decode("Έλεγχος τασεων όπλισης στο πέρας της χάλκινης ταινίας 3", 61701), TextDecoder.Decode("", 61547), TextDecoder.Decode("Έλεγχος Φορτίου Εφλεσιμότητας Χαλύβδινης Ταινίας 3= ", 58722), TextDecoder.Decode("Qp,a3", 58276), TextDecoder.Decode("(3)", 60215), TextDecoder.Decode("", 60089), Math.Round(StressCheckRatio, BinaryResources.GetInt(2)), TextDecoder.Decode(" < pd1 || ok!", 60964))
                    ' The connection ratio is merged into utilization by taking the maximum, the
                    ' same rule as on the tabular path.
                    UtilizationStr(stage) = Math.Max(UtilizationStr(stage), StressCheckRatio)
                    builder.Add_TwoParameterMaxComma(TextDecoder.Decode("Έλεγχος τασεων όπλισης στο πέρας της χάλκινης ταινίας 3", 61701), TextDecoder.Decode("= max(", 61319), TextDecoder.Decode("Έλεγχος τασεων όπλισης στο πέρας της χάλκινης ταινίας 3", 61701), TextDecoder.Decode("= max(", 61319), TextDecoder.Decode("Έλεγχος τασεων όπλισης στο πέρας της χάλκινης ταινίας 3", 61701), TextDecoder.Decode("", 61547), UtilizationStr(stage), TextDecoder.Decode("max(d1, d3)", 58654))

                End If
            End If
#End Region
#End Region

            'the Stress Check of Each Step/Anchor Row is equal to the MAX Of the Axial and the Stripping Check
            StressCheck(stage) = Math.Max(SubgradeReactions(stage), UtilizationStr(stage))

        End Sub
        ''' <summary>
        ''' Recomputes the allowable facing connection strength for a stage from the stored
        ''' PallSTR/PultSTR, without writing to the report. It uses the same formulas as the
        ''' capacity sub, so it depends on that sub having filled the arrays for this stage.
        ''' </summary>
        Public Function ReturnMSEfaceConnectionStrength(ByRef stage As Integer) As Double
            'MSE Type
            Dim MSE_Anchor_Al As Double = BinaryResources.GetDouble(3)
            ' Connection types 1 and 2 match the capacity sub. Any other type, including
            ' ConnectionTypeZero, returns the resource default.
            Select Case MSE_ConnectionStrengthType
                Case 1
                    'MSE (% Normalized To the strength of the reinforcement)
                    '------------------------------------------------------------
                    MSE_Anchor_Al = PallSTR(stage) * MSE_ConnectionPercent / BinaryResources.GetDouble(88)
                ' Type 2 uses the class-level Spacing, so the result matches the capacity sub only
                ' while both read the same spacing value.
                Case 2
                    'USER DETERMIND STRENGTH OF THE CONNECTION
                    '----------------------------------------------------------
                    MSE_Anchor_Al = MSE_ConnectionStrengthUser * PallSTR(stage) / PultSTR(stage) * Spacing
                Case ConnectionTypeZero
            End Select
            Return MSE_Anchor_Al
        End Function
        ''' <summary>
        ''' Gives the ultimate counterpart of the facing connection strength. Type 1 uses PultSTR in
        ''' place of PallSTR.
        ''' </summary>
        Public Function ReturnMSEfaceConnectionStrengthULT(ByRef stage As Integer) As Double
            'MSE Type
            Dim MSE_Anchor_Al As Double = BinaryResources.GetDouble(3)
            Select Case MSE_ConnectionStrengthType
                Case 1
                    'MSE (% Normalized To the strength of the reinforcement)
                    '------------------------------------------------------------
                    MSE_Anchor_Al = PultSTR(stage) * MSE_ConnectionPercent / BinaryResources.GetDouble(88)
                ' The ultimate type-2 strength drops the PallSTR/PultSTR scaling. For example,
                ' user 50 and Spacing 1.5 give 75, while the allowable version with a ratio of 0.5
                ' gives 37.5.
                Case 2
                    'USER DETERMIND STRENGTH OF THE CONNECTION
                    '----------------------------------------------------------
                    MSE_Anchor_Al = MSE_ConnectionStrengthUser * Spacing
                Case ConnectionTypeZero
            End Select
            Return MSE_Anchor_Al
        End Function
        ''' <summary>
        ''' Passes each kind of surcharge for one stage to its placement routine, which writes into
        ''' stageArrays. Each kind is placed only when its collection holds more items than a
        ''' resource threshold. Train loads get two passes per train.
        ''' </summary>
        Public Shared Sub SetSoilReinforcementSurchargeVal(ByRef stageArrays As AnchorModule.StageArrays, ByRef stage As Integer, ByRef settings As StageListHelpers.StageSettings, ByRef wall As WallAnalysis.RetainingWall, ByRef section As SummaryTableBuilder.DesignSection, ByRef project As CountryLookup.ProjectModel, ByRef level As Double, ByRef solver As WallAnalysis.WallSolver, ByVal wallNo As Integer, ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef stepNo As Integer, ByRef isSeismic As Boolean, ByRef factor As Double, ByVal applyToWallFace As Boolean, ByRef loadIndex As Integer, ByVal includeAll As Boolean)
            'Calculate the Height of the Wall to be applied the Lateral Earthquake Surcharge
            Dim STREESS_WallHeight As Double = settings.WallTopActive - settings.WallBottomActive
            ' The active wall height is held at or above a resource floor, so the footing and
            ' building routines never receive a height below that floor.
            STREESS_WallHeight = Math.Max(STREESS_WallHeight, BinaryResources.GetDouble(9))

            '1) PLACE THE USER DEFINED SURCHARGES AT THE SHELL ELEMENTS SELECTED BY THE USER
            '--------------------------------------------------------------------------------------------------------
            If section.Surcharges.Count > BinaryResources.GetInt(1) Then
                'Transfer the Surcharges into the ShellObjects selected from the user
                SoilReinf_PlaceQy_Surcharges(stageArrays, section.Surcharges, stage, settings, wall, project, codeSet, stepNo, section, applyToWallFace, isSeismic, factor, includeAll)
            End If
            ' The flag for lateral effects on the wall face starts from one converted resource
            ' value and switches to another when applyToWallFace is set. It is passed only to the
            ' footing and building routines.
            Dim LateralEffect_ApplyToWallFace As Boolean = CBool(BinaryResources.GetInt(0))
            If applyToWallFace Then LateralEffect_ApplyToWallFace = CBool(BinaryResources.GetInt(1))
            ' Line footings are placed against the wall's X/Y geometry and soil layers, using the
            ' clamped height.
            If project.Footings.Count > BinaryResources.GetInt(1) Then
                SoilReinf_LineFootingsSur(stage, stageArrays, project.Footings, solver, wall.X, wall.Y, settings, section.ProjectInfo.UnitSystem, soilLayers, section, codeSet, wall, project, STREESS_WallHeight, LateralEffect_ApplyToWallFace)
            End If
            ' Building foundation elements follow the same pattern as footings, with the same
            ' clamped height and face flag.
            If project.FoundationElements.Count > BinaryResources.GetInt(1) Then
                SoilReinf_BuildingsSur(stage, project.FoundationElements, stageArrays, solver, wall.X, wall.Y, settings, section.ProjectInfo.UnitSystem, soilLayers, section, codeSet, wall, project, STREESS_WallHeight, LateralEffect_ApplyToWallFace)
            End If
            ' The loop variable is declared outside the loop and reused for each train in the
            ' section.
            Dim train As RailwayModel.TrackConfiguration
            ' For each train, the embankment surcharge on the ground is placed first, then the
            ' track stage line loads. Both calls get the same stage, step, load index and seismic
            ' factor.
            If section.Trains.Count > BinaryResources.GetInt(1) Then
                'Set Moving Surcharges
                For Each train In section.Trains
                    'Return the Normal Surchage give on the ground surface 
                    TrainTrackLoadModule.TrainLoadCalculator.PlaceTrainEmbankmentLoadOnSoilReinf(train, stageArrays, stage, solver, settings, wallNo, section, codeSet, stepNo, loadIndex, isSeismic, factor, CBool(BinaryResources.GetInt(1)), Nothing, BinaryResources.GetInt(1), soilLayers, wall, BinaryResources.GetDouble(9), Nothing, project, applyToWallFace)
                    'Set Each Train Load Override ...
                    TrainTrackLoadModule.TrainLoadCalculator.PlaceTrainTrackStageLoadsOnSoilReinfLine(train, stageArrays, stage, solver, settings, wallNo, section, codeSet, stepNo, loadIndex, isSeismic, factor, CBool(BinaryResources.GetInt(1)), Nothing, BinaryResources.GetInt(1), soilLayers, wall, BinaryResources.GetDouble(9), Nothing, project, applyToWallFace)
                Next
            End If

        End Sub

    End Class
End Module
