Partial Module SectionPropertyQueries


#Region "Revised FHWA Import Methods - Enhanced for Proper Boring Matching"

    ''' <summary>
    ''' REVISED: Enhanced FHWA import method that matches piles with borings
    ''' </summary>
    ''' <param name="dbFHWA">FHWA data containing piles and borings</param>
    ''' <param name="Model">Target model to populate</param>
    ''' <param name="Deepdb">Database manager for borings and other data</param>
    Private Sub ImportPilesFromFHWARevised(ByVal dbFHWA As FhwaProject, ByRef Model As CountryLookup.ProjectModel, ByVal Deepdb As ProjectRepository)
        ' A null project, null pile list or empty list returns at once and leaves Model untouched.
        If dbFHWA Is Nothing OrElse dbFHWA.Piles Is Nothing OrElse dbFHWA.Piles.Count = 0 Then
            Return
        End If

        ' Failures outside the per-pile handler are wrapped with a message and rethrown, with the
        ' original as the inner exception.
        Try
            'STEP 1: Initialize tracking variables
            Dim iAssigned_Boring As Integer = -1
            ' Passed by reference to the pile and section builders, which may change it.
            Dim iAssigned_NonHelicalSection As Integer = -1
            ' ReDim Preserve to index 0 leaves one design section (keeping the existing first
            ' one), so the pile loop fills slot 0 first and grows the array as it goes.
            ReDim Preserve Model.DesignSections(0)

            'Create temporary loading list
            Dim tLoads As New List(Of UnitConversions.PressureProfile)

            Dim prevKH As Nullable(Of Double) = dbFHWA.ProjectInfo.SiteElevation
            If prevKH IsNot Nothing Then
                Dim uCP As Nullable(Of Double) = FieldConverter.ConvertFHWAFieldToDeepFND(dbFHWA.ProjectInfo.SiteElevation, "in", "ft")

                If uCP IsNot Nothing Then
                    Dim nCP As Double = uCP



                End If


            End If

            'ENHANCED BORING HANDLING
            If Model.Borings.Count = 1 Then
                ' With a single boring, a second one named "Bor-1" is added, so the index 1 that
                ' the section builder and the fallback below use exists.
                Dim iBoring As New BoringHelpers.Boring(False, False)
                iBoring.Name = "Bor-1"

                ' Layer index 1 is written, so only a boring with at least two layers gets the Ko
                ' value.
                If iBoring.Layers.Count > 1 Then


                    iBoring.Layers.Item(1).Ko = 1.3

                End If

                Model.Borings.Add(iBoring)
            End If

            'PROCESS EACH PILE 
            For Each iPile In dbFHWA.Piles

                ' Incremented before the Try, so a pile that fails still uses up its slot: the
                ' first pile uses 0 and the second uses 1 whatever happened to the first.
                iAssigned_Boring += 1

                Try
                    'STEP 5B: Create pile from FHWA data
                    Dim newPile As MOD_PileClass.Pile = CreatePileFromFHWAFixed(iPile, dbFHWA, iAssigned_NonHelicalSection)

                    ' CreatePileFromFHWAFixed returns Nothing on failure, and such a pile gets no
                    ' design section.
                    If newPile IsNot Nothing Then

                        Dim iNHS As List(Of Object) = ImportFHWAPileNonHelicalSectionFixed(Model, iPile, newPile, Model.Borings(1), iAssigned_NonHelicalSection)
                        ' startNH is the last index before this pile's sections are added and
                        ' endNH the last one after, so endNH - startNH is how many were added; for
                        ' example 5 entries before and 3 added give 4 and 7, and the new indices
                        ' are 5 to 7.
                        Dim startNH As Integer = CountryLookup.NonHelicalSections().Count - 1
                        CountryLookup.NonHelicalSections().AddRange(iNHS)
                        Dim endNH As Integer = CountryLookup.NonHelicalSections().Count - 1
                        ' Same value as endNH: the index of the newest section.
                        Dim iNH As Integer = CountryLookup.NonHelicalSections().Count - 1


                        newPile.MyPile.X = 0
                        Dim acts As Double = 0
                        ' A single section spans the whole fixed length, from 0 to Lfix.
                        If (endNH - startNH = 1) Then
                            Dim Section1 As New HelixPile.Lsection(1, 0)
                            Section1.LowerBound = 0.0
                            Section1.UpperBound = newPile.MyPile.Lfix
                            Section1.Increment = newPile.MyPile.Lfix
                            Section1.NonHelicalIndex = iNH

                            newPile.MyPile.Li.Add(Section1)
                        Else
                            Dim ACT_L As Double = 0
                            Dim dLi As Double = newPile.MyPile.Y
                            Dim isTampered As Boolean = False

                            ' A steel pile with three new sections gets two length sections: an
                            ' upper one on index endNH - 1 and a tip one on endNH.
                            If iPile.PileType?.ToUpper = "STEEL" AndAlso (endNH - startNH = 3) Then
                                ' dLi is the tip length, kept between 0.3 and 30.48: Lfix 20 gives
                                ' 19.7 (upper 0 to 0.3, tip 0.3 to 20), Lfix 40 gives 30.48 (upper
                                ' 0 to 9.52), and Lfix 0.5 gives 0.3 (upper 0 to 0.2).
                                dLi = Math.Min(30.48, Math.Max(0.3, newPile.MyPile.Lfix - 0.3)) 'zero is not admissable as length of a section 

                                isTampered = True
                                Console.WriteLine(String.Format("AVOIDING INTRODUCING A TAMPERED SECTION AT PILE TIP SINCE BOTTOM CLEAN OUT WAS USED ---dLi= {0} --Tamped= {1}", dLi, isTampered))

                                'INTRODUCING 3 SECTIONS 

                                Dim indexBC As Integer = endNH - 1
                                Dim secBC As New HelixPile.Lsection(1, 0)
                                secBC.LowerBound = ACT_L
                                secBC.UpperBound = ACT_L + newPile.MyPile.Lfix - dLi
                                secBC.Increment = secBC.UpperBound - secBC.LowerBound
                                secBC.NonHelicalIndex = indexBC

                                newPile.MyPile.Li.Add(secBC)

                                ' Moves ACT_L to the top of the tip section, so the two sections
                                ' join with no gap.
                                ACT_L += newPile.MyPile.Lfix - dLi

                                Dim secMidTip As New HelixPile.Lsection(1, 0)
                                secMidTip.LowerBound = ACT_L
                                secMidTip.UpperBound = newPile.MyPile.Lfix
                                secMidTip.Increment = secMidTip.UpperBound - secMidTip.LowerBound
                                secMidTip.NonHelicalIndex = endNH
                                secMidTip.IsTampered = True
                                newPile.MyPile.Li.Add(secMidTip)

                            ElseIf iPile.PileType?.ToUpper = "CASED" AndAlso endNH - startNH = 3 Then ' Different for benchmark

                                ' The cased tip is kept between 0.3 and 0.6: Lfix 10 gives an
                                ' upper section from 0 to 9.4 and a tip from 9.4 to 10.
                                dLi = Math.Min(0.6, Math.Max(0.3, newPile.MyPile.Lfix - 0.3)) 'zero is not admissable as length of a section 

                                isTampered = True
                                Console.WriteLine(String.Format("AVOIDING INTRODUCING A TAMPERED SECTION AT PILE TIP SINCE BOTTOM CLEAN OUT WAS USED ---dLi= {0} --Tamped= {1}", dLi, isTampered))

                                'INTRODUCING 3 SECTIONS 

                                Dim indexBC As Integer = endNH - 1
                                Dim secBC As New HelixPile.Lsection(1, 0)
                                secBC.LowerBound = ACT_L
                                secBC.UpperBound = ACT_L + newPile.MyPile.Lfix - dLi
                                secBC.Increment = secBC.UpperBound - secBC.LowerBound
                                secBC.NonHelicalIndex = indexBC

                                newPile.MyPile.Li.Add(secBC)

                                ACT_L += newPile.MyPile.Lfix - dLi

                                Dim secMidTip As New HelixPile.Lsection(1, 0)
                                secMidTip.LowerBound = ACT_L
                                secMidTip.UpperBound = newPile.MyPile.Lfix
                                secMidTip.Increment = secMidTip.UpperBound - secMidTip.LowerBound
                                secMidTip.NonHelicalIndex = endNH
                                secMidTip.IsTampered = True
                                newPile.MyPile.Li.Add(secMidTip)

                            ElseIf iPile.PileType?.ToUpper = "DRILLED" AndAlso endNH - startNH = 3 Then 'Different for benchmark

                                ' A drilled pile always gets a 0.3 tip; with Lfix 15 the upper
                                ' section runs from 0 to 14.7.
                                dLi = 0.3
                                isTampered = False
                                Console.WriteLine(String.Format("AVOIDING INTRODUCING A TAMPERED SECTION AT PILE TIP SINCE BOTTOM CLEAN OUT WAS USED ---dLi= {0} --Tamped= {1}", dLi, isTampered))

                                'INTRODUCING 3 SECTIONS 

                                Dim indexBC As Integer = endNH - 1
                                Dim secBC As New HelixPile.Lsection(1, 0)
                                secBC.LowerBound = ACT_L
                                secBC.UpperBound = ACT_L + newPile.MyPile.Lfix - dLi
                                secBC.Increment = secBC.UpperBound - secBC.LowerBound
                                secBC.NonHelicalIndex = indexBC

                                newPile.MyPile.Li.Add(secBC)

                                ACT_L += newPile.MyPile.Lfix - dLi

                                'TIP

                                Dim secMidTip As New HelixPile.Lsection(1, 0)
                                secMidTip.LowerBound = ACT_L
                                secMidTip.UpperBound = newPile.MyPile.Lfix
                                secMidTip.Increment = secMidTip.UpperBound - secMidTip.LowerBound
                                secMidTip.NonHelicalIndex = endNH
                                secMidTip.IsTampered = True
                                newPile.MyPile.Li.Add(secMidTip)


                            Else
                                ' The new sections are laid from the top down, newest index first,
                                ' each one MyPile.Y long: with two sections and Y = 5, index endNH
                                ' spans 0 to 5 and endNH - 1 spans 5 to 10. If no section was
                                ' added, the loop does not run.
                                For [iN] As Integer = endNH To startNH + 1 Step -1


                                    Dim iSection As New HelixPile.Lsection(1, 0)

                                    iSection.LowerBound = ACT_L
                                    iSection.UpperBound = ACT_L + dLi

                                    iSection.Increment = iSection.UpperBound - iSection.LowerBound

                                    iSection.NonHelicalIndex = [iN]
                                    newPile.MyPile.Li.Add(iSection)

                                    ACT_L += dLi
                                Next


                            End If

                            ' This overrides the flag set on the tip above with isTampered: steel
                            ' and cased tips keep True, while drilled tips and the last section of
                            ' the loop end up False.
                            If newPile.MyPile.Li.Count > 1 Then

                                newPile.MyPile.Li.Item(newPile.MyPile.Li.Count - 1).IsTampered = isTampered
                            End If

                            ' acts is how far the summed sections pass the fixed length: three
                            ' sections of 5 against Lfix 12 give 3. In the three-section branches
                            ' ACT_L stops at Lfix - dLi, so acts stays 0.
                            If ACT_L >= newPile.MyPile.Lfix Then acts = ACT_L - newPile.MyPile.Lfix

                        End If

                        'Ensure DesignSections array has capacity
                        If iAssigned_Boring > Model.DesignSections.GetUpperBound(0) Then
                            ' The slot index rises by one per pile, so the array is grown before
                            ' that slot is read.
                            SummaryTableBuilder.ADD_DesignSection(Model.DesignSections, False)
                        End If

                        'STEP 5E: Get the pre-initialized pile section
                        Dim pile As SummaryTableBuilder.DesignSection = Model.DesignSections(iAssigned_Boring)

                        ProjectInfoHelper.CopyProjectInfoLocationData(Model.GeneralInfo, pile.ProjectInfo)
                        ProjectInfoHelper.CopyProjectInfoLocationData(Model.GeneralInfo, pile.Geometry)


                        'STEP 5F: Configure pile using existing method
                        ConfigureFHWADesignSectionFixed(pile, iPile, dbFHWA, newPile, acts)

                        'STEP 5G: Link load tests (existing method)
                        LinkFHWALoadTestsToFoundationFixed(pile, iPile, dbFHWA.Tests)

                        'ESTABLISH BORING ASSOCIATION - ENHANCED METHOD

                        'Try boring association with database connection (Enhanced method)
                        Try
                            Using conn = Deepdb.Database.CreateConnection()
                                conn.Open()
                                ' Each pile opens its own connection, disposed after the
                                ' assignment, and the chosen boring index comes from
                                ' AssignExplorationToFoundation.
                                pile.BoringIndex = AssignExplorationToFoundation(conn, pile, iPile, Model.Borings, Model.CptRecords, iAssigned_Boring, Deepdb)
                            End Using
                        Catch dbEx As Exception
                            Console.WriteLine(String.Format("Database boring association failed for pile {0}: {1}", iPile.PileGroup, dbEx.Message))


                            ' The fallback keeps the index between 1 and Count - 1: with 3
                            ' borings, pile slot 4 gives 2 and slot 0 gives 1, so boring 0 is
                            ' never chosen here.
                            pile.BoringIndex = Math.Max(1, Math.Min(iAssigned_Boring + 1, Model.Borings.Count - 1))
                        End Try


                        ' A boring whose name marks it as a CPT sounding gets its CPT record
                        ' looked up by name, but only when no CPT index was assigned yet (a
                        ' negative index).
                        If Model.Borings(pile.BoringIndex).Name.StartsWith(pyEnums.CPT_PREFIX) Then

                            If pile.CPTindex < 0 Then

                                Dim Cindex As Integer = CptAnalysis.CptSounding.ReturnIndexFromName(Model.CptRecords, Model.Borings(pile.BoringIndex).Name, True)
                                pile.CPTindex = Cindex

                            End If


                        End If


                        'MOVE BORING LOCATION
                        If pile.Stages(0).LeftSurface(0).Y <> Model.Borings(pile.BoringIndex).Layers(1).EL Then

                            Dim diff_Y As Double = pile.Stages(0).LeftSurface(0).Y - Model.Borings(pile.BoringIndex).Layers(1).EL

                            SummaryTableBuilder.Move_Boring(Model.Borings(pile.BoringIndex), 0, diff_Y)

                        End If

                        For Each iStage In pile.Stages

                            ' The water data is reset to zero only when the ground surface lies
                            ' both below the water level and below zero.
                            If iStage.LeftSurface(0).Y < iStage.WaterData.Z AndAlso iStage.LeftSurface(0).Y < 0 Then

                                iStage.WaterData.Z = 0
                                iStage.WaterData.PrimaryValue = 0

                            End If
                        Next


                        'STEP 5H: Set bottom elevation
                        Dim bot_Absolute As Double = Model.Borings(pile.BoringIndex).ReturnBottomElevation(pile.ProjectInfo.Bottom)

                        bot_Absolute = Math.Min(bot_Absolute, pile.Anchors3(0).MyPile.Z - pile.Anchors3(0).MyPile.Lfix)

                        bot_Absolute = bot_Absolute - 0.5

                        'CAUTION: bottom is not relative to surface: instead it is effective
                        pile.ProjectInfo.Bottom = bot_Absolute
                        pile.Geometry.Bottom = bot_Absolute
                        pile.GroundProfile.Ymin = bot_Absolute

                        'set option to use equations to build pile-soil springs
                        pile.SPTindex = -1 '<0 is false i.e. parameters are supplied as input
                        pile.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT = False 'UNDRAINED soil SHEAR STRENGTH will be supplied as input
                        pile.Stages(0).GeneralInfo.SoilFrictionFromSPT = 0 'SOIL FRICTION ANGLE will be supplied as input
                        pile.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT = False

                        If Model.SptRecords.Count > 0 Then

                            'check if a matching sounding exists in the database
                            Dim iSPT_Match As Integer = SptAnalysis.BoringRecord.ReturnIndexFromName(Model.SptRecords, Model.Borings(pile.BoringIndex).Name, True)

                            ' Only an index above zero counts as a match.
                            If iSPT_Match > 0 Then

                                pile.SPTindex = iSPT_Match

                                'setting the indices up for the SPT -MODEL 
                                pile.Stages(0).GeneralInfo.Soil_EstimateE_FromSPT = True
                                pile.Stages(0).GeneralInfo.Soil_EstimateSu_FromSPT = True 'CAREFUL this flags the soil to compute su based on SPT instead of soil strength 
                                pile.Stages(0).GeneralInfo.SoilFrictionFromSPT = 1


                            End If

                        End If

                    End If

                Catch pileEx As Exception
                    ' The pile is logged and the loop moves on; its slot index stays used.
                    Console.WriteLine(String.Format("Error processing pile {0}: {1}", iPile.PileGroup, pileEx.Message))
                    'Continue processing other piles
                End Try

            Next

            'PILE SETTLEMENT CRITERIA
            If CodeTables.PileSettlementCriteria IsNot Nothing Then


                ' An existing criteria array is cut to one entry, replaced by a Davisson criterion
                ' built with the argument 3.
                ReDim Preserve CodeTables.PileSettlementCriteria(0)
                CodeTables.PileSettlementCriteria(0) = New FailureCriteria.CriterionSettings

                CodeTables.PileSettlementCriteria(0).SetFrom_Davisson(3)

            End If

        Catch ex As Exception
            Throw New Exception(String.Format("Error in enhanced pile import: {0}", ex.Message), ex)
        End Try
    End Sub

    ''' <summary>
    ''' Create pile analysis object from FHWA pile data with enhanced error handling
    ''' </summary>
    Private Function CreatePileFromFHWAFixed(ByVal sourcePile As PileRecord, ByVal dbFHWA As FhwaProject, ByRef v As Integer) As MOD_PileClass.Pile
        ' Builds the analysis pile. The name is the pile group or "Pile_" plus the pile number,
        ' and the geometry, installation, position and construction setters run in that order.
        ' Failures in the code lookups are ignored so the pile is still returned; any other
        ' failure logs and returns Nothing.
        Dim final_pile As New MOD_PileClass.Pile
        Try

            'Basic identification
            final_pile.MyPile.Name = If(String.IsNullOrEmpty(sourcePile.PileGroup),
                               String.Format("Pile_{0}", sourcePile.PileNumber),
                               sourcePile.PileGroup)

            'populate step tapered object
            If sourcePile.PileType?.ToUpper = "TAPERED" Then

                ' Runs before the setters, so any taper fields they read from sourcePile already
                ' hold the values from ExtraData.
                PopulateStepTaperProperties(sourcePile)

            End If

            SetFHWAPileGeometryFixed(final_pile, sourcePile)
            SetFHWAPileInstallationMethod(final_pile, sourcePile)
            SetFHWAPilePositionFixed(final_pile, sourcePile, dbFHWA)
            SetFHWAConstructionDetails(final_pile, sourcePile)

            ' Both stage arrays are sized to index 0, giving the one stage that IsActive(0) refers
            ' to.
            final_pile.MyPile.Redim_Support_Nstages(0)
            final_pile.Redim_ResultsNstages(0, False)

            'Configuration settings
            final_pile.MyPile.IsActive(0) = True
            final_pile.MyPile.kUnbraced = 0.3
            final_pile.MyPile.Angle = 0

            'Pile type configuration with error handling
            Try
                ' Each lookup maps a text code of the FHWA pile to a constant; the first one that
                ' throws skips the rest.
                final_pile.MyPile.DeepFoundationTypeCode = CodeTables.WorkHandler.GetDeepFoundationTypeConstant(sourcePile.PileType)
                final_pile.MyPile.PileTipTreatment = MOD_Helical.Helical_Pile.GetPileTipTreatmentFromCode(sourcePile.Tip)
                final_pile.MyPile.BottomCleanOutMethod = CodeTables.WorkHandler.GetBottomCleanOutConstant(sourcePile.BottomCleanOutMethod)
                final_pile.MyPile.ConcretePlacementMethod = MOD_Helical.Helical_Pile.GetConstructionMethodConstant(sourcePile.Hammer)

            Catch propEx As Exception
                ' Continue with pile creation even if some settings fail

            End Try

            Return final_pile

        Catch ex As Exception
            Console.WriteLine(String.Format("Error in CreatePileFromFHWAFixed for {0}: {1}", sourcePile.PileGroup, ex.Message))
            Return Nothing
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Copies step-taper values from ExtraData into fields of the PileRecord itself. Each key is
    ''' optional and missing or null entries leave the field unchanged; any exception is logged and
    ''' not rethrown.
    ''' </summary>
    Private Sub PopulateStepTaperProperties(sourcePile As PileRecord)

        If sourcePile.ExtraData IsNot Nothing Then


            Try


                If sourcePile.ExtraData.ContainsKey("TaperStep_distance_last_section") AndAlso
                     sourcePile.ExtraData("TaperStep_distance_last_section") IsNot Nothing Then

                    Dim nVal As Object = sourcePile.ExtraData("TaperStep_distance_last_section")
                    ' TypeOf matches only a boxed Double; Single, Integer or text values go
                    ' through the string path.
                    If TypeOf nVal Is Double Then
                        'driven >> casting to double  can be done
                        sourcePile.ConcreteGrade = CType(nVal, Double)
                    Else
                        Dim nStr As String = nVal.ToString()

                        ' TryParse sets the field to 0 when the text does not parse ("abc" gives
                        ' 0, "12.5" gives 12.5), and it reads with the current culture.
                        Dim parsedOk As Boolean = Double.TryParse(nStr, sourcePile.ConcreteGrade)
                    End If

                End If

                If sourcePile.ExtraData.ContainsKey("TaperStep_length_standard") AndAlso
                     sourcePile.ExtraData("TaperStep_length_standard") IsNot Nothing Then

                    Dim nVal As Object = sourcePile.ExtraData("TaperStep_length_standard")
                    If TypeOf nVal Is Double Then
                        'driven >> casting to double  can be done
                        sourcePile.Slump = CType(nVal, Double)
                    Else
                        Dim nStr As String = nVal.ToString()

                        Dim parsedOk As Boolean = Double.TryParse(nStr, sourcePile.Slump)
                    End If

                End If


                If sourcePile.ExtraData.ContainsKey("Base_Diameter") AndAlso
                     sourcePile.ExtraData("Base_Diameter") IsNot Nothing Then

                    ' The base diameter is kept as text, not parsed.
                    sourcePile.Reinforcement = sourcePile.ExtraData("Base_Diameter").ToString

                End If

                If sourcePile.ExtraData.ContainsKey("ShaftToTipDiameterDifference") AndAlso
                     sourcePile.ExtraData("ShaftToTipDiameterDifference") IsNot Nothing Then

                    Dim nVal As Object = sourcePile.ExtraData("ShaftToTipDiameterDifference")
                    If TypeOf nVal Is Double Then
                        'driven >> casting to double  can be done
                        sourcePile.Pressure = CType(nVal, Double)
                    Else
                        Dim nStr As String = nVal.ToString()

                        Dim parsedOk As Boolean = Double.TryParse(nStr, sourcePile.Pressure)
                    End If

                End If

                If sourcePile.ExtraData.ContainsKey("ST_Length_top") AndAlso
                     sourcePile.ExtraData("ST_Length_top") IsNot Nothing Then

                    Dim nVal As Object = sourcePile.ExtraData("ST_Length_top")
                    If TypeOf nVal Is Double Then
                        'driven >> casting to double  can be done
                        sourcePile.Rate = CType(nVal, Double)
                    Else
                        Dim nStr As String = nVal.ToString()

                        Dim parsedOk As Boolean = Double.TryParse(nStr, sourcePile.Rate)
                    End If

                End If


                If sourcePile.ExtraData.ContainsKey("ST_Length_mid") AndAlso
                     sourcePile.ExtraData("ST_Length_mid") IsNot Nothing Then

                    Dim nVal As Object = sourcePile.ExtraData("ST_Length_mid")
                    If TypeOf nVal Is Double Then
                        'driven >> casting to double  can be done
                        sourcePile.Depth5 = CType(nVal, Double)
                    Else
                        Dim nStr As String = nVal.ToString()

                        Dim parsedOk As Boolean = Double.TryParse(nStr, sourcePile.Depth5)
                    End If


                End If


                If sourcePile.ExtraData.ContainsKey("ST_Length_bottom") AndAlso
                     sourcePile.ExtraData("ST_Length_bottom") IsNot Nothing Then

                    Dim nVal As Object = sourcePile.ExtraData("ST_Length_bottom")
                    If TypeOf nVal Is Double Then
                        'driven >> casting to double  can be done
                        sourcePile.Weight = CType(nVal, Double)
                    Else
                        Dim nStr As String = nVal.ToString()

                        Dim parsedOk As Boolean = Double.TryParse(nStr, sourcePile.Weight)
                    End If

                End If

                ' Printed after the copy, so the log shows the field values as they now stand,
                ' including ones left unchanged.
                Console.WriteLine("The following values for the STEP-TAPER PILE WAS SET:")


                Console.WriteLine(String.Format("TP-LastSectionDistance-ST-L_bot= {0} (m)", sourcePile.ConcreteGrade))
                Console.WriteLine(String.Format("TP-LengthtanperSection-ST-L_mid= {0} (m)", sourcePile.Slump))
                Console.WriteLine(String.Format("BaseDiameter-Hpile_cm.X= {0} cm ", sourcePile.Reinforcement))
                Console.WriteLine(String.Format("TaperHead-ST-L_to= {0}", sourcePile.Rate))
                Console.WriteLine(String.Format("TaperBottom-ST-DL_bot= {0}", sourcePile.Weight))


            Catch ex As Exception

                Console.WriteLine(String.Format("ERROR: SETTING UP THE STEP-TAPER PILE FAILED WITH MESSAGE: {0}", ex.Message))

            End Try

        End If

    End Sub

