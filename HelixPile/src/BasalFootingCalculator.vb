' Estimates a stiffness-type value for one wall and dispatches basal safety-factor calculations to
' one of several methods. Calculate_SystemStiffness collects the elevations of active supports
' attached to the wall and finds the largest vertical gap between neighbouring levels. It combines
' that gap with a bending term built from the wall material and thickness. The first
' Calculate_BasalFSIndex overload runs the second overload once per entry of the stage's
' SoilLayerList, stores each result on that entry and returns the smallest. The second overload
' selects Basic, ChineseCode, CircularSlope or Prandtl from a method number and passes each one a
' Boring filled from the caller's criteria.
Partial Module BasalFootingCalculator

    ''' <summary>
    ''' Returns maxgy: bb divided by S, the earth-pressure coefficient and a power of the largest
    ''' support spacing, or a fixed resource value when that spacing is at or below a threshold;
    ''' text is appended to Logging and, when bHesaplanacaklar is True, formula lines are added to
    ''' Hesaplanacaklar.
    ''' </summary>
    Function Calculate_SystemStiffness(ByRef i_Housing_Unit As Integer, ByRef i_Housing_Wall As WallDesign.Wall, ByRef i_Housing_SoilLayers As List(Of SoilReinforcement.Support), ByRef i_Housing_Nodes As StageListHelpers.StageSettings, ByRef i_Settings As ProjectInfoHelper.ProjectInfo2, _
                                       ByRef i_WallIndex As Integer, ByRef Logging As String, ByRef sLog As String, ByRef bHesaplanacaklar As Boolean, ByRef Hesaplanacaklar As FormulaFormatting.FractionBuilder, ByRef Housing_Wall_Parameters As WallAnalysis.RetainingWall, ByRef s As CountryLookup.ProjectModel) As Double

        Dim iUnit As Integer = i_Settings.UnitSystem

        '======================================
        'Detect layer boundaries
        '======================================
        Dim Layer_Contacts() As Double
        Dim Count As Integer
        ' Index of the last left-surface node, whose Y is one of the two values that set the
        ' bottom level Z.
        Dim Node_Count As Integer = i_Housing_Nodes.LeftSurface.GetUpperBound(0)
        Dim WallIndex As Integer
        Dim TabCounter As Integer
        Dim nextIndex As Integer
        ' Z is the lower of the last left-surface node and the first right-surface node, so only
        ' supports above both surfaces are counted as contacts.
        Dim Z As Double = i_Housing_Nodes.LeftSurface(Node_Count).Y
        Z = Math.Min(Z, i_Housing_Nodes.RightSurface(0).Y)

        ' WallIndex is reused here as the last index of the support list, not as a wall number; an
        ' empty list leaves it at -1 and skips the scan.
        WallIndex = i_Housing_SoilLayers.Count - 1

        ' A TabCounter of -1 means Layer_Contacts has not yet been allocated.
        TabCounter = -1
        Dim Active_Wall_Top As Double = i_Housing_Nodes.WallTopActive

        If WallIndex >= 0 Then
            For Count = 0 To WallIndex
                ' A support counts when it is active for this unit and either its start or its end
                ' wall index equals i_WallIndex.
                If i_Housing_SoilLayers(Count).IsActive(i_Housing_Unit) AndAlso (i_Housing_SoilLayers(Count).WallIndex = i_WallIndex _
                  Or i_Housing_SoilLayers(Count).WallIndexEnd = i_WallIndex) Then
                    If i_Housing_SoilLayers(Count).Elevation > Z Then
                        TabCounter = TabCounter + 1
                        ' The array grows by one slot per accepted elevation, so TabCounter is
                        ' always its upper bound.
                        ReDim Preserve Layer_Contacts(TabCounter)
                        Layer_Contacts(TabCounter) = i_Housing_SoilLayers(Count).Elevation
                    End If
                End If
            Next

            ' Ordering pass that swaps a later value forward when it is larger, placing higher
            ' elevations first.
            If TabCounter >= 1 Then
                For Count = 0 To TabCounter - 1
                    For nextIndex = Count + 1 To TabCounter - 1
                        If Layer_Contacts(nextIndex) > Layer_Contacts(Count) Then
                            GeometryHelpers.SwapValues(Layer_Contacts(nextIndex), Layer_Contacts(Count))
                        End If
                    Next nextIndex
                Next Count
            End If
        End If
        'Check if no layers were found
        If TabCounter = -1 Then
            ' With no supports found, a single contact is made from the active wall top, capped by
            ' the higher of the two surface points; wall top 8 with surface Ys 2 and 3 gives
            ' min(8, 3) = 3.
            TabCounter += 1
            ReDim Preserve Layer_Contacts(TabCounter)
            Dim ZZ As Double = Math.Max(i_Housing_Nodes.LeftSurface(i_Housing_Nodes.LeftSurface.GetUpperBound(0)).Y, i_Housing_Nodes.RightSurface(0).Y)
            Layer_Contacts(TabCounter) = Math.Min(Active_Wall_Top, ZZ)
        End If
        ' At this point TabCounter is at least 0, so the bottom level Z is appended as the last
        ' contact.
        If TabCounter >= 0 Then
            TabCounter += 1
            ReDim Preserve Layer_Contacts(TabCounter)
            Layer_Contacts(TabCounter) = Z
        End If

        ' Largest vertical distance between neighbouring contact levels, used below as the spacing
        ' in the stiffness denominator.
        Dim MaxLengthOfSlope As Double = 0

        If TabCounter >= 1 Then
            GeometryHelpers.Array_Sort(Layer_Contacts, True)
            ' Each gap is an element minus the next one after sorting; contacts 10, 7 and Z = 2
            ' give gaps 3 and 5, so MaxLengthOfSlope = 5, and the no-support case above gives 3 −
            ' 2 = 1.
            For Count = 0 To TabCounter - 1
                MaxLengthOfSlope = Math.Max(MaxLengthOfSlope, Layer_Contacts(Count) - Layer_Contacts(Count + 1))
            Next
        End If

        Dim maxgy As Double
        Dim gy_CoeffOfEarthPressure As Double
        Dim wallThickness As Double
        Dim sMaterial As String = ""
        Logging &= TextDecoder.Decode("", 57362)
        ' The material routine receives wallThickness first and PAR_GEN_WALL_TH receives it next;
        ' both run before the unit conversion below, so neither sees the converted thickness.
        SlopeStability.WINPARA_SetDefaultWallMaterial(i_Housing_Wall, i_WallIndex, sMaterial, wallThickness, s.Concrete, s.Steel, 0, s.StructuralMaterials, s.RebarSteel)
        ' sLog and Logging are passed by reference here, and sLog is then prefixed to each later
        ' log line.
        Dim wallGenTH As Double = SlopeStability.PAR_GEN_WALL_TH(i_Housing_Wall, wallThickness, i_Settings.UnitSystem, i_Settings, Logging, sLog, False, 0, Housing_Wall_Parameters, s, False)
        'Convert
        If i_Settings.UnitSystem = 1 Then
            ' Unit system 1 scales the thickness by a resource constant, and every other system
            ' scales it by i_Settings.Width.
            wallThickness *= BinaryResources.GetDouble(305)
        Else
            wallThickness *= i_Settings.Width
        End If
        ' bb is the converted thickness times S times wallGenTH raised to a resource exponent,
        ' divided by a resource constant; it is the numerator of maxgy.
        Dim bb As Double = wallThickness * (i_Housing_Wall.S * wallGenTH ^ BinaryResources.GetDouble(43)) / BinaryResources.GetDouble(95)
        ' Logs the converted thickness, S, wallGenTH and bb rounded to three decimals so the
        ' figures behind bb can be followed.
        Logging &= sLog & TextDecoder.Decode("", 58268) & Math.Round(wallThickness, 3) & TextDecoder.Decode("", 61654) & Math.Round(i_Housing_Wall.S, 3) & TextDecoder.Decode("", 61852) & Math.Round(wallGenTH, 3) & TextDecoder.Decode("", 62210) & Math.Round(bb, 3) & TextDecoder.Decode("", 57362)

        ' For a unit system below 1 no case matches and the coefficient stays at its default of 0.
        Select Case i_Settings.UnitSystem
            Case 1
                gy_CoeffOfEarthPressure = BinaryResources.GetDouble(862)
            Case 2
                gy_CoeffOfEarthPressure = BinaryResources.GetDouble(85)
            Case Is >= 3
                ' For systems 3 and up, the system-2 coefficient is rescaled by the SectionModulus
                ' of MaterialTable(1) divided by that of MaterialTable(UnitSystem − 1).
                gy_CoeffOfEarthPressure = BinaryResources.GetDouble(85) * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i_Settings.UnitSystem - 1).SectionModulus
        End Select

        'Store values
        If bHesaplanacaklar = True Then
            ' Formula lines for wallGenTH, thickness, bb and the coefficient are recorded only
            ' when bHesaplanacaklar is True; logging happens regardless.
            With Hesaplanacaklar
                .Add_SimpleEqual(TextDecoder.Decode("", 63581), TextDecoder.Decode("", 61426), CStr(Math.Round(wallGenTH, 3)), i_Settings.Panel)
                .Add_SimpleEqual(TextDecoder.Decode("", 63739), TextDecoder.Decode("", 63514), CStr(Math.Round(wallThickness, i_Settings.Style)), i_Settings.Grade)
                .Add_FractionTwoByOne(TextDecoder.Decode("", 63432), TextDecoder.Decode("", 63514), TextDecoder.Decode("", 58055), TextDecoder.Decode("", 60265), "", TextDecoder.Decode("", 58806), TextDecoder.Decode("", 61426), TextDecoder.Decode("", 61125), TextDecoder.Decode("", 57664), "", "", CStr(Math.Round(bb, 3)), TextDecoder.Decode("", 57544))
                .Add_SimpleEqual(TextDecoder.Decode("", 60757) & GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61487), CStr(Math.Round(gy_CoeffOfEarthPressure, 4)), i_Settings.Grade)
            End With
        End If

        ' The division is done only when the spacing exceeds a resource threshold; otherwise the
        ' else branch supplies a fixed value.
        If MaxLengthOfSlope > BinaryResources.GetDouble(8) Then
            ' S and the coefficient multiply the spacing raised to a resource power, so a larger
            ' MaxLengthOfSlope lowers maxgy.
            maxgy = bb / (i_Housing_Wall.S * gy_CoeffOfEarthPressure * MaxLengthOfSlope ^ BinaryResources.GetDouble(15))
            Logging &= sLog & TextDecoder.Decode("", 62797) & Math.Round(bb, 3) & TextDecoder.Decode("", 62150) & Math.Round(i_Housing_Wall.S, 3) & TextDecoder.Decode("", 61654) & Math.Round(gy_CoeffOfEarthPressure, 3) & TextDecoder.Decode("", 61654) & Math.Round(MaxLengthOfSlope, 3) & TextDecoder.Decode("", 57351) & Math.Round(maxgy, 1) & TextDecoder.Decode("", 57362)
            'Store values
            If bHesaplanacaklar = True Then
                With Hesaplanacaklar
                    ' Records S, the spacing and the final maxgy fraction, with maxgy shown to two
                    ' decimals here but logged to one.
                    .Add_SimpleEqual(TextDecoder.Decode("", 58435), "", CStr(Math.Round(i_Housing_Wall.S, 3)), i_Settings.Panel)
                    .Add_SimpleEqual(TextDecoder.Decode("", 62719), TextDecoder.Decode("", 58021), CStr(Math.Round(MaxLengthOfSlope, 3)), i_Settings.Panel & TextDecoder.Decode("", 59117))
                    .Add_FractionOneByTwo(TextDecoder.Decode("", 61861), "", TextDecoder.Decode("", 63432), TextDecoder.Decode("", 63514), "", TextDecoder.Decode("", 62167) & GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61487), "", TextDecoder.Decode("", 62719), TextDecoder.Decode("", 58021), TextDecoder.Decode("", 61874), CStr(Math.Round(maxgy, 2)), TextDecoder.Decode("", 60909))
                End With
            End If
        Else
            ' Fallback when the spacing is too small: maxgy takes a fixed resource value and a
            ' single text line is logged and recorded.
            maxgy = BinaryResources.GetDouble(3)
            Logging = Logging & sLog & TextDecoder.Decode("", 63722)
            If bHesaplanacaklar = True Then
                With Hesaplanacaklar
                    .Add_SimpleText(TextDecoder.Decode("", 60805))
                End With
            End If
        End If
        ' Logging and Hesaplanacaklar are ByRef, so the caller keeps the text and formulas built
        ' here along with the returned value.
        Return maxgy
    End Function

    ''' <summary>
    ''' Evaluates every entry of di_Housing_Stage.SoilLayerList with its own EquationType, stores
    ''' each result in that entry's EquationValue and returns the smallest.
    ''' </summary>
    Function Calculate_BasalFSIndex(
                                    ByRef ai_HousingUnit As Integer, _
                                    ByRef bi_Group As WallAnalysis.WallSolver, _
                                    ci_Param_GroundMovementParameters As BoringHelpers.Boring, _
                                    ByRef di_Housing_Stage As StageListHelpers.StageSettings, _
                                    ByRef ei_Housing_Nodes As StageListHelpers.StageSettings, _
                                    ByRef fi_Housing As FlowBoundaryHelpers.AnalysisOptions, _
                                    ByRef gi_Settings As ProjectInfoHelper.ProjectInfo2, _
                                    ByRef hi_SoilLayers As List(Of EarthPressure.SoilLayer2), _
                                    ByRef ii_GroundMotionDefinition As SoilCodeDefaults.SoilCodeSet, _
                                    ByRef ji_Param_GenParams As SummaryTableBuilder.DesignSection, _
                                    ByRef ki_T As Double, _
                                    ByRef li_bPrintValues_All As Boolean, _
                                    ByRef mi_Logging As String, _
                                    ByRef ni_Logging_Charset As String, _
                                    ByRef oi_Calculations_Show As Boolean, _
                                    ByRef pi_Calculations As FormulaFormatting.FractionBuilder, _
                                    ByRef qi_Result_BasalFSIndex_Math_Length As Integer, _
                                    ByRef ri_Housing_Wall_Parameters As WallAnalysis.RetainingWall, _
                                    ByRef si_Standards As CountryLookup.ProjectModel) As Double
        ' Starting value for the minimum; with an empty SoilLayerList it is returned unchanged.
        Dim RF As Double = BinaryResources.GetDouble(863)
        '
        For i As Integer = 0 To di_Housing_Stage.SoilLayerList.Count - 1
            ' The entry's EquationType is passed as the method number of the other overload, and
            ' its result is written back onto the same list entry.
            di_Housing_Stage.SoilLayerList(i).EquationValue = Calculate_BasalFSIndex(ai_HousingUnit, bi_Group, ci_Param_GroundMovementParameters, di_Housing_Stage, ei_Housing_Nodes, fi_Housing, gi_Settings, hi_SoilLayers, ii_GroundMotionDefinition, ji_Param_GenParams, ki_T, li_bPrintValues_All, mi_Logging, ni_Logging_Charset, oi_Calculations_Show, pi_Calculations, qi_Result_BasalFSIndex_Math_Length, di_Housing_Stage.SoilLayerList(i).EquationType, ri_Housing_Wall_Parameters, si_Standards)
            ' Keeps the smallest value so far; entries with values 1.8, 1.3 and 2.1 give 1.3 when
            ' the start value is larger.
            RF = Math.Min(RF, di_Housing_Stage.SoilLayerList(i).EquationValue)
        Next
        ' RF is the lowest value over all evaluated entries, or the initial value when none were
        ' evaluated.
        Return RF
    End Function

    ''' <summary>
    ''' Runs one basal method chosen by ri_Result_BasalFSIndex_Math_CalcMethod and returns its
    ''' result, or a resource default when the number matches no case.
    ''' </summary>
    Function Calculate_BasalFSIndex(
                                    ByRef ai_HousingUnit As Integer, _
                                    ByRef bi_Group As WallAnalysis.WallSolver, _
    Criteria_GroundMovements As BoringHelpers.Boring, _
    ByRef di_Housing_Stage As StageListHelpers.StageSettings, _
    ByRef ei_Housing_Nodes As StageListHelpers.StageSettings, _
    ByRef fi_Housing As FlowBoundaryHelpers.AnalysisOptions, _
    ByRef gi_Settings As ProjectInfoHelper.ProjectInfo2, _
    ByRef hi_SoilLayers As List(Of EarthPressure.SoilLayer2), _
    ByRef ii_GroundMotionDefinition As SoilCodeDefaults.SoilCodeSet, _
    ByRef ji_Param_GenParams As SummaryTableBuilder.DesignSection, _
    ByRef ki_T As Double, _
    ByRef li_bPrintValues_All As Boolean, _
    ByRef mi_Logging As String, _
    ByRef ni_Logging_Charset As String, _
    ByRef oi_Calculations_Show As Boolean, _
    ByRef pi_Calculations As FormulaFormatting.FractionBuilder, _
    ByRef qi_Result_BasalFSIndex_Math_Length As Integer, _
    ByRef ri_Result_BasalFSIndex_Math_CalcMethod As Integer, _
    ByRef si_Housing_Wall_Parameters As WallAnalysis.RetainingWall, _
    ByRef ti_Standards As CountryLookup.ProjectModel) As Double
        ' Default result, returned unchanged for any method number other than 0 to 3.
        Dim RetVal As Double = BinaryResources.GetDouble(9)
        Dim Data As New BoringHelpers.Boring(False, False)

        ' Data is a new Boring filled by CopyTo from Criteria_GroundMovements, and every method
        ' receives Data in place of the caller's object.
        Criteria_GroundMovements.CopyTo(Data, False, False)

        ' 0 selects Basic, 1 ChineseCode, 2 CircularSlope and 3 Prandtl; the Case order in the
        ' code does not affect which branch runs.
        Select Case ri_Result_BasalFSIndex_Math_CalcMethod
            Case 0
                ' Basic is the only method that receives qi_Result_BasalFSIndex_Math_Length as its
                ' last argument.
                RetVal = Calculate_BasalFSIndex_Basic(ai_HousingUnit,
                                               bi_Group,
                                               Data,
                                               di_Housing_Stage,
                                               ei_Housing_Nodes,
                                               fi_Housing,
                                               gi_Settings,
                                               hi_SoilLayers,
                                               ii_GroundMotionDefinition,
                                               ji_Param_GenParams,
                                               ki_T,
                                               li_bPrintValues_All,
                                               mi_Logging,
                                               ni_Logging_Charset,
                                               oi_Calculations_Show,
                                               pi_Calculations,
                                               si_Housing_Wall_Parameters,
                                               ti_Standards,
                                               qi_Result_BasalFSIndex_Math_Length)
            Case 1
                RetVal = Calculate_BasalFSIndex_ChineseCode(ai_HousingUnit,
                                               bi_Group,
                                               Data,
                                               di_Housing_Stage,
                                               ei_Housing_Nodes,
                                               fi_Housing,
                                               gi_Settings,
                                               hi_SoilLayers,
                                               ii_GroundMotionDefinition,
                                               ji_Param_GenParams,
                                               ki_T,
                                               li_bPrintValues_All,
                                               mi_Logging,
                                               ni_Logging_Charset,
                                               oi_Calculations_Show,
                                               pi_Calculations,
                                               si_Housing_Wall_Parameters,
                                               ti_Standards)
            Case 3
                RetVal = Calculate_BasalFSIndex_Prandtl(ai_HousingUnit,
                                               bi_Group,
                                               Data,
                                               di_Housing_Stage,
                                               ei_Housing_Nodes,
                                               fi_Housing,
                                               gi_Settings,
                                               hi_SoilLayers,
                                               ii_GroundMotionDefinition,
                                               ji_Param_GenParams,
                                               ki_T,
                                               li_bPrintValues_All,
                                               mi_Logging,
                                               ni_Logging_Charset,
                                               oi_Calculations_Show,
                                               pi_Calculations,
                                               si_Housing_Wall_Parameters,
                                               ti_Standards)
            Case 2

                ' CircularSlope takes ti_Standards as its first argument and also receives the
                ' length value and a final True, unlike the other methods.
                RetVal = Calculate_BasalFSIndex_CircularSlope(ti_Standards,
                                                       ai_HousingUnit,
                                                       bi_Group,
                                                       Data,
                                                       di_Housing_Stage,
                                                       ei_Housing_Nodes,
                                                       fi_Housing,
                                                       gi_Settings,
                                                       hi_SoilLayers,
                                                       ii_GroundMotionDefinition,
                                                       ji_Param_GenParams,
                                                       ki_T,
                                                       li_bPrintValues_All,
                                                       mi_Logging,
                                                       ni_Logging_Charset,
                                                       oi_Calculations_Show,
                                                       pi_Calculations,
                                                       qi_Result_BasalFSIndex_Math_Length,
                                                       True)
        End Select
        ' RetVal holds whichever method ran; log and calculation text built by that method reaches
        ' the caller through the ByRef arguments.
        Return RetVal
    End Function

End Module
