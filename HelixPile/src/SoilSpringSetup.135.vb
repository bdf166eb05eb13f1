Partial Friend Module SoilSpringSetup
    ''' <summary>
    ''' Calculates the Surcharge Loads on Soil Surface and Strip Footings
    ''' </summary>
    Partial Public Class MseCalculator
        ''' <summary>
        ''' Adds the effect of one strip or field surcharge to the wall solver's nodal arrays for
        ''' stage a. It checks that the strip is active and not on the wall, and gets a load factor
        ''' from LoadFactor_StripSurcharge. It drops strips whose end points sit too far below the
        ''' ground surface, then chooses the support or free side from the first X coordinate.
        ''' On-wall field surcharges add a constant delta to at-rest arrays. Otherwise LoadCase
        ''' chooses between StripSurcharges_ApplyFromVerticalStressAndKa,
        ''' EarthPressureCalculator.CalculateStripSurcharge and a local node loop that accumulates
        ''' SH_StripLoad values.
        ''' </summary>
        Public Shared Sub Calculate_StripSurcharge(ByVal a As Integer,
                                                   ByRef ba As WallAnalysis.WallSolver,
                                                   ByRef bb As StageListHelpers.StageSettings,
                                                   ByVal ip As Integer,
                                                   ByRef bu As SummaryTableBuilder.DesignSection,
                                                   ByRef cb As SoilCodeDefaults.SoilCodeSet,
                                                   ByRef iRetainingWall_User As Integer,
                                                   ByRef xvm As String,
                                                   ByRef SoilBreak As Integer,
                                                   ByRef IsGrDepthAssigned As Boolean,
                                                   ByRef grDepth As Double,
                                                   ByVal IsOnWall As Boolean,
                                                   ByVal fExclSurcharge As Boolean,
                                                   ByRef IgnoreLoadFactors As Boolean,
                                                   ByRef OnWriteVerbose As Boolean,
                                                   ByRef cfrm As FormulaFormatting.FractionBuilder,
                                                   ByRef LoadCase As Integer,
                                                   ByRef sfrm As BoringHelpers.Boring,
                                                   ByRef StripSurcharges As List(Of EarthPressure.SoilLayer2),
                                                   ByRef ko As WallAnalysis.RetainingWall,
                                                   ByRef def As SurchargeCalculations.Surcharge,
                                                   ByRef sh As Integer,
                                                   ByRef wph_EARTH As Double,
                                                   ByRef log As FileUtilities.LogFile,
                                                   ByRef Design As CountryLookup.ProjectModel)


            'Calculates surcharge loads on soil surface and takes into account any strip footings that may exist in the area
            Dim Y_load As Double
            Dim Y_Cut As Double
            Dim Max_Load As Double
            Dim StripSurcharge As GraphDrawing2.DataPoint
            Dim SurfaceIdx As Integer
            Dim IIndex As Integer
            ' Side selector filled by the Select Case below: -1 means the support side and 1 means
            ' the free side. Any other value makes the on-wall branch add nothing.
            Dim idx As Integer = -1
            Dim DriveEarth As Double
            Dim DriveEarthFa As Double
            Dim IsSurf As Boolean
            ' This starting value is overwritten with PressureAu and PressureAv for each node
            ' before SH_StripLoad reads it.
            Dim SurChData_Fa As Double = BinaryResources.GetDouble(103)
            Dim Y_surch As Double
            ' Replaced by the result of LoadFactor_StripSurcharge before any branch uses it as a
            ' multiplier.
            Dim Surch As Double = 1 ' Default load factor = 1.00
            ' Negative earth weights are clamped, so a wph_EARTH of -2.5 becomes a SurchLoad of 0
            ' and cancels every contribution in the node loop.
            Dim SurchLoad As Double = Math.Max(wph_EARTH, 0)
            Dim SurchData As Double
            Dim SurchDelta As Double = 0
            ' Local copy of the ByRef flag, read in the surface check and by SH_StripLoad.
            Dim IgnoreLoads As Boolean = IgnoreLoadFactors
            Dim Pressure_Vert As Double
            ' Divisor for the on-wall delta. Keeping it at 1 leaves the ratio Surch / Surch_SAVE
            ' equal to Surch unless a drive-earth factor applies.
            Dim Surch_SAVE As Double = 1
            Dim xvm_ADD As String
            Dim LogPrefix As String = TextDecoder.Decode("", 62270)
            ' A_Surch holds the largest absolute nodal value seen in the node loop, and
            ' A_SurChData holds the elevation where it occurs. Both feed only the verbose summary.
            Dim A_Surch As Double
            Dim A_SurChData As Double

            ' When the surcharge is inactive in stage a, every calculation is skipped and only the
            ' closing log line runs, with SurchDelta still 0.
            If def.IsActive(a) Then
                ' With GetZ(0, a) = 3.2 and GetZ(1, a) = 4.1 the bound is 4.1. The node loop later
                ' uses it as the highest elevation that can receive load.
                Pressure_Vert = Math.Max(def.GetZ(0, a), def.GetZ(1, a)) ' Vertical Pressure on the Surface Point needs to be the Max of the pressure below on both of this surface point
                ' Reset to 0 so that side selection starts from neither side.
                idx = 0
                ' LoadFactor_StripSurcharge fills this, and the text is then appended to xvm and
                ' logged.
                xvm_ADD = ""

                ' Only strips not on the wall are processed here. On-wall strips fall through to
                ' the closing log.
                If Not def.IsOnWall Then
                    ' The empty Then branch lets a strip that includes ip carry on. A foreign
                    ' strip prints a message and leaves without writing the closing log.
                    If def.ActiveIndices.Contains(ip) Then
                    Else
                        cfrm.Add_SimpleText("Soil element " & sh & " in Strip " & def.Name & " does not belong to strip " & ip)
                        Exit Sub
                    End If

                    ' Verbose output of both end coordinates and stage values, each rounded to 3
                    ' decimals.
                    If OnWriteVerbose Then
                        cfrm.Add_SimpleText(TextDecoder.Decode("", 60601))
                        cfrm.Add_SimpleText(TextDecoder.Decode("", 60837) & sh & " in Strip " & def.Name)
                        cfrm.Add_SimpleEqual(TextDecoder.Decode("", 59425), TextDecoder.Decode("", 60627), Math.Round(def.GetX(0), 3), Design.GeneralInfo.pan)
                        cfrm.Add_SimpleEqual(TextDecoder.Decode("", 59425), TextDecoder.Decode("", 61862), Math.Round(def.GetX(1), 3), Design.GeneralInfo.pan)
                        cfrm.Add_SimpleEqual(TextDecoder.Decode("", 63320), TextDecoder.Decode("", 60627), Math.Round(def.GetZ(0, a), 3), Design.GeneralInfo.pan)
                        cfrm.Add_SimpleEqual(TextDecoder.Decode("", 63320), TextDecoder.Decode("", 61862), Math.Round(def.GetZ(1, a), 3), Design.GeneralInfo.pan)
                        cfrm.Add_SimpleEqual(TextDecoder.Decode("", 57454), TextDecoder.Decode("", 62838), Math.Round(def.GetStageZ(0, a), 3), Design.GeneralInfo.c & TextDecoder.Decode("", 62580))
                        cfrm.Add_SimpleEqual(TextDecoder.Decode("", 57454), TextDecoder.Decode("", 59765), Math.Round(def.GetStageZ(1, a), 3), Design.GeneralInfo.pan & TextDecoder.Decode("", 61142))
                    End If

                    ' The single load factor for this element, used as the multiplier in every
                    ' branch below.
                    Surch = LoadFactor_StripSurcharge(a, def, sh, bu, bb, cb, iRetainingWall_User, xvm_ADD, SoilBreak, IsGrDepthAssigned, grDepth, LogPrefix, OnWriteVerbose, cfrm)
                    ' By default the unfactored surface load scales each nodal value. The
                    ' surface/IgnoreLoads case may later force it to 1.
                    SurchData = SurchLoad
                    xvm = xvm & xvm_ADD
                    ' Both log writes are guarded because no log file may be attached.
                    If Not log Is Nothing Then log.WriteMSG(LogPrefix & xvm_ADD)
                    If Not log Is Nothing Then log.WriteMSG(LogPrefix & "Load Factor: " & Surch)

                    If OnWriteVerbose Then cfrm.Add_SimpleEqual(TextDecoder.Decode("", 59987), TextDecoder.Decode("", 57756) & sh, Math.Round(Surch, 3), TextDecoder.Decode("", 61738))

                    If def.ActiveIndices.Contains(ip) Then
                        ' For a strip below the surface, each end point is compared with the
                        ' ground elevation at its own X plus a tolerance. With ground Y_surch = 10
                        ' and tolerance t, a Z of 10 + t + 0.1 ends processing for this strip.
                        If Not def.IsSurface Then
                            Y_surch = SurfaceCalculations.Y_Surface(a, def.GetX(0), bb, ko, Design, False)
                            If def.GetZ(0, a) > Y_surch + BinaryResources.GetDouble(241) Then
                                If OnWriteVerbose Then
                                    cfrm.Add_SimpleText("The hz stress is too far apart from the surface. SKIPPING. " & Math.Round(Y_surch, 3) & Design.GeneralInfo.pan & "; Larger stress than ")
                                End If
                                Exit Sub
                            End If
                        End If
                        ' Same test for the second end point, using its own X to find the ground
                        ' elevation.
                        If Not def.IsSurface Then
                            Y_surch = SurfaceCalculations.Y_Surface(a, def.GetX(1), bb, ko, Design, False)
                            If def.GetZ(1, a) > Y_surch + BinaryResources.GetDouble(241) Then
                                If OnWriteVerbose Then
                                    cfrm.Add_SimpleText("The hz stress is too far apart from the surface. SKIPPING. " & Math.Round(Y_surch, 3) & Design.GeneralInfo.pan & "; Larger stress than ")
                                End If
                                Exit Sub
                            End If
                        End If

                        ' Only the first X decides the side. At or left of RES.x the support side
                        ' is used. At or beyond RES.x plus the scaled wall width the free side is
                        ' used. Between those bounds no case matches, and Max_Load keeps its
                        ' default of 0, so the local node loop adds nothing.
                        Select Case def.GetX(0)
                            Case Is <= ba.RES.x
                                Y_load = ba.RES.x
                                ' GetUpperBound(0) is the last index, so the cut elevation comes
                                ' from the final point of the left surface.
                                SurfaceIdx = bb.LeftSurface.GetUpperBound(0)
                                Y_Cut = bb.LeftSurface(SurfaceIdx).Y
                                Max_Load = 1
                                idx = -1
                                If OnWriteVerbose Then cfrm.Add_SimpleText("Max Load Elevation on the Support.")
                            Case Is >= ba.RES.x + ko.WallWidth() * BinaryResources.GetDouble(234)
                                Y_load = ba.RES.x + ko.WallWidth()
                                SurfaceIdx = 0
                                ' The free side takes its cut elevation from the first point of
                                ' the right surface.
                                Y_Cut = bb.RightSurface(0).Y
                                Max_Load = 1
                                idx = 1
                                If OnWriteVerbose Then cfrm.Add_SimpleText("Max Load Elevation on the Free.")
                        End Select
                        ' The horizontal position stays fixed for every node. The node loop sets
                        ' the elevation for each node.
                        StripSurcharge.X = Y_load

                        ' Surface field surcharges are dropped completely when fExclSurcharge is
                        ' set, before any array is touched.
                        If def.IsFieldSurcharge And def.IsSurface Then
                            If fExclSurcharge Then
                                If OnWriteVerbose Then cfrm.Add_SimpleText("Excluding Field Surcharging...")
                                Exit Sub
                            End If
                        End If

                        ' This path is for on-wall surface field surcharges. It adds one constant
                        ' delta to at-rest arrays and then exits, so the LoadCase dispatch below
                        ' never runs for them.
                        If IsOnWall AndAlso (def.IsFieldSurcharge And def.IsSurface) Then
                            If OnWriteVerbose Then cfrm.Add_SimpleText(TextDecoder.Decode("", 62289))
                            Surch_SAVE = 1
                            ' The drive-earth factor of the first code case is divided out only
                            ' when it differs from 1 and Surch is nonzero. For example, Surch 1.5
                            ' with a factor of 1.25 gives a ratio of 1.2.
                            If Surch <> 0 AndAlso cb.Cases(0).F_DriveEarth <> 1 Then
                                Surch_SAVE = cb.Cases(0).F_DriveEarth
                                If OnWriteVerbose Then
                                    cfrm.Add_SimpleText(TextDecoder.Decode("", 57408))
                                    cfrm.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 59987), TextDecoder.Decode("", 58697), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 57756) & sh,
                                                                          "", TextDecoder.Decode("", 59987), TextDecoder.Decode("", 59594), "",
                                                                          Math.Round(Surch / Surch_SAVE, 3), TextDecoder.Decode("", 59799),
                                                                          Math.Round(Surch, 3), 1, 1, Math.Round(Surch_SAVE, 3))
                                End If
                            End If

                            If idx = -1 Then
                                ' The support side uses the second stage value. With GetStageZ(1,
                                ' a) = 2.0 and a ratio of 1.2, SurchDelta is 2.4.
                                SurchDelta = def.GetStageZ(1, a) * Surch / Surch_SAVE
                                If OnWriteVerbose Then
                                    If Surch_SAVE <> 1 Then
                                        cfrm.Add_TwoParameterMultiply(TextDecoder.Decode("", 57454), TextDecoder.Decode("", 61432), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 58697),
                                                                      Math.Round(def.GetStageZ(1, a), 3), "", Math.Round(SurchDelta, 3), Design.GeneralInfo.c & TextDecoder.Decode("", 60248))
                                    Else
                                        cfrm.Add_TwoParameterMultiply(TextDecoder.Decode("", 57454), TextDecoder.Decode("", 61432), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 57756) & sh,
                                                                      Math.Round(def.GetStageZ(1, a), 3), "", Math.Round(SurchDelta, 3), Design.GeneralInfo.c & TextDecoder.Decode("", 60248))
                                    End If
                                End If
                                ' A positive delta loads nodes at or below Y_Cut, a negative delta
                                ' loads nodes above it, and zero changes nothing. The For loop is
                                ' inclusive, so each array needs an entry at index NodeCount().
                                If SurchDelta > 0 Then
                                    If OnWriteVerbose Then cfrm.Add_SimpleEqual(TextDecoder.Decode("", 59631), TextDecoder.Decode("", 63248), Math.Round(Y_Cut, 3), TextDecoder.Decode("", 60601))
                                    For IIndex = 0 To ba.NodeCount()
                                        If ba.RES.EL(IIndex) <= Y_Cut Then
                                            ba.AtRestV(IIndex, a) += SurchDelta
                                            ba.AtRestT(IIndex, a) += SurchDelta
                                        End If
                                    Next
                                ElseIf SurchDelta < 0 Then
                                    For IIndex = 0 To ba.NodeCount()
                                        ' Unlike the positive branch, this verbose line sits
                                        ' inside the loop, so it is written once per node.
                                        If OnWriteVerbose Then cfrm.Add_SimpleEqual(TextDecoder.Decode("", 57527), TextDecoder.Decode("", 63248), Math.Round(Y_Cut, 3), TextDecoder.Decode("", 60601))
                                        If ba.RES.EL(IIndex) > Y_Cut Then
                                            ba.AtRestV(IIndex, a) += SurchDelta
                                            ba.AtRestT(IIndex, a) += SurchDelta
                                        End If
                                    Next
                                End If
                            ElseIf idx = 1 Then
                                ' The free side uses the first stage value instead, and it updates
                                ' ResultsRa and AtRestU rather than AtRestV and AtRestT.
                                SurchDelta = def.GetStageZ(0, a) * Surch / Surch_SAVE
                                If OnWriteVerbose Then
                                    If Surch_SAVE <> 1 Then
                                        cfrm.Add_TwoParameterMultiply(TextDecoder.Decode("", 57454), TextDecoder.Decode("", 61432), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 58697),
                                                                      Math.Round(def.GetStageZ(0, a), 3), "", Math.Round(SurchDelta, 3), Design.GeneralInfo.c & TextDecoder.Decode("", 60248))
                                    Else
                                        cfrm.Add_TwoParameterMultiply(TextDecoder.Decode("", 57454), TextDecoder.Decode("", 61432), TextDecoder.Decode("", 59987), TextDecoder.Decode("", 57756) & sh,
                                                                      Math.Round(def.GetStageZ(0, a), 3), "", Math.Round(SurchDelta, 3), Design.GeneralInfo.c & TextDecoder.Decode("", 60248))
                                    End If
                                End If
                                If SurchDelta > 0 Then
                                    If OnWriteVerbose Then cfrm.Add_SimpleEqual(TextDecoder.Decode("", 62774), TextDecoder.Decode("", 63248), Math.Round(Y_Cut, 3), TextDecoder.Decode("", 60601))
                                    For IIndex = 0 To ba.NodeCount()
                                        If ba.RES.EL(IIndex) <= Y_Cut Then
                                            ba.ResultsRa(IIndex, a) += SurchDelta
                                            ba.AtRestU(IIndex, a) += SurchDelta
                                        End If
                                    Next
                                ElseIf SurchDelta < 0 Then
                                    If OnWriteVerbose Then cfrm.Add_SimpleEqual(TextDecoder.Decode("", 62774), TextDecoder.Decode("", 63248), Math.Round(Y_Cut, 3), TextDecoder.Decode("", 60601))
                                    For IIndex = 0 To ba.NodeCount()
                                        If ba.RES.EL(IIndex) > Y_Cut Then
                                            ba.ResultsRa(IIndex, a) += SurchDelta
                                            ba.AtRestU(IIndex, a) += SurchDelta
                                        End If
                                    Next
                                End If
                            End If
                            ' Leaving here keeps on-wall field surcharges out of the LoadCase
                            ' dispatch. It also skips the closing log.
                            Exit Sub
                        End If

                        ' LoadCase 1 to 5 and 7 go to the vertical-stress/Ka helper, 6 goes to the
                        ' earth-pressure calculator, and every other value, including 0, goes to
                        ' the local node loop.
                        If LoadCase > 0 And LoadCase <= 5 Then
                            Dim SH_get As Boolean = True
                            Dim Only_SH As Boolean = False
                            ' SH_get starts True and is set False only for case 5, after the
                            ' verbose text has been written. Only_SH is True only for case 4.
                            If LoadCase = 2 Or LoadCase = 3 Then SH_get = True
                            If LoadCase = 4 Then Only_SH = True : SH_get = True

                            If OnWriteVerbose Then
                                If SH_get Then
                                    cfrm.Add_SimpleText("SH IsGreater")
                                Else
                                    cfrm.Add_SimpleText("SH IsLower")
                                End If
                            End If

                            Dim ApplyKa As Boolean = False
                            ' Ka is applied only for LoadCase 3.
                            If LoadCase = 3 Then ApplyKa = True
                            If LoadCase = 5 Then SH_get = False

                            ' The strip angle is always taken from the first stage of the first
                            ' wall, together with the first soil-code column.
                            StripSurcharges_ApplyFromVerticalStressAndKa(def, ba, bb, bu, a, bu.Walls(0).Stages(0).STRIP_BETA, Surch, SH_get, ApplyKa, SoilCodeDefaults.Columns(0), Only_SH, StripSurcharges, sfrm, LoadCase, Design)
                        ElseIf LoadCase = 6 Then
                            If OnWriteVerbose Then
                                cfrm.Add_SimpleText("Inside Field Surcharge")
                            End If
                            EarthPressureModule.EarthPressureCalculator.CalculateStripSurcharge(def, a, SoilBreak, bb, ba, bu, cb, iRetainingWall_User, IsGrDepthAssigned, grDepth, Surch, Design)
                        ElseIf LoadCase = 7 Then
                            If OnWriteVerbose Then
                                cfrm.Add_SimpleText("Checking All Surcharges")
                            End If
                            ' LoadCase 7 passes False for both SH_get and Only_SH.
                            StripSurcharges_ApplyFromVerticalStressAndKa(def, ba, bb, bu, a, bu.Walls(0).Stages(0).STRIP_BETA, Surch, False, BinaryResources.GetDouble(3), SoilCodeDefaults.Columns(0), False, StripSurcharges, sfrm, LoadCase, Design)
                        Else
                            ' IsSurf is passed to every SH_StripLoad call in the node loop.
                            IsSurf = def.IsSurface
                            ' For a surface strip with loads ignored, SurchData becomes 1, so
                            ' wph_EARTH no longer scales the nodal values.
                            If def.IsSurface And IgnoreLoads Then
                                SurchData = 1
                                If OnWriteVerbose Then
                                    cfrm.Add_SimpleText(TextDecoder.Decode("", 59384))
                                    cfrm.Add_SimpleEqual(TextDecoder.Decode("", 61997), TextDecoder.Decode("", 62786), SurchLoad, TextDecoder.Decode("", 62276))
                                End If
                            End If

                            If OnWriteVerbose Then
                                If SurchData <> 1 Then
                                    cfrm.Add_SimpleEqual(TextDecoder.Decode("", 61997), TextDecoder.Decode("", 62786), SurchLoad, TextDecoder.Decode("", 60371))
                                End If
                                cfrm.Add_TwoParameterMultiply(TextDecoder.Decode("", 63578), TextDecoder.Decode("", 61321), TextDecoder.Decode("", 59987), "",
                                                              TextDecoder.Decode("", 63578), TextDecoder.Decode("", 62786), Math.Round(Surch * SurchLoad, 3), TextDecoder.Decode("", 57573))
                            End If

                            ' The peak trackers are reset. The elevation starts at the first node
                            ' so that the summary always has a value.
                            A_Surch = 0
                            A_SurChData = ba.RES.EL(0)

                            For IIndex = 0 To ba.NodeCount()
                                StripSurcharge.Y = ba.RES.EL(IIndex)
                                ' A node receives load only if it is at or below both the cut
                                ' elevation and the vertical-pressure bound. With Y_Cut = 5 and
                                ' Pressure_Vert = 4.1, a node at 4.5 is skipped and a node at 3.0
                                ' is loaded.
                                If ba.RES.EL(IIndex) <= Y_Cut And ba.RES.EL(IIndex) <= Pressure_Vert Then
                                    SurChData_Fa = ba.PressureAu(IIndex)
                                    ' The value is Max_Load × SH_StripLoad × Surch × SurchData.
                                    ' For example, a shape value of 0.8 with Surch 1.5 and
                                    ' SurchData 2 gives 2.4 at that node.
                                    DriveEarth = Max_Load * SH_StripLoad(def, a, StripSurcharge, SurChData_Fa, IsSurf, bb, ko, bu, IgnoreLoads, def.CutOffAboveElevation, Design, 0) * Surch * SurchData
                                    ' The same call is repeated with the PressureAv value, giving
                                    ' the second component stored in SurchargeL.
                                    SurChData_Fa = ba.PressureAv(IIndex)
                                    DriveEarthFa = Max_Load * SH_StripLoad(def, a, StripSurcharge, SurChData_Fa, IsSurf, bb, ko, bu, IgnoreLoads, def.CutOffAboveElevation, Design, 0) * Surch * SurchData
                                    ' The peak is compared by absolute value, so negative
                                    ' contributions can also set the reported maximum.
                                    If Math.Max(Math.Abs(DriveEarthFa), Math.Abs(DriveEarth)) > A_Surch Then
                                        A_Surch = Math.Max(Math.Abs(DriveEarthFa), Math.Abs(DriveEarth))
                                        A_SurChData = ba.RES.EL(IIndex)
                                    End If
                                    ' Values are added rather than assigned, so amounts already in
                                    ' these arrays for stage a, for example from other strips, are
                                    ' kept and summed.
                                    ba.SurchargeK(IIndex, a) += DriveEarth
                                    ba.SurchargeL(IIndex, a) += DriveEarthFa
                                End If
                            Next

                            ' The summary is printed only when at least one included node received
                            ' a nonzero value.
                            If OnWriteVerbose AndAlso A_Surch > 0 Then
                                cfrm.Add_SimpleText(TextDecoder.Decode("", 60189) & sh & TextDecoder.Decode("", 59646) & def.Name & TextDecoder.Decode("", 59324))
                                cfrm.Add_SimpleEqual(TextDecoder.Decode("", 57454),
                                                     TextDecoder.Decode("", 58128) & sh & TextDecoder.Decode("", 60770) & Math.Round(A_SurChData, 3) & TextDecoder.Decode("", 62503),
                                                     Math.Round(A_Surch, 3),
                                                     Design.GeneralInfo.c & TextDecoder.Decode("", 60904))
                            End If
                        End If
                    End If
                End If
            End If

            ' The closing log is reached for inactive surcharges, on-wall strips and every
            ' LoadCase path. It is not reached after the early exits for foreign strips, end
            ' points below the surface, excluded field surcharges or the on-wall at-rest path.
            ' StripSurcharge.Y reflects the last node visited by the local loop.
            If Not log Is Nothing Then
                log.WriteMSG(LogPrefix & TextDecoder.Decode("", 59372) & sh & TextDecoder.Decode("", 62572) & StripSurcharge.X &
                             TextDecoder.Decode("", 62746) & sh & TextDecoder.Decode("", 62572) & StripSurcharge.Y &
                             TextDecoder.Decode("", 57980) & sh & TextDecoder.Decode("", 58030) & SurchDelta & TextDecoder.Decode("", 59178))
            End If
        End Sub

    End Class
End Module
