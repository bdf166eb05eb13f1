Option Strict Off
Option Explicit On

Partial Module BeamDrawing
    Partial Public Class WallElement
        ''' <summary>
        ''' Builds a stage label for one wall element, splits a base wall's analysis results among
        ''' the detail wall elements that overlap it, scales stored result columns, finds the
        ''' governing stations for design, and matches stages that share a wall property.
        ''' Per-element result arrays (MomentI, MomentJ, ShearI, ShearJ, AxialForce) are indexed
        ''' (station, stage). IsActive and WallProperty are indexed by stage.
        ''' DistributeBaseWallMomentsToElements writes those arrays from the base wall's results,
        ''' and Redesign_WallElement_DetCritical reads them back to find the governing stations. For
        ''' the label, stage 0 uses the anchor's active flag, and later stages compare this
        ''' element's state with the previous stage. Only a stage where the element becomes active,
        ''' becomes inactive, or stays active but changes property gets text.
        ''' </summary>
        Function Get_StageTreeText(ByRef ResIndex As Integer, ByRef StageIndex As Integer, ByRef CompartmentIndex As Integer, ByRef RES() As SummaryTableBuilder.DesignSection, ByRef Wall() As WallDesign.Wall) As String
            Dim StrText = ""
            ' Stage 0 has no previous stage to compare with, so it is labelled whenever the anchor
            ' at CompartmentIndex in RES(ResIndex) is active at stage 0.
            If StageIndex = 0 Then
                If Not RES(ResIndex).Anchors(CompartmentIndex).IsActive(StageIndex) Then Return ""
                StrText = "(" & CompartmentIndex & ")  Tăng từng đoạn -  Lỗ " & Name & " - Vật liệu " & Wall(WallProperty(StageIndex)).Name
                ' WallIndex -1 returns the label with no suffix. Values 0 and 1 append a suffix
                ' that names the first or second wall of RES(ResIndex). Any other value leaves the
                ' label as built.
                Select Case WallIndex
                    Case -1
                        Return StrText
                    Case 0
                        StrText = StrText & " - Tăng tầng đáy - Tầng " & RES(ResIndex).Walls(0).MyWall.Name
                    Case 1
                        StrText = StrText & " - Hạ tầng - Tầng " & RES(ResIndex).Walls(1).MyWall.Name
                End Select
            Else
                StrText = ""
                ' A label is produced only when the active flag differs from the previous stage. A
                ' stage with the same flag and the same property falls through with StrText still
                ' empty.
                If IsActive(StageIndex) <> IsActive(StageIndex - 1) Then
                    If IsActive(StageIndex) = True Then
                        StrText = "(" & CompartmentIndex & ")  Tăng từng đoạn -  Lỗ " & Name & " - Vật liệu " & Wall(WallProperty(StageIndex)).Name
                        Select Case WallIndex
                            Case -1
                                Return StrText
                            Case 0
                                StrText = StrText & " - Tăng tầng đáy - Tầng " & RES(ResIndex).Walls(0).MyWall.Name
                            Case 1
                                StrText = StrText & " - Hạ tầng - Tầng " & RES(ResIndex).Walls(1).MyWall.Name
                        End Select

                    Else
                        ' A removal label carries no material name, because the element has no
                        ' active property at this stage.
                        StrText = "-Giảm tiết diện - (" & CompartmentIndex & ") Lỗ " & Name
                        Select Case WallIndex
                            Case -1
                                Return StrText
                            Case 0
                                StrText = StrText & " - Tầng đáy "
                            Case 1
                                StrText = StrText & " - Tầng "
                        End Select
                    End If
                ElseIf IsActive(StageIndex) = True AndAlso WallProperty(StageIndex) <> WallProperty(StageIndex - 1) Then
                    ' Reached only when the element stays active but WallProperty differs from the
                    ' previous stage. The new material name comes from
                    ' Wall(WallProperty(StageIndex)).
                    StrText = "-Thay đổi vật liệu - " & "(" & CompartmentIndex & ")  Lỗ" & Name & " - Vật liệu " & Wall(WallProperty(StageIndex)).Name
                    Select Case WallIndex
                        Case -1
                            Return StrText
                        Case 0
                            StrText = StrText & " - Sàn "
                        Case 1
                            StrText = StrText & " - Tường "
                    End Select
                End If
            End If
            If Not StrText = "" Then Return StrText
        End Function
        ''' <summary>
        ''' Splits the base wall's results at each base station among the overlapping parts in
        ''' proportion to stiffness: flexural stiffness FiModLoss·d³/12 for moment and shear, and
        ''' axial stiffness FiModLoss·d for pressure. The parts are the base wall and the active
        ''' detail elements on WallIndex. Elements receive their share scaled by PropertyRatio, then
        ''' the base wall's own results are overwritten with its share. The stiffness sums and
        ''' ratios are computed once per call for the given StageIndex.
        ''' </summary>
        Sub DistributeBaseWallMomentsToElements(ByRef BaseWall As WallAnalysis.WallSolver, ByRef WallIndex As Integer, ByRef DetailElements As List(Of WallElement), ByRef Wall() As WallDesign.Wall, ByRef StageIndex As Integer, ByRef unitSystem As ProjectInfoHelper.ProjectInfo2, ByRef bIncludeM As Boolean, ByRef bIncludeF As Boolean, ByRef RES As SummaryTableBuilder.DesignSection, ByRef CACC As CountryLookup.ProjectModel)
            Dim adj_M_toElem(,), adj_M_toBT(,) As Double
            Dim FiTranLoss(,) As Integer
            Dim Top_LeftLimitWall(), Bottom_LeftLimitWall() As Double
            Dim CompartmentTypeAfterChanging() As Integer
            Dim tmp_MI(), tmp_vi() As Double
            Dim Wall_PhiModLoss As Double
            Dim tmp_d_tb_BaseWall, tmp_s_tb_BaseWall As Double
            Dim tmp_LTCB, tmp_LTCBT, tmp_CorrectionFactor As Double
            Dim tmp_MatName As String
            Dim tmp_FiModLoss(), tmp_d_tb_detail_element(), tmp_s_tb_detail_element() As Double
            Dim tmp_Text() As String
            Dim I, J, imax, jmax, iCount As Integer
            Dim tmp_Str As String
            Dim stmp_Text$ = "Mixing units in wall fiber material and concrete material"
            jmax = DetailElements.Count - 1
            imax = BaseWall.RES.EL.GetUpperBound(0)
            ReDim adj_M_toElem(imax, jmax), adj_M_toBT(imax, jmax), FiTranLoss(imax, jmax)
            ReDim tmp_MI(imax), tmp_vi(imax)
            ReDim tmp_FiModLoss(jmax), tmp_d_tb_detail_element(jmax), tmp_s_tb_detail_element(jmax), tmp_Text(jmax)
            ReDim Top_LeftLimitWall(imax), Bottom_LeftLimitWall(imax), CompartmentTypeAfterChanging(imax)
            Dim tmp_SectionIndex As Integer
            Dim PropertyRatio As Double
            Dim BaseWallSection As WallDesign.Wall = RES.GetWallSection(WallIndex, CACC)
            SlopeStability.WINPARA_SetDefaultWallMaterial(BaseWallSection, WallIndex, tmp_MatName, Wall_PhiModLoss, CACC.Concrete, CACC.Steel, RES.ShapeType, CACC.StructuralMaterials, CACC.RebarSteel)
            BaseWallSection = RES.GetWallSection(WallIndex, CACC)
            ' Thickness d comes from PAR_GEN_WALL_TH. The base wall's modulus factor is
            ' Wall_PhiModLoss, filled by the material-default call just above.
            tmp_d_tb_BaseWall = SlopeStability.PAR_GEN_WALL_TH(BaseWallSection, Wall_PhiModLoss, unitSystem.UnitSystem, unitSystem, tmp_Str, stmp_Text, False, RES.ShapeType, RES.Walls(WallIndex).MyWall, CACC, RES.UseLimitState)
            ' Second moment per unit width d³/12. For example, d = 0.8 gives 0.512/12 ≈ 0.04267,
            ' and d = 0.5 gives 0.125/12 ≈ 0.01042.
            tmp_s_tb_BaseWall = tmp_d_tb_BaseWall ^ 3 / 12
            ' Thickness and modulus are computed for every active element, including elements
            ' whose WallIndex differs. Only matching elements are used in the sums below.
            For I = 0 To jmax
                If DetailElements(I).IsActive(StageIndex) Then
                    SlopeStability.WINPARA_SetDefaultWallMaterial(Wall(DetailElements(I).WallProperty(StageIndex)), WallIndex, tmp_Text(I), tmp_FiModLoss(I), CACC.Concrete, CACC.Steel, RES.ShapeType, CACC.StructuralMaterials, CACC.RebarSteel)
                    tmp_d_tb_detail_element(I) = SlopeStability.PAR_GEN_WALL_TH(Wall(DetailElements(I).WallProperty(StageIndex)), tmp_FiModLoss(I), unitSystem.UnitSystem, unitSystem, tmp_Str, stmp_Text, False, RES.ShapeType, RES.Walls(WallIndex).MyWall, CACC, RES.UseLimitState)
                    tmp_s_tb_detail_element(I) = tmp_d_tb_detail_element(I) ^ 3 / 12
                End If
            Next

            '''Xác định tỉ lệ phân bổ-------------------------------
            For J = 0 To jmax
                ' Each matching element adds its stiffnesses to tmp_MI and tmp_vi at stations
                ' between its Bottom and Top. Scanning by index, a station at or below Top is
                ' added and flagged. The first station below Bottom has its addition undone, is
                ' unflagged, and stops the scan. This assumes elevations fall as the index rises.
                If DetailElements(J).IsActive(StageIndex) And DetailElements(J).WallIndex = WallIndex Then
                    tmp_LTCB = tmp_FiModLoss(J) * tmp_s_tb_detail_element(J)
                    tmp_LTCBT = tmp_FiModLoss(J) * tmp_d_tb_detail_element(J)
                    For I = 0 To imax
                        If BaseWall.RES.EL(I) <= DetailElements(J).Top Then
                            tmp_MI(I) += tmp_LTCB
                            tmp_vi(I) += tmp_LTCBT
                            FiTranLoss(I, J) = 1
                        End If
                        If BaseWall.RES.EL(I) < DetailElements(J).Bottom Then
                            tmp_MI(I) += -tmp_LTCB
                            tmp_vi(I) += -tmp_LTCBT
                            FiTranLoss(I, J) = 0
                            Exit For
                        End If
                    Next
                End If
            Next

            ' Applies the same add-then-undo scan to the base wall over the range from RES.Top
            ' down to RES.Top − RES.L. Its flags go into CompartmentTypeAfterChanging.
            If RES.BaseWallIsActive(WallIndex, StageIndex) Then
                tmp_CorrectionFactor = BaseWall.RES.Top - BaseWall.RES.L
                tmp_LTCB = Wall_PhiModLoss * tmp_s_tb_BaseWall
                tmp_LTCBT = Wall_PhiModLoss * tmp_d_tb_BaseWall
                For I = 0 To imax
                    If BaseWall.RES.EL(I) <= BaseWall.RES.Top Then
                        tmp_MI(I) += tmp_LTCB
                        tmp_vi(I) += tmp_LTCBT
                        CompartmentTypeAfterChanging(I) = 1
                    End If
                    If BaseWall.RES.EL(I) < tmp_CorrectionFactor Then
                        tmp_MI(I) += -tmp_LTCB
                        tmp_vi(I) += -tmp_LTCBT
                        CompartmentTypeAfterChanging(I) = 0
                        Exit For
                    End If
                Next
            End If
            '''Phân bổ nội lực từ vách lỏng sang các entity
            If RES.BaseWallIsActive(WallIndex, StageIndex) Then
                ' The base wall's share is its stiffness over the station total. With equal
                ' modulus, a base d = 0.8 and one element d = 0.5 give 0.04267 / (0.04267 +
                ' 0.01042) ≈ 0.804 to the base, and the element gets ≈ 0.196. A station with a
                ' zero total or no flag keeps a share of 0.
                If bIncludeM = True Then
                    tmp_LTCB = Wall_PhiModLoss * tmp_s_tb_BaseWall
                    For I = 0 To imax
                        If tmp_MI(I) > 0 And CompartmentTypeAfterChanging(I) = 1 Then
                            Top_LeftLimitWall(I) = tmp_LTCB / tmp_MI(I)
                        End If
                    Next
                End If
                If bIncludeF = True Then
                    tmp_LTCBT = Wall_PhiModLoss * tmp_d_tb_BaseWall
                    For I = 0 To imax
                        If tmp_vi(I) > 0 And CompartmentTypeAfterChanging(I) = 1 Then
                            Bottom_LeftLimitWall(I) = tmp_LTCBT / tmp_vi(I)
                        End If
                    Next
                End If
            End If
            ' Element shares use the same totals, so at any station the shares of the base wall
            ' and the overlapping elements add up to 1. adj_M_toElem drives moment and shear, and
            ' adj_M_toBT drives axial force.
            For J = 0 To jmax
                If DetailElements(J).IsActive(StageIndex) And DetailElements(J).WallIndex = WallIndex Then
                    If bIncludeM = True Then
                        tmp_LTCB = tmp_FiModLoss(J) * tmp_s_tb_detail_element(J)
                        For I = 0 To imax
                            If tmp_MI(I) > 0 And FiTranLoss(I, J) = 1 Then
                                adj_M_toElem(I, J) = tmp_LTCB / tmp_MI(I)
                            End If
                        Next
                    End If
                    If bIncludeF = True Then
                        tmp_LTCBT = tmp_FiModLoss(J) * tmp_d_tb_detail_element(J)
                        For I = 0 To imax
                            If tmp_vi(I) > 0 And FiTranLoss(I, J) = 1 Then
                                adj_M_toBT(I, J) = tmp_LTCBT / tmp_vi(I)
                            End If
                        Next
                    End If
                End If
            Next
            For J = 0 To jmax
                If DetailElements(J).IsActive(StageIndex) And DetailElements(J).WallIndex = WallIndex Then
                    ' Element station k maps to base station tmp_SectionIndex + k, where
                    ' tmp_SectionIndex is the index Find_iAtEL returns for the element's Top.
                    ' iCount + 1 stations are copied.
                    tmp_SectionIndex = Find_iAtEL(BaseWall, DetailElements(J).Top)
                    iCount = DetailElements(J).Elevations.GetUpperBound(0)
                    ' The transferred value is also scaled by the element property's S over the
                    ' base wall's Spacing. For example, S = 1.0 with Spacing = 2.0 halves the
                    ' element's share.
                    PropertyRatio = Wall(DetailElements(J).WallProperty(StageIndex)).S / BaseWall.Spacing    'Hệ số điều chỉnh nội lực khi tiết diện để lại thay đổi
                    ' An exception anywhere in the copy is swallowed. Values written for this
                    ' element before the exception stay, and the loop moves on to the next
                    ' element.
                    Try
                        If bIncludeM Then
                            For I = tmp_SectionIndex To tmp_SectionIndex + iCount
                                DetailElements(J).MomentI(I - tmp_SectionIndex, StageIndex) = BaseWall.RES.Moment(I, StageIndex) * adj_M_toElem(I, J) * PropertyRatio
                                DetailElements(J).MomentJ(I - tmp_SectionIndex, StageIndex) = DetailElements(J).MomentI(I - tmp_SectionIndex, StageIndex)
                                DetailElements(J).ShearI(I - tmp_SectionIndex, StageIndex) = BaseWall.RES.ShearI(I, StageIndex) * adj_M_toElem(I, J) * PropertyRatio
                                DetailElements(J).ShearJ(I - tmp_SectionIndex, StageIndex) = BaseWall.RES.ShearJ(I, StageIndex) * adj_M_toElem(I, J) * PropertyRatio
                            Next
                        End If
                        If bIncludeF Then
                            For I = tmp_SectionIndex To tmp_SectionIndex + iCount
                                DetailElements(J).AxialForce(I - tmp_SectionIndex, StageIndex) = BaseWall.RES.Pressure(I, StageIndex) * adj_M_toBT(I, J) * PropertyRatio
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Next

            '''Điều chỉnh nội lực trong vách để lại
            If bIncludeM Then
                ' Runs after all elements have read BaseWall.RES. Doing this earlier would hand
                ' elements an already-reduced base value.
                For I = 0 To imax
                    ' Stations outside the base wall's range, where CompartmentTypeAfterChanging
                    ' is 0, become zero. If the base wall is inactive at this stage, every flag
                    ' and share is 0, so all its moments and shears are zeroed.
                    BaseWall.RES.Moment(I, StageIndex) = CompartmentTypeAfterChanging(I) * BaseWall.RES.Moment(I, StageIndex) * Top_LeftLimitWall(I)
                    BaseWall.RES.ShearI(I, StageIndex) = CompartmentTypeAfterChanging(I) * BaseWall.RES.ShearI(I, StageIndex) * Top_LeftLimitWall(I)
                    BaseWall.RES.ShearJ(I, StageIndex) = CompartmentTypeAfterChanging(I) * BaseWall.RES.ShearJ(I, StageIndex) * Top_LeftLimitWall(I)
                Next
            End If
            If bIncludeF Then
                For I = 0 To imax
                    ' Pressure is treated the same way, using the axial-stiffness share
                    ' Bottom_LeftLimitWall.
                    BaseWall.RES.Pressure(I, StageIndex) = CompartmentTypeAfterChanging(I) * BaseWall.RES.Pressure(I, StageIndex) * Bottom_LeftLimitWall(I)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Multiplies the MomentI and MomentJ values in column WallDirection by RmvMoment for every
        ''' row. Any exception is swallowed.
        ''' </summary>
        Sub Multiply_WallM(ByRef Wall As WallElement, ByRef WallDirection As Integer, ByRef RmvMoment As Double)
            Try
                Dim m As Integer = Wall.MomentI.GetUpperBound(0)
                For i As Integer = 0 To m
                    Wall.MomentI(i, WallDirection) *= RmvMoment
                    Wall.MomentJ(i, WallDirection) *= RmvMoment
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Multiplies AxialGrid and AxialLoadJ in column WallDirection by RmvMoment. The row count
        ''' is taken from MomentI's upper bound, and any exception is swallowed.
        ''' </summary>
        Sub Multiply_WallHoop(ByRef Wall As WallElement, ByRef WallDirection As Integer, ByRef RmvMoment As Double)
            Try
                Dim m As Integer = Wall.MomentI.GetUpperBound(0)
                For i As Integer = 0 To m
                    Wall.AxialGrid(i, WallDirection) *= RmvMoment
                    Wall.AxialLoadJ(i, WallDirection) *= RmvMoment
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Multiplies ShearI and ShearJ in column WallDirection by RmvMoment. The row count comes
        ''' from ShearI, and any exception is swallowed.
        ''' </summary>
        Sub Multiply_WallV(ByRef Wall As WallElement, ByRef WallDirection As Integer, ByRef RmvMoment As Double)
            Try
                Dim m As Integer = Wall.ShearI.GetUpperBound(0)
                For i As Integer = 0 To m
                    Wall.ShearI(i, WallDirection) *= RmvMoment
                    Wall.ShearJ(i, WallDirection) *= RmvMoment
                Next
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Chooses the governing station and stage for positive and negative moment. The winner is
        ''' the one with the largest |moment| over ModulusTop (for moment ≥ 0) or over
        ''' StiffnessMatrix (for moment &lt; 0). The search covers active stages and only stations
        ''' inside that stage's active wall window. Results are returned through the ByRef outputs
        ''' along with the axial force at that station and whether the governing property is
        ''' reinforced concrete.
        ''' </summary>
        Sub Redesign_WallElement_DetCritical(ByRef DetailElements As List(Of StageListHelpers.StageSettings), ByRef WallMaxF As Double, ByRef WallMaxM As Double, ByRef WallNL_CatV As Double, ByRef WallNL_CatU As Double, ByRef WallMaxMRatio As Double, ByRef WallMaxFRatio As Double, ByRef iMaxM As Integer, ByRef iMaxF As Integer, ByRef MaxMStageIndex As Integer, ByRef MaxFStageIndex As Integer, ByRef MaxMAtEntityIsRC As Boolean, ByRef MaxFAtEntityIsRC As Boolean, ByRef EntityWallPropertyIndexMaxM As Integer, ByRef EntityWallPropertyIndexMaxF As Integer, ByRef Wall() As WallDesign.Wall, ByRef unitSystem As ProjectInfoHelper.ProjectInfo2)
            Dim I, J As Integer
            Dim Ratio As Double
            Dim tmp_WallNL_CatU, tmp_WallNL_CatV As Double
            Dim tmp_NL_CatU, tmp_NL_CatV As Double
            Dim tmp_StageIndexMaxM, tmp_StageIndexMaxF As Integer
            Dim tmp_iMaxM, tmp_iMaxF As Integer
            Dim MaxM_Ratio As Double
            Dim MaxF_Ratio As Double
            Dim minDetailElementsStagesCount = DetailElements.Count - 1
            Dim minLayerCount = Elevations.GetUpperBound(0)
            Ratio = 0
            For I = 0 To minDetailElementsStagesCount
                If IsActive(I) Then
                    For J = 0 To minLayerCount
                        ' A station counts only when WallBottomActive ≤ elevation ≤ WallTopActive
                        ' for that stage.
                        If Not Elevations(J) > DetailElements(I).WallTopActive AndAlso
                        Not Elevations(J) < DetailElements(I).WallBottomActive Then
                            ' MaxM_Ratio starts at 0, so a station is recorded only when its ratio
                            ' is strictly greater. Zero moments are never picked in this pass. For
                            ' example, M = 120 with ModulusTop = 0.04 gives 3000, and M = 90 with
                            ' ModulusTop = 0.02 gives 4500. The second station governs despite its
                            ' smaller moment.
                            If ModulusTop(J, I) <> 0 And MomentI(J, I) >= 0 Then
                                Ratio = Math.Abs(MomentI(J, I) / ModulusTop(J, I))
                                If Ratio > MaxM_Ratio Then
                                    MaxM_Ratio = Ratio
                                    tmp_iMaxM = J
                                    tmp_StageIndexMaxM = I
                                    tmp_NL_CatU = AxialForce(J, I)
                                    tmp_WallNL_CatU = MomentI(J, I)
                                End If
                            End If
                            If ModulusTop(J, I) <> 0 And MomentJ(J, I) >= 0 Then
                                Ratio = Math.Abs(MomentJ(J, I) / ModulusTop(J, I))
                                If Ratio > MaxM_Ratio Then
                                    MaxM_Ratio = Ratio
                                    tmp_iMaxM = J
                                    tmp_StageIndexMaxM = I
                                    tmp_NL_CatU = AxialForce(J, I)
                                    tmp_WallNL_CatU = MomentJ(J, I)
                                End If
                            End If
                            ' Negative moments are ranked against StiffnessMatrix instead of
                            ' ModulusTop, and are tracked in separate variables.
                            If StiffnessMatrix(J, I) <> 0 And MomentI(J, I) < 0 Then
                                Ratio = Math.Abs(MomentI(J, I) / StiffnessMatrix(J, I))
                                If Ratio > MaxF_Ratio Then
                                    MaxF_Ratio = Ratio
                                    tmp_iMaxF = J
                                    tmp_StageIndexMaxF = I
                                    tmp_NL_CatV = AxialForce(J, I)
                                    tmp_WallNL_CatV = MomentI(J, I)
                                End If
                            End If
                            If StiffnessMatrix(J, I) <> 0 And MomentJ(J, I) < 0 Then
                                Ratio = Math.Abs(MomentJ(J, I) / StiffnessMatrix(J, I))
                                If Ratio > MaxF_Ratio Then
                                    MaxF_Ratio = Ratio
                                    tmp_iMaxF = J
                                    tmp_StageIndexMaxF = I
                                    tmp_NL_CatV = AxialForce(J, I)
                                    tmp_WallNL_CatV = MomentJ(J, I)
                                End If
                            End If
                        End If
                    Next
                End If
            Next
            ' The second pass handles stations whose divisor is 0 and so were skipped above. Such
            ' a station replaces the pick when its moment is larger (positive side) or more
            ' negative (negative side) than the moment chosen so far. Stations with a nonzero
            ' divisor are not compared here.
            For I = 0 To minDetailElementsStagesCount
                If IsActive(I) Then
                    For J = 0 To minLayerCount
                        If Not Elevations(J) > DetailElements(I).WallTopActive AndAlso
                        Not Elevations(J) < DetailElements(I).WallBottomActive Then
                            If ModulusTop(J, I) = 0 AndAlso MomentI(J, I) > tmp_WallNL_CatU Then
                                tmp_iMaxM = J
                                tmp_StageIndexMaxM = I
                                tmp_NL_CatU = AxialForce(J, I)
                                tmp_WallNL_CatU = MomentI(J, I)
                            End If
                            If StiffnessMatrix(J, I) = 0 AndAlso MomentI(J, I) < tmp_WallNL_CatV Then
                                tmp_iMaxF = J
                                tmp_StageIndexMaxF = I
                                tmp_NL_CatV = AxialForce(J, I)
                                tmp_WallNL_CatV = MomentI(J, I)
                            End If
                            If ModulusTop(J, I) = 0 AndAlso MomentJ(J, I) > tmp_WallNL_CatU Then
                                tmp_iMaxM = J
                                tmp_StageIndexMaxM = I
                                tmp_NL_CatU = AxialForce(J, I)
                                tmp_WallNL_CatU = MomentJ(J, I)
                            End If
                            If StiffnessMatrix(J, I) = 0 AndAlso MomentJ(J, I) < tmp_WallNL_CatV Then
                                tmp_iMaxF = J
                                tmp_StageIndexMaxF = I
                                tmp_NL_CatV = AxialForce(J, I)
                                tmp_WallNL_CatV = MomentJ(J, I)
                            End If
                        End If
                    Next
                End If
            Next
            ' If neither pass recorded a station, the indices stay 0, so station 0 and stage 0 are
            ' reported. Moments are returned as absolute values.
            iMaxM = tmp_iMaxM
            MaxMStageIndex = tmp_StageIndexMaxM
            WallNL_CatU = tmp_NL_CatU
            WallMaxM = Math.Abs(tmp_WallNL_CatU)
            EntityWallPropertyIndexMaxM = WallProperty(tmp_StageIndexMaxM)
            MaxMAtEntityIsRC = WallDesign.WallUsesRConcrete(Wall(WallProperty(tmp_StageIndexMaxM)), True, Ratio, unitSystem)
            iMaxF = tmp_iMaxF
            MaxFStageIndex = tmp_StageIndexMaxF
            WallNL_CatV = tmp_NL_CatV
            WallMaxF = Math.Abs(tmp_WallNL_CatV)
            EntityWallPropertyIndexMaxF = WallProperty(tmp_StageIndexMaxF)
            MaxFAtEntityIsRC = WallDesign.WallUsesRConcrete(Wall(WallProperty(tmp_StageIndexMaxF)), True, Ratio, unitSystem)
        End Sub
        ''' <summary>
        ''' For each calculated design section in RES that has anchors, tests each anchor with
        ''' DetermineStagesWithSameProperties against this element. On a match, it appends a
        ''' CriticalMoment record holding the section index (Index), the anchor index (Count), and
        ''' the matching stages (Items).
        ''' </summary>
        Sub DetermineCriticalMomentsForStageProperty(ByRef CompartmentIndexWithMaxIntensity As Integer, ByRef RES() As SummaryTableBuilder.DesignSection, ByRef WallNL_CatU As Double, ByRef WallNL_CatV As Double)
            Dim IndexOfWant() As CriticalMoment
            Dim Want() As Integer
            Dim WantCnt As Integer = -1
            Dim I, J As Integer
            For J = 0 To RES.GetUpperBound(0)
                If RES(J).IsCalculated AndAlso RES(J).Anchors.Count <> 0 Then
                    For I = 0 To RES(J).Anchors.Count - 1
                        ' Want is shared across calls. It is passed to Array_Copy only when the
                        ' call returns True, so a list left from an earlier anchor is never
                        ' recorded for a failed one.
                        If DetermineStagesWithSameProperties(CompartmentIndexWithMaxIntensity, Me, RES(J).Anchors(I), Want) Then
                            WantCnt += 1
                            ReDim Preserve IndexOfWant(WantCnt)
                            IndexOfWant(WantCnt).Index = J
                            IndexOfWant(WantCnt).Count = I
                            GeometryHelpers.Array_Copy(Want, IndexOfWant(WantCnt).Items, -1)
                        End If
                    Next
                End If
            Next
        End Sub
        ''' <summary>
        ''' Collects the stages of DesignedEntity that are active and use the same property index
        ''' that WallEntity has at stage CompartmentIndexWithMaxIntensity. For example, with a
        ''' target property 5, IsActive = {T, T, F, T} and WallProperty = {5, 3, 5, 5}, StageList
        ''' becomes {0, 3}.
        ''' </summary>
        Function DetermineStagesWithSameProperties(ByRef CompartmentIndexWithMaxIntensity As Integer, ByRef WallEntity As WallElement, ByRef DesignedEntity As WallElement, ByRef StageList() As Integer) As Boolean
            Dim EntityPropIndex As Integer = WallEntity.WallProperty(CompartmentIndexWithMaxIntensity)
            Dim minStageCount As Integer = DesignedEntity.IsActive.GetUpperBound(0)
            Dim I, Cnt As Integer
            Cnt = -1
            For I = 0 To minStageCount
                If DesignedEntity.IsActive(I) Then
                    If DesignedEntity.WallProperty(I) = EntityPropIndex Then
                        Cnt += 1
                        ' StageList grows by one slot per match, so on return its length equals
                        ' the number of matches.
                        ReDim Preserve StageList(Cnt)
                        StageList(Cnt) = I
                    End If

                End If
            Next
            ' With no match, StageList is left as it came in and the function falls off its end,
            ' which yields False for a Boolean function.
            If Cnt >= 0 Then Return True

        End Function

    End Class

End Module
