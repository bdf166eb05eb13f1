Imports System.Math

Partial Module ShearDesign

    Partial Public Class ShearCalculator

        Public Const FiveCount As Integer = 5

        ''' <summary>
        ''' Αυτή η συνάρτηση χρησιμοποιείται για τον υπολογισμό της ελάχιστης συνολικής επιφάνειας οπλισμού Υποστυλώματος κατά ΕΝ 1992-1-1 Άρθρο 9.5.2
        ''' </summary>
        ''' <param name="ConcrSect">Κλάση ορθογωνικής διατομής Σκυροδέματος</param>
        ''' <param name="h">Ύψος διατομής σε m</param>
        ''' <param name="b">Πλάτος διατομής σε m</param>
        ''' <param name="Ned">Ορθή δύναμη στην διατομή σε ΜΝ (αρνητικό το εφελκυστικό)</param>
        ''' <param name="d">Στατικό ύψος διατομής σε m</param>
        ''' <param name="MatName">Ονομασία Υλικού με το οποίο αποθηκεύονται τα αποτελέσματα σε string</param>
        ''' <returns>Ελάχιστο εμβαδόν οπλισμού σε τ.μ</returns>
        Public Function Return_As_col_min(ByRef ConcrSect As SectionModule.ConcreteSection, ByRef h As Double, ByRef b As Double, ByRef Ned As Double, ByRef d As Double, ByRef MatName As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByRef i As ConcreteCodeDefaults.ConcreteCode) As Double

            Dim Ast_min_col As Double

            If i.IsEC2() Then

                'Άρθρο 9.5.2
                'Ελάχιστος Οπλισμός Υποστυλώματος (Σχέση 9.25αΝ)
                'Ελάχιστος Οπλισμός Υποστυλώματος (Σχέση 9.25βΝ)

                'Άρθρο 9.5.2(3)
                'Συνιστώμενο ελάχιστο ποσοστό οπλισμού Β500c
                Dim ro_min1 As Double
                ro_min1 = BinaryResources.GetDouble(IndexSixteen) * d / (Ned * projectInfo.Ratio)
                'Συνιστώμενο ελάχιστο ποσοστό οπλισμού Β500σ
                Dim ro_min2 As Double
                If ConcrSect.Type = BinaryResources.GetInt(IndexFifteen) Then
                    ro_min2 = BinaryResources.GetDouble(679) * b * b * BinaryResources.GetDouble(10)
                Else
                    ro_min2 = BinaryResources.GetDouble(679) * h * b
                End If
                Ast_min_col = Max(ro_min1, ro_min2)

                Dim parts As String() = New String(BinaryResources.GetInt(IndexSeventeen) - 1) {}
                parts(BinaryResources.GetInt(1)) = MatName
                parts(BinaryResources.GetInt(0)) = " As,min= "
                parts(BinaryResources.GetInt(3)) = CStr(Math.Round(Ast_min_col, BinaryResources.GetInt(2)))
                parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 58352)
                parts(BinaryResources.GetInt(IndexFifteen)) = projectInfo.Texture
                parts(BinaryResources.GetInt(IndexSixteen)) = TextDecoder.Decode("", 58283)
                MatName = String.Concat(parts)
                If IsActive Then
                    report.Formulas.Add("Amin  = " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2879)) & "m2.")
                    Dim stx As String = "Ελάχιστο Εμβαδόν οπλισμού: As,min  = "
                    stx = stx & TextDecoder.Decode("", 60086) & CStr(Math.Round(Ast_min_col, BinaryResources.GetInt(2))) & " m2."
                    report.Formulas.Add(stx)
                End If

            ElseIf i.IsACI() Then

                Ast_min_col = ACI_Column_MinimumReinforcement(ConcrSect, report, projectInfo)

            End If

            Return Ast_min_col

        End Function
        Public Function Return_As_col_min_EC8(ByRef seismicBeam As SectionXmlHelper.ConcreteElement, ByRef ielem As Integer, ByRef b1 As Double, ByRef h1 As Double, ByRef d1 As Double, ByRef d2 As Double, ByRef MatName As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Double
            Dim Ast_min_col As Double

            'Άρθρο 5.4.3.2.1
            'Ελάχιστος Οπλισμός Υποστυλώματος

            If seismicBeam.ConcreteSections(ielem).Type = BinaryResources.GetInt(IndexFifteen) Then
                Ast_min_col = BinaryResources.GetDouble(241) * h1 * h1 * BinaryResources.GetDouble(10)

            Else
                Ast_min_col = BinaryResources.GetDouble(241) * b1 * h1

            End If

            Dim parts As String() = New String(BinaryResources.GetInt(IndexSeventeen) - 1) {}
            parts(BinaryResources.GetInt(1)) = MatName
            parts(BinaryResources.GetInt(0)) = " As,min= "
            parts(BinaryResources.GetInt(3)) = CStr(Math.Round(Ast_min_col, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 57590)
            parts(BinaryResources.GetInt(IndexFifteen)) = projectInfo.Texture
            parts(BinaryResources.GetInt(IndexSixteen)) = TextDecoder.Decode("", 61018)
            MatName = String.Concat(parts)
            If IsActive Then
                report.Formulas.Add("Amin  = " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2879)) & "m2.")
                Dim stx As String = "Ελάχιστο Εμβαδόν οπλισμού: As,min  = " & CStr(Math.Round(Ast_min_col, BinaryResources.GetInt(3))) & " m2."
                report.Formulas.Add(stx)
            End If
            Return Ast_min_col
        End Function
        ''' <summary>
        ''' Αυτή η συνάρτηση χρησιμοποιείται για τον υπολογισμό της μέγιστης συνολικής επιφάνειας οπλισμού Υποστυλώματος κατά ΕΝ 1992-1-1 Άρθρο 9.5.2
        ''' </summary>
        ''' <param name="ConcrSect">Κλάση ορθογωνικής διατομής Σκυροδέματος</param>
        ''' <param name="h">Ύψος διατομής σε m</param>
        ''' <param name="b">Πλάτος διατομής σε m</param>
        ''' <param name="MatName">Ονομασία Υλικού με το οποίο αποθηκεύονται τα αποτελέσματα σε string</param>
        ''' <returns>Μέγιστο εμβαδόν οπλισμού σε τ.μ</returns>
        Public Function Return_As_col_max(ByRef ConcrSect As SectionModule.ConcreteSection, ByRef h As Double, ByRef b As Double, ByRef MatName As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder, ByRef i As ConcreteCodeDefaults.ConcreteCode) As Double

            Dim Ast_max_col As Double


            If i.IsEC2() Then

                If ConcrSect.Type = BinaryResources.GetInt(IndexFifteen) Then
                    Ast_max_col = BinaryResources.GetDouble(1043) * b * b * BinaryResources.GetDouble(10)
                Else
                    Ast_max_col = BinaryResources.GetDouble(1043) * h * b
                End If

                Dim parts As String() = New String(BinaryResources.GetInt(IndexSeventeen) - 1) {}
                parts(BinaryResources.GetInt(1)) = MatName
                parts(BinaryResources.GetInt(0)) = " As,max= "
                parts(BinaryResources.GetInt(3)) = CStr(Math.Round(Ast_max_col, BinaryResources.GetInt(2)))
                parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59260)
                parts(BinaryResources.GetInt(IndexFifteen)) = projectInfo.Texture
                parts(BinaryResources.GetInt(IndexSixteen)) = TextDecoder.Decode("", 59597)
                MatName = String.Concat(parts)

                If IsActive Then
                    report.Formulas.Add("Amax  = " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2880)) & "m2.")
                    Dim stx As String = "Εμβαδόν οπλισμού: As,max  = " & CStr(Math.Round(Ast_max_col, BinaryResources.GetInt(3))) & " m2."
                    report.Formulas.Add(stx)
                End If

            Else

                Ast_max_col = ACI_Column_MaximumReinforcement(ConcrSect, report, projectInfo)

            End If

            Return Ast_max_col

        End Function

        ''' <summary>
        ''' Αυτή η Function είναι σχετική με την αποτύπωση διαγραμμάτων σε περίπτωση ανεπάρκειας Υποστυλώματος.
        ''' </summary>
        ''' <param name="ConcrSect">Κλάση ορθογωνικής διατομής Σκυροδέματος</param>
        ''' <param name="h1">Ύψος διατομής σε m</param>
        ''' <param name="b1">Πλάτος διατομής σε m</param>
        ''' <param name="Ned">Ορθή δύναμη διατομής σε ΜΝ</param>
        ''' <param name="Omega">Απαραίτητο διαμήκη ποσοστό οπλισμού ενίσχυσης σε αριθμητική τιμή</param>
        ''' <param name="Rst_param">Κείμενο αποτελεσμάτων στο οποίο προστίθεται το ποσοστό οπλισμού.</param>
        ''' <returns>True όταν η ανάγνωση τιμής από το διάγραμμα αλληλεπίδρασης ήταν επιτυχής</returns>
        Public Function Return_Graph_Omega(ByRef ConcrSect As SectionModule.ConcreteSection, ByRef ypa As Integer, ByRef h1 As Double, ByRef b1 As Double, ByRef Ned As Double, ByRef Nrd As Double, ByRef Omega As Double, ByRef Rst_param As String) As Boolean

            Dim bIsInterpolationSuccesfullyApplied As Boolean
            Dim sectorImage As System.Drawing.Image
            Dim stx, sty As String
            Dim i1 As Integer
            Dim rst1 As New PlotHelpers.SectorScale
            Dim Rst As String = UnitConversions.ProjectFolder & TextDecoder.Decode("", 62555)
            Dim il1(BinaryResources.GetInt(IndexNineteen) - 1) As PlotHelpers.SectorScale
            Dim hmax, hmin As Double
            hmax = Max(h1, b1)
            hmin = Min(h1, b1)

            For i1 = BinaryResources.GetInt(1) To BinaryResources.GetInt(EighteenIndex) Step BinaryResources.GetInt(0)
                il1(i1) = New PlotHelpers.SectorScale
            Next i1

            Dim isSquare As Boolean = CBool(BinaryResources.GetInt(1))

            If ConcrSect.Type = BinaryResources.GetInt(IndexFifteen) Then
                Rst &= TextDecoder.Decode("", 58388)
                If Math.Round(ConcrSect.SteelYieldStrength, BinaryResources.GetInt(1)) <= BinaryResources.GetDouble(674) Then
                    stx = Rst & TextDecoder.Decode("", 57512)
                    sty = Rst & TextDecoder.Decode("", 60343)
                Else
                    stx = Rst & TextDecoder.Decode("", 58626)
                    sty = Rst & TextDecoder.Decode("", 60873)
                End If
                isSquare = CBool(BinaryResources.GetInt(0))
            Else

                If Nrd < BinaryResources.GetDouble(1866) Then
                    Select Case ypa
                        Case 0
                            Rst &= TextDecoder.Decode("", 63124)
                            stx = Rst & TextDecoder.Decode("", 57458)
                            sty = Rst & TextDecoder.Decode("", 61321)
                        Case BinaryResources.GetInt(0)
                            Rst &= TextDecoder.Decode("", 58220)
                            stx = Rst & TextDecoder.Decode("", 59850)
                            sty = Rst & TextDecoder.Decode("", 61321)
                    End Select
                ElseIf Nrd >= BinaryResources.GetDouble(1866) AndAlso Nrd <= BinaryResources.GetDouble(467) Then
                    Select Case ypa
                        Case 0
                            Rst &= TextDecoder.Decode("", 63124)
                            stx = Rst & TextDecoder.Decode("", 63001)
                            sty = Rst & TextDecoder.Decode("", 57505)
                        Case BinaryResources.GetInt(0)
                            Rst &= TextDecoder.Decode("", 58220)
                            stx = Rst & TextDecoder.Decode("", 60018)
                            sty = Rst & TextDecoder.Decode("", 57505)
                    End Select
                ElseIf Nrd > BinaryResources.GetDouble(467) Then
                    Select Case ypa
                        Case 0
                            Rst &= TextDecoder.Decode("", 63124)
                            stx = Rst & TextDecoder.Decode("", 60547)
                            sty = Rst & TextDecoder.Decode("", 60623)
                        Case BinaryResources.GetInt(0)
                            Rst &= TextDecoder.Decode("", 58220)
                            stx = Rst & TextDecoder.Decode("", 61153)
                            sty = Rst & TextDecoder.Decode("", 60623)
                    End Select

                End If
            End If

            rst1.ReadXML(sty, il1)

            sectorImage = System.Drawing.Image.FromFile(stx)

            If isSquare = False Then
                bIsInterpolationSuccesfullyApplied = rst1.ReturnValueFromSectorVal(sectorImage, Ned, hmax, hmin, il1, DefaultSuffix, Omega)
            Else
                Dim H_eq As Double = Sqrt(hmax ^ BinaryResources.GetDouble(DepthDivisor) + hmin ^ BinaryResources.GetDouble(DepthDivisor))
                bIsInterpolationSuccesfullyApplied = rst1.ReturnValueFromSectorVal(sectorImage, BinaryResources.GetDouble(8), H_eq, Ned, il1, DefaultSuffix, Omega)
            End If

            If bIsInterpolationSuccesfullyApplied = True Then
                Rst_param &= (" ωτ = " & CStr(Math.Round(Omega, BinaryResources.GetInt(IndexFifteen))) & ")")
            Else
                Rst_param &= (")")

            End If
            Return bIsInterpolationSuccesfullyApplied
        End Function

        ''' <summary>
        ''' Αυτή η Function υπολογίζει τον απαραίτητο αριθμό ράβδων στην διατομή
        ''' </summary>
        ''' <param name="SeismicBeam">Κλάση δοκού για σεισμική κατόπιν φόρτισης ΕΝ1998</param>
        ''' <param name="i1">Δείκτης ράβδων</param>
        ''' <param name="nbars">Κυκλικός αριθμός απαραίτητων ράβδων στην διατομή</param>
        ''' <param name="Ji">Εμβαδόν οπλισμού της Ι ράβδου σε μέτρα</param>
        ''' <param name="lb">Ονομασία ράβδου</param>
        ''' <param name="As_req">Συνολικό απαραίτητο εμβαδόν οπλισμού στην διατομή</param>
        Public Sub Calc_of_placed_bars_Columns(ByRef SeismicBeam As SectionXmlHelper.ConcreteElement, ByRef i1 As Integer, ByRef nbars As Integer, ByRef Ji As Double, ByRef lb As String, ByRef As_req As Double)

            Ji = SeismicBeam.ConcreteSections(i1).RStop(BinaryResources.GetInt(1)).Bar.SteelArea
            lb = SeismicBeam.ConcreteSections(i1).RStop(BinaryResources.GetInt(1)).Bar.Name

            Dim temp As Double = As_req / Ji

            If Int(temp) = temp Then
                nbars = CInt(Int(As_req / Ji))
            Else
                nbars = CInt(Int(As_req / Ji) + BinaryResources.GetDouble(9))
            End If

            If nbars < BinaryResources.GetInt(IndexFifteen) Then
                nbars = BinaryResources.GetInt(IndexFifteen)
            End If

            SeismicBeam.ConcreteSections(i1).NbarsColumnRequired = nbars

        End Sub

        ''' <summary>
        ''' Αυτή η Function υπολογίζει την αξονική αντοχή Υποστυλώματος κατά το ΕΝ 1992-1-1
        ''' </summary>
        ''' <param name="SeismicBeam">Κλάση ορθογωνικής διατομής Σκυροδέματος</param>
        ''' <param name="ielem">Αριθμός Υποστυλώματος</param>
        ''' <param name="b1">Πλάτος διατομής σε m</param>
        ''' <param name="h1">Ύψος διατομής σε m στην οποια αποτελεί την ροπή αδράνειας της διατομής</param>
        ''' <param name="Ji">Εμβαδόν ράβδου σε m²</param>
        ''' <param name="nbars">Αριθμός ράβδων</param>
        ''' <param name="MatName">Ονομασία Υλικού με το οποίο αποθηκεύονται τα αποτελέσματα σε string.</param>
        ''' <param name="projectInfo">Κλάση Υλικού</param>
        ''' <returns>Αξονική αντοχή ιδανικής διατομής</returns>
        Public Function Return_Nrd(ByRef SeismicBeam As SectionXmlHelper.ConcreteElement, ByRef ielem As Integer, ByRef b1 As Double, ByRef h1 As Double, ByRef Ji As Double, ByRef nbars As Double, ByRef fyd As Double, ByRef MatName As String, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef report As FormulaFormatting.FractionBuilder) As Double

            'Ιδανικός Οπλισμός υποστυλώματος
            'Άρθρο 2.b2.3.2.1(1) 5.4.3.2.2 Ικανοτικός σχεδιασμός υποστυλωμάτων

            Dim Nrd As Double

            Nrd = b1 * h1 * Ji * projectInfo.Ratio + fyd * nbars * projectInfo.Ratio

            MatName &= TextDecoder.Decode("", 62672)
            Dim parts As String() = New String(BinaryResources.GetInt(IndexSeventeen) - 1) {}
            parts(BinaryResources.GetInt(1)) = MatName
            parts(BinaryResources.GetInt(0)) = " Nrd = "
            parts(BinaryResources.GetInt(3)) = CStr(Math.Round(Nrd, BinaryResources.GetInt(2)))
            parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 62249)
            parts(BinaryResources.GetInt(IndexFifteen)) = projectInfo.Material
            parts(BinaryResources.GetInt(IndexSixteen)) = TextDecoder.Decode("", 58682)
            MatName = String.Concat(parts)
            If IsActive Then
                report.Formulas.Add("Nrd  = " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2881)) & "kN.")
                Dim stx As String = TextDecoder.Decode("", 57968) & CStr(Math.Round(Nrd, BinaryResources.GetInt(2))) & "kN."
                report.Formulas.Add(stx)
            End If
            Return Nrd

        End Function

        ''' <summary>
        ''' Αυτή η Function υπολογίζει το πηλίκο της ορθής δύναμης προς την αξονική αντοχή
        ''' </summary>
        ''' <param name="Ned">Ορθή δύναμη της διατομής</param>
        ''' <param name="nrd">Αξονική αντοχή</param>
        ''' <param name="MatName">Ονομασία Υλικού με το οποίο αποθηκεύονται τα αποτελέσματα σε string</param>
        ''' <returns>ν</returns>
        Public Function Return_Ned_Nrd(ByRef Ned As Double, ByRef nrd As Double, ByRef MatName As String) As Double
            Return Ned / nrd
        End Function
    End Class

End Module
