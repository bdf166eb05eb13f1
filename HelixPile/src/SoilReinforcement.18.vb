#Region "Imports"

Imports System.Math
Imports System.Drawing.Drawing2D

#End Region ' Imports

#Disable Warning IDE1006 ' Naming Styles

''' <summary>
''' ASD 2015
''' </summary>
Partial Module SoilReinforcement

    Partial Public Class Support

        '-------------------
        'Support Information
        '-------------------

        ' Support / Stage Specific Information

        ' Check if slab is treated as a plug

        ''' <summary>
        ''' Add the soil reinforcement part of lateral Pressure due to any surcharge entered
        ''' </summary>
        Public Shared Sub SoilReinf_PlaceQy_Surcharges(ByRef Arrays As AnchorModule.StageArrays, ByRef Criticals As List(Of SurchargeCalculations.Surcharge), ByRef StageNum As Integer, ByRef Stage As StageListHelpers.StageSettings, ByRef Wall As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel, ByRef Code As SoilCodeDefaults.SoilCodeSet, ByRef UnitIndex As Integer, ByRef Section As SummaryTableBuilder.DesignSection, ByRef IsUltimate As Boolean, ByVal OmitLiveLoads As Boolean, ByVal LoadScale As Double, ByVal IncludeAccidental As Boolean)

            ' make sure there is surcharge information to intercept
            '-----------------------------------------------------

            If Criticals.Count = 0 Then Exit Sub

            ' Each pass of the loop below pairs node Counter with node Counter + 1, so the upper
            ' bound is also the number of segments.
            Dim UPPERBOUND As Integer 'upperbound of the X arrays

            UPPERBOUND = Arrays.XValues.GetUpperBound(0)

            Dim f_name As String = ""

            '** Now check to see if the surcharges begin and end at the same location, if so then exit the subroutine *******************************************

            If Arrays.XValues(0) = Arrays.XValues(UPPERBOUND) Then

                ' Only the first and last X are compared: a span whose two ends share an X is
                ' treated as having no length, and nothing is loaded.
                Exit Sub

            End If

            '** Determine and Place the Lateral Pressures and Forces due to the Surcharges on the model **************************************

            Dim phiP_FV As Double

            ' The counter starts at -1 and is raised at the top of each pass, so the first
            ' surcharge gets 0. It is raised even for a surcharge that is skipped below, so it
            ' always matches the surcharge's position in Criticals.
            Dim Surcharge_Volumetric_Count As Integer 'gives some control as to which volumetric load is being shifted down.
            Surcharge_Volumetric_Count = -1

            For Each CC As SurchargeCalculations.Surcharge In Criticals

                Surcharge_Volumetric_Count += 1

                'show or not accidental compaction surcharge
                If IncludeAccidental Or Not (CC.IsFieldSurcharge And Not CC.IsOnWall) Then

                    ' The vertical load factor is found once per surcharge and then reused for
                    ' every segment of the span.
                    phiP_FV = FootingLoadFactors.LoadFactor_StripSurchargeVerticalDirection(StageNum, CC, Surcharge_Volumetric_Count, Section, Stage, Code, UnitIndex, f_name, IsUltimate, OmitLiveLoads, LoadScale, "", False, Nothing)

                    ' For N + 1 nodes there are N segments. For example, an upper bound of 3 gives
                    ' segments 0–1, 1–2 and 2–3.
                    For Counter As Integer = 0 To UPPERBOUND - 1 '0 to less than the last array position
                        ' Both shares are reset on every pass, so nothing from the previous
                        ' segment carries into the next call.
                        Dim Q_Splitted As Double = 0 'splits up Q (the surcharge) in between the two nodes
                        Dim Q_T As Double = 0
                        Dim X1 As Double = Arrays.XValues(Counter) 'X1
                        Dim Z1 As Double = Arrays.Widths(Counter) 'Z1
                        Dim X2 As Double = Arrays.XValues(Counter + 1) 'X2
                        Dim Z2 As Double = Arrays.Widths(Counter + 1) 'Z2
                        ' The ground surface elevation is taken at both ends of the segment and
                        ' passed to the strip-load routine.
                        Dim Y_suface1 As Double = SurfaceCalculations.Y_Surface(StageNum, X1, Stage, Wall, Project, False)
                        Dim Y_suface2 As Double = SurfaceCalculations.Y_Surface(StageNum, X2, Stage, Wall, Project, False)

                        'use the right load distribution. As we are looking for surcharge we do not need the force but just the Qy
                        SlopeStability2.Qy_StripLoad(StageNum, CC, X1, Z1, X2, Z2, Y_suface1, Y_suface2, Stage, Wall, Q_Splitted, Q_T, phiP_FV, Project)

                        ' Negative shares are clamped to zero, so a surcharge can only add to the
                        ' node values.
                        Q_Splitted = Max(Q_Splitted, 0)
                        Q_T = Max(Q_T, 0)
                        ' The start node gets the first share and the end node gets the second.
                        ' Each inner node therefore collects from two segments; node 1, for
                        ' example, gets Q_T from segment 0 and Q_Splitted from segment 1.
                        Arrays.Stiffness(Counter) += Q_Splitted
                        Arrays.Stiffness(Counter + 1) += Q_T

                    Next

                End If 'possibly to omit accidental surcharge

            Next

        End Sub

        ''' <summary>
        ''' Add the soil reinforcement part of lateral Pressure due to any line footing entered
        ''' </summary>
        Public Shared Sub SoilReinf_LineFootingsSur(ByRef StageNum As Integer, ByRef Arrays As AnchorModule.StageArrays, ByRef LF As List(Of FootingModule.Footing), ByRef Solver As WallAnalysis.WallSolver, ByRef EF As Double, ByRef AF As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef UnitIndex As Integer, ByRef Layers As List(Of EarthPressure.SoilLayer2), ByRef Section As SummaryTableBuilder.DesignSection, ByRef Code As SoilCodeDefaults.SoilCodeSet, ByRef Wall As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel, ByRef YInt As Double, ByVal OmitLiveLoads As Boolean)

            '** Place Line Surcharges *********************************************************************************************************************************************************

            If LF.Count = 0 Then Exit Sub

            ' Bweight is YInt with a floor of 1.25: YInt 0.8 gives 1.25 and YInt 2 gives 2. The
            ' same value is passed as both Bweight and Bweight_Array.
            Dim Bweight As Double
            Dim i As Integer 'temp counter for count lines.
            Bweight = YInt * 1.0
            Bweight = Max(Bweight, 1.25)
            Dim BweightArray As Double = Bweight
            ' If any footing throws, the exception is swallowed and the loop ends, so the footings
            ' after it are not placed.
            Try
                For i = 0 To LF.Count - 1
                    If LF(i).IsActive(StageNum) Then
                        ' The AF slot of the per-footing routine receives Solver.RES.y.
                        SoilReinf_Line_FootingSur(StageNum, Arrays, LF(i), Solver, EF, Solver.RES.y, Stage, UnitIndex, Section, Code, Bweight, BweightArray, Wall, Project, OmitLiveLoads)
                    End If
                Next
            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' ADD THE SOIL REINFORCEMENT PART of LINE FOOTINGS
        ''' </summary>
        Public Shared Sub SoilReinf_Line_FootingSur(ByRef StageNum As Integer, ByRef Arrays As AnchorModule.StageArrays, ByRef LF As FootingModule.Footing, ByRef Solver As WallAnalysis.WallSolver, ByRef EF As Double, ByRef AF As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef UnitIndex As Integer, ByRef Section As SummaryTableBuilder.DesignSection, ByRef Code As SoilCodeDefaults.SoilCodeSet, ByVal Bweight As Double, ByVal Bweight_Array As Double, ByRef Wall As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel, ByVal OmitLiveLoads As Boolean)

            Dim count, Up_ctr As Integer
            Dim X1, Z1, X2, Z2 As Double
            Dim d1 As Double = Solver.RES.y - Bweight_Array
            Dim d2 As Double = Solver.RES.y + Bweight
            Dim d1_Element As Double = 0
            Dim ratio As Double

            Dim phiS_lf As Double 'phi value for live load case.

            Try

                ' The factor comes from the first case of the code set. The favourable factor is
                ' used when live loads are omitted.
                If OmitLiveLoads Then
                    phiS_lf = Code.Cases(0).F_LPfavor
                Else
                    phiS_lf = Code.Cases(0).F_LP
                End If

                ' Active status is tested again here, so a direct call for an inactive footing
                ' changes nothing.
                If LF.IsActive(StageNum) Then
                    ' This is the footing width projected with THETA in degrees. THETA 0 gives
                    ' BaseWidthY, and THETA 90 gives BaseWidthX.
                    Dim bxinc_Wx As Double = LF.BaseWidthX * Sin(LF.THETA * PI / 180) + LF.BaseWidthY * Cos(LF.THETA * PI / 180)

                    Try
                        If Arrays.XValues IsNot Nothing Then
                            Up_ctr = Arrays.XValues.GetUpperBound(0)

                            ' A span whose first and last X are equal is skipped, as in the
                            ' surcharge routine.
                            If Arrays.XValues(0) <> Arrays.XValues(Up_ctr) Then
                                For count = 0 To Up_ctr - 1
                                    d1 = 0
                                    d2 = 0
                                    X1 = Arrays.XValues(count)
                                    Z1 = Arrays.Widths(count)
                                    X2 = Arrays.XValues(count + 1)
                                    Z2 = Arrays.Widths(count + 1)

                                    SurfaceCalculations.Y_Surface(StageNum, X1, Stage, Wall, Project, False)
                                    SurfaceCalculations.Y_Surface(StageNum, X2, Stage, Wall, Project, False)

                                    ' The window is centred on Solver.RES.y, and its half-width is
                                    ' |bxinc_Wx + BaseElevation - Z1|. For example, with a width
                                    ' of 2, a base elevation of 10 and Z1 of 9, the half-width is
                                    ' 3 and the window is y - 3 to y + 3.
                                    d1 = Solver.RES.y - (bxinc_Wx + LF.BaseElevation - Z1) * 1.0
                                    d2 = Solver.RES.y + (bxinc_Wx + LF.BaseElevation - Z1) * 1.0
                                    d1_Element = Abs(bxinc_Wx + LF.BaseElevation - Z1)

                                    ratio = 0
                                    ' This is the footing load that falls inside the slice between
                                    ' X1 and X2, scaled by the live-load factor.
                                    ratio = phiS_lf * FootingModule.P_FootingWithinSlice(LF, StageNum, d1, d2, X1, X2, Section, Z1, Z2, Project)

                                    ' The load is divided by the half-width only when that width
                                    ' is nonzero; otherwise the factored load is kept as it is.
                                    If Abs(d1_Element) > 0 Then
                                        ratio = ratio / Abs(d1_Element)
                                    End If

                                    ' A zero ratio leaves the node untouched. Otherwise the ratio
                                    ' is spread over the segment length; for example, 12 over a
                                    ' length of 4 gives 3. The value is assigned, not added, so it
                                    ' replaces what the node held.
                                    If ratio <> 0 Then
                                        d1 = ratio / Abs(X1 - X2)
                                        d2 = ratio / Abs(X1 - X2)
                                        Arrays.Stiffness(count) = d1
                                        Arrays.Stiffness(count) = d2

                                    End If
                                Next
                            End If
                        End If
                    Catch ex As Exception

                    End Try

                End If

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Add the soil reinforcement part of lateral Pressure due to any Line Load Entered,
        ''' </summary>
        Public Shared Sub SoilReinf_Line_QyLineLoad(ByRef Arrays As AnchorModule.StageArrays, ByRef PtIndex As Integer, ByRef Load As LineLoads.LineLoad, ByRef Q As Double)

            Dim F As Double

            ' Without X values there is no span to place the load on.
            If Arrays.XValues Is Nothing Then Exit Sub

            Dim UB As Integer 'upperbound of the X arrays

            UB = Arrays.XValues.GetUpperBound(0)

            ' A span whose first and last X are equal has no length, so the load is not placed.
            If Arrays.XValues(0) = Arrays.XValues(UB) Then Exit Sub

            Dim N, O As Double

            ' N and O are the larger and smaller end X, so the range test works whichever way the
            ' X values run.
            N = Max(Arrays.XValues(0), Arrays.XValues(UB))
            O = Min(Arrays.XValues(0), Arrays.XValues(UB))

            ' A load whose X lies outside the span is ignored.
            If Load.XPosition >= O And Load.XPosition <= N Then

                Dim H As Integer

                For H = 0 To UB - 1

                    ' The first segment whose X range contains the load is used. A load sitting
                    ' exactly on a shared node matches the earlier segment.
                    If Min(Arrays.XValues(H), Arrays.XValues(H + 1)) <= Load.XPosition And Max(Arrays.XValues(H + 1), Arrays.XValues(H)) >= Load.XPosition Then

                        With Arrays

                            '-------------------------------------
                            F = GeometryHelpers.Find_VALinBetweenX(Load.XPosition, .XValues(H), .Widths(H), .XValues(H + 1), .Widths(H + 1))

                            ' If the load point's Z is below F, nothing is written for this load.
                            If Load.ZPositions(PtIndex) < F Then Exit For

                            Dim CL As Double

                            CL = Q

                            ' The segment's Y limit is replaced, not added to. For example, a Pz
                            ' of 10 with Q of 0.5 gives 5.
                            .QLimitY(H) = Load.PzLoads(PtIndex) * CL

                            ' Only one segment ever receives the load.
                            Exit For

                        End With

                    End If

                Next

            End If

        End Sub

        ''' <summary>
        ''' Starting from (BaseOffset, Elevation), this steps back along Angle by the total length
        ''' Lfree + Lfix.
        ''' </summary>
        Public Function ReturnEndPointTBnotConnectedEnd() As SlabReinforcement.SlabPoint

            Return New SlabReinforcement.SlabPoint With {.X = Me.BaseOffset - (Me.Lfree + Me.Lfix) * System.Math.Cos(GeometryHelpers.ToRadians(Me.Angle)), .Z = Me.Elevation - (Me.Lfree + Me.Lfix) * System.Math.Sin(GeometryHelpers.ToRadians(Me.Angle))}

        End Function


        ''' <summary>
        ''' This uses the same formula as ReturnEndPointTBnotConnectedEnd, so the two functions
        ''' return equal points.
        ''' </summary>
        Public Function GetEndPoint() As SlabReinforcement.SlabPoint
            Return New SlabReinforcement.SlabPoint With {.X = Me.BaseOffset - (Me.Lfree + Me.Lfix) * System.Math.Cos(GeometryHelpers.ToRadians(Me.Angle)), .Z = Me.Elevation - (Me.Lfree + Me.Lfix) * System.Math.Sin(GeometryHelpers.ToRadians(Me.Angle))}
        End Function


        Function GetXMLcriticalResults(ByRef i As Integer) As FormulaFormatting.FractionBuilder

            ' For Type 7 the result is the entry with the highest StressCheck among the results of
            ' stress point i. For every other type it is MyXML(i).
            Select Case Type
                Case 7
                    If Me.AnchorData IsNot Nothing Then
                        Dim best As Integer = 0
                        ' Seeding from entry 0 gives a valid answer even when there is only one
                        ' entry. Because the test is a strict >, ties keep the earliest index.
                        Dim maxStress As Double = Me.AnchorData.StressPoints(i).PYpileRES(0).StressCheck

                        For y_i As Integer = 0 To Me.AnchorData.StressPoints(i).PYpileRES.GetUpperBound(0)

                            If Me.AnchorData.StressPoints(i).PYpileRES(y_i).StressCheck > maxStress Then

                                best = y_i

                                maxStress = Me.AnchorData.StressPoints(i).PYpileRES(y_i).StressCheck

                            End If

                        Next

                        Return Me.AnchorData.StressPoints(i).MyXML(best)
                    Else
                        ' A Type 7 support without anchor data returns Nothing.
                        Return Nothing
                    End If

                Case Else

                    Return MyXML(i)

            End Select

        End Function

        ''' <summary>
        ''' Set the color if found unsatisfied anywhere
        ''' </summary>
        Public Function ReturnSTRcolor(ByRef i As Integer, ByRef Tb As Calculations.Tieback, ByRef sett() As Boolean, ByRef [bool] As Boolean) As System.Drawing.Color
            ' The tieback's strand colour is kept unless setting 71 and the flag are both true. In
            ' that case a stress colour is used, with the stage index clamped to the last IsActive
            ' index. This function passes 1 where ReturnGEOcolor passes 2.
            Dim color As System.Drawing.Color = Tb.StrandColor
            If sett(71) And [bool] Then
                color = SupportDrawingModule.BoringSectionRenderer.SupportStressColor(Me, Math.Min(i, Me.IsActive.GetUpperBound(0)), 1, 0)
            End If
            Return color
        End Function


        ''' <summary>
        ''' Set the color if found unsatisfied anywhere
        ''' </summary>
        Public Function ReturnGEOcolor(ByRef i As Integer, ByRef Tb As Calculations.Tieback, ByRef sett() As Boolean, ByRef [bool] As Boolean) As System.Drawing.Color
            ' This matches ReturnSTRcolor, except that it starts from the fix colour and passes 2.
            Dim color As System.Drawing.Color = Tb.FixColor
            If sett(71) And [bool] Then
                color = SupportDrawingModule.BoringSectionRenderer.SupportStressColor(Me, Math.Min(i, Me.IsActive.GetUpperBound(0)), 2, 0)
            End If
            Return color
        End Function

        Public Function SupportIsSteep() As Boolean
            Dim L_FRR As Double = 0.0# ' if a gravity wall found 0 is OK for all

            ' Both branches compute the same value, so the result does not depend on Type.
            Select Case Type
                Case KindHeelBlock
                    L_FRR = GeometryHelpers.ToRadians(Angle)
                Case Else
                    L_FRR = GeometryHelpers.ToRadians(Angle)
            End Select

            ' A support counts as steep when the magnitude of the tangent of its angle is 1 or
            ' more.
            If Math.Abs(Math.Tan(L_FRR)) >= 1 Then
                Return True ' steep
            Else
                Return False
            End If

        End Function

        Public Function ReturnFstarMin() As Double
            ' A support with no child list returns 0.
            If Me.ChildSupports Is Nothing Then Return 0

            ' The running minimum starts at 3, so the result never exceeds 3. With no active
            ' children the result is 3.
            Dim f As Double = 3 ' big number

            For i = 0 To Me.ChildSupports.Count - 1
                ' Each child is matched to the IsActive entry at its own index, clamped to the
                ' last entry.
                Dim count = Math.Min(i, Me.IsActive.GetUpperBound(0))
                If Me.IsActive(count) Then
                    ' Once f has gone below zero, the next active child's value replaces it
                    ' instead of being compared with it.
                    If f < 0 Then
                        f = Me.ChildSupports(i).ReturnFstarMin
                    Else
                        f = Math.Min(f, Me.ChildSupports(i).ReturnFstarMin)
                    End If
                End If
            Next

            Return f
        End Function

        Public Function ReturnFstarMax() As Double
            If Me.ChildSupports Is Nothing Then Return 0

            ' The running maximum starts at 0, so the result is never negative. With no active
            ' children the result is 0.
            Dim f As Double = 0

            For i = 0 To Me.ChildSupports.Count - 1
                Dim count = Math.Min(i, Me.IsActive.GetUpperBound(0))
                If Me.IsActive(count) Then

                    f = Math.Max(f, Me.ChildSupports(i).ReturnFstarMax)
                End If
            Next

            Return f
        End Function


        Public Function ReturnFmax(ByRef i As Integer, Optional absolut As Boolean = True) As Double

            ' With the default absolut = True, a force of -40 and a Depth of 25 give 40. With
            ' absolut = False they give max(-40, 25) = 25.
            Dim f As Double = Me.AxialForces(i)
            If absolut Then f = Math.Abs(f)

            ' Depth is used only when it holds index i; otherwise the force alone is returned.
            If Me.Depth IsNot Nothing Then
                If Me.Depth.GetUpperBound(0) >= i Then
                    f = Math.Max(f, Me.Depth(i))
                End If
            End If
            Return f
        End Function
        Public Function ReturnFmin(ByRef i As Integer) As Double
            ' No absolute value is taken here, so a force of -40 with a Depth of 25 gives 25.
            ' Depth is read only when DisplacementsEnd holds index i.
            Dim f As Double = Me.AxialForces(i)
            If Me.DisplacementsEnd IsNot Nothing Then
                If Me.DisplacementsEnd.GetUpperBound(0) >= i Then
                    f = Math.Max(f, Me.Depth(i))
                End If
            End If
            Return f
        End Function


        Public Function ReturnFirstActiveStage() As Integer

            ' This returns the first stage index where the support is active, or -1 if it is never
            ' active.
            For i = 0 To Me.IsActive.GetUpperBound(0)
                If Me.IsActive(i) Then
                    Return i
                End If
            Next

            Return -1

        End Function
        ''' <summary>
        ''' Only stages after i are scanned, and the state at i itself is not checked. For example,
        ''' IsActive of T, T, F, T with i = 0 gives "Removed at 2".
        ''' </summary>
        Public Function ReturnDeactivatedAfterInteger(ByRef i As Integer) As String
            'Deactivated[at]17 or nothing if the support is continuously active or not activated at all.
            Dim msg As String = ""
            Dim GUB As Integer = Me.IsActive.GetUpperBound(0)

            ' When i is at or past the last stage, there is nothing after it and the result is
            ' empty.
            If i >= GUB Then
                msg = ""
            Else
                For index As Integer = i + 1 To GUB
                    If Not Me.IsActive(index) Then
                        msg = ("Removed at ") & index
                        Exit For
                    End If

                Next
            End If

            Return msg
        End Function


        Public Function TreatedAsPlug() As Boolean
            ' A missing array counts as a plug.
            If Me.TreatSlabAsPlug Is Nothing Then Return True

            ' Index 0 is skipped. A True at any later index means the slab is not a plug, so
            ' {True, False} still returns True.
            For i As Integer = 1 To Me.TreatSlabAsPlug.GetUpperBound(0)
                If TreatSlabAsPlug(i) Then Return False
            Next

            Return True

        End Function

    End Class


    Partial Public Class StrutChecker
        ' Ratio given when there is no capacity to divide by, as Perform_SupportStressChecks gives.
        Private Const StressVeryHigh As Double = 99

        ''' <summary>
        ''' Determine the FoS for each ASD component based on the interaction diagram approach for an RC Slab Support Rod or Bolt Support
        ''' </summary>
        Public Sub GenerateFiles_SlabSupportOneStage(ByRef Section As SummaryTableBuilder.DesignSection, ByRef StageNum As Integer, ByRef Materials1() As MaterialRoutines.Material, ByRef Materials2() As MaterialRoutines.Material, ByRef ConcCode As ConcreteCodeDefaults.ConcreteCode, ByVal FileName As String, ByVal FileIndex As Integer, ByVal Header As String, ByVal CaseIdx As Integer, ByVal UseSection As Boolean, ByRef FS As Double, ByRef Report As FormulaFormatting.FractionBuilder, ByRef Sections() As SectionModule.ConcreteSection, ByRef Supp As Support)

            Dim kk As Integer
            Dim PtAxial(), PtPos(), PtShear(), PtMoment(), PtAux1(), PtAux2() As Double

            ' This call fills the per-point axial, position, shear, moment and auxiliary arrays
            ' for this case, using 1.25 for both factors.
            Call SummaryTableBuilder.DetermineSlabSupportCombinations(Supp, CaseIdx, PtAxial, PtPos, PtShear, PtMoment, PtAux1, PtAux2, 1.25, 1.25, Section.UseFE())

            Dim Code As New SoilCodeDefaults.SoilCodeSet
            'Replace temp ConcCodeIndex
            Section.Return_TempUserCode(CaseIdx, Code)

            ' The material factor comes from the temporary code set that was filled just above.
            Dim phi As Double = CodeSettings.CodeSetting.Return_PHI_MAT(Code, False)

            ' All the per-point result arrays are sized to this upper bound, so they run from 0 to
            ' SlabSupportPointCount.
            Dim SlabSupportPointCount As Integer = PtAxial.GetUpperBound(0)

            Dim MomentsA(SlabSupportPointCount) As Double

            Dim MomentsB(SlabSupportPointCount) As Double

            Dim RatiosNeg(SlabSupportPointCount) As Double

            Dim RatiosPos(SlabSupportPointCount) As Double

            Dim SlabSection As New SectionModule.ConcreteSection(0)
            Dim ShearCalc As New ShearDesign.ShearCalculator
            Dim SectState As New SectionAnalysis.SectionState

            Dim ConcCodeIndex As Integer = Section.ConcCodeIndex
            ShearCalc.PassConcreteCodeSettings(ConcCode, Section.ConcCodeIndex)
            Sections(Supp.Index).Copy(SlabSection)
            SlabSection.TreatAsSlab = True

            ' A Type 0 section is made rectangular: the web is widened to at least the flange
            ' width, and the flange is set equal to it. For example, a web of 0.3 with a flange of
            ' 1.0 gives 1.0 for both. Type 1 is left as it is, and any other type becomes 0
            ' without the widening.
            If SlabSection.Type = 0 Then
                SlabSection.WebThickness = Math.Max(SlabSection.WebThickness, SlabSection.FlangeWidth)
                SlabSection.FlangeWidth = SlabSection.WebThickness
            Else
                If SlabSection.Type = 1 Then

                Else
                    SlabSection.Type = 0

                End If
            End If

            Dim kt As Double = ShearCalc.Return_kt(Section.ProjectInfo, SlabDesign.MaterialCodes(ConcCodeIndex))

            SlabSection.ConcreteDesignStrength = ShearCalc.Return_Fcd(SlabSection.ConcreteStrength, SlabDesign.MaterialCodes(ConcCodeIndex).gConc, SlabDesign.MaterialCodes(ConcCodeIndex).TensionStrength, kt)

            SlabSection.DesignSteelYield = ShearCalc.Return_Fyd(SlabDesign.MaterialCodes(ConcCodeIndex), SlabSection.SteelYieldStrength, SlabDesign.MaterialCodes(ConcCodeIndex).gSteel, Section.ProjectInfo) 'Elastic range of Steel Stress Strain Curve

            SectState.ConcMatIndex = SlabSection.ConcMatIndex

            SectState.RebarMatIndex = SlabSection.RebarMatIndex

            ' The section state must be filled before GenerateEnvelope, which builds the
            ' interaction envelope from it.
            SectState.SetFromConcreteSection(SlabSection, 0.0#, True, True, True, 0, True, 1, Materials1, Materials2, Section.ProjectInfo)

            SectState.GenerateEnvelope(Materials2, Materials1, SlabSection, SlabDesign.MaterialCodes(ConcCodeIndex), phi, Section.ProjectInfo, False, False, 0.0#)
            'GenerateEnvelope also populate the Sto files.

            'Calculate the Shear Capacities

            Report.Add_SimpleText("For positive moments:")

            Dim TauS_STR_L As Double

            Dim AS1_MO As New BeamLoadFunctions.BeamLoad

            Dim ShearFlag As Boolean
            Dim ShearValue As Double
            Dim ShearOption As Boolean

            AS1_MO.AxialForce = 0

            ' The same capacity call runs twice with identical arguments, once under each report
            ' heading.
            TauS_STR_L = ShearCalc.ConcreteSection_ShearCapacity(SlabSection, SlabDesign.MaterialCodes(ConcCodeIndex), Report, AS1_MO, False, ShearFlag, ShearValue, ShearOption, Section.ProjectInfo, True, phi, 0.0#, 0.0#)

            AS1_MO.AxialForce = 0

            Report.Add_SimpleText("For negative moments:")

            'Calculate the Shear Capacities

            Dim TauS_STR_R As Double

            TauS_STR_R = ShearCalc.ConcreteSection_ShearCapacity(SlabSection, SlabDesign.MaterialCodes(ConcCodeIndex), Report, AS1_MO, False, ShearFlag, ShearValue, ShearOption, Section.ProjectInfo, True, phi, 0.0#, 0.0#)

            ' DetermineSlabSupportRatios, called below, writes AuxValue9 and AuxValue10 again when
            ' the support is active in this case.
            Supp.AuxValue9(CaseIdx) = TauS_STR_L 'This stores positive shear

            Supp.AuxValue10(CaseIdx) = TauS_STR_R 'This stores negative shear

            ' By default the checks run on the adjusted working section. When UseSection is set,
            ' the indexed section's arrays and envelope are used instead.
            If UseSection = False Then 'default

                'action moments are NOT factored
                Call GeometryHelpers.Array_Copy(SectState.Strains, SlabSection.AxialLoads, 0.0#)
                Call GeometryHelpers.Array_Copy(SectState.Capacities, SlabSection.BarDiametersY, 0.0#)
                Call SlabAllowableMoments_STRChecksStage(Supp, SlabSection, CaseIdx, True)
                Call SlabSection.UltimateMoments_STRChecksStageMultiplePoints(SlabSection, True, PtAxial, PtMoment, MomentsA, MomentsB, RatiosPos)
                Call SlabSection.UltimateMoments_STRChecksStageMultiplePoints(SlabSection, False, PtAxial, PtMoment, MomentsA, MomentsB, RatiosNeg)
            Else
                Call GeometryHelpers.Array_Copy(SectState.Strains, Sections(Supp.Index).AxialLoads, 0.0#)
                Call GeometryHelpers.Array_Copy(SectState.Capacities, Sections(Supp.Index).BarDiametersY, 0.0#)
                Call SlabSection.UltimateMoments_STRChecksStageMultiplePoints(Sections(Supp.Index), True, PtAxial, PtMoment, MomentsA, MomentsB, RatiosPos)
                Call SlabSection.UltimateMoments_STRChecksStageMultiplePoints(Sections(Supp.Index), False, PtAxial, PtMoment, MomentsA, MomentsB, RatiosNeg)
            End If

            ' These arrays have a single column because there is one shear check per point.
            Dim ShearRatios(SlabSupportPointCount, 0) As Double

            Dim ShearCaps(SlabSupportPointCount, 0) As Double

            Dim Zc As Double = Supp.AxialForces(CaseIdx)

            Dim Mc As Double = Supp.MomentsPrimary(CaseIdx)

            Dim Pult, Pult_Neg, Mult, Mult_Neg, Pint, Mint As Double

            'Lets begin with the combined capacity calculation for all pt along the slab width

            Try

                ' In the UseSection branch, kk has not yet been assigned by the loop below, so it
                ' is 0 and point 0's load is used.
                If Not UseSection Then

                    Call SlabAllowableMoments_STRChecksStage(SlabSection, True, Zc, Mc, Pult, Pult_Neg, Mult, Mult_Neg, Pint, Mint)

                Else

                    Call SlabAllowableMoments_STRChecksStage(Sections(Supp.Index), True, PtAxial(kk), PtMoment(kk), Pult, Pult_Neg, Mult, Mult_Neg, Pint, Mint)

                End If

            Catch ex As Exception

            End Try

            ' Each point's shear ratio is |V| over the positive-moment shear capacity. For
            ' example, V 30 against 120 gives 0.25. A capacity of zero gives 99.
            For kk = 0 To SlabSupportPointCount

                ShearCaps(kk, 0) = Math.Abs(TauS_STR_L)

                If ShearCaps(kk, 0) > 0 Then

                    'We want to compare Shear at the face of the wall with the capacity of the slab (Vp)

                    ShearRatios(kk, 0) = Math.Abs(PtShear(kk)) / ShearCaps(kk, 0)

                Else

                    ShearRatios(kk, 0) = StressVeryHigh

                End If

            Next

            ' RatiosNeg and RatiosPos become the moment ratios, ShearRatios the bypass ratios and
            ' ShearCaps the load ratios, and MomentsA and MomentsB the directional arrays. The
            ' call also sets UtilizationStr for this case.
            Call DetermineSlabSupportRatios(Supp, CaseIdx, RatiosNeg, RatiosPos, ShearRatios, ShearCaps, MomentsA, MomentsB)

            ' The utilisation just written by DetermineSlabSupportRatios is the starting point,
            ' and the checks below can only raise it.
            Dim invr As Double = Supp.UtilizationStr(CaseIdx)

            ' The ultimate values are stored before the safety-factor rescaling below.
            Supp.PultSTR(CaseIdx) = Pult

            Supp.Pult(CaseIdx) = Pult

            Supp.Depths(CaseIdx) = Mult

            Supp.AuxValue4(CaseIdx) = Mult_Neg

            ' The capacities are rescaled from 1.25 to FS. For example, FS 2.5 halves them, so a
            ' Pult of 800 becomes 400.
            If FS <> 1.25 Then

                Pult *= 1.25 / FS

                Pult_Neg *= 1.25 / FS

                Mult *= 1.25 / FS

                Mult_Neg *= 1.25 / FS

                Pint *= 1.25 / FS

                Mint *= 1.25 / FS

            End If

            Supp.PallSTR(CaseIdx) = Pult

            Supp.Pall(CaseIdx) = Pult

            Supp.LayerForces(CaseIdx) = Mult

            ' A negative moment replaces the stored moment capacity with the rescaled negative
            ' one; the next ratio divides by it.
            If Mc < 0 Then Supp.Depths(CaseIdx) = Mult_Neg

            Dim Temp1 As Double

            Try
                ' Compression, with Zc at zero or above, is divided by Pult, and tension by
                ' Pult_Neg. A zero capacity gives Infinity or NaN rather than an exception, so the
                ' catch value applies only to other failures.
                If Zc >= 0 Then
                    Temp1 = Zc / Pult
                Else
                    Temp1 = Zc / Pult_Neg
                End If

            Catch ex As Exception

                Temp1 = StressVeryHigh

            End Try

            invr = Math.Max(invr, Temp1)

            Dim Temp2 As Double

            Try
                Temp2 = Mc / Supp.Depths(CaseIdx)
            Catch ex As Exception
                Temp2 = StressVeryHigh

            End Try


            ' An infinite utilisation is replaced only by a moment ratio of 1.25 or more.
            ' Otherwise the larger of the two is kept.
            If Double.IsInfinity(invr) Then

                If Temp2 >= 1.25 Then

                    invr = Temp2

                End If

            Else

                invr = Math.Max(invr, Temp2)

            End If

            Dim Temp3 As Double

            Try
                ' This divides the load vector's length by the capacity vector's length. For
                ' example, (300, 400) against (600, 800) gives 500 / 1000 = 0.5.
                Temp3 = Math.Sqrt((Math.Pow(Zc, 2)) + (Math.Pow(Mc, 2))) / Math.Sqrt((Math.Pow(Pint, 2)) + (Math.Pow(Mint, 2)))
            Catch ex As Exception
                Temp3 = StressVeryHigh
            End Try

            invr = Math.Max(invr, Temp3)


            ' The stored utilisation is never lowered by this stage's result.
            Supp.UtilizationStr(CaseIdx) = Math.Max(invr, Supp.UtilizationStr(CaseIdx))
            'within the support object the StressCheck is set to R for Slab supports
            Supp.StressCheck(CaseIdx) = Supp.UtilizationStr(CaseIdx)

            ' The factor of safety used for the rescaling above is recorded for this case.
            Supp.FS_ULT(CaseIdx) = FS

        End Sub

    End Class

End Module

#Enable Warning IDE1006 ' Naming Styles
