' Decides, for the wall side chosen by cw (1 uses RightSurface, -1 uses LeftSurface), whether the
' ground surface profile calls for a wedge-based earth pressure solution, and if so hands the work
' to a passive or active wedge solver or to the FactorSettings thrust analysis. The two
' Check_Slope methods scan surface points or segments against the section geometry first, and the
' active one routes through CalculateWedgeAnalysisActive, which picks a solver from
' WedgeSettingsData. CalculateSurchargesFromWedgeSolution runs the active analysis on copied
' sections with ConsiderAddPos off and then on, and turns the difference into node surcharges.
' SetSurchargesFromSaDifference writes such spring differences into SurchargeK and SurchargeL.
' Results come back only through ByRef sections, walls and arrays.
Partial Module SoilSpringSetup


    ''' <summary>
    ''' Runs a passive wedge or thrust solution for side cw when the surface near the wall is not
    ''' flat at its top elevation, when UseExtraWedgeOptimization is False, or when the wall is 3D
    ''' passive; otherwise it returns without touching the section.
    ''' </summary>
    Public Sub Check_Slope_Passive_Solution(ByVal cc As Integer, ByRef _Section As WallAnalysis.WallSolver, ByRef SFD As FlowBoundaryHelpers.AnalysisOptions, ByVal EQ_Surch As Double,
                                  ByRef _Wall As StageListHelpers.StageSettings, ByRef Tmp_Wall As StageListHelpers.StageSettings,
                                  ByVal cw As Integer, ByVal rnd_pile As Integer, ByRef NoS As Integer, ByRef pQpEn As List(Of EarthPressure.SoilLayer2),
                                  ByRef SoilLayer_In As SoilCodeDefaults.SoilCodeSet, ByRef Excav_In As SummaryTableBuilder.DesignSection,
                                  ByRef Not_Solved As Boolean, ByRef txt As System.Windows.Forms.TextBox,
                                  ByRef MainForm As HelixPile.FormMainNew, ByRef DisplayCalculation As Boolean, ByRef Steps As WallAnalysis.RetainingWall,
                                  ByRef ReportUnits As CountryLookup.ProjectModel, ByVal CSt As Integer, Optional ByVal UseExtraWedgeOptimization As Boolean = True)

        ' Horizontal reach factor: elevation at node rnd_pile minus elevation at the last node.
        ' For example, EL(rnd_pile) = 10 and EL(NodeCount) = 2 give 8, and with EQ_Surch = 1.5
        ' only surface points within 12 units of the wall count.
        Dim Partial_Surch_Res As Double = _Section.RES.EL(rnd_pile) - _Section.RES.EL(_Section.NodeCount())
        Dim ConsiderPartialSurcharge As Boolean = False

        Dim Wi() As Double

        Dim yTopEx As Double
        Dim rnd_EQ, i As Integer

        ' With extra optimization off, the geometric scan is skipped and the wedge path always
        ' runs.
        If UseExtraWedgeOptimization = False Then
            ConsiderPartialSurcharge = True
        Else
            If cw = 1 Then
                ' On the right side the first surface point sets the top elevation; a top at or
                ' below Steps.Top - Steps.L leaves the flag False.
                yTopEx = _Wall.RightSurface(0).Y
                If yTopEx <= Steps.Top - Steps.L Then
                    ConsiderPartialSurcharge = False
                Else
                    rnd_EQ = _Wall.RightSurface.GetUpperBound(0)
                    For i = 0 To rnd_EQ
                        ' Distance is measured from the wall's right face (Steps.X plus
                        ' WallWidth()). A single point that is close enough and off the top
                        ' elevation sets the flag, and nothing in the loop clears it again.
                        If _Wall.RightSurface(i).X - Steps.X - Steps.WallWidth() <= EQ_Surch * Partial_Surch_Res And _Wall.RightSurface(i).Y <> yTopEx Then ConsiderPartialSurcharge = True
                    Next
                End If
            End If
            If cw = -1 Then
                rnd_EQ = _Wall.LeftSurface.GetUpperBound(0)
                ' On the left side the last surface point sets the top elevation, and the toe test
                ' uses _Section.RES instead of Steps.
                yTopEx = _Wall.LeftSurface(rnd_EQ).Y
                If yTopEx <= _Section.RES.Top - _Section.RES.L Then
                    ConsiderPartialSurcharge = False
                Else
                    For i = rnd_EQ To 0 Step -1
                        ' Left-side distance is taken from Steps.X alone, with no wall width
                        ' added.
                        If Steps.X - _Wall.LeftSurface(i).X <= EQ_Surch * Partial_Surch_Res And _Wall.LeftSurface(i).Y <> yTopEx Then ConsiderPartialSurcharge = True
                    Next
                End If
            End If
        End If

        ' A 3D passive wall forces the wedge path whatever the scan found.
        If _Wall.Is3DPassive = True Then ConsiderPartialSurcharge = True

        ' Wi gets NodeCount()+1 entries (indices 0 to NodeCount) and is handed to the wedge
        ' solvers.
        ReDim Wi(_Section.NodeCount())

        If ConsiderPartialSurcharge = True Then

            Dim iWedgeForce As Integer
            ' 3D passive walls skip AnalysisMode and always take the FactorSettingsRight thrust
            ' analysis (case 1); any other mode value runs nothing.
            If _Wall.Is3DPassive = False Then
                iWedgeForce = _Wall.WedgeSettingsData.AnalysisMode
            Else
                iWedgeForce = 1
            End If

            Select Case iWedgeForce
                Case 0
                    ' UseWedgeOptimization picks between the plain solver and the Newton-Raphson
                    ' variant, and is passed on to whichever one runs.
                    If _Wall.WedgeSettingsData.UseWedgeOptimization = False Then
                        Calculate_PassiveP_Slope_Wall(cc, cw, _Section, SFD, _Wall, Tmp_Wall, ReportUnits.Borings(Excav_In.BoringIndex), False, Wi,
                                                      NoS, pQpEn, SoilLayer_In, Excav_In, _Wall.WedgeSettingsData.UseWedgeOptimization,
                                                      Not_Solved, Steps, ReportUnits)
                    Else
                        Calculate_PassiveP_Slope_Wall_NewtonRapsonOpt(cc, cw, _Section, SFD, _Wall, Tmp_Wall, ReportUnits.Borings(Excav_In.BoringIndex), False, Wi,
                                                                      NoS, pQpEn, SoilLayer_In, Excav_In, _Wall.WedgeSettingsData.UseWedgeOptimization,
                                                                      Not_Solved, Steps, ReportUnits)
                    End If

                Case 1
                    ' The final Is3D value is True only if the wall is 3D passive and the shape
                    ' type differs from BinaryResources.GetInt(3); Width3D is set from Depth2 for
                    ' shape type 1 whether or not Is3D stays on.
                    _Wall.FactorSettingsRight.Is3D = _Wall.Is3DPassive
                    If Excav_In.ShapeType = BinaryResources.GetInt(3) Then _Wall.FactorSettingsRight.Is3D = False
                    If Excav_In.ShapeType = 1 Then _Wall.FactorSettingsRight.Width3D = Excav_In.Depth2

                    ' Uses the boring selected by Excav_In.BoringIndex from ReportUnits.Borings.
                    _Wall.FactorSettingsRight.AnalyzeWallThrustsPassive(cc, _Section, cw, _Wall, Excav_In, ReportUnits.Borings(Excav_In.BoringIndex), pQpEn, txt,
                                                                        MainForm,
                                                                        True, DisplayCalculation, _Wall.EQ_Use, ReportUnits, CSt)
            End Select
        End If


    End Sub

    ''' <summary>
    ''' Returns True only when CalculateWedgeAnalysisActive was called, which happens when a
    ''' non-flat surface segment is found on side cw or ForceWedgeAnalysis is set. A cw other than 1
    ''' or -1 skips the scan entirely.
    ''' </summary>
    Public Function Check_Slope_Active_Solution(ByVal cc As Integer, ByRef _Section As WallAnalysis.WallSolver, ByRef SFD As FlowBoundaryHelpers.AnalysisOptions, ByVal EQ_Surch As Double,
                                             ByRef _Wall As StageListHelpers.StageSettings, ByRef Tmp_Wall As StageListHelpers.StageSettings, ByVal cw As Integer, ByVal rnd_pile As Integer,
                                             ByRef NoS As Integer, ByRef pQpEn As List(Of EarthPressure.SoilLayer2), ByRef SoilLayer_In As SoilCodeDefaults.SoilCodeSet,
                                             ByRef Excav_In As SummaryTableBuilder.DesignSection, ByRef txt As System.Windows.Forms.TextBox,
                                             ByRef Continue_2 As Boolean, ByRef MainForm As HelixPile.FormMainNew,
                                             ByRef DisplayCalculation As Boolean, ByRef UseExtraWedgeOptimization As Boolean,
                                             ByRef _Curves As WallAnalysis.RetainingWall, ByRef ka_SkinFriction As FileUtilities.LogFile,
                                             ByRef ReportUnits As CountryLookup.ProjectModel, ByRef CSt As Integer)

        Dim x23, y23, x24 As Double

        Dim yEL As Double = _Section.RES.EL(0)
        Dim EL_Bot As Double = _Section.RES.EL(rnd_pile)
        Dim EL_x3_4 As Double

        Dim Partial_Surch_Res As Double = EL_Bot - yEL
        Dim ConsiderPartialSurcharge As Boolean = False

        Dim yTopEx As Double
        Dim rnd_EQ, i As Integer
        Dim x_is_exceed_2 As Boolean = False

        Dim s3, x3, y3, x4, y4 As Double

        Dim UsedWedgeSolution As Boolean = False

        If cw = 1 Then
            yTopEx = _Wall.RightSurface(0).Y
            rnd_EQ = _Wall.RightSurface.GetUpperBound(0)
            ' Right-side reference x is twice RES.x; the left side uses RES.x once.
            x24 = _Section.RES.x + _Section.RES.x
            EL_x3_4 = _Section.RES.EL(_Section.NodeCount())
            ' A surface top at or below RES.Top - RES.L means no wedge check on this side.
            If yTopEx <= _Section.RES.Top - _Section.RES.L Then
                ConsiderPartialSurcharge = False
            Else


                ' s3 comes from Double division, so an EQ_Surch of zero yields an infinite or NaN
                ' value instead of an exception.
                s3 = BinaryResources.GetDouble(9) / EQ_Surch
                For i = 0 To rnd_EQ - 1
                    x3 = _Wall.RightSurface(i).X
                    x4 = _Wall.RightSurface(i + 1).X
                    y3 = _Wall.RightSurface(i).Y
                    y4 = _Wall.RightSurface(i + 1).Y

                    ' LinesIntersect is given the reference point (x24, EL_x3_4), s3 and the end
                    ' points of segment i, with x23 and y23 also passed in; its result overwrites
                    ' x_is_exceed_2 on every pass.
                    x_is_exceed_2 = GeometryHelpers.LinesIntersect(x24, EL_x3_4, s3, x3, y3, x4, y4, x23, y23)

                    ' Only segments with at least one end off the top elevation can set the flag;
                    ' segments lying flat at the top are ignored.
                    If y3 <> yTopEx Or y4 <> yTopEx Then
                        If x_is_exceed_2 = True Then
                            ConsiderPartialSurcharge = True
                        Else
                            If (x3 <= x24 + _Section.RES.L + x4) <= x24 + _Section.RES.L Then ConsiderPartialSurcharge = True
                        End If

                    End If
                Next

                ' After the loop x_is_exceed_2 holds only the last segment's result. If that
                ' result is False, any segment whose two ends differ in elevation sets the flag,
                ' so a profile with no horizontal-only segments still takes the wedge path.
                If x_is_exceed_2 = False Then
                    For i = 0 To rnd_EQ - 1
                        y3 = _Wall.RightSurface(i).Y
                        y4 = _Wall.RightSurface(i + 1).Y
                        If y3 <> y4 Then
                            ConsiderPartialSurcharge = True
                            Exit For
                        End If
                    Next i
                End If

            End If

        End If
        ' The left side follows the right-side scan but has only the intersection test inside the
        ' loop, with no second horizontal check.
        If cw = -1 Then
            rnd_EQ = _Wall.LeftSurface.GetUpperBound(0)
            yTopEx = _Wall.LeftSurface(rnd_EQ).Y
            If yTopEx <= _Section.RES.Top - _Section.RES.L Then
                ConsiderPartialSurcharge = False
            Else
                x24 = _Section.RES.x
                EL_x3_4 = _Section.RES.EL(_Section.NodeCount())
                ' The left side takes its numerator from GetDouble(3), while the right side uses
                ' GetDouble(9).
                s3 = BinaryResources.GetDouble(3) / EQ_Surch


                For i = 0 To rnd_EQ - 1
                    x3 = _Wall.LeftSurface(i).X
                    x4 = _Wall.LeftSurface(i + 1).X
                    y3 = _Wall.LeftSurface(i).Y
                    y4 = _Wall.LeftSurface(i + 1).Y


                    x_is_exceed_2 = GeometryHelpers.LinesIntersect(x24, EL_x3_4, s3, x3, y3, x4, y4, x23, y23)

                    If y3 <> yTopEx Or y4 <> yTopEx Then
                        If x_is_exceed_2 = True Then ConsiderPartialSurcharge = True

                    End If
                Next

                If x_is_exceed_2 = False Then

                    For i = 0 To rnd_EQ - 1
                        y3 = _Wall.LeftSurface(i).Y
                        y4 = _Wall.LeftSurface(i + 1).Y
                        If y3 <> y4 Then
                            ConsiderPartialSurcharge = True
                            Exit For
                        End If
                    Next i
                End If


            End If

        End If

        ' ForceWedgeAnalysis overrides every result of the scan, including an early False from the
        ' top-elevation test.
        If _Wall.WedgeSettingsData.ForceWedgeAnalysis = True Then ConsiderPartialSurcharge = True

        Dim Wi() As Double
        ' Wi is a local array sized NodeCount()+1; the wedge solver's values in it are not
        ' returned to the caller.
        ReDim Wi(_Section.NodeCount())

        If ConsiderPartialSurcharge = True Then
            ' DisplayCalculation and UseExtraWedgeOptimization land in the DidAlign and IS_EQ
            ' parameters, so here UseExtraWedgeOptimization decides whether the left factor
            ' settings may keep Is3D in analysis mode 1. ConsiderAddPos and compl_Analysis are
            ' both False.
            CalculateWedgeAnalysisActive(cc, _Section, SFD, EQ_Surch, _Wall, Tmp_Wall, cw, rnd_pile, NoS,
                                         pQpEn, SoilLayer_In, Excav_In, txt, Continue_2, MainForm,
                                         DisplayCalculation, UseExtraWedgeOptimization, _Curves, ka_SkinFriction,
                                         ReportUnits, CSt, Wi, False, False)

            UsedWedgeSolution = True
        End If


        Return UsedWedgeSolution

    End Function
    ''' <summary>
    ''' Dispatches the active wedge computation. With UseKaApproach off, AnalysisMode 0 picks a
    ''' slope-wall solver from WedgeMethod and AnalysisMode 1 runs the FactorSettingsLeft thrust
    ''' analysis; with UseKaApproach on, the vertical-stress Ka routine runs instead. Mode or method
    ''' values not listed run nothing, and Wi is filled only by the mode-0 solvers.
    ''' </summary>
    Public Sub CalculateWedgeAnalysisActive(ByVal cc As Integer, ByRef _Section As WallAnalysis.WallSolver, ByRef SFD As FlowBoundaryHelpers.AnalysisOptions,
                                         ByVal EQ_Surch As Double,
                                         ByRef _Wall As StageListHelpers.StageSettings, ByRef Tmp_Wall As StageListHelpers.StageSettings, ByVal cw As Integer, ByVal rnd_pile As Integer,
                                         ByRef NoS As Integer, ByRef pQpEn As List(Of EarthPressure.SoilLayer2), ByRef SoilLayer_In As SoilCodeDefaults.SoilCodeSet,
                                         ByRef Excav_In As SummaryTableBuilder.DesignSection, ByRef txt As System.Windows.Forms.TextBox,
                                         ByRef Continue_2 As Boolean, ByRef MainForm As HelixPile.FormMainNew,
                                         ByRef DidAlign As Boolean, ByRef IS_EQ As Boolean,
                                         ByRef _Curves As WallAnalysis.RetainingWall, ByRef ka_SkinFriction As FileUtilities.LogFile,
                                         ByRef CFS As CountryLookup.ProjectModel, ByRef CSt As Integer, ByRef Wi() As Double,
                                         ByVal ConsiderAddPos As Boolean, ByVal compl_Analysis As Boolean)

        Dim iAnalysisMode As Integer
        Dim iWedgeForce As Integer



        If _Wall.WedgeSettingsData.UseKaApproach = False Then
            iAnalysisMode = _Wall.WedgeSettingsData.AnalysisMode
            If iAnalysisMode = 0 Then
                ' WedgeMethod 0 is the CFS solver, 1 the plain solver and 2 the Newton-Raphson CFS
                ' solver.
                iWedgeForce = _Wall.WedgeSettingsData.WedgeMethod
                Select Case iWedgeForce
                    Case 0
                        ' Method 0 passes UseWedgeOptimization through, while method 2 below
                        ' always passes False; both receive ConsiderAddPos and compl_Analysis
                        ' unchanged.
                        Calculate_ActiveP_Slope_Wall_WithActiveCFS(cc, cw, _Section, SFD, _Wall, Tmp_Wall, CFS.Borings(Excav_In.BoringIndex), False, Wi,
                                                                   NoS, pQpEn, SoilLayer_In, Excav_In, _Wall.WedgeSettingsData.UseWedgeOptimization,
                                                                   txt, Continue_2, _Curves, ka_SkinFriction, CFS,
                                                                   0, ConsiderAddPos, compl_Analysis, False)

                    Case 1
                        Calculate_ActiveP_Slope_Wall(cc, cw, _Section, SFD, _Wall, Tmp_Wall, CFS.Borings(Excav_In.BoringIndex), False, Wi,
                                                     NoS, pQpEn, SoilLayer_In, Excav_In, _Wall.WedgeSettingsData.UseWedgeOptimization,
                                                     txt, Continue_2, _Curves, ka_SkinFriction, CFS)
                    Case 2
                        Calculate_ActiveP_Slope_Wall_WithActiveCFS_NewtonRapson(cc, cw, _Section, SFD, _Wall, Tmp_Wall, CFS.Borings(Excav_In.BoringIndex), False, Wi,
                                                                                NoS, pQpEn, SoilLayer_In, Excav_In, False,
                                                                                txt, Continue_2, _Curves, ka_SkinFriction, CFS,
                                                                                0, ConsiderAddPos, compl_Analysis, False)


                End Select

            ElseIf iAnalysisMode = 1 Then

                ' Is3D starts from Is3DActive and is then cleared by the shape-type check or when
                ' IS_EQ is False, so all three conditions must hold for a 3D active thrust.
                _Wall.FactorSettingsLeft.Is3D = _Wall.Is3DActive

                If Excav_In.ShapeType = BinaryResources.GetInt(3) Then _Wall.FactorSettingsLeft.Is3D = False
                If Excav_In.ShapeType = 1 Then _Wall.FactorSettingsLeft.Width3D = Excav_In.Depth2
                If IS_EQ = False Then _Wall.FactorSettingsLeft.Is3D = False

                _Wall.FactorSettingsLeft.AnalyzeWallThrustsActive(cc, _Section, cw, _Wall, Excav_In,
                                                                  CFS.Borings(Excav_In.BoringIndex), pQpEn, txt, MainForm,
                                                                  True, DidAlign, _Wall.EQ_Use, True, ka_SkinFriction, False,
                                                                  CFS, CSt)
            End If

        Else

            ' The Ka approach does not use Wi, Tmp_Wall, NoS or MainForm.
            _Wall.FactorSettingsLeft.CheckSlopeActive_VerticalStressKaApproach(cc, cw, _Section, SFD, _Wall,
                                                                               CFS.Borings(Excav_In.BoringIndex),
                                                                               pQpEn, SoilLayer_In,
                                                                               0,
                                                                               Excav_In, _Curves, CFS)

        End If
    End Sub

    ''' <summary>
    ''' Returns True when any surface segment on side cw that is not flat at the top elevation meets
    ''' the LinesIntersect test (or, on the right side, the extra comparison). Unlike
    ''' Check_Slope_Active_Solution it has no top-elevation early exit and no scan of segment
    ''' elevations afterwards; rnd_pile and the elevations read first do not affect the result.
    ''' </summary>
    Public Function CheckIsLevel(ByRef _Wall As StageListHelpers.StageSettings, ByRef _Section As WallAnalysis.WallSolver, ByVal cw As Integer,
                                 ByVal EQ_Surch As Double, ByVal rnd_pile As Integer) As Boolean

        Dim x23, y23, x24 As Double

        Dim yEL As Double = _Section.RES.EL(0)
        Dim EL_Bot As Double = _Section.RES.EL(rnd_pile)
        Dim EL_x3_4 As Double

        Dim SlopeFound As Boolean = False

        Dim yTopEx As Double
        Dim rnd_EQ, i As Integer
        Dim x_is_exceed_2 As Boolean

        Dim s3, x3, y3, x4, y4 As Double

        If cw = 1 Then
            yTopEx = _Wall.RightSurface(0).Y
            rnd_EQ = _Wall.RightSurface.GetUpperBound(0)
            ' Uses the same reference point and slope factor as Check_Slope_Active_Solution, so
            ' both methods judge the same geometry in the same way.
            x24 = _Section.RES.x + _Section.RES.x
            EL_x3_4 = _Section.RES.EL(_Section.NodeCount())
            s3 = BinaryResources.GetDouble(9) / EQ_Surch
            For i = 0 To rnd_EQ - 1
                x3 = _Wall.RightSurface(i).X
                x4 = _Wall.RightSurface(i + 1).X
                y3 = _Wall.RightSurface(i).Y
                y4 = _Wall.RightSurface(i + 1).Y

                x_is_exceed_2 = GeometryHelpers.LinesIntersect(x24, EL_x3_4, s3, x3, y3, x4, y4, x23, y23)

                If y3 <> yTopEx Or y4 <> yTopEx Then
                    If x_is_exceed_2 = True Then
                        SlopeFound = True
                    Else
                        If (x3 <= x24 + _Section.RES.L + x4) <= x24 + _Section.RES.L Then SlopeFound = True
                    End If
                End If
            Next
        End If
        ' The left side sets SlopeFound only from an intersection, and once set it stays True for
        ' the rest of the loop.
        If cw = -1 Then
            rnd_EQ = _Wall.LeftSurface.GetUpperBound(0)
            yTopEx = _Wall.LeftSurface(rnd_EQ).Y
            x24 = _Section.RES.x
            EL_x3_4 = _Section.RES.EL(_Section.NodeCount())
            s3 = BinaryResources.GetDouble(3) / EQ_Surch
            For i = 0 To rnd_EQ - 1
                x3 = _Wall.LeftSurface(i).X
                x4 = _Wall.LeftSurface(i + 1).X
                y3 = _Wall.LeftSurface(i).Y
                y4 = _Wall.LeftSurface(i + 1).Y

                x_is_exceed_2 = GeometryHelpers.LinesIntersect(x24, EL_x3_4, s3, x3, y3, x4, y4, x23, y23)

                If y3 <> yTopEx Or y4 <> yTopEx Then
                    If x_is_exceed_2 = True Then SlopeFound = True
                End If
            Next
        End If

        Return SlopeFound

    End Function

    ''' <summary>
    ''' Computes surcharges for _Section from wedge solutions. Cases 0 and 1 call the Newton-Raphson
    ''' surcharge solver directly. Case 2 solves the active wedge on copies of the section, once
    ''' without and once with ConsiderAddPos, and smooths the difference into _Section. It leaves
    ''' early when the surface top on side cw lies at or below RES.Top - RES.L.
    ''' </summary>
    Public Sub CalculateSurchargesFromWedgeSolution(ByRef conv As Boolean, ByVal ctrl_in As Integer, ByRef _Section As WallAnalysis.WallSolver, ByRef SFD As FlowBoundaryHelpers.AnalysisOptions,
                                                    ByVal EQ_Surch As Double, ByRef _Wall As StageListHelpers.StageSettings, ByRef Tmp_Wall As StageListHelpers.StageSettings,
                                                    ByVal cw As Integer, ByVal rnd_pile As Integer, ByRef NoS As Integer, ByRef pQpEn As List(Of EarthPressure.SoilLayer2), ByRef SoilLayer_In As SoilCodeDefaults.SoilCodeSet,
                                                    ByRef Excav_In As SummaryTableBuilder.DesignSection, ByRef txt As System.Windows.Forms.TextBox,
                                                    ByRef DisplayCalculation As Boolean, ByRef MainForm As HelixPile.FormMainNew,
                                                    ByRef OutCondition As Boolean, ByRef GetInner As Boolean,
                                                    ByRef _Curves As WallAnalysis.RetainingWall, ByRef ka_SkinFriction As FileUtilities.LogFile,
                                                    ByRef CFS As CountryLookup.ProjectModel, ByRef CSt As Integer, ByVal SplitSurcharges As Boolean)

        Dim x23, y23, x24 As Double

        Dim yEL As Double = _Section.RES.EL(0)
        Dim EL_Bot As Double = _Section.RES.EL(rnd_pile)
        Dim EL_x3_4 As Double

        Dim yTopEx As Double
        Dim rnd_EQ, i As Integer
        Dim x_is_exceed_2 As Boolean = False

        Dim s3, x3, y3, x4, y4 As Double

        If cw = 1 Then
            yTopEx = _Wall.RightSurface(0).Y
            rnd_EQ = _Wall.RightSurface.GetUpperBound(0)
            x24 = _Section.RES.x + _Section.RES.x
            EL_x3_4 = _Section.RES.EL(_Section.NodeCount())
            ' Exit Sub here means no solver runs and _Section is left unchanged.
            If yTopEx <= _Section.RES.Top - _Section.RES.L Then Exit Sub

            s3 = BinaryResources.GetDouble(9) / EQ_Surch
            For i = 0 To rnd_EQ - 1
                x3 = _Wall.RightSurface(i).X
                x4 = _Wall.RightSurface(i + 1).X
                y3 = _Wall.RightSurface(i).Y
                y4 = _Wall.RightSurface(i + 1).Y

                x_is_exceed_2 = GeometryHelpers.LinesIntersect(x24, EL_x3_4, s3, x3, y3, x4, y4, x23, y23)
            Next

        End If
        If cw = -1 Then
            rnd_EQ = _Wall.LeftSurface.GetUpperBound(0)
            yTopEx = _Wall.LeftSurface(rnd_EQ).Y
            If yTopEx <= _Section.RES.Top - _Section.RES.L Then Exit Sub

            x24 = _Section.RES.x
            EL_x3_4 = _Section.RES.EL(_Section.NodeCount())
            s3 = BinaryResources.GetDouble(3) / EQ_Surch
            For i = 0 To rnd_EQ - 1
                x3 = _Wall.LeftSurface(i).X
                x4 = _Wall.LeftSurface(i + 1).X
                y3 = _Wall.LeftSurface(i).Y
                y4 = _Wall.LeftSurface(i + 1).Y
                x_is_exceed_2 = GeometryHelpers.LinesIntersect(x24, EL_x3_4, s3, x3, y3, x4, y4, x23, y23)
            Next

        End If

        Dim Wi() As Double
        ' Wi is sized from GetNd() here, where the Check_Slope methods use NodeCount().
        ReDim Wi(_Section.GetNd())

        ' The solvers get the object returned by Clone(False, False) instead of the project's
        ' boring entry, so boring changes made while solving stay off CFS.Borings.
        Dim BoringCopy As BoringHelpers.Boring = CFS.Borings(Excav_In.BoringIndex).Clone(False, False)

        ' The case number is FootingCount minus BinaryResources.GetInt(20); values other than 0, 1
        ' and 2 do nothing.
        Select Case Excav_In.FootingCount - BinaryResources.GetInt(20)
            Case 0

                ' Cases 0 and 1 differ only in the Boolean passed just before CSt (True here,
                ' False in case 1).
                Calculate_ActiveP_Slope_Wall_WithActiveCFS_NewtonRapson_AndSurcharge(ctrl_in, cw, _Section, SFD, _Wall, Tmp_Wall, BoringCopy, False, Wi,
                                                                                     NoS, pQpEn, SoilLayer_In, Excav_In, False, txt, DisplayCalculation,
                                                                                     _Curves, ka_SkinFriction, CFS, 0, True, CSt)
            Case 1

                Calculate_ActiveP_Slope_Wall_WithActiveCFS_NewtonRapson_AndSurcharge(ctrl_in, cw, _Section, SFD, _Wall, Tmp_Wall, BoringCopy, False, Wi,
                                                                                     NoS, pQpEn, SoilLayer_In, Excav_In, False, txt, DisplayCalculation,
                                                                                     _Curves, ka_SkinFriction, CFS, 0, False, CSt)
            Case 2

                Dim tmpSection As WallAnalysis.WallSolver
                Dim tmpSection_with_Surch As New WallAnalysis.WallSolver
                Dim Wall_tmp_Wedge_with_Surch As New StageListHelpers.StageSettings
                ' The wedge settings are forced onto a copy of _Wall: Ka approach off so the wedge
                ' branch runs, a fixed WedgeMethod, and no surcharge wedge or refinement. The
                ' caller's wall settings are not changed.
                _Wall.Copy(Wall_tmp_Wedge_with_Surch, True, True, True, True)

                Wall_tmp_Wedge_with_Surch.WedgeSettingsData.UseKaApproach = False
                Wall_tmp_Wedge_with_Surch.WedgeSettingsData.WedgeMethod = BinaryResources.GetInt(3)
                Wall_tmp_Wedge_with_Surch.WedgeSettingsData.UseSurchargeWedge = False
                Wall_tmp_Wedge_with_Surch.WedgeSettingsData.RefineSolution = False


                Dim Wi_Wedge() As Double
                ReDim Wi_Wedge(_Section.GetNd())
                Dim Wi_Wedge_with_Surch() As Double
                ReDim Wi_Wedge_with_Surch(_Section.GetNd())

                tmpSection = New WallAnalysis.WallSolver

                ' tmpSection holds the section for the run without ConsiderAddPos. When conv is
                ' True that run is skipped, and tmpSection stays an unsolved copy of _Section for
                ' the difference step.
                _Section.CopyTo(tmpSection, False, False, False, False)

                If conv = False Then
                    ' DisplayCalculation, OutCondition and GetInner land in the Continue_2,
                    ' DidAlign and IS_EQ parameters of CalculateWedgeAnalysisActive.
                    CalculateWedgeAnalysisActive(ctrl_in, tmpSection, SFD, EQ_Surch, Wall_tmp_Wedge_with_Surch, Tmp_Wall, cw, rnd_pile, NoS,
                                                 pQpEn, SoilLayer_In, Excav_In, txt, DisplayCalculation, MainForm,
                                                 OutCondition, GetInner, _Curves, ka_SkinFriction,
                                                 CFS, CSt, Wi_Wedge, False, False)
                End If

                _Section.CopyTo(tmpSection_with_Surch, False, False, False, False)

                ' The wall copy is rebuilt because the first run receives it ByRef and may have
                ' changed it; both runs must start from the same settings.
                _Wall.Copy(Wall_tmp_Wedge_with_Surch, True, True, True, True)
                Wall_tmp_Wedge_with_Surch.WedgeSettingsData.UseKaApproach = False
                Wall_tmp_Wedge_with_Surch.WedgeSettingsData.WedgeMethod = BinaryResources.GetInt(3)
                Wall_tmp_Wedge_with_Surch.WedgeSettingsData.UseSurchargeWedge = False
                Wall_tmp_Wedge_with_Surch.WedgeSettingsData.RefineSolution = False

                ' The second run differs from the first only by ConsiderAddPos = True, so the
                ' change between the two sections comes from that option alone.
                CalculateWedgeAnalysisActive(ctrl_in, tmpSection_with_Surch, SFD, EQ_Surch, Wall_tmp_Wedge_with_Surch, Tmp_Wall, cw, rnd_pile, NoS,
                                             pQpEn, SoilLayer_In, Excav_In, txt, DisplayCalculation, MainForm,
                                             OutCondition, GetInner, _Curves, ka_SkinFriction,
                                             CFS, CSt, Wi_Wedge_with_Surch, True, False)
                ' _Section receives the surcharges built from the difference between the two
                ' solved copies; SplitSurcharges and the project's unit system are passed on.
                SetSurchargesFromSaDifferenceWithSmoothing(tmpSection, tmpSection_with_Surch, cw, ctrl_in, _Section, SplitSurcharges, Excav_In.ProjectInfo.UnitSystem)
        End Select

    End Sub

    ''' <summary>
    ''' Writes spring-force differences between two solved sections into SFD's SurchargeK (springs
    ''' A) and SurchargeL (springs B) at column rnd_pile, for each node 0 to _Section1.GetNd where
    ''' _Section1's spring is active. Other nodes are left as they were. _Section2 must have at
    ''' least as many nodes as _Section1.
    ''' </summary>
    Public Sub SetSurchargesFromSaDifference(ByRef _Section1 As WallAnalysis.WallSolver, ByRef _Section2 As WallAnalysis.WallSolver, ByRef ctrl_in As Integer, ByRef rnd_pile As Integer, ByRef SFD As WallAnalysis.WallSolver, ByVal Check_IS_KA As Boolean)
        Dim i As Integer

        ' Check_IS_KA True adds to the existing surcharges; False overwrites them.
        If Check_IS_KA = True Then
            If ctrl_in <= 0 Then
                For i = 0 To _Section1.GetNd
                    If _Section1.ActiveSpringsA(i).IsActive(rnd_pile) Then
                        ' ctrl_in <= 0 uses active springs with a positive sign. Each difference
                        ' n2 - n1 is floored at BinaryResources.GetDouble(8); for example, 12.5 -
                        ' 10 gives 2.5 unless that floor is larger.
                        SFD.SurchargeK(i, rnd_pile) += Math.Max(_Section2.ActiveSpringsA(i).n(rnd_pile) - _Section1.ActiveSpringsA(i).n(rnd_pile), BinaryResources.GetDouble(8))
                    End If
                    If _Section1.ActiveSpringsB(i).IsActive(rnd_pile) Then
                        SFD.SurchargeL(i, rnd_pile) += Math.Max(_Section2.ActiveSpringsB(i).n(rnd_pile) - _Section1.ActiveSpringsB(i).n(rnd_pile), BinaryResources.GetDouble(8))
                    End If
                Next
            Else
                For i = 0 To _Section1.GetNd
                    If _Section1.PassiveSpringsA(i).IsActive(rnd_pile) Then
                        ' Any other ctrl_in uses passive springs and stores the floored difference
                        ' negated, so the same 2.5 example gives -2.5.
                        SFD.SurchargeK(i, rnd_pile) += -Math.Max(_Section2.PassiveSpringsA(i).n(rnd_pile) - _Section1.PassiveSpringsA(i).n(rnd_pile), BinaryResources.GetDouble(8))
                    End If
                    If _Section1.PassiveSpringsB(i).IsActive(rnd_pile) Then
                        SFD.SurchargeL(i, rnd_pile) += -Math.Max(_Section2.PassiveSpringsB(i).n(rnd_pile) - _Section1.PassiveSpringsB(i).n(rnd_pile), BinaryResources.GetDouble(8))
                    End If
                Next
            End If
        Else
            ' These overwrite branches mirror the additive ones above, with the same floors and
            ' signs.
            If ctrl_in <= 0 Then
                For i = 0 To _Section1.GetNd
                    If _Section1.ActiveSpringsA(i).IsActive(rnd_pile) Then
                        SFD.SurchargeK(i, rnd_pile) = Math.Max(_Section2.ActiveSpringsA(i).n(rnd_pile) - _Section1.ActiveSpringsA(i).n(rnd_pile), BinaryResources.GetDouble(8))
                    End If
                    If _Section1.ActiveSpringsB(i).IsActive(rnd_pile) Then
                        SFD.SurchargeL(i, rnd_pile) = Math.Max(_Section2.ActiveSpringsB(i).n(rnd_pile) - _Section1.ActiveSpringsB(i).n(rnd_pile), BinaryResources.GetDouble(8))
                    End If
                Next
            Else
                For i = 0 To _Section1.GetNd
                    If _Section1.PassiveSpringsA(i).IsActive(rnd_pile) Then
                        SFD.SurchargeK(i, rnd_pile) = -Math.Max(_Section2.PassiveSpringsA(i).n(rnd_pile) - _Section1.PassiveSpringsA(i).n(rnd_pile), BinaryResources.GetDouble(8))
                    End If
                    If _Section1.PassiveSpringsB(i).IsActive(rnd_pile) Then
                        SFD.SurchargeL(i, rnd_pile) = -Math.Max(_Section2.PassiveSpringsB(i).n(rnd_pile) - _Section1.PassiveSpringsB(i).n(rnd_pile), BinaryResources.GetDouble(8))
                    End If
                Next
            End If
        End If

    End Sub


End Module
