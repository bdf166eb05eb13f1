' Loads a Soil's properties from a flat list of XML elements, one element per property, by
' matching each element's LocalName to a field and assigning its InnerText. An element that is
' missing leaves its field as it was before the call, and an element name with no matching Case is
' skipped without error. After the loop, two fields that are still zero get fallback values and
' SetNextDBIDNegative is called, so both steps see the fully loaded state.
Partial Module MODsoils
    Partial Public Class Soil

        ''' <summary>
        ''' Fills the current instance in place from the nodes in wn, and nothing is cleared first.
        ''' Reading into a Soil that already holds data therefore gives a mix of its old values and
        ''' the values present in the file. Each node counts as one property: its children are not
        ''' walked separately, and InnerText takes all of their text at once.
        ''' </summary>
        Public Sub ReadFromXML(ByRef wn As XmlNodeList)
            ' Nodes are handled in document order, so when an element name appears twice the later
            ' value overwrites the earlier one.
            For Each SoilNode As XmlNode In wn
                ' LocalName drops any namespace prefix, so prefixed and unprefixed elements with
                ' the same local name load into the same field. The Case strings are the element
                ' names stored in files. Renaming a field leaves them unchanged, but if a string
                ' is changed, files that use the old name will have that element skipped.
                Select Case SoilNode.LocalName
                    ' InnerText is assigned straight to the field. Where the field is not a
                    ' String, Visual Basic converts the text implicitly, and text that cannot be
                    ' converted raises an exception that leaves the remaining elements unread.
                    Case "Name" : Name = SoilNode.InnerText
                    Case "Description" : Description = SoilNode.InnerText
                    Case "DatabaseID" : DatabaseID = SoilNode.InnerText
                    Case "ProjectID" : ProjectID = SoilNode.InnerText
                    Case "SoilType" : SoilType = SoilNode.InnerText
                    Case "FR" : FR = SoilNode.InnerText
                    Case "FRu" : FRu = SoilNode.InnerText
                    Case "yAngle" : yAngle = SoilNode.InnerText
                    Case "c" : c = SoilNode.InnerText
                    Case "Su" : Su = SoilNode.InnerText
                    Case "gt" : gt = SoilNode.InnerText
                    Case "gd" : gd = SoilNode.InnerText
                    Case "UseInVariation" : UseInVariation = SoilNode.InnerText
                    ' The colour is stored as one integer. The text is converted to Integer first,
                    ' and Color.FromArgb(Int32) then unpacks that value into alpha, red, green and
                    ' blue bytes. A negative number in the file is normal for an opaque colour,
                    ' because an alpha byte of 255 sets the sign bit.
                    Case "Color" : Dim i As Integer = SoilNode.InnerText : Color = System.Drawing.Color.FromArgb(i)
                    Case "Kx" : Kx = SoilNode.InnerText
                    Case "Kz" : Kz = SoilNode.InnerText
                    Case "Model" : Model = SoilNode.InnerText
                    Case "userDefinedFEMmodel" : userDefinedFEMmodel = SoilNode.InnerText
                    Case "FEMmodel" : FEMmodel = SoilNode.InnerText
                    Case "IsDrained" : IsDrained = SoilNode.InnerText
                    Case "IsUndrained" : IsUndrained = SoilNode.InnerText
                    Case "UndrainedType" : UnDrainedType = SoilNode.InnerText
                    Case "E" : E = SoilNode.InnerText
                    Case "Eu" : Eu = SoilNode.InnerText
                    Case "m" : m = SoilNode.InnerText
                    Case "v" : v = SoilNode.InnerText
                    Case "vur" : vur = SoilNode.InnerText
                    Case "Pref" : Pref = SoilNode.InnerText
                    Case "Eoed" : Eoed = SoilNode.InnerText
                    Case "Cv" : Cv = SoilNode.InnerText
                    Case "Ch" : Ch = SoilNode.InnerText
                    Case "Cc" : Cc = SoilNode.InnerText
                    Case "Cr" : Cr = SoilNode.InnerText
                    Case "e0" : e0 = SoilNode.InnerText
                    Case "kReese" : kReese = SoilNode.InnerText
                    Case "e50" : e50 = SoilNode.InnerText
                    Case "f" : f = SoilNode.InnerText
                    Case "SpringType" : SpringType = SoilNode.InnerText
                    Case "nOCR" : nOCR = SoilNode.InnerText
                    Case "KoNC" : KoNC = SoilNode.InnerText
                    Case "KaCV" : KaCV = SoilNode.InnerText
                    Case "KpCV" : KpCV = SoilNode.InnerText
                    Case "KaP" : KaP = SoilNode.InnerText
                    Case "KpP" : KpP = SoilNode.InnerText
                    Case "Kwu" : Kwu = SoilNode.InnerText
                    Case "rEur" : rEur = SoilNode.InnerText
                    Case "SimpleClayType" : SimpleClayType = SoilNode.InnerText
                    Case "Coefv" : Coefv = SoilNode.InnerText
                    Case "Coefh" : Coefh = SoilNode.InnerText
                    Case "Pa" : Pa = SoilNode.InnerText
                    ' The element name rKur and the field rkur differ only in case. Visual Basic
                    ' identifiers ignore case, so the value lands in the same member either
                    ' spelling refers to.
                    Case "rKur" : rkur = SoilNode.InnerText
                    Case "nSPT" : nSPT = SoilNode.InnerText
                    Case "qC" : qC = SoilNode.InnerText
                    Case "qS" : qS = SoilNode.InnerText
                    Case "qNK" : qNK = SoilNode.InnerText
                    Case "MinSh" : MinSh = SoilNode.InnerText
                    Case "MinK" : MinK = SoilNode.InnerText
                    ' The STD_, LIMm and VAR_ groups that follow are read one element at a time
                    ' like the rest. Nothing here checks them against each other or against the
                    ' base values above.
                    Case "STD_Fr" : STD_Fr = SoilNode.InnerText
                    Case "STD_c" : STD_c = SoilNode.InnerText
                    Case "STD_Su" : STD_Su = SoilNode.InnerText
                    Case "STD_E" : STD_E = SoilNode.InnerText
                    Case "STD_mE" : STD_mE = SoilNode.InnerText
                    Case "STD_K" : STD_K = SoilNode.InnerText
                    Case "STD_Rur" : STD_Rur = SoilNode.InnerText
                    Case "LIMmD_Fr" : LIMmD_Fr = SoilNode.InnerText
                    Case "LIMmU_Fr" : LIMmU_Fr = SoilNode.InnerText
                    Case "LIMmD_c" : LIMmD_c = SoilNode.InnerText
                    Case "LIMmU_c" : LIMmU_c = SoilNode.InnerText
                    Case "LIMmD_Su" : LIMmD_Su = SoilNode.InnerText
                    Case "LIMmU_Su" : LIMmU_Su = SoilNode.InnerText
                    Case "LIMmD_E" : LIMmD_E = SoilNode.InnerText
                    Case "LIMmU_E" : LIMmU_E = SoilNode.InnerText
                    Case "LIMmD_K" : LIMmD_K = SoilNode.InnerText
                    Case "LIMmU_K" : LIMmU_K = SoilNode.InnerText
                    Case "LIMmD_mE" : LIMmD_mE = SoilNode.InnerText
                    Case "LIMmU_mE" : LIMmU_mE = SoilNode.InnerText
                    Case "LIMmL_Rur" : LIMmL_Rur = SoilNode.InnerText
                    Case "LIMmD_Rur" : LIMmD_Rur = SoilNode.InnerText
                    Case "LIMmU_Rur" : LIMmU_Rur = SoilNode.InnerText
                    Case "VAR_FR" : VAR_FR = SoilNode.InnerText
                    Case "VAR_C" : VAR_C = SoilNode.InnerText
                    Case "VAR_Su" : VAR_Su = SoilNode.InnerText
                    Case "VAR_E" : VAR_E = SoilNode.InnerText
                    Case "VAR_K" : VAR_K = SoilNode.InnerText
                    Case "VAR_mE" : VAR_mE = SoilNode.InnerText
                    Case "VAR_Rur" : VAR_Rur = SoilNode.InnerText
                    Case "Use_Percentages" : Use_Percentages = SoilNode.InnerText
                    Case "Bond" : Bond = SoilNode.InnerText
                    Case "UseParatieResistance" : UseParatieResistance = SoilNode.InnerText
                    Case "N60" : N60 = SoilNode.InnerText
                    Case "D50" : D50 = SoilNode.InnerText
                    Case "DR" : DR = SoilNode.InnerText
                    Case "SVeff" : SVeff = SoilNode.InnerText
                    Case "SVtot" : SVtot = SoilNode.InnerText
                    Case "PIindex" : PIindex = SoilNode.InnerText
                    Case "FRcv" : FRcv = SoilNode.InnerText
                    Case "FRpeak" : FRpeak = SoilNode.InnerText
                    Case "OCR" : OCR = SoilNode.InnerText
                    Case "nHammer" : nHammer = SoilNode.InnerText
                    Case "PL" : PL = SoilNode.InnerText
                    Case "Ks_Nails" : Ks_Nails = SoilNode.InnerText
                    Case "BondNails" : BondNails = SoilNode.InnerText
                    Case "D10" : D10 = SoilNode.InnerText
                    Case "D30" : D30 = SoilNode.InnerText
                    Case "D60" : D60 = SoilNode.InnerText
                    Case "Cu" : Cu = SoilNode.InnerText
                    Case "Ccc" : Ccc = SoilNode.InnerText
                    Case "eVoid" : eVoid = SoilNode.InnerText
                    Case "gSolids" : gSolids = SoilNode.InnerText
                    Case "LLlimit" : LLlimit = SoilNode.InnerText
                    Case "PLlimit" : PLlimit = SoilNode.InnerText
                    Case "BondConcreteWalls" : BondConcreteWalls = SoilNode.InnerText
                    Case "pPRES_DRY" : pPRES_DRY = SoilNode.InnerText
                    Case "pPRES_WET" : pPRES_WET = SoilNode.InnerText
                    Case "UseClaySVEslope" : UseClaySVEslope = SoilNode.InnerText
                    Case "SuStart" : SuStart = SoilNode.InnerText
                    Case "fClaySVEslope" : fClaySVEslope = SoilNode.InnerText
                    Case "RFhs" : RFhs = SoilNode.InnerText
                    Case "Go" : Go = SoilNode.InnerText
                    Case "g70" : g70 = SoilNode.InnerText
                    Case "PYmodel" : PYmodel = SoilNode.InnerText
                    Case "PercentFines" : PercentFines = SoilNode.InnerText
                    Case "WellGradedPercent" : WellGradedPercent = SoilNode.InnerText
                    Case "RatioErock_Side" : RatioErock_Side = SoilNode.InnerText
                    Case "RockQu" : RockQu = SoilNode.InnerText
                    Case "RQD" : RQD = SoilNode.InnerText
                    Case "Rock_JointsOpen" : Rock_JointsOpen = SoilNode.InnerText
                    Case "UseStrainSoftening" : UseStrainSoftening = SoilNode.InnerText
                    Case "RatioResidualReduce" : RatioResidualReduce = SoilNode.InnerText
                    Case "ePeak" : ePeak = SoilNode.InnerText
                    Case "eResidual" : eResidual = SoilNode.InnerText
                    Case "qBearingULT" : qBearingULT = SoilNode.InnerText
                    Case "eRF" : eRF = SoilNode.InnerText
                    Case "rF" : rF = SoilNode.InnerText
                    Case "Krm" : Krm = SoilNode.InnerText
                    Case "SandCharacter" : SandCharacter = SoilNode.InnerText
                    Case "KnownSoilType" : KnownSoilType = SoilNode.InnerText
                    Case "RockStrengthModel" : RockStrengthModel = SoilNode.InnerText
                    Case "GSI" : GSI = SoilNode.InnerText
                    Case "mi" : mi = SoilNode.InnerText
                    Case "Dhb" : Dhb = SoilNode.InnerText
                    Case "sci" : sci = SoilNode.InnerText
                    ' The element names m_hb and s_hb are lower case while the fields are written
                    ' m_HB and s_HB. The Case string, not the field spelling, is what must match
                    ' the file.
                    Case "m_hb" : m_HB = SoilNode.InnerText
                    Case "s_hb" : s_HB = SoilNode.InnerText
                    Case "SoilDescriptionFHWADFLT2" : SoilDescriptionFHWADFLT2 = SoilNode.InnerText
                    Case "SoilPlasticityDescribe" : SoilPlasticityDescribe = SoilNode.InnerText
                    Case "SoilDescriptionFHWADFLT2_FULL" : SoilDescriptionFHWADFLT2_FULL = SoilNode.InnerText
                    Case "SoilDescriptionFHWADFLT2_Secondary" : SoilDescriptionFHWADFLT2_Secondary = SoilNode.InnerText
                    Case "USCS_Code" : USCS_Code = SoilNode.InnerText
                End Select
            Next
            ' Defaults are applied after the loop, so they also replace an explicit 0 written in
            ' the file. For example, a vur that is still 0 after loading, whether written as 0 or
            ' absent on a fresh instance, ends up as 0.2.
            If vur = 0 Then vur = 0.2
            ' e50 gets its fallback only when SoilType is 1, and for other types a 0 is kept. Both
            ' fields are read after every element is in, so the order of elements in the file does
            ' not change the outcome.
            If SoilType = 1 AndAlso e50 = 0 Then e50 = 0.03
            ' Called once, after every field is loaded and the defaults above are set.
            SetNextDBIDNegative()
        End Sub

    End Class
End Module
