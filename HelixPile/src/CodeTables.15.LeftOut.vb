Friend Partial Module CodeTables
    Partial Public Class PileModel


        ''' <summary>
        ''' Fills Table with one column of stage results per helix plate. Rows 0 to 10 each hold a
        ''' label in column 0 and a unit or header text in column 1, and plate values start at
        ''' column 2. Analysis.ar must have an entry for every plate index, and StageIndex must be
        ''' valid for every stage array read here.
        ''' </summary>
        Public Sub GenerateSummaryTable_IndividualPlates(ByRef Table(,) As String, ByRef Design As SummaryTableBuilder.DesignSection,
                                                         ByRef StageIndex As Integer,
                                                         ByRef Analysis As PileResultCopier.PileAnalysis)

            ' Stays -1 when there are no helix plates. LastColumn is then 1, so the table holds
            ' only the two label columns and the plate loop does not run.
            Dim LastPlate As Integer = -1

            If Me.HelixPlates IsNot Nothing Then LastPlate = Me.HelixPlates.GetUpperBound(0)
            ' Two label columns plus one per plate. With three plates the upper bound is 2,
            ' LastColumn is 4 and plates use columns 2 to 4; an included tip adds column 5.
            Dim LastColumn As Integer = LastPlate + 2
            If Design.Stages(StageIndex).GeneralInfo.IncludeTipResistance Then
                LastColumn += 1
            End If
            ' ReDim without Preserve replaces whatever array the caller passed in.
            ReDim Table(10, LastColumn)
            Table(0, 0) = GeometryHelpers.ahvs

            Table(0, 1) = GeometryHelpers.PlateNumberCol
            ' Only the first element of Design.Anchors3 decides the header text, so that array
            ' needs at least one element.
            If Not Design.Anchors3(0).IsHelical() Then
                Table(0, 0) = GeometryHelpers.kiuye
                Table(0, 1) = GeometryHelpers.tac
            End If

            Table(1, 0) = GeometryHelpers.kpoi
            ' Each unit cell is iuhx, then the unit from the current GeneralInfo, then DumText.y.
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
            ' Plates are written from last to first: n1 = 2 + LastPlate - i puts plate LastPlate
            ' in column 2 and plate 0 in column LastPlate + 2. With LastPlate 2, i = 2, 1, 0 go to
            ' columns 2, 3, 4. Row 0 shows the one-based number i + 1.
            For i = LastPlate To 0 Step -1
                n1 = 2 + LastPlate - i
                Table(0, n1) = i + 1
                Table(1, n1) = System.Math.Round(HelixPlates(i).Allowance, 3)
                Table(2, n1) = System.Math.Round(HelixPlates(i).PositionX, 3)
                Table(3, n1) = System.Math.Round(HelixPlates(i).TopElevation, 3)
                ' A negative safety factor is shown as the awux text instead of a number; zero and
                ' positive values are rounded to two digits.
                If Analysis.ar(i).StageSafetyFactors(StageIndex) >= 0 Then
                    Table(4, n1) = System.Math.Round(Analysis.ar(i).StageSafetyFactors(StageIndex), 2)
                Else
                    Table(4, n1) = GeometryHelpers.awux
                End If
                Table(5, n1) = System.Math.Round(Analysis.ar(i).StageSoilLayers(StageIndex).FrictionAngle, 2)
                Table(6, n1) = System.Math.Round(Analysis.ar(i).StageSoilLayers(StageIndex).Cohesion, 3)
                Table(7, n1) = System.Math.Round(Analysis.ar(i).StageStresses(StageIndex), 3)
                Table(8, n1) = System.Math.Round(Analysis.ar(i).StageAreas(StageIndex), 3)
                ' Capacity and load use the project's RoundingDigits instead of the fixed three
                ' digits of the rows above.
                Table(9, n1) = System.Math.Round(Analysis.ar(i).StageCapacities(StageIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                Table(10, n1) = System.Math.Round(Analysis.ar(i).StageLoads(StageIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits)
            Next

            ' The tip column is LastColumn, one past the last plate column, because LastColumn was
            ' raised for the same flag. It reads geometry from Me.Section and results from
            ' Analysis.bh, and row 0 gets awyu instead of a plate number.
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
