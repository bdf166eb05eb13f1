' Saves and loads a whole HelixProject XML file. WriteProjectToXML opens a root element that
' carries the application version, then asks each subsystem to write its own block: sections,
' soils, materials, design sections, test records, analysis settings and templates. GetFromXML
' first resets the shared module-level state to defaults. It then reads the root's children by
' element name into that same state, and finally fills in anything still empty and updates plate
' positions. The section helpers below write a count followed by one element per item, and rebuild
' typed objects from each element's type code.
Imports System.Math
Imports System.Xml

Partial Module MOD_DesignSection
    ' NonHelicalSection SectionType codes as the section classes set them (ConcreteCirSec 0,
    ' ConcreteRecSec 1, ConcreteOctaSec 2, SteelVarSec 3, TimberCirSec 4, ConcreteCirHoSec 8).
    Private Enum NonHelicalSectionCode
        ''' <summary>
        ''' These codes are matched against the SectionType value read back in
        ''' ReadNonHelicalSectionsFromXML; the gap before 8 means the value is compared directly,
        ''' not used as an index.
        ''' </summary>
        CircularConcreteSection = 0
        RectangularConcreteSection = 1
        SquareOctagonalConcreteSection = 2
        SteelVariableSection = 3
        TimberSectionCircular = 4
        HollowConcreteSection = 8
    End Enum

    ''' <summary>
    ''' Blocks are written in a fixed order, but GetFromXML dispatches on element names, so
    ''' reordering them here does not affect loading of the names it recognises.
    ''' </summary>
    Sub WriteProjectToXML(ByRef x As Xml.XmlWriter)

        x.WriteStartElement("HelixProject")
        ' GetFromXML converts this attribute to a double and passes it to
        ' CheckASloadCombOldVersion, so files from older builds can be adjusted after loading.
        x.WriteAttributeString("Version", My.Application.Info.Version.ToString)

        'write the general info
        ProjectInfoToXML(x, MOD_3D_Project.Project3D.GeneralInfo, "General", "GeneralInfo")
        BoringHelpers.Boring.WriteBoringsToXML(x, MOD_3D_Project.Project3D.Borings, "ALL")
        WriteHelicalsectionsToXML(x, ModMain.HelicalAnchors, "HelicalSections")
        WritenNonHelicalsectionsToXML(x, ModMain.NonHelicalSections, "NonHelicalSections")
        MODsoils.WriteSoilsToXML(x, MOD_3D_Project.Project3D.Sleeves, "SoilProperties")
        MODsoils.WriteTimeHistoriesToXML(x, "TimeHistories")
        writeDeckSectionsToXml(x, DeckSections.sections, "DeckSections")

        'write concrete materials
        MaterialsToXML(x, ModMain.Concrete, "ConcreteMaterials")
        MaterialsToXML(x, ModMain.RebarSteel, "RebarMaterials")
        MaterialsToXML(x, ModMain.Steel, "SteelMaterials")
        MaterialsToXML(x, ModMain.Timber, "TimberMaterials")

        MaterialLibrary.Laminate.WriteMaterialsToXML(x, CountryLookup.Project3D.GFRP_Materials)

        WriteAllDesignSectionsToXML(x, MOD_3D_Project.DesignSections, "DesignSections")

        ' The SPT, CPT, DCP and load test collections are written through the first design
        ' section, so DesignSections must hold at least one entry before saving; GetFromXML reads
        ' them back the same way.
        MOD_3D_Project.DesignSections(0).WriteAllSPTrecordsToXML(x)
        MOD_3D_Project.DesignSections(0).WriteAllCPTrecordsToXML(x)

        MOD_3D_Project.DesignSections(0).WriteAllDCPrecordsToXML(x)
        SptAnalysis.Analysis.WriteToXML(x, "All")
        Dim ps As New FailureCriteria.CriterionSettings
        ps.WritePileSettlementAcceptanceToXML(x, PileSettlementCriteria, "PileSettlementCriteria")

        ' The template block is written only when a default template exists; on load, its presence
        ' replaces the template and marks it initialized.
        If FRM_Reports.defaultTemplate IsNot Nothing Then

            Call FRM_Reports.defaultTemplate.writeXML(x)

        End If

        'write design sections --> borings--> LOAD Test Records 
        Call MOD_3D_Project.DesignSections(0).WriteAllLoadTestrecordsToXML(x, MOD_3D_Project.Project3D)
        Call MOD_3D_Project.DesignSections(0).WriteAllLateralLoadTestrecordsToXML(x, MOD_3D_Project.Project3D)
        Dim tfp As New MOD_Helical.TorqueFactorProfile
        Call tfp.WriteInstallationFactorsToXML(x, TorqueInstallationProfiles, "TorqueInstallationFactors")
        Call CodeTables.PileHandler.WriteToXML(x, "PlateInstallationDisturbance")
        Call PileAnalysisProfile.WriteProfilesToXML(x, "All", MOD_PIleAnalysisProfile.PileAnalysisProfiles)

        'added to be consistant with the 1D pile program
        Call MOD_3D_Project.Project3D.WriteToXML(x, "P3", "Project3D")
        x.WriteEndElement()

    End Sub

    Sub GetFromXML(ByRef WorkingDir As String)

        ' Any loaded project starts uncalculated, so results must be recomputed rather than taken
        ' from the previous project.
        IsCalculated = False

        Dim V As Xml.XmlNodeList
        Dim xe As Xml.XmlNode
        Dim xL As XmlNode
        Dim VER As String = ""
        ' VER is tested right after this call, so it is expected to receive the root's Version
        ' attribute; when it stays empty versionNumber remains 0 for the later version check.
        V = ReturnXmlNodeList(WorkingDir, "/HelixProject", "Version", VER)
        Dim versionNumber As Double
        If VER <> "" Then
            versionNumber = ModMain.GetApplicationVersionToDouble(VER)
        End If

        ' Collections and settings are reset before parsing so that a file lacking one of these
        ' elements leaves defaults behind, not data from the previously open project.
        MOD_3D_Project.Project3D.SptRecords.Clear()
        MOD_LoadTest.LoadTestRecords = Nothing
        CountryLookup.Project3D.GFRP_Materials.Clear()
        Dim tfs As MOD_Helical.TorqueFactorProfile
        SptAnalysis.Analysis = New SptAnalysis.SPT_Bearing_Analysis(MOD_3D_Project.GeneralInfo)
        CodeTables.PileHandler = New CodeTables.FactorTable
        Dim pilesettlementcrit As New FailureCriteria.CriterionSettings
        ' Default settlement criteria and torque profiles are set here and only overwritten if
        ' their elements appear in the file; both use the unit system held before GeneralInfo is
        ' read.
        Call pilesettlementcrit.SetDefaultCriteria(PileSettlementCriteria, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
        tfs = New MOD_Helical.TorqueFactorProfile
        tfs.SetDefault(TorqueInstallationProfiles, MOD_3D_Project.Project3D.GeneralInfo)

        ' Each child of each root node is matched by LocalName; names not listed are skipped
        ' without error.
        For Each xe In V

            For i = 0 To xe.ChildNodes.Count - 1

                Select Case xe.ChildNodes(i).LocalName

                    Case "GeneralInfo"

                        ' GeneralInfo is read from the first child of its element, not from the
                        ' element itself.
                        xL = xe.ChildNodes(i).ChildNodes(0)
                        ProjectInfoFromXML(xL, MOD_3D_Project.Project3D.GeneralInfo)

                    ' Both element names are accepted and read by the same boring reader.
                    Case "BoringData", "Borings"

                        xL = xe.ChildNodes(i)
                        Call BoringHelpers.Boring.ReadBoringsFromXML(xL, MOD_3D_Project.Project3D.Borings)

                    Case "HelicalSections"

                        xL = xe.ChildNodes(i)
                        ReadHelicalSectionsFromXML(xL, ModMain.HelicalAnchors)

                    Case "NonHelicalSections"

                        xL = xe.ChildNodes(i)
                        ReadNonHelicalSectionsFromXML(xL, ModMain.NonHelicalSections)

                    Case "SoilProperties"

                        xL = xe.ChildNodes(i)
                        MODsoils.ReadSoilsFromXML(xL, MOD_3D_Project.Project3D.Sleeves)

                    Case "TimeHistories"

                        xL = xe.ChildNodes(i)
                        MODsoils.ReadTimeHistoriesFromXML(xL)

                    Case "DeckSections"

                        xL = xe.ChildNodes(i)
                        ReadDeckSectionsFromXML(xL, DeckSections.sections)
                    Case "ConcreteMaterials"

                        xL = xe.ChildNodes(i)
                        MaterialsFromXML(xL, ModMain.Concrete)

                    Case "RebarMaterials"

                        xL = xe.ChildNodes(i)
                        MaterialsFromXML(xL, ModMain.RebarSteel)
                        'a bug created the SP= 0, SO now I can see that it checks
                        If ModMain.RebarSteel Is Nothing = False Then
                            For cnt = 0 To ModMain.RebarSteel.GetUpperBound(0)
                                If ModMain.RebarSteel(cnt).eru = 0 Then ModMain.RebarSteel(cnt).eru = 0.0675
                            Next
                        End If
                    Case "SteelMaterials"

                        xL = xe.ChildNodes(i)
                        MaterialsFromXML(xL, ModMain.Steel)

                        ' When no steel materials were read the loop is skipped by jumping to the
                        ' label that ends this case; otherwise the same eru rule as for rebar
                        ' applies.
                        If ModMain.Steel Is Nothing Then GoTo line22
                        For cnt = 0 To ModMain.Steel.GetUpperBound(0)

                            'a bug created the SP= 0, SO now I can see that it checks
                            If ModMain.Steel(cnt).eru = 0 Then ModMain.Steel(cnt).eru = 0.0675

                        Next
line22:
                    Case "TimberMaterials"

                        xL = xe.ChildNodes(i)
                        MaterialsFromXML(xL, ModMain.Timber)


                    Case "GFRP_Materials"

                        ' Unlike the other cases, this call receives the root's full child list
                        ' along with the target GFRP list.
                        MaterialLibrary.Laminate.ReadMaterialsFromXML(xe.ChildNodes, CountryLookup.Project3D.GFRP_Materials)

                    Case "DesignSections"

                        xL = xe.ChildNodes(i)
                        ReadAllDesignSectionsFromXML(xL, MOD_3D_Project.Project3D.DesignSections)

                    ' ReportOptions is recognised but nothing is read from it.
                    Case "ReportOptions"

                    Case "SPTrecords"

                        xL = xe.ChildNodes(i)
                        MOD_3D_Project.DesignSections(0).ReadAllSPTrecords(xL)

                    Case "CPTrecords"

                        xL = xe.ChildNodes(i)
                        MOD_3D_Project.DesignSections(0).ReadAllCPTrecords(xL)

                    Case "DCP_Records"

                        xL = xe.ChildNodes(i)
                        MOD_3D_Project.DesignSections(0).ReadAllDCPrecords(xL)

                    Case "SPT_Bearing_Analysis"

                        xL = xe.ChildNodes(i)
                        SptAnalysis.Analysis.ReadFromXML(xL)

                    Case "PileSettlementCriteria"

                        xL = xe.ChildNodes(i)
                        Dim ps As New FailureCriteria.CriterionSettings
                        ps.ReadPileSettlementAcceptanceFromXML(xL, PileSettlementCriteria)

                    Case "ReportTemplate"

                        ' A fresh template replaces any existing one before reading, and the
                        ' initialized flag tells the reports form not to build its own.
                        FRM_Reports.defaultTemplate = New ReportTemplate
                        xL = xe.ChildNodes(i)
                        Call FRM_Reports.defaultTemplate.readXML(xL)
                        FRM_Reports.defaultTemplateInitialized = True


                    Case "LoadTestRecords"

                        xL = xe.ChildNodes(i)
                        MOD_3D_Project.DesignSections(0).ReadAllLoadTestRecords(xL, MOD_3D_Project.Project3D)

                    Case "LateralLoadTestRecords"

                        xL = xe.ChildNodes(i)
                        MOD_3D_Project.DesignSections(0).ReadAllLateralLoadTestRecords(xL, MOD_3D_Project.Project3D)

                    Case "TorqueInstallationFactors"

                        xL = xe.ChildNodes(i)
                        tfs.ReadInstallationFactorsFromXML(xL, TorqueInstallationProfiles)

                    Case "DisturbanceFactors"

                        ' The factor table is rebuilt before reading so values read earlier do not
                        ' mix with those in the file.
                        CodeTables.PileHandler = New CodeTables.FactorTable
                        xL = xe.ChildNodes(i)
                        Call CodeTables.PileHandler.ReadFromXML(xL)

                    Case "PileAnalysisProfiles"

                        xL = xe.ChildNodes(i)
                        Call PileAnalysisProfile.ReadProfilesFromXML(xL, MOD_PIleAnalysisProfile.PileAnalysisProfiles)

                    Case "Project3D"

                        ' Project3D reads its own child nodes; this is the block written last by
                        ' WriteProjectToXML.
                        Call MOD_3D_Project.Project3D.ReadToXML(xe.ChildNodes(i).ChildNodes)


                End Select

            Next

        Next


        ' Post-load defaults run after the loop so they see the unit system just read from
        ' GeneralInfo.
        Call MOD_Concrete.SetUpAllDefaultRebars(MOD_Concrete.Rebars, MOD_3D_Project.Project3D.GeneralInfo)
        Call ResetDefaultMaterialsIfRequired(MOD_3D_Project.GeneralInfo.UnitSystem)

        ' Standard GFRP materials are supplied when the list is Nothing or came back empty.
        If CountryLookup.Project3D.GFRP_Materials Is Nothing Then
            MaterialLibrary.Laminate.SetStandardMaterials(CountryLookup.Project3D.GFRP_Materials, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
        ElseIf CountryLookup.Project3D.GFRP_Materials.Count = 0 Then
            MaterialLibrary.Laminate.SetStandardMaterials(CountryLookup.Project3D.GFRP_Materials, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
        End If

        ' At least one non-helical section must exist, so an empty list gets a default circular
        ' concrete section.
        If ModMain.NonHelicalSections.Count = 0 Then ModMain.NonHelicalSections.Add(New ConcreteCirSec("Concrete Circular 01"))
        ' Default analysis profiles are created only when the file supplied none.
        If MOD_PIleAnalysisProfile.PileAnalysisProfiles.Count = 0 Then
            'load default values
            Dim pr As New PileAnalysisProfile(MOD_3D_Project.GeneralInfo)
            Call pr.SetDefaultProfiles(MOD_PIleAnalysisProfile.PileAnalysisProfiles, MOD_3D_Project.Project3D.GeneralInfo)
        End If

        ' Plate positions are recalculated for each design section once for every helical support
        ' it contains; sections with no helical supports are left unchanged.
        For Each ps In MOD_3D_Project.DesignSections
            For Each PS_Support In ps.Anchors3
                If PS_Support.IsHelical = True Then
                    ps.UpdateAllPlatePositions(True)
                End If
            Next
        Next


        '//added may 18, 2023
        Call CheckASloadCombOldVersion(versionNumber)

    End Sub

    ''' <summary>
    ''' Writes a Number element followed by one element per deck section, each told its index.
    ''' </summary>
    Public Sub writeDeckSectionsToXml(ByRef X As XmlWriter, ByRef decksections As List(Of DeckSection), ByRef GENNAME As String)
        Dim N As Integer

        X.WriteStartElement(GENNAME)
        X.WriteAttributeString("ID", GENNAME)

        ' A Nothing list is stored as Number -1; a list of 3 sections writes Number 3 and indices
        ' 0 to 2.
        N = -1
        If decksections IsNot Nothing Then



            N = decksections.Count
            X.WriteElementString("Number", N)
            For i As Integer = 0 To N - 1

                decksections(i).WriteToXML(X, i)
            Next

        Else
            X.WriteElementString("Number", N)
        End If
        X.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Rebuilds the deck list from scratch; objects are created from the DeckSection elements
    ''' themselves, and the Number element is read but does not size the list.
    ''' </summary>
    Public Sub ReadDeckSectionsFromXML(ByRef xL As XmlNode, ByRef H As List(Of DeckSection))
        Dim yL As XmlNode
        Dim Nsec As Integer
        Dim type As String
        H.Clear()

        For Each yL In xL.ChildNodes

            Select Case yL.LocalName
                Case "Number"

                    Nsec = CInt(yL.InnerText)

                Case "DeckSection"


                    ' The type child picks the class; only "boxSection" creates a
                    ' boxgirderSection, and the newest list entry then reads the rest of the
                    ' element.
                    For Each Ygl As XmlNode In yL.ChildNodes
                        Select Case Ygl.LocalName
                            Case "type"
                                type = Ygl.InnerText
                        End Select
                    Next
                    If type = "boxSection" Then H.Add(New boxgirderSection("new"))
                    H(H.Count - 1).ReadFromXML(yL)

            End Select

        Next
    End Sub

    ''' <summary>
    ''' Same count-then-items layout as the deck writer; the list holds Object, so WriteToXML is
    ''' resolved at run time on each section's own class.
    ''' </summary>
    Public Sub WritenNonHelicalsectionsToXML(ByRef X As XmlWriter, ByRef nonhelicalsections As List(Of Object), ByRef GENNAME As String)
        Dim N As Integer

        X.WriteStartElement(GENNAME)
        X.WriteAttributeString("ID", GENNAME)

        ' A Nothing list is stored as Number -1.
        N = -1
        If nonhelicalsections IsNot Nothing Then

            N = nonhelicalsections.Count
            X.WriteElementString("Number", N)
            For i As Integer = 0 To N - 1

                nonhelicalsections(i).WriteToXML(X, i)
            Next


        Else
            X.WriteElementString("Number", N)
        End If
        X.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Clears the list and rebuilds it by creating a class from each element's SectionType code,
    ''' then letting that new object read the element.
    ''' </summary>
    Public Sub ReadNonHelicalSectionsFromXML(ByRef xL As XmlNode, ByRef H As List(Of Object))
        Dim Yn As XmlNode
        Dim Nsec As Integer
        ' Sectype is declared outside the loop, so an element with no SectionType child reuses the
        ' previous element's code, or 0 (circular concrete) for the first.
        Dim Sectype As Integer
        H.Clear()

        For Each Yn In xL.ChildNodes

            Select Case Yn.LocalName
                Case "Number"

                    Nsec = CInt(Yn.InnerText)

                Case "NonHelicalSection"

                    Dim Ygl As XmlNode
                    Dim S As String
                    For Each Ygl In Yn.ChildNodes
                        S = Ygl.LocalName
                        Select Case S
                            Case "SectionType"

                                Sectype = CInt(Ygl.InnerText)

                        End Select
                    Next

                    ' Example: SectionType 8 adds a ConcreteCirHoSec and SectionType 3 adds a
                    ' SteelVarSec; the late-bound ReadFromXML then fills the entry just added.
                    If Sectype = NonHelicalSectionCode.CircularConcreteSection Then
                        H.Add(New ConcreteCirSec("new"))
                    ElseIf Sectype = NonHelicalSectionCode.SquareOctagonalConcreteSection Then
                        H.Add(New ConcreteOctaSec("new"))
                    ElseIf Sectype = NonHelicalSectionCode.RectangularConcreteSection Then
                        H.Add(New ConcreteRecSec("new"))
                    ElseIf Sectype = NonHelicalSectionCode.HollowConcreteSection Then
                        H.Add(New ConcreteCirHoSec("new"))
                    ElseIf Sectype = NonHelicalSectionCode.SteelVariableSection Then
                        H.Add(New SteelVarSec("new"))
                    ElseIf Sectype = NonHelicalSectionCode.TimberSectionCircular Then
                        H.Add(New TimberCirSec("new"))

                    End If
                    H(H.Count - 1).ReadFromXML(Yn)

            End Select

        Next

    End Sub

    ''' <summary>
    ''' Writes helical anchors from an array rather than a list, using the same element layout as
    ''' the other section writers.
    ''' </summary>
    Public Sub WriteHelicalsectionsToXML(ByRef X As Xml.XmlWriter, H() As Helical_Anchor, ByRef GENNAME As String)
        Dim N As Integer

        X.WriteStartElement(GENNAME)
        X.WriteAttributeString("ID", GENNAME)


        N = -1
        If H IsNot Nothing Then

            ' Number here is the upper bound, one less than the count, unlike the deck and
            ' non-helical writers: 4 anchors write Number 3 and indices 0 to 3, and Nothing writes
            ' -1.
            N = H.GetUpperBound(0)

            X.WriteElementString("Number", N)
            For i As Integer = 0 To N

                H(i).WriteToXML(X, i)
            Next

        Else
            X.WriteElementString("Number", N)
        End If

        X.WriteEndElement()


    End Sub

End Module
