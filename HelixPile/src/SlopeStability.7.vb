' Builds the text definition of one tieback row k for an elastic-plastic support model and returns
' it, while overwriting the ByRef EL with annotation lines that echo how each value was obtained.
' The ultimate capacity per unit spacing, the prestress and a factor FS_TB set by analysisMode are
' computed first. An axial stiffness then comes either from
' SoilReinforcement.TiebackStiffnessCNmethod or from the free area and the free and fixed lengths,
' and an optional percentage adjustment scales it. The returned definition line and the EL
' annotations use the same computed values, so they stay consistent.
Partial Module SlopeStability

    Public Function PAR_GEN_ELPL_FromTieback(ByVal bIDL As String,
                                             ByVal sIDL As String,
                                             ByRef sTieback As SoilReinforcement.Support,
                                             ByRef sTbProp As Calculations.Tieback,
                                             ByRef sAnchType As String,
                                             ByVal k As Integer,
                                             ByVal analysisMode As Integer,
                                             ByRef sLayer As ProjectInfoHelper.ProjectInfo2,
                                             ByRef EL As String,
                                             ByRef ELPar As String,
                                             ByVal useCCTiebackStiff As Boolean,
                                             ByRef sPipe As CountryLookup.ProjectModel) As String

        ' Both branches below set stiff, so it never keeps its default zero.
        Dim stiff As Double
        Dim FS_TB As Double
        FS_TB = BinaryResources.GetDouble(305)
        Dim Pa As Double
        Pa = BinaryResources.GetDouble(8)
        Dim Pult As Double
        ' The smaller of the geotechnical and structural capacities governs, spread over the
        ' spacing: PultGEO 300, PultSTR 250 and Spacing 2.5 give 100. A zero Spacing gives an
        ' infinite or NaN Double here rather than an exception.
        Pult = Math.Min(sTieback.PultGEO(k), sTieback.PultSTR(k)) / sTieback.Spacing
        Dim allowStress As Double
        allowStress = sTieback.Prestress(k) / sTieback.Spacing
        Dim PrestressForce As Double
        PrestressForce = sTieback.Prestress(k)
        ' A row that is not prestressed replaces both the force and the per-spacing value with the
        ' same resource value used for Pa.
        If sTieback.IsPrestressed(k) = False Then
            PrestressForce = BinaryResources.GetDouble(8)
            allowStress = BinaryResources.GetDouble(8)
        End If
        ' Mode 2 and modes above 2 override the default FS_TB from resource 305; modes below 2
        ' keep it.
        If analysisMode = 2 Then
            FS_TB = BinaryResources.GetDouble(236)
        End If
        If analysisMode > 2 Then
            ' For higher modes the factor depends on the layer span, so a zero Span makes it
            ' infinite.
            FS_TB = BinaryResources.GetDouble(9) / (sLayer.Span ^ BinaryResources.GetDouble(11))
        End If

        If useCCTiebackStiff Then
            stiff = SoilReinforcement.TiebackStiffnessCNmethod(sTbProp, sLayer, sTieback, True, sPipe)
            ' Both stiffness paths divide by Spacing, giving stiffness per unit of spacing.
            stiff = stiff * (BinaryResources.GetDouble(9) / sTieback.Spacing)
        Else
            stiff = sTbProp.Afree / FS_TB
            stiff = stiff * (BinaryResources.GetDouble(9) / sTieback.Spacing)
            ' The bonded length counts only in proportion to Rfix, scaled by resource 88, in the
            ' effective length Lfree + Rfix·Lfix that stiffness is inversely proportional to.
            stiff = stiff * (BinaryResources.GetDouble(9) / (sTieback.Lfree + sTieback.Rfix * sTieback.Lfix / BinaryResources.GetDouble(88)))
        End If
        Dim adjust As Double = ((sTieback.StiffAdjustPercent)) / BinaryResources.GetDouble(88)
        ' With adjustment turned off, the resource 9 value replaces the percentage, and it still
        ' multiplies stiff below.
        If sTieback.AdjustStiffness = False Then
            adjust = BinaryResources.GetDouble(9)
        End If
        stiff = stiff * adjust

        ' Plain assignment, not +=, so whatever the caller had in EL is discarded; every line
        ' added starts with ELPar.
        EL = ELPar + TextDecoder.Decode("", 61801) + CStr(sTieback.Elevation) + TextDecoder.Decode("", 60117) + sIDL + TextDecoder.Decode("", 59825)
        EL += ELPar + TextDecoder.Decode("", 63727)

        ' This stiffness breakdown uses Afree, FS_TB and the lengths even when the stiffness
        ' routine supplied stiff.
        EL = EL + ELPar + TextDecoder.Decode("", 59000) + CStr(Math.Round(adjust, 3)) +
            TextDecoder.Decode("", 58107) + CStr(Math.Round(sTbProp.Afree, 4)) + sLayer.Texture +
            TextDecoder.Decode("", 59477) + CStr(FS_TB) + sLayer.Texture +
            TextDecoder.Decode("", 62687) + sLayer.Panel +
            TextDecoder.Decode("", 61612) + CStr(sTieback.Spacing) + TextDecoder.Decode("", 58532) + sLayer.Panel +
            TextDecoder.Decode("", 59759) + CStr(sTieback.Lfree) + TextDecoder.Decode("", 58532) + sLayer.Panel +
            TextDecoder.Decode("", 60946) + CStr(sTieback.Rfix) + TextDecoder.Decode("", 58107) + CStr(sTieback.Lfix) + TextDecoder.Decode("", 58532) + sLayer.Panel +
            TextDecoder.Decode("", 62882) + CStr(stiff) + TextDecoder.Decode("", 62549)

        ' The line shows both capacities and the spacing beside the governing Pult, so the choice
        ' can be checked.
        EL = EL + ELPar + TextDecoder.Decode("", 62909) + CStr(Math.Round(sTieback.PultGEO(k), 3)) +
            TextDecoder.Decode("", 62896) + CStr(Math.Round(sTieback.PultSTR(k), 3)) +
            TextDecoder.Decode("", 59053) + CStr(sTieback.Spacing) +
            TextDecoder.Decode("", 59154) + CStr(Math.Round(Pult, 3)) + TextDecoder.Decode("", 58532) + sLayer.Material +
            TextDecoder.Decode("", 59477) + sLayer.Panel + TextDecoder.Decode("", 62549)

        EL = EL + ELPar + TextDecoder.Decode("", 61128) + CStr(Math.Round(PrestressForce, 3)) + TextDecoder.Decode("", 58532) + sLayer.Material +
            TextDecoder.Decode("", 57676) + CStr(Math.Round(sTieback.Spacing, 3)) + TextDecoder.Decode("", 58532) + sLayer.Panel +
            TextDecoder.Decode("", 59154) + CStr(allowStress) + TextDecoder.Decode("", 58532) + sLayer.Material +
            TextDecoder.Decode("", 59477) + sLayer.Panel + TextDecoder.Decode("", 62549)

        Dim slaveTag As String = ""
        ' Only slave rows get the extra tag before the closing text.
        If sTieback.IsSlave Then
            slaveTag = TextDecoder.Decode("", 60117)
        End If

        'Parameters and Tieback Definition
        Dim tempS As String = TextDecoder.Decode("", 62146) +
            bIDL + TextDecoder.Decode("", 58532) +
            sIDL + TextDecoder.Decode("", 58532) +
            CStr(sTieback.Elevation) +
            TextDecoder.Decode("", 58532) + sAnchType +
            TextDecoder.Decode("", 58532) + CStr(stiff) +
            TextDecoder.Decode("", 58532) + CStr(Math.Round(allowStress, 3)) +
            TextDecoder.Decode("", 58532) + CStr(Math.Round(Pa, 3)) +
            TextDecoder.Decode("", 58532) + CStr(Math.Round(Pult, 3)) +
            TextDecoder.Decode("", 58532) + CStr(sTieback.Angle) +
            slaveTag + TextDecoder.Decode("", 59492)

        ' Field order is bIDL, sIDL, elevation, anchor type, unrounded stiffness, allowStress, Pa
        ' and Pult rounded to three places, then angle and the optional slave tag.
        Return tempS
    End Function
End Module
