Imports System.Math
Imports Microsoft.VisualBasic.FileIO
Imports DeepEx
Imports g3
Imports DeepEx.GlobalSettings
Imports dotnetCHARLS
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TextBox
Imports DeepExCloud
Imports System.Data

Partial Module SoilSpringSetup
    ''' <summary>
    ''' Called once before the per-load-factor passes of CALC_StageStatistics. With CrossSupports
    ''' False, every slice from index 1 up loses its StrutArray (Erase leaves it Nothing). With
    ''' CrossSupports True, each such slice gets a fresh StrutArray with seeded entries. Slice 0 is
    ''' never touched in either branch.
    ''' </summary>
    Public Sub SetUP_AllStageStatistics(ByRef AllSlices As List(Of StageSettings), ByVal NumberOfLoadFactors As Integer, ByRef AllSupports As List(Of SoilReinforcement.Support), ByVal CrossSupports As Boolean)
        Dim i As Integer, j As Integer
        ' Holds the highest index of AllSupports, not the count. Supports are used from index 1,
        ' so a value of at least 1 means at least one support will be read.
        Dim numofsupports As Integer = AllSupports.Count - 1

        If CrossSupports = False Then
            For i = 1 To AllSlices.Count - 1
                If AllSlices(i).StrutArray IsNot Nothing Then
                    Erase AllSlices(i).StrutArray
                End If
            Next

        Else
            For i = 1 To AllSlices.Count - 1
                'initialize array && fill
                Erase AllSlices(i).StrutArray
                ' ReDim with upper bound NumberOfLoadFactors gives NumberOfLoadFactors+1 entries.
                ' Entry 0 is left as created, because every loop below starts at j = 1.
                ReDim AllSlices(i).StrutArray(NumberOfLoadFactors)

                'reditemnsionape arrays for Rmax and Rmin
                If numofsupports >= 1 Then
                    For j = 1 To NumberOfLoadFactors
                        ' Rmax and Rmin are sized to the support upper bound so
                        ' CALC_StageStatistics can index them directly by support number. Without
                        ' Preserve, their contents start at 0.
                        ReDim AllSlices(i).StrutArray(j).Rmax(numofsupports)
                        ReDim AllSlices(i).StrutArray(j).Rmin(numofsupports)
                    Next
                Else
                    ' With no supports past index 0, the reaction arrays are left as Nothing.
                    ' CALC_StageStatistics guards its support loop with the same SupLoopTo >= 1
                    ' test, so it never indexes them.
                    For j = 1 To NumberOfLoadFactors
                        Erase AllSlices(i).StrutArray(j).Rmax
                        Erase AllSlices(i).StrutArray(j).Rmin
                    Next
                End If
                With AllSlices(i)
                    For j = 1 To NumberOfLoadFactors
                        ' Every statistic starts from the same BinaryResources.GetDouble(8) value,
                        ' as do the running Max/Min scans in CALC_StageStatistics. ElementId is
                        ' the only field set to a literal.
                        .StrutArray(j).Dmax = BinaryResources.GetDouble(8)
                        .StrutArray(j).MinShear = BinaryResources.GetDouble(8)
                        .StrutArray(j).MinAxial = BinaryResources.GetDouble(8)
                        .StrutArray(j).MaxAxial = BinaryResources.GetDouble(8)
                        .StrutArray(j).MinDisplacement = BinaryResources.GetDouble(8)
                        .StrutArray(j).MaxRotation = BinaryResources.GetDouble(8)
                        .StrutArray(j).MinRotation = BinaryResources.GetDouble(8)
                        .StrutArray(j).Mmax = BinaryResources.GetDouble(8)
                        .StrutArray(j).Mmin = BinaryResources.GetDouble(8)
                        .StrutArray(j).ElementId = -1
                        .StrutArray(j).Vmax = BinaryResources.GetDouble(8)
                    Next
                End With
            Next
        End If
    End Sub

    ''' <summary>
    ''' Writes load-factor column i of every slice's StrutArray from the solved results in
    ''' InputData. It relies on SetUP_AllStageStatistics having run with CrossSupports True, so
    ''' StrutArray reaches index i and Rmax/Rmin exist when supports do. Results are read as (row j,
    ''' slice k).
    ''' </summary>
    Public Sub CALC_StageStatistics(ByRef AllSlices As List(Of StageSettings), ByRef InputData As WallSolver, ByRef AllSupports As List(Of SoilReinforcement.Support), i As Integer, ByRef UseExtForces As Boolean, ByRef L As LogFile, ByRef FEM As SummaryTableBuilder.DesignSection)
        Dim loopto As Integer = AllSlices.Count - 1
        Dim k As Integer
        Dim SupLoopTo As Integer = AllSupports.Count - 1
        Dim j As Integer
        For k = 1 To loopto
            Dim sMax As Double = BinaryResources.GetDouble(8)
            Dim sMin As Double = BinaryResources.GetDouble(8)
            ' The row range comes from the first dimension of Moment and is reused for
            ' DisplacementDx, ShearI and ShearJ. Those arrays must therefore have at least as many
            ' rows.
            For j = 1 To InputData.RES.Moment.GetUpperBound(0)
                ' Moments are negated before the scan, so Mmax holds the largest of the negated
                ' values and Mmin the smallest.
                sMax = Max(((-1) * (InputData.RES.Moment(j, k))), sMax) / InputData.Spacing
                sMin = Min(((-1) * (InputData.RES.Moment(j, k))), sMin) / InputData.Spacing
            Next
            AllSlices(k).StrutArray(i).Mmax = sMax
            AllSlices(k).StrutArray(i).Mmin = sMin

            sMax = BinaryResources.GetDouble(8)
            sMin = BinaryResources.GetDouble(8)
            For j = 1 To InputData.RES.Moment.GetUpperBound(0)
                ' The scan has no division here. The largest DisplacementDx goes to Dmax and the
                ' smallest to MinShear.
                sMax = Max(((InputData.DisplacementDx(j, k))), sMax)
                sMin = Min(((InputData.DisplacementDx(j, k))), sMin)
            Next
            AllSlices(k).StrutArray(i).Dmax = sMax
            AllSlices(k).StrutArray(i).MinShear = sMin

            sMax = BinaryResources.GetDouble(8)
            sMin = BinaryResources.GetDouble(8)
            For j = 1 To InputData.RES.Moment.GetUpperBound(0)
                ' Both element ends are scanned by absolute value, ShearJ into sMax and ShearI
                ' into sMin. Vmax keeps whichever end peaked higher.
                sMax = Max(Abs(InputData.RES.ShearJ(j, k)), sMax) / InputData.Spacing
                sMin = Max(Abs(InputData.RES.ShearI(j, k)), sMin) / InputData.Spacing
            Next
            AllSlices(k).StrutArray(i).Vmax = Max(sMax, sMin)

            ' Each factor is copied only when its flag is set, otherwise
            ' BinaryResources.GetDouble(3) is stored. The fields map as embedment to MinAxial,
            ' pull-out to MaxAxial, rotation to MinDisplacement, basal to MaxRotation and total to
            ' MinRotation. The log lines below follow the same mapping.
            If AllSlices(k).Use_FS_Embed = True Then
                AllSlices(k).StrutArray(i).MinAxial = AllSlices(k).FS_EmbedmentStability
            Else
                AllSlices(k).StrutArray(i).MinAxial = BinaryResources.GetDouble(3)
            End If

            If AllSlices(k).Use_FS_PAS = True Then
                AllSlices(k).StrutArray(i).MaxAxial = AllSlices(k).FS_PullOutStability
            Else
                AllSlices(k).StrutArray(i).MaxAxial = BinaryResources.GetDouble(3)
            End If

            If AllSlices(k).Use_FS_ROT = True Then
                AllSlices(k).StrutArray(i).MinDisplacement = AllSlices(k).FS_RotStability
            Else
                AllSlices(k).StrutArray(i).MinDisplacement = BinaryResources.GetDouble(3)
            End If

            ' VB's And evaluates both flags. Basal stability is kept only for slices in contact
            ' with the surface.
            If AllSlices(k).Calculate_BasalFS = True And AllSlices(k).IsInContactWithSurface = True Then
                AllSlices(k).StrutArray(i).MaxRotation = AllSlices(k).FS_BasalStability
            Else
                AllSlices(k).StrutArray(i).MaxRotation = BinaryResources.GetDouble(3)
            End If

            ' The total factor needs creep and slide both computed, and creep still in progress on
            ' WallSpacing. Every other combination stores the fallback.
            If (AllSlices(k).CreepIsCalculated = True And AllSlices(k).SlideIsCalculated = True) Then
                If AllSlices(k).WallSpacing.IsCreepInProgress = True Then
                    AllSlices(k).StrutArray(i).MinRotation = AllSlices(k).WallSpacing.FS_TOTAL
                Else
                    AllSlices(k).StrutArray(i).MinRotation = BinaryResources.GetDouble(3)
                End If
            Else
                AllSlices(k).StrutArray(i).MinRotation = BinaryResources.GetDouble(3)
            End If

            ' When the drapline flags are not both set, MaxShear keeps whatever value it already
            ' held. SetUP_AllStageStatistics does not seed this field.
            If (AllSlices(k).DraplineIsCalculated = True And AllSlices(k).DraplineSlideHaveBeenComputed = True) Then
                AllSlices(k).StrutArray(i).MaxShear = BinaryResources.GetDouble(8)
                For j = 0 To AllSlices(k).WallXValues.GetUpperBound(0)
                    AllSlices(k).StrutArray(i).MaxShear = Max(AllSlices(k).StrutArray(i).MaxShear, AllSlices(k).WallXValues(j))
                Next
            End If

            If L IsNot Nothing Then L.WriteMSG(My.Resources.modStaged_Analysis_Embedment_Stability & AllSlices(k).StrutArray(i).MinAxial)
            If L IsNot Nothing Then L.WriteMSG(My.Resources.modStaged_Analysis_PulloutStability & AllSlices(k).StrutArray(i).MaxAxial)
            If L IsNot Nothing Then L.WriteMSG(My.Resources.modStaged_Analysis_RotationalStability & AllSlices(k).StrutArray(i).MinDisplacement)
            If L IsNot Nothing Then L.WriteMSG(My.Resources.modStaged_Analysis_BasalStability & AllSlices(k).StrutArray(i).MaxRotation)
            If L IsNot Nothing Then L.WriteMSG(My.Resources.modStaged_Analysis_TotalStability & AllSlices(k).StrutArray(i).MinRotation)
            If SupLoopTo >= 1 Then
                For j = 1 To SupLoopTo
                    ' Only supports active at slice k are updated. Each entry is compared with its
                    ' current value, which is 0 after the ReDim. For example, an axial force of
                    ' -10 with spacing 2 leaves Rmax at 0 and sets Rmin to -5.
                    If AllSupports(j).IsActive(k) Then
                        AllSlices(k).StrutArray(i).Rmax(j) = Max(AllSlices(k).StrutArray(i).Rmax(j), AllSupports(j).AxialForces(k)) / AllSupports(j).Spacing
                        AllSlices(k).StrutArray(i).Rmin(j) = Min(AllSlices(k).StrutArray(i).Rmin(j), AllSupports(j).AxialForces(k)) / AllSupports(j).Spacing
                    End If
                Next
            End If

            ' IsGoverning is written here only when external forces are used. Otherwise the flag
            ' is left as it was.
            If UseExtForces = True Then
                If AllSlices(k).SpringIsCalculated = True Then AllSlices(k).StrutArray(i).IsGoverning = True Else AllSlices(k).StrutArray(i).IsGoverning = False
            End If
            ' This test runs after the external-force one, so when both apply the FE stage flag e
            ' from wall 1 wins. Both operands of And are evaluated.
            If FEM.UseFE() = True And UnitConversions.AutoSave Then
                If FEM.Walls(1).Stages(k).e = True Then AllSlices(k).StrutArray(i).IsGoverning = True Else AllSlices(k).StrutArray(i).IsGoverning = False
            End If
        Next k

    End Sub

End Module
