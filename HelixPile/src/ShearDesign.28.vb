' Computes the anchorage factors K1 and K2 and a maximum bar diameter for the joints at a beam's
' ends. Each step can also append a readable line to the formula builder's Formulas list, but only
' while IsActive is set. Calc_maximun_bar_diameter_for_Beam works out material strengths and
' section sizes once. It then scans every element that shares a node with the given beam, feeds
' v_col and KD into Return_Factor_K2, and writes each diameter onto the matching joint. Finally it
' logs the smaller of the two end diameters.
Partial Module ShearDesign
    Partial Public Class ShearCalculator

        ''' <summary>
        ''' K1 takes one of two stored constants depending on supportType, 1 or 2. Any other value
        ''' matches no Case, so K1 keeps the Double default of 0 and is returned as 0.
        ''' </summary>
        Public Function Return_Factor_K1(ByRef supportType As Integer, ByRef joint As JointStore.Joint, ByRef formula As FormulaFormatting.FractionBuilder) As Double
            Dim K1 As Double
            If IsActive Then
                ' The header line is logged before the Select, so it appears even when supportType
                ' matches no case.
                formula.Formulas.Add(TextDecoder.Decode("", 62882) + ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2931)) + TextDecoder.Decode("", 61073))
            End If
            Select Case supportType
                Case 1
                    K1 = BinaryResources.GetDouble(1874)
                    If IsActive Then
                        formula.Formulas.Add("K1 INSIDE (" + ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2929)) + "):" + CStr(K1) + " ")
                    End If
                Case 2
                    K1 = BinaryResources.GetDouble(1873)
                    If IsActive Then
                        formula.Formulas.Add("K1 OUTSIDE (" + ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2930)) + "):" + CStr(K1) + " ")
                    End If
            End Select
            Return K1
        End Function
        Public Function Return_Factor_K2(ByRef kd As Double, ByRef formula As FormulaFormatting.FractionBuilder) As Double
            Dim K2 As Double
            ' K2 is linear in kd: one stored constant plus kd times the product of two other
            ' stored constants, so a kd of 0 leaves only the first constant.
            K2 = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(234) * kd * BinaryResources.GetDouble(17)
            If IsActive Then
                formula.Formulas.Add("Ho tro don gian (" + ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2933)) + "):")
                formula.Formulas.Add("K2 = " + CStr(K2) + " ")
            End If
            Return K2
        End Function


        ''' <summary>
        ''' The result is stored on the joints and logged rather than returned. Only elements whose
        ''' Node_index1 equals the beam's Node_index1 or Node_index2 are processed.
        ''' </summary>
        Public Sub Calc_maximun_bar_diameter_for_Beam(ByRef element As SectionXmlHelper.ConcreteElement, ByRef elements() As SectionXmlHelper.ConcreteElement, ByRef joints() As JointStore.Joint, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef loadCase As String, ByRef formula As FormulaFormatting.FractionBuilder, ByRef project As ProjectInfoHelper.ProjectInfo2)
            Dim i, k As Integer
            k = joints.GetUpperBound(0)
            Dim l As Integer
            l = elements.GetUpperBound(0)
            Dim kst, gamal As Double
            ' kst comes from the project and code and is used only in the Fcd calculation below.
            kst = Return_kt(project, code)


            ' At this point i has not been assigned, so elements(i) reads elements(0).
            Dim Fcd As Double = Return_Fcd(elements(i).ConcreteSections(0), code.gConc, code.TensionStrength, kst)
            Dim Fcm As Double = Return_Fcm(element.ConcreteSections(0), project)
            Dim Fyd As Double = Return_Fyd(code, element.ConcreteSections(0), code.gConc, project)
            Dim v_col As Double
            Dim Nu As Double
            Dim b_c As Double
            Dim h_c As Double
            ' For section Type 4, both dimensions come from Height divided by the same stored
            ' constant. For other sections, h_c is the web thickness and b_c is the height. These
            ' values are computed once, before the loop, and reused for every matched element.
            If elements(i).ConcreteSections(0).Type = 4 Then
                h_c = elements(i).ConcreteSections(0).Height / BinaryResources.GetDouble(11)
                b_c = elements(i).ConcreteSections(0).Height / BinaryResources.GetDouble(11)
            Else
                h_c = elements(i).ConcreteSections(0).WebThickness
                b_c = elements(i).ConcreteSections(0).Height
            End If
            Dim K_D As Double
            Dim K_2 As Double
            Dim Max_bar_diameter1 As Double
            Dim Max_bar_diameter2 As Double


            For i = 0 To l
                ' This branch handles elements that start at the same node as the beam.
                If elements(i).Node_index1 = element.Node_index1 Then
                    If IsActive Then formula.Formulas.Add("Calc maximun bar's diamter for Node " + ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2934)) + CStr(elements(i).Node_index1) + " of " + ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2935)) + ": ")
                    v_col = Return_v_col(elements(i).ConcreteSections(0), Nu, h_c, b_c, Fcd, loadCase, False, formula, project)
                    ' KD depends on BarCount and the joint at the element's Node_index1. K2 is
                    ' then derived from KD through Return_Factor_K2.
                    K_D = Return_Factor_KD(BarCount, joints(elements(i).Node_index1), formula)
                    K_2 = Return_Factor_K2(K_D, formula)
                    With element
                        ' The diameter grows with Height, v_col and Fcm, and shrinks as gConc, Fyd
                        ' or K2 rise.
                        Max_bar_diameter1 = BinaryResources.GetDouble(245) / code.gConc * element.ConcreteSections(0).Height * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(155) * v_col) * Fcm / (Fyd * K_2)
                        joints(elements(i).Node_index1).Max_bar_diameter = Max_bar_diameter1
                        If IsActive Then formula.Formulas.Add("Max_bar_diameter1 = " + CStr(Max_bar_diameter1) + " mm ")
                    End With
                End If
                ' This branch handles elements that start at the beam's far node. If Node_index1
                ' equals Node_index2, both branches run for the same element.
                If elements(i).Node_index1 = element.Node_index2 Then
                    If IsActive Then formula.Formulas.Add("Calc maximun bar's diamter for Node " + ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2934)) + CStr(elements(i).Node_index1) + " of " + ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2936)) + ": ")
                    v_col = Return_v_col(elements(i).ConcreteSections(0), Nu, h_c, b_c, Fcd, loadCase, False, formula, project)
                    K_D = Return_Factor_KD(BarCount, joints(elements(i).Node_index1), formula)
                    K_2 = Return_Factor_K2(K_D, formula)
                    With element
                        Max_bar_diameter2 = BinaryResources.GetDouble(245) / code.gConc * element.ConcreteSections(0).Height * (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(155) * v_col) * Fcm / (Fyd * K_2)
                        joints(elements(i).Node_index1).Max_bar_diameter = Max_bar_diameter2
                        If IsActive Then formula.Formulas.Add("Max_bar_diameter2 = " + CStr(Max_bar_diameter2) + " mm ")
                    End With

                End If

            Next i
            ' Each diameter holds the value from the last element that matched its branch. A
            ' branch that never matched leaves its diameter at 0, so the minimum is then 0
            ' whenever the other diameter is positive.
            gamal = Math.Min(Max_bar_diameter1, Max_bar_diameter2)
            If IsActive Then formula.Formulas.Add("Choose max_bar_diameter: " + CStr(gamal) + " mm ")

        End Sub

    End Class


End Module
