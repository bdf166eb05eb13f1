Partial Module ShearDesign

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' EC2 takes the larger of the nominal and calculated minima. Both use pd_Req as effective
        ''' depth and are written back through ByRef As_min_Nom and As_min_calc. Return_pmin_slab
        ''' runs first only for its log and report lines; its ratio is discarded. ACI uses
        ''' ACI_Slab_ShrinkageReinforcement, and any other code gives 0. The value is rounded to one
        ''' digit more than info.Precision.
        ''' </summary>
        Public Function Slab_Return_As_min(ByRef b As SlabReinforcement.RcSlab, ByRef php As Integer, ByRef As_min_Nom As Double, ByRef As_min_calc As Double, ByRef pd_Req As Double,
                                           ByRef txt As String, ByRef db As ProjectInfoHelper.ProjectInfo2, ByRef dr As FormulaFormatting.FractionBuilder, ByRef dv As ConcreteCodeDefaults.ConcreteCode,
                                           ByRef Section_Min_Thickness As Double) As Double
            Dim Return_As_min As Double
            If dv.IsEC2() Then
                Return_pmin_slab(b, php, pd_Req, txt, db, dr)
                As_min_Nom = Slab_Return_As_min_nom(b, php, pd_Req, txt, db, dr)

                As_min_calc = Return_As_min_calc(b, php, pd_Req, txt, db, dr)
                Return_As_min = Math.Max(As_min_calc, As_min_Nom)
            ElseIf dv.IsACI() Then
                Return_As_min = ACI_Slab_ShrinkageReinforcement(b.Sections(php).SteelYield, db.Scale, b.Sections(php).Height, dr, db)
            End If

            Return_As_min = Math.Round(Return_As_min, db.Precision + 1)

            txt &= vbCrLf & "Calculation of Reinforcing Steel in Section cannot be lower than : "
            txt &= " " & Return_As_min & "[mm2]" & " > " & db.Texture & vbCrLf

            If IsActive Then
                If dv.IsEC2() Then
                    dr.Formulas.Add("(3.25) : " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2822)) & vbCrLf)
                End If
                dr.Formulas.Add("As,min = " & Return_As_min & "[" & db.Panel & vbCrLf)
            End If

            Return Return_As_min

        End Function

        ''' <summary>
        ''' Sizes steel with |Vz| as the moment and ast_max as the floor, then keeps the larger area
        ''' in Ast_max, the same variable since VB ignores case, for the spacing checks. Fi is
        ''' ByRef, so the caller also sees 8. EC2 returns EC2_Return_Smax_slab. ACI stores the code
        ''' maximum in Spacing and returns the smaller of it and the area-based spacing. With
        ''' neither code, the result is 0.
        ''' </summary>
        Public Function Return_Smax_slab_Place(ByRef b As SlabReinforcement.RcSlab, ByRef php As Integer, ByRef sel As SlabDesign.Rebar,
                                               ByRef Vz As Double, ByRef Ast As Double, ByRef ast_max As Double,
                                               ByRef txt As String, ByRef db As ProjectInfoHelper.ProjectInfo2, ByRef dv As ConcreteCodeDefaults.ConcreteCode, ByRef dr As FormulaFormatting.FractionBuilder, ByRef Fi As Double, ByRef redl() As MaterialRoutines.Material) As Double
            Fi = 8
            Ast = As_req_slab(b, php, System.Math.Abs(Vz), ast_max, txt, 0, db, dv, dr, Fi, redl)
            Ast_max = Math.Max(Ast_max, Ast)
            If dv.IsEC2() Then
                Dim Smax_nom_slab As Double = EC2_Return_Smax_slab(b, php, sel, Vz, Ast_max, txt, db, dv, dr)
                Return_Smax_slab_Place = Smax_nom_slab
            End If

            If dv.IsACI() Then
                Dim smax As Double = ACI_Slab_MaxReinforcementSpacing(b.Sections(php), db, dr)
                b.Sections(php).Spacing = smax

                Dim Smax_calc_slab As Double = Return_Smax_calc_slab(sel, Ast_max, txt, db, dr)

                Return_Smax_slab_Place = Math.Min(Smax_calc_slab, smax)
                Exit Function

            End If

        End Function

        ''' <summary>
        ''' Spacing is Int(Scale × bar area / Ast_max), truncated to a whole number. Scale 1000, bar
        ''' area 113.1 and Ast_max 400 give 282.75, returned as 282. A larger required area gives a
        ''' tighter spacing.
        ''' </summary>
        Public Function Return_Smax_calc_slab(ByRef sel As SlabDesign.Rebar, ByRef Ast_max As Double, ByRef txt As String, ByRef db As ProjectInfoHelper.ProjectInfo2, ByRef dr As FormulaFormatting.FractionBuilder) As Double
            Dim As_sinlge As Double = sel.SteelArea ' bar area
            Dim Smax_calc_slab As Double = As_sinlge / Ast_max
            Smax_calc_slab = Int(db.Scale * As_sinlge / Ast_max)


            txt &= vbCrLf & "Maximum Spacing of Reinforcing Steel Smax_calc = "
            txt &= " " & Smax_calc_slab & "[mm]" & " > " & db.Finish & vbCrLf
            If IsActive Then
                dr.Formulas.Add("(4.1) : " & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2901)) & vbCrLf)
                dr.Add_TwoParameterFraction("Smax_calc = ", "As,one", "[mm]", "Ast_max", "[mm]", "=", CStr(Math.Round(Smax_calc_slab, db.Alignment)), db.Finish)
            End If

            Return Smax_calc_slab
        End Function

        ''' <summary>
        ''' Returns the smaller of the area-based spacing and the code maximum. It writes the code
        ''' maximum, not the governing minimum, into the section's Spacing.
        ''' </summary>
        Public Function EC2_Return_Smax_slab(ByRef b As SlabReinforcement.RcSlab, ByRef php As Integer, ByRef sel As SlabDesign.Rebar, ByRef Vz As Double, ByRef Ast_max As Double, ByRef txt As String, ByRef db As ProjectInfoHelper.ProjectInfo2, ByRef dv As ConcreteCodeDefaults.ConcreteCode, ByRef dr As FormulaFormatting.FractionBuilder) As Double
            Dim Section_Thickness = b.Sections(php).Height

            Dim Smax_calc_slab As Double = Return_Smax_calc_slab(sel, Ast_max, txt, db, dr)
            Dim Smax_nom_slab As Double = EC2_Slab_MaxReinforcementSpacing(b, php, db)
            b.Sections(php).Spacing = Smax_nom_slab

            EC2_Return_Smax_slab = Math.Min(Smax_calc_slab, Smax_nom_slab)
            txt &= vbCrLf & "Maximum allowed Reinf. spacing : "
            txt &= " " & EC2_Return_Smax_slab & "[mm]" & " > " & db.Finish & vbCrLf

            If IsActive Then
                dr.Add_SimpleText(ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2902)))
                dr.Add_SimpleEqual("Smax,slab", "min(Smax,slab-ara,Smax,slab-mesh)", CStr(Math.Round(EC2_Return_Smax_slab, db.Alignment)), db.Finish)
            End If
        End Function

        ''' <summary>
        ''' 9.3.1.1 Maximum spacing
        ''' </summary>
        ''' <param name="b">Slab section data</param>
        Public Function EC2_Slab_MaxReinforcementSpacing(ByRef b As SlabReinforcement.RcSlab, ByRef php As Integer, ByRef db As ProjectInfoHelper.ProjectInfo2) As Double
            ' The start value from resource 288 is in the base unit system. Other systems scale it
            ' by MaterialTable(1).Dx over the entry at UnitSystem − 1. For UnitSystem 2 that ratio
            ' would be 1, so the scaling is skipped. A resource multiple of the section height
            ' caps the result.
            EC2_Slab_MaxReinforcementSpacing = BinaryResources.GetDouble(288)
            Dim hhh As Double = b.Sections(php).Height
            If db.UnitSystem <> 2 Then
                Dim rfd As Double = UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(db.UnitSystem - 1).Dx
                EC2_Slab_MaxReinforcementSpacing *= rfd
                EC2_Slab_MaxReinforcementSpacing = Math.Round(EC2_Slab_MaxReinforcementSpacing, db.Alignment)
            End If

            Return Math.Min(BinaryResources.GetDouble(11) * hhh, EC2_Slab_MaxReinforcementSpacing)
        End Function

        Public Sub Calc_Final_Slab_Reinf(ByRef b As SlabReinforcement.RcSlab, ByRef php As Integer, ByRef Smax_req As Double, ByRef As_req As Double, ByRef As_slec As Double, ByRef sel As SlabDesign.Rebar, ByRef db As ProjectInfoHelper.ProjectInfo2)
            ' Provided area = Scale / spacing × sel.Diameter; Scale 1000, spacing 200 and diameter
            ' 12 give 60.
            As_slec = db.Scale / Smax_req * sel.Diameter
        End Sub
        ''' <summary>
        ''' ACI checks minimum thickness before sizing and shear after. Type 0 uses the one-way
        ''' routine and Type 1 the two-way routine, each starting at section 0. Any other Type
        ''' designs nothing.
        ''' </summary>
        Public Sub Calculate_Provided_Reinf_slabs(ByRef b As SlabReinforcement.RcSlab, ByRef lr As String, ByRef dr As Double, ByRef db As ProjectInfoHelper.ProjectInfo2, ByRef dr_final As FormulaFormatting.FractionBuilder, ByRef dv As ConcreteCodeDefaults.ConcreteCode, ByRef red() As MaterialRoutines.Material)
            If dv.IsACI() Then ACI_Slab_MinSlabThickness(b, db, dr_final)


            Select Case b.Type
                Case 0
                    Calculate_Provided_Reinf_slabs_One_Way(b, 0, lr, dr, db, dr_final, dv, red)
                Case 1
                    Calculate_Provided_Reinf_slabs_Two_Way(b, 0, lr, dr, db, dr_final, dv, red)
            End Select
            If dv.IsACI() Then Slab_Examine_Shear(b, db, dr_final, dv)
        End Sub

    End Class

End Module
