' Holds the settings of the 3D finite element model and saves and loads most of them as XML: the
' mesh density level and the refinement factors derived from it, the plan and depth box of the
' model, solver options, minimum cohesion and view-hiding flags. The mesh factors are never
' stored, so AdjustAutomaticMeshFactors recomputes them from the density level, both in the
' constructor and after ReadXML. The box is set either directly through AdjustBoundaries or from
' the project's connectors and bottom, and getLmnq sizes force diagrams from it. ReadXML treats
' files without a UseMinimumCohesion element as older data and resets the cohesion defaults by
' unit system.
Imports System.Xml

Public Class FEM3D_Model_properties

    ''' <summary>
    ''' Boolean fields given 0 or 1 take False for 0 and True for 1 through Visual Basic's implicit
    ''' conversion.
    ''' </summary>
    Public UseFEM3D As Boolean = 0
    ''' <summary>
    ''' Mesh density level read by AdjustAutomaticMeshFactors; only 0 to 4 have factors, and any
    ''' other value leaves the previous factors in place.
    ''' </summary>
    Public FE_MeshDiscritization3D As Integer = 1
    Public FE_UserdefinedMesh3D As Boolean = 0
    Public FE_soilmesh3D As Double = 60
    ''' <summary>
    ''' Set from FE_MeshDiscritization3D by AdjustAutomaticMeshFactors, and not written to XML.
    ''' </summary>
    Public Soilrefinement As Double
    Public cref_Beam As Double
    Public cref_Slab As Double
    Public Xmin As Double
    Public Ymin As Double
    Public Zmin As Double
    Public Xmax As Double
    Public Ymax As Double
    Public FEMenableK0Conditions As Boolean = 1
    Public FE_HardeningSoil_Solution As Integer = 1
    Public extrudeView As Boolean = 1
    Public Show2DSoilCutSections As Boolean = 1
    Public HideSoil As Boolean = 0
    Public HideLayers As Boolean = 0
    Public HideExcavationWalls As Boolean = 0
    Public HideExcavationWalers As Boolean = 0
    Public HideExcavationStruts As Boolean = 0
    Public HideExcavationSlabs As Boolean = 0
    Public HideExcavationAnchors As Boolean = 0
    Public HideBuildings As Boolean = 0
    Public HideWaterTable As Boolean = 1
    Public HidePlaneLoadsSoil As Boolean = 0
    Public HideFoundations As Boolean = 0
    Public HideTrainTracks As Boolean = 0
    Public HideBolts As Boolean = 0
    Public HideTunnelLinings As Boolean = 0
    Public UseMinimumCohesion As Boolean = 1                'Apply minimum cohesion for meshing. Applicable for pure frictional constitutive models 
    Public MinCohesion As Double = 8                        '8 kN/m2 : This value will usually be scaled to use system units along with reading from and writing to XML  
    Public ViewMaxScalesAllStages As Boolean = 0
    Public ModelWallSegmentsAsSingleItems As Boolean = 0


    Public Sub New()
        ' Field initialisers have already run, so this sets the factors for the default level 1.
        AdjustAutomaticMeshFactors()
        Xmin = 3166
        Xmax = 98
        Ymin = 3166
        Ymax = 98
        Zmin = 745
    End Sub


    Public Sub AdjustBoundaries(ByRef xmin As Double, ByRef xmax As Double, ByRef ymin As Double, ByRef ymax As Double, ByRef zmin As Double)
        ' Me. is needed because the parameters share the fields' names and Visual Basic ignores
        ' case; without it each line would assign a parameter to itself.
        Me.Xmin = xmin
        Me.Xmax = xmax
        Me.Ymin = ymin
        Me.Ymax = ymax
        Me.Zmin = zmin
    End Sub

    Friend Sub AdjustBoundariesFromWorldPerimeter(ByRef wp As ProjectModel)
        ' Seeds the box with fixed values, so connectors can only widen it: connectors at X 100
        ' and 900 give Xmin = Min(246, 100) = 100 and Xmax = Max(797, 900) = 900, while with no
        ' connectors the seeds stay.
        Xmin = 246 : Ymin = 246 : Zmin = 246
        Xmax = 797 : Ymax = 797
        For i = 0 To wp.Connectors.Count - 1
            Xmin = Math.Min(Xmin, wp.Connectors(i).X)
            Ymin = Math.Min(Ymin, wp.Connectors(i).Y)
            Xmax = Math.Max(Xmax, wp.Connectors(i).X)
            Ymax = Math.Max(Ymax, wp.Connectors(i).Y)
        Next
        For i = 0 To wp.DesignSections.Count - 1
        Next
        ' Zmin only moves down, to the project bottom when that lies below the seed.
        Zmin = Math.Min(Zmin, wp.ReturnProjectBottom(True))
    End Sub

    Public Sub AdjustAutomaticMeshFactors()
        ' Beam and slab factors are set equal at each level, and a level outside 0 to 4 matches no
        ' case.
        Select Case FE_MeshDiscritization3D
            Case 0
                Soilrefinement = 92
                cref_Beam = 15
                cref_Slab = 15
            Case 1
                Soilrefinement = 85
                cref_Beam = 11
                cref_Slab = 11
            Case 2
                Soilrefinement = 368
                cref_Beam = 9
                cref_Slab = 9
            Case 3
                Soilrefinement = 377
                cref_Beam = 155
                cref_Slab = 155
            Case 4
                Soilrefinement = 1048
                cref_Beam = 111
                cref_Slab = 111
        End Select
    End Sub

    ' the length the largest internal force diagram is drawn at: 5% of the model's larger plan span,
    ' as the 3D models scale their deformed shape
    Public Function getLmnq() As Double
        ' Abs makes the result independent of which bound is larger; for example, X from 0 to 100
        ' and Y from 0 to 40 give 0.05 × 100 = 5.
        Return 0.05 * Math.Max(Math.Abs(Xmax - Xmin), Math.Abs(Ymax - Ymin))
    End Function

    Public Function GetUnitSystemCode()
        ' Returns 20 for unit system 1 and 2 for every other system, as an untyped Object.
        If MOD_3D_Project.Project3D.GeneralInfo.UnitSystem = 1 Then
            GetUnitSystemCode = 20
        Else
            GetUnitSystemCode = 2
        End If
    End Function

    Public Sub WriteToXML(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID As String)
        ' Values go through Visual Basic's conversion to String, so Booleans are written as True
        ' or False, which ReadXML converts back; the derived mesh factors and the Hide flags are
        ' not written.
        wn.WriteStartElement(GENNAME)
        wn.WriteAttributeString("ID", ID)                                       'write attribute
        wn.WriteElementString("FE_MeshDiscritization3D", FE_MeshDiscritization3D)
        wn.WriteElementString("FE_UserdefinedMesh3D", FE_UserdefinedMesh3D)
        wn.WriteElementString("FE_soilmesh3D", FE_soilmesh3D)
        wn.WriteElementString("UseFEM3D", UseFEM3D)
        wn.WriteElementString("extrudeView", extrudeView)
        wn.WriteElementString("Show2DSoilCutSections", Show2DSoilCutSections)
        wn.WriteElementString("Xmin", Xmin)
        wn.WriteElementString("Ymin", Ymin)
        wn.WriteElementString("Zmin", Zmin)
        wn.WriteElementString("Xmax", Xmax)
        wn.WriteElementString("Ymax", Ymax)
        wn.WriteElementString("FEMenableK0Conditions", FEMenableK0Conditions)
        wn.WriteElementString("FE_HardeningSoil_Solution", FE_HardeningSoil_Solution)
        wn.WriteElementString("UseMinimumCohesion", UseMinimumCohesion)
        wn.WriteElementString("MinCohesion", MinCohesion)
        wn.WriteElementString("ViewMaxScalesAllStages", ViewMaxScalesAllStages)
        wn.WriteElementString("ModelWallSegmentsAsSingleItems", ModelWallSegmentsAsSingleItems)

        wn.WriteEndElement()
    End Sub

    Public Sub ReadXML(ByRef wn1 As XmlNodeList)

        Dim legacyDataToAdjust As Boolean = True

        ' Matches children by local name, so their order does not matter; unknown names are
        ' skipped and absent ones keep the current values, while text that cannot convert to the
        ' field's type throws.
        For Each wn0 As XmlNode In wn1

            Select Case wn0.LocalName
                Case "FE_MeshDiscritization3D"
                    Me.FE_MeshDiscritization3D = wn0.InnerText
                Case "FE_UserdefinedMesh3D"
                    Me.FE_UserdefinedMesh3D = wn0.InnerText
                Case "FE_soilmesh3D"
                    Me.FE_soilmesh3D = wn0.InnerText
                Case "UseFEM3D"
                    Me.UseFEM3D = wn0.InnerText
                Case "extrudeView"
                    Me.extrudeView = wn0.InnerText
                Case "Show2DSoilCutSections"
                    Me.Show2DSoilCutSections = wn0.InnerText
                Case "Xmin"
                    Me.Xmin = wn0.InnerText
                Case "Ymin"
                    Me.Ymin = wn0.InnerText
                Case "Zmin"
                    Me.Zmin = wn0.InnerText
                Case "Xmax"
                    Me.Xmax = wn0.InnerText
                Case "Ymax"
                    Me.Ymax = wn0.InnerText
                Case "FEMenableK0Conditions"
                    FEMenableK0Conditions = wn0.InnerText
                Case "FE_HardeningSoil_Solution"
                    FE_HardeningSoil_Solution = wn0.InnerText
                Case "UseMinimumCohesion"
                    UseMinimumCohesion = wn0.InnerText
                    ' Only files that carry this element keep their cohesion settings.
                    legacyDataToAdjust = False
                Case "MinCohesion"
                    MinCohesion = wn0.InnerText
                Case "ViewMaxScalesAllStages"
                    ViewMaxScalesAllStages = wn0.InnerText
                Case "ModelWallSegmentsAsSingleItems"
                    ModelWallSegmentsAsSingleItems = wn0.InnerText
            End Select
        Next

        ' Needed because the derived factors are not in the file; this makes them follow the level
        ' just read.
        Me.AdjustAutomaticMeshFactors()

        ' For files lacking UseMinimumCohesion, minimum cohesion is forced on and MinCohesion is
        ' replaced, even if the file held one.
        If legacyDataToAdjust = True Then
            UseMinimumCohesion = 1
            Select Case MOD_3D_Project.Project3D.GeneralInfo.UnitSystem
                ' 1 is the value eAnalysisUnitSystem names CGS.
                Case 1
                    MinCohesion = 195
                Case Else
                    MinCohesion = 17
                    ' Systems above 3 scale the default by the stress conversion from system 3 to
                    ' the project's system, while systems 2 and 3 keep 17.
                    If CountryLookup.Project3D.GeneralInfo.UnitSystem > 3 Then
                        MinCohesion *= UnitConversions.DetermineUnitConvertorStress(3, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                    End If
            End Select
        End If

    End Sub

End Class

' GeneralInfo.UnitSystem of the unit systems whose moduli the FE import divides by the square of the
' length factor. CGS is 1, the unit system the other importers divide for (FeModelImporter.9,
' systematicFEMmodel3D); no file gives the others' numbers, they follow it in the order the import names them.
Public Enum eAnalysisUnitSystem
    ''' <summary>
    ''' Numbering starts at 1, so a UnitSystem of 0 matches no member.
    ''' </summary>
    CGS = 1
    FPS = 2
    MKS = 3
End Enum
