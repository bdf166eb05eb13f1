Option Strict Off
Option Explicit On
Imports System.Xml

Partial Module WallAnalysis2

    Partial Public Class AnalysisSettings

        '---------------------------------------------------
        '   Public Sub ReadXML(ByRef xNodes As XmlNodeList)
        '---------------------------------------------------
        Public Sub ReadXML(ByRef xNodes As XmlNodeList)
            ' Each child element is matched by its local name, and its text is assigned straight
            ' to the setting. With Option Strict Off the string is converted implicitly to the
            ' field's type, so text that cannot be converted raises an exception out of this
            ' method. Elements with other names are ignored, and settings with no matching element
            ' keep their current values.
            For Each N As XmlNode In xNodes
                Select Case N.LocalName
                    Case "nDIV" : nDIV = N.InnerText
                    ' The element is named "DZ" but fills ElevationStep, so files read here must
                    ' use that name rather than the property name.
                    Case "DZ" : ElevationStep = N.InnerText
                    Case "DXtol" : DXtol = N.InnerText
                    Case "DXstart" : DXstart = N.InnerText
                    Case "mMin" : mMin = N.InnerText
                    Case "mMax" : mMax = N.InnerText
                    Case "Is3D" : Is3D = N.InnerText
                    Case "Width3D" : Width3D = N.InnerText
                    Case "RC_Side" : RC_Side = N.InnerText
                    Case "UseLimitSVE3D" : UseLimitSVE3D = N.InnerText
                    Case "UseHwall3D" : UseHwall3D = N.InnerText
                    Case "Limit3DHP" : Limit3DHP = N.InnerText
                    Case "SVEmaxLIM3D" : SVEmaxLIM3D = N.InnerText
                    Case "IncludeNailsInRes" : IncludeNailsInRes = N.InnerText
                    Case "InitialIncrementType" : InitialIncrementType = N.InnerText
                    Case "StepIncrement" : StepIncrement = N.InnerText
                    Case "SearchAlgorithm" : SearchAlgorithm = N.InnerText
                    Case "SmoothingMethod" : SmoothingMethod = N.InnerText
                End Select
            Next
        End Sub

        '----------------------------------------------------------
        '   Public Sub CopyTo(ByRef AP2 As AnalysisSettings)
        '----------------------------------------------------------
        Public Sub CopyTo(ByRef AP2 As AnalysisSettings)
            ' AP2 is passed ByRef, so a Nothing argument is replaced by a new instance that the
            ' caller receives back. The eighteen settings copied below are the same eighteen that
            ' ReadXML reads. Candidates and IsCalculated are not copied, so the target keeps its
            ' own results.
            If AP2 Is Nothing Then AP2 = New AnalysisSettings
            AP2.nDIV = nDIV
            AP2.ElevationStep = ElevationStep
            AP2.DXtol = DXtol
            AP2.DXstart = DXstart
            AP2.mMin = mMin
            AP2.mMax = mMax

            AP2.Is3D = Is3D
            AP2.Width3D = Width3D
            AP2.RC_Side = RC_Side
            AP2.UseLimitSVE3D = UseLimitSVE3D
            AP2.UseHwall3D = UseHwall3D
            AP2.Limit3DHP = Limit3DHP
            AP2.SVEmaxLIM3D = SVEmaxLIM3D
            AP2.IncludeNailsInRes = IncludeNailsInRes

            AP2.InitialIncrementType = InitialIncrementType
            AP2.StepIncrement = StepIncrement
            AP2.SearchAlgorithm = SearchAlgorithm
            AP2.SmoothingMethod = SmoothingMethod
        End Sub

        '---------------------------------------------------------------------------
        '   Public Sub ModifyUnits(ByRef U As UnitConversion, ByRef DoRound As Boolean)
        '---------------------------------------------------------------------------
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' Only the four length settings are scaled by the length factor U.L. Counts, flags and
            ' method choices have no unit and are left alone. For example, an ElevationStep of 0.5
            ' with U.L = 3.28084 becomes 1.64042.
            ElevationStep *= U.L
            DXtol *= U.L
            DXstart *= U.L
            Width3D *= U.L
            ' Rounding keeps three decimals, but DXtol keeps four. Continuing the example above,
            ' ElevationStep becomes 1.64, while a DXtol of 0.001 × 3.28084 becomes 0.0033.
            If DoRound Then
                ElevationStep = Math.Round(ElevationStep, 3)
                DXtol = Math.Round(DXtol, 4)
                DXstart = Math.Round(DXstart, 3)
                Width3D = Math.Round(Width3D, 3)
            End If
        End Sub

        '-------------------------------------------------
        '   Public Sub Draw(ByRef G,Y,ByRef SC)
        '-------------------------------------------------
        Public Sub Draw(ByRef G As System.Drawing.Graphics, ByRef Y As GraphDrawing2.GraphSettings, ByRef SC_W As Integer, ByRef SC_H As Integer)
            ' Candidates can be Nothing before any analysis, and then nothing is drawn. Otherwise
            ' each candidate draws itself with the same graphics object, settings and scale.
            If Not Candidates Is Nothing Then
                For i = 0 To Candidates.GetUpperBound(0)
                    Candidates(i).Draw(G, Y, SC_W, SC_H)
                Next i
            End If
        End Sub

        Public Function IsDetected(ByRef X As Integer, ByRef Y As Integer, ByRef Txt As String,
                                   ByRef CurrentIndex As Integer, ByRef Prefix As String,
                                   ByRef UniformArmsLayout As Boolean, ByRef Un As ProjectInfoHelper.ProjectInfo2) As Boolean
            ' Hit testing happens only after an analysis has set IsCalculated. Any exception
            ' inside is swallowed, and the function falls through to return False.
            If IsCalculated Then
                Try
                    Dim n As Integer = Candidates.GetUpperBound(0)
                    Dim IsAsq(n) As Boolean
                    ' Each profile's enabled flag is saved and then cleared before hit testing.
                    ' The flags are not set back afterwards, so they stay False.
                    For i = 0 To n
                        IsAsq(i) = Candidates(i).SoilProfile.IsEnabled
                        Candidates(i).SoilProfile.IsEnabled = False
                    Next
                    ' The first profile under the point wins. Its index goes to CurrentIndex, and
                    ' Txt is built from the index, the prefix and the candidate's quick
                    ' description. Both are ByRef outputs.
                    For i = 0 To Candidates.GetUpperBound(0)
                        If Candidates(i).SoilProfile.IsDetected(X, Y) Then
                            CurrentIndex = i
                            Txt = i & "" & Prefix & "" & Candidates(i).ReturnQuickDescription(Un)
                            Exit For
                        End If
                    Next

                    ' If hit testing changed any profile's flag from its saved value,
                    ' UniformArmsLayout is set to True and the function returns at once.
                    For i = 0 To n
                        If IsAsq(i) <> Candidates(i).SoilProfile.IsEnabled Then
                            UniformArmsLayout = True
                            Return False
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            ' False is returned on every path, so callers learn of a hit only through CurrentIndex
            ' and Txt.
            Return False
        End Function

        '------------------------------------------------------------------------------------------------------------
        '   Public Sub DetermineArchingRatios
        '------------------------------------------------------------------------------------------------------------
        Public Sub DetermineArchingRatios(ByRef IntCase As Integer, ByRef fn As WallAnalysis.WallSolver, ByRef iw As Integer,
                                          ByRef t As StageListHelpers.StageSettings, ByRef p As SummaryTableBuilder.DesignSection,
                                          ByRef B As BoringHelpers.Boring, ByRef Z As List(Of EarthPressure.SoilLayer2),
                                          ByRef Metr As TextBox, ByRef pForm1 As HelixPile.FormMainNew, ByRef DoSVE As Boolean,
                                          ByRef EQ_Result As Boolean, ByRef EQ_Data3 As Boolean, ByVal DoActiveSearch As Boolean,
                                          ByRef Ratios As ArchingRatios, ByRef pLog As FileUtilities.LogFile, ByRef ELbbActive As Boolean,
                                          ByRef Project As CountryLookup.ProjectModel, ByRef iStage As Integer)
            ' ic is the node index that Find_iAtEL returns for the active wall-top elevation of
            ' this stage. It is handed on to the active-search pressure adjustment.
            Dim ic As Integer = WallDesign.Find_iAtEL(fn, t.WallTopActive)
            ' Two separate copies of these settings let the 2D and 3D runs change Is3D and Width3D
            ' without altering this instance or each other.
            Dim A7 As New AnalysisSettings(p.ProjectInfo)
            Dim A7_3D As New AnalysisSettings(p.ProjectInfo)
            CopyTo(A7)
            CopyTo(A7_3D)
            Dim Do2D As Boolean = False
            Dim Do3D As Boolean = False

            ' Do2D and Do3D can only be set when an active search is requested and the stage's
            ' left-side factor settings are already calculated. Because Is3D is either True or
            ' False, at most one of them is set. The stored left-side settings then serve as the
            ' other side of the 2D/3D comparison.
            If DoActiveSearch AndAlso t.FactorSettingsLeft.IsCalculated Then
                If Not t.FactorSettingsLeft.Is3D Then Do2D = True
                If t.FactorSettingsLeft.Is3D Then Do3D = True
            End If

            If Do2D Then
                A7.Is3D = False
                A7.AnalyzeWallThrustsActive(IntCase, fn, iw, t, p, Project.Borings(p.BoringIndex), Z,
                                            Metr, pForm1, True, EQ_Result, t.EQ_Use, False,
                                            pLog, ELbbActive, Project, iStage)
            End If

            If Do3D Then
                A7_3D.Is3D = True
                ' For ShapeType 1, the 3D width comes from p.Depth2 instead of the copied Width3D.
                If p.ShapeType = 1 Then A7_3D.Width3D = p.Depth2
                A7_3D.AnalyzeWallThrustsActive(IntCase, fn, iw, t, p, Project.Borings(p.BoringIndex), Z,
                                               Metr, pForm1, True, EQ_Result, t.EQ_Use, False,
                                               pLog, ELbbActive, Project, iStage)
            End If

            ' The Ratios arrays are passed ByRef. They are re-dimensioned inside the call, so
            ' Ratios receives new arrays sized to the solver's node count.
            If Do2D And Do3D = False Then
                CalculateArchingRatios2D3D(A7, t.FactorSettingsLeft, iw, t, fn, IntCase, ic,
                                           p, Ratios.Pressures, Ratios.Inclinations, Ratios.Elevations)
            End If
            If Do2D = False And Do3D Then
                CalculateArchingRatios2D3D(t.FactorSettingsLeft, A7_3D, iw, t, fn, IntCase, ic,
                                           p, Ratios.Pressures, Ratios.Inclinations, Ratios.Elevations)
            End If
            If Do2D And Do3D Then
                CalculateArchingRatios2D3D(A7, A7_3D, iw, t, fn, IntCase, ic,
                                           p, Ratios.Pressures, Ratios.Inclinations, Ratios.Elevations)
            End If

            ' IsCalculated is set even when neither run took place. In that case Ratios is left
            ' exactly as it was passed in.
            IsCalculated = True

        End Sub

        Private Sub CalculateArchingRatios2D3D(ByRef A2D As AnalysisSettings, ByRef A3D As AnalysisSettings, ByRef iw As Integer,
                                               ByRef t As StageListHelpers.StageSettings, ByRef fn As WallAnalysis.WallSolver,
                                               ByRef IntCase As Integer, ByRef ic As Integer, ByRef p As SummaryTableBuilder.DesignSection,
                                               ByRef Ka() As Double, ByRef Kp() As Double, ByRef EL() As Double)
            ' Fresh solvers are used so that each side's pressure setup works on stage 0 of its
            ' own copy. The source solver fn is only read from.
            Dim fn2D As New WallAnalysis.WallSolver
            Dim fn3D As New WallAnalysis.WallSolver

            Try
                ' The reset comes first so that, if any later step throws, the ratios stay at the
                ' neutral 1.0 and the elevations still match fn. The exception is swallowed
                ' silently.
                ResetRAT2D3D(fn, Ka, Kp, EL)

                ' Stage IntCase of fn is copied into stage 0 of each scratch solver. Each settings
                ' object then sets up and adjusts the active pressures on its own copy.
                CopyWallELandSpringsToStage(fn, fn2D, IntCase, 0, p)
                A2D.SetUpLateralSoilPressuresActive(0, fn2D, iw, t)
                A2D.AdjustPressuresOnWallActiveSearch(0, fn2D, ic, iw, True, t, p)

                CopyWallELandSpringsToStage(fn, fn3D, IntCase, 0, p)
                A3D.SetUpLateralSoilPressuresActive(0, fn3D, iw, t)
                A3D.AdjustPressuresOnWallActiveSearch(0, fn3D, ic, iw, True, t, p)

                ' Both index arguments are 0, so stage 0 porosities are compared, and iw is passed
                ' in the ic position, where it selects active or passive springs.
                SetRat2D3D_Ka(fn2D, fn3D, 0, 0, iw, Ka, Kp)
            Catch ex As Exception
            End Try

        End Sub

        Private Sub CopyWallELandSpringsToStage(ByRef fnSrc As WallAnalysis.WallSolver, ByRef fnDst As WallAnalysis.WallSolver,
                                                ByRef ar As Integer, ByRef br As Integer, ByRef p As SummaryTableBuilder.DesignSection)
            ' The destination is sized from the source's elevation bound, and then its EL array is
            ' replaced with NodeCount() + 1 entries. The source arrays must hold at least that
            ' many nodes, or the loop below goes out of range.
            Dim Nstart As Integer = fnSrc.RES.EL.GetUpperBound(0)
            fnDst.RedimWallResults(br, Nstart)
            fnDst.RES.EL = New Double(fnDst.NodeCount()) {}

            ' For every node, the elevation, the at-rest value and ResultsRa are copied from
            ' source stage ar into destination stage br. So are the IsActive, VoidRatio and
            ' Cohesion values of all four spring sets.
            For i = 0 To fnDst.NodeCount()
                fnDst.RES.EL(i) = fnSrc.RES.EL(i)
                fnDst.AtRestV(i, br) = fnSrc.AtRestV(i, ar)

                fnDst.ResultsRa(i, br) = fnSrc.ResultsRa(i, ar)
                fnDst.ActiveSpringsA(i).IsActive(br) = fnSrc.ActiveSpringsA(i).IsActive(ar)
                fnDst.ActiveSpringsB(i).IsActive(br) = fnSrc.ActiveSpringsB(i).IsActive(ar)
                fnDst.PassiveSpringsA(i).IsActive(br) = fnSrc.PassiveSpringsA(i).IsActive(ar)
                fnDst.PassiveSpringsB(i).IsActive(br) = fnSrc.PassiveSpringsB(i).IsActive(ar)

                fnDst.ActiveSpringsA(i).VoidRatio(br) = fnSrc.ActiveSpringsA(i).VoidRatio(ar)
                fnDst.ActiveSpringsB(i).VoidRatio(br) = fnSrc.ActiveSpringsB(i).VoidRatio(ar)
                fnDst.PassiveSpringsA(i).VoidRatio(br) = fnSrc.PassiveSpringsA(i).VoidRatio(ar)
                fnDst.PassiveSpringsB(i).VoidRatio(br) = fnSrc.PassiveSpringsB(i).VoidRatio(ar)

                fnDst.ActiveSpringsA(i).Cohesion(br) = fnSrc.ActiveSpringsA(i).Cohesion(ar)
                fnDst.ActiveSpringsB(i).Cohesion(br) = fnSrc.ActiveSpringsB(i).Cohesion(ar)
                fnDst.PassiveSpringsA(i).Cohesion(br) = fnSrc.PassiveSpringsA(i).Cohesion(ar)
                fnDst.PassiveSpringsB(i).Cohesion(br) = fnSrc.PassiveSpringsB(i).Cohesion(ar)
            Next i
        End Sub

        Public Sub ResetRAT2D3D(ByRef fnx As WallAnalysis.WallSolver, ByRef Ka() As Double, ByRef Kp() As Double, ByRef EL() As Double)
            ' ReDim without Preserve discards the old contents. A ratio of 1.0 is neutral, because
            ' AdjustSoilSpringsFor3DpressRat multiplies springs by it and leaves them unchanged.
            Dim n As Integer = fnx.RES.EL.GetUpperBound(0)
            ReDim Ka(0 To n)
            ReDim Kp(0 To n)
            ReDim EL(0 To n)

            For i = 0 To n
                EL(i) = fnx.RES.EL(i)
                Ka(i) = 1.0
                Kp(i) = 1.0
            Next i
        End Sub

        Private Sub SetRat2D3D_Ka(ByRef fn_2d As WallAnalysis.WallSolver, ByRef fn_3d As WallAnalysis.WallSolver, ByRef DoNotStoreInventoryOfPlottedSprings As Integer,
                                  ByRef br As Integer, ByRef ic As Integer, ByRef Ka() As Double, ByRef Kp() As Double)
            ' 17/18 (about 0.9444) is the floor applied at the end, so every final ratio lies
            ' between 0.9444 and 1.
            Dim dka_dKa As Double = 17.0 / 18.0
            Dim i1stPositive As Integer

            ' When the value passed as ic is 0 or less, active springs are compared; otherwise
            ' passive springs are. In both cases the A side fills Ka and the B side fills Kp.
            If ic <= 0 Then
                For i = 0 To fn_3d.RES.EL.GetUpperBound(0)
                    Ka(i) = SetRat2D3DspringsInitialKa(fn_2d.ActiveSpringsA(i), fn_3d.ActiveSpringsA(i), DoNotStoreInventoryOfPlottedSprings, br)
                    Kp(i) = SetRat2D3DspringsInitialKa(fn_2d.ActiveSpringsB(i), fn_3d.ActiveSpringsB(i), DoNotStoreInventoryOfPlottedSprings, br)
                Next i
            Else
                For i = 0 To fn_3d.RES.EL.GetUpperBound(0)
                    Ka(i) = SetRat2D3DspringsInitialKa(fn_2d.PassiveSpringsA(i), fn_3d.PassiveSpringsA(i), DoNotStoreInventoryOfPlottedSprings, br)
                    Kp(i) = SetRat2D3DspringsInitialKa(fn_2d.PassiveSpringsB(i), fn_3d.PassiveSpringsB(i), DoNotStoreInventoryOfPlottedSprings, br)
                Next i
            End If

            'Fill-in gaps if any
            i1stPositive = Find1stPositive(Kp)
            ' Find1stPositive returns 0 both when Kp(0) is positive and when no entry is positive,
            ' and in both cases no filling occurs. Example: Kp = {-1, -1, 0.97, ...} gives 2, so
            ' Ka(0..2) and Kp(0..1) become 1.0.
            If i1stPositive > 0 Then
                For i = 0 To i1stPositive
                    Ka(i) = 1.0
                Next
                For i = 0 To i1stPositive - 1
                    Kp(i) = 1.0
                Next
            End If

            ' Both ratios are clamped to the range from 17/18 to 1. For example, 0.9 rises to
            ' 0.9444, 1.2 falls to 1.0, the -1 marker rises to 0.9444, and 0.975 is kept.
            For i = 0 To Ka.GetUpperBound(0)
                Ka(i) = Math.Max(Ka(i), dka_dKa)
                Kp(i) = Math.Max(Kp(i), dka_dKa)
                Ka(i) = Math.Min(Ka(i), 1.0)
                Kp(i) = Math.Min(Kp(i), 1.0)
            Next
        End Sub

        Private Function SetRat2D3DspringsInitialKa(ByRef sp1 As SoilMath.SoilData2, ByRef sp2 As SoilMath.SoilData2, ByRef br As Integer, ByRef ic As Integer) As Double
            ' -1 marks a node whose first-spring porosity at br is not positive. Otherwise the
            ' ratio of sp2's porosity to sp1's is taken and floored at 0. Example: 1.9 / 2.0 =
            ' 0.95.
            Dim dKa As Double = -1.0
            If sp1.Porosity(br) > 0 Then
                dKa = sp2.Porosity(ic) / sp1.Porosity(br)
                dKa = Math.Max(dKa, 0)
            End If
            Return dKa
        End Function

        Private Function Find1stPositive(ByRef KaP() As Double) As Integer
            ' The default of 0 is returned both when the first element is positive and when no
            ' element is.
            Dim i1stPositive As Integer = 0

            For i = 0 To KaP.GetUpperBound(0)
                If KaP(i) > 0 Then
                    i1stPositive = i
                    Exit For
                End If
            Next
            Find1stPositive = i1stPositive
        End Function

        '--------------------------------------------------------------------------------------------------------
        '   Public Sub AdjustSoilSpringsFor3DpressRat(ByRef fn_FE,ByRef ic,ByRef c0,ByRef iMode)
        '--------------------------------------------------------------------------------------------------------
        Public Sub AdjustSoilSpringsFor3DpressRat(ByRef fn_FE As WallAnalysis.WallSolver, ByRef ic As Integer, ByRef c0 As ArchingRatios, ByRef iMode As Integer)
            ' Porosity and R at stage ic are multiplied in place: the A springs by Pressures and
            ' the B springs by Inclinations, matching the pairing in SetRat2D3D_Ka. Example: a
            ' porosity of 10 with a ratio of 0.95 becomes 9.5. Calling this again multiplies
            ' again, and c0's arrays must cover every node.
            If iMode <= 0 Then
                For i = 0 To fn_FE.RES.EL.GetUpperBound(0)
                    fn_FE.ActiveSpringsA(i).Porosity(ic) *= c0.Pressures(i)
                    fn_FE.ActiveSpringsB(i).Porosity(ic) *= c0.Inclinations(i)

                    fn_FE.ActiveSpringsA(i).R(ic) *= c0.Pressures(i)
                    fn_FE.ActiveSpringsB(i).R(ic) *= c0.Inclinations(i)
                Next
            Else
                For i = 0 To fn_FE.RES.EL.GetUpperBound(0)
                    fn_FE.PassiveSpringsA(i).Porosity(ic) *= c0.Pressures(i)
                    fn_FE.PassiveSpringsB(i).Porosity(ic) *= c0.Inclinations(i)

                    fn_FE.PassiveSpringsA(i).R(ic) *= c0.Pressures(i)
                    fn_FE.PassiveSpringsB(i).R(ic) *= c0.Inclinations(i)
                Next
            End If

        End Sub

    End Class
End Module
