Partial Module CountryLookup
    ''' <summary>
    ''' Il progetto 3D corrente
    ''' </summary>
    Public Project3D As New ProjectModel
    Public CurrentText As String
    Public IsInitialized As Boolean = True
    Public SelectedIndex As Integer = -1
    Public IsDirty As Boolean

    ''' <summary>
    ''' Multiplies by 0.3048 per foot, so 10 ft gives 3.048 m; like the other converters below it is
    ''' a pure function with no shared state.
    ''' </summary>
    Public Function ft2m(ByVal ft As Double) As Double
        Return ft * 0.3048
    End Function
    ''' <summary>
    ''' Multiplies by 0.0254 per inch, so 12 in gives 0.3048 m, the same result as ft2m(1).
    ''' </summary>
    Public Function in2m(ByVal inch As Double) As Double
        Return inch * 0.0254
    End Function
    ''' <summary>
    ''' Divides by 1000, so 2500 psf gives 2.5 ksf; lb2kip and pcf2kipft3 below use the same factor.
    ''' </summary>
    Public Function psf2ksf(ByVal psf As Double) As Double
        Return psf / 1000
    End Function
    ''' <summary>
    ''' Same thousandfold division: 1500 lb gives 1.5 kip.
    ''' </summary>
    Public Function lb2kip(ByVal lb As Double) As Double
        Return lb / 1000
    End Function
    ''' <summary>
    ''' Same thousandfold division: 125 pcf gives 0.125.
    ''' </summary>
    Public Function pcf2kipft3(ByVal pcf As Double) As Double
        Return pcf / 1000
    End Function

    ''' <summary>
    ''' This accessor and those below read straight from the module-level Project3D. Assigning a new
    ''' ProjectModel to Project3D redirects every one of them, and none of them copies or checks
    ''' anything.
    ''' </summary>
    Public Function GeneralInfo() As ProjectInfoHelper.ProjectInfo2
        Return Project3D.GeneralInfo
    End Function

    ''' <summary>
    ''' Index is ByRef only by declaration and is never written, so the caller's variable is
    ''' unchanged. An index outside the array throws, as ordinary array access does.
    ''' </summary>
    Public Function DesignSections(ByRef Index As Integer) As SummaryTableBuilder.DesignSection
        Return Project3D.DesignSections(Index)
    End Function
    ''' <summary>
    ''' Returns the array object that Project3D holds, not a copy, so replacing an element through
    ''' it changes the project's own array.
    ''' </summary>
    Public Function DesignSections() As SummaryTableBuilder.DesignSection()
        Return Project3D.DesignSections
    End Function

    ''' <summary>
    ''' Helical anchors come from Project3D.ExtraSettings; there is no field under the accessor's
    ''' own name.
    ''' </summary>
    Public Function HelicalAnchors(ByRef Index As Integer) As MOD_Helical.Helical_Anchor
        Return Project3D.ExtraSettings(Index)
    End Function
    Public Function HelicalAnchors() As MOD_Helical.Helical_Anchor()
        Return Project3D.ExtraSettings
    End Function


    Public Function NonHelicalSections() As List(Of Object)
        Return Project3D.NonHelicalSections
    End Function
    ''' <summary>
    ''' The index arrives as Object and goes through CInt, which rounds ties to the even integer. So
    ''' 2.5 selects item 2 and 3.5 selects item 4.
    ''' </summary>
    Public Function NonHelicalSections(ByVal Index As Object) As Object
        Return Project3D.NonHelicalSections(CInt(Index))
    End Function


    ''' <summary>
    ''' Concrete, Steel and RebarSteel each index their own Project3D collection, with the same
    ''' out-of-range behaviour as DesignSections(Index).
    ''' </summary>
    Public Function Concrete(ByRef Index As Integer) As MaterialRoutines.Material
        Return Project3D.Concrete(Index)
    End Function

    Public Function Steel(ByRef Index As Integer) As MaterialRoutines.Material
        Return Project3D.Steel(Index)
    End Function
    Public Function RebarSteel(ByRef Index As Integer) As MaterialRoutines.Material
        Return Project3D.RebarSteel(Index)
    End Function

    Public Function LoadTestRecords(ByRef Index As Integer) As LoadTestModule.LoadTestData
        Return Project3D.LoadTestRecords(Index)
    End Function
    Public Function LoadTestRecords() As LoadTestModule.LoadTestData()
        Return Project3D.LoadTestRecords
    End Function
    ''' <summary>
    ''' The lateral overloads read Project3D.SecondaryLoadTests, a separate collection from
    ''' LoadTestRecords.
    ''' </summary>
    Public Function LoadTestRecordsLat(ByRef Index As Integer) As LoadTestModule.LoadTestData
        Return Project3D.SecondaryLoadTests(Index)
    End Function
    Public Function LoadTestRecordsLat() As LoadTestModule.LoadTestData()
        Return Project3D.SecondaryLoadTests
    End Function


    ''' <summary>
    ''' Takes Index ByVal, unlike the other indexed accessors; the behaviour is the same, because
    ''' none of them writes its index.
    ''' </summary>
    Public Function Rebars(ByVal Index As Integer) As SlabDesign.Rebar
        Return Project3D.Rebars(Index)
    End Function
    Public Function Rebars() As SlabDesign.Rebar()
        Return Project3D.Rebars
    End Function

    ''' <summary>
    ''' Reads nine sections in a fixed order: nodes, layered nodes, wall perimeters, struts,
    ''' anchors, slab foundations, walers, surfaces and 3D perimeters. Each section starts with a
    ''' label token and a count token, each ended by the SDokanAlt marker. The label is skipped. The
    ''' count is an upper bound, so 2 means three items and -1 means none. StartIndex is ByRef and
    ''' ends just past the last item read.
    ''' </summary>
    Public Sub StringToStructures3D(ByRef FromString As String,
                                    ByRef StartIndex As Integer,
                                    ByVal UserAnswerSeparator As String,
                                    ByVal FileVersion As Double,
                                    ByRef DisplayNodes As List(Of NodeTools.Node),
                                    ByRef DisplayNodesVAR As List(Of GeometryHelpers.NodeWithLayers),
                                    ByRef DisplayWallPerimeters As List(Of WallModel.WallPerimeter),
                                    ByRef DisplayStruts As List(Of StrutHelpers.Strut),
                                    ByRef DisplayAnchors As List(Of AnchorModule2.Anchor),
                                    ByRef DisplaySlabFoundations As List(Of SlabHelpers.Slab),
                                    ByRef DisplayWalers As List(Of WalerAnalysis.Waler),
                                    ByRef DisplaySurfaces As List(Of SurfaceModel.Surface3D),
                                    ByRef DisplayPerimeters As List(Of Perimeters2.Perimeter),
                                    ByRef Project As ProjectModel)

        ' Resets the shared Node tag counter before any node of this load is constructed.
        NodeTools.Node.TagCounter = -1
        Dim i As Integer
        Dim CountOfTokens As Integer
        ' Takes the text from StartIndex up to the next SDokanAlt, then steps past the token plus
        ' two characters. If the marker is absent, IndexOf returns -1 and Substring throws
        ' ArgumentOutOfRangeException.
        Dim S As String = FromString.Substring(StartIndex, FromString.IndexOf(My.Resources.SDokanAlt, StartIndex) - StartIndex)
        StartIndex += S.Length + 2
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        ' CountOfTokens held a character position until this line. Assigning the string turns it
        ' into the item count through implicit string-to-Integer conversion, which throws on
        ' non-numeric text.
        CountOfTokens = S
        StartIndex += S.Length + 2
        ' Nodes get a fresh list, assigned back through ByRef. Every other section clears the
        ' caller's existing list in place, so only the node list object is replaced; the other
        ' lists keep their identity.
        DisplayNodes = New List(Of NodeTools.Node)
        If CountOfTokens >= 0 Then
            For i = 0 To CountOfTokens
                DisplayNodes.Add(New NodeTools.Node(True))
                ' Each node reader moves StartIndex past its own fields, so the items must be read
                ' strictly in sequence.
                D3_StringToNode(FromString, StartIndex, DisplayNodes(i), UserAnswerSeparator)
            Next
        End If

        ' The same label-then-count pattern repeats for every following section. CInt here and
        ' plain assignment elsewhere both convert the count text.
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        StartIndex += S.Length + 2
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        CountOfTokens = CInt(S)
        StartIndex += S.Length + 2
        ' DisplayNodesVAR must already be a list. Clearing a Nothing list throws
        ' NullReferenceException, and the same holds for each list cleared below.
        DisplayNodesVAR.Clear()
        If CountOfTokens >= 0 Then
            For i = 0 To CountOfTokens
                DisplayNodesVAR.Add(New GeometryHelpers.NodeWithLayers(True))
                D3_StringToNodeVar(FromString, StartIndex, DisplayNodesVAR(i), UserAnswerSeparator)
            Next
        End If

        'assegnazione coordinate in caso di fondazione bloccata
        If FileVersion <= 4.04 Then
            ' With fewer than four layered nodes, the index error is swallowed. The nodes that
            ' exist keep the values set before the failure.
            Try
                DisplayNodesVAR(0).X = 17.35
                DisplayNodesVAR(0).Y = 17.35
                DisplayNodesVAR(1).X = 17.35
                DisplayNodesVAR(1).Y = 6.74
                DisplayNodesVAR(2).X = 6.74
                DisplayNodesVAR(2).Y = 6.74
                DisplayNodesVAR(3).X = 6.74
                DisplayNodesVAR(3).Y = 17.35
            Catch ex As Exception
            End Try
        End If

        ' WallPerimeters
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        StartIndex += S.Length + 2
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        CountOfTokens = S
        StartIndex += S.Length + 2

        DisplayWallPerimeters.Clear()
        ' NextPerimeterIndex becomes the number of perimeters read: 0 when the count is -1, and 3
        ' when the upper bound is 2.
        Project.NextPerimeterIndex = 0
        If CountOfTokens >= 0 Then
            For i = 0 To CountOfTokens
                ' Each wall perimeter is built empty and then parsed with the project passed in,
                ' so Project must exist before loading.
                DisplayWallPerimeters.Add(New WallModel.WallPerimeter(False, Nothing))
                DisplayWallPerimeters(i).StringToWallPerimeter(FromString, StartIndex, UserAnswerSeparator, FileVersion, Project)
            Next
            Project.NextPerimeterIndex = CountOfTokens + 1
        End If

        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        StartIndex += S.Length + 2
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        CountOfTokens = S
        StartIndex += S.Length + 2
        DisplayStruts.Clear()
        If CountOfTokens >= 0 Then
            For i = 0 To CountOfTokens
                DisplayStruts.Add(New StrutHelpers.Strut())
                DisplayStruts(i).FromString(FromString, StartIndex, UserAnswerSeparator, FileVersion)
            Next
        End If

        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        StartIndex += S.Length + 2
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        CountOfTokens = S
        StartIndex += S.Length + 2
        DisplayAnchors.Clear()
        If CountOfTokens >= 0 Then
            For i = 0 To CountOfTokens
                ' Anchors and slabs receive the project in their constructor. Walers are built
                ' with Nothing and receive it only through FromString.
                DisplayAnchors.Add(New AnchorModule2.Anchor(False, Project))
                DisplayAnchors(i).FromString(FromString, StartIndex, UserAnswerSeparator, FileVersion)
            Next
        End If

        ' slabFoundation
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        StartIndex += S.Length + 2
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        CountOfTokens = S
        StartIndex += S.Length + 2
        DisplaySlabFoundations.Clear()
        If CountOfTokens >= 0 Then
            For i = 0 To CountOfTokens
                DisplaySlabFoundations.Add(New SlabHelpers.Slab(False, Project))
                DisplaySlabFoundations(i).StringToSlab3D(FromString, StartIndex, UserAnswerSeparator, FileVersion)
            Next
        End If

        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        StartIndex += S.Length + 2
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        CountOfTokens = CInt(S)
        StartIndex += S.Length + 2
        DisplayWalers.Clear()
        If CountOfTokens >= 0 Then
            For i = 0 To CountOfTokens
                DisplayWalers.Add(New WalerAnalysis.Waler(False, Nothing))
                DisplayWalers(i).FromString(FromString, StartIndex, UserAnswerSeparator, FileVersion, Project)
            Next
        End If

        ' surfaces
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        StartIndex += S.Length + 2
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        CountOfTokens = CInt(S)
        StartIndex += S.Length + 2
        DisplaySurfaces.Clear()
        If CountOfTokens >= 0 Then
            For i = 0 To CountOfTokens
                ' A surface is parsed fully before it is added, so a parse failure leaves no
                ' half-read surface in the list.
                Dim NewSurface As New SurfaceModel.Surface3D()
                NewSurface.StringToSurface3D(FromString, StartIndex, UserAnswerSeparator, FileVersion)
                DisplaySurfaces.Add(NewSurface)
            Next
        End If

        ' Perimeters3D
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        StartIndex += S.Length + 2
        CountOfTokens = FromString.IndexOf(My.Resources.SDokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, CountOfTokens - StartIndex)
        CountOfTokens = CInt(S)
        StartIndex += S.Length + 2
        DisplayPerimeters.Clear()
        If CountOfTokens >= 0 Then
            For i = 0 To CountOfTokens
                ' Perimeters go through D3_StringToPerimeter3D, which reads IsOpen only for
                ' FileVersion 17.36 and later.
                DisplayPerimeters.Add(New Perimeters2.Perimeter(True))
                D3_StringToPerimeter3D(FromString, StartIndex, DisplayPerimeters(i), UserAnswerSeparator, FileVersion)
            Next
        Else
            Try
                DisplayPerimeters.Clear()
            Catch ex As Exception
            End Try
        End If

    End Sub


    ''' <summary>
    ''' Reads Name, X, Y, Z and Index, each ended by UserAnswerSeparator, moving one character past
    ''' it; the separator must therefore be one character long. IsSurface is then ended by SBoolAlt,
    ''' with a step of two. X, Y and Z are assigned from strings by implicit conversion, and a
    ''' missing separator makes Substring throw.
    ''' </summary>
    Public Sub D3_StringToNode(ByRef FromString As String, ByRef StartIndex As Integer, ByRef P As NodeTools.Node, ByRef UserAnswerSeparator As String)
        Dim S As String
        Dim I As Integer
        I = FromString.IndexOf(UserAnswerSeparator, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        P.Name = S
        StartIndex += S.Length + 1

        I = FromString.IndexOf(UserAnswerSeparator, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        P.X = S
        StartIndex += S.Length + 1

        I = FromString.IndexOf(UserAnswerSeparator, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        P.Y = S
        StartIndex += S.Length + 1

        I = FromString.IndexOf(UserAnswerSeparator, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        P.Z = S
        StartIndex += S.Length + 1


        ' pointStruct2D index 
        I = FromString.IndexOf(UserAnswerSeparator, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        P.Index = CInt(S)
        StartIndex += S.Length + 1

        ' pointStruct2D isSurface 
        I = FromString.IndexOf(My.Resources.SBoolAlt, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        P.IsSurface = CBool(S)
        StartIndex += S.Length + 2
    End Sub
    ''' <summary>
    ''' Reads Name, X and Y as D3_StringToNode does, then a Z array. The array's upper bound and
    ''' each of its values are ended by DokanAlt, with two-character steps.
    ''' </summary>
    Public Sub D3_StringToNodeVar(ByRef FromString As String, ByRef StartIndex As Integer, ByRef P As GeometryHelpers.NodeWithLayers, ByRef UserAnswerSeparator As String)
        Dim I, Count As Integer
        Dim S As String
        Dim J As Integer
        I = FromString.IndexOf(UserAnswerSeparator, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        P.Name = S
        StartIndex += S.Length + 1

        I = FromString.IndexOf(UserAnswerSeparator, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        P.X = S
        StartIndex += S.Length + 1

        I = FromString.IndexOf(UserAnswerSeparator, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        P.Y = S
        StartIndex += S.Length + 1

        'Z 

        I = FromString.IndexOf(My.Resources.DokanAlt, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        Count = CInt(S)
        StartIndex += S.Length + 2

        If Count >= 0 Then
            ' Rejects an upper bound larger than the characters left, before ReDim allocates. A
            ' corrupt count therefore cannot request an array far bigger than the text could fill,
            ' since each value needs at least its two-character terminator.
            If Count > FromString.Length - StartIndex Then Throw New ArgumentOutOfRangeException(NameOf(FromString))
            ReDim P.Z(Count)
            For J = 0 To Count
                I = FromString.IndexOf(My.Resources.DokanAlt, StartIndex)
                S = FromString.Substring(StartIndex, I - StartIndex)
                P.Z(J) = S
                StartIndex += S.Length + 2
            Next
        Else
            ' A negative count still leaves Z with one element, index 0, holding 0.
            ReDim P.Z(0)
        End If
    End Sub

    ''' <summary>
    ''' Reads Name, then IsOpen only when FileVersion is 17.36 or later, then the point upper bound,
    ''' each ended by SPerfAlt. Each point is NodeIndex and OFF ended by UserAnswerSeparator, then
    ''' IsVAR ended by SPerfAlt. Older files leave IsOpen as it was.
    ''' </summary>
    Public Sub D3_StringToPerimeter3D(ByRef FromString As String, ByRef StartIndex As Integer, ByRef PE As Perimeters2.Perimeter, ByRef UserAnswerSeparator As String, ByVal FileVersion As Double)
        Dim S As String
        Dim I As Integer
        Dim Count As Integer
        Dim J As Integer

        I = FromString.IndexOf(My.Resources.SPerfAlt, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        PE.Name = S
        StartIndex += S.Length + 2

        If FileVersion >= 17.36 Then
            I = FromString.IndexOf(My.Resources.SPerfAlt, StartIndex)
            S = FromString.Substring(StartIndex, I - StartIndex)
            PE.IsOpen = CBool(S)
            StartIndex += S.Length + 2
        End If

        I = FromString.IndexOf(My.Resources.SPerfAlt, StartIndex)
        S = FromString.Substring(StartIndex, I - StartIndex)
        Count = CInt(S)
        StartIndex += S.Length + 2
        ' Points is cleared before the count is checked, so a negative count leaves the perimeter
        ' with no points.
        PE.Points.Clear()
        If Count >= 0 Then
            If Count > FromString.Length - StartIndex Then Throw New ArgumentOutOfRangeException(NameOf(FromString))
            ' RedimPreservePointList must make Points(0) to Points(Count) addressable before the
            ' loop writes their fields.
            PE.RedimPreservePointList(Count)

            For J = 0 To Count
                I = FromString.IndexOf(UserAnswerSeparator, StartIndex)
                S = FromString.Substring(StartIndex, I - StartIndex)
                PE.Points(J).NodeIndex = CInt(S)
                StartIndex += S.Length + 1

                I = FromString.IndexOf(UserAnswerSeparator, StartIndex)
                S = FromString.Substring(StartIndex, I - StartIndex)
                PE.Points(J).OFF = CDbl(S)
                StartIndex += S.Length + 1

                I = FromString.IndexOf(My.Resources.SPerfAlt, StartIndex)
                S = FromString.Substring(StartIndex, I - StartIndex)
                PE.Points(J).IsVAR = CBool(S)
                StartIndex += S.Length + 2
            Next
        End If
    End Sub

    ''' <summary>
    ''' A Nothing list is ignored; otherwise every node is converted in place through
    ''' Node_ModifyUnits.
    ''' </summary>
    Public Sub NodeList_ModifyUnits(ByRef points As List(Of NodeTools.Node), ByRef uo As UnitConversions.UnitConversion, ByRef ResolveAsDouble As Boolean)
        If points Is Nothing Then Exit Sub
        For Each po In points
            Node_ModifyUnits(po, uo, ResolveAsDouble)
        Next
    End Sub
    ''' <summary>
    ''' Scales X, Y and Z by uo.L. When ResolveAsDouble is set, it then rounds them to uo.h decimals
    ''' using Math.Round's default to-even midpoint rule. Example: X 10 with L 0.3048 and h 2
    ''' becomes 3.048, then 3.05.
    ''' </summary>
    Public Sub Node_ModifyUnits(ByRef p As NodeTools.Node, ByRef uo As UnitConversions.UnitConversion, ByRef ResolveAsDouble As Boolean)
        p.X *= uo.L
        p.Y *= uo.L
        p.Z *= uo.L
        If ResolveAsDouble Then
            p.X = Math.Round(p.X, uo.h)
            p.Y = Math.Round(p.Y, uo.h)
            p.Z = Math.Round(p.Z, uo.h)
        End If
    End Sub
    ''' <summary>
    ''' Applies the same scaling and rounding as Node_ModifyUnits to X, Y and each element of the Z
    ''' array. A Nothing Z is skipped, and an empty Z has upper bound -1, so its loops do not run.
    ''' </summary>
    Public Sub NodeVAR_ModifyUnits(ByRef p As GeometryHelpers.NodeWithLayers, ByRef uo As UnitConversions.UnitConversion, ByRef ResolveAsDouble As Boolean)
        Dim i As Integer
        Dim Imax As Integer
        p.X *= uo.L
        p.Y *= uo.L
        If p.Z IsNot Nothing Then
            Imax = p.Z.GetUpperBound(0)
            For i = 0 To Imax
                p.Z(i) *= uo.L
            Next
        End If
        If ResolveAsDouble Then
            p.X = Math.Round(p.X, uo.h)
            p.Y = Math.Round(p.Y, uo.h)
            If p.Z IsNot Nothing Then
                Imax = p.Z.GetUpperBound(0)
                For i = 0 To Imax
                    p.Z(i) = Math.Round(p.Z(i), uo.h)
                Next
            End If
        End If
    End Sub
End Module
