' Works out the load factor for one line load and appends a trace of how it was chosen to a
' caller-supplied log string. The soil code settings first supply a larger and a smaller factor. A
' configured load combination may then force one of them. Otherwise the choice comes from the sign
' of Px, or from the load's X position against the last point of the design's left surface, and
' the value of ii reverses the rule. The result is divided by FcTsc when bHasP is set, and the
' trace is added to str.
Partial Module FootingLoadFactors


#Region "Load Factor"

    ''' <summary>
    ''' Every argument is ByRef, but this method itself assigns only str. The return value is the
    ''' chosen factor.
    ''' </summary>
    Public Function LoadFactor_LineLoad(ByRef n As Integer, ByRef Line As LineLoads.LineLoad, ByRef iLine As Integer,
                                    ByRef Load As SummaryTableBuilder.DesignSection, ByRef Design As StageListHelpers.StageSettings, ByRef Soil As SoilCodeDefaults.SoilCodeSet,
                                    ByRef SoilCaseCount As Integer, ByRef str As String, ByRef ii As Integer, ByRef bHasP As Boolean,
                                    ByRef FcTsc As Double, ByRef Tab As String) As Double

        Dim strLog As String
        Dim FactorMax As Double = BinaryResources.GetDouble(9)
        Dim indexMax As Integer = -1
        ' FactorMax and Min are handed to SetSoilCaseLoadFactors. Apart from the Else branch
        ' below, they otherwise keep this starting value.
        Dim Min As Double = BinaryResources.GetDouble(9), Factor As Double = BinaryResources.GetDouble(9)
        Dim LoadCombinationIndexUpperBound, iNode, LineStartPositionUpperBound As Integer, XLineStartPosition As Double

        '获取索引
        iNode = Math.Min(n, Line.IsActive.GetUpperBound(BinaryResources.GetInt(1)))
        Dim strPanelLoad As String = LoadTypeHelpers.LoadTypeCatalog.QuickDescription(Line.Type)

        ' strLog starts as Nothing, which VB string concatenation treats as an empty string.
        strLog += vbCrLf
        strLog += Tab & "控制模式为：" & n & vbCrLf &
            "杆单元：" & iLine & vbCrLf &
            "Z SPAN: " & Math.Round(Line.ZPositions(iNode), BinaryResources.GetInt(2)) & vbCrLf &
            "Px: " & Math.Round(Line.PxLoads(iNode), BinaryResources.GetInt(2)) & vbCrLf &
            "Pz: " & Math.Round(Line.PzLoads(iNode), BinaryResources.GetInt(2)) & vbCrLf

        '先得到土体碰撞荷载系数
        If Design.SoilCode_Use Then
            ' Both code options make the same call, so either flag gives the soil case's pair.
            ' SoilCaseCount must be a valid index into Soil.Cases.
            SoilCodeDefaults.SetSoilCaseLoadFactors(Line.Type, Soil.Cases(SoilCaseCount), FactorMax, Min, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
        ElseIf Design.UseMultipleCodes Then
            SoilCodeDefaults.SetSoilCaseLoadFactors(Line.Type, Soil.Cases(SoilCaseCount), FactorMax, Min, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))
        Else
            FactorMax = BinaryResources.GetDouble(9)
        End If
        ' Factor defaults to FactorMax. For example, in the second sign branch a Px equal to the
        ' reference value matches neither test and keeps this value.
        Factor = FactorMax

        '判断是否阶段组合
        If Load.UseLoadCombination And Load.LoadCombinationIndex < BinaryResources.GetInt(1) = BinaryResources.GetInt(1) Then
            ' An out-of-range combination index logs a conflict and leaves the Try. Any exception,
            ' such as iLine exceeding LineLoadFactors, is logged too. Both cases fall through to
            ' the sign and position rules.
            Try
                LoadCombinationIndexUpperBound = LoadCombinations.GetUpperBound(BinaryResources.GetInt(1))
                indexMax = Load.LoadCombinationIndex
                If indexMax > LoadCombinationIndexUpperBound Then
                    strLog += Tab & "Design Code: " & Load.LoadCombinationIndex & TextDecoder.Decode("", 60660) & LoadCombinationIndexUpperBound & vbCrLf
                    strLog += Tab & "工况冲突，请重新设置~" & vbCrLf
                    Exit Try
                End If

                '判断选择
                Select Case LoadCombinations(indexMax).LineLoadFactors(iLine).Factor
                    Case -1
                        Factor = BinaryResources.GetDouble(8)
                        strLog += Tab & "Panel Load: " & "非荷载控制工况：" & indexMax & vbCrLf
                        GoTo Endcaculation
                    Case 0
                        Factor = FactorMax
                        strLog += Tab & "Panel Load: " & strPanelLoad & vbCrLf &
                            "    控制工况: " & indexMax & vbCrLf &
                            "    系数: " & Factor & vbCrLf
                        GoTo Endcaculation
                    Case 1
                        Factor = Min
                        strLog += Tab & "Panel Load: " & strPanelLoad & vbCrLf &
                            "    控制工况: " & indexMax & vbCrLf &
                            "    系数: " & Factor & vbCrLf
                        GoTo Endcaculation
                    Case 2
                        strLog += Tab & "工况命令: " & indexMax & vbCrLf
                End Select
            Catch ex As Exception
                strLog += Tab & "Design Code: " & Load.LoadCombinationIndex & vbCrLf
                strLog += Tab & "工况冲突，请重新设置~" & vbCrLf
            End Try
        End If

        '筛选主梁载荷
        If Line.IsOnWall Then
            strLog += Tab & "位于ARM梁上, 移动至0附近~" & vbCrLf
        ElseIf Line.PzLoads(iNode) <> BinaryResources.GetDouble(8) Then
            GoTo Startcaculation
        End If

        '特殊工况
        If ii <= BinaryResources.GetInt(1) Then
            If Line.PxLoads(iNode) >= BinaryResources.GetDouble(8) Then
                Factor = FactorMax
                strLog += Tab & "Panel Load: " & strPanelLoad & vbCrLf &
                    "    反向加载，取大值系数: " & Factor & vbCrLf
            ElseIf Line.PxLoads(iNode) < BinaryResources.GetDouble(8) Then
                Factor = Min
                strLog += Tab & "Panel Load: " & strPanelLoad & vbCrLf &
                    "    正向加载，取小值系数: " & Factor & vbCrLf
            End If
        Else
            If Line.PxLoads(iNode) > BinaryResources.GetDouble(8) Then
                Factor = Min
                strLog += Tab & "Panel Load: " & strPanelLoad & vbCrLf &
                    "    正向加载，取小值系数: " & Factor & vbCrLf
            ElseIf Line.PxLoads(iNode) < BinaryResources.GetDouble(8) Then
                Factor = FactorMax
                strLog += Tab & "Panel Load: " & strPanelLoad & vbCrLf &
                    "    反向加载，取大值系数: " & Factor & vbCrLf
            End If
        End If
        GoTo Endcaculation

