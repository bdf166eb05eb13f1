''' <summary>
''' Builds a fiber section for a solid square steel bar, optionally with a grout ring around it and
''' an outer steel tube, and writes elements that use it. inputSteelSolidSquare adds one patch per
''' layer and adds modulus-scaled terms to the private stiffnessFactor, which SectionRecorder passes
''' to PrintSection, and to the inherited FlexuralRigidity.
''' </summary>
Public Class SteelSolidSquare : Inherits InelasticSection
    Dim stiffnessFactor As Single


    ''' <summary>
    '''  all materials are refered to the steel!
    ''' </summary>
    Overrides Sub inputSteelSolidSquare(steelid, concId, b, Es, Optional Dgrout = 0, Optional Ec = 0, Optional Dexternal = 0, Optional hexternal = 0)


        DiameterValue = Math.Max(Math.Max(b, Dgrout), Dexternal)
        Width = Diameter
        Height = Diameter


        ' Square of side b centred at the origin, with corners at plus and minus b/2.
        Call InputSqPatch(steelid, NumericConstants.GetInt(42), NumericConstants.GetInt(42), -b / 2, -b / 2, b / 2, b / 2)
        ' Solid square with no hole subtracted; stiffnessFactor is reassigned here on each call,
        ' while FlexuralRigidity is added to.
        stiffnessFactor = Es / NumericConstants.GetDouble(230) * (NumericConstants.GetDouble(138) * b ^ NumericConstants.GetInt(15))
        FlexuralRigidity += Es * b ^ NumericConstants.GetInt(15) / NumericConstants.GetInt(23)

        If Dgrout > 0 Then
            If Dgrout > b Then
                ' A grout ring is created only when Dgrout exceeds b times this square root, and
                ' its inner radius is half that product.
                If Dgrout > Math.Sqrt(NumericConstants.GetDouble(11)) * b Then
                    Call InputCirPatch(concId, NumericConstants.GetInt(42), NumericConstants.GetInt(21), 0, 0, Math.Sqrt(NumericConstants.GetDouble(11)) * b / 2, Dgrout / 2)
                End If
            End If

            ' These terms use Dgrout less the same product and are added for any positive Dgrout,
            ' including when no ring was created above.
            stiffnessFactor += Ec / NumericConstants.GetDouble(52) * (NumericConstants.GetDouble(10) * (Dgrout - Math.Sqrt(NumericConstants.GetDouble(11)) * b) ^ NumericConstants.GetInt(15) / NumericConstants.GetInt(291))
            FlexuralRigidity += Ec * (NumericConstants.GetDouble(10) * (Dgrout - Math.Sqrt(NumericConstants.GetDouble(11)) * b) ^ NumericConstants.GetInt(15) / NumericConstants.GetInt(77))
        End If


        If Dexternal > 0 Then
            ' Outer tube ring as in SteelPipe, with hexternal taken off the outer radius.
            Call InputCirPatch(steelid, NumericConstants.GetInt(26), NumericConstants.GetInt(21), 0, 0, (Dexternal) / 2 - hexternal, (Dexternal) / 2)
            stiffnessFactor += Es / NumericConstants.GetDouble(230) * (NumericConstants.GetDouble(10) * Dexternal ^ NumericConstants.GetInt(15) / NumericConstants.GetInt(291) - NumericConstants.GetDouble(10) * (Dexternal - hexternal) ^ NumericConstants.GetInt(15) / NumericConstants.GetInt(291))
            FlexuralRigidity += Es * (NumericConstants.GetDouble(10) * Dexternal ^ NumericConstants.GetInt(15) / NumericConstants.GetInt(77) - NumericConstants.GetDouble(10) * (Dexternal - hexternal) ^ NumericConstants.GetInt(15) / NumericConstants.GetInt(77))
        End If

    End Sub


    Overrides Sub SectionRecorder(id As Object)
        ' Prints a stiffnessFactor of zero if inputSteelSolidSquare has not run.
        Call PrintSection(CInt(id), stiffnessFactor)
    End Sub


    Overrides Sub elementRecorder3D(id, nodei, nodej, geotrid)
        PrintLine(1, "element PrismFrame " & id & ", " & nodei & ", " & nodej & ", " & 2 & ", " & sectionid & ", " & geotrid)
    End Sub

    Overrides Sub elementRecorder(id, nodei, nodej)
        PrintLine(1, "element forceBeamColumn " & id & ", " & nodei & ", " & nodej & ", " & 2 & ", " & sectionid & " ")
    End Sub

End Class
