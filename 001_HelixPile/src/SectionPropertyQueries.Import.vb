Partial Module SectionPropertyQueries

    ' The pieces of this module's FHWA import that its callers name and that no file of the module
    ' held: they follow MOD_ImportFHWAdatabase's routines of the same names and roles, on this
    ' module's records (ProjectInfo2, PileRecord) and section builders.

    ''' <summary>The SQL of the project lists; the state is a parameter.</summary>
    Private NotInheritable Class SQL
        Public NotInheritable Class FoundationModel
            Public Const PARAM_STATE As String = "@State"
            Public Const SELECT_PROJECTS As String = "SELECT * FROM Project ORDER BY PK"
            Public Const SELECT_PROJECTS_BY_STATE As String = "SELECT * FROM Project WHERE State = @State ORDER BY PK"
        End Class
    End Class

    ' The units that the load-test readings are converted to: forces in kN, movements in m.
    Private Const UNIT_KN As String = "kN"
    Private Const UNIT_M As String = "m"

    ''' <summary>Boring names that carry this prefix are CPT soundings, as the FHWA import names them.</summary>
    Private NotInheritable Class pyEnums
        Public Const CPT_PREFIX As String = "CPT"
    End Class

    ''' <summary>A converted FHWA field: the category and the field names FieldConverter keys on.</summary>
    Private Class FhwaField
        Public ReadOnly Name As String
        Public ReadOnly MainField As String
        Public ReadOnly SecondField As String
        Public Sub New(ByVal Name As String, ByVal MainField As String, Optional ByVal SecondField As String = "")
            Me.Name = Name
            Me.MainField = MainField
            Me.SecondField = SecondField
        End Sub
    End Class

    ' The coordinates of a foundation (longitude as X, latitude as Y) and its concrete strength and
    ' modulus, under the category and field names the other conversions of the module use.
    Private ReadOnly fhwaX As New FhwaField("Coordinate", "Longitude")
    Private ReadOnly fhwaY As New FhwaField("Coordinate", "Latitude")
    Private ReadOnly fhwaConcrete As New FhwaField("Strength", "SectionFC", "Ec")

    ''' <summary>An exploration assigned to the foundation under a structure name.</summary>
    Private Function MatchesCodeA(ByVal Record As BoringRecord) As Boolean
        Return Not String.IsNullOrEmpty(Record.SampleNote)
    End Function

    ''' <summary>An exploration assigned to the foundation under a label of its own.</summary>
    Private Function MatchesCodeB(ByVal Record As BoringRecord) As Boolean
        Return Not String.IsNullOrEmpty(Record.SampleLabel)
    End Function

    ''' <summary>
    ''' Fills the project information from the FHWA project: the name is the project number (four
    ''' digits) and the client's name; the address, city, state and country go to the author,
    ''' comments, remarks and reference (USA where none is given); the site's latitude and
    ''' longitude go to the map reference.
    ''' </summary>
    Private Sub SetProjectInfoFromFHWA(ByVal projectInfo As ProjectInfo2, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
        MyI.Name = projectInfo.ProjectNumber.ToString("D4") & ": " & projectInfo.Client
        MyI.Description = projectInfo.Description
        If Not projectInfo.Title Is Nothing Then
            MyI.Description = MyI.Description & " Title: " & projectInfo.Title
        End If
        MyI.Engineer = projectInfo.Engineer
        MyI.UnitSystem = projectInfo.UnitSystem
        MyI.Author = projectInfo.Address
        MyI.Comments = projectInfo.City
        MyI.Remarks = projectInfo.Province
        MyI.Reference = projectInfo.Country
        If String.IsNullOrEmpty(MyI.Reference) Then MyI.Reference = "USA"
        MyI.MyYear = If(projectInfo.ReportDate.HasValue, projectInfo.ReportDate.Value.Year.ToString(), "")
        If Not projectInfo.Latitude Is Nothing Then Double.TryParse(projectInfo.Latitude, MOD_3D_Project.Project3D.MapRef.RefLatitude)
        If Not projectInfo.Longitude Is Nothing Then Double.TryParse(projectInfo.Longitude, MOD_3D_Project.Project3D.MapRef.RefLongitude)
        If MyI.Comments Is Nothing Then MyI.Comments = ""
        If MyI.Remarks Is Nothing Then MyI.Remarks = ""
        If MyI.Author Is Nothing Then MyI.Author = ""
        If MyI.Engineer Is Nothing Then MyI.Engineer = ""
        If MyI.Description Is Nothing Then MyI.Description = ""
    End Sub

    ''' <summary>
    ''' The non-helical sections of an FHWA pile, by its pile type: steel H, steel tube, drilled
    ''' shaft (with its expanded base for FC), auger cast, timber, square, octagonal, hollow
    ''' cylinder, monotube and step taper sections; the default concrete section for any other type
    ''' and when a builder fails. Only the steel H pile is unplugged at its tip.
    ''' </summary>
    Private Function ImportFHWAPileNonHelicalSectionFixed(ByRef Model As CountryLookup.ProjectModel, ByVal foundation As PileRecord, ByRef pile As MOD_PileClass.Pile, ByRef b As BoringHelpers.Boring, ByRef iConc As Integer) As List(Of Object)
        Dim sections As New List(Of Object)()
        pile.MyPile.PileTipPlugCondition = 1
        Try
            Select Case foundation.PileType?.ToUpper()
                Case "SH"
                    AddSection(sections, CreateSteelHPileSection(foundation, 2))
                    pile.MyPile.PileTipPlugCondition = 0
                Case "SPC", "SPO", "CMP", "M"
                    AddSections(sections, CreateMonotubeSections(foundation, 2, iConc, Model))
                Case "BC", "MI"
                    AddSection(sections, CreateDrilledShaftSection(Model, foundation, 2, iConc))
                Case "FC"
                    Dim drillSection = CreateDrilledShaftSection(Model, foundation, 2, iConc)
                    If drillSection IsNot Nothing Then
                        AddSection(sections, drillSection)
                        Dim expandedBase As New SectionModule.ConcreteSection(0)
                        drillSection.Copy(expandedBase)
                        expandedBase.Name = "Expanded base " & drillSection.Name
                        expandedBase.Height = Math.Round(drillSection.Height * 2.75, 3)
                        expandedBase.Area = expandedBase.ReturnGrossConcreteArea(0)
                        AddSection(sections, expandedBase)
                    End If
                Case "SP"
                    Dim omegaDiameter As Double = 47
                    If foundation.PileGroup?.ToLower().Contains("omega") Then omegaDiameter = 60
                    AddSection(sections, CreateDrilledShaftSection(Model, foundation, 2, iConc, omegaDiameter))
                Case "AC"
                    AddSection(sections, CreateAugerCastSection(foundation, 2, iConc, Model))
                Case "T"
                    AddSections(sections, CreateTimberSections(foundation, 2))
                Case "SC"
                    AddSection(sections, CreateSquareConcreteSection(foundation, 2, iConc))
                Case "OC"
                    AddSection(sections, CreateOctagonalConcreteSection(foundation, 2, iConc, Model))
                Case "CC"
                    AddSection(sections, CreateHollowCylinderConcreteSection(foundation, 2, iConc, Model))
                Case "ST"
                    AddSections(sections, CreateStepTaperPileFromFHWA(foundation))
                Case Else
                    AddSection(sections, CreateDefaultConcreteSection(foundation, 2, iConc, Model))
            End Select
        Catch ex As Exception
            Console.WriteLine($"Error creating sections for pile {foundation.PileGroup}: {ex.Message}")
            AddSection(sections, CreateDefaultConcreteSection(foundation, 2, iConc, Model))
        End Try
        Return sections
    End Function

    Private Sub AddSection(ByRef sections As List(Of Object), ByVal section As SectionModule.ConcreteSection)
        If section IsNot Nothing Then sections.Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(section))
    End Sub

    Private Sub AddSections(ByRef sections As List(Of Object), ByVal list As List(Of SectionModule.ConcreteSection))
        If list Is Nothing Then Exit Sub
        For Each s In list
            AddSection(sections, s)
        Next
    End Sub

    ''' <summary>The mean of the values given.</summary>
    Private NotInheritable Class DeepExMathFunctions
        Public Shared Function GetMean(ParamArray Values() As Double) As Double
            If Values Is Nothing OrElse Values.Length = 0 Then Return 0
            Return Values.Average()
        End Function
    End Class
End Module
