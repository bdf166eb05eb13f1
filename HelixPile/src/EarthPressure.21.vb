Imports GMap.NET.WindowsForms.Markers
Imports Elegant.Ui
Imports System.Drawing.Drawing2D
Imports System.Xml.Serialization
Imports ZedGraph
Imports DeepEx
Imports System.Math
Imports GeometryLib.Basic
Imports MathNet.Numerics
Imports System.Runtime

Partial Module EarthPressure


    Partial Public Class SoilLayer2

        ''' <summary>
        ''' Loads this layer from a list of XML elements matched by LocalName. Unknown names fall
        ''' through, and absent elements leave their property unchanged. The one exception is
        ''' RockQt, which is reset beforehand so an older layer value does not survive a file that
        ''' omits it. After the loop, sentinel values are replaced and SetNextDBIDNegative runs. Tag
        ''' names often differ from property names (for example "k" maps to FemModelIndex), so the
        ''' writer must use the same short tags.
        ''' </summary>
        Public Sub ReadFromXML(ByRef wn As Xml.XmlNodeList)

            ' 3# is a Double literal. This default applies only when the node list contains no
            ' RockQt element.
            RockQt = 3#
            ' Only the nodes in wn are visited. Text or comment nodes report LocalNames that match
            ' no Case and are skipped.
            For Each nd As Xml.XmlNode In wn
                ' String Select Case compares exactly under the default Option Compare Binary, so
                ' "c", "Cc" and "Ccc" are distinct tags, as are "Cu" and "Su".
                Select Case nd.LocalName

                    '0.DESCRIPTION 
                    Case "Name" : Name = nd.InnerText
                    Case "Description" : Description = nd.InnerText
                    ' CInt and CDbl parse using the current culture. Text that cannot be converted
                    ' throws InvalidCastException, leaving the layer partly filled with the fields
                    ' read so far.
                    Case "DatabaseID" : DatabaseID = CInt(nd.InnerText)
                    Case "ProjectID" : ProjectID = CInt(nd.InnerText)
                    Case "SoilType" : SoilType = CInt(nd.InnerText)

                    '1.STRENGTH
                    Case "FR" : FrictionAngle = CDbl(nd.InnerText)

                    'TX-UU
                    Case "FRu" : FRu = CDbl(nd.InnerText)

                    Case "yAngle" : yAngle = CDbl(nd.InnerText)

                    Case "c" : Cohesion = CDbl(nd.InnerText)

                    Case "Su" : UndrainedShearStrength = CDbl(nd.InnerText)

                    Case "gt" : UnitWeightTotal = CDbl(nd.InnerText)
                    Case "gd" : UnitWeightDry = CDbl(nd.InnerText)

                    ' CBool on a string accepts "True" or "False" in any case, or numeric text
                    ' where any nonzero value is True.
                    Case "UseInVariation" : UseInVariation = CBool(nd.InnerText)
                    Case "Color"
                        ' The colour is stored as one signed ARGB Integer, such as the value from
                        ' Color.ToArgb. FromArgb restores alpha along with the red, green and blue
                        ' channels.
                        Dim ARGB As Integer = CInt(nd.InnerText)
                        Color = Color.FromArgb(ARGB)

                    Case "Kx" : ShearStiffnessX = CDbl(nd.InnerText)
                    Case "Kz" : ShearStiffnessZ = CDbl(nd.InnerText)

                    ' Model holds the code that PrintSoils maps to a label for cases 0 to 3.
                    Case "Model" : Model = CInt(nd.InnerText)
                    Case "userDefinedFEMmodel" : userDefinedFEMmodel = CBool(nd.InnerText)
                    Case "FEMmodel" : FEMmodel = CInt(nd.InnerText)

                    Case "IsDrained" : IsDrained = CBool(nd.InnerText)
                    Case "IsUndrained" : IsUndrained = CBool(nd.InnerText)

                    Case "k" : FemModelIndex = CInt(nd.InnerText)

                    '2. DEFORMATION PARAMETERS

                    '2.a VERTICAL
                    Case "E" : ElasticModulus = CDbl(nd.InnerText)

                    Case "Eu" : Eu = CDbl(nd.InnerText) 'TX-UU

                    Case "m" : ModulusExponent = CDbl(nd.InnerText)

                    Case "v" : PoissonRatio = CDbl(nd.InnerText) 'Poisson

                    Case "vur" : PoissonRatioUnload = CDbl(nd.InnerText)

                    Case "Pref" : Pref = CDbl(nd.InnerText)

                    Case "Eoed" : Eoed = CDbl(nd.InnerText)

                    Case "Cv" : Cv = CDbl(nd.InnerText)

                    '2.b HORIZONTAL
                    Case "Ch" : Ch = CDbl(nd.InnerText)

                    Case "Cc" : Cc = CDbl(nd.InnerText)
                    Case "Cr" : Cr = CDbl(nd.InnerText)
                    Case "e0" : InitialVoidRatio = CDbl(nd.InnerText)


                    Case "kReese" : kReese = CDbl(nd.InnerText)
                    Case "e50" : e50 = CDbl(nd.InnerText)
                    Case "f" : InterfaceFriction = CDbl(nd.InnerText)


                    Case "SpringType" : SpringType = CInt(nd.InnerText)
                    Case "nOCR" : NormalisedOcr = CDbl(nd.InnerText)
                    Case "KoNC" : KoNormallyConsolidated = CDbl(nd.InnerText)

                    ' These four coefficients are the values PrintSoils prints in its
                    ' earth-pressure columns.
                    Case "KaCV" : ActiveCoefficientCv = CDbl(nd.InnerText)
                    Case "KpCV" : PassiveCoefficientCv = CDbl(nd.InnerText)
                    Case "KaP" : RankineActiveCoefficient = CDbl(nd.InnerText)
                    Case "KpP" : RankinePassiveCoefficient = CDbl(nd.InnerText)

                    Case "Kwu" : Kwu = CDbl(nd.InnerText)
                    Case "rEur" : EurRatio = CDbl(nd.InnerText)


                    Case "SimpleClayType" : SimpleClayType = CInt(nd.InnerText)
                    Case "Coefv" : Coefv = CDbl(nd.InnerText)
                    Case "Coefh" : Coefh = CDbl(nd.InnerText)

                    Case "Pa" : Pa = CDbl(nd.InnerText)

                    Case "rkur" : KurRatio = CDbl(nd.InnerText)

                    Case "nSPT" : nSPT = CDbl(nd.InnerText)
                    Case "qC" : qC = CDbl(nd.InnerText)
                    Case "qS" : qS = CDbl(nd.InnerText)
                    Case "qNK" : qNK = CDbl(nd.InnerText)

                    Case "nSPTmin" : nSPTmin = CDbl(nd.InnerText)
                    Case "nSPTmax" : nSPTmax = CDbl(nd.InnerText)

                    Case "MinSh" : MinSh = CDbl(nd.InnerText)
                    Case "MinK" : MinK = CDbl(nd.InnerText)

                    Case "STD_Fr" : STD_Fr = CDbl(nd.InnerText)
                    Case "STD_c" : STD_c = CDbl(nd.InnerText)
                    Case "STD_Su" : STD_Su = CDbl(nd.InnerText)
                    Case "STD_E" : STD_E = CDbl(nd.InnerText)
                    Case "STD_mE" : STD_mE = CDbl(nd.InnerText)
                    Case "STD_K" : STD_K = CDbl(nd.InnerText)
                    Case "STD_Rur" : STD_Rur = CDbl(nd.InnerText)

                    Case "LIMmD_Fr" : LIMmD_Fr = CDbl(nd.InnerText)
                    Case "LIMmU_Fr" : LIMmU_Fr = CDbl(nd.InnerText)

                    Case "LIMmD_c" : LIMmD_c = CDbl(nd.InnerText)
                    Case "LIMmU_Su" : LIMmU_Su = CDbl(nd.InnerText)
                    Case "LIMmD_Su" : LIMmD_Su = CDbl(nd.InnerText)
                    Case "LIMmU_Su" : LIMmU_Su = CDbl(nd.InnerText)

                    Case "LIMmD_E" : LIMmD_E = CDbl(nd.InnerText)
                    Case "LIMmU_E" : LIMmU_E = CDbl(nd.InnerText)

                    Case "LIMmD_K" : LIMmD_K = CDbl(nd.InnerText)
                    Case "LIMmU_K" : LIMmU_K = CDbl(nd.InnerText)

                    Case "LIMmD_mE" : LIMmD_mE = CDbl(nd.InnerText)
                    Case "LIMmU_mE" : LIMmU_mE = CDbl(nd.InnerText)

                    Case "LIMmL_Rur" : LIMmL_Rur = CDbl(nd.InnerText)
                    Case "LIMmD_Rur" : LIMmD_Rur = CDbl(nd.InnerText)
                    Case "LIMmU_Rur" : LIMmU_Rur = CDbl(nd.InnerText)

                    'Monte Carlo
                    Case "VAR_FR" : VAR_FR = CBool(nd.InnerText)
                    Case "VAR_C" : VAR_C = CBool(nd.InnerText)
                    Case "VAR_Su" : VAR_Su = CBool(nd.InnerText)
                    Case "VAR_E" : VAR_E = CBool(nd.InnerText)
                    Case "VAR_K" : VAR_K = CBool(nd.InnerText)
                    Case "VAR_mE" : VAR_mE = CBool(nd.InnerText)
                    Case "VAR_Rur" : VAR_Rur = CBool(nd.InnerText)

                    Case "Use_Percentages" : Use_Percentages = CBool(nd.InnerText)

                    Case "Bond" : Bond = CDbl(nd.InnerText)

                    Case "UseParatieResistance" : UseParatieResistance = CBool(nd.InnerText)

                    Case "N60" : N60 = CDbl(nd.InnerText)
                    Case "D50" : D50 = CDbl(nd.InnerText)
                    Case "DR" : DR = CDbl(nd.InnerText)

                    Case "SVeff" : SVeff = CDbl(nd.InnerText)
                    Case "SVtot" : SVtot = CDbl(nd.InnerText)


                    Case "PIindex" : PIindex = CDbl(nd.InnerText)

                    Case "FRcv" : ConstantVolumeFrictionAngle = CDbl(nd.InnerText)
                    Case "FRpeak" : FRpeak = CDbl(nd.InnerText)

                    Case "OCR" : OCR = CDbl(nd.InnerText)


                    Case "nHammer" : nHammer = CDbl(nd.InnerText)

                    Case "PL" : PL = CDbl(nd.InnerText)
                    Case "Ks_Nails" : Ks_Nails = CDbl(nd.InnerText)
                    Case "BondNails" : BondNails = CDbl(nd.InnerText)


                    Case "D10" : D10 = CDbl(nd.InnerText)
                    Case "D30" : D30 = CDbl(nd.InnerText)
                    Case "D60" : D60 = CDbl(nd.InnerText)

                    Case "Cu" : Cu = CDbl(nd.InnerText)

                    Case "Ccc" : Ccc = CDbl(nd.InnerText)
                    Case "eVoid" : eVoid = CDbl(nd.InnerText)
                    Case "gSolids" : gSolids = CDbl(nd.InnerText)

                    Case "LLlimit" : LLlimit = CDbl(nd.InnerText)
                    Case "PLlimit" : PLlimit = CDbl(nd.InnerText)

                    Case "BondConcreteWalls" : BondConcreteWalls = CDbl(nd.InnerText)


                    Case "pPRES_DRY" : pPRES_DRY = CDbl(nd.InnerText)
                    Case "pPRES_WET" : pPRES_WET = CDbl(nd.InnerText)

                        'CLAY SVE slope
                    Case "UseClaySVEslope" : UseClaySVEslope = CBool(nd.InnerText)
                    Case "SuStart" : SuStart = CDbl(nd.InnerText)
                    Case "fClaySVEslope" : fClaySVEslope = CDbl(nd.InnerText)

                    Case "RFhs" : RelativeFactorHS = CDbl(nd.InnerText)

                    Case "Go" : ShearModulusG0 = CDbl(nd.InnerText)
                    Case "g70" : Gamma70 = CDbl(nd.InnerText)

                    Case "PYmodel" : PYmodel = CInt(nd.InnerText)

                    Case "PercentFines" : PercentFines = CDbl(nd.InnerText)
                    Case "WellGradedPercent" : WellGradedPercent = CDbl(nd.InnerText)

                        'ROCK
                    Case "RatioErock_Side" : RatioErock_Side = CDbl(nd.InnerText)

                    Case "RockQu" : RockQu = CDbl(nd.InnerText)
                    Case "RockQt" : RockQt = CDbl(nd.InnerText)
                    Case "RQD" : RQD = CDbl(nd.InnerText)

                    Case "Rock_JointsOpen" : Rock_JointsOpen = CBool(nd.InnerText)
                    Case "UseStrainSoftening" : UseStrainSoftening = CBool(nd.InnerText)
                    Case "RatioResidualReduce" : RatioResidualReduce = CDbl(nd.InnerText)

                    Case "ePeak" : ePeak = CDbl(nd.InnerText)
                    Case "eResidual" : eResidual = CDbl(nd.InnerText)

                    Case "qBearingULT" : qBearingULT = CDbl(nd.InnerText)

                    Case "eRF" : eRF = CDbl(nd.InnerText)
                    Case "rF" : rF = CDbl(nd.InnerText)
                    Case "Krm" : Krm = CDbl(nd.InnerText)
                    Case "SandCharacter" : SandCharacter = CInt(nd.InnerText)
                    Case "KnownSoilType" : KnownSoilType = CInt(nd.InnerText)
                    Case "RockStrengthModel" : RockStrengthModel = CInt(nd.InnerText)

                    Case "GSI" : GeologicalStrengthIndex = CDbl(nd.InnerText)
                    Case "mi" : HoekBrownMi = CDbl(nd.InnerText)
                    Case "Dhb" : HoekBrownDisturbance = CDbl(nd.InnerText)
                    Case "sci" : IntactStrength = CDbl(nd.InnerText)
                    Case "i" : DilationAngle = CDbl(nd.InnerText)
                    Case "j" : FactorJ = CDbl(nd.InnerText)

                    Case "SoilDescriptionFHWADFLT2" : SoilDescriptionFHWADFLT2 = CInt(nd.InnerText)
                    Case "SoilPlasticityDescribe" : SoilPlasticityDescribe = CInt(nd.InnerText)
                    Case "SoilDescriptionFHWADFLT2_FULL" : SoilDescriptionFHWADFLT2_FULL = CInt(nd.InnerText)
                    Case "SoilDescriptionFHWADFLT2_Secondary" : SoilDescriptionFHWADFLT2_Secondary = CInt(nd.InnerText)


                        'USCS
                    Case "USCS_Code" : USCS_Code = CInt(nd.InnerText)

                End Select
            Next

            ' Runs after the loop, so the replacement also applies when the file lacks a "vur"
            ' element and the property already held 5.
            If PoissonRatioUnload = 5 Then PoissonRatioUnload = 82

            ''Check if Laterally Loaded Pile Py model OK, E50 is often demanded
            If SoilType = MODsoils.SoilType.SAND AndAlso e50 = 5 Then e50 = 134


            ' The single-line If with colon-separated statements makes all four assignments
            ' conditional on NaN. KoNormallyConsolidated is computed after FrictionAngle is set,
            ' so it uses 25 rather than NaN.
            If Double.IsNaN(FrictionAngle) Then FrictionAngle = 25 : ConstantVolumeFrictionAngle = 25 : FRpeak = 25 : KoNormallyConsolidated = 1 - Math.Sin(ToRadians(FrictionAngle))

            ' Called last, after DatabaseID and every other field have been read, so nothing it
            ' sets is overwritten by the loop.
            SetNextDBIDNegative()

        End Sub

    End Class

End Module
