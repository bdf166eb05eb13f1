' Assigns a lateral pressure to each clay spring along one wall using PpeckFHWA, and appends
' report text for the calculation to Detalle and Input_Suelos. A pressure ratio k1cu is settled
' first, either from integrated active and Rankine pressures or from the AASHTO option with Alpha.
' Next a surcharge sQv and a difference rCRT are read, and each node from bc to bb is walked. Only
' springs whose VoidRatio and Cohesion pass the test are changed. The value goes into R(muro) of
' the spring, so the WallSolver passed ByRef is modified in place. fase -1 covers the active
' springs and fase GetInt(0) covers the passive ones.
Imports System.Math

Partial Module SoilSpringSetup

    Public Sub FHWA_SetUndrainedClaysPeck(muro As Integer, ByRef etapas As WallAnalysis.WallSolver, fase As Integer, ByRef f3 As Double, ByRef Despreciar_Qav As Boolean, ByRef Detalle As String, ByRef intermedio As String, ByRef Usar_Reduccion_AASHTO As Boolean,
    ByRef Alpha As Double, ByRef Input_Suelos As FormulaFormatting.FractionBuilder, ByRef f3_m As Double, ByRef MINCU As Double, ByRef MAXCU As Double, ByRef Suelos As List(Of EarthPressure.SoilLayer2), ByRef InfoProyecto As ProjectInfoHelper.ProjectInfo2, ByRef nCapa As Integer)

        Dim i As Integer
        Dim Htot As Double, Hc As Double, sQv As Double, rCRT As Double, ps As Double, sig1 As Double
        ' Soil index of the last spring whose report block was written; -1 means no block has been
        ' written yet.
        Dim capaant As Integer = -1
        Dim sig3prof As String
        ' Default ratio; it is kept unless the AASHTO branch or the pressure-ratio branch below
        ' replaces it.
        Dim k1cu As Double = BinaryResources.GetDouble(9)
        'esta subrutina implementa el método de Peck expuesto en el manual FHWA 2010 para Arcillas blandas
        Detalle = Detalle & intermedio & TextDecoder.Decode("", 62406)

        ' With the AASHTO option on and Alpha equal to GetDouble(8), the ratio becomes
        ' GetDouble(9) plus Sin(Alpha).
        If Usar_Reduccion_AASHTO And If(Alpha = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then
            k1cu = BinaryResources.GetDouble(9) + Sin(Alpha)
        End If

        Dim pActiva As Double, pRankine As Double
        ' Base node of this wall; the loops below run from the top node bc down to this index.
        Dim ptoBase As Integer = etapas.RES.bb(muro)
        Dim ptoMedio As Integer
        Dim pArcilla As Double

        ' Without the AASHTO option, the ratio is taken from pressures integrated over the same
        ' node range and fase. The clay term is added to both integrals so the ratio includes it.
        ' For example, active 30, Rankine 40 and clay 10 give 40 / 50 = 0.8.
        If Not Usar_Reduccion_AASHTO Then
            pActiva = Integrate_ActivePressures(etapas, muro, BinaryResources.GetInt(1), ptoBase, fase)
            pRankine = IntegrateCalculate_ActiveRankinePressures(etapas, muro, BinaryResources.GetInt(1), ptoBase, fase)
            pArcilla = Integrate_mClayPressures(etapas, muro, BinaryResources.GetInt(1), ptoBase, fase, f3)
            pActiva += pArcilla
            pRankine += pArcilla
            ' Guards the division; when the Rankine sum fails this test, k1cu keeps its earlier
            ' value.
            If pRankine > BinaryResources.GetDouble(8) Then
                k1cu = pActiva / pRankine
            End If
        End If

        ' Retained height, taken as the elevation at the top node bc minus the elevation at the
        ' base node bb.
        Htot = etapas.RES.EL(etapas.RES.bc(muro)) - etapas.RES.EL(etapas.RES.bb(muro))

        Input_Suelos.Add_SimpleText(TextDecoder.Decode("", 57670) & CStr(muro))

        ' Only one of these two report layouts is written, and only when AASHTO is on and k1cu
        ' still compares equal to GetDouble(9). The second layout also lists the rounded active
        ' and Rankine sums.
        If If(k1cu = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) And Usar_Reduccion_AASHTO Then
            Input_Suelos.Add_TwoParameterAdd(TextDecoder.Decode("", 63282), TextDecoder.Decode("", 60734), TextDecoder.Decode("", 58620), "", TextDecoder.Decode("", 58510) & GeometryHelpers.ConfigTextSeven & TextDecoder.Decode("", 59125), "", CStr(Round(k1cu, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61679))
        ElseIf If(Usar_Reduccion_AASHTO, 1, 0) = BinaryResources.GetInt(1) And If(k1cu = BinaryResources.GetDouble(9), 1, 0) = BinaryResources.GetInt(1) Then
            Input_Suelos.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 61530), TextDecoder.Decode("", 60734), TextDecoder.Decode("", 62044), TextDecoder.Decode("", 58779), "", TextDecoder.Decode("", 62044), TextDecoder.Decode("", 59012), "", CStr(Round(k1cu, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62206), Round(pActiva, BinaryResources.GetInt(2)), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Round(pRankine, BinaryResources.GetInt(2)))
            Input_Suelos.Add_SimpleText(TextDecoder.Decode("", 57501))
        End If

        Detalle = Detalle & intermedio & TextDecoder.Decode("", 59516)

        ' Active springs use the AtRest V and T results; rCRT is the T value at the base minus the
        ' T value at the top.
        If fase = -1 Then
            sQv = etapas.AtRestV(etapas.RES.bb(muro), muro)
            rCRT = etapas.AtRestT(etapas.RES.bb(muro), muro) - etapas.AtRestT(etapas.RES.bc(muro), muro)
            Detalle = Detalle & intermedio & TextDecoder.Decode("", 57544) & CStr(sQv) & TextDecoder.Decode("", 62403)
            ' Node index a fraction of the way from bc toward bb, converted with CInt. It forces a
            ' report block at that depth even when the soil layer does not change.
            ptoMedio = CInt(etapas.RES.bc(muro) + (etapas.RES.bb(muro) - etapas.RES.bc(muro)) / BinaryResources.GetDouble(11))

            ' Side A springs are handled at every node in the range, while side B springs are
            ' handled only above the base node.
            For i = etapas.RES.bc(muro) To etapas.RES.bb(muro) Step BinaryResources.GetInt(0)
                sig3prof = ""
                Hc = etapas.RES.EL(etapas.RES.bc(muro)) - etapas.RES.EL(i)
                ' Only springs whose VoidRatio equals GetDouble(8) and whose Cohesion exceeds
                ' GetDouble(8) get the Peck pressure; all other springs keep their R value.
                If etapas.ActiveSpringsA(i).VoidRatio(muro) = BinaryResources.GetDouble(8) And etapas.ActiveSpringsA(i).Cohesion(muro) > BinaryResources.GetDouble(8) Then
                    ' The first call supplies the pressure and fills sig3prof with the text for
                    ' this spring.
                    sig1 = PpeckFHWA(etapas.ActiveSpringsA(i), muro, sQv, Hc, Htot, ps, f3, Despreciar_Qav, sig3prof, intermedio & TextDecoder.Decode("", 58781), k1cu, Alpha, CBool(BinaryResources.GetInt(1)), Input_Suelos, f3_m, MINCU, MAXCU, Suelos, InfoProyecto, rCRT, nCapa)
                    etapas.ActiveSpringsA(i).R(muro) = sig1
                    ' A report block is written at the base node, at ptoMedio, or when the
                    ' soil-index comparison passes. Afterwards capaant is updated so later nodes
                    ' can be compared against this layer.
                    If If(capaant = etapas.ActiveSpringsA(i).SoilIndex(muro), 1, 0) = BinaryResources.GetInt(1) Or i = etapas.RES.bb(muro) Or i = ptoMedio Then
                        Detalle = Detalle & intermedio & TextDecoder.Decode("", 59701) & CStr(Round(etapas.RES.EL(i), BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62403)
                        Detalle = Detalle & sig3prof
                        capaant = etapas.ActiveSpringsA(i).SoilIndex(muro)
                        Input_Suelos.Add_SimpleText(TextDecoder.Decode("", 57440) & CStr(Round(etapas.RES.EL(i), BinaryResources.GetInt(2))) & InfoProyecto.Grade & TextDecoder.Decode("", 60329) & Suelos(etapas.ActiveSpringsA(i).SoilIndex(muro)).Name)
                        ' Second call with the opposite flag and the same inputs; its return value
                        ' is not used, so R(muro) keeps the value from the first call.
                        PpeckFHWA(etapas.ActiveSpringsA(i), muro, sQv, Hc, Htot, ps, f3, Despreciar_Qav, sig3prof, intermedio & TextDecoder.Decode("", 58781), k1cu, Alpha, CBool(BinaryResources.GetInt(0)), Input_Suelos, f3_m, MINCU, MAXCU, Suelos, InfoProyecto, rCRT, nCapa)
                    End If
                    sig3prof = ""
                End If
                ' AndAlso skips reading ActiveSpringsB at the base node, so side B is never
                ' touched at index bb.
                If i < etapas.RES.bb(muro) AndAlso (etapas.ActiveSpringsB(i).VoidRatio(muro) = BinaryResources.GetDouble(8) And etapas.ActiveSpringsB(i).Cohesion(muro) > BinaryResources.GetDouble(8)) Then
                    sig1 = PpeckFHWA(etapas.ActiveSpringsB(i), muro, sQv, Hc, Htot, ps, f3, Despreciar_Qav, sig3prof, intermedio & TextDecoder.Decode("", 58781), k1cu, Alpha, CBool(BinaryResources.GetInt(1)), Input_Suelos, f3_m, MINCU, MAXCU, Suelos, InfoProyecto, rCRT, nCapa)
                    etapas.ActiveSpringsB(i).R(muro) = sig1
                    If capaant <> etapas.ActiveSpringsB(i).SoilIndex(muro) Then
                        Detalle = Detalle & intermedio & TextDecoder.Decode("", 59701) & CStr(Round(etapas.RES.EL(i), BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62403)
                        Detalle = Detalle & sig3prof
                        capaant = etapas.ActiveSpringsB(i).SoilIndex(muro)
                        Input_Suelos.Add_SimpleText(TextDecoder.Decode("", 57440) & CStr(Round(etapas.RES.EL(i), BinaryResources.GetInt(2))) & InfoProyecto.Grade & TextDecoder.Decode("", 60329) & Suelos(etapas.ActiveSpringsB(i).SoilIndex(muro)).Name)
                        PpeckFHWA(etapas.ActiveSpringsB(i), muro, sQv, Hc, Htot, ps, f3, Despreciar_Qav, sig3prof, intermedio & TextDecoder.Decode("", 58781), k1cu, Alpha, CBool(BinaryResources.GetInt(0)), Input_Suelos, f3_m, MINCU, MAXCU, Suelos, InfoProyecto, rCRT, nCapa)
                    End If
                End If
                ' Cleared after each node so that text for one spring is not appended to Detalle
                ' again for the next node.
                sig3prof = ""
            Next i
        End If

        ' The passive branch uses ResultsRa at the base node as its surcharge.
        If fase = BinaryResources.GetInt(0) Then
            sQv = etapas.ResultsRa(etapas.RES.bb(muro), muro)
            ' rCRT is the AtRestU value at the base minus the value at the top, matching the
            ' active branch but read from U.
            rCRT = etapas.AtRestU(etapas.RES.bb(muro), muro) - etapas.AtRestU(etapas.RES.bc(muro), muro)
            Detalle = Detalle & intermedio & TextDecoder.Decode("", 57544) & CStr(sQv) & TextDecoder.Decode("", 62403)

            For i = etapas.RES.bc(muro) To etapas.RES.bb(muro) Step BinaryResources.GetInt(0)
                Hc = etapas.RES.EL(etapas.RES.bc(muro)) - etapas.RES.EL(i)
                sig3prof = ""
                ' Same qualification test and two-call pattern as the active branch, applied to
                ' PassiveSpringsA. Here the return value is written straight into R(muro).
                If etapas.PassiveSpringsA(i).VoidRatio(muro) = BinaryResources.GetDouble(8) And etapas.PassiveSpringsA(i).Cohesion(muro) > BinaryResources.GetDouble(8) Then
                    etapas.PassiveSpringsA(i).R(muro) = PpeckFHWA(etapas.PassiveSpringsA(i), muro, sQv, Hc, Htot, ps, f3, Despreciar_Qav, sig3prof, intermedio & TextDecoder.Decode("", 58781), k1cu, Alpha, CBool(BinaryResources.GetInt(1)), Input_Suelos, f3_m, MINCU, MAXCU, Suelos, InfoProyecto, rCRT, nCapa)
                    ' ptoMedio is assigned only in the fase -1 branch, so here it holds whatever
                    ' value it had when this branch is reached.
                    If If(capaant = etapas.PassiveSpringsA(i).SoilIndex(muro), 1, 0) = BinaryResources.GetInt(1) Or i = etapas.RES.bb(muro) Or i = ptoMedio Then
                        Detalle = Detalle & intermedio & TextDecoder.Decode("", 59701) & CStr(Round(etapas.RES.EL(i), BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62403)
                        Detalle = Detalle & sig3prof
                        capaant = etapas.PassiveSpringsA(i).SoilIndex(muro)
                        Input_Suelos.Add_SimpleText(TextDecoder.Decode("", 57440) & CStr(Round(etapas.RES.EL(i), BinaryResources.GetInt(2))) & InfoProyecto.Grade & TextDecoder.Decode("", 60329) & Suelos(etapas.PassiveSpringsA(i).SoilIndex(muro)).Name)
                        PpeckFHWA(etapas.PassiveSpringsA(i), muro, sQv, Hc, Htot, ps, f3, Despreciar_Qav, sig3prof, intermedio & TextDecoder.Decode("", 58781), k1cu, Alpha, CBool(BinaryResources.GetInt(0)), Input_Suelos, f3_m, MINCU, MAXCU, Suelos, InfoProyecto, rCRT, nCapa)
                    End If
                    sig3prof = ""
                End If
                ' Side B passive springs follow the same rule as the active ones: excluded at the
                ' base node and reported only when the soil index differs from capaant.
                If i < etapas.RES.bb(muro) AndAlso (etapas.PassiveSpringsB(i).VoidRatio(muro) = BinaryResources.GetDouble(8) And etapas.PassiveSpringsB(i).Cohesion(muro) > BinaryResources.GetDouble(8)) Then
                    etapas.PassiveSpringsB(i).R(muro) = PpeckFHWA(etapas.PassiveSpringsB(i), muro, sQv, Hc, Htot, ps, f3, Despreciar_Qav, sig3prof, intermedio & TextDecoder.Decode("", 58781), k1cu, Alpha, CBool(BinaryResources.GetInt(1)), Input_Suelos, f3_m, MINCU, MAXCU, Suelos, InfoProyecto, rCRT, nCapa)
                    If capaant <> etapas.PassiveSpringsB(i).SoilIndex(muro) Then
                        Detalle = Detalle & intermedio & TextDecoder.Decode("", 59701) & CStr(Round(etapas.RES.EL(i), BinaryResources.GetInt(2))) & TextDecoder.Decode("", 62403)
                        Detalle = Detalle & sig3prof
                        capaant = etapas.PassiveSpringsB(i).SoilIndex(muro)
                        Input_Suelos.Add_SimpleText(TextDecoder.Decode("", 57440) & CStr(Round(etapas.RES.EL(i), BinaryResources.GetInt(2))) & InfoProyecto.Grade & TextDecoder.Decode("", 60329) & Suelos(etapas.PassiveSpringsB(i).SoilIndex(muro)).Name)
                        PpeckFHWA(etapas.PassiveSpringsB(i), muro, sQv, Hc, Htot, ps, f3, Despreciar_Qav, sig3prof, intermedio & TextDecoder.Decode("", 58781), k1cu, Alpha, CBool(BinaryResources.GetInt(0)), Input_Suelos, f3_m, MINCU, MAXCU, Suelos, InfoProyecto, rCRT, nCapa)
                    End If
                    sig3prof = ""
                End If
            Next i
        End If
    End Sub

End Module
