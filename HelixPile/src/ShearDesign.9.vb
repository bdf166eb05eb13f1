Partial Friend Module ShearDesign

    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Evaluates shear resistance terms for members and slabs. A minimum shear stress is built
        ''' from two coefficients, and Return_VRD2 scales it, together with an axial term, by
        ''' section width and depth into a resistance. Other routines keep the governing value of
        ''' two minima, extract the design shear from an element's load records, or compare a shear
        ''' with a resistance to set a reinforcement flag. Each routine that reports appends
        ''' HTML-marked text to the ocr string passed by reference, and adds builder lines only when
        ''' IsActive is True. Return_VRD2 calls Return_Vmin itself, so its report also contains the
        ''' Vmin line ahead of the VRd2 line.
        ''' </summary>
        Public Function Return_Vmin(ByRef ksi1 As Double, ByRef ksi2 As Double,
                               ByRef ocr As String,
                               ByRef Design_report As ProjectInfoHelper.ProjectInfo2,
                               ByRef ReportOutput As FormulaFormatting.FractionBuilder) As Double
            Dim Vmin As Double
            ' unitCoeff converts from the project's L unit to the one at table index 1; for
            ' UnitSystem 2 both entries are the same, so unitCoeff is 1.
            Dim unitCoeff As Double = UnitConversions.MaterialTable(Design_report.UnitSystem - 1).L / UnitConversions.MaterialTable(1).L

            Dim z As Double = ksi2 * unitCoeff
            ' E.g. ksi1 = 2 and z = 25 give 0.035 × 2.828 × 5 ≈ 0.495.
            Vmin = 0.035 * ksi1 ^ 1.5 * z ^ 0.5


            ' The inverse factor returns Vmin to project units; only ksi2 is converted, while ksi1
            ' enters the power unchanged.
            Vmin = Vmin * (UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(Design_report.UnitSystem - 1).L)

            ' ocr collects HTML with </br> breaks, and the unit text for this line comes from the
            ' project's Solvent field.
            ocr = ocr & "V<sub>min</sub>= " & Math.Round(Vmin, 3) & "" & Design_report.Solvent & " </br>"

            If IsActive = True Then
                ReportOutput.Formulas.Add("V<sub>min</sub>= " & Math.Round(Vmin, 3) & Design_report.Solvent & "")
            End If

            Return Vmin
        End Function
        Public Function Return_VRD2(ByRef Select_Case_Foundation_Type As SectionModule.ConcreteSection, ByRef ksi1 As Double, ByRef ksi2 As Double, ByRef d As Double, ByRef bw As Double, ByRef Jc As Double, ByRef Ncf As Double, ByRef ocr As String, ByRef Design_report As ProjectInfoHelper.ProjectInfo2, ByRef ReportOutput As FormulaFormatting.FractionBuilder) As Double

            Dim Vrd2 As Double

            ' Calling Return_Vmin here writes the Vmin lines to ocr and the builder first, so
            ' callers of Return_VRD2 get that line in the report without calling Return_Vmin
            ' themselves.
            Dim Vmin As Double = Return_Vmin(ksi1, ksi2, ocr, Design_report, ReportOutput)

            ' Section type 4 uses Jc squared times 10 as its area and ignores bw; other types use
            ' Jc times bw.
            If Select_Case_Foundation_Type.Type = 4 Then

                Vrd2 = (Vmin + Ncf * d) * Jc * Jc * 10 * Design_report.Ratio

                ocr = ocr & "V<sub>Rd2</sub>= " & Math.Round(Vrd2, 3) & "" & Design_report.Material & " </br>"
                If IsActive = True Then
                    ReportOutput.Formulas.Add("V<sub>Rd2</sub>= " & Math.Round(Vrd2, 3) & "")
                End If

            Else
                ' E.g. Vmin 0.5, Ncf 1.2, d 0.1, Jc 0.4, bw 0.3 and Ratio 1 give (0.5 + 0.12) ×
                ' 0.12 = 0.0744.
                Vrd2 = (Vmin + Ncf * d) * Jc * bw * Design_report.Ratio

                ocr = ocr & "V<sub>Rd2</sub>= " & Math.Round(Vrd2, 3) & "" & Design_report.Material & " </br>"
                If IsActive = True Then
                    ReportOutput.Formulas.Add("V<sub>Rd2</sub>= " & Math.Round(Vrd2, 3) & "")
                End If

            End If


            Return Vrd2
        End Function
        Public Function Return_VRDC(ByRef Vmin1 As Double, ByRef Vmin2 As Double, ByRef ocr As String, ByRef Design_report As ProjectInfoHelper.ProjectInfo2, ByRef ReportOutput As FormulaFormatting.FractionBuilder) As Double

            ' The governing value is the larger of the two minima; equal inputs simply return that
            ' value.
            Dim Vmin As Double = Math.Max(Vmin1, Vmin2)
            ' These explanatory sentences are appended to ocr on every call, whereas the builder
            ' lines below appear only when IsActive is True.
            ocr = ocr & "According the current Eurocode 2,  the V<sub>Ed</sub> was calculated  with an inclined  tilted  angle."
            ocr = ocr & "V<sub>Rd,c</sub>= be below.  For  Ldir  longitudinal direction. The values of the minimum shear stress V<sub>min</sub> are not to exceed " & Math.Round(Vmin, 3) & "" & Design_report.Material & " </br>"

            If IsActive = True Then
                ReportOutput.Formulas.Add(" According to the Eurocode 2, the values of the minimum shear stress " & ReportModule.SelectConfigTextByIndex(2850) & " Ldir   longitudinal direction should not be less than  V<sub>Rd,c</sub>=  ")
                ReportOutput.Formulas.Add(" V<sub>Rd,c</sub>= " & Math.Round(Vmin, 3) & "")
            End If

            Return Vmin

        End Function

        Public Function Return_VE2(ByRef fp As SectionXmlHelper.ConcreteElement, ByRef VEdtype As Integer) As Double
            Dim VE As Double

            ' For element type 0 the VEdtype index 0 to 2 picks the matching BottomLoads record's
            ' ShearZ with its sign kept; any other index leaves VE at 0.
            Select Case fp.Type
                Case 0
                    Select Case VEdtype
                        Case 0
                            VE = fp.BottomLoads(0).ShearZ
                        Case 1
                            VE = fp.BottomLoads(1).ShearZ
                        Case 2
                            VE = fp.BottomLoads(2).ShearZ
                    End Select
                Case 1
                    ' Type 1 takes the larger signed component of ShearY and ShearZ from
                    ' TopLoads(1); section type 4 then replaces it with the resultant, e.g.
                    ' components 3 and 4 give 5.
                    VE = Math.Max(fp.TopLoads(1).ShearY, fp.TopLoads(1).ShearZ)
                    If fp.ConcreteSections(0).Type = 4 Then
                        VE = Math.Sqrt(fp.TopLoads(1).ShearY ^ 2 + fp.TopLoads(1).ShearZ ^ 2)
                    End If
            End Select

            Return VE
        End Function

        Public Function Return_VE1(ByRef fp As SectionXmlHelper.ConcreteElement, ByRef VEdtype As Integer) As Double
            Dim VE As Double

            ' Unlike Return_VE2, type 0 reads TopLoads and takes the absolute ShearZ, and only
            ' VEdtype 0 and 2 are handled, so VEdtype 1 returns 0.
            Select Case fp.Type
                Case 0
                    Select Case VEdtype
                        Case 0
                            VE = Math.Abs(fp.TopLoads(0).ShearZ)
                        Case 2
                            VE = Math.Abs(fp.TopLoads(2).ShearZ)
                    End Select
                Case 1
                    ' Type 1 uses the same signed maximum as Return_VE2, but without the resultant
                    ' for section type 4.
                    VE = Math.Max(fp.TopLoads(1).ShearY, fp.TopLoads(1).ShearZ)
            End Select

            Return VE
        End Function

        ''' <summary>
        ''' Sets the ByRef flag by comparing the absolute shear with Vrd_1; Check_dtv only selects
        ''' which explanatory text and config messages (2851 to 2853, or 2854 and 2855) are written.
        ''' </summary>
        Public Sub Is_Shear_reinf_needed(ByRef dtv As Double, ByRef Vrd_1 As Double, ByRef ocr As String, ByRef Is_Shear_Record_needed As Boolean, ByRef Check_dtv As Boolean, ByRef ReportOutput As FormulaFormatting.FractionBuilder)
            If Check_dtv = True Then
                ' The comparison is strict, so a shear exactly equal to Vrd_1 needs no
                ' reinforcement; a negative dtv is judged by its magnitude.
                If Math.Abs(dtv) > Vrd_1 Then
                    Is_Shear_Record_needed = True
                    ocr = ocr & " <b>   As Vdt is larger than Vrd_1 for leading shear force, shear reinforcement is needed  Sie  needed shear reinforcement.   Sie  needed only outside the effective plate  zone Sie  zone Sie   </b>"
                    If IsActive = True Then
                        ReportOutput.Formulas.Add(" <b>" & ReportModule.SelectConfigTextByIndex(2851) & "</b>")
                    End If
                Else
                    Is_Shear_Record_needed = False
                    ocr = ocr & " <b>   As Vdt is larger than Vrd_1 for leading shear force, shear reinforcement is NOT needed  Sie  needed shear reinforcement </b>"
                    If IsActive = True Then
                        ReportOutput.Formulas.Add(" <b>" & ReportModule.SelectConfigTextByIndex(2852) & "</b>")
                    End If

                    ' When the leading shear passes, a second note about the zone outside the
                    ' effective plate area is written as well.
                    ocr = ocr & " <b>   In the field outside the it is calculated Vrd_1 for actual shear reinforcement.   Sie  needed only outside the effective plate  zone  at the column head.</b>"

                    If IsActive = True Then
                        ReportOutput.Formulas.Add(" <b>" & ReportModule.SelectConfigTextByIndex(2853) & "</b>")
                    End If
                End If
            Else
                If Math.Abs(dtv) > Vrd_1 Then
                    Is_Shear_Record_needed = True
                    ocr = ocr & " <b>   As Vdt is larger than Vrd_1, shear reinforcement is needed  Sie  needed shear reinforcement. </b>"
                    If IsActive = True Then
                        ReportOutput.Formulas.Add(" <b>" & ReportModule.SelectConfigTextByIndex(2854) & "</b>")
                    End If
                Else
                    Is_Shear_Record_needed = False
                    ocr = ocr & " <b>   As Vdt is larger than Vrd_1, shear reinforcement is NOT needed  Sie  needed shear reinforcement </b>"

                    If IsActive = True Then
                        ReportOutput.Formulas.Add(" <b>" & ReportModule.SelectConfigTextByIndex(2855) & "</b>")
                    End If
                End If
            End If
        End Sub


        ''' <summary>
        ''' Gives the lever arm as 0.9 times the depth that Return_D returns for this element and
        ''' VEdtype.
        ''' </summary>
        Public Function Return_Z(ByRef fp As SectionXmlHelper.ConcreteElement, ByRef VEdtype As Integer,
              ByRef ocr As String, ByRef Design_report As ProjectInfoHelper.ProjectInfo2,
                    ByRef ReportOutput As FormulaFormatting.FractionBuilder) As Double
            Dim z As Double
            Dim d As Double = Return_D(fp, VEdtype)        ' Depth of slab
            ' E.g. d = 0.45 gives z = 0.405; the report uses the project's Finish text as its
            ' unit.
            z = 0.9 * d

            ocr = ocr & ""
            ocr = ocr & "z= " & Math.Round(z, 3) & "" & Design_report.Finish & " </br>"

            If IsActive = True Then
                ReportOutput.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(2856) & "")
                ReportOutput.Formulas.Add("z= " & Math.Round(z, 3) & "")
            End If

            Return z
        End Function

        ''' <summary>
        ''' Same lever arm for a bare section, using the Return_D overload that takes only the
        ''' section.
        ''' </summary>
        Public Function Return_Z(ByRef section As SectionModule.ConcreteSection,
              ByRef ocr As String, ByRef Design_report As ProjectInfoHelper.ProjectInfo2,
                    ByRef ReportOutput As FormulaFormatting.FractionBuilder) As Double
            Dim z As Double
            Dim d As Double = Return_D(section)        ' Depth of slab
            z = 0.9 * d

            ocr = ocr & ""
            ocr = ocr & "z= " & Math.Round(z, 3) & "" & Design_report.Finish & " </br>"

            If IsActive = True Then
                ReportOutput.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(2856) & "")
                ReportOutput.Formulas.Add("z= " & Math.Round(z, 3) & "")
            End If

            Return z
        End Function

    End Class
End Module
