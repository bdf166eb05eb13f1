Imports System.Xml

Partial Module SummaryTableBuilder

    ' The element names the SPT, CPT and DCP records are written under (DesignSection.WriteAll...recordsToXML),
    ' so that GetFromXML reads back the names written on save.
    Private ReadOnly SetTagSectionBoringProps As String = TextDecoder.Decode("", 61365)
    Private ReadOnly SetTagSectionBoringCPTProps As String = TextDecoder.Decode("", 57538)
    Private ReadOnly SetTagSectionBoringDCPTProps As String = TextDecoder.Decode("", 59597)

    ' The ultimate strain (eru) of a steel read without one, and the one it gets, as the twin
    ' GetFromXML (MOD_DesignSection.17) mends it (0 becomes 0.0675).
    Private NotInheritable Class MaterialUnitsSystem
        Public Const Imperial As Double = 0
        Public Const JuniorMetric As Double = 0.0675
    End Class

    ''' <summary>
    ''' Loads a whole project from aStr into the shared state in CountryLookup and CodeTables. Lists
    ''' that must not keep the previous project's data are cleared, and tables a file may omit are
    ''' reset to defaults. Then each child of every returned node is dispatched on its element name,
    ''' and unknown names are ignored. Afterwards, parts the file left empty get defaults and the
    ''' version-dependent check runs.
    ''' </summary>
    Public Sub GetFromXML(ByRef aStr As String)
        ' Clearing IsCalculated marks earlier results as stale, since the data they came from are
        ' being replaced.
        UnitConversions.IsCalculated = False
        'first read all ProjectRelated Data...


        Dim list As XmlNodeList
        Dim aNode As XmlNode
        Dim Oldversion As String = ""
        ' ReturnXmlNodeList also returns the file's version text through the ByRef Oldversion.
        ' When none is found, aOldversion stays 0.
        list = XmlStore.ReturnXmlNodeList(aStr, SS.GeneralInfo, SS.TagGeneralInfo,
                                Oldversion)
        Dim aOldversion As Double
        If Oldversion <> "" Then aOldversion = UnitConversions.GetApplicationVersionToDouble(Oldversion)

        ' SPT records, load-test records and GFRP materials are emptied first, so the file's data
        ' replace the current project's rather than adding to them.
        CountryLookup.Project3D.SptRecords.Clear()
        CountryLookup.Project3D.LoadTestRecords = Nothing
        CountryLookup.Project3D.GFRP_Materials.Clear()

        Dim DefaultTorqueFactors As CodeTables.TorqueFactorProfile
        ' The SPT analysis, pile factor table, settlement criteria and torque factors are reset
        ' before reading, so a file lacking their elements loads with defaults rather than the
        ' previous project's values.
        SptAnalysis.Analysis = New SptAnalysis.SPT_Bearing_Analysis(CountryLookup.GeneralInfo())
        CodeTables.PileHandler = New FactorTable
        Call New CriterionSettings().SetDefaultCriteria(PileSettlementCriteria, CountryLookup.Project3D.GeneralInfo.UnitSystem)
        DefaultTorqueFactors = New CodeTables.TorqueFactorProfile
        DefaultTorqueFactors.SetDefault(CodeTables.TorqueFactorProfiles, CountryLookup.Project3D.GeneralInfo)
        For Each aNode In list
            For k As Integer = 0 To aNode.ChildNodes.Count - 1
                ' Each case hands the matching child element to its reader, so the order of
                ' elements in the file does not matter.
                Select Case aNode.ChildNodes(k).LocalName
                    Case SS.GeneralInfo
                        ProjectInfoFromXML(aNode.ChildNodes(k).ChildNodes(0), CountryLookup.Project3D.GeneralInfo)
                    Case SS.SoilsAndBorings, SS.Borings
                        BoringHelpers.Boring.ReadBoringsFromXML(aNode.ChildNodes(k), CountryLookup.Project3D.Borings)
                    Case SS.Piles
                        Call ReadHelicalSectionsFromXML(aNode.ChildNodes(k), CountryLookup.Project3D.ExtraSettings)
                    Case SS.NonHelicalSections
                        Call ReadNonHelicalSectionsFromXML(aNode.ChildNodes(k), CountryLookup.Project3D.NonHelicalSections)
                    Case SS.Soils
                        Call EarthPressure.ReadSoilsFromXML(aNode.ChildNodes(k), CountryLookup.Project3D.Sleeves)
                    Case SS.TimeHist
                        Call EarthPressure.ReadTimeHistoriesFromXML(aNode.ChildNodes(k))
                    Case SS.DeckSections
                        Call ReadDeckSectionsFromXML(aNode.ChildNodes(k), DeckSections.sections)
                    Case SS.Concrete
                        Call MaterialsFromXML(aNode.ChildNodes(k), CountryLookup.Project3D.Concrete)

                    Case SS.RebarSteel
                        Call MaterialsFromXML(aNode.ChildNodes(k), CountryLookup.Project3D.RebarSteel)
                        If Not CountryLookup.Project3D.RebarSteel Is Nothing Then
                            For i As Integer = 0 To CountryLookup.Project3D.RebarSteel.GetUpperBound(0)
                                If CountryLookup.Project3D.RebarSteel(i).eru = MaterialUnitsSystem.Imperial Then CountryLookup.Project3D.RebarSteel(i).eru = MaterialUnitsSystem.JuniorMetric
                            Next
                        End If

                    Case SS.Materials
                        Call MaterialsFromXML(aNode.ChildNodes(k), CountryLookup.Project3D.Steel)
                        If Not CountryLookup.Project3D.Steel Is Nothing Then
                            For i As Integer = 0 To CountryLookup.Project3D.Steel.GetUpperBound(0)
                                If CountryLookup.Project3D.Steel(i).eru = MaterialUnitsSystem.Imperial Then CountryLookup.Project3D.Steel(i).eru = MaterialUnitsSystem.JuniorMetric
                            Next
                        End If

                    Case SS.Timber
                        Call MaterialsFromXML(aNode.ChildNodes(k), CountryLookup.Project3D.StructuralMaterials)
                    Case SS.GFRP_Materials
                        Call Laminate.ReadMaterialsFromXML(aNode.ChildNodes, CountryLookup.Project3D.GFRP_Materials)

                    Case SS.DesignSections
                        Call ReadAllDesignSectionsFromXML(aNode.ChildNodes(k), CountryLookup.Project3D.DesignSections)
                    Case SetTagSectionBoringProps
                        ' Project-wide SPT, CPT and DCP records live on the first design section,
                        ' as on save, so DesignSections(0) has to exist when these elements are
                        ' met.
                        CountryLookup.DesignSections(0).ReadAllSPTrecords(aNode.ChildNodes(k))
                    Case SetTagSectionBoringCPTProps
                        CountryLookup.DesignSections(0).ReadAllCPTrecords(aNode.ChildNodes(k))
                    Case SetTagSectionBoringDCPTProps
                        CountryLookup.DesignSections(0).ReadAllDCPrecords(aNode.ChildNodes(k))
                    Case SS.SPTbearingPile
                        Call SptAnalysis.Analysis.ReadFromXML(aNode.ChildNodes(k))
                    Case SS.PileSettlementCriteria
                        Call New CriterionSettings().ReadPileSettlementAcceptanceFromXML(aNode.ChildNodes(k), PileSettlementCriteria)
                    Case "ReportTemplate"
                        ' A new template replaces any earlier one and is flagged as initialized
                        ' once read.
                        FRM_Reports.defaultTemplate = New ReportTemplate
                        FRM_Reports.defaultTemplate.readXML(aNode.ChildNodes(k))
                        FRM_Reports.defaultTemplateInitialized = True
                    Case SS.LoadTestRecords
                        CountryLookup.DesignSections(0).ReadAllLoadTestRecords(aNode.ChildNodes(k), CountryLookup.Project3D)
                    Case SS.LateralLoadTestRecords
                        CountryLookup.DesignSections(0).ReadAllLateralLoadTestRecords(aNode.ChildNodes(k), CountryLookup.Project3D)
                    Case SS.TorqueFactors
                        DefaultTorqueFactors.ReadInstallationFactorsFromXML(aNode.ChildNodes(k), CodeTables.TorqueFactorProfiles)
                    Case SS.SoilAxialResistances
                        ' The factor table is created anew here, so the defaults set before the
                        ' loop do not mix with the values read.
                        CodeTables.PileHandler = New FactorTable
                        CodeTables.PileHandler.ReadFromXML(aNode.ChildNodes(k))
                    Case SS.PileAnalysisProfile
                        AnalysisProfile.ReadProfilesFromXML(aNode.ChildNodes(k), PileProfileModule.PileAnalysisProfiles)
                    Case SS.Port_Facility
                        CountryLookup.Project3D.ReadToXML(aNode.ChildNodes(k).ChildNodes)

                End Select
            Next
        Next
        ' With all parts read, default rebars are set up from the loaded general info. Each
        ' structural material list the file left empty gets one blank entry.
        SlabDesign.SetUpAllDefaultRebars(CountryLookup.Project3D.Rebars,
                              CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        ResetDefaultMaterialsIfRequired(CountryLookup.GeneralInfo().UnitSystem, CountryLookup.Project3D)

        ' GFRP materials fall back to the standard set both when the list is Nothing and when it
        ' is empty.
        If CountryLookup.Project3D.GFRP_Materials Is Nothing Then
            Laminate.SetStandardMaterials(CountryLookup.Project3D.GFRP_Materials,
                                             CountryLookup.Project3D.GeneralInfo.UnitSystem)
        Else
            If CountryLookup.Project3D.GFRP_Materials.Count = 0 Then Laminate.SetStandardMaterials(CountryLookup.Project3D.GFRP_Materials,
                                             CountryLookup.Project3D.GeneralInfo.UnitSystem)
        End If
        ' When the file supplies no non-helical section or no analysis profile, one circular PSC
        ' concrete section or the default profiles are added.
        If CountryLookup.NonHelicalSections().Count = 0 Then CountryLookup.NonHelicalSections().Add(New CircularConcreteSection(PileType.PSC))
        If PileProfileModule.PileAnalysisProfiles.Count = 0 Then Call New AnalysisProfile(CountryLookup.GeneralInfo()).SetDefaultProfiles(PileProfileModule.PileAnalysisProfiles, CountryLookup.Project3D.GeneralInfo)

        ' A section's plate positions are recomputed once for each helical pile it holds, so a
        ' section with two helical piles and one other pile is updated twice.
        For Each section As DesignSection In CountryLookup.DesignSections()
            For Each aH As MOD_PileClass.Pile In section.Anchors3
                If aH.IsHelical Then
                    section.UpdateAllPlatePositions(True)
                End If
            Next
        Next
        ' The version-dependent check on load combinations runs last, on the fully loaded project.
        ' It gets 0 when the file carried no version.
        CheckASloadCombOldVersion(aOldversion)

    End Sub

    ''' <summary>
    ''' Imports the borings and soils of another file into aProject. They are read into local lists
    ''' along with the file's project info, and converted to aProject's unit system when the two
    ''' differ. They can optionally be shifted in elevation. Then they are either appended through
    ''' CopyList/CopyArray with design-section boring indexes kept in range, or appended directly
    ''' with new soil tags and shifted soil indexes.
    ''' </summary>
    Public Sub GetSoilsAndBoringsFromXML(ByRef aFileName As String, ByRef aProject As ProjectModel, Optional ByRef AddSoilsAndBoirngsToExistings As Boolean = True, Optional bMoveToGroundSurface As Boolean = False)
        '1- get project:
        '2- get all borings and add them to the bottom of the existing ones
        '3- get all soils and add them to the bottom of the existing soils

        UnitConversions.IsCalculated = False
        Dim list As XmlNodeList
        Dim aNode As XmlNode
        Dim Oldversion As String = ""
        list = XmlStore.ReturnXmlNodeList(aFileName, SS.SoilsAndBorings, SS.TagSoils_Borings, Oldversion)
        If Oldversion <> "" Then Call UnitConversions.GetApplicationVersionToDouble(Oldversion)
        ' Sec receives the file's general info, and its UnitSystem decides whether conversion is
        ' needed, so the file must carry a GeneralInfo element.
        Dim Sec As ProjectInfoHelper.ProjectInfo2 = Nothing
        Dim aBorings As List(Of BoringHelpers.Boring) = New List(Of BoringHelpers.Boring)
        Dim aSoils As List(Of EarthPressure.SoilLayer2) = New List(Of EarthPressure.SoilLayer2)

        For Each aNode In list
            For k As Integer = 0 To aNode.ChildNodes.Count - 1
                Select Case aNode.ChildNodes(k).LocalName
                    Case SS.GeneralInfo
                        ProjectInfoFromXML(aNode.ChildNodes(k).ChildNodes(0), Sec)
                    Case SS.SoilsAndBorings, SS.Borings
                        BoringHelpers.Boring.ReadBoringsFromXML(aNode.ChildNodes(k), aBorings)
                    Case SS.Soils
                        Call EarthPressure.ReadSoilsFromXML(aNode.ChildNodes(k), aSoils)
                End Select
            Next
        Next

        'add new to old:
        If aProject.GeneralInfo.UnitSystem <> Sec.UnitSystem Then
            ' The convertor maps from the file's unit system to the project's. Soils and borings
            ' are converted in place before merging, and Nothing entries are skipped.
            Dim aConv As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(Sec.UnitSystem, aProject.GeneralInfo.UnitSystem)

            For Each [aS] In aSoils
                If Not [aS] Is Nothing Then Call EarthPressure.ModifyUnits_Soil([aS], aConv, True)
            Next

            For Each [aS] In aBorings
                If Not [aS] Is Nothing Then Call [aS].ModifyUnits(aConv, True)
            Next

        End If

        If bMoveToGroundSurface Then
            Dim dEL As Double
            Try
                ' The shift is the elevation of layer 1 of boring 1 in the project minus that of
                ' imported boring 1. For example, 100.0 and 95.5 give dEL = 4.5, which is passed
                ' to Move_Borings. Any exception, such as a list too short for index 1, is
                ' swallowed and the borings stay unshifted.
                dEL = aProject.Borings(1).Layers(1).EL - aBorings(1).Layers(1).EL
                Move_Borings(aBorings, MaterialUnitsSystem.Imperial, dEL)
            Catch ex As Exception
            End Try
        End If

        If AddSoilsAndBoirngsToExistings Then
            BoringHelpers.Boring.CopyList(aBorings, aProject.Borings, True)
            EarthPressure.SoilLayer2.CopyArray(aSoils, aProject.Sleeves, True, True)
            ' TagCounter is raised to the largest tag now in Sleeves, so tags handed out later
            ' continue from there.
            EarthPressure.SoilLayer2.TagCounter = EarthPressure.SoilLayer2.GetMaxTagCounter(aProject.Sleeves)
            Dim lastBoring As Integer = aProject.Borings.Count - 1
            For Each aSec As DesignSection In aProject.DesignSections
                ' BoringIndex is clamped to the last boring, so 7 with five borings becomes 4.
                ' Surface lines are cleared and custom line mode is turned off for every section.
                aSec.BoringIndex = Math.Min(aSec.BoringIndex, lastBoring)
                aSec.SurfaceLines.Clear()
                aSec.UseCustomLineMode = False
            Next
            ' The append path ends here; the code below runs only when
            ' AddSoilsAndBoirngsToExistings is False.
            Exit Sub
        End If

        ' tagOffset is taken before the new soils are added, so with six soils already in Sleeves
        ' it is 5.
        Dim tagOffset As Integer = aProject.Sleeves.Count - 1
        ' Entry 0 of the imported soils is not retagged, and below, entry 0 of the borings and
        ' layer 0 of each boring are not touched.
        For i As Integer = 1 To aSoils.Count - 1
            aSoils(i).TAG = EarthPressure.SoilLayer2.GetNextTag()
        Next
        aProject.Sleeves.AddRange(aSoils)

        For i As Integer = 1 To aBorings.Count - 1
            For m As Integer = 1 To aBorings(i).Layers.Count - 1
                ' Each layer's soil index is raised by tagOffset, so index 2 becomes 7 when
                ' tagOffset is 5.
                aBorings(i).Layers(m).SoilTypeIndex += tagOffset
            Next
            ' A Clone of each imported boring is added rather than the imported object itself.
            aProject.Borings.Add(aBorings(i).Clone(True, True))

        Next

    End Sub

    ''' <summary>
    ''' Writes the deck sections as one element named tagStartElement, whose SS.TagDeckSection
    ''' attribute repeats that name. Inside go a count and then each section's own XML with its
    ''' position, so three sections give count 3 and indexes 0, 1 and 2. A Nothing list is written
    ''' as count -1 with no sections, unlike an empty list's count of 0.
    ''' </summary>
    Public Sub writeDeckSectionsToXml(ByRef text As XmlWriter, ByRef lists As List(Of DeckSection), ByRef tagStartElement As String)

        text.WriteStartElement(tagStartElement)
        text.WriteAttributeString(SS.TagDeckSection, tagStartElement)
        Dim nType As Integer = -1

        If Not lists Is Nothing Then
            nType = lists.Count

            text.WriteElementString(SS.TagDeckSectionCount, nType)

            For ii As Integer = 0 To nType - 1
                With lists(ii)
                    .WriteToXML(text, ii)
                End With
            Next
        Else
            text.WriteElementString(SS.TagDeckSectionCount, nType)
        End If
        text.WriteEndElement()

    End Sub

    ''' <summary>
    ''' After a project is read, each structural material list that the file left empty gets one blank
    ''' material (MaterialRoutines.ResetMat), so that the sections and walls that take the first material
    ''' of a kind find one; its values are set in the materials window (no file holds default values).
    ''' The unit system is that of the project read.
    ''' </summary>
    Public Sub ResetDefaultMaterialsIfRequired(ByVal unitSystem As Integer)
        ' This overload fills the module-level lists in ModMain, with Timber as the fourth list,
        ' where the project overload uses StructuralMaterials.
        ResetMaterialListIfRequired(ModMain.Concrete)
        ResetMaterialListIfRequired(ModMain.Steel)
        ResetMaterialListIfRequired(ModMain.RebarSteel)
        ResetMaterialListIfRequired(ModMain.Timber)
    End Sub

    Public Sub ResetDefaultMaterialsIfRequired(ByVal unitSystem As Integer, ByRef project As ProjectModel)
        ResetMaterialListIfRequired(project.Concrete)
        ResetMaterialListIfRequired(project.Steel)
        ResetMaterialListIfRequired(project.RebarSteel)
        ResetMaterialListIfRequired(project.StructuralMaterials)
    End Sub

    ''' <summary>
    ''' materials is ByRef, so ReDim gives the caller's variable a new one-element array. A list
    ''' holding at least one material is left untouched, while Nothing or a zero-length array is
    ''' replaced.
    ''' </summary>
    Private Sub ResetMaterialListIfRequired(ByRef materials() As MaterialRoutines.Material)
        If materials IsNot Nothing AndAlso materials.Length > 0 Then Exit Sub
        ReDim materials(0)
        MaterialRoutines.ResetMat(materials(0))
    End Sub
End Module
