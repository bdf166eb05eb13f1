' Sizes the per-stage data of Support objects. Each stage array runs from index 0 to Nstages, so
' it holds Nstages+1 entries. Redim_Support_Nstages rebuilds a support from scratch: it clears
' every stage array and makes the SoilReinfStageParam list match the stage count.
' REDIM_Support_Results resizes only the result arrays, optionally keeping old values, then
' rebuilds the plug connection model and the soil-nail elements. The list overloads pass each
' support to the single-support versions, and SupportGetFirstActiveStage reads the IsActive flags
' the support carries.
Imports GeometryLibNet
Imports System.Numerics

Partial Module SoilReinforcement
    ' Support.Type codes of the nailed supports (8 to 10, the MSE and nail codes the slope
    ' analysis groups), in the order the callers list them.
    Private Enum enumSupportType
        SoilNail_wall = 8
        Horizontal_Soil_Nail = 9
        Inclined_SoilNail_Wall = 10
    End Enum
    ' Support.Type of the slab support (3, the only type whose TreatSlabAsPlug flag the support
    ' form sets), which is the wall base cantilevering as a plug when that flag is on.
    Private Enum Support_Types
        Cantilever_wall = 3
    End Enum
    ' Project unit systems (0 British, 1 SI as ModifyUnitsNew counts them).
    Private Enum LENGTH_FORCE_UNITS
        US_kip = 0
        SI_kN = 1
    End Enum

    ''' <summary>
    ''' Scans IsActive from index 0 and returns the first stage flagged True. If no stage is active
    ''' it returns 0, the default of FirstStage, so "stage 0 active" and "none active" give the same
    ''' result. IsActive must already be allocated, since GetUpperBound is called on it.
    ''' </summary>
    Public Function SupportGetFirstActiveStage(ByRef soil As Support) As Integer
        Dim FirstStage As Integer
        For j = 0 To soil.IsActive.GetUpperBound(0)
            If soil.IsActive(j) Then
                FirstStage = j
                Exit For
            End If
        Next
        Return FirstStage
    End Function

    ''' <summary>
    ''' Rebuilds a support for a new stage count. Every per-stage array is reallocated without
    ''' Preserve to indices 0..Nstages, which discards all inputs and results, and Type and Index go
    ''' back to 0. Because soil is ByRef, a Nothing argument comes back to the caller as a new
    ''' Support.
    ''' </summary>
    Public Sub Redim_Support_Nstages(ByRef soil As Support, ByVal SupportNstages As Integer,
                                    ByVal wall As Integer)
        Dim j As Integer
        Dim Nstages As Integer = SupportNstages

        If soil Is Nothing Then soil = New Support

        soil.Type = 0
        soil.Index = 0
        soil.WallIndex = wall

        ReDim soil.LayerForces(Nstages)
        ReDim soil.Depths(Nstages)
        ReDim soil.OverloadValues(Nstages)
        ReDim soil.AxialForces2(Nstages)
        ReDim soil.IsFixedatWall(Nstages)
        ReDim soil.IsFixedatEnd(Nstages)
        ReDim soil.IsActive(Nstages)
        ReDim soil.AxialForces(Nstages)
        ReDim soil.FxBasic(Nstages)
        ReDim soil.Depth(Nstages)
        ReDim soil.DisplacementsEnd(Nstages)
        ReDim soil.FxEND(Nstages)
        ReDim soil.FxST(Nstages)
        ReDim soil.MomentsPrimary(Nstages)
        ReDim soil.StressCheck(Nstages)
        ReDim soil.SubgradeReactions(Nstages)
        ReDim soil.UtilizationStr(Nstages)
        ReDim soil.Elevations(Nstages)
        ReDim soil.FS_ULT(Nstages)
        ReDim soil.FS_GEO(Nstages)
        ReDim soil.ThermalE(Nstages)
        ReDim soil.Temperature(Nstages)
        ReDim soil.PaccidentH(Nstages)
        ReDim soil.PaccidentY(Nstages)
        ReDim soil.TreatSlabAsPlug(Nstages)
        ReDim soil.AuxValue11(Nstages)
        ReDim soil.IsPrestressed(Nstages)
        ReDim soil.Prestress(Nstages)
        ReDim soil.AutoLength(Nstages)
        ReDim soil.Pall(Nstages)
        ReDim soil.Pthermal(Nstages)
        ReDim soil.Pult(Nstages)
        ReDim soil.PallSTR(Nstages)
        ReDim soil.PallGEO(Nstages)
        ReDim soil.PultSTR(Nstages)
        ReDim soil.PultGEO(Nstages)
        ReDim soil.ResultsExist(Nstages)
        ReDim soil.LiveLoads(Nstages)
        ReDim soil.LeftMoments(Nstages)
        ReDim soil.RightMoments(Nstages)
        ReDim soil.AuxValue1(Nstages)
        ReDim soil.AuxValue2(Nstages)
        ReDim soil.AuxValue3(Nstages)
        ReDim soil.AuxValue4(Nstages)
        ReDim soil.AdhesionFactors(Nstages)
        ReDim soil.AuxValue6(Nstages)
        ReDim soil.AuxValue7(Nstages)
        ReDim soil.AuxValue8(Nstages)
        ReDim soil.AuxValue9(Nstages)
        ReDim soil.AuxValue10(Nstages)
        ReDim soil.StageLabel2(Nstages)
        ReDim soil.StageLabel1(Nstages)
        ReDim soil.Anchors(Nstages)
        ReDim soil.MyXML(Nstages)

        ' ReDim leaves the MyXML slots as Nothing, so each stage gets its own new FractionBuilder.
        For j = 0 To Nstages
            soil.MyXML(j) = New FractionBuilder
        Next
        soil.ChildSupports.Clear()
        Dim n As Integer
        Dim cnt As Integer

        ' cnt is the highest existing index, so the list ends with Nstages+1 entries either way.
        ' Example: 3 entries (cnt 2) with Nstages 4 adds indices 3 and 4, while 7 entries (cnt 6)
        ' removes indices 6 then 5. Removal runs from the end so each RemoveAt index stays valid,
        ' and entries at 0..Nstages are kept.
        cnt = soil.SoilReinfStageParam.Count - 1
        If cnt < Nstages Then
            For n = cnt + 1 To Nstages
                soil.SoilReinfStageParam.Add(New ReinforcementParameters)
            Next
        ElseIf cnt > Nstages Then
            For n = cnt To Nstages + 1 Step -1
                soil.SoilReinfStageParam.RemoveAt(n)
            Next
        End If

        If soil.Type = enumSupportType.SoilNail_wall Or soil.Type = enumSupportType.Horizontal_Soil_Nail Or soil.Type = enumSupportType.Inclined_SoilNail_Wall Then
            soil.SetSoilReinfElementsAllStages(soil.SoilReinfStageParam(0).nDIV, soil.SoilReinfStageParam(0).DesignLoad, Nstages, True)
        End If

        ' AuxValue13 and AuxValue12 are sized after the other arrays. ArraySetVal is given -1 for
        ' AuxValue13, while AuxValue12 keeps the default values ReDim leaves.
        ReDim soil.AuxValue13(Nstages)
        ReDim soil.AuxValue12(Nstages)
        GeometryHelpers.ArraySetVal(soil.AuxValue13, -1)

    End Sub

    ''' <summary>
    ''' Applies the single-support overload to each list entry with the same stage count and
    ''' arguments; an empty list returns at once.
    ''' </summary>
    Public Sub REDIM_Support_Results(ByVal ANCHnStages As Integer, ByRef support As List(Of Support),
                                    ByVal AutoResetResults As Boolean,
                                    ByRef DATA() As ConcreteSection,
                                    ByRef MyResults As ProjectInfoHelper.ProjectInfo2)
        If support.Count = 0 Then Exit Sub
        For A = 0 To support.Count - 1
            REDIM_Support_Results(ANCHnStages, support(A), AutoResetResults, DATA, MyResults)
        Next

    End Sub
    ''' <summary>
    ''' Resizes a support's result arrays to 0..Nstages. With AutoResetResults True, ReDim Preserve
    ''' keeps values at indices that survive and pads new ones with defaults; with False every
    ''' result is cleared. Input arrays such as IsActive, Prestress, Temperature and LiveLoads are
    ''' not resized here.
    ''' </summary>
    Public Sub REDIM_Support_Results(ByVal Nstages As Integer, ByRef support As Support,
                                    ByVal AutoResetResults As Boolean,
                                    ByRef DATA() As ConcreteSection,
                                    ByRef MyResults As ProjectInfoHelper.ProjectInfo2)
        Dim A As Integer
        Dim Treatslabasplug As Boolean
        Dim X As Double
        Dim XF As Double
        Dim Y As Double
        Dim divs As Integer
        If AutoResetResults = True Then
            ReDim Preserve support.AxialForces(Nstages)
            ReDim Preserve support.FxBasic(Nstages)
            ReDim Preserve support.FxST(Nstages)
            ReDim Preserve support.FxEND(Nstages)
            ReDim Preserve support.Pall(Nstages)
            ReDim Preserve support.Pthermal(Nstages)
            ReDim Preserve support.PallGEO(Nstages)
            ReDim Preserve support.PallSTR(Nstages)
            ReDim Preserve support.Pult(Nstages)
            ReDim Preserve support.PultGEO(Nstages)
            ReDim Preserve support.PultSTR(Nstages)
            ReDim Preserve support.ResultsExist(Nstages)
            ReDim Preserve support.StressCheck(Nstages)
            ReDim Preserve support.SubgradeReactions(Nstages)
            ReDim Preserve support.UtilizationStr(Nstages)
            ReDim Preserve support.MomentsPrimary(Nstages)
            ReDim Preserve support.Elevations(Nstages)
            ReDim Preserve support.LayerForces(Nstages)
            ReDim Preserve support.Depths(Nstages)
            ReDim Preserve support.OverloadValues(Nstages)
            ReDim Preserve support.AxialForces2(Nstages)
            ReDim Preserve support.FS_ULT(Nstages)
            ReDim Preserve support.FS_GEO(Nstages)
            ReDim Preserve support.LeftMoments(Nstages)
            ReDim Preserve support.RightMoments(Nstages)
            ReDim Preserve support.AuxValue1(Nstages)
            ReDim Preserve support.AuxValue2(Nstages)
            ReDim Preserve support.AuxValue3(Nstages)
            ReDim Preserve support.AuxValue4(Nstages)
            ReDim Preserve support.AdhesionFactors(Nstages)
            ReDim Preserve support.AuxValue6(Nstages)
            ReDim Preserve support.AuxValue7(Nstages)
            ReDim Preserve support.AuxValue8(Nstages)
            ReDim Preserve support.AuxValue9(Nstages)
            ReDim Preserve support.AuxValue10(Nstages)
            ReDim Preserve support.AuxValue11(Nstages)
            ReDim Preserve support.StageLabel1(Nstages)
            ReDim Preserve support.StageLabel2(Nstages)
            ReDim Preserve support.Anchors(Nstages)
            ReDim Preserve support.MyXML(Nstages)
            ReDim Preserve support.AuxValue13(Nstages)
            ReDim Preserve support.AuxValue12(Nstages)
        Else
            ReDim support.AxialForces(Nstages)
            ReDim support.FxBasic(Nstages)
            ReDim support.FxST(Nstages)
            ReDim support.FxEND(Nstages)
            ReDim support.Pall(Nstages)
            ReDim support.Pthermal(Nstages)
            ReDim support.PallGEO(Nstages)
            ReDim support.PallSTR(Nstages)
            ReDim support.Pult(Nstages)
            ReDim support.PultGEO(Nstages)
            ReDim support.PultSTR(Nstages)
            ReDim support.ResultsExist(Nstages)
            ReDim support.StressCheck(Nstages)
            ReDim support.SubgradeReactions(Nstages)
            ReDim support.UtilizationStr(Nstages)
            ReDim support.MomentsPrimary(Nstages)
            ReDim support.Elevations(Nstages)
            ReDim support.LayerForces(Nstages)
            ReDim support.Depths(Nstages)
            ReDim support.OverloadValues(Nstages)
            ReDim support.AxialForces2(Nstages)
            ReDim support.FS_ULT(Nstages)
            ReDim support.FS_GEO(Nstages)
            ReDim support.LeftMoments(Nstages)
            ReDim support.RightMoments(Nstages)
            ReDim support.AuxValue1(Nstages)
            ReDim support.AuxValue2(Nstages)
            ReDim support.AuxValue3(Nstages)
            ReDim support.AuxValue4(Nstages)
            ReDim support.AdhesionFactors(Nstages)
            ReDim support.AuxValue6(Nstages)
            ReDim support.AuxValue7(Nstages)
            ReDim support.AuxValue8(Nstages)
            ReDim support.AuxValue9(Nstages)
            ReDim support.AuxValue10(Nstages)
            ReDim support.AuxValue11(Nstages)
            ReDim support.StageLabel1(Nstages)
            ReDim support.StageLabel2(Nstages)
            ReDim support.Anchors(Nstages)
            ReDim support.MyXML(Nstages)
            ReDim support.AuxValue13(Nstages)
            ReDim support.AuxValue12(Nstages)
        End If

        ' TreatSlabAsPlug is created only when missing and otherwise resized with Preserve, so the
        ' per-stage plug choices survive either reset mode.
        If support.TreatSlabAsPlug Is Nothing Then
            ReDim support.TreatSlabAsPlug(Nstages)
        End If
        If Not support.TreatSlabAsPlug.GetUpperBound(0) = Nstages Then
            ReDim Preserve support.TreatSlabAsPlug(Nstages)
        End If

        ' MyXML gets fresh builders in both branches, so earlier contents never survive. The same
        ' loop sets Treatslabasplug when any stage has the plug flag on.
        For A = 0 To Nstages
            support.MyXML(A) = New FractionBuilder
            If support.TreatSlabAsPlug(A) = True Then Treatslabasplug = True
        Next
        ' ConnectionModel is replaced on every call. It gets ResetResults only for a cantilever
        ' wall with the plug flag on; otherwise it stays a new ProfileData.
        support.ConnectionModel = New ProfileData
        If support.Type = Support_Types.Cantilever_wall And Treatslabasplug = True Then
            X = support.BaseOffset
            XF = support.BaseOffset + support.Lfree
            ' The plug spans from BaseOffset over the free length Lfree. Y lowers Elevation by
            ' DATA(Index).Height times Span divided by 3.281, so Index must be a valid position in
            ' DATA.
            Y = support.Elevation - DATA(support.Index).Height * MyResults.Span / 3.281
            Dim MaxDl = 3.281
            ' MaxDl is the division length: 3.281, or 20 when UnitSystem is above SI_kN (1). divs
            ' is Lfree/MaxDl rounded to the nearest integer, with a floor of 15. With MaxDl 3.281,
            ' Lfree 32.81 gives 10, which is raised to 15, and Lfree 98.43 gives 30.
            If MyResults.UnitSystem > LENGTH_FORCE_UNITS.SI_kN Then MaxDl = 20
            divs = CInt(support.Lfree / MaxDl)
            divs = Math.Max(divs, 15)
            support.ConnectionModel.ResetResults(X, XF, Y, divs, Nstages)
        End If

        ' Child supports are cleared for every type, and only the nailed types 8 to 10 rebuild
        ' their elements below.
        support.ChildSupports.Clear()
        If support.Type = enumSupportType.SoilNail_wall Or support.Type = enumSupportType.Horizontal_Soil_Nail Or support.Type = enumSupportType.Inclined_SoilNail_Wall Then
            Dim rD As Integer
            Dim rdy As Double
            ' Stage 0's division count and design load are passed for all stages. If reading them
            ' throws, for example because SoilReinfStageParam is empty, the fallbacks are 42
            ' divisions and a load of 20, or 2 when UnitSystem is above 1.
            Try
                rD = support.SoilReinfStageParam(0).nDIV
                rdy = support.SoilReinfStageParam(0).DesignLoad
            Catch ex As Exception
                rD = 42
                rdy = 20
                If MyResults.UnitSystem > LENGTH_FORCE_UNITS.SI_kN Then rdy = 2
            End Try
            support.SetSoilReinfElementsAllStages(rD, rdy, Nstages, True)
        End If

    End Sub

    ''' <summary>
    ''' Passes each support in the list to the single-support REDIM_Support_Parameters overload; an
    ''' empty list returns at once.
    ''' </summary>
    Public Sub REDIM_Support_Parameters(ByVal ANCHnStages As Integer, ByRef support As List(Of Support))

        If support.Count = 0 Then Exit Sub
        For A = 0 To support.Count - 1
            REDIM_Support_Parameters(ANCHnStages, support(A))
        Next

    End Sub


End Module
