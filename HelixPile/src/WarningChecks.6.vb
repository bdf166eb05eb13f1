Partial Module WarningChecks

    ''' <summary>
    ''' Checks one wall's toe factors of safety (rotation, passive area, embedment) stage by stage,
    ''' using templates 23, 24 and 25 of Warnings. For stages using multiple codes with soil codes,
    ''' each template's CompareToValue against the code setting decides. Other stages compare
    ''' against the ValueRec of the same entry of ValuesBaseInput, which receives the caller's
    ''' warnings list; StageCounter receives its counter.
    ''' </summary>
    Public Sub Warnings_WallToeFS_Classical(ByRef Contour As List(Of StageListHelpers.StageSettings), ByRef ValuesBaseInput As List(Of WarningItem), ByRef Warnings As List(Of WarningItem), ByRef StageCounter As Integer, ByRef i As Integer)
        Try
            Dim j As Integer, index As Integer, val1 As Double

            Dim Rec As String = ""
            ' The recommendation text depends on the wall index i. Indices 0 and 1 each get their
            ' own text, any higher index gets a third text with i appended, and a negative i keeps
            ' the empty text.
            If i = 0 Then Rec = CountryLookup.Project3D.GeneralInfo.MultiLanguage_Access("Check Adopted Geotechnical Factor of Safety against rotation according to EC7 DAs")
            If i = 1 Then Rec = CountryLookup.Project3D.GeneralInfo.MultiLanguage_Access("Check Ground Anchors Corrosion Protection according to EC7 DAs")
            If i > 1 Then Rec = CountryLookup.Project3D.GeneralInfo.MultiLanguage_Access("Check Adopted Geotechnical Factor of Safety of independent Ground Anchors according to EC7 DAs") & CStr(i)

            ' The loop starts at 1, so stage 0 is never checked, and a list with fewer than two
            ' stages checks nothing.
            For j = 1 To Contour.Count - 1
                ' Both UseMultipleCodes and SoilCode_Use must be set for the code-based branch.
                ' And evaluates both sides.
                If Contour(j).UseMultipleCodes = True And Contour(j).SoilCode_Use = True Then
                    'EC7 Approach
                    'Rotation
                    If Contour(j).Use_FS_ROT = True Then
                        val1 = Contour(j).FS_ROT_EC
                        index = 23
                        ' CompareToValue gets the code setting, and only a True result adds the
                        ' warning, with the factor itself as the value.
                        If Warnings(index).CompareToValue(ValuesBaseInput(index), val1, Contour(j).CodeSettings.FS_toe_Rotation) = True Then Warnings(index).AddFromStandardWarning(ValuesBaseInput, Warnings(index), StageCounter, i, j, j, "", val1, Rec, Contour(j).CodeSettings.FS_toe_Rotation)
                    End If
                    'Passive Area
                    If Contour(j).Use_FS_PAS = True Then
                        val1 = Contour(j).FS_PAS_EC
                        index = 24
                        If Warnings(index).CompareToValue(ValuesBaseInput(index), val1, Contour(j).CodeSettings.FS_toe_Passive) = True Then Warnings(index).AddFromStandardWarning(ValuesBaseInput, Warnings(index), StageCounter, i, j, j, "", val1, Rec, Contour(j).CodeSettings.FS_toe_Passive)
                    End If
                    'Embedment
                    If Contour(j).Use_FS_Embed = True Then
                        val1 = Contour(j).FS_Embed_EC
                        index = 25
                        If Warnings(index).CompareToValue(ValuesBaseInput(index), val1, Contour(j).CodeSettings.FS_toe_Length) = True Then Warnings(index).AddFromStandardWarning(ValuesBaseInput, Warnings(index), StageCounter, i, j, j, "", val1, Rec, Contour(j).CodeSettings.FS_toe_Length)
                    End If

                Else
                    'Classical Approach
                    If Contour(j).Use_FS_ROT = True Then
                        val1 = Contour(j).FS_ROT_EC
                        index = 23
                        ' Classical test: a factor strictly below the stored limit warns. Example:
                        ' FS_ROT_EC 1.2 against a ValueRec of 1.5 gives a warning with value 1.2.
                        If val1 < ValuesBaseInput(index).ValueRec Then
                            Warnings(index).AddFromStandardWarning(ValuesBaseInput, Warnings(index), StageCounter, i, j, j, "", val1, Rec, Contour(j).CodeSettings.FS_toe_Rotation)
                            ' The recommended factor on the last item of Warnings defaults to 1
                            ' and takes the code value when that setting is enabled.
                            Warnings(Warnings.Count - 1).Recommend = 1
                            If Contour(j).CodeSettings.FS_toe_Rotation.Enabled = True Then Warnings(Warnings.Count - 1).Recommend = Contour(j).CodeSettings.FS_toe_Rotation.Value
                        End If
                    End If

                    If Contour(j).Use_FS_PAS = True Then
                        val1 = Contour(j).FS_PAS_EC
                        index = 24
                        If val1 < ValuesBaseInput(index).ValueRec Then
                            Warnings(index).AddFromStandardWarning(ValuesBaseInput, Warnings(index), StageCounter, i, j, j, "", val1, Rec, Contour(j).CodeSettings.FS_toe_Passive)
                            Warnings(Warnings.Count - 1).Recommend = 1
                            If Contour(j).CodeSettings.FS_toe_Rotation.Enabled = True Then Warnings(Warnings.Count - 1).Recommend = Contour(j).CodeSettings.FS_toe_Passive.Value
                        End If
                    End If

                    If Contour(j).Use_FS_Embed = True Then
                        val1 = Contour(j).FS_Embed_EC
                        index = 25
                        If val1 < ValuesBaseInput(index).ValueRec Then
                            Warnings(index).AddFromStandardWarning(ValuesBaseInput, Warnings(index), StageCounter, i, j, j, "", val1, Rec, Contour(j).CodeSettings.FS_toe_Length)
                            Warnings(Warnings.Count - 1).Recommend = 1
                            If Contour(j).CodeSettings.FS_toe_Rotation.Enabled = True Then Warnings(Warnings.Count - 1).Recommend = Contour(j).CodeSettings.FS_toe_Length.Value
                        End If
                    End If
                End If
            Next j
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Finds the largest absolute horizontal displacement of a wall over all stages and nodes, and
    ''' the stage where it was reached. It then passes that value to template 69, or to template 70
    ''' when loadCombinationSeries is set. The caller fills LoadCombination with its warning counter
    ''' and LoadCase with the wall index.
    ''' </summary>
    Public Sub Warnings_WallDisplacement(ByRef Deflection As WallAnalysis.WallSolver, ByRef ValuesBaseInput As List(Of WarningItem), ByRef Warnings As List(Of WarningItem), ByVal LoadCombination As Integer, ByVal LoadCase As Integer, ByVal loadCombinationSeries As Boolean)
        Try

            Dim j As Integer
            Dim index As Integer
            Dim MaxS As Integer
            Dim val1 As Double, val2 As Double, val3 As Double
            Dim Rec As Object
            ' val3 and val2 hold the running maximum and minimum and are never reset per stage, so
            ' they form an envelope over all stages so far. Both start at 0, so the envelope is
            ' never negative.
            For j = 0 To Deflection.DisplacementDx.GetUpperBound(1)
                ' val1 is the envelope before this stage, and MaxS moves to j only if the stage
                ' raises it. Example: stage 0 reaches 0.01, stage 1 reaches -0.05 and stage 2 only
                ' 0.02, so the envelope is 0.05 and MaxS is 1. With no nonzero displacement, MaxS
                ' stays 0.
                val1 = Math.Max(val3, Math.Abs(val2))
                For index = 0 To Deflection.DisplacementDx.GetUpperBound(0)
                    val3 = Math.Max(val3, Deflection.DisplacementDx(index, j))
                    val2 = Math.Min(val2, Deflection.DisplacementDx(index, j))
                Next 'index
                If Math.Max(val3, Math.Abs(val2)) > val1 Then MaxS = j
            Next j

            If loadCombinationSeries = False Then
                index = 69
                ' The envelope is rounded to 3 decimals before CompareToValue decides whether it
                ' warns. MaxS is passed as both the stage and the element index.
                val1 = Math.Round(Math.Max(val3, Math.Abs(val2)), 3)
                If Warnings(index).CompareToValue(Warnings(index), val1) = True Then Warnings(index).AddFromStandardWarning(ValuesBaseInput, Warnings(index), LoadCombination, LoadCase, MaxS, MaxS, "", val1, Rec)
            Else
                index = 70
                val1 = Math.Round(Math.Max(val3, Math.Abs(val2)), 3)
                If Warnings(index).CompareToValue(Warnings(index), val1) = True Then Warnings(index).AddFromStandardWarning(ValuesBaseInput, Warnings(index), LoadCombination, LoadCase, MaxS, MaxS, "", val1, Rec)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Loops over each support level and each stage from 0 to GetNumberOfStages inclusive that has
    ''' a positive StressCheck. For these, it compares the absolute axial force with the structural
    ''' limits, and for ground anchors with a negative WallIndex or WallIndexEnd, also with the
    ''' geotechnical limits. Warnings come from templates 17 to 20 of WarningsSupports and go into
    ''' Warnings, with text added to their Recommend.
    ''' </summary>
    Public Sub Warnings_SupportResults(ByRef Supports As SummaryTableBuilder.DesignSection, ByRef LoadCombination As Integer, ByRef Warnings As List(Of WarningItem), ByRef WarningsSupports As List(Of WarningItem), ByRef BaseInput As CountryLookup.ProjectModel)
        Try
            Dim j As Integer
            Dim iStage As Integer = Supports.GetNumberOfStages()

            For j = 0 To Supports.Supports2.Count - 1 'For each Support level
                For i = 0 To iStage
                    If Supports.Supports2(j).StressCheck(i) > 0 Then
                        Dim Rec As String = ""
                        Dim RecEC As String = ""

                        Dim CheckAnchPallGEO As Boolean = False
                        Dim CheckAnchPallSTR As Boolean = False
                        Select Case Supports.Supports2(j).Type
                            Case 0 'Ground anchors
                                CheckAnchPallSTR = True
                                ' The GEO check applies only when WallIndex or WallIndexEnd is
                                ' negative. An anchor with both indices at 0 or above gets the STR
                                ' check alone.
                                If Not ((Supports.Supports2(j).WallIndex < 0) = False And (Supports.Supports2(j).WallIndexEnd < 0) = False) Then
                                    CheckAnchPallGEO = True
                                    RecEC = "Specify Adoption Factors on Ground Anchors results as per EC7 DAs at Z=" & CStr(Math.Round(Supports.Supports2(j).Elevation, 3)) & "m from " & BaseInput.GeneralInfo.pan
                                End If
                            Case 1 'Internal Bracing
                                CheckAnchPallSTR = True
                                RecEC = "Specify Adoption Factors on Internal Bracing results as per EC7 DAs at Z=" & CStr(Math.Round(Supports.Supports2(j).Elevation, 3)) & "m from " & BaseInput.GeneralInfo.pan
                            Case 2 'Excavator reaction
                                CheckAnchPallSTR = True
                                RecEC = "Specify Adoption Factors on Excavator Reaction results as per EC7 DAs at Z=" & CStr(Math.Round(Supports.Supports2(j).Elevation, 3)) & "m from " & BaseInput.GeneralInfo.pan
                            Case 3 'Support beam
                                CheckAnchPallSTR = True
                                RecEC = "Specify Adoption Factors on Support Beam results as per EC7 DAs at Z=" & CStr(Math.Round(Supports.Supports2(j).Elevation, 3)) & "m from " & BaseInput.GeneralInfo.pan
                            ' Type 4 sets no check, and neither does any type outside 0 to 4, so
                            ' such supports add nothing.
                            Case 4 'Not Assigned
                        End Select

                        'CHECK AGAINST GEO LIMITS (EC7 DAs)
                        If CheckAnchPallGEO = True Then
                            ' A force above the ultimate uses template 18, and a force above the
                            ' allowable but not above the ultimate uses template 20. Example:
                            ' PallGEO 200, PultGEO 300 and an axial force of -250 give template 20
                            ' with value 250, while -350 gives template 18.
                            If Math.Abs(Supports.Supports2(j).AxialForces(i)) > Supports.Supports2(j).PultGEO(i) Then
                                Dim index As Integer = 18
                                Dim val1 As Double = Math.Abs(Math.Round(Supports.Supports2(j).AxialForces(i), 3))
                                WarningsSupports(index).AddFromStandardWarning(Warnings, WarningsSupports(index), LoadCombination, Supports.Supports2(j).WallIndex, i, j, Rec, val1, RecEC)
                                ' The last item of Warnings is taken as the warning just added,
                                ' and the allowable GEO load is appended to its Recommend.
                                Warnings(Warnings.Count - 1).Recommend = Warnings(Warnings.Count - 1).Recommend & "(GEO)=" & CStr(Math.Round(Supports.Supports2(j).PallGEO(i), 3)) & "kN / " & BaseInput.GeneralInfo.bar

                            ElseIf Math.Abs(Supports.Supports2(j).AxialForces(i)) > Supports.Supports2(j).PallGEO(i) And Math.Abs(Supports.Supports2(j).AxialForces(i)) <= Supports.Supports2(j).PultGEO(i) Then
                                Dim index As Integer = 20
                                Dim val1 As Double = Math.Abs(Math.Round(Supports.Supports2(j).AxialForces(i), 3))
                                WarningsSupports(index).AddFromStandardWarning(Warnings, WarningsSupports(index), LoadCombination, Supports.Supports2(j).WallIndex, i, j, Rec, val1, RecEC)
                                Warnings(Warnings.Count - 1).Recommend = Warnings(Warnings.Count - 1).Recommend & "(GEO)=" & CStr(Math.Round(Supports.Supports2(j).PallGEO(i), 3))
                            End If

                        End If

                        'CHECK AGAINST STR LIMITS
                        If CheckAnchPallSTR = True Then
                            ' The same two bands apply for STR: above PultSTR uses template 17,
                            ' and above PallSTR up to PultSTR uses template 19. Each appends the
                            ' allowable STR load.
                            If Math.Abs(Supports.Supports2(j).AxialForces(i)) > Supports.Supports2(j).PultSTR(i) Then
                                Dim index As Integer = 17
                                Dim val1 As Double = Math.Abs(Math.Round(Supports.Supports2(j).AxialForces(i), 3))
                                WarningsSupports(index).AddFromStandardWarning(Warnings, WarningsSupports(index), LoadCombination, Supports.Supports2(j).WallIndex, i, j, Rec, val1, RecEC)
                                Warnings(Warnings.Count - 1).Recommend = Warnings(Warnings.Count - 1).Recommend & "(STR)=" & CStr(Math.Round(Supports.Supports2(j).PallSTR(i), 3)) & "kN / " & BaseInput.GeneralInfo.bar


                            ElseIf Math.Abs(Supports.Supports2(j).AxialForces(i)) > Supports.Supports2(j).PallSTR(i) And Math.Abs(Supports.Supports2(j).AxialForces(i)) <= Supports.Supports2(j).PultSTR(i) Then
                                Dim index As Integer = 19
                                Dim val1 As Double = Math.Abs(Math.Round(Supports.Supports2(j).AxialForces(i), 3))
                                WarningsSupports(index).AddFromStandardWarning(Warnings, WarningsSupports(index), LoadCombination, Supports.Supports2(j).WallIndex, i, j, Rec, val1, RecEC)
                                Warnings(Warnings.Count - 1).Recommend = Warnings(Warnings.Count - 1).Recommend & "(STR)=" & CStr(Math.Round(Supports.Supports2(j).PallSTR(i), 3)) & "kN / " & BaseInput.GeneralInfo.bar
                            End If


                            'Check Connection for Steel Design (STR)
                            If Supports.Supports2(j).Type = 3 Then
                                ' Support beams (Type 3) get one more template 17 warning that
                                ' carries the StressCheck value rather than the axial force. This
                                ' happens whether or not a band above fired.
                                Dim index As Integer = 17
                                Dim val1 As Double = Math.Abs(Math.Round(Supports.Supports2(j).StressCheck(i), 3))
                                WarningsSupports(index).AddFromStandardWarning(Warnings, WarningsSupports(index), LoadCombination, Supports.Supports2(j).WallIndex, i, j, Rec, val1, RecEC)
                                Warnings(Warnings.Count - 1).Recommend = Warnings(Warnings.Count - 1).Recommend & "Check Olet Connection to Pile"
                            End If
                        End If
                    End If
                Next i
            Next j

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Looks at each stage from 0 to GetNumberOfStages inclusive whose wall 0 water mode is the
    ''' pseudo-static one, and skips all others. For each such stage, it finds the smallest active
    ''' factor of safety in ReferenceFactors and lets template 27 decide whether it warns.
    ''' </summary>
    Public Sub Warnings_GroundWaterFlow(ByRef Supports As SummaryTableBuilder.DesignSection, ByRef LoadCombination As Integer, ByRef Warnings As List(Of WarningItem), ByRef WarningsSupports As List(Of WarningItem))
        Try
            Dim j As Integer
            Dim iStage As Integer = Supports.GetNumberOfStages()
            Dim val1 As Double

            For i = 0 To iStage
                ' FSmin restarts per stage at FS_GW_max_Rec, so a stage with no active factor
                ' above eps reports that value.
                Dim FSmin As Double = GlobalParameters.FS_GW_max_Rec
                If Supports.Walls(0).Stages(i).WaterData.Mode = SeismicModes.PseudoStaticNonPermanentPWPEqDistr Then
                    Try
                        For j = 0 To Supports.Walls(0).Stages(i).ReferenceFactors.GetUpperBound(0)
                            For v = 0 To Supports.Walls(0).Stages(i).ReferenceFactors.GetUpperBound(1)
                                If Supports.Walls(0).Stages(i).ReferenceFactors(j, v).IsActive = True And Supports.Walls(0).Stages(i).ReferenceFactors(j, v).FS > GlobalParameters.eps Then
                                    FSmin = Math.Min(Supports.Walls(0).Stages(i).ReferenceFactors(j, v).FS, FSmin)
                                End If
                            Next
                        Next j
                    Catch ex As Exception
                        ' A failure while reading the factors reports 0 for that stage instead of
                        ' skipping it.
                        FSmin = 0
                    End Try


                    Dim Index As Integer = 27
                    val1 = FSmin
                    ' The warning carries wall -1, with stage i as both the stage and the element
                    ' index.
                    If WarningsSupports(Index).CompareToValue(WarningsSupports(Index), val1) = True Then WarningsSupports(Index).AddFromStandardWarning(Warnings, WarningsSupports(Index), LoadCombination, -1, i, i, "", val1, "")

                End If
            Next i

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Limits the ground water flow warnings start from and compare with.
    ''' </summary>
    Public Class GlobalParameters
        ' Start of the search for the smallest active FS of a stage: above any FS an analysis gives, so
        ' a stage with no active factor keeps it (the 1000000 the summary tables start their smallest-FS
        ' searches from).
        Public Const FS_GW_max_Rec As Double = 1000000
        ' A factor at or below it counts as not computed (the geometry tolerance).
        Public Const eps As Double = GeometryHelpers.Epsilon
    End Class

    ''' <summary>
    ''' Stage water modes (WaterData.Mode) of the seismic water pressures. No file gives its code: it
    ''' takes the one after the water modes the stage options name (ModeNone 0 ... ModeExtended 4).
    ''' </summary>
    Public Enum SeismicModes As Integer
        PseudoStaticNonPermanentPWPEqDistr = 5
    End Enum

End Module
