' Adds the effect of one strip surcharge, for stage MyN, to the pressure arrays held by the wall
' solver MyW. It first checks that the surcharge is active, is off the wall and does not lie above
' the ground surface. It then takes a load factor from LoadFactor_StripSurcharge and decides from
' the left end's X whether the load sits left or right of the wall. After that it follows one
' route: field surcharges are added straight to vertical stresses, or OptUseDistributionApproach
' picks a distribution-angle or WMATA method, or an elastic line-load solution is run through
' SH_StripLoad at each node. The vertical and elastic routes add into MyW arrays with +=, so
' calling twice for the same surcharge and stage counts it twice.
Option Strict Off

Imports HelixPile.MODsoils
Imports HelixPile.MOD_ScratchWriter
Imports HelixPile.MOD_Lambda
Imports HelixPile.ModMain
Imports HelixPile.MOD_SoilCodes
Imports HelixPile.MOD_StageClass
Imports HelixPile.MOD_BoringClass
Imports HelixPile.MOD_WallResults
Imports HelixPile.MOD_Surcharges
Imports HelixPile.MOD_Pier
Imports HelixPile.MODgraphs
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_XmlResults
Imports HelixPile.SummaryTableBuilder.DesignSection
Imports System.Math
Imports HelixPile.MOD_Logboek
Imports HelixPile.MOD_CrossStructures
Imports HelixPile.MOD_BendingMoments
Imports HelixPile.MOD_WMATA
Imports HelixPile.MOD_SA281
Imports HelixPile.MOD_SoilSimple
Imports HelixPile.MOD_MenardFunctions
Imports HelixPile.MODjobOptions
Imports HelixPile.MOD_WallSupport


