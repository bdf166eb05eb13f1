Imports Elegant.Ui
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrinting.Control
Imports System.Runtime.InteropServices
Imports DevExpress.Utils
Imports System.Security.Cryptography.X509Certificates
Imports RenveVo.Excavation
Imports RenveVo.Bolts
Imports RenveVo.On_Off_Switch
Imports System.Drawing.Drawing2D
Imports RenveVo.LateralLoad
Imports System.Security.AccessControl
Imports System.Numerics
Imports System.Windows.Forms.DataVisualization
Imports RenveVo.Forms
Imports RenveVo.Command
Imports Clipper2Lib
Imports RenveVo.Piping
Imports RenveVo.Seismic
Imports RenveVo.ToPoint
Imports RenveVo.FEMod
Imports RenveVo.API.Tables

Partial Public Class FormMainNew
    Inherits UserControl

    '*************************
    'This module draws the project
    '*************************
    Public Sub DrawProject(ByRef g As Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByVal nSection As Integer)
        InfoStatusBar.Panels(0).Text = "Design Section " & CountryLookup.Project3D.DesignSections(nSection).CurrentStage

        SummaryTableBuilder.PrimaryLabel = ""

        InfoStatusBar.Panels(5).Text = "Project name: " & CountryLookup.GeneralInfo().Panel & " Description: " & CountryLookup.GeneralInfo().Finish & " Basis:" & CountryLookup.GeneralInfo().Material & ")"


        Dim MyLegendStartY As Integer = 377
        Dim MyLoadLegendY As Integer = MyLegendStartY
        Dim LegendsOnSide As Boolean = False
        Dim MyDegOfUnitySummary As String
        Dim MySoilLayerLegendY As Integer = Me.DrawOriginY - 290
        Dim MySoilLayerLegendHeight As Integer = 7
        Dim MySoilLayerLegendPosition As Point = New Point
        Dim MyGWlegendPosition As Point = New Point
        Dim MyLegendHeight As Integer = -1
        Dim MyLegendStepX As Integer = 364
        Dim DrawLegendsOnSide As Boolean = False
        Dim ResultLegendsOnSide As Boolean, DrawPrintBorder As Boolean
        Dim MyLegendStepY As Integer = 373
        Dim AnalysisTitleOnSide As Boolean = False
        Dim ResultsAreShown As Boolean = False
        Dim SoilCodeFont As Font = UnitConversions.TitleFont
        Dim GeneralLegendFont As Font = UnitConversions.LabelFont
        Dim FontTab4 As Font = UnitConversions.ValueFont
        Dim SideTableFont As Font = UnitConversions.LabelFont
        Dim UsePrintPageSetup As Boolean = False

        'First check if this section is linked to another design section, and adjust global variables accordingly
        Dim nSectionD = nSection
        nSectionD = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, nSectionD)
        If nSectionD < 0 Then nSectionD = nSection

        'Then assign values to each tabpage, depending on stage to be drawn
        Try
            For c As Integer = 0 To CountryLookup.Project3D.DesignSections(nSectionD).Stages().Count - 1
                SectionTabs.TabPages(c).Text = CountryLookup.Project3D.DesignSections(nSectionD).Stages(c).Name
            Next
        Catch ex As Exception

        End Try

        'Check which construction stage is selected
        DrawLegendsOnSide = False
        If CountryLookup.Project3D.DesignSections(nSection).CurrentStage <> SectionTabs.SelectedIndex Then
            CountryLookup.Project3D.DesignSections(nSection).CurrentStage = Math.Min(SectionTabs.SelectedIndex, CountryLookup.Project3D.DesignSections(nSection).Stages().Count - 1)
            CountryLookup.Project3D.DesignSections(nSection).CurrentStage = Math.Max(CountryLookup.Project3D.DesignSections(nSection).CurrentStage, 0)
        End If
        Dim iStage As Integer = CountryLookup.Project3D.DesignSections(nSection).CurrentStage

        'assign values to drawing scales
        CountryLookup.Project3D.DesignSections(nSection).GroundProfile.Xmax = CountryLookup.Project3D.DesignSections(nSection).Geometry.Right
        CountryLookup.Project3D.DesignSections(nSection).GroundProfile.Xmin = CountryLookup.Project3D.DesignSections(nSection).Geometry.Left
        CountryLookup.Project3D.DesignSections(nSection).GroundProfile.Ymax = CountryLookup.Project3D.DesignSections(nSection).Geometry.Top
        CountryLookup.Project3D.DesignSections(nSection).GroundProfile.Ymin = CountryLookup.Project3D.DesignSections(nSection).Geometry.Bottom
        CountryLookup.Project3D.DesignSections(nSection).GroundProfile.XLabel = "Soil Color Levels (" & CountryLookup.Project3D.DesignSections(nSection).ProjectInfo.Panel & ")"
        CountryLookup.Project3D.DesignSections(nSection).GroundProfile.YLabel = "Fs Levels (" & CountryLookup.Project3D.DesignSections(nSection).ProjectInfo.Panel & ")"


        Dim MyWidthAvailable As Integer = MyWidth, MySoilLayerLegendWidth As Integer = 899
        MyHeight = Me.Height - Me.BottomMargin - Me.DrawOriginY
        DrawLegendsOnSide = False

        If (CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).SoilCode_Use = True Or CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).UseMultipleCodes = True) AndAlso CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).UseMultipleCodes = False Then
            Select Case CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).SoilCode_Index
                Case 257, 258
                    MySoilLayerLegendWidth = 831
            End Select
        End If

        If UnitConversions.ShowHingeSymbols = False Then

            If (CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).SoilCode_Use = True Or CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).UseMultipleCodes = True) Then
                DrawLegendsOnSide = True
            End If
            If CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).IsStageSeismic Then
                If UnitConversions.MemberFlags(23) Then
                    AnalysisTitleOnSide = True
                End If
                If UnitConversions.MemberFlags(22) Then
                    AnalysisTitleOnSide = True
                End If
                If UnitConversions.MemberFlags(27) Then
                    AnalysisTitleOnSide = True
                End If
                If UnitConversions.MemberFlags(28) Then
                    AnalysisTitleOnSide = True
                End If
                If UnitConversions.MemberFlags(26) Then
                    AnalysisTitleOnSide = True
                End If
            End If
            If CountryLookup.Project3D.DesignSections(nSection).IsCalculated Then
                ResultLegendsOnSide = False
                If UnitConversions.MemberFlags(71) Then
                    ResultLegendsOnSide = True
                    AnalysisTitleOnSide = True
                End If
                If UnitConversions.ShowCentroids Or ResultLegendsOnSide Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
                    AnalysisTitleOnSide = True
                End If
            End If
            If AnalysisTitleOnSide Then DrawLegendsOnSide = True
        Else
            MyWidthAvailable = MyWidth - MySoilLayerLegendWidth - 37
            If CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).IsStageSeismic Then
                If UnitConversions.MemberFlags(23) Then
                    AnalysisTitleOnSide = True
                End If
                If UnitConversions.MemberFlags(22) Then
                    AnalysisTitleOnSide = True
                End If
                If UnitConversions.MemberFlags(27) Then
                    AnalysisTitleOnSide = True
                End If
                If UnitConversions.MemberFlags(28) Then
                    AnalysisTitleOnSide = True
                End If
                If UnitConversions.MemberFlags(26) Then
                    AnalysisTitleOnSide = True
                End If
            End If
            If CountryLookup.Project3D.DesignSections(nSection).IsCalculated Then
                ResultLegendsOnSide = False
                If UnitConversions.MemberFlags(71) Then
                    ResultLegendsOnSide = True
                    AnalysisTitleOnSide = True
                End If
                If UnitConversions.ShowCentroids Or ResultLegendsOnSide Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
                    AnalysisTitleOnSide = True
                End If
            End If
        End If

        'Make font smaller if the available height is small
        If (CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).SoilCode_Use = True Or CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).UseMultipleCodes = True) AndAlso MyHeight - Me.DrawOriginY < 809 Then
            Dim nLegendLines As Integer = 77
            If CountryLookup.Project3D.DesignSections(nSection).Stages(0).UseConventional = False Then nLegendLines -= 5
            If CountryLookup.Project3D.DesignSections(nSection).Stages(0).UseSprings = False Then nLegendLines -= 5
            If CountryLookup.Project3D.DesignSections(nSection).Stages(0).EQ_Use Then nLegendLines += 5
            nLegendLines += 1
            Dim fontSize As Double = (MyHeight - Me.DrawOriginY - SectionTabs.Height - InfoStatusBar.Height) / nLegendLines
            fontSize = Int(fontSize)
            fontSize = Math.Max(fontSize, 7)
            SideTableFont = New Font(UnitConversions.LabelFont.FontFamily, CSng(fontSize), FontStyle.Regular, GraphicsUnit.Pixel)
        End If

        If DrawLegendsOnSide Then
            MyWidthAvailable = MyWidth - MySoilLayerLegendWidth - 42
            If UnitConversions.ShowHingeSymbols Then
                MySoilLayerLegendY = MyGWlegendPosition.Y + 307
            Else
                MySoilLayerLegendY = Me.DrawOriginY
            End If
        End If
        MySoilLayerLegendPosition.X = MyWidthAvailable + 42
        MyGWlegendPosition.X = MySoilLayerLegendPosition.X
        MyGWlegendPosition.Y = Me.DrawOriginY - 42


        'check to see if the space is enough to draw both legends. Otherwise move things to the left
        If (CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).SoilCode_Use = True Or CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).UseMultipleCodes = True) AndAlso (MyHeight < (65 + MyLegendStepY + 42) And AnalysisTitleOnSide) Then
            MyWidthAvailable = MyWidthAvailable - 364 'move to the left
            DrawPrintBorder = True


            MySoilLayerLegendPosition.X = MyWidthAvailable + 364
            MyGWlegendPosition.X = MyWidthAvailable + 42
            MyGWlegendPosition.Y = Me.DrawOriginY
            MySoilLayerLegendY = Me.DrawOriginY - 42
        End If


        GraphDrawing2.SetDrawingScales(CountryLookup.Project3D.DesignSections(nSection).GroundProfile, MyWidthAvailable, MyHeight, Me.DrawOriginX, Me.DrawOriginY)
        If UnitConversions.FlagFk Then GraphDrawing2.SetDrawingScaleActual(g, CountryLookup.Project3D.DesignSections(nSection).GroundProfile, CountryLookup.Project3D.GeneralInfo, UnitConversions.DefaultSpacing)
        Me.DetectionScaleX = UnitConversions.DetermineLoadDrawingScale(iStage, CountryLookup.Project3D.DesignSections(nSection), CountryLookup.Project3D.DesignSections(nSection).GroundProfile, False, True)
        Me._plateLoadScale = UnitConversions.DeterminePlateLoadDrawingScale(iStage, CountryLookup.Project3D.DesignSections(nSection), CountryLookup.Project3D.DesignSections(nSection).GroundProfile)
        Me.DetectionScale = UnitConversions.DetermineLoadDrawingScale(iStage, CountryLookup.Project3D.DesignSections(nSection), CountryLookup.Project3D.DesignSections(nSection).GroundProfile, True, False)
        Me.DetectionScale *= 68 * 0.75

        Dim dsProj As GraphDrawing2.GraphSettings, dsData As ProjectInfoHelper.ProjectInfo2
        dsProj = CountryLookup.Project3D.DesignSections(nSection).GroundProfile
        dsData = CountryLookup.Project3D.DesignSections(nSection).Geometry
        If UnitConversions.ResultAxesDisplayed(CountryLookup.Project3D.DesignSections(nSection), iStage, UnitConversions.MemberFlags) Then
            Me.DetectionScaleX /= 43
            Me.DetectionScale /= 43
        End If

        ResultsAreShown = SummaryTableBuilder.ResultsAreShown(CountryLookup.Project3D.DesignSections(nSection), iStage, UnitConversions.MemberFlags)
        If CountryLookup.Project3D.DesignSections(nSection).IsCalculated And UnitConversions.ShowGridNumbers Then
            LegendsOnSide = ResultsAreShown
            MyLegendStartY = CInt(UnitConversions.CutoffDepth)
            MyLoadLegendY = Math.Max(MyLegendStartY - 71, 0)
        End If


        g.SmoothingMode = SmoothingMode.None
        Dim ListAllItems As Boolean = False

        Try
            If Not (UnitConversions.ShowMeshNodes And CountryLookup.Project3D.DesignSections(nSectionD).UseCustomLineMode) Then

                'Draw borings
                SummaryTableBuilder.DrawMyBorings(g, MyWidth, MyHeight, CountryLookup.Project3D.Borings, dsProj, dsData, Me.DrawOriginX, Me.DrawOriginY, iStage, CountryLookup.Project3D.DesignSections(nSectionD), LegendsOnSide, MyLegendStartY, GeneralLegendFont, SoilCodeFont, UnitConversions.ShowMeshNodes, ListAllItems, CountryLookup.Project3D.Sleeves)

            End If
        Catch ex As Exception

        End Try

        'Draw soil layers
        If Not CountryLookup.Project3D.DesignSections(nSection).UseCustomLineMode Then
            Try


                SummaryTableBuilder.DrawLayers(g, MyWidth, MyHeight, CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage), dsProj, dsData, Me.DrawOriginX, Me.DrawOriginY, CountryLookup.Project3D.DesignSections(nSectionD).BoringIndex, LegendsOnSide, MyLegendStartY, CountryLookup.Project3D.DesignSections(nSectionD).UseRightWall, CountryLookup.Project3D.DesignSections(nSectionD).ProjectInfo.Bottom, CountryLookup.Project3D)


            Catch ex As Exception

            End Try
        End If

        Try
            If CountryLookup.Project3D.DesignSections(nSectionD).UseCustomLineMode Then
                SummaryTableBuilder.DrawCustomSoilLayers(g, dsProj, iStage, CountryLookup.Project3D.DesignSections(nSectionD), Me.DrawOriginX, Me.DrawOriginY, LegendsOnSide, MyLegendStartY)
                SummaryTableBuilder.DrawCustomLayerLines(g, CountryLookup.Project3D.DesignSections(nSectionD), dsProj, Me.DrawOriginX, Me.DrawOriginY, UnitConversions.TitleFont)
            End If
        Catch ex As Exception

        End Try

        Try
            If Not (UnitConversions.ShowMeshNodes And CountryLookup.Project3D.DesignSections(nSectionD).UseCustomLineMode) Then
                'Draw borings
                SummaryTableBuilder.DrawMyBorings(g, MyWidth, MyHeight, CountryLookup.Project3D.Borings, dsProj, dsData, Me.DrawOriginX, Me.DrawOriginY, iStage, CountryLookup.Project3D.DesignSections(nSectionD), LegendsOnSide, MyLegendStartY, GeneralLegendFont, SoilCodeFont, UnitConversions.ShowMeshNodes, ListAllItems, CountryLookup.Project3D.Sleeves)

            End If
        Catch ex As Exception

        End Try

        'draw cpt
        Try
            If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CPTindex >= 0 Then
                Dim CPTrqdPosition As Integer = 0
                Dim dSoilLayerLegendOffset As Double = (CountryLookup.Project3D.DesignSections(nSectionD).Anchors3(0).X() - dsProj.Xmin) * dsProj.XScale - 26 - Me.DrawOriginX
                If dSoilLayerLegendOffset < 91 Then CPTrqdPosition = 290
                If CptAnalysis.UseLegacyFormat Then
                    CountryLookup.Project3D.CptRecords(CountryLookup.Project3D.DesignSections(nSectionD).CPTindex).DrawSBTNgraph(g, CountryLookup.Project3D.DesignSections(nSectionD).Geometry, dsProj.YScale, CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(nSectionD).BoringIndex).EL(1), Me.DrawOriginX, Me.DrawOriginY, GeneralLegendFont, SoilCodeFont, 44, dsProj, CountryLookup.Project3D.DesignSections(nSectionD), CPTrqdPosition)
                    CPTrqdPosition += 379
                End If

                If UnitConversions.MemberFlags(260) Then
                    CountryLookup.Project3D.CptRecords(CountryLookup.Project3D.DesignSections(nSectionD).CPTindex).Draw_qtgraph(g, CountryLookup.Project3D.DesignSections(nSectionD).Geometry, dsProj.YScale, CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(nSectionD).BoringIndex).EL(1), Me.DrawOriginX, Me.DrawOriginY, GeneralLegendFont, SoilCodeFont, 44, dsProj, CountryLookup.Project3D.DesignSections(nSectionD), CPTrqdPosition)
                    CPTrqdPosition += 379
                End If

                If UnitConversions.MemberFlags(173) Then
                    CountryLookup.Project3D.CptRecords(CountryLookup.Project3D.DesignSections(nSectionD).CPTindex).Draw_fsgraph(g, CountryLookup.Project3D.DesignSections(nSectionD).Geometry, dsProj.YScale, CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(nSectionD).BoringIndex).EL(1), Me.DrawOriginX, Me.DrawOriginY, GeneralLegendFont, SoilCodeFont, 44, dsProj, CountryLookup.Project3D.DesignSections(nSectionD), CPTrqdPosition)
                    CPTrqdPosition += 379
                End If

                If UnitConversions.MemberFlags(261) Then
                    CountryLookup.Project3D.CptRecords(CountryLookup.Project3D.DesignSections(nSectionD).CPTindex).Draw_u2graph(g, CountryLookup.Project3D.DesignSections(nSectionD).Geometry, dsProj.YScale, CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(nSectionD).BoringIndex).EL(1), Me.DrawOriginX, Me.DrawOriginY, GeneralLegendFont, SoilCodeFont, 44, dsProj, CountryLookup.Project3D.DesignSections(nSectionD), CPTrqdPosition)
                End If

            End If
        Catch ex As Exception

        End Try


        'Draw SPT
        Try
            If UnitConversions.MemberFlags(80) Or UnitConversions.HasUnsavedChanges Then

                Dim DrawSPT As Boolean = False
                'Determine if any options was selected which requires the soil SPT table
                If CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage).GeneralInfo.Soil_EstimateE_FromSPT Then
                    DrawSPT = True
                End If
                If CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage).GeneralInfo.Soil_EstimateSu_FromSPT Then
                    DrawSPT = True
                End If

                If CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage).GeneralInfo.SoilFrictionFromSPT > 0 Then
                    DrawSPT = True
                End If
                If CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage).GeneralInfo.BearingCapEquation = 2 Then
                    DrawSPT = True
                End If
                If CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage).GeneralInfo.BearingCapEquation = 7 AndAlso CountryLookup.Project3D.SptRecords(CountryLookup.Project3D.DesignSections(nSectionD).SPTindex).IsTexasCone Then
                    DrawSPT = True
                End If
                If DrawSPT = True Or UnitConversions.HasUnsavedChanges Then
                    If CountryLookup.Project3D.DesignSections(nSectionD).SPTindex >= 0 Then
                        Dim SPTrqdPosition As Integer = 0
                        Dim dSoilLayerLegendOffset As Double = (CountryLookup.Project3D.DesignSections(nSectionD).Anchors3(0).X() - dsProj.Xmin) * dsProj.XScale - 26 - Me.DrawOriginX
                        If dSoilLayerLegendOffset < 91 Then SPTrqdPosition = 290
                        CountryLookup.Project3D.SptRecords(CountryLookup.Project3D.DesignSections(nSectionD).SPTindex).DrawSPTgraph(g, CountryLookup.Project3D.DesignSections(nSectionD).Geometry, dsProj.YScale, CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(nSectionD).BoringIndex).EL(1), Me.DrawOriginX, Me.DrawOriginY, GeneralLegendFont, SoilCodeFont, 44, dsProj, CountryLookup.Project3D.DesignSections(nSectionD), SPTrqdPosition)
                        If CountryLookup.Project3D.SptRecords(CountryLookup.Project3D.DesignSections(nSectionD).SPTindex).MaxRQD() > 8 Then CountryLookup.Project3D.SptRecords(CountryLookup.Project3D.DesignSections(nSectionD).SPTindex).DrawRQDgraph(g, CountryLookup.Project3D.DesignSections(nSectionD).Geometry, dsProj.YScale, CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(nSectionD).BoringIndex).EL(1), Me.DrawOriginX, Me.DrawOriginY, GeneralLegendFont, SoilCodeFont, 44, dsProj, CountryLookup.Project3D.DesignSections(nSectionD), SPTrqdPosition + 54)


                    End If
                End If
            End If
        Catch ex As Exception

        End Try


        'Draw the stage surface
        Try
            SummaryTableBuilder.DrawStageSurface(g, Me.DrawOriginX, Me.DrawOriginY, CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage), dsData, dsProj, CountryLookup.Project3D.DesignSections(nSectionD), SoilCodeFont)
        Catch ex As Exception

        End Try


        'draw groundwater grid data
        If CountryLookup.Project3D.DesignSections(nSection).IsCalculated AndAlso (CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).IsStageSeismic And UnitConversions.MemberFlags(25)) Then
            Try
                FlowBoundaryHelpers.DrawGroundWaterGrid(g, CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).ReferenceFactors, dsProj, dsData, Me.DrawOriginX, Me.DrawOriginY)
            Catch ex As Exception

            End Try

        End If

        'draw groundwater table
        Try
            FlowBoundaryHelpers.DrawGroundWaterTable(g, CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage).WaterData, CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage), iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, True, CountryLookup.Project3D.DesignSections(nSectionCur).ProjectInfo.Left, CountryLookup.Project3D.DesignSections(nSectionCur).ProjectInfo.Right, LegendsOnSide, MyLegendStartY, SoilCodeFont)
        Catch ex As Exception

        End Try

        'draw waves
        Try
            SupportDrawingModule.BoringSectionRenderer.DrawWaves(g, CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage).WaterData, CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage), Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, False, 8, 8, SoilCodeFont, CountryLookup.Project3D.DesignSections(nSectionCur), Me.DetectionOffsetX, Me.DetectionOffsetY)
        Catch ex As Exception

        End Try
        g.SmoothingMode = SmoothingMode.AntiAlias


        'draw surcharges

        Try
            SummaryTableBuilder.DrawSurcharges(g, CountryLookup.Project3D.DesignSections(nSectionD).Surcharges, CountryLookup.Project3D.DesignSections(nSectionD).Stages(), iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, Me.DetectionScaleX, CountryLookup.Project3D.DesignSections(nSectionD), LegendsOnSide, MyLoadLegendY, GeneralLegendFont)
        Catch ex As Exception

        End Try

        Try
            SummaryTableBuilder.DrawLineLoads(g, CountryLookup.Project3D.DesignSections(nSectionD).LineLoads, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, Me.DetectionScale, LegendsOnSide, MyLoadLegendY, GeneralLegendFont)
        Catch ex As Exception

        End Try


        'Draw deep foundation
        Dim WhichStageToDrawU As Integer = 0
        Dim MyDSsectionIndex As Integer = nSectionD
        Try
            If CountryLookup.Project3D.DesignSections(nSection).IsCalculated And CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).IsCalculated Then MyDSsectionIndex = nSection
        Catch ex As Exception

        End Try
        Dim MyStartX As Double = CountryLookup.Project3D.DesignSections(nSection).ViewY - CountryLookup.Project3D.DesignSections(nSection).ViewWidth / 22
        Dim myendx As Double = CountryLookup.Project3D.DesignSections(nSection).ViewY + CountryLookup.Project3D.DesignSections(nSection).ViewWidth / 22


        Try


            DrawLegendsOnSide = False
            ResultLegendsOnSide = False

            If UnitConversions.MemberFlags(71) Then
                If CountryLookup.Project3D.DesignSections(nSection).IsCalculated And CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).IsCalculated Then
                    MyDSsectionIndex = nSection
                    DrawLegendsOnSide = True
                    ResultLegendsOnSide = True
                    If UnitConversions.IsMetric Then WhichStageToDrawU = 1
                    If UnitConversions.IsSolving Then WhichStageToDrawU = 2
                End If
            End If



            If CountryLookup.Project3D.DesignSections(nSection).DeepFNDanalysisMode = 0 Then
                SummaryTableBuilder.DrawPileSupports(g, CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3, dsProj, dsData, Me.DrawOriginX, Me.DrawOriginY, Me._plateLoadScale, iStage, LegendsOnSide, MyLegendStartY, DrawLegendsOnSide, WhichStageToDrawU, GeneralLegendFont, CountryLookup.Project3D.DesignSections(nSection))
            Else
                SummaryTableBuilder.DrawPileCaps(g, CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Footings, dsProj, dsData, Me.DrawOriginX, Me.DrawOriginY, Me._plateLoadScale, iStage, LegendsOnSide, MyLegendStartY, DrawLegendsOnSide, WhichStageToDrawU, GeneralLegendFont, CountryLookup.Project3D.DesignSections(nSection), True, MyStartX, myendx)
            End If

        Catch ex As Exception

        End Try

        If UnitConversions.ShowCentroids Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then
            If CountryLookup.Project3D.DesignSections(nSection).IsCalculated And CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).IsCalculated Then
                MyDSsectionIndex = nSection
            End If
        End If

        'draw pile loads
        If CountryLookup.Project3D.DesignSections(nSection).DeepFNDanalysisMode = 0 Then
            Try
                If CountryLookup.Project3D.DesignSections(nSectionD).Anchors3.Count <> 0 Then
                    Dim LoadDirection As Boolean = CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).MyLoads.DetermineLoadDirection(iStage, CountryLookup.Project3D.DesignSections(MyDSsectionIndex), CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).MyRes, CodeTables.IsPileVisible, CodeTables.IsPileHidden)
                    CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).MyLoads.Draw(g, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, Me.DetectionScale, False, MyLoadLegendY, GeneralLegendFont, CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).MyPile, LoadDirection, UsePrintPageSetup, LateralPileDrawing.DrawingSettings.BaseUnitIndex)
                    CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).myLoadsTrap.Draw(g, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, Me.DetectionScale, False, MyLoadLegendY, GeneralLegendFont, CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).MyPile, LoadDirection, UsePrintPageSetup)
                    CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).MyLoads.DrawMoment(g, iStage, dsProj.XScale, dsProj.YScale, Me.DrawOriginX, Me.DrawOriginY, dsData, Me.DetectionScale, SoilCodeFont)
                End If
            Catch ex As Exception

            End Try
        End If

        'draw lateral load analysis
        If CountryLookup.Project3D.DesignSections(nSection).DeepFNDanalysisMode = 0 Then
            Dim LateralAnalysisResultMyWidth As Integer = 0
            Dim LateralAnalysisResultX As Integer = 0
            Dim LateralAnalysisResultWidth As Integer = 0

            Try
                CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).SetGraphPositionsFromRight(CountryLookup.Project3D.DesignSections(MyDSsectionIndex), dsProj, LateralAnalysisResultX, LateralAnalysisResultWidth, UnitConversions.MemberFlags)
            Catch ex As Exception

            End Try

            'Draw DepthCap graph
            Try
                If UnitConversions.MemberFlags(74) And CountryLookup.Project3D.DesignSections(MyDSsectionIndex).IsCalculated Then
                    If CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Stages(0).GeneralInfo.PerformDepthAnalysis Then
                        'axial transfer
                        LateralAnalysisResultMyWidth = 290

                        CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).DrawDepthCapGraph(iStage, g, CountryLookup.Project3D.DesignSections(nSectionD).Geometry, dsProj.YScale, CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(nSectionD).BoringIndex).Z, Me.DrawOriginX, Me.DrawOriginY, GeneralLegendFont, SoilCodeFont, LateralAnalysisResultX, dsProj, CountryLookup.Project3D.DesignSections(nSectionD))
                    End If
                End If
            Catch ex As Exception

            End Try

            'draw torque graph
            Try
                If UnitConversions.MemberFlags(257) And CountryLookup.Project3D.DesignSections(MyDSsectionIndex).IsCalculated AndAlso CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).IsHelical() AndAlso CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).MyRes.TorqueIsCalculated Then
                    Dim MyIntendedGraphWidth As Integer = LateralAnalysisResultX + LateralAnalysisResultWidth
                    CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).MyRes.DrawTorqueGraph(iStage, g, CountryLookup.Project3D.DesignSections(nSectionD).Geometry, dsProj.YScale, CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(nSectionD).BoringIndex).Z, Me.DrawOriginX, Me.DrawOriginY, GeneralLegendFont, SoilCodeFont, LateralAnalysisResultWidth, dsProj, CountryLookup.Project3D.DesignSections(nSectionD), UnitConversions.MemberFlags(37), 0, MyIntendedGraphWidth, CountryLookup.Project3D.DesignSections(nSectionD).Anchors3(0))
                End If
            Catch ex As Exception

            End Try

            'settlements
            Try
                If UnitConversions.MemberFlags(70) And CountryLookup.Project3D.DesignSections(MyDSsectionIndex).IsCalculated AndAlso CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Stages(iStage).GeneralInfo.PerformSettlementAnalysis Then

                    CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Anchors3(0).DrawSettlementPY_Graph(iStage, g, CountryLookup.Project3D.DesignSections(MyDSsectionIndex).Geometry, dsProj.YScale, CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(nSectionD).BoringIndex).Z, Me.DrawOriginX, Me.DrawOriginY, GeneralLegendFont, SoilCodeFont, LateralAnalysisResultX, dsProj, CountryLookup.Project3D.DesignSections(nSectionD), 41, LateralAnalysisResultMyWidth)
                End If
            Catch ex As Exception

            End Try


            'Show degrees of unity
            If CountryLookup.Project3D.DesignSections(nSection).IsCalculated And CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).IsCalculated Then
                Try


                    If UnitConversions.ShowCentroids Or ResultLegendsOnSide Or UnitConversions.ShowAnnotations Or UnitConversions.ShowDimensionLines Then

                        MyDegOfUnitySummary = ("Design Summary")
                        If UnitConversions.ShowCentroids Then MyDegOfUnitySummary = ("Latest Analysis")
                        If UnitConversions.ShowAnnotations Then MyDegOfUnitySummary = ("DCR Analysis")
                        If UnitConversions.ShowDimensionLines Then MyDegOfUnitySummary = ("ASD Factor of Saftey")
                        FlowBoundaryHelpers.DrawShadeMeasureWithInterColorUpperLimit1(g, MyGWlegendPosition.X, MyGWlegendPosition.Y, 26, 1083, CountryLookup.Project3D.DesignSections(nSection).MaxDemand, MyDegOfUnitySummary, 5, SoilCodeFont)

                        If Not DrawPrintBorder Then
                            MyGWlegendPosition.X += MyLegendStepX
                        Else
                            MyGWlegendPosition.Y += MyLegendStepY
                        End If
                        MyLegendHeight += 1

                    End If
                Catch ex As Exception

                End Try

            End If


            'Draw lateral analysis results
            Try
                If CountryLookup.Project3D.DesignSections(nSection).IsCalculated And CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).IsCalculated Then

                    CountryLookup.Project3D.DesignSections(nSection).DrawLateralAnalysisResults(g, iStage, CountryLookup.Project3D.DesignSections(nSection).Anchors3(0), UnitConversions.MemberFlags, dsProj, Me.DrawOriginX, Me.DrawOriginY, LateralPileDrawing.DrawingSettings.BaseUnitIndex)

                End If
            Catch ex As Exception

            End Try
        End If

        'Draw pile cap analysis Results
        If CountryLookup.Project3D.DesignSections(nSection).DeepFNDanalysisMode = 1 Then
            Dim dLineLoadDrawingScaleForCaps As Double = MyStartX
            Dim dLineLoadDrawingScaleForCaps2 As Double = myendx
            LateralPileDrawing.DrawingSettings.DrawLateralAnalysisResultsPileCaps(g, iStage, UnitConversions.MemberFlags, dsProj, Me.DrawOriginX, Me.DrawOriginY, 26, 25, CountryLookup.Project3D.DesignSections(nSection), dLineLoadDrawingScaleForCaps, dLineLoadDrawingScaleForCaps2, LateralPileDrawing.DrawingSettings.BaseUnitIndex)

            If CountryLookup.Project3D.DesignSections(nSection).IsCalculated Then
                Try

                    Dim DrawingLegendWidth As Double = 160 'the width necessary to draw the legend
                    'get the maximum width for the maxmom and maxshear
                    If CountryLookup.Project3D.DesignSections(nSection).Footings.Count > 0 Then DrawingLegendWidth = Math.Max(DrawingLegendWidth, 22 * CountryLookup.Project3D.DesignSections(nSection).Footings(0).Thickness)
                    Dim ColorLegendPositionX As Double = 0
                    Dim ColorLegendPositionY As Double = 0
                    Dim caplegendwidth As Double = CountryLookup.Project3D.DesignSections(nSection).ReturnResultDrawScalePileCaps(UnitConversions.ActiveLayer, DrawingLegendWidth, ColorLegendPositionX, ColorLegendPositionY)
                    Dim ColorLegendIntervalY As Double = 40 * (dLineLoadDrawingScaleForCaps + dLineLoadDrawingScaleForCaps2)

                    Dim dActLegendPosY As Integer


                    For Each F As FootingModule.Footing In CountryLookup.Project3D.DesignSections(nSection).Footings
                        dActLegendPosY = Me.DrawOriginY + (dsProj.Ymax - F.BaseElevation - F.Thickness / 22) * dsProj.YScale
                        If UnitConversions.ActiveLayer = 19 Then dActLegendPosY = Me.DrawOriginY + (dsProj.Ymax - F.BaseElevation) * dsProj.YScale
                        F.DrawCapResults2Dsection(iStage, ColorLegendIntervalY, g, Me.DrawOriginX, Me.DrawOriginY, dsProj, UnitConversions.ShowMeshLines, UnitConversions.ActiveLayer, caplegendwidth, dActLegendPosY)

                    Next

                Catch ex As Exception

                End Try
            End If
        End If

        'resize any legends to the right according to how many spaces aare available in the right
        If MyLegendHeight >= 0 Then
            If Not DrawPrintBorder Then
                MySoilLayerLegendY = MyGWlegendPosition.Y + 307
            End If
        End If

        'draw the legend for the general assumption table
        Try
            If UnitConversions.ShowHingeSymbols = True Then
                SummaryTableBuilder.Draw_GeneralAssumptionTableOnSide(g, iStage, CountryLookup.Project3D.DesignSections(nSection), MySoilLayerLegendPosition.X, MySoilLayerLegendY, MySoilLayerLegendWidth, MySoilLayerLegendHeight, GeneralLegendFont, SideTableFont, True, Color.Yellow)
            End If
        Catch ex As Exception

        End Try

        'draw the legend for the soil code table
        Try
            If CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).SoilCode_Use = True And CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).UseMultipleCodes = False Then
                MySoilLayerLegendY += 5


                SummaryTableBuilder.Draw_SoilCodeTableOnSide(g, SoilCodeDefaults.Columns(CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).SoilCode_Index), CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).SoilCode_Case, MySoilLayerLegendPosition.X, MySoilLayerLegendY, 45, MySoilLayerLegendHeight, GeneralLegendFont, SideTableFont, True, Color.Yellow, CountryLookup.Project3D.DesignSections(nSectionCur), iStage)

                MySoilLayerLegendY += (MySoilLayerLegendHeight + 7) * 66 + 42
            End If


            If CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).UseMultipleCodes Then
                Dim MyUserCodeCount As Integer = 0
                For c As Integer = 0 To CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).MultCode.Count - 1
                    If CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).Mult_Codes(c) Then MyUserCodeCount += 1
                Next
                MySoilLayerLegendY += 5


                SummaryTableBuilder.Draw_UserSoilCodeTableOnSide(g, CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).MultCode, SoilCodeDefaults.ColumnList, MySoilLayerLegendPosition.X, MySoilLayerLegendY, 44, MySoilLayerLegendHeight, GeneralLegendFont, SideTableFont, True, Color.Yellow, CountryLookup.Project3D.DesignSections(nSectionCur))
                MySoilLayerLegendY += ((MySoilLayerLegendHeight + 7) * 66 + 42)
            End If

        Catch ex As Exception

        End Try

        'draw table of soil properties
        Try
            If CountryLookup.Project3D.DesignSections(nSectionD).UseCustomLineMode Then

                If UnitConversions.HasUnsavedChanges AndAlso Not (CountryLookup.Project3D.DesignSections(nSectionD).Stages(iStage).IsCalculated And UnitConversions.ShowProgress) Then
                    Dim CustomSoilLineTableX = Me.DrawOriginX + 42
                    Dim CustomSoilLineTableY = Me.DrawOriginY + 21
                    Select Case CountryLookup.Project3D.DesignSections(nSectionD).CustomSoilLineTablePosition
                        Case 1
                            CustomSoilLineTableX = Me.DrawOriginX + (dsData.Right - dsData.Left) * dsProj.XScale - 85
                        Case 2
                            CustomSoilLineTableX = Me.DrawOriginX + (dsData.Right - dsData.Left) * dsProj.XScale - 85
                            CustomSoilLineTableY = Me.DrawOriginY + (dsData.Top - dsData.Bottom) * dsProj.YScale - 85
                        Case 3
                            CustomSoilLineTableY = Me.DrawOriginY + (dsData.Top - dsData.Bottom) * dsProj.YScale - 85
                    End Select
                    CountryLookup.Project3D.DesignSections(nSectionD).SurfaceLines(0).DrawSoilPropertyTable(g, CountryLookup.Project3D.DesignSections(nSectionD), iStage, CustomSoilLineTableX, CustomSoilLineTableY, CountryLookup.Project3D.DesignSections(nSectionD).ProjectInfo, dsProj, SoilCodeFont, Color.Yellow, CountryLookup.Project3D.Sleeves)

                End If
            Else
                If UnitConversions.HasUnsavedChanges And Not (CountryLookup.Project3D.DesignSections(nSectionD).CustomSoilLineTablePosition < 0) Then
                    Dim CustomSoilLineTableX = Me.DrawOriginX + 45
                    Dim CustomSoilLineTableY = Me.DrawOriginY + 21
                    Select Case CountryLookup.Project3D.DesignSections(nSectionD).CustomSoilLineTablePosition
                        Case 0
                            CustomSoilLineTableX = Me.DrawOriginX + 21
                            CustomSoilLineTableY = Me.DrawOriginY - 76
                        Case 1
                            CustomSoilLineTableX = Me.DrawOriginX + (dsData.Right - dsData.Left) * dsProj.XScale - 85
                        Case 2
                            CustomSoilLineTableX = Me.DrawOriginX + (dsData.Right - dsData.Left) * dsProj.XScale - 85
                            CustomSoilLineTableY = Me.DrawOriginY + (dsData.Top - dsData.Bottom) * dsProj.YScale - 85
                        Case 3
                            CustomSoilLineTableY = Me.DrawOriginY + (dsData.Top - dsData.Bottom) * dsProj.YScale - 85
                    End Select
                    SurfaceLineModule.DrawSoilPropertyTableBoring(g, CountryLookup.Project3D.DesignSections(nSectionD), iStage, CustomSoilLineTableX, CustomSoilLineTableY, CountryLookup.Project3D.DesignSections(nSectionD).ProjectInfo, dsProj, SoilCodeFont, Color.Yellow, CountryLookup.Project3D.Borings, CountryLookup.Project3D.Sleeves)
                End If

            End If
        Catch ex As Exception

        End Try


        'draw the graph axes
        If UnitConversions.HasChanges Then
            Try

                GraphDrawing2.DrawGraphAxes(g, Me.DrawOriginX, Me.DrawOriginY, dsProj, GeneralLegendFont, GeneralLegendFont)
            Catch ex As Exception

            End Try
        End If

        'draw the section name on the graph, if entered
        Try
            If Not (CountryLookup.Project3D.DesignSections(nSection).LinkToDesignSection) Then
                SummaryTableBuilder.DrawSectionName(g, MyWidthAvailable, MyHeight, Me.DrawOriginX, Me.DrawOriginY, CountryLookup.Project3D.DesignSections(nSection).Name, FontTab4)
            Else
                MyDegOfUnitySummary = CountryLookup.Project3D.DesignSections(nSection).Name
                MyDegOfUnitySummary &= " Linked to " & CountryLookup.Project3D.DesignSections(CountryLookup.Project3D.DesignSections(nSection).LinkIndex).Name & "."
                SummaryTableBuilder.DrawSectionName(g, MyWidthAvailable, MyHeight, Me.DrawOriginX, Me.DrawOriginY, MyDegOfUnitySummary, FontTab4)

            End If
        Catch ex As Exception

        End Try

        'draw comment about demo mode
        If ResultsAreShown Then UnitConversions.DrawGeneralDemoModeNote(g, dsProj, Me.DrawOriginX, Me.DrawOriginY, dsData)

        'draw result legends
        Try
            If UnitConversions.ShowWeldMarks Then
                If (CountryLookup.Project3D.DesignSections(nSection).Stages(iStage).IsCalculated And CountryLookup.Project3D.DesignSections(nSection).IsCalculated) Then
                    Dim DSSnapLegendListAllPermAnchors As Boolean = ListAllItems
                    Dim DSSnapLegendOnSide_TempTable As Integer = 0
                    If UnitConversions.MemberFlags(74) And UnitConversions.ShowHingeSymbols Then DSSnapLegendOnSide_TempTable = Me.Width - dsProj.XScale * (dsProj.Xmax - dsProj.Xmin) - Me.DrawOriginX
                    SummaryTableBuilder.DrawDesignSectionResultLegend(g, dsProj, Me.DrawOriginX, Me.DrawOriginY, MySoilLayerLegendPosition.X, UnitConversions.MemberFlags, UnitConversions.GroundLayers, True, GeneralLegendFont, DSSnapLegendListAllPermAnchors, DSSnapLegendOnSide_TempTable, CountryLookup.Project3D.DesignSections(nSection))
                End If
            End If
        Catch ex As Exception

        End Try



        Try
            If DeepCommandManager.IsActive("57774") And Me.ClickCount > 0 And UnitConversions.IsSymmetric Then
                SummaryTableBuilder.DrawExcavate(g, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, CountryLookup.Project3D.DesignSections(nSectionD), Color.Black)
                TempLineDraw(g, dsProj, Me.DrawOriginX, Me.DrawOriginY, Pens.Black)
            End If
        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("58633") And Me.ClickCount > 0 And UnitConversions.IsSymmetric Then
                SummaryTableBuilder.DrawExcavate(g, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, CountryLookup.Project3D.DesignSections(nSectionD), Color.Black)
                TempLineDraw(g, dsProj, Me.DrawOriginX, Me.DrawOriginY, Pens.Black)
            End If
        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("57580") And Me.ClickCount > 0 And UnitConversions.IsSymmetric Then
                SummaryTableBuilder.DrawExcavate(g, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, CountryLookup.Project3D.DesignSections(nSectionD), Color.Blue)
                TempLineDraw(g, dsProj, Me.DrawOriginX, Me.DrawOriginY, Pens.Blue)
            End If
        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("62576") And Me.ClickCount > 0 And UnitConversions.IsSymmetric Then
                SummaryTableBuilder.DrawExcavate(g, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, CountryLookup.Project3D.DesignSections(nSectionD), Color.Blue)
                TempLineDraw(g, dsProj, Me.DrawOriginX, Me.DrawOriginY, Pens.Blue)
            End If
        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("63196") And Me.ClickCount > 0 And UnitConversions.IsSymmetric Then
                SummaryTableBuilder.DrawExcavate(g, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, CountryLookup.Project3D.DesignSections(nSectionD), Color.Black)
                TempLineDraw(g, dsProj, Me.DrawOriginX, Me.DrawOriginY, Pens.Black)
            End If
        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("63687") And Me.ClickCount > 0 And UnitConversions.IsSymmetric Then
                SummaryTableBuilder.DrawExcavate(g, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, CountryLookup.Project3D.DesignSections(nSectionD), Color.Black)
                TempLineDraw(g, dsProj, Me.DrawOriginX, Me.DrawOriginY, Pens.Black)
            End If
        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("59834") And Me.ClickCount > 0 And UnitConversions.IsSymmetric Then
                SummaryTableBuilder.DrawExcavate(g, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, CountryLookup.Project3D.DesignSections(nSectionD), Color.Red)
                TempLineDraw(g, dsProj, Me.DrawOriginX, Me.DrawOriginY, Pens.Red)
            End If
        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive("61647") And Me.ClickCount > 0 And UnitConversions.IsSymmetric Then
                SummaryTableBuilder.DrawExcavate(g, UnitConversions.NodalLoads, UnitConversions.NodalDisplacements, iStage, Me.DrawOriginX, Me.DrawOriginY, dsProj, dsData, CountryLookup.Project3D.DesignSections(nSectionD), Color.Red)
                TempLineDraw(g, dsProj, Me.DrawOriginX, Me.DrawOriginY, Pens.Red)
            End If
        Catch ex As Exception

        End Try

        Try
            DrawTemporaryItems(g, CountryLookup.Project3D.DesignSections(nSectionD), iStage, dsProj, Me.DrawOriginX, Me.DrawOriginY, Me.DetectionScaleX, Me.DetectionScale)
        Catch ex As Exception

        End Try

        'draw the selected items after everything else is done
        'selected excavation
        If Me._isDirty = False Then
            Try
                PathDetection.DrawSelectedPaths(g, CountryLookup.Project3D.DesignSections(MyDSsectionIndex), nSection, iStage, Color.Cyan)
            Catch ex As Exception

            End Try
        End If
        CountryLookup.Project3D.DesignSections(nSectionCur).IsPrecast = False
        Me._isDirty = False


    End Sub


End Class
