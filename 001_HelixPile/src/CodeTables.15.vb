Friend Partial Module CodeTables
    Partial Public Class PileModel

        Public Sub GenerateSummaryTableAllStagesReportPile(
                                                                    ByRef Table(,) As String,
                                                                    ByRef Design As SummaryTableBuilder.DesignSection,
                                                                    ByRef Renderer As CylinderDrawings.PileRenderer)
            Dim iStageCounter As Integer
            Dim j1 As Integer
            Dim MaxNumberOfStages As Integer = Me.IsActive.GetUpperBound(0)
            Dim ExtraRows As Integer, ContainsGEO As Boolean

            If Renderer.Results.StageResults IsNot Nothing Then
                For i = 0 To Renderer.Results.IsActive.GetUpperBound(0)
                    If Renderer.Results.StageResults(i).PallGEO > 0 Then
                        ContainsGEO = True
                        ExtraRows = 4
                        Exit For
                    End If
                Next
            End If

            ReDim Table(24 + ExtraRows, MaxNumberOfStages + 1)
            Table(0, 0) = GeometryHelpers.ahub

            j1 = 1
            Table(j1, 0) = GeometryHelpers.ValueTxt.x & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 2
            Table(j1, 0) = GeometryHelpers.ValueTxt.p & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 3
            Table(j1, 0) = GeometryHelpers.ahud & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y

            If ContainsGEO Then
                j1 += 1
                Table(j1, 0) = GeometryHelpers.ougkx & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
                j1 += 1
                Table(j1, 0) = GeometryHelpers.pge & CountryLookup.GeneralInfo().Finish & GeometryHelpers.DumText.y
                j1 += 1
                Table(j1, 0) = GeometryHelpers.ougce & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
                j1 += 1
                Table(j1, 0) = GeometryHelpers.xry & CountryLookup.GeneralInfo().Finish & GeometryHelpers.DumText.y
            End If

            j1 = 4 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ougjx & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 5 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ougky & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 6 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ougle & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 7 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ougld & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 8 + ExtraRows
            Table(j1, 0) = GeometryHelpers.oulb & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 9 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ongeo & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y
            j1 = 10 + ExtraRows
            Table(j1, 0) = GeometryHelpers.oubsq
            j1 = 11 + ExtraRows
            Table(j1, 0) = GeometryHelpers.joh
            j1 = 12 + ExtraRows
            Table(j1, 0) = GeometryHelpers.pqa
            j1 = 13 + ExtraRows
            Table(j1, 0) = GeometryHelpers.paho & CountryLookup.GeneralInfo().Panel & GeometryHelpers.DumText.y
            j1 = 14 + ExtraRows
            Table(j1, 0) = GeometryHelpers.lbeo
            j1 = 15 + ExtraRows
            Table(j1, 0) = GeometryHelpers.mvu

            If CountryLookup.GeneralInfo().UnitSystem = 1 Then
                Table(j1, 0) = Table(j1, 0) & GeometryHelpers.blah
            Else
                Table(j1, 0) = Table(j1, 0) & GeometryHelpers.gal
            End If

            j1 = 16 + ExtraRows
            Table(j1, 0) = GeometryHelpers.xrq & CountryLookup.GeneralInfo().Finish & GeometryHelpers.DumText.y

            j1 = 17 + ExtraRows
            Table(j1, 0) = GeometryHelpers.hqu

            j1 = 18 + ExtraRows
            Table(j1, 0) = GeometryHelpers.pgg

            j1 = 19 + ExtraRows
            Table(j1, 0) = GeometryHelpers.yfu & CountryLookup.GeneralInfo().Finish & GeometryHelpers.DumText.y

            j1 = 20 + ExtraRows
            Table(j1, 0) = GeometryHelpers.opkni & CountryLookup.GeneralInfo().Finish & GeometryHelpers.DumText.y

            j1 = 21 + ExtraRows
            Table(j1, 0) = GeometryHelpers.oubsqo & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y

            j1 = 22 + ExtraRows
            Table(j1, 0) = GeometryHelpers.wsdf & CountryLookup.GeneralInfo().UnitRotation & GeometryHelpers.DumText.y

            j1 = 23 + ExtraRows
            Table(j1, 0) = GeometryHelpers.it & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y

            j1 = 24 + ExtraRows
            Table(j1, 0) = GeometryHelpers.ougla & CountryLookup.GeneralInfo().UnitRotation & GeometryHelpers.DumText.y

            For n1 = 0 To MaxNumberOfStages
                iStageCounter = n1 + 1
                Table(0, iStageCounter) = Design.Stages(n1).Name

                If Renderer.Pile.IsActive(n1) Then
                    If Design.DeepFNDanalysisMode = 0 Then
                        j1 = 1
                        Try
                            Table(j1, iStageCounter) = System.Math.Round(System.Math.Max(Renderer.MyLoads.AxialPrimary(n1), 0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Catch ex As Exception
                            Table(j1, iStageCounter) = GeometryHelpers.avtv
                        End Try
                        j1 = 2
                        Try
                            Table(j1, iStageCounter) = System.Math.Round(System.Math.Abs(System.Math.Min(Renderer.MyLoads.AxialSecondary(n1), 0)), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Catch ex As Exception
                            Table(j1, iStageCounter) = GeometryHelpers.avtv
                        End Try
                    Else
                        j1 = 1
                        Try
                            Table(j1, iStageCounter) = System.Math.Round(System.Math.Max(Renderer.Results.StressPoints(n1).PYpileRES(0).Paxial, 0), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Catch ex As Exception
                            Table(j1, iStageCounter) = GeometryHelpers.avtv
                        End Try
                        j1 = 2
                        Try
                            Table(j1, iStageCounter) = System.Math.Round(System.Math.Abs(System.Math.Min(Renderer.Results.StressPoints(n1).PYpileRES(0).Paxial, 0)), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        Catch ex As Exception
                            Table(j1, iStageCounter) = GeometryHelpers.avtv
                        End Try
                    End If

                    j1 = 3
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.PallGEO(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    If ContainsGEO Then
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.StageResults(n1).PultGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.StageResults(n1).ShearArray, CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.StageResults(n1).PallGEO, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.StageResults(n1).ResultArray, CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                    End If

                    j1 = 4 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.UltimateSTR(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 5 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.PallSTR(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 6 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.FactoredLoad(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 7 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.DesignLoad(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 8 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.GeoCapacity(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 9 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.StrCapacity(n1), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    j1 = 10 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.StressCheck(n1), 3)
                    j1 = 11 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.StabilityRatio(n1), 3)
                    j1 = 12 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.LengthRatio(n1), 3)
                    j1 = 13 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.CriticalLength(n1), 3)

                    If Design.Stages(n1).GeneralInfo.ExamineDesignLife And Renderer.Results.IsActive(n1) Then
                        j1 = 14 + ExtraRows
                        Table(j1, iStageCounter) = Design.Stages(n1).GeneralInfo.TimeDesign
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.CorrosionRate(n1), 2)
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.aq(n1), 2)
                        j1 += 1
                        Table(j1, iStageCounter) = System.Math.Round(System.Math.Min(BinaryResources.GetDouble(88) * Renderer.Results.aq(n1) / CountryLookup.HelicalAnchors(Renderer.Pile.Index).PipeThickness, BinaryResources.GetDouble(88)), 2)
                        j1 += 1
                        If Renderer.Results.aq(n1) > BinaryResources.GetDouble(17) * CountryLookup.HelicalAnchors(Renderer.Pile.Index).Helices(0).HelixThickness Then
                            Table(j1, iStageCounter) = GeometryHelpers.bhk
                        Else
                            Table(j1, iStageCounter) = GeometryHelpers.avtv
                        End If
                    Else
                        j1 = 14 + ExtraRows
                        Table(j1, iStageCounter) = GeometryHelpers.avtv
                        Table(j1 + 1, iStageCounter) = GeometryHelpers.avtv
                        Table(j1 + 2, iStageCounter) = GeometryHelpers.avtv
                        Table(j1 + 3, iStageCounter) = GeometryHelpers.avtv
                        Table(j1 + 4, iStageCounter) = GeometryHelpers.avtv
                    End If

                    j1 = 19 + ExtraRows
                    Table(j1, iStageCounter) = System.Math.Round(Renderer.Results.HeadResponse(n1).DXreport, CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                    Table(j1 + 1, iStageCounter) = System.Math.Round(Renderer.Results.TipResponse(n1).DXreport, CountryLookup.Project3D.GeneralInfo.DisplacementDigits)
                    Table(j1 + 2, iStageCounter) = System.Math.Round(Renderer.Results.HeadResponse(n1).Shear, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    Table(j1 + 3, iStageCounter) = System.Math.Round(Renderer.Results.HeadResponse(n1).Rotation, CountryLookup.Project3D.GeneralInfo.RotationDigits)
                    Table(j1 + 4, iStageCounter) = System.Math.Round(Renderer.Results.TipResponse(n1).Shear, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    Table(j1 + 5, iStageCounter) = System.Math.Round(Renderer.Results.TipResponse(n1).Rotation, CountryLookup.Project3D.GeneralInfo.RotationDigits)
                Else
                    For i1 = 1 To Table.GetUpperBound(0)
                        Table(i1, iStageCounter) = GeometryHelpers.avtv
                    Next
                End If
            Next
        End Sub

        Public Sub GenerateSummaryTable_IndividualPlates(ByRef Table(,) As String, ByRef Design As SummaryTableBuilder.DesignSection,
                                                         ByRef StageIndex As Integer,
                                                         ByRef Analysis As PileResultCopier.PileAnalysis)

            Dim LastPlate As Integer = -1

            If Me.HelixPlates IsNot Nothing Then LastPlate = Me.HelixPlates.GetUpperBound(0)
            Dim LastColumn As Integer = LastPlate + 2
            If Design.Stages(StageIndex).GeneralInfo.IncludeTipResistance Then
                LastColumn += 1
            End If
            ReDim Table(10, LastColumn)
            Table(0, 0) = GeometryHelpers.ahvs

            Table(0, 1) = GeometryHelpers.PlateNumberCol
            If Not Design.Anchors3(0).IsHelical() Then
                Table(0, 0) = GeometryHelpers.kiuye
                Table(0, 1) = GeometryHelpers.tac
            End If

            Table(1, 0) = GeometryHelpers.kpoi
            Table(1, 1) = GeometryHelpers.iuhx & CountryLookup.GeneralInfo().Panel & GeometryHelpers.DumText.y

            Table(2, 0) = GeometryHelpers.kiaf
            Table(2, 1) = GeometryHelpers.iuhx & CountryLookup.GeneralInfo().Panel & GeometryHelpers.DumText.y

            Table(3, 0) = GeometryHelpers.kubh
            Table(3, 1) = GeometryHelpers.iuhx & CountryLookup.GeneralInfo().Panel & GeometryHelpers.DumText.y

            Table(4, 0) = GeometryHelpers.kuaa
            Table(4, 1) = GeometryHelpers.sbii

            Table(5, 0) = GeometryHelpers.ConfigTextTwo
            Table(5, 1) = GeometryHelpers.enrks

            Table(6, 0) = GeometryHelpers.kobj
            Table(6, 1) = GeometryHelpers.iuhx & CountryLookup.GeneralInfo().UnitStress & GeometryHelpers.DumText.y

            Table(7, 0) = GeometryHelpers.kubhi
            Table(7, 1) = ""

            Table(8, 0) = GeometryHelpers.ConfigTextFour & GeometryHelpers.unit_tujs
            Table(8, 1) = GeometryHelpers.iuhx & CountryLookup.GeneralInfo().Solvent & GeometryHelpers.DumText.y

            Table(9, 0) = GeometryHelpers.sbem
            Table(9, 1) = GeometryHelpers.iuhx & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y

            Table(10, 0) = GeometryHelpers.kuaaT
            Table(10, 1) = GeometryHelpers.iuhx & CountryLookup.GeneralInfo().UnitForce & GeometryHelpers.DumText.y

            Dim n1 As Integer
            For i = LastPlate To 0 Step -1
                n1 = 2 + LastPlate - i
                Table(0, n1) = i + 1
                Table(1, n1) = System.Math.Round(HelixPlates(i).Allowance, 3)
                Table(2, n1) = System.Math.Round(HelixPlates(i).PositionX, 3)
                Table(3, n1) = System.Math.Round(HelixPlates(i).TopElevation, 3)
                If Analysis.ar(i).StageSafetyFactors(StageIndex) >= 0 Then
                    Table(4, n1) = System.Math.Round(Analysis.ar(i).StageSafetyFactors(StageIndex), 2)
                Else
                    Table(4, n1) = GeometryHelpers.awux
                End If
                Table(5, n1) = System.Math.Round(Analysis.ar(i).StageSoilLayers(StageIndex).FrictionAngle, 2)
                Table(6, n1) = System.Math.Round(Analysis.ar(i).StageSoilLayers(StageIndex).Cohesion, 3)
                Table(7, n1) = System.Math.Round(Analysis.ar(i).StageStresses(StageIndex), 3)
                Table(8, n1) = System.Math.Round(Analysis.ar(i).StageAreas(StageIndex), 3)
                Table(9, n1) = System.Math.Round(Analysis.ar(i).StageCapacities(StageIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                Table(10, n1) = System.Math.Round(Analysis.ar(i).StageLoads(StageIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            Next

            If Design.Stages(StageIndex).GeneralInfo.IncludeTipResistance Then
                n1 = LastColumn
                Table(0, n1) = GeometryHelpers.awyu
                Table(1, n1) = System.Math.Round(Me.Section.Allowance, 3)
                Table(2, n1) = System.Math.Round(Me.Section.PositionX, 3)
                Table(3, n1) = System.Math.Round(Me.Section.TopElevation, 3)
                If Analysis.bh.StageSafetyFactors(StageIndex) >= 0 Then
                    Table(4, n1) = System.Math.Round(Analysis.bh.StageSafetyFactors(StageIndex), 2)
                Else
                    Table(4, n1) = GeometryHelpers.awux
                End If
                Table(5, n1) = System.Math.Round(Analysis.bh.StageSoilLayers(StageIndex).FrictionAngle, 2)
                Table(6, n1) = System.Math.Round(Analysis.bh.StageSoilLayers(StageIndex).Cohesion, 3)
                Table(7, n1) = System.Math.Round(Analysis.bh.StageStresses(StageIndex), 3)
                Table(8, n1) = System.Math.Round(Analysis.bh.StageAreas(StageIndex), 3)
                Table(9, n1) = System.Math.Round(Analysis.bh.StageCapacities(StageIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                Table(10, n1) = System.Math.Round(Analysis.bh.StageLoads(StageIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            End If
        End Sub
    End Class
End Module