Partial Module MOD_DeepCalculator
    Partial Public Class DeepCalculatorSimple


        ''' <summary>Calculates the strip surcharge</summary>
        Public Shared Sub Calculate_StripSurcharge(ByVal MyN As Integer,
                                                   ByRef MyW As WallAnalysis.WallSolver,
                                                   ByRef MyST As StageListHelpers.StageSettings,
                                                   ByRef DS As SummaryTableBuilder.DesignSection,
                                                   ByRef TempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                   ByRef SoilCase1 As Integer,
                                                   ByRef EchoString As String,
                                                   ByRef DR_Side As Integer,
                                                   ByRef UseStandardFactorB As Boolean,
                                                   ByRef StandardFactor As Double,
                                                   AddFieldSurchargesAsVerticalToWallB As Boolean,
                                                   IgnoreFieldSurcargesB As Boolean,
                                                   ByRef UseRigidityEquationsB As Boolean,
                                                   ByRef OptRecordXML As Boolean,
                                                   ByRef MyXML As FormulaFormatting.FractionBuilder,
                                                   ByRef OptUseDistributionApproach As Integer,
                                                   ByRef MyB As BoringHelpers.Boring,
                                                   ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                   ByRef MyS As SurchargeCalculations.Surcharge,
                                                   ByRef iSur As Integer,
                                                   ByRef mElasticLoads As Double,
                                                   ByRef MyScratch As FileUtilities.LogFile,
                                                   ByRef P3 As CountryLookup.ProjectModel)


            '--------------------------------------------
            'set variables
            '--------------------------------------------
            Dim S_X1 As Double
            Dim S_Z As Double
            Dim PForce1 As Double
            Dim PForce2 As Double
            Dim Zsur As Double
            ' SGN records the side of the wall: -1 for left and 1 for right. It selects which
            ' side's arrays the vertical route changes.
            Dim SGN As Integer
            ' The 0.35 start value is overwritten from PressureAu or PressureAv before each
            ' SH_StripLoad call, so it is never used as is.
            Dim DEFLECTIONFACTOR As Double
            Dim LoadFactor As Double

            ' F is the divisor that standardizes the load factor in the vertical route. It stays 1
            ' unless the driving-earth factor of the first code case differs from 1.
            Dim F As Double

            ' mElasticLoads_Line is only set by the vertical route, which exits early, so the
            ' final scratch log always reports zero for it.
            Dim mElasticLoads_Line As Double

            ' mElasticFactor is the user factor clamped to zero or more, so -0.5 becomes 0.
            ' mElasticFactorApplied is what the elastic route multiplies by, and it is replaced by
            ' 1 for surface loads when rigidity equations are on.
            Dim mElasticFactor As Double
            Dim mElasticFactorApplied As Double

            Dim ZP As Double
            ' UseRigidity is a local copy of the ByRef flag, so reading it here never changes the
            ' caller's value.
            Dim UseRigidity As Boolean
            Dim IsSurface As Boolean
            Dim P As Double


            Dim LineLoadString As String
            Dim LineLoadIndent As String


            SGN = -1

            'get a design point on the wall
            DEFLECTIONFACTOR = 0.35
            LoadFactor = 1.0

            'get factor for elastic pressures
            mElasticFactor = Max(mElasticLoads, 0)


            ' X is set to the loaded wall face. Y is stepped through node elevations in the
            ' elastic route, and both values are echoed in the final scratch line.
            Dim DesignPoint As New GraphDrawing2.DataPoint

            mElasticLoads_Line = 0
            UseRigidity = UseRigidityEquationsB
            ' With F at 1, dividing by F leaves the load factor unchanged.
            F = 1.0

            ' The two-tab indent is put in front of each scratch message so that they nest under
            ' the caller's output.
            LineLoadIndent = vbTab & vbTab
            '--------------------------------------------
            'check input
            '--------------------------------------------
            'check if surcharge is active
            If MyS.IsActive(MyN) Then '28.09.2013

                ' mElevation is the higher of the two end elevations; for ends at 9.5 and 10 it is
                ' 10. The elastic route only loads nodes at or below both this and Zsur.
                Dim mElevation As Double = Max(MyS.GetZ(0, MyN), MyS.GetZ(1, MyN))

                'set default direction in which surcharge loads will work to none
                SGN = 0

                '*****************************************************************************'
                '2011: for efficiency reasons we only calculate surcharge IN_wall_surcharge( )
                '*****************************************************************************'
                LineLoadString = ""

                ' Only surcharges off the wall are handled here. A surcharge on the wall skips
                ' everything and reaches only the closing scratch log.
                If MyS.IsOnWall = False Then
                    ' (NEXT) Added November 18 2003
                    '******************************************************
                    If OptRecordXML = True Then
                        ' Echoes the geometry and unfactored intensities of both ends, rounded to
                        ' three decimals, before any factor is applied.
                        MyXML.Add_SimpleText(" ")
                        MyXML.Add_SimpleText("Examine strip surcharge " & iSur & ": " & MyS.Name)
                        MyXML.Add_SimpleEqual("X", "1", Math.Round(MyS.GetX(0), 3), P3.GeneralInfo.UnitL)
                        MyXML.Add_SimpleEqual("X", "2", Math.Round(MyS.GetX(1), 3), P3.GeneralInfo.UnitL)
                        MyXML.Add_SimpleEqual("El.", "1", Math.Round(MyS.GetZ(0, MyN), 3), P3.GeneralInfo.UnitL)
                        MyXML.Add_SimpleEqual("El.", "2", Math.Round(MyS.GetZ(1, MyN), 3), P3.GeneralInfo.UnitL)
                        MyXML.Add_SimpleEqual("q", "z.1", Math.Round(MyS.GetStageZ(0, MyN), 3), P3.GeneralInfo.UnitS & " (unfactored vertical surcharge on left point)")
                        MyXML.Add_SimpleEqual("q", "z.2", Math.Round(MyS.GetStageZ(1, MyN), 3), P3.GeneralInfo.UnitS & " (unfactored vertical surcharge on right point)")
                    End If
                    '******************************************************


                    'set load factor for the strip surcharge 7.06.2009
                    LoadFactor = LoadFactor_StripSurcharge(
                         MyN, MyS, iSur, DS, MyST, TempUserCode, SoilCase1, LineLoadString, DR_Side, UseStandardFactorB, StandardFactor,
                         LineLoadIndent, OptRecordXML, MyXML
                         )

                    '!!!! NEW APPROACH 18 March 2019
                    mElasticFactorApplied = mElasticFactor

                    ' EchoString is ByRef and is appended to, so text from every surcharge
                    ' processed by the caller builds up in one string.
                    EchoString = EchoString + LineLoadString
                    If (MyScratch IsNot Nothing) Then MyScratch.WriteMSG(LineLoadIndent & LineLoadString)
                    If (MyScratch IsNot Nothing) Then MyScratch.WriteMSG(LineLoadIndent & "Load Factor: LF= " & LoadFactor)
                    If OptRecordXML = True Then
                        MyXML.Add_SimpleEqual("LF", "load." & iSur.ToString, Math.Round(LoadFactor, 3), " load factor")
                    End If
                    'find line location
                    '2018 (CORRECTION: expression for surface)
                    If MyS.IsSurface = False Then
                        'determine elevation of ground surface at left or right location of strip surcharge
                        ZP = ModMain.Y_Surface(MyN, MyS.GetX(0), MyST)
                        ' The 1/100 tolerance lets small round-off pass. With ground at 10.0, an
                        ' end at 10.005 is kept and an end at 10.02 makes the whole surcharge be
                        ' ignored.
                        If MyS.GetZ(0, MyN) > (ZP + 1 / 100) Then
                            If OptRecordXML = True Then
                                MyXML.Add_SimpleText("Surcharge is above ground surface at " & Math.Round(ZP, 3) & P3.GeneralInfo.UnitL & ". Surcharge ignored.")
                            End If
                            Exit Sub
                        End If
                    End If
                    ' The right end is checked on its own. Either end lying above the surface
                    ' exits before anything is added to the wall.
                    If MyS.IsSurface = False Then
                        'determine elevation of ground surface at left or right location of strip surcharge
                        ZP = ModMain.Y_Surface(MyN, MyS.GetX(1), MyST)
                        If MyS.GetZ(1, MyN) > (ZP + 1 / 100) Then
                            If OptRecordXML = True Then
                                MyXML.Add_SimpleText("Surcharge is above ground surface at " & Math.Round(ZP, 3) & P3.GeneralInfo.UnitL & ". Surcharge ignored.")
                            End If
                            Exit Sub
                        End If
                    End If
                    ' The side is decided from the left end only. With wall x = 0 and W = 2, X1 =
                    ' -3 counts as left, and X1 = 1.6 counts as right because it is at least 0 + 2
                    ' × 0.75 = 1.5.
                    S_X1 = MyS.GetX(0)
                    If (S_X1 <= MyW.RES.x) Then
                        ' S_Z is the x of the wall's left face, and Zsur is the ground-surface
                        ' elevation there. Both the vertical and elastic routes measure their node
                        ' ranges against Zsur.
                        S_Z = MyW.RES.x
                        MyST.LeftSurface.GetUpperBound(0)
                        Zsur = ModMain.Y_Surface(S_Z, MyST)
                        ' P is a multiplier on both elastic forces PForce1 and PForce2.
                        P = 1.0
                        SGN = -1
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleText("Surcharge located on the left side of the wall.")
                        End If
                    ElseIf (S_X1 >= MyW.RES.x + MyW.RES.W * 0.75) Then 'EXTENDS PAST RIGHT SIDE OF WALL SO USE RIGHT TYPE EQUATIONS
                        ' For a load on the right, the face is at x + W, and the surface elevation
                        ' is read there.
                        S_Z = MyW.RES.x + MyW.RES.W
                        Zsur = ModMain.Y_Surface(S_Z, MyST)
                        P = 1.0
                        SGN = 1
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleText("Surcharge located on the right side of the wall.")
                        End If
                    End If

                    'assign point P for Mindlin with X so that you examine surcharge IN_wall_surcharge( ) on wall FaceL1 or FaceL2
                    DesignPoint.X = S_Z

                    ' This test runs before the vertical route, so when both flags are set,
                    ' ignoring field surface surcharges takes precedence over adding them as
                    ' vertical stress.
                    If (MyS.IsFieldSurcharge And MyS.IsSurface) AndAlso IgnoreFieldSurcargesB = True Then
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleText("Surcharge defined as field surcharge (ignored in these calculations).")
                        End If
                        Exit Sub
                    End If

                    ' The vertical route applies only to surcharges that are both field and
                    ' surface surcharges. It ends with Exit Sub, so these loads never reach the
                    ' horizontal methods below.
                    If AddFieldSurchargesAsVerticalToWallB AndAlso (MyS.IsFieldSurcharge And MyS.IsSurface) Then
                        If OptRecordXML = True Then
                            MyXML.Add_SimpleText("Surcharge defined as field surcharge and applied to vertical soil stresses:")
                        End If
                        F = 1.0
                        ' Example: q = 20, LF = 1.35 and F_DriveEarth = 1.35 give an applied 20 ×
                        ' 1.35 / 1.35 = 20. The recorded note says the safety factor belongs on
                        ' driving earth pressures instead. When LF is 0, F stays 1.
                        If LoadFactor <> 0.0 AndAlso TempUserCode.Cases(0).F_DriveEarth <> 1.0 Then
                            'LOAD FACTOR FOR DRIVING EARTH PRESSURES
                            'for WMATA 2018 the actual safety factor needs to be removed from the load factor?
                            F = TempUserCode.Cases(0).F_DriveEarth
                            If OptRecordXML = True Then
                                MyXML.Add_SimpleText("Standardize load factor as safety factor is to be included on driving earth pressures:")
                                MyXML.Add_TwoParameterFractionExtended("LF", "stand", "LF", "load." & iSur.ToString, "", "LF", "drive.Earth", "", Math.Round(LoadFactor / F, 3), " (standardized load factor)", Math.Round(LoadFactor, 3), 1, 1, Math.Round(F, 3))
                            End If
                        End If

                        ' A left-side load uses the intensity of point 1, which the XML labels as
                        ' the right point, so it is the end toward the wall.
                        If SGN = -1 Then 'surcharge is located on the left of the wall
                            'CALCULATE VERTICAL LOAD SOLUTION: GET SURCHARGE ON LEFT OF WALL
                            'POINT IN SOIL AT STRIP CENTERLINE ELEVATION Zs.

                            mElasticLoads_Line = MyS.GetStageZ(1, MyN) * LoadFactor / F
                            If OptRecordXML = True Then
                                If F <> 1 Then
                                    MyXML.Add_TwoParameterMultiply("q", "applied", "LF", "stand", Math.Round(MyS.GetStageZ(1, MyN), 3), "", Math.Round(mElasticLoads_Line, 3), P3.GeneralInfo.UnitS & " (applied surcharge to vertical stress)")
                                Else
                                    MyXML.Add_TwoParameterMultiply("q", "applied", "LF", "load." & iSur, Math.Round(MyS.GetStageZ(1, MyN), 3), "", Math.Round(mElasticLoads_Line, 3), P3.GeneralInfo.UnitS & " (applied surcharge to vertical stress)")
                                End If
                            End If
                            ' A positive load is added at nodes at or below Zsur, and a negative
                            ' load at nodes above it. A load of exactly zero changes nothing.
                            If mElasticLoads_Line > 0 Then
                                If OptRecordXML = True Then
                                    MyXML.Add_SimpleEqual("Apply surcharge on left side below elevation Z", "sur", Math.Round(Zsur, 3), " ")
                                End If
                                ' The loop bound includes NodeCount() itself.
                                For i As Integer = 0 To MyW.NodeCount()
                                    If MyW.RES.EL(i) <= Zsur Then
                                        ' The same increment goes into both AtRestV and AtRestT
                                        ' for the left side.
                                        MyW.AtRestV(i, MyN) += mElasticLoads_Line
                                        MyW.AtRestT(i, MyN) += mElasticLoads_Line
                                    End If
                                Next
                            Else
                                If mElasticLoads_Line < 0 Then
                                    If OptRecordXML = True Then
                                        MyXML.Add_SimpleEqual("Apply surcharge on left side above elevation Z", "sur", Math.Round(Zsur, 3), " ")
                                    End If
                                    For i As Integer = 0 To MyW.NodeCount()
                                        If MyW.RES.EL(i) > Zsur Then
                                            MyW.AtRestV(i, MyN) += mElasticLoads_Line
                                            MyW.AtRestT(i, MyN) += mElasticLoads_Line
                                        End If
                                    Next
                                End If
                            End If
                        ElseIf SGN = 1 Then 'surcharge is located on the right of the wall
                            'CALCULATE VERTICAL LOAD SOLUTION: GET SURCHARGE ON RIGHT OF WALL
                            'AT POINT IN SOIL AT STRIP CENTERLINE ELEVATION ZS.

                            mElasticLoads_Line = MyS.GetStageZ(0, MyN) * LoadFactor / F
                            If OptRecordXML = True Then
                                If F <> 1 Then
                                    MyXML.Add_TwoParameterMultiply("q", "applied", "LF", "stand", Math.Round(MyS.GetStageZ(0, MyN), 3), "", Math.Round(mElasticLoads_Line, 3), P3.GeneralInfo.UnitS & " (applied surcharge to vertical stress)")
                                Else
                                    MyXML.Add_TwoParameterMultiply("q", "applied", "LF", "load." & iSur, Math.Round(MyS.GetStageZ(0, MyN), 3), "", Math.Round(mElasticLoads_Line, 3), P3.GeneralInfo.UnitS & " (applied surcharge to vertical stress)")
                                End If
                            End If

                            ' A right-side load uses point 0's intensity and adds into ResultsRa
                            ' and AtRestU instead of the left-side arrays, with the same rule for
                            ' sign and elevation.
                            If mElasticLoads_Line > 0 Then
                                If OptRecordXML = True Then
                                    MyXML.Add_SimpleEqual("Apply surcharge on right side below elevation Z", "sur", Math.Round(Zsur, 3), " ")
                                End If
                                For i As Integer = 0 To MyW.NodeCount()
                                    If MyW.RES.EL(i) <= Zsur Then
                                        MyW.ResultsRa(i, MyN) += mElasticLoads_Line
                                        MyW.AtRestU(i, MyN) += mElasticLoads_Line
                                    End If
                                Next
                            Else
                                If mElasticLoads_Line < 0 Then
                                    If OptRecordXML = True Then
                                        MyXML.Add_SimpleEqual("Apply surcharge on right side above elevation Z", "sur", Math.Round(Zsur, 3), " ")
                                    End If
                                    For i As Integer = 0 To MyW.NodeCount()
                                        If MyW.RES.EL(i) > Zsur Then
                                            MyW.ResultsRa(i, MyN) += mElasticLoads_Line
                                            MyW.AtRestU(i, MyN) += mElasticLoads_Line
                                        End If
                                    Next
                                End If
                            End If
                        End If
                        ' Leaving here skips the horizontal methods and also the closing scratch
                        ' log.
                        Exit Sub
                    End If

                    'GET HORIZONTAL STRESS(ES) FROM LINE LOAD RESULT(S) AND ADD(S) TO WALL
                    '  LOOP OVER ENTIRE TIP BELOW ELEVATION Z AND INCREMENT STRESS ON
                    '  LOADED SIDE OF WALL BY ELASTIC LOADS.
                    '*****************************************************************************************
                    '   This is changed to general distribution angle as it is an easy check
                    '*****************************************************************************************
                    If OptUseDistributionApproach > 0 And OptUseDistributionApproach <= 5 Then

                        ' Modes 1 and 4 use two-way distribution, and 2, 3 and 5 use one-way. Mode
                        ' 4 also uses vertical Ka as a reduction, and mode 3 accumulates stresses
                        ' instead of taking the maximum.
                        Dim UseHorizontalDistrB As Boolean = True
                        Dim UseVerticalKa_AsReduction As Boolean = False

                        If OptUseDistributionApproach = 2 Or OptUseDistributionApproach = 3 Then UseHorizontalDistrB = False

                        If OptUseDistributionApproach = 4 Then
                            UseVerticalKa_AsReduction = True
                            UseHorizontalDistrB = True
                        End If

                        If OptRecordXML Then
                            If UseHorizontalDistrB Then
                                MyXML.Add_SimpleText("Surcharge is applied with two way distribution angle approach as Ka x qV at each wall node.")
                            Else
                                MyXML.Add_SimpleText("Surcharge is applied with one direction distribution angle approach as Ka x qV at each wall node.")
                            End If
                        End If

                        ' Only mode 3 sets this flag. The other modes 1 to 5 pass False.
                        Dim Overwrite_As_Accumulate_RatherThanMax_Stress As Boolean = False

                        If OptUseDistributionApproach = 3 Then
                            Overwrite_As_Accumulate_RatherThanMax_Stress = True
                        End If

                        If OptUseDistributionApproach = 5 Then UseHorizontalDistrB = False

                        ' The first stage's STRIP_BETA and the first soil-code column are passed
                        ' whatever MyN is, while the stage index itself is passed separately.
                        StripSurcharges_ApplyFromVerticalStressAndKa(
                            MyS, MyW, MyST, DS, MyN, DS.Stages(0).STRIP_BETA, LoadFactor, UseHorizontalDistrB, Overwrite_As_Accumulate_RatherThanMax_Stress, SoilCodeDefaults.Columns(0), UseVerticalKa_AsReduction, MySoils, MyB, OptUseDistributionApproach, P3)

                    ElseIf OptUseDistributionApproach = 6 Then

                        If OptRecordXML = True Then
                            MyXML.Add_SimpleText("Surcharge is applied with WMATA methods.")
                        End If
                        ' The WMATA method gets the unstandardized LoadFactor along with the code
                        ' case, side and standard-factor settings, and does its own application to
                        ' MyW.
                        WMATA_METHODS.CalculateStripSurcharge(MyS, MyN, DR_Side, MyST, MyW, DS, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, LoadFactor, P3)

                    ElseIf OptUseDistributionApproach = 7 Then

                        'second version of distribution interacting with Ka on Ba (added Feb 2022) according to NYC DEP letter
                        If OptRecordXML Then
                            MyXML.Add_SimpleText("Surcharge with one way distribution angle approach as Ka x qV at each wall node according to NYC DEP chart")
                        End If

                        ' Mode 7 always runs one-way distribution with the Ka handling reduction
                        ' off, and passes the mode number so the callee can tell it apart from
                        ' modes 1 to 5.
                        StripSurcharges_ApplyFromVerticalStressAndKa(
                            MyS, MyW, MyST, DS, MyN, DS.Stages(0).STRIP_BETA, LoadFactor, False, -1, SoilCodeDefaults.Columns(0), False, MySoils, MyB, OptUseDistributionApproach, P3)

                    Else
                        '1 strip surcharge for every node - calculates horizontal soil stresses due to strip surcharge
                        'CALCULATE nPOINT IN WALL AFTER EXCAVATION ELEVATION Z

                        IsSurface = MyS.IsSurface

                        ' This branch covers mode 0, negative modes and modes above 7. The user's
                        ' elastic factor is replaced by 1 only when the load is on the surface and
                        ' rigidity equations are on.
                        If MyS.IsSurface And UseRigidity Then
                            mElasticFactorApplied = 1.0
                            If OptRecordXML Then
                                MyXML.Add_SimpleText("Surcharge is located on ground surface and equations with wall rigidity are assumed.")
                                MyXML.Add_SimpleEqual("Factor for elastic loads m", "LF.elastic", mElasticFactor, " set to 1")
                            End If
                        End If

                        ' The recorded combined factor is LF × m. For example, 1.5 × 0.5 = 0.75
                        ' multiplies every line-load result below.
                        If OptRecordXML Then
                            If mElasticFactorApplied <> 1.0 Then
                                MyXML.Add_SimpleEqual("Factor for elastic loads m", "LF.elastic", mElasticFactor, " (by user to account for wall rigidity)")
                            End If
                            'October 2017
                            MyXML.Add_TwoParameterMultiply("m", "loads", "LF", "", "m", "LF.elastic", Math.Round(LoadFactor * mElasticFactorApplied, 3), " (combined load factor for surcharge)")
                        End If

                        Dim L_BPoint As Double     'temp variables for load calculation
                        Dim R_BPoint As Double    '  just used to store values from subroutine
                        ' maxLoad and maxloaedEL are used for reporting only. They keep the
                        ' largest absolute force and the elevation of the node where it is first
                        ' reached.
                        Dim maxLoad As Double = 0
                        Dim maxloaedEL As Double = MyW.RES.EL(0)

                        'BELOW EXCAVATION (Note.. rewrite for multiple lines)
                        'look at the negative and d wall separately
                        For I As Integer = 0 To MyW.NodeCount() 'find the element that the centerline of the surcharge is on to get d

                            ' Y is set for every node, even ones outside the loaded range, so
                            ' after the loop it holds the last node's elevation.
                            DesignPoint.Y = MyW.RES.EL(I)
                            ' A node is loaded only if it is at or below both the surface at the
                            ' wall face and the higher surcharge end.
                            If MyW.RES.EL(I) <= Zsur And MyW.RES.EL(I) <= mElevation Then

                                'now get the Influences coefficients
                                DEFLECTIONFACTOR = MyW.PressureAu(I) 'set Poisson Ratio for wall here

                                'MAKE SURE WE ARE NOT DOUBLE COUNTING
                                'DISTRIBUTION FACTOR ADDED IN STRIP LOAD BY CONTROLLING FROM
                                'PARENT SUBROUTINE
                                L_BPoint = SH_StripLoad(MyS, MyN, DesignPoint, DEFLECTIONFACTOR, IsSurface, MyST, MyW, DS, UseRigidity, MyS.CutOffAboveElevation, P3, 0)
                                ' Example: L_BPoint = 4, P = 1, LF = 1.5 and m = 0.5 give PForce1
                                ' = 3. PForce1 uses the PressureAu factor and goes to SurchargeK,
                                ' while PForce2 uses PressureAv and goes to SurchargeL.
                                PForce1 = P * L_BPoint * LoadFactor * mElasticFactorApplied 'surcharge delivered on both faces

                                '***LOCATION OF L2********************************************
                                DEFLECTIONFACTOR = MyW.PressureAv(I) 'point to J elements
                                R_BPoint = SH_StripLoad(MyS, MyN, DesignPoint, DEFLECTIONFACTOR, IsSurface, MyST, MyW, DS, UseRigidity, MyS.CutOffAboveElevation, P3, 0)
                                PForce2 = P * R_BPoint * LoadFactor * mElasticFactorApplied 'surcharge delivered on both faces

                                'CALCULATE HORIZONTAL STRESS AT INTEGRATION POINT<I>
                                'AND STORE THE RESULTS USING THE INDEX POINTER<I>.
                                '***ADD THE STRESS ON BOTH FACES AT POINT<I>.*****************
                                If Max(Abs(PForce2), Abs(PForce1)) > maxLoad Then
                                    ' The comparison is strict, so a later node with an equal
                                    ' magnitude does not move the reported elevation.
                                    maxLoad = Max(Abs(PForce2), Abs(PForce1))
                                    maxloaedEL = MyW.RES.EL(I)
                                End If

                                ' Forces are added to existing values, so several surcharges in
                                ' the same stage add up at each node.
                                MyW.SurchargeK(I, MyN) = MyW.SurchargeK(I, MyN) + PForce1
                                MyW.SurchargeL(I, MyN) = MyW.SurchargeL(I, MyN) + PForce2
                            End If
                        Next

                        ' The summary is written only if some node received a nonzero force.
                        If OptRecordXML AndAlso maxLoad > 0 Then
                            MyXML.Add_SimpleText("Surcharge " & iSur & ":" & MyS.Name & " is divided into smaller segments where line load solutions is applied:")
                            MyXML.Add_SimpleEqual("q", "h" & iSur & ".max.EL(" & Math.Round(maxloaedEL, 3) & ")", Math.Round(maxLoad, 3), P3.GeneralInfo.UnitS & " (maximum factored horizontal surcharge on wall)")
                        End If
                    End If
                End If
            End If


            ' This line is reached when the surcharge is inactive, is on the wall, or has taken a
            ' horizontal route. It is not reached after any of the early exits.
            If (MyScratch IsNot Nothing) Then MyScratch.WriteMSG(LineLoadIndent & "Load Position: X" & iSur & "= " & DesignPoint.X & " , " & "Z" & iSur & "= " & DesignPoint.Y & " Load Magnitude: Qv" & iSur & " = " & mElasticLoads_Line & vbCrLf)
        End Sub

    End Class
End Module