End Module

Partial Module SectionPropertyQueries

    ' The pieces of this module's FHWA import that its callers name and that no file of the module
    ' held: they follow MOD_ImportFHWAdatabase's routines of the same names and roles, on this
    ' module's records (ProjectInfo2, PileRecord) and section builders.

    ''' <summary>The SQL of the project lists; the state is a parameter.</summary>
    Private NotInheritable Class SQL
        Public NotInheritable Class FoundationModel
            ''' <summary>
            ''' The name of the parameter used in SELECT_PROJECTS_BY_STATE; the two must stay equal.
            ''' </summary>
            Public Const PARAM_STATE As String = "@State"
            Public Const SELECT_PROJECTS As String = "SELECT * FROM Project ORDER BY PK"
            Public Const SELECT_PROJECTS_BY_STATE As String = "SELECT * FROM Project WHERE State = @State ORDER BY PK"
        End Class
    End Class

    ' The units that the load-test readings are converted to: forces in kN, movements in m.
    Private Const UNIT_KN As String = "kN"
    Private Const UNIT_M As String = "m"

    ''' <summary>Boring names that carry this prefix are CPT soundings, as the FHWA import names them.</summary>
    Private NotInheritable Class pyEnums
        ''' <summary>
        ''' Matched with StartsWith in the pile import, which is case-sensitive, so "cpt-1" does not
        ''' count.
        ''' </summary>
        Public Const CPT_PREFIX As String = "CPT"
    End Class

    ''' <summary>A converted FHWA field: the category and the field names FieldConverter keys on.</summary>
    Private Class FhwaField
        Public ReadOnly Name As String
        Public ReadOnly MainField As String
        Public ReadOnly SecondField As String
        ''' <summary>
        ''' SecondField defaults to empty for fields that need only one name.
        ''' </summary>
        Public Sub New(ByVal Name As String, ByVal MainField As String, Optional ByVal SecondField As String = "")
            Me.Name = Name
            Me.MainField = MainField
            Me.SecondField = SecondField
        End Sub
    End Class

    ' The coordinates of a foundation (longitude as X, latitude as Y) and its concrete strength and
    ' modulus, under the category and field names the other conversions of the module use.
    Private ReadOnly fhwaX As New FhwaField("Coordinate", "Longitude")
    Private ReadOnly fhwaY As New FhwaField("Coordinate", "Latitude")
    Private ReadOnly fhwaConcrete As New FhwaField("Strength", "SectionFC", "Ec")

    ''' <summary>An exploration assigned to the foundation under a structure name.</summary>
    Private Function MatchesCodeA(ByVal Record As BoringRecord) As Boolean
        ' Null and empty notes both give False.
        Return Not String.IsNullOrEmpty(Record.SampleNote)
    End Function

    ''' <summary>An exploration assigned to the foundation under a label of its own.</summary>
    Private Function MatchesCodeB(ByVal Record As BoringRecord) As Boolean
        Return Not String.IsNullOrEmpty(Record.SampleLabel)
    End Function

    ''' <summary>
    ''' Fills the project information from the FHWA project: the name is the project number (four
    ''' digits) and the client's name; the address, city, state and country go to the author,
    ''' comments, remarks and reference (USA where none is given); the site's latitude and
    ''' longitude go to the map reference.
    ''' </summary>
    Private Sub SetProjectInfoFromFHWA(ByVal projectInfo As ProjectInfo2, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
        ' "D4" pads to four digits without cutting longer numbers: 42 gives "0042: " plus the
        ' client, and 12345 stays "12345".
        MyI.Name = projectInfo.ProjectNumber.ToString("D4") & ": " & projectInfo.Client
        MyI.Description = projectInfo.Description
        If Not projectInfo.Title Is Nothing Then
            ' Appended after the description, so a null description gives just " Title: ..." here.
            MyI.Description = MyI.Description & " Title: " & projectInfo.Title
        End If
        MyI.Engineer = projectInfo.Engineer
        MyI.UnitSystem = projectInfo.UnitSystem
        MyI.Author = projectInfo.Address
        MyI.Comments = projectInfo.City
        MyI.Remarks = projectInfo.Province
        MyI.Reference = projectInfo.Country
        ' A null or empty country both become "USA".
        If String.IsNullOrEmpty(MyI.Reference) Then MyI.Reference = "USA"
        ' The year as text, or empty when there is no report date.
        MyI.MyYear = If(projectInfo.ReportDate.HasValue, projectInfo.ReportDate.Value.Year.ToString(), "")
        ' The parse writes straight into the shared map reference; text that does not parse sets
        ' it to 0.
        If Not projectInfo.Latitude Is Nothing Then Double.TryParse(projectInfo.Latitude, MOD_3D_Project.Project3D.MapRef.RefLatitude)
        If Not projectInfo.Longitude Is Nothing Then Double.TryParse(projectInfo.Longitude, MOD_3D_Project.Project3D.MapRef.RefLongitude)
        ' Nulls copied from the source are turned into empty strings only after all fields are
        ' set.
        If MyI.Comments Is Nothing Then MyI.Comments = ""
        If MyI.Remarks Is Nothing Then MyI.Remarks = ""
        If MyI.Author Is Nothing Then MyI.Author = ""
        If MyI.Engineer Is Nothing Then MyI.Engineer = ""
        If MyI.Description Is Nothing Then MyI.Description = ""
    End Sub

    ''' <summary>
    ''' The non-helical sections of an FHWA pile, by its pile type: steel H, steel tube, drilled
    ''' shaft (with its expanded base for FC), auger cast, timber, square, octagonal, hollow
    ''' cylinder, monotube and step taper sections; the default concrete section for any other type
    ''' and when a builder fails. Only the steel H pile is unplugged at its tip.
    ''' </summary>
    Private Function ImportFHWAPileNonHelicalSectionFixed(ByRef Model As CountryLookup.ProjectModel, ByVal foundation As PileRecord, ByRef pile As MOD_PileClass.Pile, ByRef b As BoringHelpers.Boring, ByRef iConc As Integer) As List(Of Object)
        ' Every pile starts with plug condition 1; only the "SH" case changes it. A null pile type
        ' matches no code and gets the default concrete section.
        Dim sections As New List(Of Object)()
        pile.MyPile.PileTipPlugCondition = 1
        Try
            ' ToUpper makes the type code case-insensitive: "sh" and "SH" choose the same builder.
            Select Case foundation.PileType?.ToUpper()
                Case "SH"
                    AddSection(sections, CreateSteelHPileSection(foundation, 2))
                    pile.MyPile.PileTipPlugCondition = 0
                Case "SPC", "SPO", "CMP", "M"
                    AddSections(sections, CreateMonotubeSections(foundation, 2, iConc, Model))
                Case "BC", "MI"
                    AddSection(sections, CreateDrilledShaftSection(Model, foundation, 2, iConc))
                Case "FC"
                    ' The "FC" base copies the shaft section with its height times 2.75, rounded
                    ' to 3 decimals: 0.9 gives 2.475. The area is then recomputed from the new
                    ' section.
                    Dim drillSection = CreateDrilledShaftSection(Model, foundation, 2, iConc)
                    If drillSection IsNot Nothing Then
                        AddSection(sections, drillSection)
                        Dim expandedBase As New SectionModule.ConcreteSection(0)
                        drillSection.Copy(expandedBase)
                        expandedBase.Name = "Expanded base " & drillSection.Name
                        expandedBase.Height = Math.Round(drillSection.Height * 2.75, 3)
                        expandedBase.Area = expandedBase.ReturnGrossConcreteArea(0)
                        AddSection(sections, expandedBase)
                    End If
                Case "SP"
                    Dim omegaDiameter As Double = 47
                    ' The check is case-insensitive through ToLower; a null pile group leaves the
                    ' diameter at 47.
                    If foundation.PileGroup?.ToLower().Contains("omega") Then omegaDiameter = 60
                    AddSection(sections, CreateDrilledShaftSection(Model, foundation, 2, iConc, omegaDiameter))
                Case "AC"
                    AddSection(sections, CreateAugerCastSection(foundation, 2, iConc, Model))
                Case "T"
                    AddSections(sections, CreateTimberSections(foundation, 2))
                Case "SC"
                    AddSection(sections, CreateSquareConcreteSection(foundation, 2, iConc))
                Case "OC"
                    AddSection(sections, CreateOctagonalConcreteSection(foundation, 2, iConc, Model))
                Case "CC"
                    AddSection(sections, CreateHollowCylinderConcreteSection(foundation, 2, iConc, Model))
                Case "ST"
                    AddSections(sections, CreateStepTaperPileFromFHWA(foundation))
                Case Else
                    AddSection(sections, CreateDefaultConcreteSection(foundation, 2, iConc, Model))
            End Select
        Catch ex As Exception
            ' On a builder failure the default concrete section is added, so a pile still gets a
            ' section.
            Console.WriteLine($"Error creating sections for pile {foundation.PileGroup}: {ex.Message}")
            AddSection(sections, CreateDefaultConcreteSection(foundation, 2, iConc, Model))
        End Try
        Return sections
    End Function

    Private Sub AddSection(ByRef sections As List(Of Object), ByVal section As SectionModule.ConcreteSection)
        ' Null sections are dropped, so a builder that returns Nothing adds no entry, and the
        ' caller's count of new sections includes only converted ones.
        If section IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(section))
    End Sub

    Private Sub AddSections(ByRef sections As List(Of Object), ByVal list As List(Of SectionModule.ConcreteSection))
        ' A Nothing list throws here, and the Try in ImportFHWAPileNonHelicalSectionFixed turns
        ' that into the default section.
        For Each s In list
            AddSection(sections, s)
        Next
    End Sub

    ''' <summary>The mean of the values given.</summary>
    Private NotInheritable Class DeepExMathFunctions
        Public Shared Function GetMean(ParamArray Values() As Double) As Double
            ' Average throws InvalidOperationException when no values are given.
            Return Values.Average()
        End Function
    End Class
End Module
