Partial Module ShearDesign

    Partial Public Class ShearCalculator


        ''' <summary>
        ''' Each axis runs the same chain: minimum area, a spacing from Return_Smax_slab_Place,
        ''' flooring to the SqBar1 step, optional extra lines, then the code's edge routine. The x
        ''' pass comes first, using WX and MomentY and storing into SpacingX. The y pass follows,
        ''' using WY and MomentX and storing into SpacingY. Both passes index the stored spacing and
        ''' the bar with BinaryResources.GetInt(1).
        ''' </summary>
        Public Sub Calculate_Provided_Reinf_slabs_Two_Way(ByRef VSlab As SlabReinforcement.RcSlab, ByRef iSlab As Integer, ByRef VTxt As String _
                                      , ByRef VCrack As Double, ByRef Units As ProjectInfoHelper.ProjectInfo2, ByRef Frm_Print_Rpt As FormulaFormatting.FractionBuilder, ByRef DCd As ConcreteCodeDefaults.ConcreteCode, ByRef ChSecReinf() As MaterialRoutines.Material)

            ' SqBar1 is the spacing step. It takes one stored value for the GetInt(0) unit system
            ' and keeps the stored default for the GetInt(3) system. For any other system the
            ' default is rescaled by the ratio of MaterialTable Dx entries.
            Dim SqBar1 As Double = BinaryResources.GetDouble(60)
            If Units.UnitSystem = BinaryResources.GetInt(0) Then
                SqBar1 = BinaryResources.GetDouble(9)
            ElseIf Units.UnitSystem <> BinaryResources.GetInt(3) Then
                SqBar1 *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(Units.UnitSystem - BinaryResources.GetInt(0)).Dx
            End If

            Dim SlabThickness As Double = BinaryResources.GetDouble(309)
            If Units.UnitSystem <> BinaryResources.GetInt(3) Then
                SlabThickness *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Dx / UnitConversions.MaterialTable(Units.UnitSystem - BinaryResources.GetInt(0)).Dx
            End If

            Dim WX As Double, WY As Double, MyUstdxs As Double, _
                Slabtmn_X_t As Double, Slabtmn_X As Double, _
                Slabtmn_Y_t As Double, Slabtmn_Y As Double, _
                sDx As String, sDy As String, Slabtmn_mn_X As Double, Slabtmn_mn_Y As Double, _
                MyUstdys As Double, Z As Double, Z2 As Double, MyXth As Double, MyYth As Double, _
                MyX1 As Double, MyY1 As Double

            ' WX and WY are read back from the section only after Calc_D_Slab, which receives Dx
            ' and Dy ByRef.
            Call Calc_D_Slab(VSlab, iSlab, VSlab.Sections(iSlab).Dx, VSlab.Sections(iSlab).Dy, Units)
            WX = VSlab.Sections(iSlab).Dx
            WY = VSlab.Sections(iSlab).Dy

            VTxt &= TextDecoder.Decode("", 60990)
            VTxt &= TextDecoder.Decode("", 61646)
            ' Direction is set on the section before each pass because the edge routines take it
            ' from there; it is switched to GetInt(1) before the y pass.
            VSlab.Sections(iSlab).Direction = BinaryResources.GetInt(0)
            Frm_Print_Rpt.Formulas.Add(TextDecoder.Decode("", 63592) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2906)) & TextDecoder.Decode("", 62516))
            Frm_Print_Rpt.Formulas.Add(TextDecoder.Decode("", 59356))
            Frm_Print_Rpt.Formulas.Add(TextDecoder.Decode("", 63592) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2908)) & TextDecoder.Decode("", 62516))
            Frm_Print_Rpt.Formulas.Add(TextDecoder.Decode("", 60782))
            ' VCrack goes into the last slot, where the one-way routine passes bar_dia; Slabtmn_X
            ' and Slabtmn_mn_X come back ByRef.
            Slabtmn_X_t = Slab_Return_As_min(VSlab, iSlab, Slabtmn_X, Slabtmn_mn_X, WX, VTxt, Units, Frm_Print_Rpt, DCd, VCrack)
            ' Z is a ByRef output of Return_Smax_slab_Place; when it exceeds a stored threshold,
            ' four extra report lines are written below.
            MyUstdxs = Return_Smax_slab_Place(VSlab, iSlab, VSlab.Sections(iSlab).BottomRebars(BinaryResources.GetInt(1)), VSlab.MomentY(BinaryResources.GetInt(0)), Slabtmn_X_t, MyXth, VTxt _
                        , Units, DCd, Frm_Print_Rpt, Z, ChSecReinf)
            ' Flooring example: MyUstdxs = 23 with a step of 5 gives Int(4.6) = 4, so 20 is
            ' stored.
            VSlab.Sections(iSlab).SpacingX(BinaryResources.GetInt(1)) = Int(MyUstdxs / SqBar1) * SqBar1

            If Z > BinaryResources.GetDouble(8) Then
                Frm_Print_Rpt.Add_SimpleText(TextDecoder.Decode("", 61306))
                Frm_Print_Rpt.Add_SimpleText(TextDecoder.Decode("", 62673))
                Frm_Print_Rpt.Add_SimpleText(TextDecoder.Decode("", 58068))
                Frm_Print_Rpt.Add_SimpleText(TextDecoder.Decode("", 57495))
            End If

            ' MyX1 is the floored spacing exactly as stored, and it is printed unchanged in both
            ' VTxt and the report.
            MyX1 = VSlab.Sections(iSlab).SpacingX(BinaryResources.GetInt(1))
            VTxt = VTxt & TextDecoder.Decode("", 59842) & VSlab.Sections(iSlab).BottomRebars(BinaryResources.GetInt(1)).Name & TextDecoder.Decode("", 57878) & CStr(MyX1) & TextDecoder.Decode("", 63632)
            sDx = TextDecoder.Decode("", 63592) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2905)) & TextDecoder.Decode("", 62427)
            sDx = sDx & TextDecoder.Decode("", 59301) & VSlab.Sections(iSlab).BottomRebars(BinaryResources.GetInt(1)).Name & TextDecoder.Decode("", 62742) & CStr(MyX1) & TextDecoder.Decode("", 58198)
            Frm_Print_Rpt.Formulas.Add(sDx)
            VTxt &= TextDecoder.Decode("", 63632)
            Frm_Print_Rpt.Formulas.Add(TextDecoder.Decode("", 59495))
            ' Only EC2 and ACI codes get an edge check. The ACI routine also receives the minimum
            ' area a second time and the step SqBar1.
            If DCd.IsEC2() Then
                EC2_Calculate_Extra_Reinf_For_edges(VSlab, VSlab.Sections(iSlab).Direction, Slabtmn_X_t, VTxt, Units, DCd, Frm_Print_Rpt, ChSecReinf)
            ElseIf DCd.IsACI() Then
                ACI_Calculate_Reinf_For_edges(VSlab, VSlab.Sections(iSlab).Direction, Slabtmn_X_t, VTxt, Units, DCd, Frm_Print_Rpt, Slabtmn_X_t, SqBar1, ChSecReinf)
            End If
            VTxt &= TextDecoder.Decode("", 58997)
            VTxt &= TextDecoder.Decode("", 61646)
            Frm_Print_Rpt.Formulas.Add(TextDecoder.Decode("", 63592) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2903)) & TextDecoder.Decode("", 62516))
            Frm_Print_Rpt.Formulas.Add(TextDecoder.Decode("", 58408))
            Frm_Print_Rpt.Formulas.Add(TextDecoder.Decode("", 63592) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2908)) & TextDecoder.Decode("", 62516))
            Frm_Print_Rpt.Formulas.Add(TextDecoder.Decode("", 57655))
            ' The y pass repeats the x pass with WY, MomentX(GetInt(0)), Z2 and the Slabtmn_Y
            ' variables.
            VSlab.Sections(iSlab).Direction = BinaryResources.GetInt(1)
            Slabtmn_Y_t = Slab_Return_As_min(VSlab, iSlab, Slabtmn_Y, Slabtmn_mn_Y, WY, VTxt, Units, Frm_Print_Rpt, DCd, VCrack)
            MyUstdys = Return_Smax_slab_Place(VSlab, iSlab, VSlab.Sections(iSlab).BottomRebars(BinaryResources.GetInt(1)), VSlab.MomentX(BinaryResources.GetInt(0)), _
                                        Slabtmn_Y_t, MyYth, VTxt, Units, DCd, Frm_Print_Rpt, Z2, ChSecReinf)
            ' Same flooring to SqBar1 as the x pass, stored in SpacingY.
            VSlab.Sections(iSlab).SpacingY(BinaryResources.GetInt(1)) = Int(MyUstdys / SqBar1) * SqBar1
            If Z2 > BinaryResources.GetDouble(8) Then
                Frm_Print_Rpt.Add_SimpleText(TextDecoder.Decode("", 61306))
                Frm_Print_Rpt.Add_SimpleText(TextDecoder.Decode("", 61439))
                Frm_Print_Rpt.Add_SimpleText(TextDecoder.Decode("", 58068))
                Frm_Print_Rpt.Add_SimpleText(TextDecoder.Decode("", 57495))
            End If

            MyY1 = VSlab.Sections(iSlab).SpacingY(BinaryResources.GetInt(1))
            VTxt = VTxt & TextDecoder.Decode("", 60186) & VSlab.Sections(iSlab).BottomRebars2(BinaryResources.GetInt(1)).Name & TextDecoder.Decode("", 57878) & CStr(MyY1)
            sDy = TextDecoder.Decode("", 63592) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2905)) & TextDecoder.Decode("", 62427)
            sDy = sDy & TextDecoder.Decode("", 59301) & VSlab.Sections(iSlab).BottomRebars2(BinaryResources.GetInt(1)).Name & TextDecoder.Decode("", 62742) & CStr(MyY1) & TextDecoder.Decode("", 58198)

            Frm_Print_Rpt.Formulas.Add(sDy)
            VTxt &= TextDecoder.Decode("", 63632)
            Frm_Print_Rpt.Formulas.Add(TextDecoder.Decode("", 59495))
            ' The edge check for y uses Slabtmn_Y_t and the Direction set for this pass.
            If DCd.IsEC2() Then
                EC2_Calculate_Extra_Reinf_For_edges(VSlab, VSlab.Sections(iSlab).Direction, Slabtmn_Y_t, VTxt, Units, DCd, Frm_Print_Rpt, ChSecReinf)

            ElseIf DCd.IsACI() Then

                ACI_Calculate_Reinf_For_edges(VSlab, VSlab.Sections(iSlab).Direction, Slabtmn_Y_t, VTxt, Units, DCd, Frm_Print_Rpt, Slabtmn_Y_t, SqBar1, ChSecReinf)

            End If

        End Sub

    End Class

End Module
