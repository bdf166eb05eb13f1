Partial Module WarningChecks
    Partial Public Class WarningItem

        ''' <summary>
        ''' Applies the correction linked to the warning's BaseID. Most cases parse ap.ValueRec and
        ''' write it into the soil layer, wall, stage, tieback or support that DSindex, WLindex,
        ''' StageNo and Index identify. When Vb0 is set, most also create the matching edit form.
        ''' Only some cases mark ap.IsResolved, and BaseIDs not listed do nothing. There is no error
        ''' handling, so a CDbl or CInt failure or a bad index throws to the caller before
        ''' IsResolved is set.
        ''' </summary>
        Public Function FollowAction(ByRef ap As WarningItem,
                                     DS() As SummaryTableBuilder.DesignSection,
                                     ByRef SL As List(Of EarthPressure.SoilLayer2),
                                     ByRef ST() As StrutFunctions.StrutSection,
                                     ByRef CS() As SectionModule.ConcreteSection,
                                     ByRef TB() As Calculations.Tieback,
                                     ByRef Vb0 As Boolean,
                                     ByRef IsCustomBMP As Boolean,
                                     ByRef PRJ As CountryLookup.ProjectModel) As Boolean

            Dim Answer As Boolean
            ' IsMainWall is WLindex clamped to at least 1. For example, WLindex 0 or -1 selects
            ' wall 1, and WLindex 2 selects wall 2.
            Dim IsMainWall As Integer = Math.Max(ap.WLindex, 1)

            ' IsRightWall stays -1 unless the warning names wall 1 or higher. The stage cases
            ' below use this to decide whether to copy the value to every wall. So WLindex 0
            ' writes wall 1 and then walls 1 through N, while WLindex 2 writes only wall 2.
            Dim IsRightWall As Integer = -1
            If ap.WLindex >= 1 Then IsRightWall = ap.WLindex
            Dim BaseID As Integer = ap.BaseID

            ' The Case values must match the BaseID values in the loaded warning definitions,
            ' because an unknown id changes nothing.
            Select Case BaseID
                ' Cases 0 to 3 and 11 to 14 write no model data and leave IsResolved unchanged.
                ' They only act when Vb0 is set.
                Case 0
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                    End If
                Case 1
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                    End If
                Case 2
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                    End If
                Case 3
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                    End If
                ' A VB Select never falls through, so BaseID 4 and 5 do nothing and do not reach
                ' the Case 6 body.
                Case 4
                Case 5
                ' Cases 6 to 10 build an FRM_ModSupport for the support, stage and section, then
                ' dispose it. No model field is written and IsResolved is not set.
                Case 6
                    '**Call support brace data form
                    If Vb0 Then
                        Dim frm1 As FRM_ModSupport
                        frm1 = New FRM_ModSupport(ap.Index, ap.StageNo, ap.DSindex, IsCustomBMP)
                        frm1.Dispose()
                    End If
                Case 7
                    '**Call support brace data form
                    If Vb0 Then
                        Dim frm1 As FRM_ModSupport
                        frm1 = New FRM_ModSupport(ap.Index, ap.StageNo, ap.DSindex, IsCustomBMP)
                        frm1.Dispose()
                    End If
                Case 8
                    '**Call support brace data form
                    If Vb0 Then
                        Dim frm1 As FRM_ModSupport
                        frm1 = New FRM_ModSupport(ap.Index, ap.StageNo, ap.DSindex, IsCustomBMP)
                        frm1.Dispose()
                    End If
                Case 9
                    '**Call support brace data form
                    If Vb0 Then
                        Dim frm1 As FRM_ModSupport
                        frm1 = New FRM_ModSupport(ap.Index, ap.StageNo, ap.DSindex, IsCustomBMP)
                        frm1.Dispose()
                    End If
                Case 10
                    '**Call support brace data form
                    If Vb0 Then
                        Dim frm1 As FRM_ModSupport
                        frm1 = New FRM_ModSupport(ap.Index, ap.StageNo, ap.DSindex, IsCustomBMP)
                        frm1.Dispose()
                    End If
                Case 11
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                    End If
                Case 12
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                    End If
                Case 13
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                    End If
                Case 14
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                    End If
                ' WLindex is used here without the clamp applied to IsMainWall, so a section-level
                ' warning with -1 would index MyWall(-1).
                Case 17
                    DS(ap.DSindex).MyWall(ap.WLindex).DFRP = CDbl(ap.ValueRec)
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                        frm1.ShowDialog(Nothing)
                    End If
                    ap.IsResolved = True
                Case 18
                    DS(ap.DSindex).MyWall(ap.WLindex).DFR = CDbl(ap.ValueRec)
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                        frm1.ShowDialog(Nothing)
                    End If
                    ap.IsResolved = True
                ' For the soil cases, ap.Index selects the layer in SL. This case shows the soil
                ' form modally and disposes it afterwards.
                Case 19
                    SL(ap.Index).RankinePassiveCoefficient = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                        frm1.Dispose()
                    End If
                    ap.IsResolved = True
                ' Cases 26, 27 and 29 all write FrictionAngle, differing only in which warning
                ' triggers them.
                Case 26
                    SL(ap.Index).FrictionAngle = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 27
                    SL(ap.Index).FrictionAngle = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                ' This case changes no soil value, yet it still marks the warning resolved.
                Case 28
                    '**Call soil data form
                    If Vb0 Then
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 29
                    SL(ap.Index).FrictionAngle = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                ' ValueRec is ignored here. The peak value is replaced by the layer's own
                ' ConstantVolumeFrictionAngle.
                Case 30
                    SL(ap.Index).FRpeak = SL(ap.Index).ConstantVolumeFrictionAngle
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 31
                    SL(ap.Index).Cohesion = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 32
                    SL(ap.Index).Cohesion = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                ' Cases 33 and 34 both write UndrainedShearStrength from ValueRec.
                Case 33
                    SL(ap.Index).UndrainedShearStrength = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 34
                    SL(ap.Index).UndrainedShearStrength = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                ' Cases 35 to 50 alternate: odd ids write UnitWeightTotal and even ids write
                ' UnitWeightDry. In cases 35, 36, 37, 39, 44 and 47 the soil form is constructed,
                ' but ShowDialog is not called.
                Case 35
                    SL(ap.Index).UnitWeightTotal = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                    End If
                    ap.IsResolved = True
                Case 36
                    SL(ap.Index).UnitWeightDry = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                    End If
                    ap.IsResolved = True
                Case 37
                    SL(ap.Index).UnitWeightTotal = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                    End If
                    ap.IsResolved = True
                Case 38
                    SL(ap.Index).UnitWeightDry = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 39
                    SL(ap.Index).UnitWeightTotal = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                    End If
                    ap.IsResolved = True
                Case 40
                    SL(ap.Index).UnitWeightDry = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 41
                    SL(ap.Index).UnitWeightTotal = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 42
                    SL(ap.Index).UnitWeightDry = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 43
                    SL(ap.Index).UnitWeightTotal = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 44
                    SL(ap.Index).UnitWeightDry = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                    End If
                    ap.IsResolved = True
                Case 45
                    SL(ap.Index).UnitWeightTotal = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 46
                    SL(ap.Index).UnitWeightDry = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 47
                    SL(ap.Index).UnitWeightTotal = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                    End If
                    ap.IsResolved = True
                Case 48
                    SL(ap.Index).UnitWeightDry = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 49
                    SL(ap.Index).UnitWeightTotal = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                Case 50
                    SL(ap.Index).UnitWeightDry = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                ' MinSh takes the parsed ValueRec like the other soil cases, and the form is shown
                ' when Vb0 is set.
                Case 51
                    SL(ap.Index).MinSh = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                ' Only the stage given by ap.StageNo changes. The wall loop runs from 1 to
                ' GetNumberOfWalls, so walls are numbered from 1 here.
                Case 53
                    '**Apply Ka Multiplier to all postions all stages for a wall
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).Drive_Ka_Mult = CDbl(ap.ValueRec)
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).Drive_Ka_Mult = CDbl(ap.ValueRec)
                        Next
                    End If
                    ap.IsResolved = True
                ' Same as Case 53: the Drive_Ka_Mult value goes to the named wall, or to every
                ' wall when no wall above 0 is named.
                Case 54
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).Drive_Ka_Mult = CDbl(ap.ValueRec)
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).Drive_Ka_Mult = CDbl(ap.ValueRec)
                        Next
                    End If
                    ap.IsResolved = True
                ' Same wall rule as Case 53, applied to Drive_Ka_Htri.
                Case 55
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).Drive_Ka_Htri = CDbl(ap.ValueRec)
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).Drive_Ka_Htri = CDbl(ap.ValueRec)
                        Next
                    End If
                    ap.IsResolved = True
                ' Same wall rule as Case 53, applied to Drive_Ka_HtriBot.
                Case 56
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).Drive_Ka_HtriBot = CDbl(ap.ValueRec)
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).Drive_Ka_HtriBot = CDbl(ap.ValueRec)
                        Next
                    End If
                    ap.IsResolved = True
                ' Cases 57 and 58 repeat Case 53's Drive_Ka_Mult update.
                Case 57
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).Drive_Ka_Mult = CDbl(ap.ValueRec)
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).Drive_Ka_Mult = CDbl(ap.ValueRec)
                        Next
                    End If
                    ap.IsResolved = True
                Case 58
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).Drive_Ka_Mult = CDbl(ap.ValueRec)
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).Drive_Ka_Mult = CDbl(ap.ValueRec)
                        Next
                    End If
                    ap.IsResolved = True
                ' ValueRec is not used. DriveMethod is set to the fixed value 2, with the same
                ' wall rule as Case 53.
                Case 60
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).DriveMethod = 2
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).DriveMethod = 2
                        Next
                    End If
                    ap.IsResolved = True
                ' Field l is set to the fixed value 1, not to ValueRec.
                Case 62
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).l = 1
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).l = 1
                        Next
                    End If
                    ap.IsResolved = True
                ' Resist_Ko_M takes the parsed ValueRec under the same wall rule as Case 53.
                Case 63
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).Resist_Ko_M = CDbl(ap.ValueRec)
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).Resist_Ko_M = CDbl(ap.ValueRec)
                        Next
                    End If
                    ap.IsResolved = True
                ' Resist_KpDIV takes the parsed ValueRec under the same wall rule as Case 53.
                Case 64
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).Resist_KpDIV = CDbl(ap.ValueRec)
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).Resist_KpDIV = CDbl(ap.ValueRec)
                        Next
                    End If
                    ap.IsResolved = True
                ' Entry 1 is always set first. With more than one wall, the loop starts at 0 and
                ' also sets entry 0, so it covers one more entry than the wall loops, which start
                ' at 1.
                Case 65
                    DS(ap.DSindex).Water(1, ap.StageNo).Mode = 2
                    If DS(ap.DSindex).GetNumberOfWalls > 1 Then
                        For i = 0 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Water(i, ap.StageNo).Mode = 2
                        Next
                    End If
                    ap.IsResolved = True
                ' Clough_Factors is switched on under the same wall rule as Case 53, without
                ' reading ValueRec.
                Case 66
                    DS(ap.DSindex).Walls(IsMainWall).Stages(ap.StageNo).Clough_Factors = True
                    If IsRightWall < 1 Then
                        For i = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(i).Stages(ap.StageNo).Clough_Factors = True
                        Next
                    End If
                    ap.IsResolved = True
                ' Only the section's IsDesignCheckPassed flag is set. Unlike its neighbours, this
                ' case leaves ap.IsResolved False.
                Case 67
                    DS(ap.DSindex).IsDesignCheckPassed = True
                ' CInt rounds halves to the nearest even integer, so "4.5" gives 4 and "5.5" gives
                ' 6.
                Case 69
                    DS(ap.DSindex).MyWall(ap.WLindex).Nd = CInt(ap.ValueRec)
                    ap.IsResolved = True
                Case 70
                    DS(ap.DSindex).MyWall(ap.WLindex).Nd = CInt(ap.ValueRec)
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                    End If
                    ap.IsResolved = True
                ' After Nd is set, ReferenceDepth becomes L divided by Nd, rounded to two places.
                ' For example, L 10 and Nd 3 give 3.33.
                Case 71
                    DS(ap.DSindex).MyWall(Math.Max(ap.WLindex, 1)).Nd = CInt(ap.ValueRec)
                    Dim spacing As Double = Math.Round(DS(ap.DSindex).MyWall(Math.Max(ap.WLindex, 1)).L / DS(ap.DSindex).MyWall(Math.Max(ap.WLindex, 1)).Nd, 2)
                    DS(ap.DSindex).ReferenceDepth = spacing
                    If Vb0 Then
                        Dim frm1 As Object
                        frm1.ShowDialog(Nothing)
                    End If
                    ap.IsResolved = True
                ' Nd goes to Walls(1), and also to Walls(0) when UseRightWall is set. The spacing,
                ' however, is read through MyWall at the clamped WLindex.
                Case 72
                    DS(ap.DSindex).Walls(1).MyWall.Nd = CInt(ap.ValueRec)
                    If DS(ap.DSindex).UseRightWall Then DS(ap.DSindex).Walls(0).MyWall.Nd = CInt(ap.ValueRec)
                    Dim spacing As Double = Math.Round(DS(ap.DSindex).MyWall(Math.Max(ap.WLindex, 1)).L / DS(ap.DSindex).MyWall(Math.Max(ap.WLindex, 1)).Nd, 2)
                    DS(ap.DSindex).ReferenceDepth = spacing
                    ap.IsResolved = True
                ' Same update as Case 72.
                Case 73
                    DS(ap.DSindex).Walls(1).MyWall.Nd = CInt(ap.ValueRec)
                    If DS(ap.DSindex).UseRightWall Then DS(ap.DSindex).Walls(0).MyWall.Nd = CInt(ap.ValueRec)
                    Dim spacing As Double = Math.Round(DS(ap.DSindex).MyWall(Math.Max(ap.WLindex, 1)).L / DS(ap.DSindex).MyWall(Math.Max(ap.WLindex, 1)).Nd, 2)
                    DS(ap.DSindex).ReferenceDepth = spacing
                    ap.IsResolved = True
                ' PassiveCoefficientCv takes the parsed ValueRec. The soil form is constructed but
                ' not shown.
                Case 74
                    SL(ap.Index).PassiveCoefficientCv = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                    End If
                    ap.IsResolved = True
                ' RankinePassiveCoefficient takes the parsed ValueRec, as in Case 19, and the soil
                ' form is shown when Vb0 is set.
                Case 75
                    SL(ap.Index).RankinePassiveCoefficient = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                ' ActiveCoefficientCv takes the parsed ValueRec, and the soil form is shown when
                ' Vb0 is set.
                Case 76
                    SL(ap.Index).ActiveCoefficientCv = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                ' RankineActiveCoefficient takes the parsed ValueRec, and the soil form is shown
                ' when Vb0 is set.
                Case 77
                    SL(ap.Index).RankineActiveCoefficient = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call soil data form
                        Dim frm1 As SoilData
                        frm1 = New SoilData(ap.DSindex, ap.Index, Vb0)
                        frm1.ShowDialog()
                    End If
                    ap.IsResolved = True
                ' For the tieback cases, ap.Index selects the tieback in TB. The FRM_Tiebacks form
                ' is constructed with mode 1 but not shown. Cases 78 and 79 both write Dfix.
                Case 78
                    TB(ap.Index).Dfix = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call tieback data form
                        Dim frm1 As Object
                        frm1 = New FRM_Tiebacks(1, ap.DSindex, ap.Index)
                    End If
                    ap.IsResolved = True
                Case 79
                    TB(ap.Index).Dfix = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call tieback data form
                        Dim frm1 As Object
                        frm1 = New FRM_Tiebacks(1, ap.DSindex, ap.Index)
                    End If
                    ap.IsResolved = True
                ' Cases 80 and 81 both write GeoSafetyFactor to the tieback at ap.Index.
                Case 80
                    TB(ap.Index).GeoSafetyFactor = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call tieback data form
                        Dim frm1 As Object
                        frm1 = New FRM_Tiebacks(1, ap.DSindex, ap.Index)
                    End If
                    ap.IsResolved = True
                Case 81
                    TB(ap.Index).GeoSafetyFactor = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call tieback data form
                        Dim frm1 As Object
                        frm1 = New FRM_Tiebacks(1, ap.DSindex, ap.Index)
                    End If
                    ap.IsResolved = True
                ' Cases 82 and 83 both write AllSTR to the tieback at ap.Index.
                Case 82
                    TB(ap.Index).AllSTR = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call tieback data form
                        Dim frm1 As Object
                        frm1 = New FRM_Tiebacks(1, ap.DSindex, ap.Index)
                    End If
                    ap.IsResolved = True
                Case 83
                    TB(ap.Index).AllSTR = CDbl(ap.ValueRec)
                    If Vb0 Then
                        '**Call tieback data form
                        Dim frm1 As Object
                        frm1 = New FRM_Tiebacks(1, ap.DSindex, ap.Index)
                    End If
                    ap.IsResolved = True
                ' ap.Index selects an entry in the section's Supports2 list, and Lfree takes the
                ' parsed ValueRec.
                Case 84
                    DS(ap.DSindex).Supports2(ap.Index).Lfree = CDbl(ap.ValueRec)
                    If Vb0 Then
                        Dim FrameB As Object
                        FrameB = New FRM_ModSupport(ap.Index, ap.StageNo, ap.DSindex, IsCustomBMP)
                    End If
                    ap.IsResolved = True
                ' Listing these ids has the same effect as leaving them out: no change, and
                ' IsResolved stays False.
                Case 88, 89, 90, 91, 92

                ' Sets UseWallAxial on every wall for every stage from 1 to GetNumberOfStages,
                ' ignoring ap.StageNo and ap.WLindex. IsResolved is not set.
                Case 98
                    For i = 1 To DS(ap.DSindex).GetNumberOfStages
                        For ii = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(ii).Stages(i).UseWallAxial = True
                        Next
                    Next

                ' Writes the fixed values fp = 2 and fq = 97 to every wall and stage of the
                ' section, without reading ValueRec. IsResolved is not set.
                Case 99
                    For i = 1 To DS(ap.DSindex).GetNumberOfStages
                        For ii = 1 To DS(ap.DSindex).GetNumberOfWalls
                            DS(ap.DSindex).Walls(ii).Stages(i).fp = 2
                            DS(ap.DSindex).Walls(ii).Stages(i).fq = 97
                        Next
                    Next

            End Select

            ' No case assigns Answer, so the function returns False on every path. The effect of a
            ' case shows only in the edited model and in ap.IsResolved.
            Return Answer
        End Function
    End Class
End Module
