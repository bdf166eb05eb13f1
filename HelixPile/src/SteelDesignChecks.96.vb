#Region "Imports"
Imports System.Math
#End Region

Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker


        ''' <summary>
        ''' Fills three ByRef outputs from one section and load: a web class, a flange class and an
        ''' overall SectionClass that is the larger of the two. The web check is chosen by how Mx
        ''' and Pu compare with BinaryResources.GetDouble(8), and the flange check by how Myy and Pu
        ''' compare. Each If/ElseIf chain stops at its first matching test. For a section whose Type
        ''' equals BinaryResources.GetInt(0), only SectionClass is written, so SectionClassWeb and
        ''' SectionClassFlange keep whatever the caller passed in.
        ''' </summary>
        Private Sub IS800_2007_Classify_Section(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Input As BeamLoadFunctions.BeamLoad, ByRef InputTypes As ProjectInfoHelper.ProjectInfo2, ByRef SectionClassWeb As Integer, ByRef SectionClass As Integer, ByRef SectionClassFlange As Integer, ByRef Report As FormulaFormatting.FractionBuilder)

            Dim Fy As Double
            Dim Myy As Double
            Dim Mx As Double
            Dim Pu As Double

            Fy = Section.Fy
            ' Every test below uses sums, not the raw load moments: Mx adds Input.Offset to
            ' MomentX and Myy adds Input.Spacing to MomentY. A load with MomentX of 50 and Offset
            ' of 5 is therefore classified with Mx = 55.
            Mx = Input.MomentX + Input.Offset
            Myy = Input.MomentY + Input.Spacing
            Pu = Input.AxialForce

            If Not Section.Type = BinaryResources.GetInt(0) Then

                ' The inline If turns the Pu comparison into 1 or 0. The branch holds only when
                ' that number equals BinaryResources.GetInt(1) and Mx also equals
                ' BinaryResources.GetDouble(8). The next test swaps the roles of Pu and Mx.
                If Mx = BinaryResources.GetDouble(8) And If(Pu = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then

                    'Axial Compression
                    Report.Add_SimpleText("")
                    SectionClassWeb = IS800_Classify_WebClass_Compression(Section, Fy, InputTypes.UnitSystem, Report, InputTypes)

                ElseIf Pu = BinaryResources.GetDouble(8) And If(Mx = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then

                    'Bending
                    Report.Add_SimpleText("")
                    SectionClassWeb = IS800_Classify_WebClass_Bending(Section, Fy, InputTypes.UnitSystem, Report, InputTypes)

                ElseIf Pu = BinaryResources.GetDouble(8) And Mx = BinaryResources.GetDouble(8) Then

                    Report.Add_SimpleText("")
                    ' No web check is reported here; the web class is set directly to
                    ' BinaryResources.GetInt(0), which is also the value each classifier below
                    ' starts from.
                    SectionClassWeb = BinaryResources.GetInt(0)

                Else

                    'Compression + Bending
                    Dim V As New BeamLoadFunctions.BeamLoad
                    V.MomentX = Mx
                    V.MomentY = Myy
                    V.AxialForce = Pu
                    Report.Add_SimpleText("")
                    SectionClassWeb = IS800_Classify_WebClass_CompressionAndBending(Section, Fy, InputTypes.UnitSystem, Pu, InputTypes, V, Report)

                End If

                ' The flange chain mirrors the web chain, with Myy in place of Mx in its first two
                ' tests, while its third test compares Pu and Mx. The second branch and the final
                ' Else make the same call with the same arguments.
                If Myy = BinaryResources.GetDouble(8) And If(Pu = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then

                    'Axial Compression
                    SectionClassFlange = IS800_Classify_FlangeClass_Compression(Section, Fy, InputTypes.UnitSystem, Report)

                ElseIf Pu = BinaryResources.GetDouble(8) And If(Myy = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Then

                    'weak axis bending+compression
                    SectionClassFlange = IS800_Classify_FlangeWeakAxialAndBending(Section, Fy, Myy, Mx, Pu, InputTypes, Report)

                ElseIf Pu = BinaryResources.GetDouble(8) And Mx = BinaryResources.GetDouble(8) Then

                    SectionClassFlange = BinaryResources.GetInt(0)

                Else

                    'weak axis bending+compression
                    SectionClassFlange = IS800_Classify_FlangeWeakAxialAndBending(Section, Fy, Myy, Mx, Pu, InputTypes, Report)

                End If

                ' The higher number governs, so the section takes the worse of its two parts: with
                ' a flange class of 2 and a web class of 3, the result is 3. The total is written
                ' to the report once, after both parts.
                SectionClass = Math.Max(SectionClassFlange, SectionClassWeb)

                Report.Add_SimpleText("" & SectionClass)

            Else

                ' Sections of this Type skip the web and flange split and are classified in one
                ' call that also receives Pu.
                SectionClass = IS800_Classify_Pipe(Section, Fy, InputTypes.UnitSystem, Report, InputTypes, Pu)

            End If

        End Sub

        ''' <summary>
        ''' Returns a class number for the web under axial load alone. Ep is the square root of E
        ''' over Fy, the three limits are fixed multiples of Ep, and the web ratio T/tw is compared
        ''' against them. Each step is also written to Report.
        ''' </summary>
        Private Function IS800_Classify_WebClass_Compression(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Fy As Double, ByRef UnitSystem As Integer, ByRef Report As FormulaFormatting.FractionBuilder, ByRef InputTypes As ProjectInfoHelper.ProjectInfo2) As Integer

            Dim E As Double = BinaryResources.GetDouble(619)
            Dim Ep As Double
            Dim SectionClass As Integer = BinaryResources.GetInt(0)

            If UnitSystem <> BinaryResources.GetInt(3) Then

                ' When the unit system differs from BinaryResources.GetInt(3), E is rescaled by
                ' the ratio of two MaterialTable d values. UnitSystem minus
                ' BinaryResources.GetInt(0) must be a valid MaterialTable index.
                E *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(UnitSystem - BinaryResources.GetInt(0)).d

            End If

            ' This is Double arithmetic, so a zero Fy gives an infinite or NaN quotient rather
            ' than an exception. A negative E/Fy makes Sqrt return NaN, every comparison below is
            ' then false, and the final Else returns the starting class.
            Ep = Sqrt(E / Fy)
            Report.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", "", "", "", "", "", "", CStr(Math.Round(Ep, BinaryResources.GetInt(2))), "", Math.Round(E, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Fy, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            Dim BySlendernessLimit_CompressionClass1 As Double = BinaryResources.GetDouble(450) * Ep          'Class 1 plastic
            Dim BySlendernessLimit_CompressionClass2 As Double = BinaryResources.GetDouble(115) * Ep          'Class 2 compact
            Dim BySlendernessLimit_CompressionClass3 As Double = BinaryResources.GetDouble(651) * Ep          'Class 3 semi-compact

            Report.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(BySlendernessLimit_CompressionClass1, BinaryResources.GetInt(2))), "")
            Report.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(BySlendernessLimit_CompressionClass2, BinaryResources.GetInt(2))), "")
            Report.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(BySlendernessLimit_CompressionClass3, BinaryResources.GetInt(2))), "")

            ' A zero tw gives an infinite λ (NaN if T is also zero), and an infinite λ passes the
            ' last ElseIf whenever the limits are finite.
            Dim BySlenderness = Section.T / Section.tw
            Report.Add_TwoParameterFractionExtended("", "", "", "", "", ChrW(&H3BB) & " = ", "", "", CStr(Math.Round(BySlenderness, BinaryResources.GetInt(2))), " = ", Math.Round(Section.T, InputTypes.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Section.tw, InputTypes.Alignment))

            ' The inline If yields 1 when λ is above the second limit and 0 when it is at or below
            ' it. The branch holds when λ exceeds the first limit and that number equals
            ' BinaryResources.GetInt(1). A λ above the third limit that misses both earlier tests
            ' gets BinaryResources.GetInt(15), and anything else keeps the starting value.
            If BySlenderness > BySlendernessLimit_CompressionClass1 And If(Not BySlenderness <= BySlendernessLimit_CompressionClass2, 1, 0) = BinaryResources.GetInt(1) Then

                SectionClass = BinaryResources.GetInt(3)
                Report.Add_SimpleText("")

            ElseIf BySlenderness > BySlendernessLimit_CompressionClass2 And If(Not BySlenderness <= BySlendernessLimit_CompressionClass3, 1, 0) = BinaryResources.GetInt(1) Then

                SectionClass = BinaryResources.GetInt(2)
                Report.Add_SimpleText("")

            ElseIf BySlenderness > BySlendernessLimit_CompressionClass3 Then

                SectionClass = BinaryResources.GetInt(15)
                Report.Add_SimpleText("")

            Else

                Report.Add_SimpleText("")

            End If

            Return SectionClass

        End Function

        ''' <summary>
        ''' Follows the same steps as the compression check, but with its own three multipliers of
        ''' Ep, so only the limits and the resulting class boundaries differ.
        ''' </summary>
        Private Function IS800_Classify_WebClass_Bending(ByRef Section As SteelBeamXml.SteelBeamSection, ByRef Fy As Double, ByRef UnitSystem As Integer, ByRef Report As FormulaFormatting.FractionBuilder, ByRef InputTypes As ProjectInfoHelper.ProjectInfo2) As Integer

            Dim E As Double = BinaryResources.GetDouble(619)
            Dim Ep As Double
            Dim SectionClass As Integer = BinaryResources.GetInt(0)

            If UnitSystem <> BinaryResources.GetInt(3) Then

                E *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(UnitSystem - BinaryResources.GetInt(0)).d

            End If

            Ep = Sqrt(E / Fy)
            Report.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", "", "", "", "", "", "", CStr(Math.Round(Ep, BinaryResources.GetInt(2))), "", Math.Round(E, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(Fy, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))

            Dim BySlendernessLimit_BendingClass1 As Double = BinaryResources.GetDouble(1618) * Ep
            Dim BySlendernessLimit_BendingClass2 As Double = BinaryResources.GetDouble(1047) * Ep
            Dim BySlendernessLimit_BendingClass3 As Double = BinaryResources.GetDouble(1619) * Ep

            Report.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(BySlendernessLimit_BendingClass1, BinaryResources.GetInt(2))), "")
            Report.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(BySlendernessLimit_BendingClass2, BinaryResources.GetInt(2))), "")
            Report.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(BySlendernessLimit_BendingClass3, BinaryResources.GetInt(2))), "")

            Dim BySlenderness = Section.T / Section.tw
            Report.Add_TwoParameterFractionExtended("", "", "", "", "", ChrW(&H3BB) & " = ", "", "", CStr(Math.Round(BySlenderness, BinaryResources.GetInt(2))), " = ", Math.Round(Section.T, InputTypes.Alignment), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(Section.tw, InputTypes.Alignment))

            If BySlenderness > BySlendernessLimit_BendingClass1 And If(Not BySlenderness <= BySlendernessLimit_BendingClass2, 1, 0) = BinaryResources.GetInt(1) Then

                SectionClass = BinaryResources.GetInt(3)
                Report.Add_SimpleText("")

            ElseIf BySlenderness > BySlendernessLimit_BendingClass2 And If(Not BySlenderness <= BySlendernessLimit_BendingClass3, 1, 0) = BinaryResources.GetInt(1) Then

                SectionClass = BinaryResources.GetInt(2)
                Report.Add_SimpleText("")

            ElseIf BySlenderness > BySlendernessLimit_BendingClass3 Then

                SectionClass = BinaryResources.GetInt(15)
                Report.Add_SimpleText("")

            Else

                Report.Add_SimpleText("")

            End If

            Return SectionClass

        End Function

    End Class

End Module
