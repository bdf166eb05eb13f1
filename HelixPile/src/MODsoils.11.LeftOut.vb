' Serializes a Soil's properties to XML and rebuilds lists of Soil objects from XML node lists.
' WriteToXML writes one Soil element that holds an ID attribute and a flat run of named child
' elements, one per property. The two shared readers walk a node list. They store the count from
' an nSoils node in the shared MODsoils.Nsoils, and hand each Soil node's children to ReadFromXML
' on a new Soil. ReadXMLarray fills list slots by index, so its nSoils node must come before the
' Soil nodes, and it ends with ResetKoForClaysIfZero. ReadXMLarrayFromGeo appends entries instead
' and skips that final pass.
Partial Module MODsoils
    Partial Public Class Soil


        ' --------------------------------------------- GENERAL SOIL VARIABLES --------------------------------------- 


        ' --------------------------------------- VARIABLES ONLY PERTAINING TO ROCKS -------------------- 

        ' --------------------------------------- DRAINED VARIABLES ONLY / MC - LE - SC ------------------ 

        ' --------------------------------------- DRAINED SPRING VARIABLES ------------------  

        ' ------------------------------------------- ELASTIC CLAY ------------------ 
        '---------------------------------------------- EARTH PRESSURE COEFFICIENTS -------------------
        ' ---------------------------------------------- SIMPLIFIED SOILS -------------------
        ' ---------------------------------------------- CPT PENETROMETER -------------------
        '------------------------------------------------------OBSOLETE-----
        '------------------------------------------------------OBSOLETE-----
        ' DESIGN STATISTIC CHARACTERISTIC VALUES AND LIMITS
        '------------------------------------------------------OBSOLETE-----
        ' MOHR-COULOMB PARAMETERS
        ' DRAINED
        ' DRAINED
        '------------------------------------------------------OBSOLETE-----
        ' VARIABLES TO TAKE INFO FROM EXCEL OR FILE
        '------------------------------------------------------OBSOLETE-----
        '------------------------------------------------------OBSOLETE-----END 


        ' --------------------------------------- SAND VARIABLES ------------------


        '------------------------------------------------------OBSOLETE-----
        '------------------------------------------------------OBSOLETE-----END 
        ' SANDS
        '------------------------------------------------------OBSOLETE-----

        '------------------------------------------------------OBSOLETE-----
        ' CLAYS
        '------------------------------------------------------OBSOLETE-----

        ' THIS IS A ROCK VARIABLE
        ' Hoek brown model



        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByVal id As String)

            ' Opens a Soil element with the caller's id as its ID attribute. Every child element
            ' below is written inside it until the WriteEndElement call at the end, so the writer
            ' must be at a point where an element is allowed.
            w.WriteStartElement("Soil")
            w.WriteAttributeString("ID", id)
            w.WriteElementString("Name", Name)
            w.WriteElementString("Description", Description)
            w.WriteElementString("DatabaseID", DatabaseID)
            w.WriteElementString("ProjectID", ProjectID)
            w.WriteElementString("SoilType", SoilType)
            ' Any value that is not a String is converted by VB's implicit string conversion,
            ' which formats numbers with the current culture, so a reader has to parse them under
            ' the same culture.
            w.WriteElementString("FR", FR)
            w.WriteElementString("FRu", FRu)
            w.WriteElementString("yAngle", yAngle)
            w.WriteElementString("c", c)
            w.WriteElementString("Su", Su)
            w.WriteElementString("gt", gt)
            w.WriteElementString("gd", gd)
            w.WriteElementString("UseInVariation", UseInVariation)
            ' The colour is stored as its packed 32-bit ARGB integer rather than a name, so
            ' rebuilding it needs Color.FromArgb or an equivalent.
            w.WriteElementString("Color", Color.ToArgb)

            'rock variables
            w.WriteElementString("Kx", Kx)
            w.WriteElementString("Kz", Kz)
            w.WriteElementString("Model", Model)
            w.WriteElementString("userDefinedFEMmodel", userDefinedFEMmodel)
            w.WriteElementString("FEMmodel", FEMmodel)
            w.WriteElementString("IsDrained", IsDrained)
            w.WriteElementString("IsUndrained", IsUndrained)
            w.WriteElementString("UndrainedType", UnDrainedType)
            ' Below this line added and/or modified as of 18Nov2022.
            w.WriteElementString("E", E)
            w.WriteElementString("Eu", Eu)
            w.WriteElementString("m", m)
            w.WriteElementString("v", v)
            w.WriteElementString("vur", vur)
            w.WriteElementString("Pref", Pref)
            w.WriteElementString("Eoed", Eoed)
            w.WriteElementString("Cv", Cv)
            w.WriteElementString("Ch", Ch)
            w.WriteElementString("Cc", Cc)
            w.WriteElementString("Cr", Cr)
            w.WriteElementString("e0", e0)
            w.WriteElementString("kReese", kReese)
            w.WriteElementString("e50", e50)
            w.WriteElementString("f", f)
            w.WriteElementString("SpringType", SpringType)
            w.WriteElementString("nOCR", nOCR)
            w.WriteElementString("KoNC", KoNC)
            w.WriteElementString("KaCV", KaCV)
            w.WriteElementString("KpCV", KpCV)
            w.WriteElementString("KaP", KaP)
            w.WriteElementString("KpP", KpP)
            w.WriteElementString("Kwu", Kwu)
            w.WriteElementString("rEur", rEur)
            w.WriteElementString("SimpleClayType", SimpleClayType)
            w.WriteElementString("Coefv", Coefv)
            w.WriteElementString("Coefh", Coefh)
            w.WriteElementString("Pa", Pa)
            ' A reader matches on these element names, and XML names are case-sensitive. So rKur
            ' and m_hb must be read under these spellings, even though the VB fields rkur and m_HB
            ' differ in case.
            w.WriteElementString("rKur", rkur)
            w.WriteElementString("nSPT", nSPT)
            w.WriteElementString("qC", qC)
            w.WriteElementString("qS", qS)
            w.WriteElementString("qNK", qNK)
            w.WriteElementString("MinSh", MinSh)
            w.WriteElementString("MinK", MinK)
            ' The STD_, LIMm and VAR_ groups are written as flat siblings directly under Soil with
            ' no nesting, so their grouping exists only in the name prefixes.
            w.WriteElementString("STD_Fr", STD_Fr)
            w.WriteElementString("STD_c", STD_c)
            w.WriteElementString("STD_Su", STD_Su)
            w.WriteElementString("STD_E", STD_E)
            w.WriteElementString("STD_mE", STD_mE)
            w.WriteElementString("STD_K", STD_K)
            w.WriteElementString("STD_Rur", STD_Rur)
            w.WriteElementString("LIMmD_Fr", LIMmD_Fr)
            w.WriteElementString("LIMmU_Fr", LIMmU_Fr)
            w.WriteElementString("LIMmD_c", LIMmD_c)
            w.WriteElementString("LIMmU_c", LIMmU_c)
            w.WriteElementString("LIMmD_Su", LIMmD_Su)
            w.WriteElementString("LIMmU_Su", LIMmU_Su)
            w.WriteElementString("LIMmD_E", LIMmD_E)
            w.WriteElementString("LIMmU_E", LIMmU_E)
            w.WriteElementString("LIMmD_K", LIMmD_K)
            w.WriteElementString("LIMmU_K", LIMmU_K)
            w.WriteElementString("LIMmD_mE", LIMmD_mE)
            w.WriteElementString("LIMmU_mE", LIMmU_mE)
            w.WriteElementString("LIMmL_Rur", LIMmL_Rur)
            w.WriteElementString("LIMmD_Rur", LIMmD_Rur)
            w.WriteElementString("LIMmU_Rur", LIMmU_Rur)
            w.WriteElementString("VAR_FR", VAR_FR)
            w.WriteElementString("VAR_C", VAR_C)
            w.WriteElementString("VAR_Su", VAR_Su)
            w.WriteElementString("VAR_E", VAR_E)
            w.WriteElementString("VAR_K", VAR_K)
            w.WriteElementString("VAR_mE", VAR_mE)
            w.WriteElementString("VAR_Rur", VAR_Rur)
            w.WriteElementString("Use_Percentages", Use_Percentages)
            w.WriteElementString("Bond", Bond)
            w.WriteElementString("UseParatieResistance", UseParatieResistance)
            w.WriteElementString("N60", N60)
            w.WriteElementString("D50", D50)
            w.WriteElementString("DR", DR)
            w.WriteElementString("SVeff", SVeff)
            w.WriteElementString("SVtot", SVtot)
            w.WriteElementString("PIindex", PIindex)
            w.WriteElementString("FRcv", FRcv)
            w.WriteElementString("FRpeak", FRpeak)
            w.WriteElementString("OCR", OCR)
            w.WriteElementString("nHammer", nHammer)
            w.WriteElementString("PL", PL)
            w.WriteElementString("Ks_Nails", Ks_Nails)
            w.WriteElementString("BondNails", BondNails)
            w.WriteElementString("D10", D10)
            w.WriteElementString("D30", D30)
            w.WriteElementString("D60", D60)
            w.WriteElementString("Cu", Cu)
            w.WriteElementString("Ccc", Ccc)
            w.WriteElementString("eVoid", eVoid)
            w.WriteElementString("gSolids", gSolids)
            'soil variables
            w.WriteElementString("LLlimit", LLlimit)
            w.WriteElementString("PLlimit", PLlimit)
            w.WriteElementString("BondConcreteWalls", BondConcreteWalls)
            w.WriteElementString("pPRES_DRY", pPRES_DRY)
            w.WriteElementString("pPRES_WET", pPRES_WET)
            w.WriteElementString("UseClaySVEslope", UseClaySVEslope)
            w.WriteElementString("SuStart", SuStart)
            w.WriteElementString("fClaySVEslope", fClaySVEslope)
            w.WriteElementString("RFhs", RFhs)
            w.WriteElementString("Go", Go)
            w.WriteElementString("g70", g70)
            w.WriteElementString("PYmodel", PYmodel)
            w.WriteElementString("PercentFines", PercentFines)
            w.WriteElementString("WellGradedPercent", WellGradedPercent)
            w.WriteElementString("RatioErock_Side", RatioErock_Side)

            w.WriteElementString("RockQu", RockQu)
            w.WriteElementString("RQD", RQD)
            w.WriteElementString("Rock_JointsOpen", Rock_JointsOpen)
            w.WriteElementString("UseStrainSoftening", UseStrainSoftening)
            w.WriteElementString("RatioResidualReduce", RatioResidualReduce)
            w.WriteElementString("ePeak", ePeak)
            w.WriteElementString("eResidual", eResidual)
            w.WriteElementString("qBearingULT", qBearingULT)
            w.WriteElementString("eRF", eRF)
            w.WriteElementString("rF", rF)
            w.WriteElementString("Krm", Krm)
            w.WriteElementString("SandCharacter", SandCharacter)
            w.WriteElementString("KnownSoilType", KnownSoilType)
            w.WriteElementString("RockStrengthModel", RockStrengthModel)
            w.WriteElementString("GSI", GSI)
            w.WriteElementString("yAngle", yAngle)
            w.WriteElementString("mi", mi)
            w.WriteElementString("Dhb", Dhb)
            w.WriteElementString("sci", sci)
            w.WriteElementString("m_hb", m_HB)
            w.WriteElementString("s_hb", s_HB)
            w.WriteElementString("SoilDescriptionFHWADFLT2", SoilDescriptionFHWADFLT2)
            w.WriteElementString("SoilPlasticityDescribe", SoilPlasticityDescribe)
            w.WriteElementString("SoilDescriptionFHWADFLT2_FULL", SoilDescriptionFHWADFLT2_FULL)
            w.WriteElementString("SoilDescriptionFHWADFLT2_Secondary", SoilDescriptionFHWADFLT2_Secondary)
            w.WriteElementString("USCS_Code", USCS_Code)

            ' Closes the Soil element opened at the start. Any new property must be written before
            ' this call, or it lands outside the Soil element.
            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Rebuilds S from sibling nodes by switching on each node's LocalName. Node names other
        ''' than nSoils and Soil fall through the Select Case and are ignored.
        ''' </summary>
        Public Shared Sub ReadXMLarray(ByRef wn As Xml.XmlNodeList, ByRef S As List(Of Soil))

            ' S is emptied first, so whatever the caller held in it is lost even if the node list
            ' has no soil entries.
            S.Clear()
            ' i starts at -1 so that the first Soil node's increment lands on index 0. For
            ' example, three Soil nodes fill indices 0, 1 and 2.
            Dim i As Integer = -1
            For Each xn As Xml.XmlNode In wn

                Select Case xn.LocalName

                    Case "nSoils"
                        ' CInt throws if the text is not numeric. The count also goes into the
                        ' shared MODsoils.Nsoils, so other code reading it sees the count from the
                        ' most recent load.
                        MODsoils.Nsoils = CInt(xn.InnerText)
                        RedimPreserve(S, MODsoils.Nsoils)


                    Case "Soil"
                        i += 1

                        ' Assigning through the List indexer needs S to already have index i, and
                        ' after Clear the list is empty. So this only works when nSoils came first
                        ' and the RedimPreserve call left S with at least i+1 entries. For
                        ' example, nSoils of 2 followed by three Soil nodes throws
                        ' ArgumentOutOfRangeException at i = 2.
                        S(i) = New MODsoils.Soil
                        S(i).ReadFromXML(xn.ChildNodes)

                End Select

            Next


            ' Runs once over the whole list, after the loop, so it sees every entry that
            ' ReadFromXML filled.
            ResetKoForClaysIfZero(S)

        End Sub

        ''' <summary>
        ''' Walks the nodes the same way as ReadXMLarray, but each Soil node is appended with Add,
        ''' so the list grows even with no nSoils node. No ResetKoForClaysIfZero pass follows the
        ''' loop.
        ''' </summary>
        Public Shared Sub ReadXMLarrayFromGeo(ByRef wn As Xml.XmlNodeList, ByRef S As List(Of Soil))

            S.Clear()
            Dim i As Integer = -1
            For Each xn As Xml.XmlNode In wn

                Select Case xn.LocalName

                    Case "nSoils"
                        ' Updates the shared module count just as ReadXMLarray does, including
                        ' throwing on non-numeric text.
                        MODsoils.Nsoils = CInt(xn.InnerText)
                        RedimPreserve(S, MODsoils.Nsoils)


                    Case "Soil"
                        i += 1

                        S.Add(New MODsoils.Soil)
                        ' i counts Soil nodes from 0, and ReadFromXML fills the entry at that
                        ' index. That entry is the one just added only when S held exactly i
                        ' entries before the Add.
                        S(i).ReadFromXML(xn.ChildNodes)

                End Select

            Next

        End Sub

    End Class
End Module
