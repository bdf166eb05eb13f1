Partial Module StiffenerDesignModule

    Partial Public Class StiffenerDesigner

        ''' <summary>
        ''' Searches for a passing plate layout by calling Check8TensionBasePlateBoltsASD over and
        ''' over and reading Brace.PlateMaterial.OK and AnchorsOK after each call. First it steps
        ''' GaugeD_LR, then steps the plate thickness BearingTf with GaugeD_LR held, then sizes the
        ''' weld throat, then thickens the plate further if the anchor checks still fail. Each call
        ''' appends its own warnings to Result.TextWarnings, so that list grows with every trial.
        ''' </summary>
        Public Sub AutoDesign8TensionBasePlateBoltsASD(ByRef Brace As SteelConnection.ConnectionInput, ByVal BPType As Integer,
                              ByVal Nt As Double, ByVal Vt As Double, ByVal Mt As Double,
                              ByVal tf As Double, ByVal bf As Double, ByVal tw As Double, ByVal CrossSectionDepth As Double, ByVal BearingWidth As Double,
                              ByVal GaugeS As Double, ByVal Axial_FactoredLoad_tension_Nt As Double,
                              ByVal Lateral_FactoredLoad_Vz As Double, ByVal Moment_FactoredLoad_Mt As Double, ByVal Axial_FactoredLoad_compression_Nc As Double,
                              ByVal GaugeD_LR90 As Double, ByVal GaugeD As Double,
                              ByVal WeldStrength As Double,
                              ByRef Result As SteelConnection.ConnectionResults)

            Dim GaugeD_k As Integer
            Dim GaugeD_LR As Double
            Dim BearingTf As Double
            Dim strTemp As String = ""
            Dim strRdy As String = ""
            Dim strPlate As String = ""
            Dim strAuto As String = ""
            Dim Tweld As Double

            ' BPType is offset by a resource integer before matching; any other result leaves
            ' strAuto empty, so the messages below carry no type text.
            Select Case BPType - BinaryResources.GetInt(0)
                Case 0 : strAuto = TextDecoder.Decode("", 58133)
                Case 1 : strAuto = TextDecoder.Decode("", 58035)
                Case 2 : strAuto = TextDecoder.Decode("", 63371)
                Case 3 : strAuto = TextDecoder.Decode("", 60981)
            End Select
            'The default value for the base plate thickness tPL
            BearingTf = BinaryResources.GetDouble(17)

            'iterate for gauge D_LR
            For GaugeD_k = BinaryResources.GetInt(1) To BinaryResources.GetInt(18) Step BinaryResources.GetInt(0)

                ' The candidate is a fixed start plus the loop counter times a fixed increment, so
                ' GaugeD_LR grows linearly with GaugeD_k.
                GaugeD_LR = BinaryResources.GetDouble(707) + GaugeD_k * BinaryResources.GetDouble(467)

                ' Arguments fill Check8TensionBasePlateBoltsASD's parameters strictly by position:
                ' GaugeD_LR lands in boltDiameter, Nt in boltToFlange, Vt in gage, Mt in
                ' plateHeight, tf in plateWidth, BearingTf in plateThickness and bf in plateFy.
                ' Reordering either list changes what every value means inside the check.
                Check8TensionBasePlateBoltsASD(Brace, GaugeD_LR, BPType, Nt, Vt, Mt, tf, BearingTf, bf, GaugeS, CrossSectionDepth, BearingWidth,
                    GaugeS, Axial_FactoredLoad_tension_Nt,
                    Lateral_FactoredLoad_Vz, Moment_FactoredLoad_Mt, Axial_FactoredLoad_compression_Nc,
                    GaugeD_LR90, GaugeD, WeldStrength,
                    Result
                    )


                ' Inside the check, OK is assigned last by the plate-thickness comparison, so that
                ' is the result read here.
                If Brace.PlateMaterial.OK Then

                    ' strRdy is rebuilt, not appended, on each pass, so only the message for the
                    ' last candidate tried reaches the final warning.
                    strRdy = TextDecoder.Decode("", 63126) & strAuto & TextDecoder.Decode("", 62459) & GaugeD_LR & TextDecoder.Decode("", 62145)

                    strRdy = strRdy & TextDecoder.Decode("", 60079)
                    ' A For loop compares its counter with the limit before the next pass, so
                    ' assigning the counter ends the search only when the value lies past the
                    ' limit. GaugeD_LR is not recomputed after the loop and keeps the candidate
                    ' just checked.
                    GaugeD_k = BinaryResources.GetInt(19)
                Else

                    strRdy = TextDecoder.Decode("", 61922) & strAuto & TextDecoder.Decode("", 62459) & GaugeD_LR & TextDecoder.Decode("", 62145)

                    strRdy = strRdy & TextDecoder.Decode("", 60079)
                End If

            Next GaugeD_k

            ' GaugeD_LR stays at the value the first loop ended with; only the plate thickness
            ' varies here.
            For GaugeD_k = BinaryResources.GetInt(1) To BinaryResources.GetInt(21) Step BinaryResources.GetInt(0)

                ' Each thickness is the default base plus a fixed step times the counter,
                ' independent of the thickness tried before.
                BearingTf = BinaryResources.GetDouble(17) + BinaryResources.GetDouble(1) * GaugeD_k

                Check8TensionBasePlateBoltsASD(Brace, GaugeD_LR, BPType, Nt, Vt, Mt, tf, BearingTf, bf, GaugeS, CrossSectionDepth, BearingWidth,
                    GaugeS, Axial_FactoredLoad_tension_Nt,
                    Lateral_FactoredLoad_Vz, Moment_FactoredLoad_Mt, Axial_FactoredLoad_compression_Nc,
                    GaugeD_LR90, GaugeD, WeldStrength,
                    Result
                    )

                If Brace.PlateMaterial.OK Then
                    strPlate = TextDecoder.Decode("", 60048) & BearingTf & TextDecoder.Decode("", 63582)
                    strPlate = strPlate & TextDecoder.Decode("", 60079)
                    ' Same early-exit pattern as the gauge loop; BearingTf keeps the last value
                    ' tried, whether it passed or not.
                    GaugeD_k = BinaryResources.GetInt(22)
                Else
                    strPlate = TextDecoder.Decode("", 59298) & BearingTf & TextDecoder.Decode("", 63582)
                    strPlate = strPlate & TextDecoder.Decode("", 60079)
                End If

            Next GaugeD_k

            ' The minimum throat rises with the secondary beam's Fy and with
            ' Axial_FactoredLoad_tension_Nt, and falls with Result.WeldStrength.Fexx. The caller
            ' must fill in Fexx beforehand; a zero gives an infinite or NaN Double.
            Tweld = BinaryResources.GetDouble(111) * Brace.SecondaryBeam.Fy * Axial_FactoredLoad_tension_Nt / (BinaryResources.GetDouble(11) * Result.WeldStrength.Fexx)

            Tweld = Tweld / BinaryResources.GetDouble(487)

            If (Brace.ThroatThickness < Tweld) Then

                ' The throat is scaled up, offset, rounded and scaled back by the same divisor, so
                ' the rounding happens in scaled units. The stored throat is only ever raised
                ' here.
                Brace.ThroatThickness = Math.Round(Tweld * BinaryResources.GetDouble(487) + BinaryResources.GetDouble(17), BinaryResources.GetInt(1)) / BinaryResources.GetDouble(487)

                strAuto = strAuto & TextDecoder.Decode("", 57974) & Math.Round(Tweld, BinaryResources.GetInt(15)) & TextDecoder.Decode("", 61834) & Brace.ThroatThickness & TextDecoder.Decode("", 63582)

                strAuto = strAuto & TextDecoder.Decode("", 60079)

            End If


            ' TweldsMin only rises; Check8TensionBasePlateBoltsASD also raises it with its own
            ' web-based minimum.
            Result.TweldsMin = Math.Max(Result.TweldsMin, Tweld)

            ' Inside the check, AnchorsOK is set by the shear comparison and then again by the
            ' bearing comparison, so it reflects bearing.
            If Not Brace.PlateMaterial.AnchorsOK Then

                For GaugeD_k = BinaryResources.GetInt(1) To BinaryResources.GetInt(19) Step BinaryResources.GetInt(0)
                    ' The thickness grows from its current value rather than from the counter,
                    ' continuing where the thickness search stopped.
                    BearingTf = BearingTf + BinaryResources.GetDouble(1)

                    Check8TensionBasePlateBoltsASD(Brace, GaugeD_LR, BPType, Nt, Vt, Mt, tf, BearingTf, bf, GaugeS, CrossSectionDepth, BearingWidth,
                        GaugeS, Axial_FactoredLoad_tension_Nt,
                        Lateral_FactoredLoad_Vz, Moment_FactoredLoad_Mt, Axial_FactoredLoad_compression_Nc,
                        GaugeD_LR90, GaugeD, WeldStrength,
                        Result
                        )


                    If Brace.PlateMaterial.AnchorsOK Then
                        GaugeD_k = BinaryResources.GetInt(20)
                    End If

                Next GaugeD_k

            End If

            strTemp = strTemp & strRdy & strPlate
            Result.TextWarnings.Add(strTemp)

            ' The chosen thickness and gauge are written back only after every search has
            ' finished.
            Brace.PlateMaterial.T = BearingTf

            Brace.PlateMaterial.GaugeDLR = GaugeD_LR


            ' This re-run with the stored values makes Result.BasePlateRes and the flags describe
            ' the final layout rather than the last trial.
            Check8TensionBasePlateBoltsASD(Brace, GaugeD_LR, BPType, Nt, Vt, Mt, tf, BearingTf, bf, GaugeS, CrossSectionDepth, BearingWidth,
                    GaugeS, Axial_FactoredLoad_tension_Nt,
                    Lateral_FactoredLoad_Vz, Moment_FactoredLoad_Mt, Axial_FactoredLoad_compression_Nc,
                    GaugeD_LR90, GaugeD, WeldStrength,
                    Result
                        )
            Result.Nbear = BearingWidth + BearingTf

        End Sub


    End Class

End Module
