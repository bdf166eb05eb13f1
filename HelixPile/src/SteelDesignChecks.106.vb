Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Runs one allowable-stress check for axial load plus biaxial bending, building Report
        ''' (copied into Text at the end) and the DesignOutputs formula trail. Allowable stresses
        ''' come from AREMA_2021_Pn, AREMA_2021_Fb1 and AREMA_2021_Fb2, and AREMA_2021_SteelCheck
        ''' combines them with the actual stresses. MemberDesignSteel fields written on the way are
        ''' read back later, so the call order matters.
        ''' </summary>
        Public Sub AREMA_2021_ALLOWABLE_BeamCheck(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef W As SteelCodes.SteelCode, ByRef SteelDesign As BeamLoadFunctions.BeamLoad, ByRef MemberDesignSteel As SteelBeamXml.BeamCheckData, ByRef Text As String, ByRef DesignOutputs As FormulaFormatting.FractionBuilder, ByRef UserInputs As ProjectInfoHelper.ProjectInfo2)

            Dim fra As Double
            Dim UnitText As String
            Dim FileName As String
            Dim Report As String
            Dim Fb_y As Double, Fb_x As Double
            Dim FormulaText As String
            ' Both are numeric values passed to Add_TwoParameterMultiply below; they add no line
            ' breaks to any text.
            Dim CrLf As Double = BinaryResources.GetDouble(177)
            Dim CrLf1 As Double = BinaryResources.GetDouble(177)

            ' Absolute values drop the sign so each term adds; for example MomentX = -40 and
            ' Offset = 5 give Mux = 45.
            Dim Mux As Double = Math.Abs(SteelDesign.MomentX) + Math.Abs(SteelDesign.Offset)
            Dim Muy As Double = Math.Abs(SteelDesign.MomentY) + Math.Abs(SteelDesign.Spacing)

            ' fra keeps the sign of AxialForce, which the SD test below relies on; a zero area
            ' yields an infinite or NaN stress, not an exception, since this is Double division.
            fra = SteelDesign.AxialForce / Section.A
            ' For example Mux = 45, UserInputs.Scale = 12 and Sxx = 54 give Fb_x = 10.
            Fb_x = Mux * UserInputs.Scale / Section.Sxx
            Fb_y = Muy * UserInputs.Scale / Section.Syy

            ' Only the text is rounded, with digit counts taken from UserInputs; the stresses used
            ' later stay unrounded, and Math.Round throws on a digit count outside 0 to 15.
            FormulaText = "Area = " & Math.Round(SteelDesign.AxialForce, UserInputs.Style) & " / " & Math.Round(Section.A, UserInputs.Precision) & " = " & Math.Round(fra, UserInputs.Style) & UserInputs.Material & " / " & UserInputs.Texture
            DesignOutputs.Formulas.Add("" & FormulaText & "")
            FormulaText = "Sx = " & Math.Round(Math.Abs(SteelDesign.MomentX), UserInputs.Flags) & "" & Math.Round(Math.Abs(SteelDesign.Offset), UserInputs.Flags) & " / " & Math.Round(Section.Sxx, UserInputs.Decimals) & UserInputs.Pattern & " = " & Math.Round(Fb_x, UserInputs.Style) & UserInputs.Material & " / " & UserInputs.Texture
            DesignOutputs.Formulas.Add("" & FormulaText & "")
            FormulaText = "Sy = " & Math.Round(Math.Abs(SteelDesign.MomentY), UserInputs.Flags) & "" & Math.Round(Math.Abs(SteelDesign.Spacing), UserInputs.Flags) & " / " & Math.Round(Section.Syy, UserInputs.Decimals) & UserInputs.Pattern & " = " & Math.Round(Fb_y, UserInputs.Style) & UserInputs.Material & " / " & UserInputs.Texture
            DesignOutputs.Formulas.Add("" & FormulaText & "")


            ' Type codes 0, 1 and 2 add a shape tag, IsCustom adds its tag on top of that, and any
            ' other type code adds none.
            FileName = "Section Selected  = " & Section.DES & vbCr
            If Section.Type = 0 Then FileName = FileName & " <W Shape>  "
            If Section.Type = 1 Then FileName = FileName & " <Rectangular Tube>  "
            If Section.Type = 2 Then FileName = FileName & " <Round Hollow Tube>  "
            If Section.IsCustom = True Then FileName = FileName & " <Custom>  "
            ' The trail gets the label before Section.Section is appended, so only Report carries
            ' the section name.
            DesignOutputs.Formulas.Add("" & FileName & "")
            FileName = FileName & Section.Section & vbCr

            Report = Report & FileName & vbCr


            FileName = "Lbx = " & Math.Round(SteelDesign.Offset, 2) & UserInputs.Packaging & "     and   Lby = " & Math.Round(SteelDesign.Spacing) & UserInputs.Packaging
            DesignOutputs.Formulas.Add("" & FileName & "")

            Report = Report & FileName & vbCr

            FileName = Check_KLR(Section, SteelDesign, MemberDesignSteel)

            Report = Report & FileName


            Dim T1 As Double, TrB As Double
            Dim SD As Boolean
            Dim A15 As Double, A16 As Double, Fb1 As Double, Fb2 As Double, A18 As Double, A19 As Double

            DesignOutputs.Add_SimpleText("ALLOWABLE COMPRESSION STRESS")

            ' Math.Max raises an axial stress below the GetDouble(8) value to that value. T1 and
            ' TrB start at zero and are forwarded to AREMA_2021_Pn; the ByRef compactness fields,
            ' as this call leaves them, drive the Select Case blocks below.
            AASHTO_9TH_IS_SLENDER(Section, Math.Max(fra, BinaryResources.GetDouble(8)), Section.WebIsCompact, Section.WebIsCompactB, Section.FlangeIsCompact, Section.FlangeIsCompactB, DesignOutputs, T1, TrB)

            ' Code 0 means compact and anything else not compact; here only the flange text
            ' reaches DesignOutputs, while the web text goes to Report only.
            If Section.Type = 0 Or Section.Type = 3 Or Section.IsCustom = True Or Section.Type = 2 Then
                Select Case Section.WebIsCompact
                    Case 0
                        FileName = "Web Compact"
                    Case Else
                        FileName = "Web Not Compact"
                End Select
                Report = Report & FileName & vbCr
                Select Case Section.FlangeIsCompact
                    Case 0
                        FileName = "Flange Compact"
                    Case Else
                        FileName = "Flange Not Compact"
                End Select
                DesignOutputs.Add_SimpleText(FileName)
                Report = Report & FileName & vbCr
            End If

            ' A custom section of type 1 also passes the test above, so its web line is written
            ' twice.
            If Section.Type = 1 Then
                Select Case Section.WebIsCompact
                    Case 0
                        FileName = "Web Compact"
                    Case Else
                        FileName = "Web Not Compact"
                End Select
                DesignOutputs.Add_SimpleText(FileName)
                Report = Report & FileName & vbCr
            End If


            ' Both branches write the same line; only below the GetDouble(8) value does SD become
            ' True, and SD then goes to AREMA_2021_Pn.
            If fra >= BinaryResources.GetDouble(8) Then
                Report = Report & "Lx/Ry = " & Math.Round(Math.Abs(fra), 2) & vbCr
            Else
                Report = Report & "Lx/Ry = " & Math.Round(Math.Abs(fra), 2) & vbCr
                SD = True
            End If
            Report = Report & "" & Math.Round(Math.Abs(Fb_x), 2) & vbCr
            Report = Report & "" & Math.Round(Math.Abs(Fb_y), 2) & vbCr


            'CAPACITY OF MEMBER AS PER AASHTO
            MemberDesignSteel.Pa = AREMA_2021_Pn(Section, MemberDesignSteel, UserInputs, DesignOutputs, Section.WebIsCompact, Section.FlangeIsCompact, T1, TrB, A15, SD, SteelDesign.MomentY)

            ' AREMA_2021_Pn returned the Fa stress in A15 through its L_Lu ByRef parameter, so Pa
            ' = A15 × Section.A; ShearDemand carries that stress to AREMA_2021_SteelCheck as the
            ' axial capacity.
            MemberDesignSteel.ShearDemand = A15
            A16 = MemberDesignSteel.Pa

            If SteelDesign.AxialForce >= BinaryResources.GetDouble(8) Then
                Report = Report & "Capacity in Compression = " & Math.Round(MemberDesignSteel.Pa, 2) & " " & UnitText & vbCr
                DesignOutputs.Add_TwoParameterMultiply("Allow = ", "A", GeometryHelpers.ConfigTextTwo,
                                                       "Area", "Allow = ", "",
                                                       Math.Round(MemberDesignSteel.Pa, 3), " ", CrLf,
                                                       Math.Round(A16, 3) & " ")
            Else
                ' No trailing vbCr here, so the major-axis flexure text joins this report line.
                Report = Report & "Section Is Subjected To Tension only....Capacity in Tension = " & Math.Round(MemberDesignSteel.Pa, 2) & " "
            End If

            Fb1 = AREMA_2021_Fb1(Section, MemberDesignSteel, UserInputs, DesignOutputs, A15, SteelDesign.MomentY)
            ' The allowable stress becomes a moment via Sxx and the GetDouble(95) divisor; for
            ' example Fb1 = 20 and Sxx = 54 give 1080 over that divisor. AREMA_2021_SteelCheck
            ' later overwrites SlendernessRatio through its allowMomentX parameter.
            MemberDesignSteel.SlendernessRatio = Fb1 * Section.Sxx / BinaryResources.GetDouble(95)

            Report = Report & "Capacity in Flexure (Major Axis) = " & Math.Round(MemberDesignSteel.SlendernessRatio, 2) & " " & UnitText & vbCr


            Fb2 = AREMA_2021_Fb2(Section, MemberDesignSteel, UserInputs, DesignOutputs, A15, SteelDesign.MomentY)
            ' Same conversion with Syy; TorsionalDemand is later overwritten through allowMomentY.
            MemberDesignSteel.TorsionalDemand = Fb2 * Section.Syy / BinaryResources.GetDouble(95)

            Report = Report & "    and    Capacity in Flexure (MINOR Axis) = " & Math.Round(MemberDesignSteel.TorsionalDemand, 2) & " " & UnitText & vbCr

            DesignOutputs.Add_TwoParameterMultiply("Allow = ", "S", "", "Section", "", "",
                                                   Math.Round(MemberDesignSteel.SlendernessRatio, 3), " ", CrLf1, Math.Round(A18, 3) & " ")

            DesignOutputs.Add_TwoParameterMultiply("Allow = ", "S", "", "Section", "", "",
                                                   Math.Round(MemberDesignSteel.TorsionalDemand, 3), " ", CrLf1, Math.Round(A19, 3) & " ")


            'DETERMINE COMBINED STRESS RATIO
            MemberDesignSteel.StressCheck = AREMA_2021_SteelCheck(Section, MemberDesignSteel, W,
                                                                  fra, Fb_x, Fb_y, MemberDesignSteel.ShearDemand,
                                                                  Fb1, Fb2, DesignOutputs, MemberDesignSteel.SlendernessRatio, MemberDesignSteel.TorsionalDemand, UserInputs)


            ' A ratio equal to the GetDouble(9) value passes; only a strictly larger one is N.G.
            If MemberDesignSteel.StressCheck > BinaryResources.GetDouble(9) Then
                FileName = "N.G.)"
            Else
                FileName = "OK)"
            End If
            Report = Report & vbCr & "Total Stress Ratio = " & MemberDesignSteel.StressCheck & " (" & FileName & "" & UnitText & vbCr

            ' Text is assigned only here, so if a step above throws, the caller's Text is
            ' unchanged.
            Text = Report
        End Sub
        ''' <summary>
        ''' Returns the stress from AREMA_2021_Fa_Full times the gross area, and hands that stress
        ''' back to the caller through L_Lu.
        ''' </summary>
        Public Function AREMA_2021_Pn(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef MemberDesignSteel As SteelBeamXml.BeamCheckData, ByRef UserInputs As ProjectInfoHelper.ProjectInfo2, ByRef DesignOutputs As FormulaFormatting.FractionBuilder, ByRef WebIsCompact As Integer, ByRef FlangeIsCompact As Integer, ByRef T1 As Double, ByRef Tr As Double, ByRef L_Lu As Double, ByVal SD As Boolean, ByRef Myy As Double) As Double
            DesignOutputs.Add_SimpleText("Compression Stress Calculations")

            Dim Pn As Double

            L_Lu = AREMA_2021_Fa_Full(Section, MemberDesignSteel, UserInputs, DesignOutputs, SD, Myy)

            ' For example Fa = 15 and A = 10 give Pn = 150.
            Pn = L_Lu * Section.A

            DesignOutputs.Add_TwoParameterMultiply("PN", "Fa", "", "A", "", "",
                                                   Math.Round(Pn, 3), UserInputs.Material & " ")
            Return Pn
        End Function
    End Class
End Module
