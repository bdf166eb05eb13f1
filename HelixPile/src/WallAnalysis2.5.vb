' Holds the trial-surface search helpers of ActiveSurfaceAnalyzer, which inherits
' SlopeStability2.SlopeAnalysis. The two examine functions each build one trial surface between
' given x limits and evaluate its horizontal force with CustomSurface_HorizontalForce. They then
' report, through ByRef arguments and the return value, whether that force beats the one the
' caller holds: larger wins for the active case, smaller for the passive one. The exploration
' routines fill a caller's list with trial surfaces whose start or end x is spread across the
' SlopeSearchSettings window and randomly jittered. GetSAParameters picks search tuning by
' ActiveSide, and the two selection methods dispatch by SearchAlgorithm to grid, annealing or PSO
' searches; the remaining members draw the boundary and build a short text summary.
Partial Module WallAnalysis2

    Partial Public Class ActiveSurfaceAnalyzer
        Inherits SlopeStability2.SlopeAnalysis

        ' ******************* TENSILE REINFORCEMENT related *****************
        ' ******************************** END ******************************

        Public Function ExamineSlidingSurfaceToExistingAutoActive(ByRef NumMembers As Integer, ByRef currentForce As Double,
                                                                  ByRef criticalSurface As SurfaceLineModule.SurfaceLine,
                                                                  ByRef xStart As Double, ByRef xEnd As Double,
                                                                  ByRef FSpecial As SummaryTableBuilder.DesignSection,
                                                                  ByRef cHIM As SoilCodeDefaults.SoilCodeSet,
                                                                  ByRef AutoActiveMode As Integer,
                                                                  ByRef cLE As BoringHelpers.Boring,
                                                                  ByRef DryUnits As List(Of EarthPressure.SoilLayer2),
                                                                  ByRef m_UP As SlopeStability2.SlopeSearchSettings,
                                                                  ByRef firstIndex As Integer, ByRef secondIndex As Integer,
                                                                  ByRef useArrays As Boolean,
                                                                  ByRef valuesA As Double(), ByRef valuesB As Double(),
                                                                  ByRef flag1 As Boolean, ByRef value1 As Double, ByRef value2 As Double,
                                                                  ByRef slipPoint As SlopeStability2.SlipPoint, ByRef value3 As Double,
                                                                  ByRef point1 As GraphDrawing2.DataPoint, ByRef point2 As GraphDrawing2.DataPoint,
                                                                  ByRef value4 As Double, ByRef value5 As Double, ByRef flag2 As Boolean,
                                                                  ByRef point3 As GraphDrawing2.DataPoint, ByRef flag3 As Boolean,
                                                                  ByRef flag4 As Boolean, ByRef resultForce As Double,
                                                                  ByRef flag5 As Boolean, ByRef useBilinear As Boolean,
                                                                  ByRef flag7 As Boolean, ByRef flag8 As Boolean,
                                                                  ByRef value6 As Double,
                                                                  ByRef uReinf As CountryLookup.ProjectModel) As Boolean
            ' Of the many ByRef arguments, only a few are read or written here. The outcome
            ' reaches the caller through resultForce, criticalSurface and the return value.
            ' currentForce is only read, so the caller must store the new force itself when an
            ' improvement is reported.
            Dim found As Boolean
            Dim isBetter As Boolean
            Dim trialSurface As New SurfaceLineModule.SurfaceLine
            Dim previousForce As Double
            Dim newForce As Double
            ' The resistance factor is a resource constant reduced by the inherited RC_Side. It is
            ' computed before the generator runs, although it is used only when a surface is
            ' found.
            Dim resistanceFactor As Double = BinaryResources.GetDouble(9) - RC_Side
            previousForce = currentForce

            ' useBilinear chooses the generator. The custom generator receives the point count
            ' m_UP.AUTO_nP, while the bilinear one receives two resource constants in its place.
            ' Both fill trialSurface and return whether a usable surface was produced.
            If Not useBilinear Then
                found = GenerateReasonableTrialCustomSurface(NumMembers, FSpecial, xStart, xEnd, trialSurface, m_UP.AUTO_nP,
                    AutoActiveMode, cHIM, cLE, DryUnits, m_UP, BinaryResources.GetInt(1) <> 0, uReinf)
            Else
                found = GenerateReasonableTrialSurfaceActiveBilinear(NumMembers, FSpecial, xStart, xEnd,
                    BinaryResources.GetDouble(17), BinaryResources.GetDouble(155), trialSurface,
                    AutoActiveMode, cHIM, cLE, DryUnits, m_UP, BinaryResources.GetInt(1) <> 0, uReinf)
            End If

            ' When no surface is produced, resultForce and criticalSurface keep the caller's
            ' values and the function returns the Boolean default False.
            If found Then
                newForce = CustomSurface_HorizontalForce(flag4, BinaryResources.GetInt(0) <> 0, BinaryResources.GetDouble(8), NumMembers,
                    FSpecial, cHIM, cLE, DryUnits, m_UP, slipPoint, value3, firstIndex, secondIndex, valuesA, valuesB,
                    useArrays, trialSurface, flag1, value1, value2, flag5,
                    BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0,
                    BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8),
                    flag7, BinaryResources.GetInt(0) <> 0, flag8, value6,
                    ApplyCorrection, CenterRadius, resistanceFactor, IncludeNailsInRes, uReinf)
                ' resultForce receives the trial's force whether or not it wins, so after the call
                ' it holds the last evaluated force, not the best one.
                resultForce = newForce
                ' The active search keeps the larger force. With previousForce 120 and newForce
                ' 135 this branch runs and Copy is called with the trial and the caller's
                ' criticalSurface. A newForce of 120 or less leaves both untouched and the return
                ' at False, so a tie never counts as better.
                If newForce > previousForce Then
                    isBetter = BinaryResources.GetInt(0) <> 0
                    trialSurface.Copy(trialSurface, criticalSurface)
                End If
            End If

            Return isBetter
        End Function

        Public Function ExamineSlidingSurfaceToExistingAutoPassive(ByRef NumMembers As Integer, ByRef currentForce As Double,
                                                                   ByRef criticalSurface As SurfaceLineModule.SurfaceLine,
                                                                   ByRef xStart As Double, ByRef xEnd As Double,
                                                                   ByRef FSpecial As SummaryTableBuilder.DesignSection,
                                                                   ByRef cHIM As SoilCodeDefaults.SoilCodeSet,
                                                                   ByRef AutoActiveMode As Integer,
                                                                   ByRef cLE As BoringHelpers.Boring,
                                                                   ByRef DryUnits As List(Of EarthPressure.SoilLayer2),
                                                                   ByRef m_UP As SlopeStability2.SlopeSearchSettings,
                                                                   ByRef firstIndex As Integer, ByRef secondIndex As Integer,
                                                                   ByRef useArrays As Boolean,
                                                                   ByRef valuesA As Double(), ByRef valuesB As Double(),
                                                                   ByRef flag1 As Boolean, ByRef value1 As Double, ByRef value2 As Double,
                                                                   ByRef slipPoint As SlopeStability2.SlipPoint, ByRef value3 As Double,
                                                                   ByRef point1 As GraphDrawing2.DataPoint, ByRef point2 As GraphDrawing2.DataPoint,
                                                                   ByRef value4 As Double, ByRef value5 As Double, ByRef flag2 As Boolean,
                                                                   ByRef point3 As GraphDrawing2.DataPoint, ByRef flag3 As Boolean,
                                                                   ByRef flag4 As Boolean, ByRef resultForce As Double,
                                                                   ByRef AutoPassiveMode As Integer, ByRef flag6 As Boolean,
                                                                   ByRef flag7 As Boolean, ByRef flag8 As Boolean,
                                                                   ByRef value6 As Double,
                                                                   ByRef uReinf As CountryLookup.ProjectModel) As Boolean
            ' This is the passive counterpart of the active examine function. It builds the trial
            ' with the passive wedge generator driven by AutoPassiveMode and passes flag6 where
            ' the active version passes flag5. It also passes a different resource flag as the
            ' force routine's second argument, and it keeps the smaller force rather than the
            ' larger.
            Dim isBetter As Boolean
            Dim trialSurface As New SurfaceLineModule.SurfaceLine
            Dim previousForce As Double = currentForce
            Dim newForce As Double

            ' If the passive wedge generator fails, the force is not evaluated, resultForce is
            ' left as passed and False is returned.
            If GenerateReasonableTrialCustomSurfacePassiveWedge(NumMembers, FSpecial, xStart, xEnd, trialSurface, m_UP.AUTO_nP,
                    AutoPassiveMode, cHIM, cLE, DryUnits, m_UP, BinaryResources.GetInt(1) <> 0, uReinf) Then
                ' The factor is derived the same way as in the active version, but here only after
                ' a surface exists.
                Dim resistanceFactor As Double = BinaryResources.GetDouble(9) - RC_Side
                newForce = CustomSurface_HorizontalForce(flag4, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8), NumMembers,
                    FSpecial, cHIM, cLE, DryUnits, m_UP, slipPoint, value3, firstIndex, secondIndex, valuesA, valuesB,
                    useArrays, trialSurface, flag1, value1, value2, flag6,
                    BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0,
                    BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8),
                    flag7, BinaryResources.GetInt(0) <> 0, flag8, value6,
                    ApplyCorrection, CenterRadius, resistanceFactor, IncludeNailsInRes, uReinf)
                ' As in the active version, resultForce takes every evaluated force, not only
                ' improvements.
                resultForce = newForce
                ' With previousForce 80, a newForce of 72 counts as better and Copy is called. A
                ' value of 80 or above leaves criticalSurface and the return value unchanged.
                If newForce < previousForce Then
                    isBetter = BinaryResources.GetInt(0) <> 0
                    trialSurface.Copy(trialSurface, criticalSurface)
                End If
            End If

            Return isBetter
        End Function

        ''' <summary>
        ''' Each call draws the Boundary slip surface first, so the profile is generated afterward
        ''' on every call from the same Boundary at the given width and height.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByRef settings As GraphDrawing2.GraphSettings, ByRef width As Integer, ByRef height As Integer)
            Boundary.Draw_SlipSurface(g, Boundary, settings, width, height)
            ' SoilProfile is created lazily on the first draw and then reused, being regenerated
            ' in place on each later call.
            If SoilProfile Is Nothing Then
                SoilProfile = New PathDetection.PathShape(BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            End If
            SoilProfile.GenerateFromSlopeSurfaceDirect(Boundary, BinaryResources.GetInt(1), width, height, settings, BinaryResources.GetInt(1), SoilProfile)
        End Sub

        ''' <summary>
        ''' The summary is decoded label text joined with ReferencePoint X and Y, each rounded to a
        ''' resource digit count.
        ''' </summary>
        Public Function ReturnQuickDescription(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As String
            Dim description As String = TextDecoder.Decode("", 59789) & CStr(Math.Round(ReferencePoint.X, BinaryResources.GetInt(2))) &
                TextDecoder.Decode("", 62159) & CStr(Math.Round(ReferencePoint.Y, BinaryResources.GetInt(2)))
            ' For a complete analysis, BestForce is appended, rounded to projectInfo.Style digits
            ' and followed by projectInfo.Material.
            If IsComplete Then
                description = description & TextDecoder.Decode("", 60807) & CStr(Math.Round(BestForce, projectInfo.Style)) & projectInfo.Material
                ' CognitiveCoefficient is appended in the same form only when it differs from the
                ' resource constant it is compared with.
                If CognitiveCoefficient <> BinaryResources.GetDouble(8) Then
                    description = description & TextDecoder.Decode("", 57773) & CStr(Math.Round(CognitiveCoefficient, projectInfo.Style)) & projectInfo.Material
                End If
            Else
                ' An incomplete analysis gets a fixed decoded suffix instead of any force values.
                description &= TextDecoder.Decode("", 63133)
            End If
            Return description
        End Function

        Public Sub CopySlicesToCriticalStageSurface(ByRef target As SlopeStability2.SlopeAnalysis)
            CopySlicesToCriticalStageSurface(target)
        End Sub

        ''' <summary>
        ''' The method empties AllSlidingSurfaces and then adds at most one surface per loop index.
        ''' nsp is handed to the generator as the point count.
        ''' </summary>
        Public Sub GenerateExplorationSurfacesForForceAnalysis(ByRef m_UP As SlopeStability2.SlopeSearchSettings, ByRef FSpecial As SummaryTableBuilder.DesignSection,
                                                               ByVal NumMembers As Integer, ByRef AutoActiveMode As Integer,
                                                               ByRef cHIM As SoilCodeDefaults.SoilCodeSet, ByRef cLE As BoringHelpers.Boring,
                                                               ByRef DryUnits As List(Of EarthPressure.SoilLayer2), ByRef uReinf As CountryLookup.ProjectModel,
                                                               ByVal nsp As Integer,
                                                               ByRef AllSlidingSurfaces As List(Of SurfaceLineModule.SurfaceLine),
                                                               ByVal nSurfs As Integer,
                                                               ByRef AllXStarts As Double(),
                                                               ByRef AllXEnds As Double())
            Try
                ' Clearing first means the list holds only surfaces from this call, never ones
                ' left over from an earlier search.
                AllSlidingSurfaces.Clear()


                ' The loop bounds and step come from resource integers, and nSurfs sets the upper
                ' bound.
                For i As Integer = BinaryResources.GetInt(1) To nSurfs - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    Try
                        Dim XStart As Double
                        Dim XEnd As Double
                        Dim AgressiveMovePercentage As Double
                        Dim agressiveMoveSi As Double
                        ' The mode decides which end moves. At or below the resource threshold,
                        ' the start sweeps across [AUTO_XLmin, AUTO_XLmax] while the end stays at
                        ' AUTO_XRmax. Above it, the start is fixed at AUTO_XLmax and the end
                        ' sweeps the right window.
                        If AutoActiveMode <= BinaryResources.GetInt(1) Then
                            AgressiveMovePercentage = (i) / (nSurfs - BinaryResources.GetInt(0))
                            ' Example: with AUTO_XLmin 2, AUTO_XLmax 10 and a fraction i/(nSurfs -
                            ' constant) of 0.5, XStart is 2 + 0.5 × 8 = 6 before jitter.
                            XStart = m_UP.AUTO_XLmin + AgressiveMovePercentage * (m_UP.AUTO_XLmax - m_UP.AUTO_XLmin)
                            XEnd = m_UP.AUTO_XRmax
                            ' The jitter is Rnd() in [0,1) shifted by a resource constant, then
                            ' scaled by the window width and a second constant, so each run
                            ' spreads its starts differently.
                            agressiveMoveSi = (Rnd() - BinaryResources.GetDouble(17)) * (m_UP.AUTO_XLmax - m_UP.AUTO_XLmin) * BinaryResources.GetDouble(286)
                            XStart += agressiveMoveSi
                            ' The clamp keeps the jittered start inside the left window; a
                            ' jittered 11 becomes Max(2, Min(10, 11)) = 10.
                            XStart = Math.Max(m_UP.AUTO_XLmin, Math.Min(m_UP.AUTO_XLmax, XStart))
                        Else
                            ' In this branch the variable roles are swapped: agressiveMoveSi holds
                            ' the sweep fraction and AgressiveMovePercentage holds the jitter.
                            agressiveMoveSi = (i) / (nSurfs - BinaryResources.GetInt(0))
                            XStart = m_UP.AUTO_XLmax
                            XEnd = m_UP.AUTO_XRmin + agressiveMoveSi * (m_UP.AUTO_XRmax - m_UP.AUTO_XRmin)
                            AgressiveMovePercentage = (Rnd() - BinaryResources.GetDouble(17)) * (m_UP.AUTO_XRmax - m_UP.AUTO_XRmin) * BinaryResources.GetDouble(286)
                            XEnd += AgressiveMovePercentage
                            ' Taking Min and Max of the two bounds makes the clamp work in either
                            ' order. With AUTO_XRmin 20 and AUTO_XRmax 14, a jittered 22 becomes
                            ' Max(14, Min(20, 22)) = 20.
                            XEnd = Math.Max(Math.Min(m_UP.AUTO_XRmin, m_UP.AUTO_XRmax), Math.Min(Math.Max(m_UP.AUTO_XRmin, m_UP.AUTO_XRmax), XEnd))
                        End If

                        Dim trialSurface As New SurfaceLineModule.SurfaceLine

                        ' The generator's flag argument here is GetInt(0) <> 0, whereas both
                        ' examine functions pass GetInt(1) <> 0.
                        Dim successful As Boolean = GenerateReasonableTrialCustomSurface(NumMembers,
                            FSpecial, XStart, XEnd, trialSurface, nsp, AutoActiveMode, cHIM, cLE,
                            DryUnits, m_UP, BinaryResources.GetInt(0) <> 0, uReinf)

                        ' An exception while building one surface is caught by the inner Try, so
                        ' only that index is skipped and the sweep goes on. The outer Try catches
                        ' errors in the loop itself or in clearing the list.
                        If successful Then AllSlidingSurfaces.Add(trialSurface)
                    Catch ex As Exception
                    End Try
                Next i
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The first pass sweeps like the public version but uses the passive wedge generator. A
        ''' second pass then appends composite surfaces without clearing, so the list ends with
        ''' wedge surfaces followed by composite ones.
        ''' </summary>
        Private Sub GenerateExplorationSurfacesForActiveForceAnalysis(ByRef m_UP As SlopeStability2.SlopeSearchSettings, ByRef FSpecial As SummaryTableBuilder.DesignSection,
                                                               ByVal NumMembers As Integer, ByRef AutoActiveMode As Integer,
                                                               ByRef cHIM As SoilCodeDefaults.SoilCodeSet, ByRef cLE As BoringHelpers.Boring,
                                                               ByRef DryUnits As List(Of EarthPressure.SoilLayer2), ByRef uReinf As CountryLookup.ProjectModel,
                                                               ByVal nsp As Integer,
                                                               ByRef AllSlidingSurfaces As List(Of SurfaceLineModule.SurfaceLine),
                                                               ByVal nSurfs As Integer,
                                                               ByRef AllXStarts As Double(),
                                                               ByRef AllXEnds As Double())
            Try
                ' The list is cleared only here, once before the first pass.
                AllSlidingSurfaces.Clear()

                For i As Integer = BinaryResources.GetInt(1) To nSurfs - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    Try
                        Dim XStart As Double
                        Dim XEnd As Double
                        Dim AgressiveMovePercentage As Double
                        Dim agressiveMoveSi As Double
                        If AutoActiveMode <= BinaryResources.GetInt(1) Then
                            AgressiveMovePercentage = (i) / (nSurfs - BinaryResources.GetInt(0))
                            XStart = m_UP.AUTO_XLmin + AgressiveMovePercentage * (m_UP.AUTO_XLmax - m_UP.AUTO_XLmin)
                            XEnd = m_UP.AUTO_XRmax
                            agressiveMoveSi = (Rnd() - BinaryResources.GetDouble(17)) * (m_UP.AUTO_XLmax - m_UP.AUTO_XLmin) * BinaryResources.GetDouble(286)
                            XStart += agressiveMoveSi
                            XStart = Math.Max(m_UP.AUTO_XLmin, Math.Min(m_UP.AUTO_XLmax, XStart))
                        Else
                            agressiveMoveSi = (i) / (nSurfs - BinaryResources.GetInt(0))
                            XStart = m_UP.AUTO_XLmax
                            XEnd = m_UP.AUTO_XRmin + agressiveMoveSi * (m_UP.AUTO_XRmax - m_UP.AUTO_XRmin)
                            AgressiveMovePercentage = (Rnd() - BinaryResources.GetDouble(17)) * (m_UP.AUTO_XRmax - m_UP.AUTO_XRmin) * BinaryResources.GetDouble(286)
                            XEnd += AgressiveMovePercentage
                            XEnd = Math.Max(Math.Min(m_UP.AUTO_XRmin, m_UP.AUTO_XRmax), Math.Min(Math.Max(m_UP.AUTO_XRmin, m_UP.AUTO_XRmax), XEnd))
                        End If

                        Dim trialSurface As New SurfaceLineModule.SurfaceLine

                        ' As in the public version, AutoActiveMode both steers the sweep and is
                        ' the mode argument handed to the generator.
                        Dim successful As Boolean = GenerateReasonableTrialCustomSurfacePassiveWedge(
                            NumMembers,
                            FSpecial, XStart, XEnd, trialSurface, nsp, AutoActiveMode, cHIM, cLE,
                            DryUnits, m_UP, BinaryResources.GetInt(0) <> 0, uReinf)

                        If successful Then AllSlidingSurfaces.Add(trialSurface)
                    Catch ex As Exception

                    End Try
                Next i
            Catch ex As Exception
            End Try


            ' The composite pass has its own Try, so a failure that ends the first pass early
            ' still lets this pass run.
            Try
                ' nComposite is nSurfs divided by one resource constant, floored at another, and
                ' converted with CInt, which rounds halves to even.
                Dim nComposite As Integer = CInt(Math.Max(nSurfs / BinaryResources.GetDouble(92), BinaryResources.GetDouble(11)))
                For i As Integer = BinaryResources.GetInt(1) To nSurfs - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                    Try
                        Dim XStart As Double
                        Dim XEnd As Double
                        Dim AgressiveMovePercentage As Double
                        Dim agressiveMoveSi As Double
                        If AutoActiveMode <= BinaryResources.GetInt(1) Then
                            ' The sweep divisor is nComposite, but i still runs to the nSurfs
                            ' bound, so the fraction can pass one. The clamp then pins XStart to
                            ' AUTO_XLmax; with window 2..10, a fraction of 1.5 gives 14, which is
                            ' clamped to 10.
                            AgressiveMovePercentage = (i) / (nComposite - BinaryResources.GetInt(0))
                            XStart = m_UP.AUTO_XLmin + AgressiveMovePercentage * (m_UP.AUTO_XLmax - m_UP.AUTO_XLmin)
                            XEnd = m_UP.AUTO_XRmax
                            agressiveMoveSi = (Rnd() - BinaryResources.GetDouble(17)) * (m_UP.AUTO_XLmax - m_UP.AUTO_XLmin) * BinaryResources.GetDouble(286)
                            XStart += agressiveMoveSi
                            XStart = Math.Max(m_UP.AUTO_XLmin, Math.Min(m_UP.AUTO_XLmax, XStart))
                        Else
                            ' In this branch the divisor is also nComposite, and the XEnd clamp
                            ' bounds the result in the same way.
                            agressiveMoveSi = (i) / (nComposite - BinaryResources.GetInt(0))
                            XStart = m_UP.AUTO_XLmax
                            XEnd = m_UP.AUTO_XRmin + agressiveMoveSi * (m_UP.AUTO_XRmax - m_UP.AUTO_XRmin)
                            AgressiveMovePercentage = (Rnd() - BinaryResources.GetDouble(17)) * (m_UP.AUTO_XRmax - m_UP.AUTO_XRmin) * BinaryResources.GetDouble(286)
                            XEnd += AgressiveMovePercentage
                            XEnd = Math.Max(Math.Min(m_UP.AUTO_XRmin, m_UP.AUTO_XRmax), Math.Min(Math.Max(m_UP.AUTO_XRmin, m_UP.AUTO_XRmax), XEnd))
                        End If

                        Dim trialSurface As New SurfaceLineModule.SurfaceLine

                        ' The composite generator takes one extra resource constant after uReinf;
                        ' otherwise it receives the same arguments as the wedge pass.
                        Dim successful As Boolean = GenerateReasonableTrialCompositeSurface(
                                NumMembers,
                                FSpecial, XStart, XEnd, trialSurface, nsp, AutoActiveMode, cHIM, cLE,
                                DryUnits, m_UP, BinaryResources.GetInt(0) <> 0, uReinf, BinaryResources.GetDouble(2))

                        ' Only successful composite surfaces are appended, after the wedge
                        ' surfaces already in the list.
                        If successful Then AllSlidingSurfaces.Add(trialSurface)
                    Catch ex As Exception

                    End Try
                Next i
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The method sets all six ByRef tuning outputs from one branch, chosen by ActiveSide
        ''' shifted by a resource integer. Most outputs take the larger of a resource minimum and a
        ''' user setting from m_UP, optionally scaled.
        ''' </summary>
        Private Sub GetSAParameters(ByRef exploreSurfaces As Integer, ByRef nLength_frac As Double, ByRef seedK As Integer, ByRef bumpIter As Integer, ByRef coolIteration As Integer, ByRef ReducedBoundary As Boolean, ByRef m_UP As SlopeStability2.SlopeSearchSettings)
            Select Case ActiveSide - BinaryResources.GetInt(0)
                Case 0

                    ' This branch multiplies in Double and converts with CInt. A product of 312.5
                    ' becomes 312, because halves round to even, unless the resource minimum is
                    ' larger.
                    exploreSurfaces = CInt(Math.Max(BinaryResources.GetDouble(324), m_UP.AUTO_MaxIter * BinaryResources.GetDouble(155)))
                    nLength_frac = BinaryResources.GetDouble(97)
                    seedK = Math.Max(BinaryResources.GetInt(71), m_UP.AUTO_nP * BinaryResources.GetInt(3))
                    bumpIter = BinaryResources.GetInt(17)
                    coolIteration = CInt(Math.Max(BinaryResources.GetDouble(88), m_UP.nIter * BinaryResources.GetDouble(17)))
                    ' Only this branch takes ReducedBoundary from GetInt(1); every other branch
                    ' takes it from GetInt(0).
                    ReducedBoundary = BinaryResources.GetInt(1) <> 0

                Case 1
                    ' Second Version
                    exploreSurfaces = Math.Max(BinaryResources.GetInt(44), m_UP.AUTO_MaxIter)
                    nLength_frac = BinaryResources.GetDouble(96)
                    seedK = Math.Max(BinaryResources.GetInt(37), m_UP.AUTO_nP * BinaryResources.GetInt(17))
                    bumpIter = BinaryResources.GetInt(23)
                    coolIteration = Math.Max(BinaryResources.GetInt(831), m_UP.nIter)
                    ReducedBoundary = BinaryResources.GetInt(0) <> 0

                Case 2
                    ' Third Version
                    exploreSurfaces = CInt(Math.Max(BinaryResources.GetDouble(619), m_UP.AUTO_MaxIter * BinaryResources.GetDouble(83)))
                    nLength_frac = BinaryResources.GetDouble(95)
                    seedK = Math.Max(BinaryResources.GetInt(290), m_UP.AUTO_nP * BinaryResources.GetInt(19))
                    bumpIter = BinaryResources.GetInt(27)
                    coolIteration = CInt(Math.Max(BinaryResources.GetDouble(476), m_UP.nIter * BinaryResources.GetDouble(83)))
                    ReducedBoundary = BinaryResources.GetInt(0) <> 0

                Case 3
                    ' Fourth Version
                    exploreSurfaces = CInt(Math.Max(BinaryResources.GetDouble(674), m_UP.AUTO_MaxIter * BinaryResources.GetDouble(101)))
                    nLength_frac = BinaryResources.GetDouble(93)
                    seedK = Math.Max(BinaryResources.GetInt(45), m_UP.AUTO_nP * BinaryResources.GetInt(23))
                    bumpIter = BinaryResources.GetInt(70)
                    coolIteration = CInt(Math.Max(BinaryResources.GetDouble(675), m_UP.nIter * BinaryResources.GetDouble(11)))
                    ReducedBoundary = BinaryResources.GetInt(0) <> 0

                ' Case Else repeats Case 1 value for value, so any ActiveSide outside the four
                ' listed cases is tuned like Case 1.
                Case Else

                    exploreSurfaces = Math.Max(BinaryResources.GetInt(44), m_UP.AUTO_MaxIter)
                    nLength_frac = BinaryResources.GetDouble(96)
                    seedK = Math.Max(BinaryResources.GetInt(37), m_UP.AUTO_nP * BinaryResources.GetInt(17))
                    bumpIter = BinaryResources.GetInt(23)
                    coolIteration = Math.Max(BinaryResources.GetInt(831), m_UP.nIter)
                    ReducedBoundary = BinaryResources.GetInt(0) <> 0

            End Select
        End Sub

        ''' <summary>
        ''' The method forwards all its arguments unchanged to one of three active searches chosen
        ''' by SearchAlgorithm. Here m_UP is the SlopeAnalysis itself, not a SlopeSearchSettings.
        ''' </summary>
        Public Sub AnalyzeActiveSurfaceAutoIterationWithAlgorithmSelection(ByRef FR_StageNumber As Integer, ByRef FSpecial As SummaryTableBuilder.DesignSection, ByRef m_expHIM As BoringHelpers.Boring, ByRef DryUnits As List(Of EarthPressure.SoilLayer2),
                             ByRef m_UP As SlopeStability2.SlopeAnalysis,
                             ByRef txtSearchStatus As System.Windows.Forms.TextBox, ByRef mForm As HelixPile.FormMainNew,
                             ByRef FailureOccured As Boolean, ByRef FirstLayerChecking As Boolean,
                             ByRef AutoAnalysisOccured As Boolean, ByVal NailTensionSuccess As Boolean,
                             ByRef SectionFR As FileUtilities.LogFile, ByRef SliceStress As Boolean,
                             ByRef uReinforce As CountryLookup.ProjectModel, ByRef NoBackSliding As Integer)
            ' If SearchAlgorithm matches none of the three constants, no search runs and every
            ' ByRef flag keeps the value the caller passed.
            Select Case SearchAlgorithm
                Case AlgorithmGrid

                    AnalyzeActiveSurfaceAutoIteration(FR_StageNumber, FSpecial, m_expHIM, DryUnits, m_UP,
                         txtSearchStatus, mForm, FailureOccured, FirstLayerChecking,
                         AutoAnalysisOccured, NailTensionSuccess, SectionFR,
                         SliceStress, uReinforce, NoBackSliding)

                Case AlgorithmBisection

                    ' The AlgorithmBisection constant selects the simulated annealing search,
                    ' which takes the same argument list as the grid search.
                    AnalyzeActiveSurfaceSimulatedAnnealing(FR_StageNumber, FSpecial, m_expHIM, DryUnits, m_UP,
                                                     txtSearchStatus, mForm, FailureOccured, FirstLayerChecking,
                                                     AutoAnalysisOccured, NailTensionSuccess, SectionFR,
                                                     SliceStress, uReinforce, NoBackSliding)


                Case AlgorithmRandom
                    ' Only the PSO branch posts a status line before starting, built from decoded
                    ' text around FR_StageNumber.
                    Dim textMsg As String = TextDecoder.Decode("", 58889) + CStr(FR_StageNumber) +
                                            TextDecoder.Decode("", 62713)
                    UnitConversions.Update_TXTbox(txtSearchStatus, textMsg)
                    AnalyzeActiveSurfacePSO(FR_StageNumber, FSpecial, m_expHIM, DryUnits, m_UP,
                         txtSearchStatus, mForm, FailureOccured, FirstLayerChecking,
                         AutoAnalysisOccured, NailTensionSuccess, SectionFR,
                         SliceStress, uReinforce, NoBackSliding)

            End Select
        End Sub
        ''' <summary>
        ''' This is the passive dispatcher, which also carries Fell_Left and AutoPassiveMode. The
        ''' grid search receives neither SectionFR nor SliceStress, while the annealing and PSO
        ''' searches receive both.
        ''' </summary>
        Public Sub AnalyzePassiveSurfaceAutoIterationWithAlgorithmSelection(ByRef FR_StageNumber As Integer, ByRef FSpecial As SummaryTableBuilder.DesignSection, ByRef m_expHIM As BoringHelpers.Boring, ByRef DryUnits As List(Of EarthPressure.SoilLayer2),
                             ByRef m_UP As SlopeStability2.SlopeAnalysis,
                             ByRef txtSearchStatus As System.Windows.Forms.TextBox, ByRef mForm As HelixPile.FormMainNew,
                             ByRef FailureOccured As Boolean, ByRef FirstLayerChecking As Boolean,
                             ByRef Fell_Left As Integer, ByRef AutoAnalysisOccured As Boolean,
                             ByVal AutoPassiveMode As Boolean,
                             ByRef SectionFR As FileUtilities.LogFile, ByRef SliceStress As Boolean,
                             ByRef uReinforce As CountryLookup.ProjectModel, ByRef NoBackSliding As Integer)
            Select Case SearchAlgorithm
                Case AlgorithmGrid

                    ' Unlike the active grid call, NailTensionSuccess is not part of this argument
                    ' list.
                    AnalyzePassiveSurfaceAutoIteration(FR_StageNumber, FSpecial, m_expHIM, DryUnits, m_UP,
                                        txtSearchStatus, mForm, FailureOccured, FirstLayerChecking, Fell_Left,
                                        AutoAnalysisOccured, AutoPassiveMode, uReinforce, NoBackSliding)

                Case AlgorithmBisection

                    AnalyzePassiveSurfaceSimulatedAnnealing(FR_StageNumber, FSpecial, m_expHIM, DryUnits, m_UP,
                                                     txtSearchStatus, mForm, FailureOccured, FirstLayerChecking, Fell_Left,
                                                     AutoAnalysisOccured, AutoPassiveMode, SectionFR, SliceStress,
                                                     uReinforce, NoBackSliding)


                ' As on the active side, only the PSO branch writes a status message first, here
                ' from its own decoded fragments around the stage number.
                Case AlgorithmRandom
                    Dim textMsg As String = TextDecoder.Decode("", 59845) + CStr(FR_StageNumber) +
                                            TextDecoder.Decode("", 57408)
                    UnitConversions.Update_TXTbox(txtSearchStatus, textMsg)
                    AnalyzePassiveSurfacePSO(FR_StageNumber, FSpecial, m_expHIM, DryUnits, m_UP,
                                        txtSearchStatus, mForm, FailureOccured, FirstLayerChecking, Fell_Left,
                                        AutoAnalysisOccured, AutoPassiveMode, SectionFR, SliceStress,
                                        uReinforce, NoBackSliding)

            End Select
        End Sub

    End Class

End Module
