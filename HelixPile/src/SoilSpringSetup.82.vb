' Scans the wall's node indices from the node below the excavation up to VirtualEx for the first
' node where the accumulated force AccuForce reaches the sign that WallNo selects, and returns
' that index. It compares AccuForce with the neighbouring ExForce value to decide whether that
' node or the one before it is the base. The elevation of the chosen node can be written to
' DETAILCAL. If no node qualifies, it sets IsExceedMax and returns Wall.NodeCount().
Partial Module SoilSpringSetup

    Public Function Find_VirtualBaseBelowExcavation(ByRef Wall As WallAnalysis.WallSolver, ByRef BelowExcavtion As Integer, ByRef WallNo As Integer,
                                                      ByRef VirtualEx As Integer, ByRef ExForce() As Double, ByRef AccuForce() As Double,
                                                       ByRef DETAILCAL As FormulaFormatting.FractionBuilder, ByRef IsDetail As Boolean, ByRef IsExceedMax As Boolean,
                                                       ByRef DataOutput As ProjectInfoHelper.ProjectInfo2) As Integer


        Dim ReturnNum As Integer
        Dim ELBase As Double

        ' DETAILCAL is written only when IsDetail is set, so the calculation itself does not
        ' depend on it.
        If IsDetail Then
            DETAILCAL.Add_SimpleText(TextDecoder.Decode("", 59344)) 'ค้นหาค่า Virtual Base Excavation
        End If

        ' This branch tests for AccuForce at or below the threshold; the branch for the other
        ' WallNo value mirrors it with at or above. Any other WallNo skips both loops and goes
        ' straight to the fallback.
        If WallNo = -1 Then
            ' The first index is at least BinaryResources.GetInt(0), so the first ExForce lookup
            ' at i minus that value does not fall below zero.
            For i = Math.Max(BinaryResources.GetInt(0), Wall.RES.bb(BelowExcavtion)) To VirtualEx Step BinaryResources.GetInt(0)
                ' VB's And evaluates both sides, so AccuForce(i) is read even at VirtualEx. The i
                ' < VirtualEx test only keeps that last index from being chosen.
                If If(AccuForce(i) <= BinaryResources.GetDouble(8), 0, 1) = BinaryResources.GetInt(1) And i < VirtualEx Then
                    ' For example, with AccuForce(i) = 5 and ExForce(i - step) = -8, 5 <= 8 holds,
                    ' so node i itself becomes the candidate.
                    If Math.Abs(AccuForce(i)) <= Math.Abs(ExForce(i - BinaryResources.GetInt(0))) Then ' ใช้ และไม่เกิน

                        ReturnNum = i
                        ' Continue drops this candidate and scans on. A later node can still
                        ' overwrite ReturnNum, and if none does, the fallback result is returned.
                        If ExForce(i + BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8) OrElse AccuForce(i + BinaryResources.GetInt(0)) > BinaryResources.GetDouble(8) Then Continue For

                        ELBase = Wall.RES.EL(ReturnNum)
                        If IsDetail Then DETAILCAL.Add_SimpleEqual(TextDecoder.Decode("", 59378), TextDecoder.Decode("", 57890), Math.Round(ELBase, BinaryResources.GetInt(2)), DataOutput.Panel & TextDecoder.Decode("", 61499)) 'Elevation

                        Return ReturnNum
                    Else ' ใช้ แต่ เกินดิน
                        ' Math.Min keeps the stepped-back index from passing VirtualEx.
                        ReturnNum = Math.Min(i - BinaryResources.GetInt(0), VirtualEx)
                        ' If the force at the next node equals the threshold, the base moves
                        ' forward one step onto that node.
                        If ReturnNum < VirtualEx AndAlso ExForce(ReturnNum + BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8) Then ReturnNum += BinaryResources.GetInt(0)

                        ELBase = Wall.RES.EL(ReturnNum)
                        If IsDetail Then DETAILCAL.Add_SimpleEqual(TextDecoder.Decode("", 59378), TextDecoder.Decode("", 57890), Math.Round(ELBase, BinaryResources.GetInt(2)), DataOutput.Panel & TextDecoder.Decode("", 61499)) 'Elevation

                        Return ReturnNum
                    End If

                End If
            Next
        End If

        If WallNo = BinaryResources.GetInt(0) Then
            For i = Math.Max(BinaryResources.GetInt(0), Wall.RES.bb(BelowExcavtion)) To VirtualEx Step BinaryResources.GetInt(0)
                If If(AccuForce(i) >= BinaryResources.GetDouble(8), 0, 1) = BinaryResources.GetInt(1) And i < VirtualEx Then
                    If Math.Abs(AccuForce(i)) <= Math.Abs(ExForce(i - BinaryResources.GetInt(0))) Then ' ใช้ และไม่เกิน

                        ReturnNum = i
                        ELBase = Wall.RES.EL(ReturnNum)
                        If ExForce(i + BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8) OrElse AccuForce(i + BinaryResources.GetInt(0)) < BinaryResources.GetDouble(8) Then Continue For

                        If IsDetail Then DETAILCAL.Add_SimpleEqual(TextDecoder.Decode("", 59378), TextDecoder.Decode("", 57890), Math.Round(ELBase, BinaryResources.GetInt(2)), DataOutput.Panel & TextDecoder.Decode("", 61499)) 'Elevation

                        Return ReturnNum
                    Else ' ใช้ แต่ เกินดิน
                        ReturnNum = Math.Min(i - BinaryResources.GetInt(0), VirtualEx)
                        If ReturnNum < VirtualEx AndAlso ExForce(ReturnNum + BinaryResources.GetInt(0)) = BinaryResources.GetDouble(8) Then ReturnNum += BinaryResources.GetInt(0)
                        ELBase = Wall.RES.EL(ReturnNum)

                        If IsDetail Then DETAILCAL.Add_SimpleEqual(TextDecoder.Decode("", 59378), TextDecoder.Decode("", 57890), Math.Round(ELBase, BinaryResources.GetInt(2)), DataOutput.Panel & TextDecoder.Decode("", 61499)) 'Elevation

                        Return ReturnNum
                    End If

                End If
            Next
        End If


        ' Assigning an integer to a Boolean makes any nonzero value True.
        IsExceedMax = BinaryResources.GetInt(0)
        ' Returning the node count instead of a found index tells the caller that no node in the
        ' range qualified.
        ReturnNum = Wall.NodeCount()

        If IsDetail Then DETAILCAL.Add_SimpleText(TextDecoder.Decode("", 59912))
        Return ReturnNum

    End Function


End Module
