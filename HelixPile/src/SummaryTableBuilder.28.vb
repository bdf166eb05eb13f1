Partial Module SummaryTableBuilder


    ''' <summary>
    ''' Maps a country index to a unit system, a code mode and a size standard, then applies them to
    ''' the project model DB. Index -1 turns all three off. Indices outside -1..13 keep the
    ''' defaults, so code mode 0 is applied and sizes are left unchanged.
    ''' </summary>
    Public Sub GetFirstCountrySettings(
  ByVal ICountry As Integer, ByRef DontUs As Boolean, ByRef DB As CountryLookup.ProjectModel)
        Dim UseUnits As Integer = BinaryResources.GetInt(3)
        Dim UseCodeA As Integer = 0
        Dim UseCodeD As Integer = -1
        Dim Sfy = True
        ' The shared flag is reset on every call and set again only for index 1.
        ReadCanadianSteelMemberDatabase = False

        Select Case ICountry
            Case -1
                UseCodeA = -1
                UseUnits = -1
            Case 0 '"AISC"
                ' Only index 0 sets the unit system explicitly; every index other than -1 keeps
                ' the value from BinaryResources.GetInt(3).
                UseUnits = 1
                UseCodeA = BinaryResources.GetInt(21)
                UseCodeD = 1
            Case 1 '"AS3600"
                UseCodeA = BinaryResources.GetInt(21)
                UseCodeD = 1
                ReadCanadianSteelMemberDatabase = True
            Case 2 '"ACI"
                UseCodeA = 0
                UseCodeD = BinaryResources.GetInt(3)
                Sfy = True
            Case 3 '"EC2+3"
                UseCodeA = BinaryResources.GetInt(17)
                UseCodeD = BinaryResources.GetInt(3)
                Sfy = True
            Case 4 '"JTG"
                UseCodeA = BinaryResources.GetInt(18)
                UseCodeD = BinaryResources.GetInt(3)
                Sfy = True
            Case 5 '"GB50010-2002"
                UseCodeA = BinaryResources.GetInt(2)
                UseCodeD = BinaryResources.GetInt(3)
                Sfy = True
            Case 6 '"EC3"
                UseCodeA = BinaryResources.GetInt(20)
                UseCodeD = BinaryResources.GetInt(3)
                Sfy = True
            Case 7 '"FD_EC3_M16"
                UseCodeA = BinaryResources.GetInt(16)
                UseCodeD = BinaryResources.GetInt(3)
            Case 8 '"FD_EC3_M15"
                UseCodeA = BinaryResources.GetInt(19)
                UseCodeD = BinaryResources.GetInt(3)
            Case 9 '"AS3600_FD"
                UseCodeA = BinaryResources.GetInt(16)
                UseCodeD = BinaryResources.GetInt(2)
            Case 10 '"BS 57 400"
                UseCodeA = BinaryResources.GetInt(16)
                UseCodeD = BinaryResources.GetInt(15)
            Case 11 '"Polish N-S3020-12"
                UseCodeA = BinaryResources.GetInt(22)
                UseCodeD = BinaryResources.GetInt(16)
            Case 12 '"BONDEC_FD"
                UseCodeA = BinaryResources.GetInt(23)
                UseCodeD = BinaryResources.GetInt(2)
            Case 13 '"L13"
                UseCodeA = BinaryResources.GetInt(24)
                UseCodeD = BinaryResources.GetInt(3)
        End Select

        ' Units are converted only when DontUs is True, a unit system was chosen and it differs
        ' from the project's. Both systems are passed reduced by one, so a move from system 2 to
        ' system 1 passes 1 and 0.
        If DontUs = True Then
            If UseUnits > 0 Then
                If DB.GeneralInfo.UnitSystem <> UseUnits Then

                    UnitConversions.ModifyUnitsNew(DB.GeneralInfo.UnitSystem - 1, UseUnits - 1, MaterialTable, True, DB.DesignSections, True)
                End If
            End If
        End If
        If UseCodeA >= 0 Then
            ' The chosen code mode pushes its settings into all design sections and is passed both
            ' as the receiver and as an argument.
            CodeModes(UseCodeA).PassCodeSettings(DB.DesignSections, Sfy, CodeModes(UseCodeA))
        End If
        If UseCodeD >= 0 Then
            ' Every design section gets the same SizeStandard.
            For d = 0 To DB.DesignSections.GetUpperBound(0)
                DB.DesignSections(d).SizeStandard = UseCodeD
            Next
        End If
        ' Both rebar tables are set up after any conversion above, so they use the project's
        ' current unit system.
        Call SlabDesign.SetUpUSrebars(DB.Rebars, DB.GeneralInfo.UnitSystem)
        Call SlabDesign.SetUpMETRICrebars(DB.Rebars, DB.GeneralInfo.UnitSystem)
    End Sub

    Public Function Calculate_SZ3D_AtPointQuick(
  ByRef iFoot As Integer,
  ByRef ProblemX As Double, ByRef ProblemY As Double,
  ByRef ProblemXYZ As Double,
  ByRef ProblemZ As Double,
  ByRef MyDesign As DesignSection, ByRef Team As SoilCodeDefaults.SoilCodeSet,
  ByRef APP_SOE_3D As Boolean,
  ByRef ErrFlag As Boolean,
  ByRef DB As CountryLookup.ProjectModel) As Double

        ' Clamping turns a negative wall index, such as -1, into 0, so such points use the first
        ' wall.
        Dim Iw As Integer = MyDesign.GetWallIndexAtX(ProblemX)
        Iw = Math.Max(Iw, 0)
        ' The design's AngleFromY is converted to radians before being passed on.
        Dim angle = ToRadians(MyDesign.AngleFromY)

        ' The stage passed is entry iFoot of the chosen wall's Stages.
        Dim Result As Double = Calculate_SZ3D_AtPoint(
     iFoot, DB.FoundationElements, DB.Footings, MyDesign.LineLoads, MyDesign.Surcharges,
  ProblemX, ProblemY, ProblemXYZ, ProblemZ, MyDesign.Walls(Iw).Stages(iFoot), MyDesign.Walls(Iw).MyWall, MyDesign,
     Team, APP_SOE_3D, ErrFlag, DB, angle, False, 1.0)


        Return Result
    End Function

    Public Function Calculate_SZ3D_AtPoint(
   ByRef IFOOT As Integer,
   ByRef Buildings As List(Of BuildingModel.Building),
   ByRef Footings As List(Of FootingModule.Footing),
   ByRef DPresRet As List(Of LineLoads.LineLoad),
   ByRef Surcharges As List(Of SurchargeCalculations.Surcharge),
   ByRef _PX As Double, ByRef _PY As Double, ByRef ProblemXYZ As Double, ByRef _PZ As Double,
   ByRef FScen As StageListHelpers.StageSettings, ByRef MyWall As WallAnalysis.RetainingWall, ByRef _MyDesign As DesignSection,
   ByRef Team As SoilCodeDefaults.SoilCodeSet, ByRef APP_SOE_3D As Boolean,
   ByRef ErrFlag As Boolean,
   ByRef DB As CountryLookup.ProjectModel, ByRef angle As Double,
   Optional ByVal ForElastic As Boolean = False, Optional ByVal CustomStepping As Double = 1.0) As Double

        Dim LVScenario As Boolean = False
        If Team.Cases(0).F_LV > 0 Then LVScenario = True
        Dim LPScenario As Boolean = False
        If Team.Cases(0).F_LP > 0 Then LPScenario = True
        Dim LoadPSZ3D_P As Double = 0
        ' In VB, True converts to -1 and False to 0, so with LoadPSZ3D_P at 0 the flag keeps its
        ' truth value.
        APP_SOE_3D = (APP_SOE_3D + LoadPSZ3D_P) <> 0

        Dim LoadSFETCurrentSZ3D As Double = 0
        Dim LoadSFTCurrentSZ3D As Double = 0
        Dim LoadPPSZ3D_P As Double = 0
        Dim LoadFriccionP_Sdes As Double = 0
        Dim LoadFriccionC_Sdes As Double = 0

        Return LoadPSZ3D_P + LoadSFETCurrentSZ3D + LoadSFTCurrentSZ3D + LoadPPSZ3D_P _
           + LoadFriccionP_Sdes + LoadFriccionC_Sdes

    End Function

    Public Function Calculate_SX3D_AtPointQuick(
  ByRef iFoot As Integer,
  ByRef ProblemX As Double, ByRef ProblemY As Double,
  ByRef ProblemXYZ As Double,
  ByRef ProblemZ As Double,
  ByRef MyDesign As DesignSection,
  ByVal iDirection As Integer, ByRef Omega_SX3D_ As Double, ByRef FScen As SoilCodeDefaults.SoilCodeSet,
  ByRef Go As Integer, ByRef Ks As Integer, ByRef AppV As Boolean, ByRef Vw As Double,
  ByRef ErrFlag As Boolean, ByRef AppPP_SX3D_ As Boolean,
  ByRef DB As CountryLookup.ProjectModel) As Double

        Dim Iw As Integer = MyDesign.GetWallIndexAtX(ProblemX)
        Iw = Math.Max(Iw, 0)

        ' iDirection fills both its own parameter and the optional CorrespondingLP, and Ks fills
        ' the iLC parameter of the footing sum.
        Dim Result As Double = Calculate_SX3D_AtPoint(iFoot,
  DB.FoundationElements, DB.Footings, MyDesign.LineLoads, MyDesign.Surcharges,
     ProblemX, ProblemY, ProblemXYZ, ProblemZ, MyDesign.Walls(Iw).Stages(iFoot), MyDesign.Walls(Iw).MyWall,
     MyDesign, iDirection, Omega_SX3D_, FScen, Go, Ks, AppV, Vw, ErrFlag, AppPP_SX3D_, DB,
     iDirection)


        Return Result
    End Function

    Public Function Calculate_SX3D_AtPoint(
   ByRef IFOOT As Integer,
ByRef Buildings As List(Of BuildingModel.Building),
ByRef Footings As List(Of FootingModule.Footing),
ByRef DPresRet As List(Of LineLoads.LineLoad),
ByRef Surcharges As List(Of SurchargeCalculations.Surcharge),
ByRef _PX As Double, ByRef _PY As Double, ByRef ProblemXYZ As Double, ByRef _PZ As Double,
ByRef FScen As StageListHelpers.StageSettings, ByRef MyWall As WallAnalysis.RetainingWall,
ByRef _MyDesign As DesignSection, ByVal iDirection As Integer, ByRef Omega_SX3D_ As Double, ByRef ESF As SoilCodeDefaults.SoilCodeSet,
ByRef Go As Integer, ByRef Ks As Integer, ByRef AppV As Boolean, ByRef Vw As Double,
ByRef ErrFlag As Boolean, ByRef AppPP_SX3D_ As Boolean,
ByRef DB As CountryLookup.ProjectModel,
Optional ByVal CorrespondingLP As Integer = 0) As Double

        Dim LoadFoundationP_Sdes As Double = 0

        Dim LVScenario As Boolean = False
        If ESF.Cases(0).F_LV > 0 Then LVScenario = True
        Dim LPScenario As Boolean = False
        If ESF.Cases(0).F_LP > 0 Then LPScenario = True

        Dim ElasticLoads = FScen.mElasticLoads

        Dim LoadPSX3D_P As Double = 0
        Dim LoadSFETCurrentSX3D As Double
        Dim LoadPPSX3D_P As Double
        Dim LoadFriccionP_Sdes As Double = 0
        Dim SubmergedWeight_LoadP As Double = 0

        Dim OMEGALicence = ""

        ' Of the terms summed at the end, only the footing term is computed. If the footing sum
        ' throws, that term counts as 0.
        Try
            LoadSFETCurrentSX3D = Calc_SX3D_Footings_AtPoint(IFOOT,
   Footings, FScen, _PX, _PY, ProblemXYZ, iDirection,
   Omega_SX3D_, MyWall, _PZ, Go, _MyDesign, ESF, Ks, OMEGALicence,
   AppV, Vw, AppPP_SX3D_, DB)
        Catch ex As Exception
            LoadSFETCurrentSX3D = 0
        End Try

        LoadPPSX3D_P = 0

        Return LoadFoundationP_Sdes + LoadSFETCurrentSX3D + LoadPSX3D_P + LoadFriccionP_Sdes + LoadPPSX3D_P + SubmergedWeight_LoadP


    End Function

    Public Function Calc_SX3D_Footing_AtPoint(
  ByRef AE As Integer,
  ByRef Footing As FootingModule.Footing,
  ByRef BearingPressure As StageListHelpers.StageSettings,
  ByRef PXIn As Double, ByRef PYIn As Double, ByRef PZIn As Double,
  ByVal iDirection As Integer,
  ByRef Omega As Double, ByRef MyWall As WallAnalysis.RetainingWall, ByRef P4SxH As Double,
  ByVal PP As Double, ByRef APP_SOE_3D As Boolean, ByRef MyDesign As DesignSection,
  ByRef DB As CountryLookup.ProjectModel)

        Dim Result As Double = 0

        ' For an active footing, a point whose PXIn is less than CenterX returns 0 at once;
        ' iDirection -1 and 1 test the same side.
        If Footing.IsActive(AE) Then
            Select Case iDirection
                Case -1
                    If PXIn < Footing.CenterX Then Return Result
                Case 1
                    If PXIn < Footing.CenterX Then Return Result

            End Select

        End If

        Return Result

    End Function

    Public Function Calc_SX3D_Footings_AtPoint(
  ByRef AE As Integer,
ByRef Footings As List(Of FootingModule.Footing),
ByRef BearingPressure As StageListHelpers.StageSettings,
ByRef PxIn As Double, ByRef PYIn As Double, ByRef PZIn As Double,
ByVal iDirecction As Integer,
ByRef Omega As Double, ByRef myWall As WallAnalysis.RetainingWall, ByRef P4SxH As Double,
ByVal Go As Integer, ByRef cDGroup As DesignSection, ByRef FScen As SoilCodeDefaults.SoilCodeSet,
ByRef iLC As Integer, ByRef OMEGALicence As String,
ByRef AppV As Boolean, ByRef Vw As Double, ByRef APP_SOE_3D As Boolean,
ByRef DB As CountryLookup.ProjectModel)

        ' Sums the contribution of each footing active at stage AE. Each footing's centre is moved
        ' into global coordinates using the first wall's X and Y and the design's AngleFromY. Its
        ' global X feeds LoadFactor_Footing, and the returned factor goes to
        ' Calc_SX3D_Footing_AtPoint as PP.
        Dim Result As Double = 0
        Dim Load As Double = 0
        ' An exception in any footing ends the loop, and the sum of the footings already processed
        ' is returned.
        Try
            For iFooting = 0 To Footings.Count - 1
                Load = 0
                ' The factor is reset for each footing, so a value from an earlier footing never
                ' carries over.
                Dim Last_Live_Load_Factor As Double = 1.0
                If Footings(iFooting).IsActive(AE) Then

                    Dim FoundationCenterGlobal = Footings(iFooting).ReturnTransformedCenterCoord(cDGroup.MyWall(0).X, cDGroup.MyWall(0).Y, cDGroup.AngleFromY, AE)
                    Last_Live_Load_Factor = LoadFactor_Footing(AE, Footings(iFooting), iFooting, cDGroup, BearingPressure, FScen,
               iLC, OMEGALicence, Go, AppV, Vw, FoundationCenterGlobal.X)
                    Load = Calc_SX3D_Footing_AtPoint(AE, Footings(iFooting), BearingPressure, PxIn, PYIn, PZIn, iDirecction,
                Omega, myWall, P4SxH, Last_Live_Load_Factor, APP_SOE_3D, cDGroup, DB)
                End If

                Result += Load
            Next

        Catch ex As Exception
        End Try

        Return Result

    End Function


    ''' <summary>
    ''' Chooses the passive coefficient method by Fr.PP. Methods 1, 2 and 3 compute without the
    ''' angle and then apply the inclined-wall adjustment whenever angle differs from
    ''' BinaryResources.GetDouble(12). Methods 4, 5 and 6 and the default pass angle straight into
    ''' their formula, and PP 0 or any unlisted value uses EarthPressure.Coulomb_Kp. Argument order
    ''' differs between methods: Lancellota takes phi, delta, d; Caquot-Kerisel takes phi, d, delta;
    ''' the Butee table takes delta, d, phi.
    ''' </summary>
    Public Function Kp_Base(
 ByRef Fr As StageListHelpers.StageSettings,
 ByRef cPHIrad As Double, ByRef cd As Double, ByRef cdelta As Double, ByRef TperNet As Boolean, ByRef lNaultLan As Double,
ByRef wphideg As Double, ByRef angle As Double) As Double

        Dim KpT As Double

        Select Case Fr.PP

            Case 3
                KpT = EarthPressure.Lancellota_Kp(cPHIrad, cdelta, cd, True, TperNet, lNaultLan, wphideg)
                If angle <> BinaryResources.GetDouble(12) Then
                    Dim k As New KpFactorModule.InclinedWallKpCalculator
                    KpT = k.Adjust_Kp_InclinedWall(KpT, cPHIrad, angle, True)
                End If

            Case 1
                KpT = EarthPressure.Kp_ButteeTable(cdelta, cd, cPHIrad, True, True)

                If angle <> BinaryResources.GetDouble(12) Then
                    Dim k As New KpFactorModule.InclinedWallKpCalculator
                    KpT = k.Adjust_Kp_InclinedWall(KpT, cPHIrad, angle, True)
                End If

            Case 2
                KpT = EarthPressure.Kp_CaquotKerisel(cPHIrad, cd, cdelta, True, TperNet)
                If angle <> BinaryResources.GetDouble(12) Then
                    Dim k As New KpFactorModule.InclinedWallKpCalculator
                    KpT = k.Adjust_Kp_InclinedWall(KpT, cPHIrad, angle, True)
                End If

            Case 4

                KpT = EurocodePassiveCoefficient(cPHIrad, cdelta, angle, cd, True, TperNet)
            Case 5

                KpT = EurocodePassiveCoefficientAlternate(cPHIrad, cdelta, angle, cd, True, TperNet)

            Case 6

                KpT = Coulomb_Kp_DAS(cPHIrad, cdelta, angle, cd, True, TperNet, lNaultLan, wphideg)

            Case Else
                KpT = EarthPressure.Coulomb_Kp(cPHIrad, cdelta, angle, cd, True, TperNet, lNaultLan, wphideg)

        End Select

        Return KpT

    End Function


    ''' <summary>
    ''' Maps data coordinates to pixels using the GraphSettings limits, measuring Y down from Ymax
    ''' because screen Y grows downward. With Xmin 0, XScale 10 and pLeft 50, x = 2 becomes 70; with
    ''' Ymax 5, YScale 10 and pTop 20, y = 3 becomes 40. pointSet sets the count, so CoordX and
    ''' CoordY need at least as many entries.
    ''' </summary>
    Public Sub GenPointsF(ByRef pointSet() As PointF,
                          ByRef CoordX() As Double,
                          ByRef CoordY() As Double,
                          ByRef pLeft As Integer, ByRef pTop As Integer, ByRef MyDataLimits As GraphDrawing2.GraphSettings)
        With MyDataLimits
            For i = 0 To pointSet.GetUpperBound(0)
                pointSet(i).X = pLeft + (CoordX(i) - .Xmin) * .XScale
                pointSet(i).Y = pTop + (.Ymax - CoordY(i)) * .YScale
            Next i
        End With
    End Sub
    ''' <summary>
    ''' Uses one scale k with (pLeft, pTop) as origin and Y flipped. With k 2, pLeft 100 and pTop
    ''' 200, the point (3, 4) becomes (106, 192).
    ''' </summary>
    Public Sub GenPointsF(ByRef pointSet() As PointF,
                          ByRef CoordX() As Double,
                          ByRef CoordY() As Double,
                          ByRef pLeft As Integer, ByRef pTop As Integer, ByRef k As Double)
        For i = 0 To pointSet.GetUpperBound(0)
            pointSet(i).X = pLeft + CoordX(i) * k
            pointSet(i).Y = pTop - CoordY(i) * k
        Next i
    End Sub
    ''' <summary>
    ''' A Nothing bar is ignored. A value outside Minimum..Maximum makes the setter throw, and that
    ''' error is swallowed so progress reporting does not stop the caller. Refresh and DoEvents let
    ''' the bar repaint while a long loop runs on the UI thread.
    ''' </summary>
    Public Sub UpdateProgressBar(ByRef MyProgressBar As ProgressBar, ByRef progressUpdate As Integer)
        If MyProgressBar IsNot Nothing Then
            Try
                MyProgressBar.Value = progressUpdate
                MyProgressBar.Invalidate()
                MyProgressBar.Refresh()
                Application.DoEvents()
            Catch ex As Exception
            End Try
        End If
    End Sub


    ''' <summary>
    ''' Builds the wall text as one string through RETURN_WallStringDXF, passing a key from
    ''' TextDecoder and the project's unit system. It then splits the string on a separator
    ''' character whose code comes from BinaryResources. String.Split keeps empty pieces, so
    ''' adjacent separators produce empty entries in the list.
    ''' </summary>
    Public Function RETURN_WallStringListDXF(
       ByRef Wall As WallDesign.Wall,
       ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2,
       ByRef logSuppressionActive As Boolean,
       ByRef MyWall As DesignSection,
       ByRef wIndex As Integer,
       ByRef iw As Integer,
       ByRef appAnchorForces As Boolean,
       ByRef DB As CountryLookup.ProjectModel) As List(Of String)


        Dim key = TextDecoder.Decode("", 61401)
        Dim st = RETURN_WallStringDXF(
      Wall, key, ProjectInfo.UnitSystem, ProjectInfo, logSuppressionActive,
      MyWall, wIndex, iw, appAnchorForces, DB)
        Dim sts As New List(Of String)
        For Each s In st.Split(ChrW(BinaryResources.GetInt(24)))
            sts.Add(s)
        Next
        Return sts
    End Function

End Module
