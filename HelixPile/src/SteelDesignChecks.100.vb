Partial Friend Module SteelDesignChecks

    Partial Public Class BeamChecker


        ''' <summary>
        ''' Classifies a tube by its D/tP ratio against three limits proportional to epsilonSquared,
        ''' writing each step to builder. It returns an integer class code taken from resources.
        ''' Positive axial force replaces the bending result with a compression classification.
        ''' </summary>
        Private Function IS800_Classify_Pipe(ByRef section As SteelBeamXml.SteelBeamSection, ByRef yieldStrength As Double, ByRef unitSystem As Integer, ByRef builder As FormulaFormatting.FractionBuilder, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef axialForce As Double) As Integer
            Dim limitPlastic, limitCompact, limitSemiCompact, ratio As Double
            Dim referenceStrength As Double = BinaryResources.GetDouble(619)
            Dim epsilonSquared As Double
            Dim sectionClass As Integer = BinaryResources.GetInt(0)
            ' For any other unit system, the reference strength is converted by the ratio of two
            ' MaterialTable entries. The index is unitSystem minus an integer resource, so
            ' unitSystem must fall inside that table.
            If unitSystem <> BinaryResources.GetInt(3) Then
                referenceStrength *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)).d
            End If
            ' This is the strength ratio itself; builder displays its square root. A zero yield
            ' strength gives Infinity.
            epsilonSquared = referenceStrength / yieldStrength
            builder.Add_TwoParameterFractionExtendedWithRoot(GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 60559), "", "", TextDecoder.Decode("", 62578), TextDecoder.Decode("", 58108), "", CStr(Math.Round(Math.Sqrt(epsilonSquared), BinaryResources.GetInt(2))), TextDecoder.Decode("", 58046), Math.Round(referenceStrength, BinaryResources.GetInt(2)), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(yieldStrength, BinaryResources.GetInt(2)), BinaryResources.GetInt(0))
            ' The limits are linear in epsilonSquared, not in its root. Doubling yieldStrength
            ' therefore halves every limit.
            limitPlastic = BinaryResources.GetDouble(651) * epsilonSquared
            limitCompact = BinaryResources.GetDouble(1623) * epsilonSquared
            limitSemiCompact = BinaryResources.GetDouble(1624) * epsilonSquared
            builder.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 61242), TextDecoder.Decode("", 60998), TextDecoder.Decode("", 59606), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 63418), CStr(Math.Round(limitPlastic, BinaryResources.GetInt(2))), "")
            builder.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 58639), TextDecoder.Decode("", 63418), TextDecoder.Decode("", 60404), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 63418), CStr(Math.Round(limitCompact, BinaryResources.GetInt(2))), "")
            builder.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 63469), TextDecoder.Decode("", 59535), TextDecoder.Decode("", 60586), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 63418), CStr(Math.Round(limitSemiCompact, BinaryResources.GetInt(2))), "")
            ratio = section.D / section.tP
            builder.Add_TwoParameterFractionExtended(TextDecoder.Decode("", 62945), "", TextDecoder.Decode("", 60877), "", "", TextDecoder.Decode("", 59368), TextDecoder.Decode("", 58337), "", CStr(Math.Round(ratio, projectInfo.Alignment)), TextDecoder.Decode("", 58046), Math.Round(section.D, projectInfo.Alignment), BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Math.Round(section.tP, projectInfo.Alignment))
            ' Each band test pairs a lower bound with an If(...,1,0) flag compared against an
            ' integer resource. A ratio at or below limitPlastic falls to the Else and keeps the
            ' class preset at declaration.
            If ratio > limitPlastic And If(Not ratio <= limitCompact, 1, 0) = BinaryResources.GetInt(1) Then
                sectionClass = BinaryResources.GetInt(3)
                builder.Add_SimpleText(TextDecoder.Decode("", 58730))
            ElseIf ratio > limitCompact And If(Not ratio <= limitSemiCompact, 1, 0) = BinaryResources.GetInt(1) Then
                sectionClass = BinaryResources.GetInt(2)
                builder.Add_SimpleText(TextDecoder.Decode("", 61003))
            ElseIf ratio > limitSemiCompact Then
                sectionClass = BinaryResources.GetInt(15)
                builder.Add_SimpleText(TextDecoder.Decode("", 58890))
            Else
                builder.Add_SimpleText(TextDecoder.Decode("", 59109))
            End If
            ' Positive axial force reclassifies using a fourth limit. It overwrites whatever class
            ' the bending bands chose, including a more favourable one.
            If axialForce > BinaryResources.GetDouble(8) Then
                limitSemiCompact = BinaryResources.GetDouble(1625) * epsilonSquared
                builder.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 63469), TextDecoder.Decode("", 59535), TextDecoder.Decode("", 62170), "", GeometryHelpers.ConfigTextTwelve, "", TextDecoder.Decode("", 63418), CStr(Math.Round(limitSemiCompact, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59859))
                sectionClass = BinaryResources.GetInt(2)
                If ratio <= limitSemiCompact Then
                    builder.Add_SimpleText(TextDecoder.Decode("", 63536))
                Else
                    sectionClass = BinaryResources.GetInt(15)
                    builder.Add_SimpleText(TextDecoder.Decode("", 60125))
                End If
            End If
            Return sectionClass
        End Function

        ''' <summary>
        ''' Computes flexural buckling resistance about both axes through a chain of steps. These
        ''' are: buckling curve, then imperfection factor, then Euler loads for display, then
        ''' lambda1, then non-dimensional slenderness, then phi, then a capped chi, then resistance.
        ''' Per-axis results go out through the ByRef arguments, and the smaller resistance is
        ''' returned.
        ''' </summary>
        Private Function IS800_Design_CompressionBuckling_NbRd(ByRef section As SteelBeamXml.SteelBeamSection, ByRef checkData As SteelBeamXml.BeamCheckData, ByRef axialForce As Double, ByRef yieldStrength As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef gammaM0 As Double, ByRef nbRdX As Double, ByRef nbRdY As Double, ByRef lambdaX As Double, ByRef lambdaY As Double, ByRef chiX As Double, ByRef chiY As Double, ByRef builder As FormulaFormatting.FractionBuilder) As Double
            Dim alphaX, alphaY, lambdaDashX, lambdaDashY As Double
            ' CBool is True for any non-zero integer, so the two resource values pick the axis
            ' passed to the curve lookup.
            Dim curveX As Integer = EC7_ReturnBucklingCurve(section, yieldStrength, CBool(BinaryResources.GetInt(1)), projectInfo, builder)
            Dim curveY As Integer = EC7_ReturnBucklingCurve(section, yieldStrength, CBool(BinaryResources.GetInt(0)), projectInfo, builder)
            alphaX = EC7_ReturnImperfectionFactor_Alpha(curveX)
            Dim phiX, phiY, effLengthX, effLengthY, lambda1 As Double
            builder.Add_SimpleEqual(TextDecoder.Decode("", 62760) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 58964), CStr(Math.Round(alphaX, BinaryResources.GetInt(2))), "")
            alphaY = EC7_ReturnImperfectionFactor_Alpha(curveY)
            builder.Add_SimpleEqual(TextDecoder.Decode("", 59232) & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 57441), CStr(Math.Round(alphaY, BinaryResources.GetInt(2))), "")
            ' Effective lengths use Lx and Ly times their K factors. The report and the
            ' slenderness values both depend on them.
            effLengthX = checkData.Lx * checkData.Kx
            effLengthY = checkData.Ly * checkData.Ky
            ' Any value Euler_Buckling_Load returns is not stored; these calls only add lines to
            ' builder.
            Euler_Buckling_Load(section.E, section.Ixx, effLengthX, projectInfo, builder, TextDecoder.Decode("", 59241), TextDecoder.Decode("", 57829), TextDecoder.Decode("", 57980), TextDecoder.Decode("", 60960))
            Euler_Buckling_Load(section.E, section.Iyy, effLengthY, projectInfo, builder, TextDecoder.Decode("", 60021), TextDecoder.Decode("", 57441), TextDecoder.Decode("", 58548), TextDecoder.Decode("", 60960))
            lambda1 = EC7_Compression_FlexuralBuckling_Lamda1(section.E, yieldStrength, projectInfo, builder)
            lambdaDashX = EC7_Compression_Bucling_LamdaDash(section.A, effLengthX, section.rX, lambda1, projectInfo, builder, TextDecoder.Decode("", 63627))
            lambdaDashY = EC7_Compression_Bucling_LamdaDash(section.A, effLengthY, section.rY, lambda1, projectInfo, builder, TextDecoder.Decode("", 63444))
            ' The non-dimensional slenderness values are copied to the output parameters before
            ' phi is derived from them.
            lambdaX = lambdaDashX
            lambdaY = lambdaDashY
            phiX = EC7_Compression_Buckling_PHIfactor(alphaX, lambdaDashX, builder, TextDecoder.Decode("", 63627))
            phiY = EC7_Compression_Buckling_PHIfactor(alphaY, lambdaDashY, builder, TextDecoder.Decode("", 63444))
            chiX = EC7_Compression_Bucling_Xfactor(phiX, lambdaDashX, builder, TextDecoder.Decode("", 60055))
            ' Chi is capped at the GetDouble(9) value, so numerical overshoot cannot raise
            ' resistance beyond the cross-section value.
            chiX = Math.Min(chiX, BinaryResources.GetDouble(9))
            chiY = EC7_Compression_Bucling_Xfactor(phiY, lambdaDashY, builder, TextDecoder.Decode("", 61662))
            chiY = Math.Min(chiY, BinaryResources.GetDouble(9))
            ' Resistance is chi times A times fy times projectInfo.Ratio, divided by gammaM0. A
            ' zero gammaM0 gives Infinity.
            nbRdX = chiX * section.A * yieldStrength * projectInfo.Ratio / gammaM0
            nbRdY = chiY * section.A * yieldStrength * projectInfo.Ratio / gammaM0
            builder.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 60960), TextDecoder.Decode("", 59637), TextDecoder.Decode("", 59127), TextDecoder.Decode("", 60055), "", TextDecoder.Decode("", 58020), TextDecoder.Decode("", 58964), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 62623), "", CStr(Math.Round(nbRdX, projectInfo.Style)), projectInfo.Material, Math.Round(chiX * section.A, projectInfo.Precision), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(yieldStrength, projectInfo.Style), BinaryResources.GetDouble(9), Math.Round(gammaM0, BinaryResources.GetInt(2)))
            builder.Add_FractionTwoByOneExtended(TextDecoder.Decode("", 60960), TextDecoder.Decode("", 61390), TextDecoder.Decode("", 59127), TextDecoder.Decode("", 61662), "", TextDecoder.Decode("", 58020), TextDecoder.Decode("", 58964), "", GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 62623), "", CStr(Math.Round(nbRdY, projectInfo.Style)), projectInfo.Material, Math.Round(chiY * section.A, projectInfo.Precision), BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), Math.Round(yieldStrength, projectInfo.Style), BinaryResources.GetDouble(9), Math.Round(gammaM0, BinaryResources.GetInt(2)))
            ' The weaker axis governs, so the smaller of the two resistances is returned.
            Return Math.Min(nbRdX, nbRdY)
        End Function

    End Class
End Module
