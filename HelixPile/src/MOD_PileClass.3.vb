' Computes envelope extremes of pile analysis results and prepares result diagrams for drawing.
' Most quantities follow the same two levels: a per-point routine scans every PYpileRES entry of
' one StressPoint, and an array-level routine loops over the stress points and folds each point's
' min and max into a running pair. A wrapper with no array argument applies this to
' MyRes.StressPoints and returns the larger absolute value. Each loop-based extreme is seeded with
' zero, so a returned minimum is never above 0 and a maximum never below 0. The Draw_ routines
' copy top and bottom values for the chosen axis into two arrays and pass them to
' Draw_Along_Points.
Option Explicit On
Imports System.Drawing.Drawing2D
Imports ASNtoDXF.DXF_Module
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports DeepExCloud
Imports System.Text.Json
Imports HelixPile.Mod_3D_Project
Imports HelixPile.MOD_PileClass


Partial Module MOD_PileClass
    Partial Public Class Pile

        ''' <summary>
        ''' Scans HReaction_XX over every result entry of one stress point. Because both outputs
        ''' start at 0, reactions {3, -2, 5} give min -2 and max 5, while all-positive reactions {3,
        ''' 5} give min 0 and max 5.
        ''' </summary>
        Public Sub ReturnMaxMinHreact(ByRef MyN As Integer, ByRef MyRYmin As Double, ByRef MyRYmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyRYmin = 0
            MyRYmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyRYmax = Math.Max(MyRYmax, S.PYpileRES(i).HReaction_XX)
                MyRYmin = Math.Min(MyRYmin, S.PYpileRES(i).HReaction_XX)
            Next
        End Sub
        ''' <summary>
        ''' Uses the pile's own results, MyRes.StressPoints, so MyRes must already be filled.
        ''' </summary>
        Public Function ReturnMaxMomentXX() As Double
            Return ReturnMaxMomentXX(MyRes.StressPoints)
        End Function
        ''' <summary>
        ''' Has no Nothing check, unlike the displacement overloads, so S must be an allocated
        ''' array; a zero-length array gives 0.
        ''' </summary>
        Public Function ReturnMaxMomentXX(ByRef S() As MOD_HelicalPileResults.StressPoint) As Double

            Dim M As Double
            Dim MyMomentmin As Double
            Dim MyMomentMax As Double
            ReturnMaxMinMomentXX(MyMomentmin, MyMomentMax, S)
            ' Only the magnitude is kept, so an envelope of min -40 and max 25 returns 40 and the
            ' sign is dropped.
            M = Math.Max(Math.Abs(MyMomentmin), Math.Abs(MyMomentMax))
            Return M
        End Function
        ''' <summary>
        ''' Folds the per-point XX moment envelopes into one pair. Cap moments are always excluded
        ''' here, because False is passed for OptConsiderCAP.
        ''' </summary>
        Public Sub ReturnMaxMinMomentXX(ByRef MyMmin As Double, ByRef MyMmax As Double, ByRef S() As MOD_HelicalPileResults.StressPoint)
            MyMmin = 0
            MyMmax = 0
            Dim i As Integer, MyMinlocal As Double, MyMaxlocal As Double
            ' For a zero-length array GetUpperBound(0) is -1, the loop body never runs, and both
            ' outputs stay 0.
            For i = 0 To S.GetUpperBound(0)
                ' The callee fills its minimum first, so MyMinlocal receives the point's minimum
                ' and MyMaxlocal its maximum. The two lines below rely on that order.
                ReturnMaxMinMomentXXbase(i, MyMinlocal, MyMaxlocal, S(i), False)
                MyMmin = Math.Min(MyMinlocal, MyMmin)

                MyMmax = Math.Max(MyMaxlocal, MyMmax)
            Next

        End Sub


        ''' <summary>
        ''' Looks at both the top and bottom moment of each entry, so one entry contributes two
        ''' candidates to each extreme.
        ''' </summary>
        Public Sub ReturnMaxMinMomentXXbase(ByRef MyN As Integer, ByRef MyMmin As Double, ByRef MyMmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint, OptConsiderCAP As Boolean)
            MyMmin = 0
            MyMmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyMmax = Math.Max(MyMmax, S.PYpileRES(i).MBOT_XX)
                MyMmax = Math.Max(MyMmax, S.PYpileRES(i).MTOP_XX)
                MyMmin = Math.Min(MyMmin, S.PYpileRES(i).MBOT_XX)
                MyMmin = Math.Min(MyMmin, S.PYpileRES(i).MTOP_XX)
            Next
            ' The cap moment is treated as symmetric: McapXX = 30 lifts the max to at least 30 and
            ' pushes the min to at most -30, whatever the sign of the member moments.
            If OptConsiderCAP Then
                For i = 0 To S.PYpileRES.GetUpperBound(0)
                    MyMmax = Math.Max(MyMmax, S.PYpileRES(i).McapXX)
                    MyMmin = Math.Min(MyMmin, -S.PYpileRES(i).McapXX)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Gives only a maximum of the combined moment. Seeded with 0, it returns 0 when every
        ''' MTOP_COMB and MBOT_COMB value is negative.
        ''' </summary>
        Public Sub ReturnMaxMomentXXComb(ByRef MyN As Integer, ByRef MyMmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyMmax = 0

            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyMmax = Math.Max(MyMmax, S.PYpileRES(i).MBOT_COMB)
                MyMmax = Math.Max(MyMmax, S.PYpileRES(i).MTOP_COMB)
            Next
        End Sub
        ''' <summary>
        ''' YY counterpart of ReturnMaxMomentXX, reading MyRes.StressPoints.
        ''' </summary>
        Public Function ReturnMaxMomentYY() As Double
            Return ReturnMaxMomentYY(MyRes.StressPoints)
        End Function
        ''' <summary>
        ''' Requires a non-Nothing array, the same as the XX version. Min -12 and max 18 give 18.
        ''' </summary>
        Public Function ReturnMaxMomentYY(ByRef S() As MOD_HelicalPileResults.StressPoint) As Double

            Dim M As Double
            Dim MymomentMin As Double
            Dim MyMoMentMax As Double
            ReturnMaxMinMomentYY(MymomentMin, MyMoMentMax, S)
            M = Math.Max(Math.Abs(MymomentMin), Math.Abs(MyMoMentMax))
            Return M
        End Function
        ''' <summary>
        ''' Array-level YY envelope. It shares its name with the per-point routine below and is told
        ''' apart only by the argument list.
        ''' </summary>
        Public Sub ReturnMaxMinMomentYY(ByRef MyMmin As Double, ByRef MyMmax As Double, ByRef S() As MOD_HelicalPileResults.StressPoint)

            MyMmin = 0
            MyMmax = 0
            Dim i As Integer, MyMinlocal As Double, MyMaxlocal As Double
            For i = 0 To S.GetUpperBound(0)
                ' As in the XX case, the first out value is the point's minimum.
                ReturnMaxMinMomentYY(i, MyMinlocal, MyMaxlocal, S(i), False)
                MyMmin = Math.Min(MyMinlocal, MyMmin)

                MyMmax = Math.Max(MyMaxlocal, MyMmax)
            Next
        End Sub

        ''' <summary>
        ''' Per-point YY envelope over MTOP_YY and MBOT_YY. It is reached from the array overload
        ''' with OptConsiderCAP False.
        ''' </summary>
        Public Sub ReturnMaxMinMomentYY(ByRef MyN As Integer, ByRef MyMmin As Double, ByRef MyMmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint, OptConsiderCAP As Boolean)
            MyMmin = 0
            MyMmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyMmax = Math.Max(MyMmax, S.PYpileRES(i).MBOT_YY)
                MyMmax = Math.Max(MyMmax, S.PYpileRES(i).MTOP_YY)
                MyMmin = Math.Min(MyMmin, S.PYpileRES(i).MBOT_YY)
                MyMmin = Math.Min(MyMmin, S.PYpileRES(i).MTOP_YY)
            Next
            ' When enabled, McapYY is applied as a symmetric plus and minus bound, as in the XX
            ' routine.
            If OptConsiderCAP Then
                For i = 0 To S.PYpileRES.GetUpperBound(0)
                    MyMmax = Math.Max(MyMmax, S.PYpileRES(i).McapYY)
                    MyMmin = Math.Min(MyMmin, -S.PYpileRES(i).McapYY)
                Next
            End If
        End Sub

        ''' <summary>
        ''' The cap flag is passed unchanged down to every per-point call, so cap shears affect the
        ''' array result only when the caller asks for them.
        ''' </summary>
        Public Function ReturnMaxShearXX(OptIncludeShearCap As Boolean) As Double
            Return ReturnMaxShearXX(MyRes.StressPoints, OptIncludeShearCap)
        End Function
        ''' <summary>
        ''' Returns the larger absolute shear, so min -7 and max 5 give 7.
        ''' </summary>
        Public Function ReturnMaxShearXX(ByRef S() As MOD_HelicalPileResults.StressPoint, OptIncludeShearCap As Boolean) As Double

            Dim M As Double
            Dim MyMomentMin As Double
            Dim MyMomentMax As Double
            ReturnMaxMinShearXX(MyMomentMin, MyMomentMax, S, OptIncludeShearCap)
            M = Math.Max(Math.Abs(MyMomentMin), Math.Abs(MyMomentMax))
            Return M
        End Function
        ''' <summary>
        ''' Unlike the moment envelopes, this forwards the caller's flag instead of a fixed False.
        ''' </summary>
        Public Sub ReturnMaxMinShearXX(ByRef MyMmin As Double, ByRef MyMmax As Double, ByRef S() As MOD_HelicalPileResults.StressPoint, ByVal OptIncludeShearCap As Boolean)
            MyMmin = 0
            MyMmax = 0
            Dim i As Integer, MyMinlocal As Double, MyMaxlocal As Double
            For i = 0 To S.GetUpperBound(0)
                ' The first out value is the point's minimum.
                ReturnMaxMinShear(i, MyMinlocal, MyMaxlocal, S(i), OptIncludeShearCap)
                MyMmin = Math.Min(MyMinlocal, MyMmin)
                MyMmax = Math.Max(MyMaxlocal, MyMmax)
            Next
        End Sub
        ''' <summary>
        ''' Per-point XX shear envelope over VTOP_XX and VBOT_XX, both seeded at 0.
        ''' </summary>
        Public Sub ReturnMaxMinShear(ByRef MyN As Integer, ByRef MyVmin As Double, ByRef MyVmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint, ByVal OptIncludeShearCap As Boolean)
            MyVmin = 0
            MyVmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyVmax = Math.Max(MyVmax, S.PYpileRES(i).VBOT_XX)
                MyVmax = Math.Max(MyVmax, S.PYpileRES(i).VTOP_XX)
                MyVmin = Math.Min(MyVmin, S.PYpileRES(i).VBOT_XX)
                MyVmin = Math.Min(MyVmin, S.PYpileRES(i).VTOP_XX)
            Next
            ' The cap pass reads both the XX and YY cap fields: the BOT values feed the maximum
            ' and the TOP values feed the minimum.
            If OptIncludeShearCap Then
                'Considera la resistenza del Cap delle barre d'armaura
                For i = 0 To S.PYpileRES.GetUpperBound(0)
                    MyVmax = Math.Max(MyVmax, S.PYpileRES(i).VcapBOT)
                    MyVmax = Math.Max(MyVmax, S.PYpileRES(i).VcapBOTYY)
                    MyVmin = Math.Min(MyVmin, S.PYpileRES(i).VcapTOP)
                    MyVmin = Math.Min(MyVmin, S.PYpileRES(i).VcapTOPYY)
                Next
                MyVmin = Math.Min(MyVmax, -Math.Abs(MyVmin))
            End If

        End Sub
        ''' <summary>
        ''' YY shear magnitude over MyRes.StressPoints. This one has no cap option.
        ''' </summary>
        Public Function ReturnMaxShearYY() As Double
            Return ReturnMaxShearYY(MyRes.StressPoints)
        End Function
        ''' <summary>
        ''' Needs a non-Nothing array. Min -3 and max 9 give 9.
        ''' </summary>
        Public Function ReturnMaxShearYY(ByRef S() As MOD_HelicalPileResults.StressPoint) As Double

            Dim M As Double
            Dim MyMomentMin As Double
            Dim MyMomentMax As Double
            ReturnMaxMinShearYY(MyMomentMin, MyMomentMax, S)
            M = Math.Max(Math.Abs(MyMomentMin), Math.Abs(MyMomentMax))
            Return M
        End Function
        ''' <summary>
        ''' Array-level YY shear envelope. It resolves to the four-argument per-point overload below
        ''' by argument count.
        ''' </summary>
        Public Sub ReturnMaxMinShearYY(ByRef MyMmin As Double, ByRef MyMmax As Double, ByRef S() As MOD_HelicalPileResults.StressPoint)
            MyMmin = 0
            MyMmax = 0
            Dim i As Integer, MyMinlocal As Double, MyMaxlocal As Double
            For i = 0 To S.GetUpperBound(0)
                ReturnMaxMinShearYY(i, MyMinlocal, MyMaxlocal, S(i))
                MyMmin = Math.Min(MyMinlocal, MyMmin)
                MyMmax = Math.Max(MyMaxlocal, MyMmax)
            Next
        End Sub
        ''' <summary>
        ''' Per-point YY shear envelope over VTOP_YY and VBOT_YY, seeded at 0.
        ''' </summary>
        Public Sub ReturnMaxMinShearYY(ByRef MyN As Integer, ByRef MyVmin As Double, ByRef MyVmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyVmin = 0
            MyVmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyVmax = Math.Max(MyVmax, S.PYpileRES(i).VBOT_YY)
                MyVmax = Math.Max(MyVmax, S.PYpileRES(i).VTOP_YY)
                MyVmin = Math.Min(MyVmin, S.PYpileRES(i).VBOT_YY)
                MyVmin = Math.Min(MyVmin, S.PYpileRES(i).VTOP_YY)
            Next
        End Sub

        ''' <summary>
        ''' Settlement extremes over MyRes.StressPoints, returned through the two ByRef arguments.
        ''' </summary>
        Public Sub ReturnMaxMinDZ(ByRef MyDzmin As Double, ByRef MyDZmax As Double)
            ReturnMaxMinDZ(MyDzmin, MyDZmax, MyRes.StressPoints)
        End Sub


        ''' <summary>
        ''' Reads only PYpileRES(0) of each stress point, the first result entry, and not the whole
        ''' profile. It assumes every point has at least one entry and that S is not Nothing.
        ''' </summary>
        Public Sub ReturnMaxMinDZ(ByRef MyDzmin As Double, ByRef MyDZmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint())
            MyDzmin = 0
            MyDZmax = 0
            For i = 0 To S.GetUpperBound(0)
                MyDZmax = Math.Max(MyDZmax, S(i).PYpileRES(0).DZ)
                MyDzmin = Math.Min(MyDzmin, S(i).PYpileRES(0).DZ)
            Next
        End Sub
        ''' <summary>
        ''' Per-point overload that scans every entry's DZ. The outputs are named DX but receive the
        ''' DZ minimum and maximum.
        ''' </summary>
        Public Sub ReturnMaxMinDZ(ByRef MyN As Integer, ByRef MyDXmin As Double, ByRef MyDXmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyDXmin = 0
            MyDXmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyDXmax = Math.Max(MyDXmax, S.PYpileRES(i).DZ)
                MyDXmin = Math.Min(MyDXmin, S.PYpileRES(i).DZ)
            Next
        End Sub
        ''' <summary>
        ''' Per-point DX envelope, seeded at 0.
        ''' </summary>
        Public Sub ReturnMaxMinDX(ByRef MyN As Integer, ByRef MyDXmin As Double, ByRef MyDXmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyDXmin = 0
            MyDXmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyDXmax = Math.Max(MyDXmax, S.PYpileRES(i).DX)
                MyDXmin = Math.Min(MyDXmin, S.PYpileRES(i).DX)
            Next
        End Sub
        ''' <summary>
        ''' Largest absolute DX over MyRes.StressPoints.
        ''' </summary>
        Public Function ReturnMaxDispDX() As Double
            Return ReturnMaxDispDX(MyRes.StressPoints)
        End Function
        ''' <summary>
        ''' DX min -0.02 and max 0.015 give 0.02.
        ''' </summary>
        Public Function ReturnMaxDispDX(ByRef S() As MOD_HelicalPileResults.StressPoint) As Double

            Dim M As Double
            Dim MyMomentMin As Double
            Dim MyMomentMax As Double
            ReturnMaxMinDX(MyMomentMin, MyMomentMax, S)
            M = Math.Max(Math.Abs(MyMomentMin), Math.Abs(MyMomentMax))
            Return M
        End Function


        ''' <summary>
        ''' A Nothing array is accepted here and gives zeros, because the outputs are cleared before
        ''' the check.
        ''' </summary>
        Public Sub ReturnMaxMinDX(ByRef MyDXmin As Double, ByRef MyDXmax As Double, ByRef S() As MOD_HelicalPileResults.StressPoint)
            MyDXmax = 0
            MyDXmin = 0
            If S Is Nothing Then
                Exit Sub
            End If
            Dim i As Integer, MyMaxlocal As Double, MyMinlocal As Double
            For i = 0 To S.GetUpperBound(0)
                ' Here the minimum is received into MyMinlocal and the maximum into MyMaxlocal,
                ' matching the callee's parameter order.
                ReturnMaxMinDX(i, MyMinlocal, MyMaxlocal, S(i))
                MyDXmax = Math.Max(MyMaxlocal, MyDXmax)
                MyDXmin = Math.Min(MyMinlocal, MyDXmin)
            Next

        End Sub
        ''' <summary>
        ''' Largest absolute DY over MyRes.StressPoints.
        ''' </summary>
        Public Function ReturnMaxDispDY() As Double
            Return ReturnMaxDispDY(MyRes.StressPoints)
        End Function
        ''' <summary>
        ''' Same reduction as DX, taking the larger of abs(min) and abs(max).
        ''' </summary>
        Public Function ReturnMaxDispDY(ByRef S() As MOD_HelicalPileResults.StressPoint) As Double

            Dim M As Double
            Dim MyMomentMin As Double
            Dim MyMomentMax As Double
            ReturnMaxMinDy(MyMomentMin, MyMomentMax, S)
            M = Math.Max(Math.Abs(MyMomentMin), Math.Abs(MyMomentMax))
            Return M
        End Function
        ''' <summary>
        ''' A Nothing array gives zeros. Otherwise each point's DY envelope is folded into the
        ''' running pair.
        ''' </summary>
        Public Sub ReturnMaxMinDy(ByRef MyDymin As Double, ByRef MyDymax As Double, ByRef S() As MOD_HelicalPileResults.StressPoint)
            MyDymax = 0
            MyDymin = 0

            If S Is Nothing Then
                Exit Sub
            End If
            Dim i As Integer, MyMaxlocal As Double, MyMinlocal As Double
            For i = 0 To S.GetUpperBound(0)
                ' The per-point overload fills its minimum first, so MyMinlocal and MyMaxlocal
                ' line up with it.
                ReturnMaxMinDy(i, MyMinlocal, MyMaxlocal, S(i))
                MyDymax = Math.Max(MyMaxlocal, MyDymax)
                MyDymin = Math.Min(MyMinlocal, MyDymin)
            Next

        End Sub
        ''' <summary>
        ''' Per-point DY envelope, seeded at 0.
        ''' </summary>
        Public Sub ReturnMaxMinDy(ByRef MyN As Integer, ByRef MyDYmin As Double, ByRef MyDYmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyDYmin = 0
            MyDYmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyDYmax = Math.Max(MyDYmax, S.PYpileRES(i).DY)
                MyDYmin = Math.Min(MyDYmin, S.PYpileRES(i).DY)
            Next
        End Sub
        ''' <summary>
        ''' Per-point RY envelope. The DX-named outputs carry RY values.
        ''' </summary>
        Public Sub ReturnMaxMinRY(ByRef MyN As Integer, ByRef MyDXmin As Double, ByRef MyDXmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyDXmin = 0
            MyDXmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyDXmax = Math.Max(MyDXmax, S.PYpileRES(i).RY)
                MyDXmin = Math.Min(MyDXmin, S.PYpileRES(i).RY)
            Next
        End Sub
        ''' <summary>
        ''' Largest absolute RY over MyRes.StressPoints.
        ''' </summary>
        Public Function ReturnMaxDispRY() As Double
            Return ReturnMaxDispRY(MyRes.StressPoints)
        End Function
        ''' <summary>
        ''' RY min -0.004 and max 0.001 give 0.004.
        ''' </summary>
        Public Function ReturnMaxDispRY(ByRef S() As MOD_HelicalPileResults.StressPoint) As Double

            Dim M As Double
            Dim MyMomentMin As Double
            Dim MyMomentMax As Double
            ReturnMaxMinRY(MyMomentMin, MyMomentMax, S)
            M = Math.Max(Math.Abs(MyMomentMin), Math.Abs(MyMomentMax))
            Return M
        End Function

        ''' <summary>
        ''' A Nothing array gives zeros. The running pair collects RY extremes across all points.
        ''' </summary>
        Public Sub ReturnMaxMinRY(ByRef MyDXmin As Double, ByRef MyDXmax As Double, ByRef S() As MOD_HelicalPileResults.StressPoint)
            MyDXmax = 0
            MyDXmin = 0
            If S Is Nothing Then
                Exit Sub
            End If
            Dim i As Integer, MyMaxlocal As Double, MyMinlocal As Double
            For i = 0 To S.GetUpperBound(0)
                ReturnMaxMinRY(i, MyMinlocal, MyMaxlocal, S(i))
                MyDXmax = Math.Max(MyMaxlocal, MyDXmax)
                MyDXmin = Math.Min(MyMinlocal, MyDXmin)
            Next
        End Sub
        ''' <summary>
        ''' Per-point RX envelope. The DX-named outputs carry RX values.
        ''' </summary>
        Public Sub ReturnMaxMinRX(ByRef MyN As Integer, ByRef MyDXmin As Double, ByRef MyDXmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyDXmin = 0
            MyDXmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyDXmax = Math.Max(MyDXmax, S.PYpileRES(i).RX)
                MyDXmin = Math.Min(MyDXmin, S.PYpileRES(i).RX)
            Next
        End Sub
        ''' <summary>
        ''' Largest absolute RX over MyRes.StressPoints.
        ''' </summary>
        Public Function ReturnMaxDispRX() As Double
            Return ReturnMaxDispRX(MyRes.StressPoints)
        End Function
        ''' <summary>
        ''' Reduces the RX envelope to one magnitude, dropping the sign.
        ''' </summary>
        Public Function ReturnMaxDispRX(ByRef S() As MOD_HelicalPileResults.StressPoint) As Double

            Dim M As Double
            Dim MyMomentMin As Double
            Dim MyMomentMax As Double
            ReturnMaxMinRX(MyMomentMin, MyMomentMax, S)
            M = Math.Max(Math.Abs(MyMomentMin), Math.Abs(MyMomentMax))
            Return M
        End Function

        ''' <summary>
        ''' A Nothing array gives zeros. Otherwise the per-point RX extremes are folded in order.
        ''' </summary>
        Public Sub ReturnMaxMinRX(ByRef MyDXmin As Double, ByRef MyDXmax As Double, ByRef S() As MOD_HelicalPileResults.StressPoint)
            MyDXmax = 0
            MyDXmin = 0
            If S Is Nothing Then
                Exit Sub
            End If
            Dim i As Integer, MyMaxlocal As Double, MyMinlocal As Double
            For i = 0 To S.GetUpperBound(0)
                ReturnMaxMinRX(i, MyMinlocal, MyMaxlocal, S(i))
                MyDXmax = Math.Max(MyMaxlocal, MyDXmax)
                MyDXmin = Math.Min(MyMinlocal, MyDXmin)
            Next
        End Sub

        ''' <summary>
        ''' Only the maximum of the DxMax field, seeded at 0, so all-negative values return 0.
        ''' </summary>
        Public Sub ReturnMaxDxMax(ByRef MyN As Integer, ByRef MyDXmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyDXmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyDXmax = Math.Max(MyDXmax, S.PYpileRES(i).DxMax)
            Next
        End Sub
        ''' <summary>
        ''' Takes the resultant rotation of each entry, sqrt(RX^2 + RY^2). RX 3 and RY 4 give 5, so
        ''' the result is never negative.
        ''' </summary>
        Public Sub ReturnMaxRotMax(ByRef MyN As Integer, ByRef MyDXmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyDXmax = 0
            For i = 0 To S.PYpileRES.GetUpperBound(0)
                MyDXmax = Math.Max(MyDXmax, Math.Sqrt((S.PYpileRES(i).RX ^ 2 + S.PYpileRES(i).RY ^ 2)))
            Next
        End Sub
        ''' <summary>
        ''' Returns the signed axial extreme with the larger magnitude. Pmin -120 and Pmax 80 return
        ''' -120, and a tie such as -80 and 80 returns +80 because of the &gt;= test.
        ''' </summary>
        Public Function ReturnMaxMinAxialCritical() As Double
            Dim Pmin As Double, Pmax As Double
            ReturnMaxMinAxial(Pmin, Pmax, MyRes.StressPoints)
            If Pmax >= Math.Abs(Pmin) Then
                Return Pmax
            Else
                Return Pmin
            End If

        End Function


        ''' <summary>
        ''' Axial envelope over MyRes.StressPoints without cap axial values.
        ''' </summary>
        Public Sub ReturnMaxMinAxial(ByRef Pmin As Double, ByRef Pmax As Double)
            ReturnMaxMinAxial(Pmin, Pmax, MyRes.StressPoints)
        End Sub

        ''' <summary>
        ''' Always passes False for OptConsiderCap, so Pcap never reaches this envelope. A Nothing
        ''' array gives zeros.
        ''' </summary>
        Public Sub ReturnMaxMinAxial(ByRef MyDymin As Double, ByRef MyDymax As Double, ByRef S() As MOD_HelicalPileResults.StressPoint)
            MyDymax = 0
            MyDymin = 0
            If S Is Nothing Then
                Exit Sub
            End If
            Dim i As Integer, MyMaxlocal As Double, MyMinlocal As Double
            For i = 0 To S.GetUpperBound(0)
                ReturnMaxMinP(i, MyMinlocal, MyMaxlocal, S(i), False)
                MyDymax = Math.Max(MyMaxlocal, MyDymax)
                MyDymin = Math.Min(MyMinlocal, MyDymin)
            Next
        End Sub
        ''' <summary>
        ''' The maximum comes from Paxial and the minimum from PaxialBot, so the two extremes are
        ''' read from different fields of each entry.
        ''' </summary>
        Public Sub ReturnMaxMinP(ByRef MyN As Integer, ByRef MyPmin As Double, ByRef MyPmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint, OptConsiderCap As Boolean)
            MyPmin = 0
            MyPmax = 0
            ' With the cap option, each entry's Paxial sign decides where Pcap goes. Paxial 50
            ' with Pcap 70 lifts the max to 70, while Paxial -50 with Pcap 70 lowers the min to
            ' -70.
            If OptConsiderCap Then
                For i = 0 To S.PYpileRES.GetUpperBound(0)
                    MyPmax = Math.Max(MyPmax, S.PYpileRES(i).Paxial)
                    MyPmin = Math.Min(MyPmin, S.PYpileRES(i).PaxialBot)
                    If (S.PYpileRES(i).Paxial >= 0) Then
                        MyPmax = Math.Max(MyPmax, S.PYpileRES(i).Pcap)
                    Else
                        MyPmin = Math.Min(MyPmin, -S.PYpileRES(i).Pcap)
                    End If

                Next
            Else
                For i = 0 To S.PYpileRES.GetUpperBound(0)
                    MyPmax = Math.Max(MyPmax, S.PYpileRES(i).Paxial)
                    MyPmin = Math.Min(MyPmin, S.PYpileRES(i).PaxialBot)

                Next
            End If

        End Sub

        ''' <summary>
        ''' Takes the extremes straight from the array helpers on tf_shaft. Unlike the loops above,
        ''' these values are not seeded with 0.
        ''' </summary>
        Public Sub ReturnMaxMinSideShear(ByRef MyN As Integer, ByRef MyMmin As Double, ByRef MyMmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyMmin = Array_FindMin(S.tf_shaft)
            MyMmax = Array_FindMax(S.tf_shaft)
        End Sub
        ''' <summary>
        ''' Takes the extremes of the C array through the same helpers, without zero seeding.
        ''' </summary>
        Public Sub ReturnMaxMinSuOrC(ByRef MyN As Integer, ByRef MyMmin As Double, ByRef MyMmax As Double, ByRef S As MOD_HelicalPileResults.StressPoint)
            MyMmin = Array_FindMin(S.C)
            MyMmax = Array_FindMax(S.C)
        End Sub
        ''' <summary>
        ''' OptAxisType picks the series: 0 for XX, 1 for YY, 2 for the combined moments. MyN is not
        ''' read.
        ''' </summary>
        Public Sub Draw_Pile_Moments(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As System.Drawing.SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            ' Any runtime error, such as a stress point with no PYpileRES array, jumps to L0, so
            ' nothing further is drawn and no error reaches the caller.
            On Error GoTo L0

            Dim i As Integer, Pline() As Double, PlineBot() As Double


            ' Both arrays are sized to the result entries and start zero-filled, so an OptAxisType
            ' outside 0 to 2 still draws, but as a flat zero diagram.
            ReDim Pline(W.PYpileRES.GetUpperBound(0))
            ReDim PlineBot(W.PYpileRES.GetUpperBound(0))
            Select Case OptAxisType
                Case 0
                    ' The global-envelope setting switches to the *_global fields for the XX and
                    ' YY axes.
                    If LateralPileDrawing.DrawingSettings.UseGlobalEnvelope Then
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).MTOP_XX_global

                            PlineBot(i) = W.PYpileRES(i).MBOT_XX_global

                        Next
                    Else
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).MTOP_XX

                            PlineBot(i) = W.PYpileRES(i).MBOT_XX

                        Next
                    End If

                Case 1
                    If LateralPileDrawing.DrawingSettings.UseGlobalEnvelope Then
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).MTOP_YY_global

                            PlineBot(i) = W.PYpileRES(i).MBOT_YY_global

                        Next
                    Else
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).MTOP_YY

                            PlineBot(i) = W.PYpileRES(i).MBOT_YY

                        Next
                    End If


                ' The combined series has no global variant, so UseGlobalEnvelope is ignored here.
                Case 2
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = W.PYpileRES(i).MTOP_COMB

                        PlineBot(i) = W.PYpileRES(i).MBOT_COMB

                    Next
            End Select


            ' Moments are drawn with a black pen, using the RoundM and UnitM settings to format
            ' the values.
            Call Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, System.Drawing.Pens.Black, Offset, Pline, PlineBot, MOD_3D_Project.GeneralInfo().RoundM, MOD_3D_Project.Project3D.GeneralInfo.UnitM, False)
L0:
        End Sub
        ''' <summary>
        ''' Draws the cap moment as a mirrored pair of diagrams, first with the positive values and
        ''' then with their negation, both with a red 2-pixel pen.
        ''' </summary>
        Public Sub Draw_PileCap_Moment(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As System.Drawing.SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            On Error GoTo L0
            ' This pen is shared by both Draw_Along_Points calls.
            Dim MyPen As New System.Drawing.Pen(Brushes.Red, 2)
            Dim i As Integer, Pline() As Double, PlineBot() As Double


            ReDim Pline(W.PYpileRES.GetUpperBound(0))
            ReDim PlineBot(W.PYpileRES.GetUpperBound(0))
            Select Case OptAxisType
                Case 0
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = W.PYpileRES(i).McapXX

                        ' Top and bottom get the same value because each entry has a single cap
                        ' moment per axis.
                        PlineBot(i) = W.PYpileRES(i).McapXX

                    Next

                Case 1

                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = W.PYpileRES(i).McapYY

                        PlineBot(i) = W.PYpileRES(i).McapYY

                    Next

                Case 2
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        ' Case 2 plots the resultant cap moment. McapXX 6 and McapYY 8 give 10.
                        Pline(i) = Math.Sqrt((W.PYpileRES(i).McapXX ^ 2 + W.PYpileRES(i).McapYY ^ 2))

                        PlineBot(i) = Pline(i)
                    Next
            End Select


            ' First pass draws the positive side. The arrays are then overwritten in place for the
            ' second pass, so their order of use matters.
            Call Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, MyPen, Offset, Pline, PlineBot, MOD_3D_Project.GeneralInfo().RoundM, MOD_3D_Project.Project3D.GeneralInfo.UnitM, False)
            'Mi tocca fare questa forzatura per inversione...
            Select Case OptAxisType
                Case 0
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        ' Negated copy of the same values, so the second diagram mirrors the first
                        ' about the axis.
                        Pline(i) = -W.PYpileRES(i).McapXX

                        PlineBot(i) = -W.PYpileRES(i).McapXX

                    Next

                Case 1

                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = -W.PYpileRES(i).McapYY

                        PlineBot(i) = -W.PYpileRES(i).McapYY

                    Next

                Case 2
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        ' The negated resultant keeps the mirrored diagram symmetric with the
                        ' first one.
                        Pline(i) = -Math.Sqrt((W.PYpileRES(i).McapXX ^ 2 + W.PYpileRES(i).McapYY ^ 2))

                        PlineBot(i) = Pline(i)
                    Next
            End Select


            ' The second call passes two extra arguments, True and False, that the first call
            ' leaves out.
            Call Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, MyPen, Offset, Pline, PlineBot, MOD_3D_Project.GeneralInfo().RoundM, MOD_3D_Project.Project3D.GeneralInfo.UnitM, False, True, False)
L0:
        End Sub
        ''' <summary>
        ''' Shear diagram. It uses the same OptAxisType codes as Draw_Pile_Moments, even though the
        ''' Case order is written 1, 0, 2.
        ''' </summary>
        Public Sub Draw_Pile_Shears(ByRef g As System.Drawing.Graphics, ByVal MyN As Integer, ByRef W As MOD_HelicalPileResults.StressPoint, ByVal MyG As GraphDrawing2.GraphSettings, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double, ByRef MyFillBrush As System.Drawing.SolidBrush, ByRef Offset As Double, ByRef OptAxisType As Integer)
            ' Any runtime error skips to L0 and silently leaves the diagram undrawn.
            On Error GoTo L0

            Dim i As Integer, Pline() As Double, PlineBot() As Double


            ' Zero-filled arrays sized to the entries, so an unrecognised axis code draws a zero
            ' diagram.
            ReDim Pline(W.PYpileRES.GetUpperBound(0))
            ReDim PlineBot(W.PYpileRES.GetUpperBound(0))
            Select Case OptAxisType
                Case 1
                    ' For the YY axis, the global-envelope setting selects the *_global shear
                    ' fields.
                    If LateralPileDrawing.DrawingSettings.UseGlobalEnvelope Then
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).VTOP_YY_global

                            PlineBot(i) = W.PYpileRES(i).VBOT_YY_global

                        Next
                    Else
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).VTOP_YY

                            PlineBot(i) = W.PYpileRES(i).VBOT_YY

                        Next
                    End If

                Case 0
                    If LateralPileDrawing.DrawingSettings.UseGlobalEnvelope Then
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).VTOP_XX

                            PlineBot(i) = W.PYpileRES(i).VBOT_XX

                        Next
                    Else
                        For i = 0 To W.PYpileRES.GetUpperBound(0)
                            Pline(i) = W.PYpileRES(i).VTOP_XX_global

                            PlineBot(i) = W.PYpileRES(i).VBOT_XX_global

                        Next
                    End If

                ' The combined shear has no global variant and ignores UseGlobalEnvelope.
                Case 2
                    For i = 0 To W.PYpileRES.GetUpperBound(0)
                        Pline(i) = W.PYpileRES(i).VTOP_COMB

                        PlineBot(i) = W.PYpileRES(i).VBOT_COMB

                    Next
            End Select


            ' Shears pass RoundF and UnitF, where the moment diagram passes RoundM and UnitM.
            Call Draw_Along_Points(g, W, MyG, SCLDraw, Xo, Yo, MyFillBrush, System.Drawing.Pens.Black, Offset, Pline, PlineBot, MOD_3D_Project.GeneralInfo().RoundF, MOD_3D_Project.Project3D.GeneralInfo.UnitF, False)
L0:
        End Sub


    End Class




End Module
