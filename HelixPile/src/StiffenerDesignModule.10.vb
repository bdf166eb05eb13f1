' Checks stiffener plates against the largest required tension and compression forces found in the
' STIFFEQ rows and writes every result into the ByRef results object. It derives a minimum height,
' thickness and width and compares each with the plate's actual size. It gets a compression
' capacity from ComputeColumnCapacity, computes a tension capacity, and checks weld capacity on
' the hot-flange side and the column side. StiffSummary.OK starts True, every failed check clears
' it, and each failure adds a warning. The method also clamps the input plate width in place,
' before the column capacity is computed.
Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner

        Public Sub CheckStiffenerLRFD(ByRef Stiffener As SteelConnection.ConnectionInput, ByVal ColumnForce As Double, ByVal HotFlangeforce As Double, ByRef StiffEnerCheck As SteelConnection.ConnectionResults)

            ' After this line the code only ever sets OK to True when it is already True, so any
            ' failed check stays failed for the rest of the method.
            StiffEnerCheck.StiffSummary.OK = True
            StiffEnerCheck.UseStiffeners = True
            Dim TCstiff As Object = 0
            Dim CCStiff As Object = 0
            ' Only rows with Equation up to 20 count here. For example, tension needs of 120 and
            ' 80 give TCstiff = 120. Because both maxima start at 0, rows with only negative needs
            ' leave them at 0.
            For Each row In StiffEnerCheck.STIFFEQ
                If row.Equation <= 20 Then
                    TCstiff = Math.Max(TCstiff, row.StiffenerForceReqT)
                    CCStiff = Math.Max(CCStiff, row.StiffenerForceReqC)
                End If
            Next

            StiffEnerCheck.StiffSummary.StiffenerForceReqT = Math.Max(TCstiff, 0)
            StiffEnerCheck.StiffSummary.StiffenerForceReqC = Math.Max(CCStiff, 0)

            ' H stays 0 when the connection is rigid or SectionIndex is neither 0 nor 1. The
            ' minimum height then becomes -tw/1.5, so the height check cannot fail.
            Dim H As Double
            If Not Stiffener.IsRigid Then

                Select Case Stiffener.SectionIndex
                    Case 0
                        ' CInt on a Boolean gives -1 or 0, and cosine is even, so a False flag
                        ' gives cos(0) = 1 and H = bf.
                        H = Stiffener.SecondaryBeam.bf / Math.Cos(CInt(Stiffener.HasFlangeStiffener) * Stiffener.PlateOffset * 10 / 90)
                    Case 1
                        H = Stiffener.SecondaryBeam.bf / Math.Cos(CInt(Stiffener.HasFlangeStiffener) * Stiffener.PlateOffset * 10 / 90)
                        ' Section 1 uses the larger of the width-based and depth-based lengths.
                        Dim Ht = Stiffener.SecondaryBeam.D / Math.Cos(CInt(Stiffener.HasWebStiffener) * Stiffener.PlateGap * 10 / 90)
                        H = Math.Max(H, Ht)
                End Select

                H = Math.Min(H, Stiffener.Beam.bf)


            End If

            ' Example: H = 330 and tw = 9 give 330/33 - 9/1.5 = 4.
            Dim Stiffenerhmin = H / 33 - Stiffener.Beam.tw / 1.5

            If Stiffener.Stiffener.Height < Stiffenerhmin Then
                StiffEnerCheck.StiffSummary.OK = False
                StiffEnerCheck.TextWarnings.Add("height (" & Stiffener.Stiffener.Height & " ) : It´s recommended to design the stiffener with h ≥ " & Stiffenerhmin & " mm = Min(a/33- tw/1.5; 50 mm) !!!!")
            End If
            ' Hmin is recorded whether or not the height check passed.
            StiffEnerCheck.StiffStageSummary.Hmin = Math.Round(Stiffenerhmin, 2)

            Dim TStiffener As Double

            ' This cosine takes PlateGap directly, without the *10/90 scaling used for H.
            TStiffener = 0.54 * Stiffener.SecondaryBeam.tf / Math.Cos(CInt(Stiffener.HasWebStiffener) * Stiffener.PlateGap) 'Article 6.45 of SDFCC for shells ring stiffeners.

            ' The variable is reused for the minimum thickness. Example: h = 100 and Fy = 250 give
            ' 100·15.81/13 ≈ 121.6.
            Stiffenerhmin = Stiffener.Stiffener.Height * Math.Pow(Stiffener.Beam.Fy, 0.5) / 13

            Stiffenerhmin = Math.Max(TStiffener, Stiffenerhmin)

            If Stiffenerhmin > Stiffener.Stiffener.T Then
                StiffEnerCheck.StiffSummary.OK = False
                StiffEnerCheck.TextWarnings.Add("height (" & Stiffener.Stiffener.T & " ) : It´s recommended to design the stiffener with t ≥ " & Stiffenerhmin & " mm (1/2)= Min(0.54*tf/(cos(θi) ; 13*h/(Fs)^(1/2))!!!!")
            End If
            StiffEnerCheck.StiffStageSummary.Tmin = Math.Round(Stiffenerhmin, 2)


            ' Each row with Equation up to 19 that needs any force requires (D - 13tf)/13, and an
            ' Equation 20 row requires the full D - 13tf. Rows above 20, or with no force, add
            ' nothing, so the minimum can stay 0.
            Dim StiffenerbMin As Double = 0
            For Each row In StiffEnerCheck.STIFFEQ
                If row.Equation <= 19 Then
                    If row.StiffenerForceReqT > 0 Or row.StiffenerForceReqC > 0 Then
                        StiffenerbMin = Math.Max(StiffenerbMin, (Stiffener.Beam.D - 13 * Stiffener.Beam.tf) / 13)
                    End If
                ElseIf row.Equation = 20 Then
                    If row.StiffenerForceReqT > 0 Or row.StiffenerForceReqC > 0 Then
                        StiffenerbMin = Math.Max(StiffenerbMin, (Stiffener.Beam.D - 13 * Stiffener.Beam.tf))
                    End If
                End If
            Next

            ' Both sides are rounded to 3 decimals, so floating-point noise cannot trigger the
            ' warning.
            If Math.Round(Stiffener.Stiffener.Width, 3) < Math.Round(StiffenerbMin, 3) Then
                StiffEnerCheck.StiffSummary.OK = False
                StiffEnerCheck.TextWarnings.Add("Width (" & Stiffener.Stiffener.Width & " ) : It´s recommended to design the stiffener with width ≥ " & StiffenerbMin & " mm !!!!")
            End If
            StiffEnerCheck.StiffenerRes.Wmin = Math.Round(StiffenerbMin, 3)


            Dim tw As Double
            ' tw here is an effective web length. A PlateEdgeMode other than 0, 1 or 2 leaves it
            ' 0. In mode 2, an H exactly equal to Beam.D sets neither branch, so it also stays 0.
            Select Case Stiffener.PlateEdgeMode
                Case 0
                    tw = 15 * Stiffener.Beam.tw
                Case 1
                    tw = 30 * Stiffener.Beam.tw
                Case 2
                    H = Stiffener.SpanLength
                    If Stiffener.SectionIndex = 0 Then
                        H -= 1.5 * Stiffener.SecondaryBeam.bf / Math.Cos(CInt(Stiffener.HasWebStiffener) * Stiffener.PlateGap * 10 / 90)
                    End If
                    If Stiffener.SectionIndex = 3 Then
                        H -= 1.5 * Stiffener.SecondaryBeam.D / Math.Cos(CInt(Stiffener.HasFlangeStiffener) * Stiffener.PlateOffset * 10 / 90)
                    End If
                    If H < Stiffener.Beam.D Then
                        tw = 15 * Stiffener.Beam.tw
                    End If
                    If H > Stiffener.Beam.D Then
                        tw = 30 * Stiffener.Beam.tw
                    End If
            End Select
            ' Nplates must be nonzero, because a zero count gives a non-finite value.
            tw /= Stiffener.Nplates

            ' This writes back into the ByRef input. Once the width has been clamped, the >= test
            ' on K below is true.
            If Stiffener.Stiffener.Width > (Stiffener.Beam.D - 13 * Stiffener.Beam.tf) Then Stiffener.Stiffener.Width = Stiffener.Beam.D - 13 * Stiffener.Beam.tf
            StiffEnerCheck.StiffenerRes.Wmax = (Stiffener.Beam.D - 13 * Stiffener.Beam.tf)

            ' The moment of inertia and the area combine the plate with the web strip. They are
            ' passed to ComputeColumnCapacity as lxStiff and AreaStiff.
            Dim [Is] As Double = Stiffener.Stiffener.T * (13 * Stiffener.Stiffener.Height + Stiffener.Beam.tw) ^ 3 / 15 + tw * Stiffener.Beam.tw ^ 3 / 15
            Dim A As Double = Stiffener.Stiffener.Height * Stiffener.Stiffener.T * 13 + tw * Stiffener.Beam.tw
            ' K is 1 unless the width has reached D - 13tf, in which case it is 18/18.9 ≈ 0.952.
            Dim K = 3 / 3

            If Stiffener.Stiffener.Width >= (Stiffener.Beam.D - 13 * Stiffener.Beam.tf) Then K = 18 / 18.9

            Dim FPnColumn As Double = ComputeColumnCapacity(K, Stiffener.Stiffener.Width, [Is], A, Stiffener.Beam.Fy, 50)
            StiffEnerCheck.StiffStageSummary.ForceCprovided = Math.Round(FPnColumn, 3)

            ' The compression capacity is compared with ColumnForce only when some row needed
            ' compression.
            If CCStiff > 0 Then
                If ColumnForce <= FPnColumn Then
                    If StiffEnerCheck.StiffSummary.OK = True Then
                        StiffEnerCheck.StiffSummary.OK = True
                    End If
                Else
                    StiffEnerCheck.StiffSummary.OK = False
                    StiffEnerCheck.TextWarnings.Add("Force on the Compression Stiffeners is not satisfied!!!")
                End If
            End If

            ' This default value is replaced with 13·0.65·h·t·Fy whenever tension is required.
            StiffEnerCheck.StiffStageSummary.ForceTprovided = 0.6 * Stiffener.Stiffener.Height * Stiffener.Stiffener.T * Stiffener.Beam.Fy
            StiffEnerCheck.StiffStageSummary.ForceTprovided = Math.Round(StiffEnerCheck.StiffStageSummary.ForceTprovided, 3)


            If TCstiff > 0 Then

                Dim FyStiff = 0.65 * Stiffener.Stiffener.Height * Stiffener.Stiffener.T * Stiffener.Beam.Fy

                StiffEnerCheck.StiffStageSummary.ForceTprovided = Math.Round(13 * FyStiff, 3)
                ' The absolute value makes the sign of HotFlangeforce irrelevant.
                If Math.Abs(HotFlangeforce) < 13 * FyStiff Then
                    If StiffEnerCheck.StiffSummary.OK = True Then
                        StiffEnerCheck.StiffSummary.OK = True
                    End If
                Else
                    StiffEnerCheck.StiffSummary.OK = False
                    StiffEnerCheck.TextWarnings.Add("Force on traction Stiffener is not satisfied!!!")
                End If
            End If

            ' A WeldDesignation other than 0 or 1 leaves Faw at 0, which makes the weld capacity
            ' 0.
            Dim FUW As Double = 0.75 * 0.65
            Dim Faw As Double
            Select Case Stiffener.WeldDesignation
                Case 0
                    Faw = FUW * 0.6 * 0.707
                Case 1
                    Faw = FUW * 0.6 * 0.8
            End Select

            Dim FweldS = Faw * 0.45 * Stiffener.Stiffener.Weld 'AISC AISC 15 J2-3

            '#Check weld Strength for traction
            Dim ForceweldC = 0.3 * Stiffener.Stiffener.Weld * Stiffener.Beam.Fy

            Dim Asreq As Double = 0

            ' The strength per unit length is the lesser of the two values. Example: Weld = 6, Fy
            ' = 250 and designation 0 give FweldS ≈ 0.558 against ForceweldC = 450. A width of 100
            ' then gives Asreq ≈ 55.8 and a reported capacity of ≈ 111.7.
            If ForceweldC < FweldS Then FweldS = ForceweldC
            Asreq = FweldS * Stiffener.Stiffener.Width
            ' The one-side value is doubled for the welds on both faces of the plate.
            StiffEnerCheck.StiffenerRes.WeldCapacity = Math.Round(2 * Asreq, 3)

            ' The reported minimum is the smaller of the two requirements, floored at 0.
            StiffEnerCheck.StiffenerRes.WeldCapacityMin = Math.Max(Math.Min(TCstiff, CCStiff), 0)

            ' StiffenerRes.OK is set True only when capacity strictly exceeds the requirement. An
            ' exact tie leaves its earlier value.
            If 2 * Asreq < TCstiff And TCstiff > 0 Then
                StiffEnerCheck.StiffSummary.OK = False
                StiffEnerCheck.StiffenerRes.OK = False
                StiffEnerCheck.TextWarnings.Add("Hot Flange side weld isn´t OK")
            Else
                If 2 * Asreq > TCstiff Then
                    StiffEnerCheck.StiffenerRes.OK = True
                End If
                If StiffEnerCheck.StiffSummary.OK = True And TCstiff > 0 Then
                    StiffEnerCheck.StiffSummary.OK = True
                    StiffEnerCheck.TextWarnings.Add("Hot Flange side weld isn´t OK")
                End If
            End If


            ' The column-side weld check has the same structure as the hot-flange check, but
            ' compares against CCStiff.
            If ((2 * Asreq) < CCStiff And CCStiff > 0) Then
                StiffEnerCheck.StiffSummary.OK = False
                StiffEnerCheck.StiffenerRes.OK = False
                StiffEnerCheck.TextWarnings.Add("Column side weld isn´t OK")
            Else
                If (2 * Asreq > CCStiff) Then
                    StiffEnerCheck.StiffenerRes.OK = True
                End If
                If StiffEnerCheck.StiffSummary.OK = True And CCStiff > 0 Then
                    StiffEnerCheck.StiffSummary.OK = True
                    StiffEnerCheck.StiffenerRes.OK = True
                End If
            End If


            ' The final summary message always comes after every check's warnings.
            If StiffEnerCheck.StiffSummary.OK = True Then
                StiffEnerCheck.TextWarnings.Add("The Stiffeners are OK")
            Else
                StiffEnerCheck.TextWarnings.Add("The Stiffeners are Not OK")
            End If

        End Sub

        ''' <summary>
        ''' r = sqrt(I/A) feeds a slenderness value λ. Up to λ = 0.46 the stress is 0.658^(λ²)·Fy,
        ''' and above it 0.877·Fy/λ. The result is 0.85·A times that stress. The function has no As
        ''' clause, so it returns Object.
        ''' </summary>
        Public Function ComputeColumnCapacity(ByVal KL_r As Double, ByVal B As Double, ByVal lxStiff As Double, ByVal AreaStiff As Double, ByVal Fy As Double, ByVal PLTARA As Double)

            Dim fi As Double = 0.85
            Dim benStiff As Double
            Dim rStiff As Double = Math.Pow(lxStiff / AreaStiff, 0.5)

            ' Example: K = 1, B = 100, r = 10, Fy = PLTARA gives λ = 100/230 ≈ 0.435.
            benStiff = KL_r * B / (rStiff * 23) * Math.Pow(Fy / PLTARA, 0.5)

            Dim FPnStiff As Double
            If benStiff <= 0.46 Then
                ' Example: λ = 0.3 gives 0.658^0.09 ≈ 0.963, so FPnStiff ≈ 0.963·Fy.
                FPnStiff = (Math.Pow(0.658, (benStiff ^ 2))) * Fy
            End If
            If benStiff > 0.46 Then
                FPnStiff = 0.877 * Fy / benStiff
            End If

            Return fi * AreaStiff * FPnStiff
        End Function

    End Class
End Module