Startcaculation:
        '常规工况
        LineStartPositionUpperBound = Design.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
        XLineStartPosition = Design.LeftSurface(LineStartPositionUpperBound).X

        If ii <= BinaryResources.GetInt(1) Then
            If Line.XPosition <= XLineStartPosition Then
                Factor = FactorMax
                strLog += Tab & "Panel Load: " & strPanelLoad & vbCrLf &
                    "    碰撞的下部，取大值系数: " & Factor & vbCrLf
            Else
                Factor = Min
                strLog += Tab & "Panel Load: " & strPanelLoad & vbCrLf &
                    "    碰撞的上部，取小值系数: " & Factor & vbCrLf
            End If
        Else
            If Line.XPosition <= XLineStartPosition Then
                Factor = Min
                strLog += Tab & "Panel Load: " & strPanelLoad & vbCrLf &
                    "    碰撞的下部，取小值系数: " & Factor & vbCrLf
            Else
                Factor = FactorMax
                strLog += Tab & "Panel Load: " & strPanelLoad & vbCrLf &
                    "    碰撞的上部，取大值系数: " & Factor & vbCrLf
            End If
        End If

Endcaculation:
        '是否进行碰撞荷载放大
        If bHasP Then
            Dim FactorTsc As Double = Factor
            ' For example, a Factor of 1.2 with an FcTsc of 1.5 gives 0.8. An FcTsc of zero yields
            ' infinity or NaN under Double arithmetic rather than an exception.
            Factor /= FcTsc
            strLog += Tab & "土体碰撞放大：" & Math.Round(FactorTsc, BinaryResources.GetInt(2)) & " -> " & Math.Round(FcTsc, BinaryResources.GetInt(2)) & " -> " & Math.Round(Factor, BinaryResources.GetInt(2)) & vbCrLf
        End If

        strLog += Tab & "线荷载：" & iLine & vbCrLf & vbCrLf

        '输出数据
        str += strLog
        Return Factor
    End Function

#End Region

End Module
