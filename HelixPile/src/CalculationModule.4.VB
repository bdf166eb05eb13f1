Imports GeometryLibNet

Partial Module CalculationModule
    Private Const BSM As Double = 0.0 ' zero: the start of live loads and lengths of a new support, and the sign test of its angle
    Private Const UNIT_SYSTEM_SI As Integer = 2 ' ProjectInfo2.UnitSystem of the mm/kN units (ProjectInfoHelper.ResetProjectInfo, Case 2)
    Partial Public Class CommandHandler
        ' Driving side codes as SoilSpringSetup.DrivingSideBasic returns them: -1 when the left
        ' surface is higher, 1 when the right one is.
        Private Const DRIVeLeftSide As Integer = -1
        Private Const DRIVeRightSide As Integer = 1
        ' Support.Type codes as the support form lists them (2 raker, 3 slab, 4 fixed, 5 spring);
        ' a tiedown link (SupportElement.Type 0) starts at a support (connection 33), as
        ' DesignSection.HasTiedowns reads them.
        Private Const elmRaker As Integer = 2
        Private Const ELmPileL2 As Integer = 2
        Private Const elmBottomLink As Integer = 3
        Private Const ELmFiXITY As Integer = 4
        Private Const ELmFiXITY2 As Integer = 5
        Private Const LINKSUPPORT2 As Integer = 0
        Private Const TIDEStart As Integer = 33
        ' item codes of a tunnel instance's tie-rock and pile-strut links, numbered after the support codes
        Private Const ELMTieRock As Integer = 6
        Private Const ELmpilestrut As Integer = 7
        Sub AddNewRaker(ByRef pr As CountryLookup.ProjectModel, ByRef su_syz_s As List(Of SoilReinforcement.Support), ByVal l As Double, _
                        ByVal h As Double, ByVal l0 As Double, ByVal h0 As Double, ByVal s As Double, _
                        ByVal su As StrutFunctions.StrutSection, ByVal stageIndex As Integer, _
                        ByVal side As Integer, ByRef nSup As Integer, ByRef filenew As SummaryTableBuilder.DesignSection, _
                        Optional ByVal nPile As Integer = -1)
            'X, Z      INFO ABOUT SUPPORT
            'X0, Z0    INFO ABOUT RAKER BOTTOM END -also pile head coordinates
            Dim j As Integer, n As Integer, alfa As Double, L_f As Double
            'k = number of stages of design section
            Dim k = pr.DesignSections(stageIndex).GetNumberOfStages
            filenew.CalculationOptions.SetNextTagSupport()
            su_syz_s.Add(New SoilReinforcement.Support)
            n = su_syz_s.Count - 1   'support index
            su_syz_s(n).Tag = filenew.CalculationOptions.ReturnCurrentSupportTag()
            filenew.CalculationOptions.AdjustSupportTagAndCounterIfNotUnique(filenew, su_syz_s(n).Tag)
            SoilReinforcement.Redim_Support_Nstages(su_syz_s(n), k, side)
            su_syz_s(n).WallIndexEnd = -1
            'initialize every stage of support
            For j = 1 To k
                su_syz_s(n).LiveLoads(j) = BSM
                su_syz_s(n).ThermalE(j) = 0
                su_syz_s(n).Temperature(j) = 0
                su_syz_s(n).PaccidentH(j) = 0
                su_syz_s(n).PaccidentY(j) = 0
            Next j
            su_syz_s(n).BetaTemp = 2
            su_syz_s(n).Elevation = h
            su_syz_s(n).BaseOffset = l
            su_syz_s(n).Type = elmRaker
            su_syz_s(n).Index = 1
            'angle of support
            alfa = Math.Atan((h - h0) / (l - l0)) * 180 / Math.PI
            If l0 > l Then
                alfa = alfa + 180
            End If
            su_syz_s(n).Angle = Math.Round(alfa, 3)
            su_syz_s(n).Rfix = 90
            If su_syz_s(n).Angle < -45 Then su_syz_s(n).Angle = -45
            If su_syz_s(n).Angle > 180 Then su_syz_s(n).Angle = 180

            If su_syz_s(n).Angle > 90 And su_syz_s(n).Angle <= 180 = True Then
                su_syz_s(n).Angle = 90  'set a value
            End If
            If su_syz_s(n).Angle > 180 And su_syz_s(n).Angle <= 270 = True Then
                su_syz_s(n).Angle = 270  'set a value
            End If
            If pr.DesignSections(stageIndex).Geometry.UnitSystem = UNIT_SYSTEM_SI Then
                su_syz_s(n).Spacing = 25
            Else
                su_syz_s(n).Spacing = 1
            End If
            'pile free length
            L_f = Math.Pow((l - l0) ^ 2 + (h - h0) ^ 2, 0.5)
            su_syz_s(n).Lfree = Math.Round(L_f, 3)
            su_syz_s(n).Lfix = 0
            su_syz_s(n).Kx = 0
            su_syz_s(n).IsPermanent = True
            su_syz_s(n).WaleBeamIndex = -1
            su_syz_s(n).WaleBeamIndexEnd = -1
            'activate support
            SummaryTableBuilder.ActivateSupportForStages(su_syz_s(n), False, True, stageIndex, k, k)
            'find X end position
            If Math.Cos(su_syz_s(n).Angle * Math.PI / 180) > BSM Then
                su_syz_s(n).BaseOffset = pr.DesignSections(stageIndex).MyWall(side).X
            ElseIf side = 0 Then
                su_syz_s(n).BaseOffset = pr.DesignSections(stageIndex).Stages(stageIndex).RightSurface(1).X
            ElseIf side = 1 Then
                su_syz_s(n).BaseOffset = pr.DesignSections(stageIndex).StagesR(stageIndex).RightSurface(1).X
            End If
            SummaryTableBuilder.SetSupportEndFix(su_syz_s(n), True, True, 1, k, k)
            UpdateBitmapsNow(pr.DesignSections, True, stageIndex)
            su_syz_s(n).WallIndexEnd = -1
            If nPile >= 1 Then
                su_syz_s(n).IsConnectedToHeelBlock = False
                su_syz_s(n).HeelBlockConnectionIndex = nPile
            Else
                su_syz_s(n).IsConnectedToHeelBlock = True
                su_syz_s(n).HeelBlockConnectionIndex = -1
            End If
        End Sub

        Sub AddNewRakerPileWithForm(ByRef pr As CountryLookup.ProjectModel, ByRef su_syz_s As List(Of SoilReinforcement.Support), ByVal l As Double, _
                        ByVal h As Double, ByVal l0 As Double, ByVal h0 As Double, ByVal s As Double, _
                        ByVal su As StrutFunctions.StrutSection, ByVal stageIndex As Integer, _
                        ByVal side As Integer, ByRef nSup As Integer, ByRef filenew As SummaryTableBuilder.DesignSection, _
                        Optional ByVal nPile As Integer = -1, Optional ByVal askForm As Boolean = False)
            Call AddNewRakerPile(pr, su_syz_s, l, h, l0, h0, s, su, stageIndex, side, nSup, filenew, nPile)
            If askForm = True Then
                Dim frm As New HelixPile.FRM_ModSupport(filenew.Supports2.Count - 1, nSup, stageIndex, False)
                SummaryTableBuilder.ExamineAllLinks(side, pr.DesignSections)
            End If
        End Sub


        Sub AddNewRakerPile(ByRef pr As CountryLookup.ProjectModel, ByRef su_syz_s As List(Of SoilReinforcement.Support), ByVal l As Double, _
                               ByVal h As Double, ByVal l0 As Double, ByVal h0 As Double, ByVal s As Double, _
                               ByVal su As StrutFunctions.StrutSection, ByVal stageIndex As Integer, _
                               ByVal side As Integer, ByRef nSup As Integer, ByRef filenew As SummaryTableBuilder.DesignSection, _
                               Optional ByVal nPile As Integer = -1)
            'add to support similar to raker
            'X, Z      INFO ABOUT SUPPORT
            'X0, Z0    INFO ABOUT STRUT LENGTH
            Dim j As Integer, n As Integer, alfa As Double, L_f As Double
            'k = number of stages of design section
            Dim k = pr.DesignSections(stageIndex).GetNumberOfStages
            filenew.CalculationOptions.SetNextTagSupport()
            su_syz_s.Add(New SoilReinforcement.Support)
            n = su_syz_s.Count - 1   'support index
            su_syz_s(n).Tag = filenew.CalculationOptions.ReturnCurrentSupportTag()
            filenew.CalculationOptions.AdjustSupportTagAndCounterIfNotUnique(filenew, su_syz_s(n).Tag)
            SoilReinforcement.Redim_Support_Nstages(su_syz_s(n), k, side)
            su_syz_s(n).WallIndexEnd = -1
            'initialize
            For j = 1 To k
                su_syz_s(n).LiveLoads(j) = BSM
                su_syz_s(n).ThermalE(j) = 0
                su_syz_s(n).Temperature(j) = 0
                su_syz_s(n).PaccidentH(j) = 0
                su_syz_s(n).PaccidentY(j) = 0
            Next j
            su_syz_s(n).BetaTemp = 2
            su_syz_s(n).Elevation = h
            su_syz_s(n).BaseOffset = l
            su_syz_s(n).Type = ELmPileL2
            su_syz_s(n).Index = 1
            'angle of support
            alfa = Math.Atan((h - h0) / (l - l0)) * 180 / Math.PI
            If l0 > l Then
                alfa = alfa + 180
            End If
            su_syz_s(n).Angle = Math.Round(alfa, 3)
            su_syz_s(n).Rfix = 90
            If su_syz_s(n).Angle < -45.0 Then su_syz_s(n).Angle = -45.0
            If su_syz_s(n).Angle > 180 Then su_syz_s(n).Angle = 180

            If su_syz_s(n).Angle > 90 And su_syz_s(n).Angle <= 180 = True Then
                su_syz_s(n).Angle = 90
            End If
            If su_syz_s(n).Angle > 180 And su_syz_s(n).Angle <= 270 = True Then
                su_syz_s(n).Angle = 270
            End If
            If pr.DesignSections(stageIndex).Geometry.UnitSystem = UNIT_SYSTEM_SI Then
                su_syz_s(n).Spacing = 25
                su_syz_s(n).Lfree = 5  'to add to properties
            Else
                su_syz_s(n).Spacing = 1
                su_syz_s(n).Lfree = 2  'to add to properties
            End If
            'pile embedment
            L_f = Math.Pow((l - l0) ^ 2 + (h - h0) ^ 2, 0.5)
            su_syz_s(n).Lfix = Math.Round(L_f, 3) - su_syz_s(n).Lfree
            su_syz_s(n).Kx = 0
            su_syz_s(n).IsPermanent = True
            su_syz_s(n).WaleBeamIndex = -1 'no whaleBeam
            su_syz_s(n).WaleBeamIndexEnd = -1
            'activate support
            SummaryTableBuilder.ActivateSupportForStages(su_syz_s(n), False, True, stageIndex, k, k)
            'add pile section
            su_syz_s(n).Footing = New FootingModule.FootingPile
            su_syz_s(n).Footing.Element.MyPile.Name = GetCaption("PILES No") & CStr((n + 1))
            su_syz_s(n).Footing.Element.MyPile.Type = 0
            su_syz_s(n).Footing.Element.MyPile.GeneralType = 1
            su_syz_s(n).Footing.Element.MyPile.Angle = su_syz_s(n).Angle
            su_syz_s(n).Footing.Element.MyPile.X = su_syz_s(n).BaseOffset
            su_syz_s(n).Footing.Element.MyPile.Z = su_syz_s(n).Elevation
            su_syz_s(n).Footing.Element.MyPile.Angle = su_syz_s(n).Angle
            su_syz_s(n).Type = elmPileL2
            su_syz_s(n).Footing.Element.MyPile.PileInstallMethod = 0
            'in order to transfer values to others parameters
            Dim Ltotal As Double
            Ltotal = su_syz_s(n).Lfree + su_syz_s(n).Lfix
            Dim Length As New HelixPile.Lsection(Ltotal, 1)
            su_syz_s(n).Footing.Element.MyPile.Lfree = su_syz_s(n).Lfree
            su_syz_s(n).Footing.Element.MyPile.Lfix = su_syz_s(n).Lfix
            su_syz_s(n).Footing.Element.MyPile.Li.Add(Length)
            su_syz_s(n).Footing.ResetDetailedSection(pr)
            'to change section
            su_syz_s(n).Type = elmPileL2
            'find X end position
            If Math.Cos(su_syz_s(n).Angle * Math.PI / 180) > BSM Then
                su_syz_s(n).BaseOffset = pr.DesignSections(stageIndex).MyWall(side).X
            ElseIf side = 0 Then
                su_syz_s(n).BaseOffset = pr.DesignSections(stageIndex).Stages(stageIndex).RightSurface(1).X
            ElseIf side = 1 Then
                su_syz_s(n).BaseOffset = pr.DesignSections(stageIndex).StagesR(stageIndex).RightSurface(1).X
            End If
            SummaryTableBuilder.SetSupportEndFix(su_syz_s(n), True, True, 1, k, k)
            UpdateBitmapsNow(pr.DesignSections, True, stageIndex)
            su_syz_s(n).WallIndexEnd = -1
            su_syz_s(n).IsConnectedToHeelBlock = True
            su_syz_s(n).HeelBlockConnectionIndex = -1

        End Sub


        Sub AddFloorSlab(ByRef fo As CountryLookup.ProjectModel, ByRef pr As SummaryTableBuilder.DesignSection, ByRef supp As Integer, _
                       ByRef stageIndex As Integer, ByRef side As Integer, ByRef he As Double, _
                      Optional askForm As Boolean = False,
                      Optional isLeft As Boolean = False)

            Dim Ri As Double, s As Double, Ry As Double
            Dim Rx As Double
            Dim nlsT As Integer, nlsTs As Integer

            Rx = SetSupportElevation(he, pr, stageIndex, side, isLeft)
            nlsT = Math.Max(stageIndex, 1)
            nlsTs = -1
            Ri = SoilSpringSetup.DrivingSideBasic(pr, side, stageIndex)
            s = 25
            If pr.ProjectInfo.UnitSystem > 0 Then
                s = 5 'ft
            End If
            Dim dist As Double
            dist = Math.Round(s * 2 / 25, 1)
            Select Case nlsT
                Case 0
                    Select Case Ri
                        Case DRIVeLeftSide
                            Rx = pr.Walls(1).Stages(1).RightSurface(1).X
                        Case DRIVeRightSide
                            Rx = pr.Walls(1).MyWall.X
                    End Select
                Case 1
                    Select Case Ri
                        Case DRIVeLeftSide
                            Rx = pr.Walls(0).Stages(1).RightSurface(1).X
                        Case DRIVeRightSide
                            Rx = pr.Walls(0).MyWall.X
                    End Select
            End Select
            If pr.UseRightWall Then
                nlsT = 1
                nlsTs = 0
                dist = pr.Walls(0).MyWall.X - Rx
            End If
            Ry = he
            AddNewFloorSlab(pr.Supports2, Rx, Ry, Rx, Ry, dist, fo.Slabs(1), supp, stageIndex, nlsT, nlsTs, pr, fo)
            If askForm = True Then
                Dim frm As New HelixPile.FRM_ModSupport(pr.Supports2.Count - 1, stageIndex, supp, False)
            End If
        End Sub

        Sub AddNewFloorSlab(ByRef su_syz_s As List(Of SoilReinforcement.Support), ByVal l As Double, _
                         ByVal h As Double, ByVal l0 As Double, ByVal h0 As Double, ByVal s As Double, ByVal su As SectionModule.ConcreteSection, _
                         ByVal stageIndex As Integer, ByRef nSup As Integer, _
                         ByRef side As Integer, ByRef ssu2 As Integer, ByRef filenew As SummaryTableBuilder.DesignSection, _
                         ByRef RefFoundations As CountryLookup.ProjectModel)
            'add to support similar to raker
            'X, Z      INFO ABOUT SUPPORT
            'X0, Z0    INFO ABOUT STRUT LENGTH
            Dim j As Integer, n As Integer, alfa As Double, Lfree As Double
            'k = number of stages of design section
            Dim k = RefFoundations.DesignSections(stageIndex).GetNumberOfStages
            filenew.CalculationOptions.SetNextTagSupport()
            su_syz_s.Add(New SoilReinforcement.Support)
            n = su_syz_s.Count - 1   'support index
            su_syz_s(n).Tag = filenew.CalculationOptions.ReturnCurrentSupportTag()
            filenew.CalculationOptions.AdjustSupportTagAndCounterIfNotUnique(filenew, su_syz_s(n).Tag)
            SoilReinforcement.Redim_Support_Nstages(su_syz_s(n), k, 1)
            For j = 1 To k
                su_syz_s(n).LiveLoads(j) = BSM
                su_syz_s(n).ThermalE(j) = 0
                su_syz_s(n).PaccidentH(j) = 0
                su_syz_s(n).PaccidentY(j) = 0

            Next j
            su_syz_s(n).BetaTemp = 2
            su_syz_s(n).Elevation = h
            su_syz_s(n).BaseOffset = l
            su_syz_s(n).Rfix = 90
            su_syz_s(n).Type = elmBottomLink
            su_syz_s(n).Index = 1
            If l < l0 Then
                alfa = 90
            Else
                alfa = 0
            End If
            su_syz_s(n).Angle = alfa
            If RefFoundations.DesignSections(stageIndex).Geometry.UnitSystem = UNIT_SYSTEM_SI Then
                su_syz_s(n).Spacing = Math.Round(RefFoundations.Slabs(1).FlangeWidth / 25, 2)

            Else
                su_syz_s(n).Spacing = Math.Round(RefFoundations.Slabs(1).FlangeWidth / RefFoundations.GeneralInfo.z, 2)

            End If
            Lfree = Math.Abs(l - l0)
            su_syz_s(n).Lfree = Math.Round(Lfree, 3)
            su_syz_s(n).Lfix = 0
            su_syz_s(n).Kx = 0
            su_syz_s(n).IsPermanent = False
            su_syz_s(n).MomentEffective = 0
            su_syz_s(n).WaleBeamIndex = -1 'no whaleBeam
            su_syz_s(n).WaleBeamIndexEnd = -1

            'activate support
            SummaryTableBuilder.ActivateSupportForStages(su_syz_s(n), False, True, nSup, k, k)
            'end supports adjustments
            SummaryTableBuilder.SetSupportEndFix(su_syz_s(n), True, True, 1, k, k)
            UpdateBitmapsNow(RefFoundations.DesignSections, True, stageIndex)

        End Sub

        Sub AddFixity(ByRef fo As CountryLookup.ProjectModel, ByRef pr As SummaryTableBuilder.DesignSection, ByRef supp As Integer, _
                      ByRef stageIndex As Integer, ByRef side As Integer, ByRef he As Double,
                      Optional askForm As Boolean = False, _
                      Optional isLeft As Boolean = False)
            Dim Ri As Double, dist As Double, Rx As Double, Ry As Double
            Dim nlsT As Integer
            Rx = SetSupportElevation(he, pr, stageIndex, side, isLeft)
            Ri = SoilSpringSetup.DrivingSideBasic(pr, side, stageIndex)
            Ry = he
            Select Case Ri
                Case DRIVeLeftSide
                    dist = (pr.Walls(1).MyWall.X + pr.Walls(1).Stages(1).RightSurface(1).X) * 0.5
                Case DRIVeRightSide
                    dist = (pr.Walls(0).MyWall.X + pr.Walls(0).Stages(1).RightSurface(1).X) * 0.5
            End Select
            nlsT = side
            AddNewFixity(fo, pr.Supports2, dist, Ry, supp, stageIndex, nlsT, pr)
            'supports last items
            If askForm = True Then
                Dim frm As New HelixPile.FRM_ModSupport(pr.Supports2.Count - 1, stageIndex, supp, False)
            End If
        End Sub

        Sub AddNewFixity(ByRef pr As CountryLookup.ProjectModel, ByRef su_syz_s As List(Of SoilReinforcement.Support), ByVal l As Double, _
                       ByVal h As Double, ByVal side As Integer,
                       ByVal stageIndex As Integer, ByRef Wall As Integer, _
                       ByRef fo As SummaryTableBuilder.DesignSection)
            'add to support similar to bottom link
            'X, Z      INFO ABOUT SUPPORT
            Dim j As Integer, n As Integer, alfa As Double
            Dim k = pr.DesignSections(side).GetNumberOfStages
            Dim NSupStage As Integer = stageIndex
            fo.CalculationOptions.SetNextTagSupport()
            su_syz_s.Add(New SoilReinforcement.Support)
            n = su_syz_s.Count - 1   'support index
            su_syz_s(n).Tag = fo.CalculationOptions.ReturnCurrentSupportTag()
            fo.CalculationOptions.AdjustSupportTagAndCounterIfNotUnique(fo, su_syz_s(n).Tag)
            SoilReinforcement.Redim_Support_Nstages(su_syz_s(n), k, 1)
            For j = 1 To k
                su_syz_s(n).LiveLoads(j) = BSM
                su_syz_s(n).ThermalE(j) = 0
            Next j
            su_syz_s(n).BetaTemp = 2
            su_syz_s(n).Elevation = h
            su_syz_s(n).BaseOffset = l
            su_syz_s(n).Rfix = 90
            su_syz_s(n).Type = ELmFiXITY
            su_syz_s(n).Index = 1
            alfa = 0
            su_syz_s(n).Angle = alfa
            su_syz_s(n).Spacing = 25 / 25
            su_syz_s(n).Kx = 0
            su_syz_s(n).Lfree = BSM  'free length
            su_syz_s(n).Lfix = BSM   'fix pile length
            su_syz_s(n).IsPermanent = True
            su_syz_s(n).WaleBeamIndex = -1
            su_syz_s(n).WaleBeamIndexEnd = -1
            su_syz_s(n).WallIndex = Wall
            su_syz_s(n).WallIndexEnd = -1
            'activate support
            SummaryTableBuilder.ActivateSupportForStages(su_syz_s(n), False, True, NSupStage, k, k)
            'end supports adjustments
            SummaryTableBuilder.SetSupportEndFix(su_syz_s(n), True, True, 1, k, k)
            UpdateBitmapsNow(pr.DesignSections, True, side)
            su_syz_s(n).WallIndexEnd = -1
        End Sub

        Sub AddNewMSEreinforcementOnWallWithForm(ByRef fo As CountryLookup.ProjectModel, ByRef su_syz_s As List(Of SoilReinforcement.Support), ByVal l As Double, _
                       ByVal h As Double, ByVal l0 As Double, ByVal h0 As Double, ByVal s As Double, _
                       ByVal su As Calculations.Tieback, ByVal stageIndex As Integer, _
                       ByRef nWall As Integer, ByRef nWallEnd As Integer, ByRef supp As Integer, ByRef filenew As SummaryTableBuilder.DesignSection, _
                       ByRef nSup As Integer, Optional ByVal askForm As Boolean = False)
            Dim Listas = New List(Of String)
            Listas.Add(GetCaption("FOIL STORAGE METALLIC"))

            Listas.Add(GetCaption("NSMRC Inex"))
            Listas.Add(GetCaption("EPC"))
            Dim nDec As Integer = 0
            Dim FS = New HelixPile.FRM_SelectFromList(Listas, nDec, "")
            If FS.val >= 1 Then
                nDec = FS.val + 19
            Else
                nDec = 20
            End If
            Call AddNewMSEreinforcement(su_syz_s, l, h, l0, h0, s, stageIndex, nWall, nWallEnd, supp, filenew, fo, nDec)
            If askForm = True Then
                Dim frm As New HelixPile.FRM_ModSupport(filenew.Supports2.Count - 1, supp, nSup, False)
            End If
        End Sub

        Sub AddNewMSEreinforcement(ByRef su_syz_s As List(Of SoilReinforcement.Support), ByVal l As Double, _
                       ByVal h As Double, ByVal l0 As Double, ByVal h0 As Double, ByVal s As Double, _
                       ByVal stageIndex As Integer, _
                       ByRef nWall As Integer, ByRef nWallEnd As Integer, ByRef supp As Integer, ByRef filenew As SummaryTableBuilder.DesignSection, ByRef RefFoundations As CountryLookup.ProjectModel, ByRef nDec As Integer)
            'add to support similar to ties
            'X, Z      INFO ABOUT SUPPORT
            'X0, Z0    INFO ABOUT STRIP LENGTH
            Dim j As Integer, n As Integer, alfa As Double, L_f As Double
            'k = number of stages of design section
            Dim k = filenew.GetNumberOfStages
            filenew.CalculationOptions.SetNextTagSupport()
            su_syz_s.Add(New SoilReinforcement.Support)
            n = su_syz_s.Count - 1   'support index
            su_syz_s(n).Tag = filenew.CalculationOptions.ReturnCurrentSupportTag()
            filenew.CalculationOptions.AdjustSupportTagAndCounterIfNotUnique(filenew, su_syz_s(n).Tag)
            SoilReinforcement.Redim_Support_Nstages(su_syz_s(n), k, nWall)
            For j = 1 To k
                su_syz_s(n).LiveLoads(j) = BSM
            Next j
            su_syz_s(n).Elevation = h
            su_syz_s(n).BaseOffset = l
            su_syz_s(n).Type = nDec
            su_syz_s(n).Index = 1
            'angle of support
            alfa = Math.Atan((h - h0) / (l - l0)) * 180 / Math.PI
            If l0 > l Then
                alfa = alfa + 180
            End If
            If h = h0 Then
                If l < l0 Then
                    alfa = 90
                Else
                    alfa = 0
                End If
            End If
            su_syz_s(n).Angle = Math.Round(alfa, 3)
            If filenew.Geometry.UnitSystem = UNIT_SYSTEM_SI Then
                su_syz_s(n).Spacing = 1
            Else
                su_syz_s(n).Spacing = 1
            End If
            'strip length
            L_f = Math.Pow((l - l0) ^ 2 + (h - h0) ^ 2, 0.5)
            su_syz_s(n).Kx = 0
            su_syz_s(n).Rfix = 180
            su_syz_s(n).IsPermanent = True
            su_syz_s(n).WallIndex = nWall
            su_syz_s(n).WallIndexEnd = nWallEnd
            su_syz_s(n).WaleBeamIndex = -1 'no whaleBeam
            su_syz_s(n).WaleBeamIndexEnd = -1
            'define free and fixed lengths
            If su_syz_s(n).WallIndexEnd < 1 Then
                su_syz_s(n).Lfree = 0.5
                su_syz_s(n).Lfix = Math.Round(L_f, 0)
            ElseIf nWall <> nWallEnd Then
                su_syz_s(n).Lfix = Math.Abs(l0 - l)
                su_syz_s(n).Lfree = BSM
            End If
            'activate support
            SummaryTableBuilder.ActivateSupportForStages(su_syz_s(n), False, True, supp, k, k)
            'end supports adjustments
            SummaryTableBuilder.SetSupportEndFix(su_syz_s(n), True, True, 1, k, k)
            SummaryTableBuilder.Recheck_SupportCoord(su_syz_s(n), filenew.Walls(1).Stages, filenew, RefFoundations)
            StageArrayUtils.Recheck_SupportLengths(filenew.Supports2, filenew.Walls(1).Stages, filenew.ProjectInfo, filenew, RefFoundations)
            su_syz_s(n).IsConnectedToHeelBlock = True
            su_syz_s(n).HeelBlockConnectionIndex = -1
        End Sub

        Sub AddNewMSEreinforcementGroup(ByRef su_syz_s As List(Of SoilReinforcement.Support), ByRef l As Double, _
                                     ByRef l0 As Double, ByRef h As Double, ByVal h0 As Double, _
                                     ByVal s As Double, ByRef alfa As Double, _
                            ByRef walltag As Integer, ByRef walltagend As Integer, ByRef supp As Integer,
                            ByRef filenew As SummaryTableBuilder.DesignSection, ByRef RefFoundations As CountryLookup.ProjectModel, ByRef nDec As Integer)
            'S = strip spacing
            'X, Z      INFO ABOUT SUPPORT
            'X0, Z0    INFO ABOUT STRIP LENGTH
            Dim dh As Double = h0 - s * Math.Cos(alfa)
            Dim hEnd As Double
            Dim zAxis As Double = h0
            Dim xAxis As Double, step1 As Double
            Dim xStart As Double, xEnd As Double
            xStart = Math.Min(l, l0)
            xEnd = Math.Max(l, l0)
            step1 = Math.Abs(h)
            Dim da As Boolean
            da = step1 >= 0
            xAxis = xStart
            While If(da, xAxis <= xEnd, xAxis >= xEnd)
                zAxis = dh
                hEnd = xAxis - s * Math.Sin(alfa)
                dh = zAxis - s * Math.Cos(alfa)
                If xAxis <= l0 Then
                    AddNewMSEreinforcement(su_syz_s, zAxis, xAxis, dh, hEnd, s, 0, _
                          walltag, walltagend, supp, filenew, RefFoundations, nDec)
                End If
                xAxis = xAxis + step1

            End While

        End Sub


        Sub AddSupportElementTiedown(ByRef su_syz_s As List(Of SupportElements.SupportElement), ByRef du() As Double, ByRef Dh() As Double,
                                     ByRef suops As Integer, ByRef Pr As SummaryTableBuilder.DesignSection, ByRef sideL As List(Of String),
                                     ByVal IsTiedRockLink As Boolean, ByRef fo As CountryLookup.ProjectModel)
            If sideL.Count <= 1 Then Exit Sub
            Dim MylinkxCoord As SupportElements.SupportElement
            Dim myTypeb As Integer

            myTypeb = TagNumbering.TagCounters.ItemTypeFromTag(sideL(1))
            Select Case myTypeb
                Case ELmPileL2
                    Exit Sub

                Case ELmFiXITY, ELmFiXITY2
                    Exit Sub
                Case elmBottomLink
                    Dim oelasTx As SoilReinforcement.Support = CType(Pr.CalculationOptions.ReturnSupportFromTag(Pr, sideL(1)), SoilReinforcement.Support)
                    If oelasTx IsNot Nothing Then
                        If oelasTx.Type = ELmPileL2 Then
                            MylinkxCoord = New SupportElements.SupportElement
                            MylinkxCoord.ConnectionTypeStart = TIDEStart
                            MylinkxCoord.ConnectStartItemTag = sideL(1)
                            MylinkxCoord.Type = LINKSUPPORT2
                            MylinkxCoord.StartNode.X = du(1)
                            MylinkxCoord.StartNode.Z = oelasTx.Elevation
                            MylinkxCoord.LOff1 = Math.Abs(oelasTx.BaseOffset - du(1))
                            MylinkxCoord.Lfree = Math.Round(0.3 * (oelasTx.Elevation - Dh(0)), 1)
                            MylinkxCoord.Lfix = Math.Round(Math.Abs(oelasTx.Elevation - Dh(0)) - MylinkxCoord.Lfree, 1)

                            MylinkxCoord.Angle = -90
                            MylinkxCoord.SetStages(Pr.GetNumberOfStages)
                            MylinkxCoord.SetActive(suops, Pr.GetNumberOfStages, False)
                            MylinkxCoord.Spacing = 3
                            If Pr.ProjectInfo.UnitSystem > 0 Then MylinkxCoord.Spacing = 1
                            MylinkxCoord.SetSupport()
                            MylinkxCoord.Tag = Pr.CalculationOptions.ReturnSetNextSupportElementTag
                            su_syz_s.Add(MylinkxCoord)
                        End If
                    End If

                Case ELMTieRock, ELmpilestrut
                    Dim MyElasticPilX As TunnelData.TunnelModel = CType(Pr.CalculationOptions.ReturnTunnelInstanceFromTag(Pr, sideL(1)), TunnelData.TunnelModel)
                    If MyElasticPilX IsNot Nothing Then
                        AddSupportElementOnTunnelInstance(su_syz_s, du, Dh, suops, MyElasticPilX, sideL(1), Pr.GetNumberOfStages, IsTiedRockLink, fo, Pr, True)
                    End If
            End Select
        End Sub


    End Class

End Module
