Imports System.Xml
Imports GeometryLib
Imports MathNet.Numerics

Partial Friend Module BuildingDamageAnalysis

    Partial Public Class Building
        ''' <summary>
        ''' Name is cut from the source file name in ImportFromUnityFiles.
        ''' </summary>
        Public Name As String
        ''' <summary>
        ''' Serves as the key for lookups and for duplicate checks when importing; the first
        ''' building with a given ID wins.
        ''' </summary>
        Public GoogleID As String
        Public MeshInfo As SerializableMeshInfo
        Public Area As AreaDetector.ProjectArea = New AreaDetector.ProjectArea
        Public BaseEL As Double
        'Triangles Tops Must be Coplanar
        Public Nodes As List(Of NodeTools.Node) = New List(Of NodeTools.Node)()
        ''' <summary>
        ''' SetBaseAndTopElevations takes BaseEL and TopEL from the minimum and maximum Z of these
        ''' points.
        ''' </summary>
        Public ElevationPoints As List(Of NodeTools.Node) = New List(Of NodeTools.Node)()
        Public Triangles As List(Of Triangle) = New List(Of Triangle)()

        Public Walls As List(Of Wall2) = New List(Of Wall2)
        ''' <summary>
        ''' These load and geometry defaults are the same values SetDefaultLoads restores at the
        ''' start of each import.
        ''' </summary>
        Public Tslab As Double = CountryLookup.in2m(1.7)
        Public LiveLoad As Double = lb2kip(CountryLookup.psf2ksf(20.9))
        Public DeadLoad As Double = lb2kip(CountryLookup.psf2ksf(9.35))
        Public Hfloor As Double = CountryLookup.ft2m(12.1)
        Public gWall As Double = pcf2kipft3(175)
        Public tWall As Double = CountryLookup.in2m(0.36)
        Public Drawing As PathDetection.PathShape = New PathDetection.PathShape
        Public TopEL As Double
        Public Deactivate As Integer = -1
        Public KeepExternalWalls As Boolean
        Public AveLocation As NodeTools.Node = New NodeTools.Node(False)
        Public Radius As Double
        '-----------------------------Additional as of Aug 2019 on footings
        Public BasementH As Double = CountryLookup.ft2m(8)
        '-------------------------------------Selected as of Sep2020 soil profile and foundation medium
        Public UseUserSpecifiedFootingPressure As Boolean
        Public qFOOT As Double

        Public UseUserSpecifiedSlabPressure As Boolean
        Public qSLAB As Double
        Public BuildingType As Integer
        '-------------------------------------------Fragility Functions------Dec2020
        Public DamageAnalysisMode As Integer   'If 1 -----> Wioth critical storey, else use average storey response
        Public DSindex As Integer      'Selected damage state
        Public eCrit As Double          'Critical Engineering Demand Parameter selected
        Public ExtWallCritMatIndex As Integer = -1 'Defined only if damage state is above extremely light-moderate

        Public Buildings As List(Of DamageModule.Building) = New List(Of DamageModule.Building)
        Public WallDamageSummary As DamageModule.DamageResult = New DamageModule.DamageResult
        Public DamageStageCosts As List(Of BuildingDamageCosts.CostAtStrain) = New List(Of BuildingDamageCosts.CostAtStrain)

        Public CategoryScore As AssessmentData.BuildingScoreClassification = New AssessmentData.BuildingScoreClassification
        Public BasicDisplacementLimits As AssessmentData.DamageActionLevelSet = New AssessmentData.DamageActionLevelSet
        '---------------------------- Apr 2020-------------------------------
        Public StrainActionLimits As AssessmentData.StrainRecommendationGroup = New AssessmentData.StrainRecommendationGroup
        Public Ground As StatusData.StatusSummary = New StatusData.StatusSummary

        Public Indices As List(Of Integer) = New List(Of Integer)
        ''' <summary>
        ''' Shared, so one value covers every Building instance.
        ''' </summary>
        Public Shared Calculated As Boolean
        ''' <summary>
        ''' Shared by all instances, like Calculated.
        ''' </summary>
        Public Shared qMax As Double = CountryLookup.ft2m(8)

        '-------------------------------
        Public Sub New()
            ' A new building starts with area type 0; ImportFromUnityFiles may overwrite the area
            ' from a file.
            Area.Type = 0
        End Sub

        Public Shared Function ReturnIndexFromList(ByRef list As List(Of Building), ByRef ID As String) As Integer
            ' Linear search that returns the position of the first building whose GoogleID equals
            ' ID, or -1 when none does. A Nothing list throws.
            Dim counter As Integer = -1
            For Each el In list
                counter = counter + 1
                If el.GoogleID = ID Then Return counter
            Next
            Return -1
        End Function



        Public Shared Function ReturnFromList(ByRef list As List(Of Building), ByRef ID As String) As Building
            Dim counter As Integer = -1
            ' Same search as ReturnIndexFromList, but returns the building itself, or Nothing when
            ' there is no match.
            For Each el In list
                counter = counter + 1
                If el.GoogleID = ID Then Return el
            Next
            Return Nothing
        End Function

        Public Sub ImportFromDXF(ByRef FleName As String, Basement As Boolean, ByRef loadCombos As ProjectInfoHelper.ProjectInfo2, ByRef mats As CountryLookup.ProjectModel, ByRef ProvidedProjectVertices As List(Of NodeTools.Node), ByRef ProvidedTriangles As List(Of Triangle), ByRef ProvidedProjectBaseVertices As List(Of NodeTools.Node))
            Dim PassedVertices As List(Of NodeTools.Node)
            Dim Passedtriangles As List(Of Triangle)
            PassedVertices = ProvidedProjectVertices
            Passedtriangles = Triangle.CloneBasic(ProvidedTriangles)
            Dim PassedtrianglesDXF As List(Of Triangle) = Triangle.CloneBasic(ProvidedTriangles)
            ' Vertices are projected from latitude and longitude into project coordinates around
            ' the map reference point.
            Dim ProjectBaseVertices As List(Of NodeTools.Node) = GenerateProjectVertices(PassedVertices,
                                                                              CountryLookup.Project3D.MapRef.RefLatitude, CountryLookup.Project3D.MapRef.RefLongitude, CountryLookup.Project3D.GeneralInfo)
            ' Loads are reset before any basement suggestion so that suggested values are not
            ' overwritten afterwards.
            Call SetDefaultLoads(loadCombos)

            If PassedVertices IsNot Nothing And Passedtriangles IsNot Nothing Then
                '1)ProjectVertices-----------

                For Each vi As NodeTools.Node In ProjectBaseVertices
                    ' The plan average of the projected vertices is accumulated here. The list
                    ' must hold at least one vertex, since Z is taken from element 0 and the sums
                    ' are divided by the count.
                    AveLocation.X += vi.X
                    AveLocation.Y += vi.Y
                Next
                AveLocation.Z = ProjectBaseVertices(0).Z
                AveLocation.X = AveLocation.X / (ProjectBaseVertices.Count)
                AveLocation.Y = AveLocation.Y / (ProjectBaseVertices.Count)
                Call ConsolidateMesh(ProjectBaseVertices, PassedVertices, Passedtriangles)
                ' MarkDuplicateTriangles returns one marker per triangle. Only triangles whose
                ' marker is zero or below are kept.
                Dim multchk As Integer() = MarkDuplicateTriangles(PassedtrianglesDXF)
                Dim PassedtrianglesDXFreduced As List(Of Triangle) = New List(Of Triangle)
                For kc As Integer = 0 To PassedtrianglesDXF.Count - 1
                    If multchk(kc) <= 0 Then
                        PassedtrianglesDXFreduced.Add(PassedtrianglesDXF(kc))
                    End If
                Next
                PassedtrianglesDXF = PassedtrianglesDXFreduced
                If Basement Then
                    BasementH = SuggestedBasementHeight(loadCombos)
                    Tslab = SuggestedSlabThickness(loadCombos)
                End If

                Call SetBaseAndTopElevations()

                ' The steps run in this order: normals, clear heights, vertical slab pressures,
                ' extruded walls, surcharges on non-wall triangles, and finally the average
                ' location and radius. Walls are generated before the non-wall surcharges are
                ' applied.
                Call CalculateNormals()
                Call GenerateTriangleClearHeights()
                ' Slab pressure is slab thickness times the unit weight of the first concrete
                ' material.
                Dim SlabDensity As Double = (Tslab) * mats.Concrete(0).g
                Call SetVerticalPressuresOnTriangles(SlabDensity)
                Call GenerateExtudedWalls(loadCombos)
                Call SetUniformSurchargesForNonWallTriangles(loadCombos)
                Call SetAverageLocationAndRadius()
            End If
        End Sub


        Public Sub ImportFromUnityFiles(ByRef FleName As String, Basement As Boolean, ByRef loadCombos As ProjectInfoHelper.ProjectInfo2, ByRef mats As CountryLookup.ProjectModel)

            Dim FileName3 As String
            ' Every input file is found by appending a fixed suffix to FleName, so FleName must be
            ' the common prefix.
            FileName3 = FleName & "OBJ_TopMesh"
            MeshInfo = GeometryLib._3DOBj.MeshUndump(FileName3)
            Call SetDefaultLoads(loadCombos)

            FileName3 = FleName & "FinalEdgeVerticesInPerspective"
            Dim PassedLatLongVertices As List(Of NodeTools.Node), PassedVertices As List(Of NodeTools.Node), Passedtriangles As List(Of Triangle)
            Dim s5 As Integer
            s5 = FleName.LastIndexOf("OBJ")
            Dim s6 As Integer = FleName.LastIndexOf("Top")

            ' Name and GoogleID are cut from FleName at the last positions of "OBJ", "Top" and
            ' "_OBJ". Substring throws when a marker is missing or the markers are out of order,
            ' and ImportFromFolder catches that per file.
            Name = FleName.Substring(s5 + 1, s6 - s5 - 2)
            '-------------------
            s5 = s6
            s6 = FleName.LastIndexOf("_OBJ")
            GoogleID = FleName.Substring(s5, s6 - s5 - 1)
            ' The area file is optional; without it Area keeps its defaults.
            If My.Computer.FileSystem.FileExists(FileName3) Then Area.ReadFromTextFile(FileName3)

            FileName3 = FleName & "OBJ_LatLong"
            ' ReadVerticesLatLong also sets BaseEL and TopEL, which the basement suggestions below
            ' depend on.
            If My.Computer.FileSystem.FileExists(FileName3) Then PassedLatLongVertices = ReadVerticesLatLong(loadCombos, FileName3)

            FileName3 = FleName & "OBJ_Triangles"
            If My.Computer.FileSystem.FileExists(FileName3) Then Passedtriangles = ReadTriangleNodes(FileName3)


            ' If either the vertex file or the triangle file is missing, its local stays Nothing.
            ' The whole geometry block is then skipped, leaving only the mesh, the name and the
            ' default loads.
            If PassedLatLongVertices IsNot Nothing And Passedtriangles IsNot Nothing Then
                '1)ProjectVertices-----------
                PassedVertices = GenerateProjectVertices(PassedLatLongVertices,
                CountryLookup.Project3D.MapRef.RefLatitude, CountryLookup.Project3D.MapRef.RefLongitude, loadCombos)
                Call ConsolidateMesh(PassedVertices, PassedLatLongVertices, Passedtriangles)

                ' Duplicate removal here works on the Triangles field and keeps entries whose
                ' marker is zero or below.
                Dim multchk As Integer() = MarkDuplicateTriangles(Triangles)
                Dim PassedtrianglesreducedZZ As List(Of Triangle) = New List(Of Triangle)
                For kc As Integer = 0 To Triangles.Count - 1
                    If multchk(kc) <= 0 Then
                        PassedtrianglesreducedZZ.Add(Triangles(kc))
                    End If
                Next
                Triangles = PassedtrianglesreducedZZ

                '-----------------------5) Height-----------------
                If Basement Then
                    ' The suggestions are read from tables using TopEL - BaseEL taken from the
                    ' vertex file.
                    BasementH = SuggestedBasementHeight(loadCombos)
                    Tslab = SuggestedSlabThickness(loadCombos)
                End If

                ' The same processing order as in ImportFromDXF.
                Call CalculateNormals()
                Call GenerateTriangleClearHeights()
                Dim SlabDensity As Double = (Tslab) * mats.Concrete(0).g
                Call SetVerticalPressuresOnTriangles(SlabDensity)
                Call GenerateExtudedWalls(loadCombos)
                Call SetUniformSurchargesForNonWallTriangles(loadCombos)
                Call SetAverageLocationAndRadius()
            End If

        End Sub

        Public Shared Sub ImportPointsToSurface3D(ByRef GridsLatLong As List(Of NodeTools.Node), ByRef Surface3D As SurfaceModel.Surface3D, DeleteExistingPoints As Boolean)
            ' Grid points are projected into project XYZ with the same map reference that the
            ' building imports use.
            Dim PointsProjectXYZ As List(Of NodeTools.Node) = GenerateProjectVertices(GridsLatLong,
            CountryLookup.Project3D.MapRef.RefLatitude, CountryLookup.Project3D.MapRef.RefLongitude, CountryLookup.Project3D.GeneralInfo)
            ' Existing points are cleared only when asked, and only if a collection already
            ' exists.
            If DeleteExistingPoints Then
                If Surface3D.TopoPoints IsNot Nothing Then
                    Surface3D.TopoPoints.Points.Clear()
                End If
            End If
            ' A collection is created only when there are points to add. With none, the loop below
            ' does not run, so a missing collection is never touched.
            If Surface3D.TopoPoints Is Nothing Then
                If PointsProjectXYZ.Count > 0 Then Surface3D.TopoPoints = New ObbeNiaMark2.TopoPointCollection
            End If
            For Each Pi As NodeTools.Node In PointsProjectXYZ
                Surface3D.TopoPoints.AddTopoPoint(New ObbeNiaMark2.Entities.sTopoPoint With {.x = Pi.X, .y = Pi.Y, .z = Pi.Z})
            Next

        End Sub
        Public Sub SetDefaultLoads(ByRef passloadcombos As ProjectInfoHelper.ProjectInfo2)
            ' Every import starts from these defaults, whatever values an earlier import left
            ' behind.
            LiveLoad = lb2kip(CountryLookup.psf2ksf(20.9))
            DeadLoad = lb2kip(CountryLookup.psf2ksf(9.35))
            Hfloor = CountryLookup.ft2m(12.1)
            gWall = pcf2kipft3(175)
            tWall = CountryLookup.in2m(0.36)
            Tslab = CountryLookup.in2m(1.7)
            ' For unit systems above 1 the defaults are replaced. Loads are scaled by the
            ' SectionModulus factor of a converter between material table 0 and the selected
            ' table, and the wall unit weight comes from the project's first concrete.
            If passloadcombos.UnitSystem > 1 Then
                Dim UnitConvert As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(passloadcombos.UnitSystem - 1))
                LiveLoad = CountryLookup.psf2ksf(60) * UnitConvert.SectionModulus
                DeadLoad = CountryLookup.psf2ksf(85) * UnitConvert.SectionModulus
                Hfloor = CountryLookup.ft2m(400 * 0.302497)
                tWall = CountryLookup.in2m(103 * 0.012675720122697146)
                gWall = CountryLookup.Project3D.Concrete(0).g
                Tslab = CountryLookup.in2m(0.36)
            End If
        End Sub
        '««-----------------------XML1--------------------------------------»»

        Public Shared Sub ImportFromFolder(ByRef DirPath As String, ByRef Files As List(Of Building), StructureBasement As Boolean,
                                           ByRef loadCombos As ProjectInfoHelper.ProjectInfo2, ByRef mats As CountryLookup.ProjectModel)
            ' Each "*_OBJ_TopMesh" file defines one building. The EndsWith test keeps only names
            ' that really end with that suffix.
            Dim fFiles() As String = IO.Directory.GetFiles(DirPath, "*_OBJ_TopMesh")
            Dim FileNamesWithoutExtensions As List(Of String) = New List(Of String)
            For Each FilenamezXT As String In fFiles
                If FilenamezXT.EndsWith("_OBJ_TopMesh") Then
                    ' The last 28 characters are removed to get the prefix that
                    ' ImportFromUnityFiles appends its suffixes to.
                    Dim FilenamezXTa As String = FilenamezXT.Substring(0, FilenamezXT.Length - 28)
                    ' An exception on one building is caught, so the remaining files still load.
                    Try
                        Dim oneStruc As Building = New Building
                        oneStruc.ImportFromUnityFiles(FilenamezXTa, StructureBasement, loadCombos, mats)
                        ' A building whose GoogleID is already in Files is dropped; the earlier
                        ' entry is kept.
                        If ExistsInList(oneStruc.GoogleID, Files) = False Then
                            Files.Add(oneStruc)
                        End If
                    Catch ex As Exception
                        FileNamesWithoutExtensions.Add(ex.ToString)
                    End Try

                End If
            Next
        End Sub

        Public Function ReadVerticesLatLong(ByRef loadCombos As ProjectInfoHelper.ProjectInfo2, ByRef FileName As String) As List(Of NodeTools.Node)
            Dim OutPutList As New List(Of NodeTools.Node)
            Dim filenumx As Integer = FreeFile()
            FileOpen(filenumx, FileName, OpenMode.Input)
            Try
                Do Until EOF(filenumx)
                    ' Each line holds space-separated numbers. Field 1 becomes X, field 0 becomes
                    ' Y and field 2 becomes Z, so the first column is read as Y.
                    Dim smallstring As String() = LineInput(filenumx).Split(" "c)
                    Dim NewVertice As New NodeTools.Node(False)
                    NewVertice.X = CDbl(smallstring(1))
                    NewVertice.Y = CDbl(smallstring(0))
                    NewVertice.Z = CDbl(smallstring(2))
                    OutPutList.Add(NewVertice)
                Loop
                ' For unit system 1 each Z is divided by ft2m(1) after all lines are read.
                If loadCombos.UnitSystem = 1 Then
                    For i = 0 To OutPutList.Count - 1
                        Dim z = OutPutList.Item(i).Z / CountryLookup.ft2m(1)
                        Call SetNodeZ(OutPutList(i), z)
                    Next

                End If
            Catch ex As Exception
                ' A parse error ends reading at that line; the vertices read before it are kept
                ' and returned.
                filenumx = filenumx
            End Try
            ' BaseEL and TopEL become the lowest and highest Z. Example: Z values 10, 12 and 11
            ' give BaseEL 10 and TopEL 12. An empty list leaves both unchanged.
            If OutPutList.Count > 0 Then
                BaseEL = OutPutList(0).Z
                TopEL = OutPutList(0).Z
                For Each vi In OutPutList
                    BaseEL = Math.Min(BaseEL, vi.Z)
                    TopEL = Math.Max(TopEL, vi.Z)
                Next
            End If
            ' The file is closed after the Try block, so it is closed whether or not parsing
            ' failed.
            FileClose(filenumx)
            Return OutPutList
        End Function

        Public Sub SetBaseAndTopElevations()
            ' With no elevation points, BaseEL and TopEL keep their previous values.
            If ElevationPoints.Count > 0 Then
                BaseEL = ElevationPoints(0).Z
                TopEL = ElevationPoints(0).Z
                For Each vi In ElevationPoints
                    BaseEL = Math.Min(BaseEL, vi.Z)
                    TopEL = Math.Max(TopEL, vi.Z)
                Next
            End If
        End Sub
        Public Function ReadTriangleNodes(ByRef FileName As String) As List(Of Triangle)
            Dim OutPutList As New List(Of Triangle)
            Dim filenumx As Integer = FreeFile()
            FileOpen(filenumx, FileName, OpenMode.Input)
            Try
                Do Until EOF(filenumx)
                    ' Each line gives three node indices, in columns 0 to 2. A bad line ends
                    ' reading, and the triangles read before it are kept.
                    Dim smallstring As String() = LineInput(filenumx).Split(" "c)
                    Dim NewTriangle As New Triangle
                    NewTriangle.N1 = CInt(smallstring(0))
                    NewTriangle.N2 = CInt(smallstring(1))
                    NewTriangle.N3 = CInt(smallstring(2))
                    OutPutList.Add(NewTriangle)
                Loop
            Catch ex As Exception
                filenumx = filenumx
            End Try
            FileClose(filenumx)
            Return OutPutList
        End Function

        Public Function SuggestedBasementHeight(ByRef loadCombos As ProjectInfoHelper.ProjectInfo2) As Double
            Dim a As Double()
            Dim Ba As Double()
            ReDim a(3)
            ReDim Ba(3)
            ' a holds span thresholds and Ba holds the basement heights returned for them; they
            ' are paired by index.
            a(0) = CountryLookup.ft2m(97)
            a(1) = CountryLookup.ft2m(198)
            a(2) = CountryLookup.ft2m(91)
            a(3) = CountryLookup.ft2m(619)
            Ba(0) = CountryLookup.ft2m(8)
            Ba(1) = CountryLookup.psf2ksf(85)
            Ba(2) = CountryLookup.ft2m(306)
            Ba(3) = CountryLookup.ft2m(316)

            ' For unit systems above 1, both thresholds and results are multiplied by 3.28.
            If loadCombos.UnitSystem > 1 Then
                For i = 0 To a.GetUpperBound(0)
                    a(i) *= 3.28
                    Ba(i) *= 3.28
                Next
            End If

            Dim SectionWidth As Double = TopEL - BaseEL
            ' The span TopEL - BaseEL is checked against each threshold in order, and the first
            ' threshold it does not exceed picks the result. A span of exactly a(0) returns Ba(0).
            For i = 0 To 3

                If SectionWidth <= a(i) Then
                    Return Ba(i)
                End If
            Next
            ' A span above every threshold returns the last entry.
            Return Ba(Ba.GetUpperBound(0))
        End Function
        Public Function SuggestedSlabThickness(ByRef loadCombos As ProjectInfoHelper.ProjectInfo2) As Double
            Dim a As Double()
            Dim Ba As Double()
            ReDim a(3)
            ReDim Ba(3)
            a(0) = CountryLookup.ft2m(87)
            a(1) = CountryLookup.ft2m(198)
            a(2) = CountryLookup.ft2m(91)
            a(3) = CountryLookup.ft2m(619)
            Ba(0) = CountryLookup.ft2m(83)
            Ba(1) = CountryLookup.ft2m(11)
            Ba(2) = CountryLookup.in2m(1.7)
            Ba(3) = CountryLookup.psf2ksf(60)
            ' The same lookup as SuggestedBasementHeight. For unit systems above 1, both arrays
            ' are scaled by ft2m(1) and each result is rounded to one decimal.
            If loadCombos.UnitSystem > 1 Then
                For i = 0 To a.GetUpperBound(0)
                    a(i) *= CountryLookup.ft2m(1)
                    Ba(i) *= CountryLookup.ft2m(1)
                    Ba(i) = Math.Round(Ba(i), 1)
                Next

            End If

            Dim SectionWidth As Double = TopEL - BaseEL
            For i = 0 To 3

                If SectionWidth <= a(i) Then
                    Return Ba(i)
                End If
            Next
            Return Ba(Ba.GetUpperBound(0))
        End Function

        Public Shared Function ExistsInList(ByRef IDX As String, ByRef Files As List(Of Building)) As Boolean
            ' A Nothing or empty list returns False without searching.
            If Files Is Nothing Then Return False

            If Files.Count = 0 Then Return False

            For Each aBuilding In Files
                If aBuilding.GoogleID = IDX Then
                    Return True
                End If
            Next
            Return False
        End Function
        Public Shared Sub SaveXMLFileBroken(DirPath As String, ByRef ProjectIDname As String, ByRef Methodtail As String, ByRef ElementID As String,
                                            ByRef leftTail As String, ByRef Files As List(Of Building))
            ' 45 is the last offset in each chunk. Because SaveXMLlist writes its range
            ' inclusively, each file holds up to 46 buildings.
            Dim DumpFrequency As Integer = 100 - 55
            Try
                ' Folder creation errors and deletion errors are ignored. Every existing file
                ' ending in Methodtail is removed first, so chunk files from an earlier save do
                ' not remain.
                If My.Computer.FileSystem.DirectoryExists(DirPath) = False Then My.Computer.FileSystem.CreateDirectory(DirPath)
            Catch ex As Exception
            End Try
            Try
                Dim folderInfo As IO.DirectoryInfo = New IO.DirectoryInfo(DirPath)
                Dim MFiles() As IO.FileInfo = folderInfo.GetFiles("*" & Methodtail)

                For Each FilenamezXT As IO.FileInfo In MFiles
                    FilenamezXT.Delete()
                Next
            Catch ex As Exception
            End Try
            Dim startindex As Integer = 0

            Dim lastindex As Integer = Files.Count - 1

            If lastindex >= 0 Then
                Dim counter As Integer = 0
                Do While startindex <= lastindex
                    counter = counter + 1
                    ' Only the last four characters of the name are kept. Example: counter 1 gives
                    ' "BJ_1" and counter 12 gives "J_12".
                    Dim filename As String = "\OBJ_" & CStr(counter)
                    If filename.Length > 4 Then filename = filename.Substring(filename.Length - 4, 4)
                    filename = DirPath & "" & ProjectIDname & filename & "" & Methodtail
                    Call SaveXMLFile(filename, "", ElementID, "", Files, startindex, DumpFrequency)
                    ' Advances by 46 to match the inclusive range. Example: 100 buildings are
                    ' written as 0–45, 46–91 and 92–99, which makes three files.
                    startindex = startindex + (DumpFrequency + 1)
                Loop
            End If
        End Sub
        Public Shared Sub GetAllFilesFromDirectory(ByRef DirPath As String, ByRef Methodtail As String, ByRef Files As List(Of Building), ByRef loadCombos As ProjectInfoHelper.ProjectInfo2)
            Dim folderInfo As IO.DirectoryInfo = New IO.DirectoryInfo(DirPath)
            Dim MFiles() As IO.FileInfo = folderInfo.GetFiles("*" & Methodtail)

            For Each FilenamezXT As IO.FileInfo In MFiles
                Try
                    ' Each file is read into a fresh list. A file that throws partway through
                    ' therefore adds nothing, and the other files still load.
                    Dim NewFiles As List(Of Building) = New List(Of Building)
                    Call GetFromXMLfile(FilenamezXT.FullName, NewFiles, loadCombos)
                    If NewFiles.Count > 0 Then
                        Files.AddRange(NewFiles)

                    End If
                Catch ex As Exception
                End Try
            Next
        End Sub

        Public Shared Sub SaveXMLFile(ByVal FileName As String, ByRef ProjectIDname As String, ByRef Methodtail As String, ByRef ElementID As String,
                                      ByRef BuildingsList As List(Of Building), Optional StartIndexIn As Integer = -1, Optional NumberOfElementsToBeDumped As Integer = 100)
            ' Any existing file is removed first, and a failed delete is ignored.
            Try
                My.Computer.FileSystem.DeleteFile(FileName)
            Catch ex As Exception
            End Try
            ' The file is written in UTF-8 as a standalone document whose root element is
            ' "ProjectBuildings".
            Dim writer As XmlTextWriter = New XmlTextWriter(FileName, System.Text.Encoding.UTF8)
            writer.WriteStartDocument(True)
            Call SaveXMLlist(writer, BuildingsList, "ProjectBuildings", StartIndexIn, NumberOfElementsToBeDumped)

            writer.WriteEndDocument()
            writer.Close()
        End Sub
        Public Shared Function GetFromXMLfile(ByRef FullFileName As String, ByRef Buildings As List(Of Building), ByRef loadCombos As ProjectInfoHelper.ProjectInfo2) As Boolean
            ' The shared IsCalculated flag is cleared before reading.
            UnitConversions.IsCalculated = False

            Dim FileName As String = FullFileName.Substring(0, FullFileName.Length - 5)
            Dim xtd As XmlNodeList
            ' Only top-level nodes named "ProjectBuildings" are parsed into Buildings.
            xtd = XmlStore.ReturnXmlNodeList(FullFileName, "ProjectBuildings")
            For Each xmlNode As XmlNode In xtd
                Dim xtdLocalName As String = xmlNode.LocalName
                Select Case xtdLocalName
                    Case "ProjectBuildings"
                        Call ReadXMLlist(xmlNode.ChildNodes, Buildings, loadCombos, False)
                End Select
            Next
            ' Returns True when Buildings is non-empty, including entries that were already
            ' present before the call; otherwise the function returns the default False.
            If Buildings.Count > 0 Then Return True

        End Function
        Public Shared Sub SaveXMLlist(ByRef writer As XmlWriter, ByRef Buildings As List(Of Building), ByRef TableName As String,
                                   Optional StartIndexIn As Integer = -1, Optional NumberOfElementsToBeDumped As Integer = 100)
            writer.WriteStartElement(TableName)
            writer.WriteStartAttribute("number", TableName)
            Dim LoopIndex As Integer = -1
            ' A negative start index writes the whole list. The index passed to SaveToXML is each
            ' building's position in the list.
            If StartIndexIn < 0 Then

                For Each aMtorSection As Building In Buildings
                    LoopIndex = LoopIndex + 1
                    Call aMtorSection.SaveToXML(writer, LoopIndex)
                Next
            Else
                Dim lastindex As Integer = Buildings.Count - 1

                ' The range runs inclusively from StartIndexIn to StartIndexIn +
                ' NumberOfElementsToBeDumped, capped at the last index. That is up to N + 1
                ' buildings, for example indices 0–100 when N is 100.
                lastindex = Math.Min(StartIndexIn + NumberOfElementsToBeDumped, lastindex)

                For LoopIndex = StartIndexIn To lastindex
                    Call Buildings.Item(LoopIndex).SaveToXML(writer, LoopIndex)
                Next
            End If
            writer.WriteEndElement()

        End Sub

    End Class


End Module
