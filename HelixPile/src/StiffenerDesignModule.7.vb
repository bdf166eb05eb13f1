' Computes the shear resistance of a connection's web panel and the force a stiffener must carry,
' and routes stiffener work to design or to checking. LRFD13_EquationJ10_9 builds a yield-based
' panel strength from the beam's flange and web sizes. It then picks a strength formula by preload
' state and load ratio, calls WebShear for the shear demand and EffectiveDb for the stiffener
' angle, and returns everything in one StiffenerEquation. WebShear and EffectiveDb do not change
' their ByRef arguments. AISC_360_16_STiffenerDesign records a warning and then disables,
' auto-designs or checks stiffeners according to the profile mode.
Partial Module StiffenerDesignModule

    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' The result holds the provided resistance, which is phiv scaled by AllowableResistance,
        ''' and a tension and a compression stiffener force that are always equal. phv only scales
        ''' the compression demand Vn, while Vstr, Cv and B_Beam go straight to WebShear.
        ''' </summary>
        Public Function LRFD13_EquationJ10_9(ByRef A_Beam As SteelConnection.ConnectionInput, ByVal Vstr As Double, ByVal Cv As Double, ByRef Conn_Results As SteelConnection.ConnectionResults, ByRef B_Beam As BeamLoadFunctions.BeamLoad, ByRef AllowableResistance As Double, ByRef phv As Double) As SteelConnection.StiffenerEquation

            ' Vn uses the magnitude of the compression force, so a negative compression gives the
            ' same demand as a positive one.
            Dim Vn As Double = Math.Abs(A_Beam.Compression) * phv

            Dim Afc As Double
            Dim Fy As Double = A_Beam.Beam.Fy
            Dim D As Double = A_Beam.Beam.D
            Dim tw As Double = A_Beam.Beam.tw
            Dim bf As Double = A_Beam.Beam.bf
            Dim tf As Double = A_Beam.Beam.tf
            Dim Vsrb As Double

            ' Setup results
            Dim Result As New SteelConnection.StiffenerEquation(BinaryResources.GetInt(21))
            ' The name set here is replaced at the end of the method by a decoded prefix plus the
            ' chosen lookup code.
            Result.EquationName = CStr(LRFD13_SetEquationNames(BinaryResources.GetInt(21)))

            ' Shear strength of unstiffened web panel
            Afc = BinaryResources.GetDouble(11) * A_Beam.Beam.bf * A_Beam.Beam.tf + (A_Beam.Beam.D - BinaryResources.GetDouble(11) * A_Beam.Beam.tf) * A_Beam.Beam.tw
            If Afc <= BinaryResources.GetDouble(8) Then Afc = BinaryResources.GetDouble(480)
            Vsrb = Fy * Afc

            ' Shear strength of stiffened Web panel
            Dim d0 As Double
            Dim phiv As Double
            Dim lookupcode As String
            Dim ThetaSt As Double
            Try
                ' Three flag blocks set d0 in turn, and any later block whose condition holds
                ' overwrites an earlier value. If no block assigns it, d0 stays at zero, and only
                ' the preloaded formulas read it.
                If If(A_Beam.IsCustomized, 1, 0) = BinaryResources.GetInt(1) And If(A_Beam.IsRigid, 1, 0) = BinaryResources.GetInt(1) And If(A_Beam.IsDetailed, 1, 0) = BinaryResources.GetInt(1) Then
                    Select Case A_Beam.SectionIndex
                        Case BinaryResources.GetInt(0)
                            ' Dividing by the cosine of the plate angle (PlateGap scaled by a
                            ' resource ratio) lengthens the secondary beam depth along the
                            ' inclined plate. When the stiffener flag term is zero, the angle is
                            ' zero and the depth is used unchanged.
                            d0 = A_Beam.SecondaryBeam.D / Math.Cos(A_Beam.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CInt(If(A_Beam.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                        Case BinaryResources.GetInt(3)
                            d0 = BinaryResources.GetDouble(431) * A_Beam.SecondaryBeam.bf / Math.Cos(A_Beam.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CInt(If(A_Beam.HasFlangeStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                            ' When the inclined clear web depth of the secondary beam exceeds the
                            ' beam flange width, the width-based length is replaced by the
                            ' inclined secondary web thickness.
                            If (A_Beam.SecondaryBeam.D - A_Beam.SecondaryBeam.tf * BinaryResources.GetDouble(11)) / Math.Cos(A_Beam.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CInt(If(A_Beam.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1)))) > bf Then
                                d0 = A_Beam.SecondaryBeam.tw / Math.Cos(A_Beam.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CInt(If(A_Beam.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                            End If
                    End Select
                End If

                If A_Beam.IsCustomized And If(A_Beam.IsRigid, 1, 0) = BinaryResources.GetInt(1) And If(A_Beam.IsDetailed, 1, 0) = BinaryResources.GetInt(1) Then
                    Select Case A_Beam.SectionIndex
                        Case BinaryResources.GetInt(0)
                            ' Math.Max holds d0 at a resource floor when Conn_Results.Nbear
                            ' reaches or exceeds ColumnFlange.
                            d0 = Math.Max(A_Beam.ColumnFlange - Conn_Results.Nbear, BinaryResources.GetDouble(16))
                        Case BinaryResources.GetInt(3)
                            d0 = A_Beam.ColumnDepth * BinaryResources.GetDouble(11)
                    End Select
                End If

                If If(A_Beam.IsCustomized, 1, 0) = BinaryResources.GetInt(1) And A_Beam.IsRigid And If(A_Beam.IsDetailed, 1, 0) = BinaryResources.GetInt(1) Then
                    Select Case A_Beam.SectionIndex
                        Case BinaryResources.GetInt(0)
                            d0 = A_Beam.SecondaryBeam.D / Math.Cos(A_Beam.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CInt(If(A_Beam.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                        Case BinaryResources.GetInt(3)
                            d0 = BinaryResources.GetDouble(431) * A_Beam.SecondaryBeam.bf / Math.Cos(A_Beam.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CInt(If(A_Beam.HasFlangeStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                            If (A_Beam.SecondaryBeam.D - A_Beam.SecondaryBeam.tf * BinaryResources.GetDouble(11)) / Math.Cos(A_Beam.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CInt(If(A_Beam.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1)))) > bf Then
                                d0 = A_Beam.SecondaryBeam.tw / Math.Cos(A_Beam.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90) * CInt(If(A_Beam.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))))
                            End If
                    End Select
                    ' The plate thickness is added in this block even when SectionIndex matched
                    ' neither case.
                    d0 = d0 + A_Beam.PlateMaterial.T
                End If

                ' Exactly one of the two IsPreloaded blocks runs, and each of its branches sets
                ' both phiv and lookupcode, so lookupcode is assigned before use unless an
                ' exception occurs.
                If Not A_Beam.IsPreloaded Then
                    If Vn <= BinaryResources.GetDouble(22) * Vsrb Then
                        phiv = BinaryResources.GetDouble(111) * Fy * D * tw
                        lookupcode = TextDecoder.Decode("", 61891)
                    Else
                        ' Above the ratio threshold, the base strength Fy·D·tw is multiplied by a
                        ' factor that falls linearly with Vn/Vsrb. For example, Vn 40 and Vsrb 100
                        ' give a ratio of 0.4, which is subtracted from the resource constant.
                        phiv = BinaryResources.GetDouble(111) * Fy * D * tw * (BinaryResources.GetDouble(52) - Vn / Vsrb)
                        lookupcode = TextDecoder.Decode("", 63234)
                    End If
                End If

                If A_Beam.IsPreloaded Then
                    If Vn <= BinaryResources.GetDouble(234) * Vsrb Then
                        ' The preloaded formulas add a flange term, bf times tf raised to a
                        ' resource power, divided by d0·D·tw. This makes d0 from the blocks above
                        ' part of the strength.
                        phiv = BinaryResources.GetDouble(111) * Fy * D * tw * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * bf * tf ^ BinaryResources.GetDouble(11) / (d0 * D * tw))
                        lookupcode = TextDecoder.Decode("", 59332)
                    Else
                        phiv = BinaryResources.GetDouble(111) * Fy * D * tw * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(43) * bf * tf ^ BinaryResources.GetDouble(11) / (d0 * D * tw))
                        ' The high-load branch starts from the same preloaded base as the low-load
                        ' branch and then scales it by a factor that changes linearly with
                        ' Vn/Vsrb.
                        phiv *= BinaryResources.GetDouble(1014) - BinaryResources.GetDouble(51) * Vn / Vsrb
                        lookupcode = TextDecoder.Decode("", 61693)
                    End If
                End If
                Result.EquationName = lookupcode & TextDecoder.Decode("", 58700)

            Catch ex As Exception
                ' Any exception while computing d0 or phiv replaces phiv with a resource constant
                ' and records a fallback lookup code, so the method still returns a result.
                phiv = BinaryResources.GetDouble(8)
                lookupcode = TextDecoder.Decode("", 58135)
            End Try
            ' This assignment overwrites the name set inside the Try block, so the returned name
            ' is always the decoded prefix followed by lookupcode.
            Result.EquationName = TextDecoder.Decode("", 63721) & lookupcode

            ' Setup return result
            Result.ResistanceProvided = phiv * AllowableResistance

            Dim Vstiff As Double
            ' The connection's Vy is passed as WebShear's Vdl and Vstr as its Vmax.
            Vstiff = WebShear(A_Beam, A_Beam.Vy, Vstr, Cv, B_Beam)

            Try
                ' ThetaSt is the angle whose tangent is the effective depth over the beam depth.
                ' For example, EffectiveDb 12 and D 12 give about 0.785 radians. A failure here
                ' falls back to a resource angle.
                ThetaSt = Math.Atan(EffectiveDb(A_Beam, Conn_Results) / A_Beam.Beam.D)
            Catch ex As Exception
                ThetaSt = BinaryResources.GetDouble(231)
            End Try
            ' The stiffener carries only the shear that phiv does not resist, resolved along its
            ' angle. For example, Vstiff 80, phiv 50 and ThetaSt 0.785 give 30 / 0.707 ≈ 42.4.
            ' Math.Max keeps the force from going below the resource floor when phiv already
            ' covers Vstiff.
            Result.StiffenerForceReqT = Math.Max(BinaryResources.GetDouble(8), (Vstiff - phiv) / Math.Cos(ThetaSt))
            Result.StiffenerForceReqC = Result.StiffenerForceReqT

            Return Result

        End Function

        ''' <summary>
        ''' Shear on Web plate thru stiffener
        ''' </summary>
        Public Function WebShear(ByRef A_Beam As SteelConnection.ConnectionInput, ByVal Vdl As Double, ByVal Vmax As Double, ByVal Cv As Double, ByRef B_Beam As BeamLoadFunctions.BeamLoad) As Double

            Dim Vstiff As Double
            ' Both section types use the same rule, and any other SectionIndex returns zero. When
            ' MomentX is at or above the threshold, Vdl is subtracted from both Vmax and Cv;
            ' otherwise it is added, and the larger magnitude wins. For example, Vmax 50, Cv 30
            ' and Vdl 20 give 30 in the first case and 70 in the second.
            Select Case A_Beam.SectionIndex
                Case BinaryResources.GetInt(0)
                    If B_Beam.MomentX >= BinaryResources.GetDouble(8) Then
                        Vstiff = Math.Max(Math.Abs(Vmax - (Vdl)), Math.Abs(Cv - (Vdl)))
                    Else
                        Vstiff = Math.Max(Math.Abs(Vmax + (Vdl)), Math.Abs(Cv + (Vdl)))
                    End If
                Case BinaryResources.GetInt(3)
                    If B_Beam.MomentX >= BinaryResources.GetDouble(8) Then
                        Vstiff = Math.Max(Math.Abs(Vmax - (Vdl)), Math.Abs(Cv - (Vdl)))
                    Else
                        Vstiff = Math.Max(Math.Abs(Vmax + (Vdl)), Math.Abs(Cv + (Vdl)))
                    End If
            End Select
            Return Vstiff
        End Function


        Public Function EffectiveDb(ByRef A_Beam As SteelConnection.ConnectionInput, ByRef Conn_Results As SteelConnection.ConnectionResults) As Double

            Dim Db As Double
            Dim ThetaWeb As Double
            Dim ThetaFlange As Double
            ' Each angle is zero when its stiffener flag term is zero, which makes the cosine
            ' divisor 1 and leaves the depth uninclined.
            ThetaWeb = CInt(If(A_Beam.HasWebStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))) * A_Beam.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ThetaFlange = CInt(If(A_Beam.HasFlangeStiffener, 1UI, 0UI) > CUInt(BinaryResources.GetInt(1))) * A_Beam.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            ' This is the base depth for each section type. An unmatched SectionIndex leaves Db at
            ' zero, which gives a zero ThetaSt in LRFD13_EquationJ10_9 for a nonzero beam depth.
            Select Case A_Beam.SectionIndex
                Case BinaryResources.GetInt(0)
                    Db = (A_Beam.SecondaryBeam.D - A_Beam.SecondaryBeam.tf / BinaryResources.GetDouble(11)) / Math.Cos(ThetaWeb)
                Case BinaryResources.GetInt(3)
                    Db = A_Beam.SecondaryBeam.tf * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43) / Math.Cos(ThetaFlange)
            End Select

            ' With the customized and detailed flags set, the base depth is discarded and IsRigid
            ' is not consulted. The first section type uses ColumnFlange minus Nbear with no
            ' floor, unlike d0. The other section type adds the inclined secondary web thickness
            ' to a scaled column depth.
            If A_Beam.IsCustomized And If(A_Beam.IsDetailed, 1, 0) = BinaryResources.GetInt(1) Then
                Select Case A_Beam.SectionIndex
                    Case BinaryResources.GetInt(0)
                        Db = A_Beam.ColumnFlange - Conn_Results.Nbear
                    Case BinaryResources.GetInt(3)
                        Db = BinaryResources.GetDouble(11) * A_Beam.ColumnDepth + A_Beam.SecondaryBeam.tw / Math.Cos(ThetaFlange)
                End Select
            End If

            Return Db

        End Function

        ''' <summary>
        ''' Helper Subroutine for AISC 360-16 triggers auto stiffener design or
        ''' checking of existing stiffeners based on options for "Stiffener Design"
        ''' </summary>
        Public Sub AISC_360_16_STiffenerDesign(ByRef A_Beam As SteelConnection.ConnectionInput, ByVal Mu As Double, ByVal Vy As Double,
                                                 ByRef Conn_Results As SteelConnection.ConnectionResults, ByRef UpdateStiffeners As Boolean)
            'check if SHEAR stiffeners should be designed 
            Select Case A_Beam.ProfileIndex - BinaryResources.GetInt(0)
                ' ProfileIndex, offset by a resource integer, selects the mode. Each mode first
                ' records a decoded warning, and a value that matches no mode does nothing.
                Case ModeNone
                    Conn_Results.TextWarnings.Add(TextDecoder.Decode("", 61375))
                    ' UseStiffeners is set from a resource integer compared with zero, and no
                    ' design or check is run.
                    Conn_Results.UseStiffeners = BinaryResources.GetInt(1) <> 0
                Case ModeOne
                    Conn_Results.TextWarnings.Add(TextDecoder.Decode("", 61630))
                    ' UpdateStiffeners is passed ByRef, so the design routine can change the
                    ' caller's flag.
                    AutoDesignStiffenerAISC_360_16(A_Beam, Mu, Vy, Conn_Results, UpdateStiffeners)
                Case ModeTwo
                    Conn_Results.TextWarnings.Add(TextDecoder.Decode("", 59987))
                    CheckStiffenerAISC_360_16(A_Beam, Mu, Vy, Conn_Results, UpdateStiffeners)
            End Select
        End Sub

    End Class

End Module
