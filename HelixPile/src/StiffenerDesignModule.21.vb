' Computes design quantities for a steel connection: weld strength, plate shear strength, a
' design-method flag and a combined bolt check. Each strength routine picks constants from
' BinaryResources by a design-code index from 0 to 4, so callers should pass the same index to
' every routine. WeldStrengthDesignAxialOrShear chooses a factor and passes it to
' WeldStrengthUltimateAxialOrShear, which multiplies it by the weld dimensions and rescales the
' result when the project unit system needs conversion. ReturnCombinedBoltCheck branches on
' CheckMode and computes a bolt tension capacity. It returns demand over that capacity, writes
' steps to the report builder and hands the capacity back through its Capacity argument.
Partial Friend Module StiffenerDesignModule
#Region "BoltCheck"

    Partial Public Class StiffenerDesigner

        Public Sub DesignDoubleWebAngles(ByRef Beam As SteelConnection.ConnectionInput)
        End Sub

        Public Shared Function WeldStrengthDesignAxialOrShear(ByRef Aeff As Double, ByRef lw As Double, ByRef t As Integer, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef i As Integer) As Double
            Dim phiRn As Double
            ' Indices 1, 2 and 4 share one factor. The chosen value is passed on as the Fxx
            ' argument of the ultimate-strength routine.
            Select Case i
                Case 0
                    phiRn = BinaryResources.GetDouble(5)
                Case 1, 2
                    phiRn = BinaryResources.GetDouble(234)
                Case 3
                    phiRn = BinaryResources.GetDouble(17)
                Case 4
                    phiRn = BinaryResources.GetDouble(234)
                Case Else
            End Select
            Return WeldStrengthUltimateAxialOrShear(Aeff, lw, t, unit, phiRn)
        End Function

        ''' <summary>
        ''' Maps a design-code index to a Boolean read from BinaryResources. Codes 0, 3 and 4 share
        ''' one value, and codes 1 and 2 share another.
        ''' </summary>
        Public Shared Function IsASD(ByRef designCode As Integer)
            Select Case designCode
                Case 0
                    Return CBool(BinaryResources.GetInt(0))
                Case 1, 2
                    Return CBool(BinaryResources.GetInt(1))
                Case 3
                    Return CBool(BinaryResources.GetInt(0))
                Case 4
                    Return CBool(BinaryResources.GetInt(0))
            End Select
        End Function

        Public Shared Function WeldStrengthUltimateAxialOrShear(ByRef D As Double, ByRef L As Double, ByRef t As Integer, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef Fxx As Double) As Double
            Dim Pn As Double
            ' The second case is compared with a value read at run time. If t matches neither
            ' case, Pn stays zero and so does the result.
            Select Case t

                Case 0
                    Pn = Fxx * BinaryResources.GetDouble(111) * BinaryResources.GetDouble(89)
                Case BinaryResources.GetInt(0)
                    Pn = Fxx * BinaryResources.GetDouble(111) * BinaryResources.GetDouble(324)

            End Select
            ' For converted unit systems, both weld dimensions are scaled by scale.Dx before the
            ' product, and the result is then multiplied by a constant over scale.PoissonRatio.
            ' Otherwise the inputs are used as given.
            If unit.UnitSystem > BinaryResources.GetInt(0) Then
                Dim scale As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(unit.UnitSystem, BinaryResources.GetInt(0))
                Dim Li As Double = L * scale.Dx
                Dim Di As Double = D * scale.Dx
                Pn = Li * Pn * Di
                Pn *= BinaryResources.GetDouble(9) / scale.PoissonRatio
            Else
                Pn = L * Pn * D
            End If
            Return Pn
        End Function

        Public Shared Function PlateShearStrength(ByRef Atotal As Double, ByRef Anv As Double, ByRef t As Double, ByRef unit As ProjectInfoHelper.ProjectInfo2, ByRef i As Integer)
            Dim getFy As Double
            ' Codes 0 and 3 use one factor, and codes 1, 2 and 4 use another.
            Select Case i
                Case 0
                    getFy = BinaryResources.GetDouble(111)
                Case 1, 2
                    getFy = BinaryResources.GetDouble(247)
                Case 3
                    getFy = BinaryResources.GetDouble(111)
                Case 4
                    getFy = BinaryResources.GetDouble(247)
            End Select
            ' The result is a plain product of the factor, a second constant, both areas, the
            ' thickness and unit.Ratio, so a zero in any of them gives zero.
            Return getFy * BinaryResources.GetDouble(111) * Atotal * Anv * t * unit.Ratio
        End Function

        Public Function ReturnCombinedBoltCheck(ByRef Bolt As BoltCatalog.SteelBolt, ByRef D As Double, ByRef V As Double, ByRef BS As SteelCodes.SteelCode,
                                                ByRef Unit As ProjectInfoHelper.ProjectInfo2, ByRef Capacity As Double, ByRef Report As FormulaFormatting.FractionBuilder) As Double
            Dim Check As Double
            Dim FvAllowable As Double
            ' CheckMode selects the branch. Modes 0 and 3 compute tension and write only a blank
            ' report line, modes 1, 2 and 4 document each step, and mode 5 delegates to
            ' Bolt.BS_EN1993_Check.
            Select Case CheckMode
                Case 0, 3
                    Report.Add_SimpleText("")
                    Dim FvRequired As Double = V / Bolt.Ast
                    Dim A As Double = Bolt.Ast
                    ' Unit conversion is applied to this clone, not to Bolt. Only the clone's
                    ' ASTM_Type is read afterward, while the area still comes from Bolt.
                    Dim boltAst As BoltCatalog.SteelBolt = Bolt.Clone
                    If Unit.UnitSystem > BinaryResources.GetInt(0) Then
                        Dim scale As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(Unit.UnitSystem, BinaryResources.GetInt(0))
                        boltAst.ModifyUnits(scale, CBool(BinaryResources.GetInt(1)))
                    End If
                    Dim Ft As Double = Bolt.FTensionBoltASD(boltAst.ASTM_Type, FvAllowable) * Bolt.Ast
                    If Unit.UnitSystem > BinaryResources.GetInt(0) Then
                        ' The capacity is rescaled by the ratio of two MaterialTable PoissonRatio
                        ' entries, the second indexed by the project unit system.
                        Ft *= UnitConversions.MaterialTable(BinaryResources.GetInt(1)).PoissonRatio / UnitConversions.MaterialTable(Unit.UnitSystem - BinaryResources.GetInt(0)).PoissonRatio
                    End If
                    ' A capacity at or below the threshold takes a fixed check value instead of
                    ' being divided into D. Otherwise the check is demand over capacity, so D = 30
                    ' and Ft = 60 give 0.5.
                    If Ft <= BinaryResources.GetDouble(8) Then
                        Check = BinaryResources.GetDouble(88)
                    Else
                        Check = D / Ft
                    End If
                    Capacity = Ft
                Case 1, 2, 4
                    Report.Add_SimpleText("")
                    Dim FvRequired As Double = V / Bolt.Ast
                    Report.Add_SimpleText("Selected Bolt = " & Bolt.Name)
                    Report.Add_SimpleEqual("A<sub>st</sub>", "=", CStr(Math.Round(Bolt.Ast, Unit.Precision + BinaryResources.GetInt(0))), Unit.Texture)
                    ' The LRFD tension routine receives the required shear stress and a factor
                    ' constant, and writes its own lines to Report before the result is shown as
                    ' the design tension.
                    Dim Fi As Double = Bolt.FTensionBoltLRFD(Bolt.ASTM_Type, FvRequired, BinaryResources.GetDouble(234), Report, Unit)
                    Report.Add_SimpleEqual("∅<sub>2</sub>F<sub>t</sub>", "=", CStr(Math.Round(Fi, Unit.Style + BinaryResources.GetInt(0))), Unit.Material & "(kN)")
                    If Fi <= BinaryResources.GetDouble(8) Then
                        Check = BinaryResources.GetDouble(88)
                        Report.Add_SimpleEqual("D", "=", "flx0061", "flx0062")
                    Else
                        Check = D / Fi
                        Report.Add_FractionSimple("D", "=", "", "R<sub>u</sub>", "", "", "", "∅<sub>2</sub>F<sub>t</sub>", "=", "", "", CStr(Math.Round(Check, BinaryResources.GetInt(2))), "&lt; 1.0")
                    End If

                    ' Capacity is a ByRef output, so the caller receives the tension capacity
                    ' alongside the returned ratio.
                    Capacity = Fi
                Case 5
                    Report.Add_SimpleText("Cope Corner")
                    ' When Fu equals the constant, Fu is filled from the LRFD tension routine and
                    ' Fy is set to a constant times Fu. These assignments change Bolt itself.
                    If Bolt.Fu = BinaryResources.GetDouble(8) Then Bolt.Fu = Bolt.FTensionBoltLRFD(Bolt.ASTM_Type, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Report, Unit) : Bolt.Fy = BinaryResources.GetDouble(155) * Bolt.Fu
                    Report.Add_SimpleText("Selected Bolt = " & Bolt.Name)
                    Report.Add_SimpleEqual("A<sub>st</sub>", "=", CStr(Math.Round(Bolt.Ast, Unit.Precision + BinaryResources.GetInt(0))), Unit.Texture)
                    ' Capacity is passed on ByRef, so in this branch its value is left to
                    ' Bolt.BS_EN1993_Check.
                    Check = (Bolt.BS_EN1993_Check(Unit, BS, D, V, Capacity, Report))
            End Select
            Return Check
        End Function

    End Class

#End Region

End Module
