' Builds a layered 3D soil model from borehole logs and turns each soil layer into a
' triangle-bounded volume. The constructor caches the model extents and either keeps the caller's
' borings or, when their count equals a stored constant, replaces them with synthetic copies laid
' out by PlanarStratigraphy. CreateVolumes runs the pipeline in a fixed order: group boring layer
' tops by soil index into Layers, sort them by mean top elevation, fill missing points,
' triangulate each layer, resample every layer onto one shared mesh, and stitch neighbouring
' surfaces into FEvolume3D objects with side walls on the model boundary. Layers stays Nothing
' until CreateVolumes assigns it, so updategraphics and rendergraphics need that call first, while
' ExportBoringForGEMPY and renderBorings read only the borings.
Imports System.IO
''' <summary>
''' The only constructor shown is Friend, so instances are created from within the same assembly,
''' always with a project model, a boring list and the two method settings.
''' </summary>
Public Class geologicalModel3D

    ''' <summary>
    ''' Named options for the resurfacing choice; the class itself stores and compares that choice
    ''' as a plain Integer in _RestructureMethod.
    ''' </summary>
    Enum RestructureTypes
        Restructure_Linear
        Restructure_bicubic
    End Enum
    ''' <summary>
    ''' Named options for the extrapolation choice; CreateLayerSurface compares the Integer
    ''' _extrapolationType directly rather than using these members.
    ''' </summary>
    Enum ExtrapolationTypes
        extrapolationType_NN
        extrapolationType_Linear
    End Enum

    ''' <summary>
    ''' The borings every later step reads; the constructor either points this at the caller's list
    ''' object itself or replaces it with the synthetic list built by PlanarStratigraphy.
    ''' </summary>
    Private _boreholes As New List(Of BoringHelpers.Boring)
    ''' <summary>
    ''' Source of the model extents, and of the per-soil Sleeves entries (colour and
    ''' KoNormallyConsolidated) looked up by soil index.
    ''' </summary>
    Private _geoModel As CountryLookup.ProjectModel


    ''' <summary>
    ''' Extents are copied once at construction; CheckVolumeBoundary compares vertex coordinates
    ''' against these fields with exact equality, so mesh vertices on the boundary must carry
    ''' exactly these values.
    ''' </summary>
    Private _ModelXmin As Double
    Private _ModelXmax As Double
    Private _ModelYmin As Double
    Private _ModelYmax As Double
    ''' <summary>
    ''' Used as the elevation for bottom-layer fill points in FillingIn, for the flat base surface
    ''' in CreateLayerVolumes and as the lower end of the last interval drawn for each boring.
    ''' </summary>
    Private _ModelZmin As Double

    ''' <summary>
    ''' Square count handed to CreateCubicPlains; DGI_NoOfnewGrid is multiplied by a stored constant
    ''' before reaching CalculateForEachPoint. Neither is changed after initialisation.
    ''' </summary>
    Private DGI_NoOfSq As Integer = BinaryResources.GetInt(2)
    Private DGI_NoOfnewGrid As Integer = BinaryResources.GetInt(15)

    ''' <summary>
    ''' Nothing until CreateVolumes assigns it; after SortSoilLayers the list is ordered by
    ''' descending mean top elevation, and FillingIn and CreateLayerVolumes rely on that order when
    ''' they look at a neighbouring entry.
    ''' </summary>
    Public Layers As List(Of layerGEO3D)
    ''' <summary>
    ''' Only ever appended to, never cleared, so a second CreateVolumes call on the same instance
    ''' adds a second set of volumes after the first.
    ''' </summary>
    Public Volumes As New List(Of FEvolume3D)

    ''' <summary>
    ''' These initial values are always overwritten, because the constructor assigns both settings
    ''' from its arguments.
    ''' </summary>
    Private _extrapolationType As Integer = BinaryResources.GetInt(0)
    Private _RestructureMethod As Integer = BinaryResources.GetInt(1)


    Friend Sub New(ByRef DeepEx_Model As CountryLookup.ProjectModel, ByRef Borehole As List(Of BoringHelpers.Boring), ByRef ExtrapMethod As Integer, ByRef RestructureMethod As Integer)
        _geoModel = DeepEx_Model
        ' Only the extents are cached; CreateVolumes and CreateLayerSurface still read
        ' _geoModel.ModelProperties directly, so changing those properties after construction
        ' would mix old cached and new live values.
        _ModelXmin = DeepEx_Model.ModelProperties.Xmin
        _ModelXmax = DeepEx_Model.ModelProperties.Xmax
        _ModelYmin = DeepEx_Model.ModelProperties.Ymin
        _ModelYmax = DeepEx_Model.ModelProperties.Ymax
        _ModelZmin = DeepEx_Model.ModelProperties.Zmin

        ' When the count matches the stored constant, the input borings are replaced by a
        ' synthetic set; otherwise the caller's own list is kept, so later changes the caller
        ' makes to that list are seen here.
        If Borehole.Count = BinaryResources.GetInt(2) Then

            PlanarStratigraphy(Borehole)
        Else
            _boreholes = Borehole
        End If
        ' The settings are stored after the boring setup; PlanarStratigraphy does not read them,
        ' so this order has no effect on its result.
        _extrapolationType = ExtrapMethod
        _RestructureMethod = RestructureMethod

    End Sub

    ''' <summary>
    ''' Builds a replacement boring list: one clone of an input boring kept at its own position,
    ''' then two pairs of clones of two other input borings moved sideways to positions derived from
    ''' the line joining those two borings. Only X and Y of the clones are changed here, so every
    ''' synthetic boring repeats its source boring's layers at a new plan position, which gives the
    ''' surface builder a spread of points with identical stratigraphy.
    ''' </summary>
    Friend Sub PlanarStratigraphy(ByRef Borehole As List(Of BoringHelpers.Boring))
        Dim m As New List(Of BoringHelpers.Boring)
        m.Add(Borehole(BinaryResources.GetInt(1)).Clone(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1))))


        ' (X1, Y1) and (X2, Y2) are the plan positions of the two borings that define the
        ' reference line; the boring cloned first does not enter the geometry.
        Dim X1 As Double = Borehole(BinaryResources.GetInt(0)).X
        Dim X2 As Double = Borehole(BinaryResources.GetInt(3)).X
        Dim Y1 As Double = Borehole(BinaryResources.GetInt(0)).Y
        Dim Y2 As Double = Borehole(BinaryResources.GetInt(3)).Y
        Dim lambda As Double
        Dim bkappa As Double
        Dim C As Double


        ' lambda is the negated slope of the line through the two borings, and bkappa and C are
        ' the intercepts of lines with slope lambda through the first and second boring. Example:
        ' (0,0) and (10,5) give lambda = -0.5, bkappa = 0, C = 10. When X1 = X2 the Double
        ' division yields an infinite or NaN lambda without an exception; that branch below does
        ' not use it.
        lambda = -(Y1 - Y2) / (X1 - X2)
        bkappa = Y1 - lambda * X1
        C = Y2 - lambda * X2

        Dim newX, newY As New List(Of Double)
        ' Each term turns one comparison of a boring coordinate against an extent into 1 or 0 and
        ' checks it against the same stored constant; if any of the eight terms matches, the
        ' borings' positions are ignored and the new positions are set at stored fractions of the
        ' model width and depth instead.
        If If(Not (X1 <= _ModelXmin), 1, 0) = BinaryResources.GetInt(1) Or If(Not (X1 >= _ModelXmax), 1, 0) = BinaryResources.GetInt(1) Or If(Not (X2 <= _ModelXmin), 1, 0) = BinaryResources.GetInt(1) Or If(Not (X2 >= _ModelXmax), 1, 0) = BinaryResources.GetInt(1) Or If(Not (Y1 <= _ModelYmin), 1, 0) = BinaryResources.GetInt(1) Or If(Not (Y1 >= _ModelYmax), 1, 0) = BinaryResources.GetInt(1) Or If(Not (Y2 <= _ModelYmin), 1, 0) = BinaryResources.GetInt(1) Or If(Not (Y2 >= _ModelYmax), 1, 0) = BinaryResources.GetInt(1) Then
            newX.Add(_ModelXmin + (_ModelXmax - _ModelXmin) / BinaryResources.GetDouble(43))
            newX.Add(_ModelXmin + (_ModelXmax - _ModelXmin) * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43))
            newY.Add(_ModelYmin + (_ModelYmax - _ModelYmin) / BinaryResources.GetDouble(43))
            newY.Add(_ModelYmin + (_ModelYmax - _ModelYmin) * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43))

        ElseIf X1 = X2 Then
            ' Eight distances from the two borings to the four model edges, each divided by the
            ' same stored constant; the loop below picks the index of the smallest. Example with X
            ' extents 0–100, Y extents 0–100, borings at (40,20) and (40,60) and divisor d: the
            ' distances are 40,40,60,60,20,60,80,40 over d, so the minimum is 20/d from the Ymin
            ' entry.
            Dim Lmin As New List(Of Double)
            Lmin.Add(Math.Abs(_ModelXmin - X1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelXmin - X2) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelXmax - X1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelXmax - X2) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmin - Y1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmin - Y2) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmax - Y1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmax - Y2) / BinaryResources.GetDouble(15))
            ' -1 marks that no index has been taken yet; the first visited index is accepted,
            ' after which only a strictly smaller distance replaces it, so ties keep the earlier
            ' entry.
            Dim min As Integer = -1
            For i As Integer = BinaryResources.GetInt(1) To Lmin.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If min = -1 Then
                    min = i
                ElseIf Lmin(i) < Lmin(min) Then
                    min = i
                End If
            Next
            ' Both borings are shifted by +Lmin and -Lmin in X, so the four new positions sit on
            ' two lines parallel to the boring line, one on each side; in the example above they
            ' are at X = 40 ± 20/d with Y = 20 and 60.
            newX.Add(Lmin(min) + X1)
            newX.Add(Lmin(min) + X2)
            newX.Add(-Lmin(min) + X1)
            newX.Add(-Lmin(min) + X2)
            newY.Add(Y1)
            newY.Add(Y2)
            newY.Add(Y1)
            newY.Add(Y2)

        ElseIf Y1 = Y2 Then
            ' Same eight scaled edge distances and minimum search as in the previous branch.
            Dim Lmin As New List(Of Double)
            Lmin.Add(Math.Abs(_ModelXmin - X1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelXmin - X2) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelXmax - X1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelXmax - X2) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmin - Y1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmin - Y2) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmax - Y1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmax - Y2) / BinaryResources.GetDouble(15))
            Dim min As Integer = -1
            For i As Integer = BinaryResources.GetInt(1) To Lmin.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If min = -1 Then
                    min = i
                ElseIf Lmin(i) < Lmin(min) Then
                    min = i
                End If
            Next
            newY.Add(Lmin(min) + Y1)
            newY.Add(Lmin(min) + Y2)
            newY.Add(-Lmin(min) + Y1)
            newY.Add(-Lmin(min) + Y2)
            newX.Add(X1)
            newX.Add(X2)
            newX.Add(X1)
            newX.Add(X2)
        Else
            ' General case, where the earlier branches guarantee X1 ≠ X2 and Y1 ≠ Y2, so lambda is
            ' finite and nonzero and the divisions by lambda below are defined. The same eight
            ' scaled distances are computed.
            Dim Lmin As New List(Of Double)
            Lmin.Add(Math.Abs(_ModelXmin - X1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelXmin - X2) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelXmax - X1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelXmax - X2) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmin - Y1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmin - Y2) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmax - Y1) / BinaryResources.GetDouble(15))
            Lmin.Add(Math.Abs(_ModelYmax - Y2) / BinaryResources.GetDouble(15))
            Dim min As Integer = -1
            For i As Integer = BinaryResources.GetInt(1) To Lmin.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If min = -1 Then
                    min = i
                ElseIf Lmin(i) < Lmin(min) Then
                    min = i
                End If
            Next
            ' The leading entries of Lmin are distances to the X edges and the rest to the Y
            ' edges; an index below the stored bound applies the offset to X and recomputes Y from
            ' the lines of slope lambda, otherwise the offset goes to Y and X is recovered by
            ' inverting the same lines.
            If min < BinaryResources.GetInt(2) Then

                newX.Add(X1 + Lmin(min))
                newX.Add(X2 + Lmin(min))
                newX.Add(X1 - Lmin(min))
                newX.Add(X2 - Lmin(min))
                ' Each Y is taken from y = lambda·x + intercept using X entries already appended,
                ' with bkappa for some entries and C for the others.
                newY.Add(lambda * newX(BinaryResources.GetInt(1)) + bkappa)
                newY.Add(lambda * newX(BinaryResources.GetInt(0)) + C)
                newY.Add(lambda * newX(BinaryResources.GetInt(3)) + bkappa)
                newY.Add(lambda * newX(BinaryResources.GetInt(2)) + C)
            Else
                newY.Add(Y1 + Lmin(min))
                newY.Add(Y2 + Lmin(min))
                newY.Add(Y1 - Lmin(min))
                newY.Add(Y2 - Lmin(min))
                ' Inverse of the relation above: x = (y − intercept) / lambda, again pairing
                ' bkappa or C with the Y entries already appended.
                newX.Add((newY(BinaryResources.GetInt(1)) - bkappa) / lambda)
                newX.Add((newY(BinaryResources.GetInt(0)) - C) / lambda)
                newX.Add((newY(BinaryResources.GetInt(3)) - bkappa) / lambda)
                newX.Add((newY(BinaryResources.GetInt(2)) - C) / lambda)
            End If
        End If

        ' Clones of the two reference borings are appended, then the two most recent clones,
        ' addressed by offsets from m.Count, receive the shifted coordinates from newX and newY.
        m.Add(Borehole(BinaryResources.GetInt(0)).Clone(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1))))
        m.Add(Borehole(BinaryResources.GetInt(3)).Clone(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1))))
        m(m.Count - BinaryResources.GetInt(3)).X = newX(BinaryResources.GetInt(1))
        m(m.Count - BinaryResources.GetInt(3)).Y = newY(BinaryResources.GetInt(1))
        m(m.Count - BinaryResources.GetInt(0)).X = newX(BinaryResources.GetInt(0))
        m(m.Count - BinaryResources.GetInt(0)).Y = newY(BinaryResources.GetInt(0))
        ' A second pair of clones of the same two borings receives the other shifted coordinates,
        ' so each reference boring appears once on each side of the line.
        m.Add(Borehole(BinaryResources.GetInt(0)).Clone(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1))))
        m.Add(Borehole(BinaryResources.GetInt(3)).Clone(CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1))))
        m(m.Count - BinaryResources.GetInt(3)).X = newX(BinaryResources.GetInt(3))
        m(m.Count - BinaryResources.GetInt(3)).Y = newY(BinaryResources.GetInt(3))
        m(m.Count - BinaryResources.GetInt(0)).X = newX(BinaryResources.GetInt(2))
        m(m.Count - BinaryResources.GetInt(0)).Y = newY(BinaryResources.GetInt(2))

        ' The input list is dropped; from here on only the synthetic borings are used by every
        ' other method.
        _boreholes = m
    End Sub

    ''' <summary>
    ''' Returns the straight-line plan distance between (x1, y1) and (x2, y2); the parameters are
    ''' ordered x1, x2, y1, y2. Example: Det(0, 3, 0, 4) = 5.
    ''' </summary>
    Public Function Det(ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double) As Double
        Return Math.Sqrt((x1 - x2) * (x1 - x2) + (y1 - y2) * (y1 - y2))
    End Function

    ''' <summary>
    ''' Runs the whole model build. The steps must stay in this order: Layers is created from
    ''' _boreholes, sorted before FillingIn looks at neighbouring layers, triangulated before
    ''' resampling, optionally given bicubic data before resampling reads it, and resampled onto the
    ''' shared mesh before volumes pair up surface triangles by index.
    ''' </summary>
    Sub CreateVolumes()
        '1) Find Different Layers
        FindDifBoreholes()
        ' Layers is assigned here, replacing Nothing; every later step in this method reads it.
        Layers = SelectIncludedSoils()
        SortSoilLayers()
        FillingIn()


        ' Each layer builds its own triangle basis from its points, using the extrapolation method
        ' chosen in CreateLayerSurface.
        For i As Integer = BinaryResources.GetInt(1) To Layers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            CreateLayerSurface(Layers(i))
        Next

        'Create ConsistentMesh:
        Dim sideSq As Double = Math.Min((_ModelXmax - _ModelXmin) / BinaryResources.GetDouble(60), (_ModelYmax - _ModelYmin) / BinaryResources.GetDouble(60))
        Dim ConsistentMesh As New TriangleMeshGEO3D
        ' One mesh is built from a single layer's point positions and reused for every layer, so
        ' all resampled surfaces share identical plan vertices and triangle order, which
        ' CreateVolumeFromSurfaces relies on when it pairs triangle i of two surfaces.
        ConsistentMesh.TriangleMeshCreation(sideSq, Layers(BinaryResources.GetInt(1)).x, Layers(BinaryResources.GetInt(1)).y, _geoModel.ModelProperties.Xmin, _geoModel.ModelProperties.Xmax, _geoModel.ModelProperties.Ymin, _geoModel.ModelProperties.Ymax)

        'CreateCubicTriangles if needed
        If _RestructureMethod = BinaryResources.GetInt(0) Then CalculateCubicTriangles(Layers, DGI_NoOfSq, _ModelXmin, _ModelXmax, _ModelYmin, _ModelYmax, DGI_NoOfnewGrid)

        For i As Integer = BinaryResources.GetInt(1) To Layers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

            ' Every layer gets its own copy of the shared mesh with heights from its own surface.
            redefineSurface(ConsistentMesh, Layers(i))
        Next

        '3)creation of volumes

        CreateLayerVolumes()

    End Sub

    Sub FindDifBoreholes()
        Dim sedNamesDBs As New List(Of GraphDrawing2.DataPoint)
    End Sub

    ''' <summary>
    ''' Groups every layer entry of every boring by SoilTypeIndex into layerGEO3D objects, adding
    ''' the boring's X, Y and the entry's EL as a top point. The search through Output is linear, so
    ''' the result lists soils in order of first appearance; nothing checks whether the same boring
    ''' already gave a point for that soil, so a soil repeated down one boring adds two top points
    ''' at the same plan position.
    ''' </summary>
    Function SelectIncludedSoils() As List(Of layerGEO3D)

        Dim Output As New List(Of layerGEO3D)
        For i As Integer = BinaryResources.GetInt(0) To _boreholes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            For j As Integer = BinaryResources.GetInt(0) To _boreholes(i).Layers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' After the search, this flag decides whether the soil index starts a new layer
                ' object, which then immediately receives the current top point.
                Dim IsDifferent As Boolean = CBool(BinaryResources.GetInt(1))
                For k As Integer = BinaryResources.GetInt(1) To Output.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If _boreholes(i).Layers(j).SoilTypeIndex = Output(k).Soilindex Then
                        Output(k).AddTopPoint(_boreholes(i).X, _boreholes(i).Y, _boreholes(i).Layers(j).EL)
                        IsDifferent = CBool(BinaryResources.GetInt(0))
                        Exit For
                    End If
                Next
                If Not IsDifferent Then
                    Output.Add(New layerGEO3D(_boreholes(i).Layers(j).SoilTypeIndex))
                    Output(Output.Count - BinaryResources.GetInt(0)).AddTopPoint(_boreholes(i).X, _boreholes(i).Y, _boreholes(i).Layers(j).EL)
                End If

            Next
        Next
        Return Output
    End Function


    ''' <summary>
    ''' Orders Layers by mean top elevation, highest first. calcZmean must run before Ztop_mean is
    ''' read. Example: means −2, −10, −5 for layers a, b, c sort to −2, −5, −10, so the ids come out
    ''' a, c, b and Layers is rebuilt in that order.
    ''' </summary>
    Sub SortSoilLayers()
        Dim id As New List(Of Integer)
        Dim Ztops As New List(Of Double)
        For i As Integer = BinaryResources.GetInt(1) To Layers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            Layers(i).calcZmean()
            id.Add(i)
            Ztops.Add(Layers(i).Ztop_mean)
        Next
        SortByElevationId(Ztops, id)
        Dim NewLayers As New List(Of layerGEO3D)
        ' The rebuilt list holds the same layer objects in the order given by the sorted ids.
        For i As Integer = BinaryResources.GetInt(1) To id.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            NewLayers.Add(Layers(id(i)))
        Next
        Layers = NewLayers
    End Sub

    ''' <summary>
    ''' Makes every layer carry a point at every boring position. A layer with no point at a boring
    ''' gets one: the last layer in the list gets _ModelZmin, any other layer copies the point of
    ''' its neighbour in the list at that position, giving it the same top as that neighbour there,
    ''' which is a zero thickness between them.
    ''' </summary>
    Sub FillingIn()
        For i As Integer = BinaryResources.GetInt(0) To _boreholes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            Dim bh As BoringHelpers.Boring = _boreholes(i)
            For j As Integer = BinaryResources.GetInt(1) To Layers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' ii walks Layers in the reverse order of j, so the neighbouring layer that a copy
                ' reads from has already been processed for this boring before ii reaches the
                ' current one.
                Dim ii As Integer = Layers.Count - BinaryResources.GetInt(0) - j
                Dim Exist As Boolean = CBool(BinaryResources.GetInt(1))
                For k As Integer = BinaryResources.GetInt(1) To Layers(ii).x.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' Positions match only by exact floating-point equality; the points come from
                    ' the same boring fields, so the values are identical, but any rounding of
                    ' stored layer points would stop the match.
                    If Layers(ii).x(k) = bh.X And Layers(ii).y(k) = bh.Y Then Exist = CBool(BinaryResources.GetInt(0))
                Next
                If Not Exist Then
                    If ii = Layers.Count - BinaryResources.GetInt(0) Then
                        Layers(ii).x.Add(bh.X)
                        Layers(ii).y.Add(bh.Y)
                        Layers(ii).ztop.Add(_ModelZmin)
                    Else
                        ' If the neighbouring layer also has no point at this position, nothing is
                        ' added to layer ii here.
                        For k As Integer = BinaryResources.GetInt(1) To Layers(ii + BinaryResources.GetInt(0)).x.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            If Layers(ii + BinaryResources.GetInt(0)).x(k) = bh.X And Layers(ii + BinaryResources.GetInt(0)).y(k) = bh.Y Then
                                Layers(ii).x.Add(Layers(ii + BinaryResources.GetInt(0)).x(k))
                                Layers(ii).y.Add(Layers(ii + BinaryResources.GetInt(0)).y(k))
                                Layers(ii).ztop.Add(Layers(ii + BinaryResources.GetInt(0)).ztop(k))
                            End If
                        Next

                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Stable insertion sort in place: each key is shifted left past smaller values, and every move
    ''' in vertexlist is repeated in sequence, so sequence keeps naming the original position of
    ''' each elevation.
    ''' </summary>
    Sub SortByElevationId(ByRef vertexlist As List(Of Double), ByRef sequence As List(Of Integer))
        '*************************************************************
        '  Purpose: sorts an array A() according to the positional
        '           indices in an array I()
        '  Inputs:  Array A() to be sorted descending
        '           Sequence I() giving the order how to sort array A()
        '*************************************************************
        Dim Key As Double
        Dim Inc As Integer
        Dim KeyID As Integer

        For i As Integer = BinaryResources.GetInt(0) To vertexlist.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            Key = vertexlist(i) '   Select the new record as Key.
            KeyID = sequence(i)
            Inc = i - BinaryResources.GetInt(0)
            While Inc >= BinaryResources.GetInt(1)
                ' Shifting stops at the first earlier element greater than or equal to the key, so
                ' larger values stay ahead and equal elevations keep their original relative
                ' order.
                If -vertexlist(Inc) <= -Key Then Exit While
                vertexlist(Inc + BinaryResources.GetInt(0)) = vertexlist(Inc)
                sequence(Inc + BinaryResources.GetInt(0)) = sequence(Inc)
                Inc = Inc - BinaryResources.GetInt(0)
            End While
            vertexlist(Inc + BinaryResources.GetInt(0)) = Key   '   Make current record =Key.
            sequence(Inc + BinaryResources.GetInt(0)) = KeyID
        Next
    End Sub


    ''' <summary>
    ''' The first setting uses nearest-neighbour extrapolation, the setting equal to the stored
    ''' constant uses linear extrapolation, and any other value calls neither, leaving the layer
    ''' without a new basis.
    ''' </summary>
    Sub CreateLayerSurface(ByRef layer As layerGEO3D)

        If _extrapolationType = 0 Then
            layer.CreateTriangleBasis_NNextrap(_geoModel.ModelProperties.Xmin, _geoModel.ModelProperties.Xmax, _geoModel.ModelProperties.Ymin, _geoModel.ModelProperties.Ymax)
        ElseIf _extrapolationType = BinaryResources.GetInt(0) Then
            layer.CreateTriangleBasis_LinearExtrap(_geoModel.ModelProperties.Xmin, _geoModel.ModelProperties.Xmax, _geoModel.ModelProperties.Ymin, _geoModel.ModelProperties.Ymax)
        End If
    End Sub


    ''' <summary>
    ''' Gives the layer a fresh TriangleSmoothedMesh copied triangle by triangle from the shared
    ''' mesh. New surfacePoint objects are made for every triangle corner, so neighbouring triangles
    ''' no longer share vertex objects and setting Z in one layer's copy never changes another layer
    ''' or the shared mesh.
    ''' </summary>
    Sub redefineSurface(ByRef ConsistentMesh As TriangleMeshGEO3D, ByRef layer As layerGEO3D)
        layer.TriangleSmoothedMesh = New TriangleMeshGEO3D
        For Each triangle As surfaceTriangle In ConsistentMesh.Triangles
            layer.TriangleSmoothedMesh.Triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1),
                                                                         New surfacePoint(BinaryResources.GetInt(1), triangle.Point1.X, triangle.Point1.Y, triangle.Point1.Z),
                                                                         New surfacePoint(BinaryResources.GetInt(1), triangle.Point2.X, triangle.Point2.Y, triangle.Point2.Z),
                                                                         New surfacePoint(BinaryResources.GetInt(1), triangle.Point3.X, triangle.Point3.Y, triangle.Point3.Z)))
        Next


        'calculate z based on the selected approximation
        If _RestructureMethod = 0 Then
            For j As Integer = BinaryResources.GetInt(1) To layer.TriangleSmoothedMesh.Triangles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                layer.TriangleSmoothedMesh.Triangles(j).Point1.Z = layer.TriangleBasicMesh.getZ(layer.TriangleSmoothedMesh.Triangles(j).Point1.X, layer.TriangleSmoothedMesh.Triangles(j).Point1.Y)
                layer.TriangleSmoothedMesh.Triangles(j).Point2.Z = layer.TriangleBasicMesh.getZ(layer.TriangleSmoothedMesh.Triangles(j).Point2.X, layer.TriangleSmoothedMesh.Triangles(j).Point2.Y)
                layer.TriangleSmoothedMesh.Triangles(j).Point3.Z = layer.TriangleBasicMesh.getZ(layer.TriangleSmoothedMesh.Triangles(j).Point3.X, layer.TriangleSmoothedMesh.Triangles(j).Point3.Y)
            Next
            ' Called once after all three corners of every triangle have new heights, so it works
            ' on the finished surface.
            layer.TriangleSmoothedMesh.ResetPlaneCoordinates()

        ElseIf _RestructureMethod = BinaryResources.GetInt(0) Then
            For j As Integer = BinaryResources.GetInt(1) To layer.TriangleSmoothedMesh.Triangles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                layer.TriangleSmoothedMesh.Triangles(j).Point1.Z = layer.getCubicZ(layer.TriangleSmoothedMesh.Triangles(j).Point1.X, layer.TriangleSmoothedMesh.Triangles(j).Point1.Y)
                layer.TriangleSmoothedMesh.Triangles(j).Point2.Z = layer.getCubicZ(layer.TriangleSmoothedMesh.Triangles(j).Point2.X, layer.TriangleSmoothedMesh.Triangles(j).Point2.Y)
                layer.TriangleSmoothedMesh.Triangles(j).Point3.Z = layer.getCubicZ(layer.TriangleSmoothedMesh.Triangles(j).Point3.X, layer.TriangleSmoothedMesh.Triangles(j).Point3.Y)
            Next
            layer.TriangleSmoothedMesh.ResetPlaneCoordinates()
        End If
    End Sub


    ''' <summary>
    ''' Builds one volume per layer by pairing its surface with that of the following layer in the
    ''' sorted list; the last layer has no neighbour below, so it is closed against a flat copy of
    ''' its own surface at _ModelZmin.
    ''' </summary>
    Sub CreateLayerVolumes()

        For i As Integer = BinaryResources.GetInt(1) To Layers.Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
            Volumes.Add(CreateVolumeFromSurfaces(Layers(i), Layers(i).TriangleSmoothedMesh, Layers(i + BinaryResources.GetInt(0)).TriangleSmoothedMesh))
        Next
        Dim topsurface As TriangleMeshGEO3D = Layers(Layers.Count - BinaryResources.GetInt(0)).TriangleSmoothedMesh.singleElevationCopy(_ModelZmin)

        Volumes.Add(CreateVolumeFromSurfaces(Layers(Layers.Count - BinaryResources.GetInt(0)), Layers(Layers.Count - BinaryResources.GetInt(0)).TriangleSmoothedMesh, topsurface))


    End Sub

    ''' <summary>
    ''' Builds a volume between surf1, the upper layer's surface, and surf2, the lower one, walking
    ''' triangles by index. Both surfaces must come from the same shared mesh so triangle i covers
    ''' the same plan area in each; surf2 needing at least as many triangles is enforced only by the
    ''' list index throwing. Material id and earth pressure coefficient come from layer.Soilindex,
    ''' which must be a valid Sleeves index.
    ''' </summary>
    Function CreateVolumeFromSurfaces(ByRef layer As layerGEO3D, ByVal surf1 As TriangleMeshGEO3D, ByRef surf2 As TriangleMeshGEO3D)
        Dim Volume As New FEvolume3D
        Volume.matid = layer.Soilindex - BinaryResources.GetDouble(9)
        Volume.EarthPressureCoefficient = _geoModel.Sleeves(layer.Soilindex).KoNormallyConsolidated

        For i As Integer = BinaryResources.GetInt(1) To surf1.Triangles.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            Dim Triangle1 As surfaceTriangle = surf1.Triangles(i)
            Dim Triangle2 As surfaceTriangle = surf2.Triangles(i)

            ' Each of the three vertex height comparisons is turned into 1 or 0 and checked
            ' against the stored constant; when all three match, this triangle pair contributes
            ' nothing to the volume.
            If If(Not (Triangle1.Point1.Z <= Triangle2.Point1.Z), 1, 0) = BinaryResources.GetInt(1) And If(Not (Triangle1.Point2.Z <= Triangle2.Point2.Z), 1, 0) = BinaryResources.GetInt(1) And If(Not (Triangle1.Point3.Z <= Triangle2.Point3.Z), 1, 0) = BinaryResources.GetInt(1) Then Continue For

            ' surf1 lies below surf2 at two corners, so the surfaces cross inside the triangle.
            ' The crossing points PA1 and Pa2 and the remaining corner of each surface form one
            ' triangle per surface; they share PA1 and Pa2 as the same objects, which lets
            ' CheckVolumeBoundary close the wall there with a single triangle.
            If Triangle1.Point1.Z < Triangle2.Point1.Z And Triangle1.Point2.Z < Triangle2.Point2.Z Then
                Dim PA1 As New surfacePoint
                Dim Pa2 As surfacePoint = New surfacePoint
                CalculateIntersectionTriangles(PA1, Pa2, Triangle1, Triangle2)
                Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle1.Point3))
                Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle2.Point3))
                ' The pair just added is read back from the end of meshTriangles before anything
                ' else is appended, because CheckVolumeBoundary adds wall triangles after them.
                CheckVolumeBoundary(Volume.meshTriangles, Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(3)), Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(0)))

            ElseIf Triangle1.Point1.Z < Triangle2.Point1.Z And Triangle1.Point3.Z < Triangle2.Point3.Z Then
                Dim PA1 As New surfacePoint
                Dim Pa2 As surfacePoint = New surfacePoint
                CalculateIntersectionTriangles(PA1, Pa2, Triangle1, Triangle2)

                Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), Pa2, Triangle1.Point2, PA1))
                Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), Pa2, Triangle2.Point2, PA1))
                CheckVolumeBoundary(Volume.meshTriangles, Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(3)), Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(0)))

            ElseIf Triangle1.Point2.Z < Triangle2.Point2.Z And Triangle1.Point3.Z < Triangle2.Point3.Z Then
                Dim PA1 As New surfacePoint
                Dim Pa2 As surfacePoint = New surfacePoint
                CalculateIntersectionTriangles(PA1, Pa2, Triangle1, Triangle2)

                Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), Triangle1.Point1, PA1, Pa2))
                Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), Triangle2.Point1, PA1, Pa2))
                CheckVolumeBoundary(Volume.meshTriangles, Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(3)), Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(0)))

            ElseIf Triangle1.Point1.Z < Triangle2.Point1.Z Then
                If Triangle1.Point2.Z = Triangle2.Point2.Z Or Triangle1.Point3.Z = Triangle2.Point3.Z Then
                    Dim PA1 As New surfacePoint
                    Dim Pa2 As surfacePoint = New surfacePoint
                    CalculateIntersectionTriangles(PA1, Pa2, Triangle1, Triangle2)
                    ' When corner 2 touches, corner 3 closes the triangle, and the other way
                    ' round.
                    If Triangle1.Point2.Z = Triangle2.Point2.Z Then
                        Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle1.Point3))
                        Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle2.Point3))

                    Else
                        Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle1.Point2))
                        Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle2.Point2))
                    End If
                    CheckVolumeBoundary(Volume.meshTriangles, Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(3)), Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(0)))

                Else
                    Dim PA1 As New surfacePoint
                    Dim Pa2 As surfacePoint = New surfacePoint
                    CalculateIntersectionTriangles(PA1, Pa2, Triangle1, Triangle2)

                    ' The quadrilateral from the two crossing points and corners 2 and 3 is split
                    ' separately on each surface, keeping each source triangle's plane for the new
                    ' triangles.
                    Dim P_A1_A2 As New List(Of surfaceTriangle)
                    Dim PlaneA(BinaryResources.GetInt(15) - 1) As surfacePoint
                    PlaneA(BinaryResources.GetInt(1)) = PA1
                    PlaneA(BinaryResources.GetInt(0)) = Pa2
                    PlaneA(BinaryResources.GetInt(3)) = Triangle1.Point2
                    PlaneA(BinaryResources.GetInt(2)) = Triangle1.Point3
                    Create_2_Triangles_From_Plane(PlaneA, P_A1_A2, Triangle1.plane)
                    Dim P_B1_B2 As New List(Of surfaceTriangle)
                    Dim PlaneB(BinaryResources.GetInt(15) - 1) As surfacePoint
                    PlaneB(BinaryResources.GetInt(1)) = PA1
                    PlaneB(BinaryResources.GetInt(0)) = Pa2
                    PlaneB(BinaryResources.GetInt(3)) = Triangle2.Point2
                    PlaneB(BinaryResources.GetInt(2)) = Triangle2.Point3
                    Create_2_Triangles_From_Plane(PlaneB, P_B1_B2, Triangle2.plane)
                    ' Create_2_Triangles_From_Plane always appends exactly two triangles, so
                    ' P_A1_A2 and P_B1_B2 line up index by index and each upper/lower pair gets
                    ' its walls checked straight after it is added.
                    For j As Integer = BinaryResources.GetInt(1) To P_A1_A2.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        Volume.meshTriangles.Add(P_A1_A2(j))
                        Volume.meshTriangles.Add(P_B1_B2(j))
                        CheckVolumeBoundary(Volume.meshTriangles, Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(3)), Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(0)))
                    Next
                End If
            Else
                ' Only corner 2 is below; same handling as the corner-1 case with the roles of the
                ' corners rotated.
                If Triangle1.Point2.Z < Triangle2.Point2.Z Then
                    If Triangle1.Point1.Z = Triangle2.Point1.Z Or Triangle1.Point3.Z = Triangle2.Point3.Z Then
                        Dim PA1 As New surfacePoint
                        Dim Pa2 As surfacePoint = New surfacePoint
                        CalculateIntersectionTriangles(PA1, Pa2, Triangle1, Triangle2)
                        If Triangle1.Point1.Z = Triangle2.Point1.Z Then
                            Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle1.Point3))
                            Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle2.Point3))

                        Else
                            Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle1.Point1))
                            Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle2.Point1))
                        End If
                        CheckVolumeBoundary(Volume.meshTriangles, Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(3)), Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(0)))
                    Else
                        Dim PA1 As New surfacePoint
                        Dim Pa2 As surfacePoint = New surfacePoint
                        CalculateIntersectionTriangles(PA1, Pa2, Triangle1, Triangle2)

                        Dim P_A1_A2 As New List(Of surfaceTriangle)
                        Dim PlaneA(BinaryResources.GetInt(15) - 1) As surfacePoint
                        PlaneA(BinaryResources.GetInt(1)) = PA1
                        PlaneA(BinaryResources.GetInt(0)) = Pa2
                        PlaneA(BinaryResources.GetInt(3)) = Triangle1.Point3
                        PlaneA(BinaryResources.GetInt(2)) = Triangle1.Point1
                        Create_2_Triangles_From_Plane(PlaneA, P_A1_A2, Triangle1.plane)
                        Dim P_B1_B2 As New List(Of surfaceTriangle)
                        Dim PlaneB(BinaryResources.GetInt(15) - 1) As surfacePoint
                        PlaneB(BinaryResources.GetInt(1)) = PA1
                        PlaneB(BinaryResources.GetInt(0)) = Pa2
                        PlaneB(BinaryResources.GetInt(3)) = Triangle2.Point3
                        PlaneB(BinaryResources.GetInt(2)) = Triangle2.Point1
                        Create_2_Triangles_From_Plane(PlaneB, P_B1_B2, Triangle2.plane)
                        For j As Integer = BinaryResources.GetInt(1) To P_A1_A2.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                            Volume.meshTriangles.Add(P_A1_A2(j))
                            Volume.meshTriangles.Add(P_B1_B2(j))
                            CheckVolumeBoundary(Volume.meshTriangles, Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(3)), Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(0)))

                        Next
                    End If
                Else
                    ' Only corner 3 is below; same handling with corners 1 and 2 as the remaining
                    ' ones.
                    If Triangle1.Point3.Z < Triangle2.Point3.Z Then

                        If Triangle1.Point1.Z = Triangle2.Point1.Z Or Triangle1.Point2.Z = Triangle2.Point2.Z Then
                            Dim PA1 As New surfacePoint
                            Dim Pa2 As surfacePoint = New surfacePoint
                            CalculateIntersectionTriangles(PA1, Pa2, Triangle1, Triangle2)
                            If Triangle1.Point1.Z = Triangle2.Point1.Z Then

                                Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle1.Point2))
                                Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle2.Point2))

                            Else
                                Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle1.Point1))
                                Volume.meshTriangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), PA1, Pa2, Triangle2.Point1))
                            End If
                            CheckVolumeBoundary(Volume.meshTriangles, Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(3)), Volume.meshTriangles(Volume.meshTriangles.Count - BinaryResources.GetInt(0)))
                        Else
                            Dim PA1 As New surfacePoint
                            Dim Pa2 As surfacePoint = New surfacePoint
                            CalculateIntersectionTriangles(PA1, Pa2, Triangle1, Triangle2)

                            Dim P_A1_A2 As New List(Of surfaceTriangle)
                            Dim PlaneA(BinaryResources.GetInt(15) - 1) As surfacePoint
                            PlaneA(BinaryResources.GetInt(1)) = PA1
                            PlaneA(BinaryResources.GetInt(0)) = Pa2
                            PlaneA(BinaryResources.GetInt(3)) = Triangle1.Point1
                            PlaneA(BinaryResources.GetInt(2)) = Triangle1.Point2
                            Create_2_Triangles_From_Plane(PlaneA, P_A1_A2, Triangle1.plane)
                            Dim P_B1_B2 As New List(Of surfaceTriangle)
                            Dim PlaneB(BinaryResources.GetInt(15) - 1) As surfacePoint
                            PlaneB(BinaryResources.GetInt(1)) = PA1
                            PlaneB(BinaryResources.GetInt(0)) = Pa2
                            PlaneB(BinaryResources.GetInt(3)) = Triangle2.Point1
                            PlaneB(BinaryResources.GetInt(2)) = Triangle2.Point2
                            Create_2_Triangles_From_Plane(PlaneB, P_B1_B2, Triangle2.plane)
                            For j As Integer = BinaryResources.GetInt(1) To P_A1_A2.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)

                                Volume.meshTriangles.Add(P_A1_A2(j))
                                Volume.meshTriangles.Add(P_B1_B2(j))
                                ' Passing the split triangles directly has the same effect as
                                ' reading the last two list entries, since both were just
                                ' appended.
                                CheckVolumeBoundary(Volume.meshTriangles, P_A1_A2(j), P_B1_B2(j))
                            Next
                        End If

                    Else
                        ' No corner of surf1 is below surf2, so both triangles are kept whole and
                        ' only boundary walls are added.
                        Volume.meshTriangles.Add(surf1.Triangles(i))
                        Volume.meshTriangles.Add(surf2.Triangles(i))
                        CheckVolumeBoundary(Volume.meshTriangles, surf1.Triangles(i), surf2.Triangles(i))

                    End If
                End If
            End If
        Next
        ' Bounds are computed only after all triangles, walls included, have been added, and are
        ' computed before the boundary sorting that receives the model extents.
        Volume.calculateMinMaxCord()
        Volume.SortTrianglesOnBoundaries(_ModelXmin, _ModelXmax, _ModelYmin, _ModelYmax)
        Return Volume
    End Function

    ''' <summary>
    ''' Splits a quadrilateral into two triangles that both take PlaneType. Calling the slots
    ''' Plane(GetInt(1)), Plane(GetInt(0)), Plane(GetInt(3)), Plane(GetInt(2)) P, Q, R, S as callers
    ''' fill them, SegmentA/B are Q–R and S–P, SegmentC/D are P–Q and R–S. If neither pair crosses,
    ''' P-Q-R-S is a simple outline and is cut along diagonal P–R.
    ''' </summary>
    Shared Sub Create_2_Triangles_From_Plane(ByRef Plane As surfacePoint(), ByRef Triangles As List(Of surfaceTriangle), ByRef PlaneType As FEplane3D)


        'check if plane is Rectangle
        Dim PlaneGraphic As New PlaneSectionGraphics(BinaryResources.GetInt(3), BinaryResources.GetDouble(9))
        Dim SegmentA(BinaryResources.GetInt(3) - 1) As surfacePoint
        SegmentA(BinaryResources.GetInt(1)) = Plane(BinaryResources.GetInt(0))
        SegmentA(BinaryResources.GetInt(0)) = Plane(BinaryResources.GetInt(3))
        Dim SegmentB(BinaryResources.GetInt(3) - 1) As surfacePoint
        SegmentB(BinaryResources.GetInt(1)) = Plane(BinaryResources.GetInt(2))
        SegmentB(BinaryResources.GetInt(0)) = Plane(BinaryResources.GetInt(1))
        Dim SegmentC(BinaryResources.GetInt(3) - 1) As surfacePoint
        SegmentC(BinaryResources.GetInt(1)) = Plane(BinaryResources.GetInt(1))
        SegmentC(BinaryResources.GetInt(0)) = Plane(BinaryResources.GetInt(0))
        Dim SegmentD(BinaryResources.GetInt(3) - 1) As surfacePoint
        SegmentD(BinaryResources.GetInt(1)) = Plane(BinaryResources.GetInt(3))
        SegmentD(BinaryResources.GetInt(0)) = Plane(BinaryResources.GetInt(2))
        If PlaneGraphic.SegmentsNotIntersecting(SegmentA, SegmentB) And PlaneGraphic.SegmentsNotIntersecting(SegmentC, SegmentD) Then
            Triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), Plane(BinaryResources.GetInt(1)), Plane(BinaryResources.GetInt(0)), Plane(BinaryResources.GetInt(3))))
            Triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), Plane(BinaryResources.GetInt(3)), Plane(BinaryResources.GetInt(2)), Plane(BinaryResources.GetInt(1))))
            Triangles(Triangles.Count - BinaryResources.GetInt(0)).plane = PlaneType
            Triangles(Triangles.Count - BinaryResources.GetInt(3)).plane = PlaneType
            ' Returning here keeps the fallback tests below from adding a second pair of
            ' triangles.
            Return
        End If

        ' SegmentE and SegmentF are Q–R and P–S again. If they do not cross, P–Q must be a
        ' diagonal and the cut shares edge P–Q; otherwise Q–R is the diagonal and both triangles
        ' share that edge.
        Dim SegmentE(BinaryResources.GetInt(3) - 1) As surfacePoint
        SegmentE(BinaryResources.GetInt(1)) = Plane(BinaryResources.GetInt(0))
        SegmentE(BinaryResources.GetInt(0)) = Plane(BinaryResources.GetInt(3))
        Dim SegmentF(BinaryResources.GetInt(3) - 1) As surfacePoint
        SegmentF(BinaryResources.GetInt(1)) = Plane(BinaryResources.GetInt(1))
        SegmentF(BinaryResources.GetInt(0)) = Plane(BinaryResources.GetInt(2))
        If PlaneGraphic.SegmentsNotIntersecting(SegmentE, SegmentF) Then
            Triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), Plane(BinaryResources.GetInt(1)), Plane(BinaryResources.GetInt(0)), Plane(BinaryResources.GetInt(3))))
            Triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), Plane(BinaryResources.GetInt(1)), Plane(BinaryResources.GetInt(0)), Plane(BinaryResources.GetInt(2))))
            Triangles(Triangles.Count - BinaryResources.GetInt(0)).plane = PlaneType
            Triangles(Triangles.Count - BinaryResources.GetInt(3)).plane = PlaneType
        Else
            Triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), Plane(BinaryResources.GetInt(0)), Plane(BinaryResources.GetInt(3)), Plane(BinaryResources.GetInt(1))))
            Triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), Plane(BinaryResources.GetInt(0)), Plane(BinaryResources.GetInt(3)), Plane(BinaryResources.GetInt(2))))
            Triangles(Triangles.Count - BinaryResources.GetInt(0)).plane = PlaneType
            Triangles(Triangles.Count - BinaryResources.GetInt(3)).plane = PlaneType
        End If
    End Sub
    ''' <summary>
    ''' Finds where the upper and lower surface cross along the three matching edges of a triangle
    ''' pair. A crossing exactly at a corner is found by both edges meeting there, so equal points
    ''' are removed first. The first two distinct points go to PC1 and PC2; with one point PC2 is
    ''' left as passed in, and with none both keep the caller's new surfacePoint objects.
    ''' </summary>
    Sub CalculateIntersectionTriangles(ByRef PC1 As surfacePoint, ByRef PC2 As surfacePoint, ByRef Triangle1 As surfaceTriangle, ByRef Triangle2 As surfaceTriangle)
        'Check intersection p1-p1__p2-p2
        Dim intersecti As surfacePoint = calculate_Intersection_Between_Surface_Points_With_Same_X_Y(Triangle1.Point1, Triangle1.Point2, Triangle2.Point1, Triangle2.Point2)
        'Check intersection p2-p2__p3-p3
        Dim intersectii As surfacePoint = calculate_Intersection_Between_Surface_Points_With_Same_X_Y(Triangle1.Point2, Triangle1.Point3, Triangle2.Point2, Triangle2.Point3)
        'Check intersection p3-p3__p1-p1
        Dim intersectiii As surfacePoint = calculate_Intersection_Between_Surface_Points_With_Same_X_Y(Triangle1.Point3, Triangle1.Point1, Triangle2.Point3, Triangle2.Point1)

        ' Duplicates are cleared from the later of the two compared results, so the earlier edge's
        ' point always survives.
        If intersecti IsNot Nothing And intersectii IsNot Nothing Then
            If intersecti.X = intersectii.X And intersecti.Y = intersectii.Y And intersecti.Z = intersectii.Z Then
                intersectii = Nothing
            End If
        End If
        If intersecti IsNot Nothing And intersectiii IsNot Nothing Then
            If intersecti.X = intersectiii.X And intersecti.Y = intersectiii.Y And intersecti.Z = intersectiii.Z Then
                intersectiii = Nothing
            End If
        End If
        If intersectii IsNot Nothing And intersectiii IsNot Nothing Then
            If intersectii.X = intersectiii.X And intersectii.Y = intersectiii.Y And intersectii.Z = intersectiii.Z Then
                intersectiii = Nothing
            End If
        End If

        ' Chosen pairs follow the edge cycle 1-2, 2-3, 3-1, which fixes which crossing point comes
        ' first for the triangles the caller builds.
        If intersecti IsNot Nothing And intersectii IsNot Nothing Then
            PC1 = intersecti
            PC2 = intersectii
        ElseIf intersectii IsNot Nothing And intersectiii IsNot Nothing Then
            PC1 = intersectii
            PC2 = intersectiii
        ElseIf intersecti IsNot Nothing And intersectiii IsNot Nothing Then
            PC1 = intersectiii
            PC2 = intersecti
        ElseIf intersecti IsNot Nothing Then
            PC1 = intersecti
        ElseIf intersectii IsNot Nothing Then
            PC1 = intersectii
        ElseIf intersectiii IsNot Nothing Then
            PC1 = intersectiii
        End If

    End Sub


    ''' <summary>
    ''' Both edges share the same plan projection, so they cross where their heights are equal: A1.Z
    ''' + mu·dA = B1.Z + mu·dB gives mu = (A1.Z − B1.Z) / (dB − dA). Example: A runs from Z 5 to 1
    ''' (dA = −4) and B from 2 to 4 (dB = 2), so mu = 3/6 = 0.5 and Z = 3 on both. Declared without
    ''' a return type, so it returns Object and callers convert to surfacePoint implicitly.
    ''' </summary>
    Function calculate_Intersection_Between_Surface_Points_With_Same_X_Y(ByRef P_A1 As surfacePoint, ByRef P_A2 As surfacePoint, ByRef P_B1 As surfacePoint, ByRef P_B2 As surfacePoint)

        Dim PA1PA2T As New SlabReinforcement.SlabPoint(P_A2.X - P_A1.X, P_A2.Y - P_A1.Y, P_A2.Z - P_A1.Z)
        Dim PB1PB2T As New SlabReinforcement.SlabPoint(P_B2.X - P_B1.X, P_B2.Y - P_B1.Y, P_B2.Z - P_B1.Z)

        ' Equal height changes on both edges make the denominator zero, which under Double
        ' arithmetic gives an infinite or NaN mu rather than an exception.
        Dim mu As Double = (P_A1.Z - P_B1.Z) / (PB1PB2T.Z - PA1PA2T.Z)

        Dim X As Double = mu * PA1PA2T.X + P_A1.X
        Dim Y As Double = mu * PA1PA2T.Y + P_A1.Y
        Dim Z As Double = mu * PA1PA2T.Z + P_A1.Z


        ' Each product (X − A1.X)·(X − A2.X) is compared with a stored constant to decide whether
        ' the point falls inside the edge's X and Y span; only then is a point returned.
        If If(Not ((X - P_A1.X) * (X - P_A2.X) <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) And If(Not ((Y - P_A1.Y) * (Y - P_A2.Y) <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) Then
            Return New surfacePoint(BinaryResources.GetInt(1), X, Y, Z)
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' General segment crossing. Equating X along both segments gives B's parameter as x_nC +
    ''' lambdaC·mu; substituting that into the Z equation (when an endpoint pair shares Z) or the Y
    ''' equation (when an endpoint pair shares Y) solves for mu, and the point is accepted only
    ''' inside both segments' X and Y spans. A segment B with no change in X makes both helper
    ''' values infinite or NaN.
    ''' </summary>
    Function calculate_Intersection_Between_Surface_Points(ByRef P_A1 As surfacePoint, ByRef P_A2 As surfacePoint, ByRef P_B1 As surfacePoint, ByRef P_B2 As surfacePoint)

        Dim PA1PA2T As New SlabReinforcement.SlabPoint(P_A2.X - P_A1.X, P_A2.Y - P_A1.Y, P_A2.Z - P_A1.Z)
        Dim PB1PB2T As New SlabReinforcement.SlabPoint(P_B2.X - P_B1.X, P_B2.Y - P_B1.Y, P_B2.Z - P_B1.Z)

        Dim x_nC As Double = (P_A1.X - P_B1.X) / PB1PB2T.X
        Dim lambdaC As Double = PA1PA2T.X / PB1PB2T.X
        Dim mu As Double = BinaryResources.GetDouble(8)

        ' Equality flags for endpoint Z values are checked against the stored constant first, then
        ' those for endpoint Y values; with no match in either, the method returns Nothing without
        ' computing a point.
        If If(P_A1.Z = P_B1.Z, 1, 0) = BinaryResources.GetInt(1) Or If(P_A2.Z = P_B2.Z, 1, 0) = BinaryResources.GetInt(1) Then

            mu = (P_A1.Z - P_B1.Z - PB1PB2T.Z * x_nC) / (PB1PB2T.Z * lambdaC - PA1PA2T.Z)


        ElseIf If(P_A1.Y = P_B1.Y, 1, 0) = BinaryResources.GetInt(1) Or If(P_A2.Y = P_B2.Y, 1, 0) = BinaryResources.GetInt(1) Then

            mu = (P_A1.Y - P_B1.Y - PB1PB2T.Y * x_nC) / (PB1PB2T.Y * lambdaC - PA1PA2T.Y)
        Else
            Return Nothing
        End If

        Dim X As Double = mu * PA1PA2T.X + P_A1.X
        Dim Y As Double = mu * PA1PA2T.Y + P_A1.Y
        Dim Z As Double = mu * PA1PA2T.Z + P_A1.Z


        'Check whether X belongs to the Lines Limits
        If If(Not ((X - P_A1.X) * (X - P_A2.X) <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) And If(Not ((Y - P_A1.Y) * (Y - P_A2.Y) <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) And
        If(Not ((X - P_B1.X) * (X - P_B2.X) <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) And If(Not ((Y - P_B1.Y) * (Y - P_B2.Y) <= BinaryResources.GetDouble(8)), 1, 0) = BinaryResources.GetInt(1) Then

            Return New surfacePoint(BinaryResources.GetInt(1), X, Y, Z)
        Else
            Return Nothing
        End If
    End Function


    ''' <summary>
    ''' Adds vertical wall triangles where the upper triangle tr1 has an edge lying exactly on a
    ''' model side, joining that edge to the matching edge of tr2 below. Equal heights at one end of
    ''' the edge make the wall a single triangle, otherwise two. Example: on Xmin with corners 1 and
    ''' 2 at Z 10 and 9 above and 4 and 9 below, the corner-2 heights match, so one triangle tr1.P1,
    ''' tr2.P1, tr2.P2 is added.
    ''' </summary>
    Sub CheckVolumeBoundary(ByRef triangles As List(Of surfaceTriangle), ByRef tr1 As surfaceTriangle, ByRef tr2 As surfaceTriangle)

        ' Within one side the ElseIf chain takes only the first of the three edges found on it,
        ' but the four sides are tested independently, so a corner triangle can get walls on both
        ' an X side and a Y side.
        If tr1.Point1.X = _ModelXmin And tr1.Point2.X = _ModelXmin Then

            If tr1.Point1.Z = tr2.Point1.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point2, tr2.Point2))
            ElseIf tr1.Point2.Z = tr2.Point2.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point2))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point2, tr2.Point2))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point2))
            End If
        ElseIf tr1.Point1.X = _ModelXmin And tr1.Point3.X = _ModelXmin Then

            If tr1.Point1.Z = tr2.Point1.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point3, tr2.Point3))
            ElseIf tr1.Point3.Z = tr2.Point3.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point3))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point3, tr2.Point3))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point3))
            End If
        ElseIf tr1.Point2.X = _ModelXmin And tr1.Point3.X = _ModelXmin Then

            If tr1.Point2.Z = tr2.Point2.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr1.Point3, tr2.Point3))
            ElseIf tr1.Point3.Z = tr2.Point3.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr2.Point2, tr2.Point3))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr1.Point3, tr2.Point3))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr2.Point2, tr2.Point3))
            End If
        End If

        If tr1.Point1.X = _ModelXmax And tr1.Point2.X = _ModelXmax Then

            If tr1.Point1.Z = tr2.Point1.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point2, tr2.Point2))
            ElseIf tr1.Point2.Z = tr2.Point2.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point2))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point2, tr2.Point2))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point2))
            End If
        ElseIf tr1.Point1.X = _ModelXmax And tr1.Point3.X = _ModelXmax Then

            If tr1.Point1.Z = tr2.Point1.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point3, tr2.Point3))
            ElseIf tr1.Point3.Z = tr2.Point3.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point3))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point3, tr2.Point3))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point3))
            End If
        ElseIf tr1.Point2.X = _ModelXmax And tr1.Point3.X = _ModelXmax Then

            If tr1.Point2.Z = tr2.Point2.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr1.Point3, tr2.Point3))
            ElseIf tr1.Point3.Z = tr2.Point3.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr2.Point2, tr2.Point3))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr1.Point3, tr2.Point3))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr2.Point2, tr2.Point3))
            End If
        End If

        'check y max and min
        If tr1.Point1.Y = _ModelYmin And tr1.Point2.Y = _ModelYmin Then

            If tr1.Point1.Z = tr2.Point1.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point2, tr2.Point2))
            ElseIf tr1.Point2.Z = tr2.Point2.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point2))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point2, tr2.Point2))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point2))
            End If
        ElseIf tr1.Point1.Y = _ModelYmin And tr1.Point3.Y = _ModelYmin Then

            If tr1.Point1.Z = tr2.Point1.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point3, tr2.Point3))
            ElseIf tr1.Point3.Z = tr2.Point3.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point3))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point3, tr2.Point3))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point3))
            End If
        ElseIf tr1.Point2.Y = _ModelYmin And tr1.Point3.Y = _ModelYmin Then

            If tr1.Point2.Z = tr2.Point2.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr1.Point3, tr2.Point3))
            ElseIf tr1.Point3.Z = tr2.Point3.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr2.Point2, tr2.Point3))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr1.Point3, tr2.Point3))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr2.Point2, tr2.Point3))
            End If
        End If
        If tr1.Point1.Y = _ModelYmax And tr1.Point2.Y = _ModelYmax Then

            If tr1.Point1.Z = tr2.Point1.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point2, tr2.Point2))
            ElseIf tr1.Point2.Z = tr2.Point2.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point2))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point2, tr2.Point2))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point2))
            End If
        ElseIf tr1.Point1.Y = _ModelYmax And tr1.Point3.Y = _ModelYmax Then

            If tr1.Point1.Z = tr2.Point1.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point3, tr2.Point3))
            ElseIf tr1.Point3.Z = tr2.Point3.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point3))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr1.Point3, tr2.Point3))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point1, tr2.Point1, tr2.Point3))
            End If
        ElseIf tr1.Point2.Y = _ModelYmax And tr1.Point3.Y = _ModelYmax Then

            If tr1.Point2.Z = tr2.Point2.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr1.Point3, tr2.Point3))
            ElseIf tr1.Point3.Z = tr2.Point3.Z Then
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr2.Point2, tr2.Point3))
            Else
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr1.Point3, tr2.Point3))
                triangles.Add(New surfaceTriangle(BinaryResources.GetInt(1), tr1.Point2, tr2.Point2, tr2.Point3))
            End If
        End If

    End Sub

    ''' <summary>
    ''' Collects, for every soil that appears in any boring, points at the boring position with the
    ''' elevation of the next layer entry down, which is the bottom of that soil in the boring, then
    ''' writes them out. Soil indices are used directly as array positions, so a SoilTypeIndex
    ''' outside the Sleeves range throws IndexOutOfRangeException.
    ''' </summary>
    Friend Sub ExportBoringForGEMPY()

        Dim boolarray(_geoModel.Sleeves.Count - BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As Boolean
        For i As Integer = BinaryResources.GetInt(1) To _boreholes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            For j As Integer = BinaryResources.GetInt(1) To _boreholes(i).Layers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                boolarray(_boreholes(i).Layers(j).SoilTypeIndex) = CBool(BinaryResources.GetInt(0))
            Next
        Next
        ' A point list is allocated only for soils flagged as present, so soils that are not
        ' flagged leave Nothing in coordinates and are skipped by every later loop through the
        ' same flag.
        Dim coordinates() As List(Of point3d) = New List(Of point3d)(boolarray.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1) {}
        For i As Integer = BinaryResources.GetInt(0) To _geoModel.Sleeves.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            If boolarray(i) Then coordinates(i) = New List(Of point3d)
        Next

        For i As Integer = BinaryResources.GetInt(0) To _boreholes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            ' The inner loop stops short of the last entries by a stored offset because each point
            ' reads the EL of the following layer entry.
            For j As Integer = BinaryResources.GetInt(0) To _boreholes(i).Layers.Count - BinaryResources.GetInt(3) Step BinaryResources.GetInt(0)
                Dim id As Integer = _boreholes(i).Layers(j).SoilTypeIndex
                If boolarray(id) Then coordinates(id).Add(New point3d(_boreholes(i).X, _boreholes(i).Y, _boreholes(i).Layers(j + BinaryResources.GetInt(0)).EL, BinaryResources.GetInt(1)))
            Next
        Next

        outputGEMPY(coordinates, boolarray)

    End Sub

    ''' <summary>
    ''' Writes a comma-separated file named interfaces.dat in the application startup folder,
    ''' overwriting any existing one: a header with one extra column per included soil, then one row
    ''' per point with an empty id, X, Y, Z, the soil index and an empty value field. Numbers are
    ''' converted with the current culture's formatting through string concatenation.
    ''' </summary>
    Sub outputGEMPY(ByVal SurfaceBottomPoints() As List(Of point3d), ByRef SoilsIncluded() As Boolean)
        Using sw As StreamWriter = New StreamWriter(Application.StartupPath & Convert.ToString("\interfaces.dat"))
            Dim Stritle As String = "id,X,Y,Z,formation"
            For j As Integer = BinaryResources.GetInt(0) To _geoModel.Sleeves.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If SoilsIncluded(j) Then Stritle = Stritle & "," & j & TextDecoder.Decode("", 63068)
            Next
            Stritle &= ",value"
            sw.WriteLine(Stritle)
            ' Rows are emitted only for soils flagged in SoilsIncluded, which are exactly those
            ' that received a list in ExportBoringForGEMPY.
            For i As Integer = BinaryResources.GetInt(0) To SurfaceBottomPoints.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                If SoilsIncluded(i) Then
                    For j As Integer = BinaryResources.GetInt(1) To SurfaceBottomPoints(i).Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                        sw.WriteLine("," & SurfaceBottomPoints(i)(j).x & "," & SurfaceBottomPoints(i)(j).y & "," & SurfaceBottomPoints(i)(j).z & "," & i & ",")
                    Next
                End If
            Next
            ' Opens the written file with the shell's default handler for its extension; this call
            ' sits inside the Using block, before the writer is disposed.
            System.Diagnostics.Process.Start(Application.StartupPath & Convert.ToString("\interfaces.dat"))
        End Using
    End Sub


    ''' <summary>
    ''' Pushes each layer's soil colour to its graphics, along with a flag that is True when the
    ''' resurfacing setting selects the bicubic path, so which surface the layer shows follows the
    ''' same setting used by redefineSurface.
    ''' </summary>
    Sub updategraphics()
        For Each layer As layerGEO3D In Layers

            layer.updateGraphics(_geoModel.Sleeves(layer.Soilindex).Color, _RestructureMethod = BinaryResources.GetInt(0))
        Next
    End Sub

    ''' <summary>
    ''' Draws layer surfaces first, then the boring intervals over them.
    ''' </summary>
    Sub rendergraphics()
        For Each layer As layerGEO3D In Layers
            layer.renderGraphics()

        Next
        renderBorings()
    End Sub
    ''' <summary>
    ''' Draws each boring as stacked vertical segments, one per layer entry, from that entry's EL
    ''' down to the next entry's EL, coloured by its soil's Sleeves colour; the last entry has no
    ''' entry below it and runs down to _ModelZmin.
    ''' </summary>
    Sub renderBorings()
        For i As Integer = BinaryResources.GetInt(0) To _boreholes.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
            For j As Integer = BinaryResources.GetInt(0) To _boreholes(i).Layers.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                Dim Obj As New GraphicsObjectInt

                Dim zz1 As Double = BinaryResources.GetDouble(9)
                Dim zz2 As Double = BinaryResources.GetDouble(8)
                Dim Circle As New Gr3D_Circle(zz1, zz2, _geoModel.Sleeves(_boreholes(i).Layers(j).SoilTypeIndex).Color)
                Dim ZZ As Double = _ModelZmin
                ' Only entries with a following entry take its EL; the last keeps the _ModelZmin
                ' default set just above.
                If j < _boreholes(i).Layers.Count - BinaryResources.GetInt(0) Then
                    ZZ = _boreholes(i).Layers(j + BinaryResources.GetInt(0)).EL
                End If
                Obj = Circle.createGraphics(_boreholes(i).X, _boreholes(i).Y, _boreholes(i).Layers(j).EL, _boreholes(i).X, _boreholes(i).Y, ZZ)
                Obj.drawWire()
                Obj.drawGraphicsLight()
            Next
        Next
    End Sub


    ''' <summary>
    ''' Three passes, each finished for every layer before the next starts: build the cubic patches
    ''' over the given extents, interpolate points on the refined grid, then assemble each layer's
    ''' cubic triangles from those points.
    ''' </summary>
    Sub CalculateCubicTriangles(ByRef GeoLayers As List(Of layerGEO3D), ByRef NumOfSquares As Integer, ByRef Xmin As Double, ByRef Xmax As Double, ByRef Ymin As Double, ByRef Ymax As Double, ByRef NumberOfNewGrid As Integer)
        For Each layer As layerGEO3D In GeoLayers
            layer.CreateCubicPlains(Xmin, Xmax, Ymin, Ymax, NumOfSquares)
        Next

        'calculate each PointInterpolated
        CalculateForEachPoint(GeoLayers, BinaryResources.GetInt(15) * NumberOfNewGrid)
        'Create the triangles (Mesh)
        For Each layer As layerGEO3D In GeoLayers
            layer.CreateCubicTriangles()
        Next
    End Sub


    ''' <summary>
    ''' Asks every bicubic patch of every layer to generate triangles from a grid with the given
    ''' resolution; the patches come from CreateCubicPlains, so that must have run first.
    ''' </summary>
    Sub CalculateForEachPoint(ByRef GeoLayers As List(Of layerGEO3D), ByRef NumberOfNewGrid As Integer)
        For Each layer As layerGEO3D In GeoLayers

            For Each Instance As BycubicInterp_Rec In layer.CubicInterpolationPlains
                Instance.GenTrianglesfromGrid(NumberOfNewGrid)
            Next
        Next
    End Sub


End Class
