Partial Friend Module SectionModule

    Public Const ModeNone As Integer = 0
    Public Const ModeBottom As Integer = 1
    Public Const ModeCustom As Integer = 2

    Partial Public Class ReinforcementLayer
        ''' <summary>
        ''' IsCircular is the first value ToString writes and the first value FromString reads back.
        ''' The geometric values X1 to Y2, Radius, ang1 and ang2 follow it in the same order in
        ''' both.
        ''' </summary>
        Public IsCircular As Boolean
        Public Bar As SlabDesign.Rebar       'rebar
        Public Cover As Double          'cover
        ''' <summary>
        ''' ClearCover is not part of the ToString record. FromString sets it equal to Cover after
        ''' reading, so any separate clear-cover value does not survive a write and read.
        ''' </summary>
        Public ClearCover As Double
        Public nBars As Integer     'number of bars/face (-1, 0,1,2)
        Public cIsToOuter As Boolean  'True:  cover is to outside of rebar, false: it is to center of rebar
        Public X1 As Double
        Public Y1 As Double
        Public X2 As Double
        Public Y2 As Double
        Public Radius As Double
        Public ang1 As Double
        Public ang2 As Double
        ''' <summary>
        ''' Holds one of the Placement codes declared below, from 0 for unspecified to 6 for outer.
        ''' ToString writes it as the last value of the record.
        ''' </summary>
        Public Placement As Integer

        Public Const PlacementUnspecified As Integer = 0
        Public Const PlacementTop As Integer = 1
        Public Const PlacementBottom As Integer = 2
        Public Const PlacementLeft As Integer = 3
        Public Const PlacementRight As Integer = 4
        Public Const PlacementInner As Integer = 5
        Public Const PlacementOuter As Integer = 6

        Public LengthPrimary As Double
        Public LengthSecondary As Double

        ''' <summary>
        ''' Builds one delimited record of sixteen values in a fixed order. Each value is followed
        ''' by sep, except Placement, which is closed by "|". FromString in the other part of this
        ''' class reads the same sixteen values in the same order, so a value added or moved here
        ''' must be moved there too.
        ''' </summary>
        Public Function ToString(ByRef scaleFactor As Double, ByRef sep As String) As String
            Dim s As String
            s = Nothing
            s &= IsCircular & sep
            ' A bar with no name is renamed to "User" here, so calling ToString changes the
            ' layer's Bar as well as producing text.
            If Bar.Name = "" Then Bar.Name = "User"
            s &= Bar.Name & sep
            s &= Bar.SteelArea & sep
            s &= Bar.Diameter & sep
            s &= Bar.Standard & sep
            s &= Me.Cover & sep
            s &= Me.nBars & sep
            s &= Me.cIsToOuter & sep
            s &= X1 & sep   'x1
            s &= Y1 & sep   'y1
            s &= X2 & sep   'x2
            s &= Y2 & sep   'y2
            s &= Me.Radius & sep
            s &= ang1 & sep  'ang1
            s &= ang2 & sep  'ang2
            s &= Placement & "|"   'Placement
            Return s
        End Function   ' TO_STRING

    End Class

    ''' <summary>
    ''' Copies section a into b field by field. b's top and bottom arrays are first resized to a's
    ''' bounds by ConcElResetReinforcementLayers and then filled with clones. The left and right
    ''' arrays are rebuilt, or set to Nothing. User rebars, steel beams and prestress data go
    ''' through their own copy helpers. The layer counts read from a's arrays are also written back
    ''' into a.nLtop and a.nLbot.
    ''' </summary>
    Public Sub CopySections(ByVal a As ConcreteSection, ByRef b As ConcreteSection)
        Dim i As Integer

        b.TreatAsSlab = a.TreatAsSlab

        'find the number top face layers
        Dim nLtop As Integer, nLbot As Integer, nLleft As Integer, nLright As Integer
        ' GetUpperBound(0) gives the last index, so a face with three layers yields 2 and the copy
        ' loops below run from 0 to that value; an empty array yields -1.
        Try
            nLtop = a.RStop.GetUpperBound(0)
            nLbot = a.RSbot.GetUpperBound(0)
            nLleft = a.RSleft.GetUpperBound(0)
            nLright = a.RSright.GetUpperBound(0)
        Catch ex As Exception
            ' If any face array cannot be read, the top and bottom counts fall back to 0. a's own
            ' top and bottom arrays are resized to a single slot, with existing entries kept, so
            ' there is an element 0 to clone.
            nLtop = 0 : nLbot = 0
            ConcElResetReinforcementLayers(a, 0, 0)
        End Try

        ' a's stored counts are refreshed from its actual arrays before they are copied to b
        ' further down.
        a.nLtop = nLtop : a.nLbot = nLbot

        b.ClearanceType = a.ClearanceType

        ' The counts are passed ByRef, so the reset clamps them to at least 0, and the top and
        ' bottom copy loops then use the clamped values.
        Call ConcElResetReinforcementLayers(b, nLtop, nLbot)

        b.Name = a.Name
        b.Section = a.Section
        b.IsEnabled = a.IsEnabled
        b.Type = a.Type
        b.MyColor = a.MyColor
        b.ElasticModulus = a.ElasticModulus
        b.MomentOfInertiaX = a.MomentOfInertiaX
        b.InertiaY = a.InertiaY
        b.Area = a.Area
        b.FlangeThickness = a.FlangeThickness
        b.WebThickness = a.WebThickness
        b.FlangeWidth = a.FlangeWidth
        b.Height = a.Height
        b.Dinside = a.Dinside
        b.UseMultipleLayers = a.UseMultipleLayers
        b.nLtop = a.nLtop
        b.nLbot = a.nLbot
        b.Weight = a.Weight
        b.ConcreteStrength = a.ConcreteStrength
        b.ConcreteDesignStrength = a.ConcreteDesignStrength
        b.SteelYieldStrength = a.SteelYieldStrength
        b.DesignSteelYield = a.DesignSteelYield
        b.Fall = a.Fall
        b.Fmax = a.Fmax
        b.Mmax = a.Mmax
        b.ShearRebar = a.ShearRebar
        b.ShearSpacingVertical = a.ShearSpacingVertical
        b.Sh_crit = a.Sh_crit
        b.Sv_crit = a.Sv_crit
        b.ShearSpacingHorizontal = a.ShearSpacingHorizontal
        b.IsSpiral = a.IsSpiral
        b.omega = a.omega
        b.ConcMatIndex = a.ConcMatIndex
        b.RebarMatIndex = a.RebarMatIndex
        b.TimberMatIndex = a.TimberMatIndex
        b.N_stirrup_legs = a.N_stirrup_legs
        b.Alpha = a.Alpha
        b.Theta = a.Theta
        b.Shear_Spacing = a.Shear_Spacing
        b.Shear_Spacing_Critical = a.Shear_Spacing_Critical

        ' Each layer is cloned rather than shared, so later edits to b's layers do not reach a.
        For i = 0 To nLtop
            b.RStop(i) = a.RStop(i).clone
        Next
        For i = 0 To nLbot
            b.RSbot(i) = a.RSbot(i).clone
        Next

        ' Left and right faces are optional: an upper bound below 0, as from an empty array,
        ' leaves b with Nothing instead of an empty array.
        If nLleft >= 0 Then
            ReDim b.RSleft(nLleft)
            For i = 0 To nLleft
                b.RSleft(i) = a.RSleft(i).clone
            Next
        Else
            b.RSleft = Nothing
        End If

        If nLright >= 0 Then
            ReDim b.RSright(nLright)
            For i = 0 To nLright
                b.RSright(i) = a.RSright(i).clone
            Next
        Else
            b.RSright = Nothing
        End If

        'make user rebars
        b.UseUserRebars = a.UseUserRebars
        ' b's list is cleared before refilling, so old entries are dropped, not duplicated. If a
        ' has no list, b keeps an empty one.
        b.UserRebars.Clear()
        If Not a.UserRebars Is Nothing Then
            Dim n As Integer = a.UserRebars.Count - 1
            b.UserRebars.Clear()
            For i = 0 To n
                b.UserRebars.Add(copyReinforcmentLayer(a.UserRebars(i)))
            Next
        End If

        b.Tsection_DefineSideBars = a.Tsection_DefineSideBars
        b.Tsection_HasInnerFlangeReinf = a.Tsection_HasInnerFlangeReinf
        b.Tsection_InnerFlange = a.Tsection_InnerFlange
        b.Tsection_RBside = a.Tsection_RBside
        b.Tsection_RBspace = a.Tsection_RBspace
        b.Tsection_UseWeb2ndLayer = a.Tsection_UseWeb2ndLayer
        b.Tsection_Web2ndLayer = a.Tsection_Web2ndLayer

        b.SteelSecHasConc = a.SteelSecHasConc
        b.HasSteelBeams = a.HasSteelBeams
        ' b's beams are cleared here and refilled below from a, with copyPositionedSteelBeam
        ' making each copy.
        b.SteelBeams.Clear()

        b.UseGFRP = a.UseGFRP
        b.GFRPmatIndex = a.GFRPmatIndex


        'copy positioned steel beams
        If a.SteelBeams.Count > 0 Then
            For i = 0 To a.SteelBeams.Count - 1
                Dim PSB As PositionedSteelBeam = SteelBeamHelpers.copyPositionedSteelBeam(a.SteelBeams(i))
                b.SteelBeams.Add(PSB)
            Next
        End If

        'copy loading definitions
        Call a.Prestress.Copy(b.Prestress)

    End Sub

    ''' <summary>
    ''' Guarantees that c's top and bottom arrays each have at least one slot. Negative counts, such
    ''' as -1 from an empty array, are raised to 0 and written back to the caller's variables. ReDim
    ''' Preserve keeps existing layers up to the new bound, so a count of 2 on an array with upper
    ''' bound 4 drops the last two layers.
    ''' </summary>
    Public Sub ConcElResetReinforcementLayers(ByRef c As ConcreteSection, ByRef nLtop As Integer, ByRef nLbot As Integer)
        nLtop = Math.Max(nLtop, 0)
        nLbot = Math.Max(nLbot, 0)

        ReDim Preserve c.RStop(nLtop)  'BM bars, top steel/ bottom concrete
        ReDim Preserve c.RSbot(nLbot)  'BM bars, bot steel/ top concrete
    End Sub

    ''' <summary>
    ''' Reads bar data from the child elements of asecXML into layer 0 of each face and into c's
    ''' shear and stirrup settings. Element names are matched exactly, and any other element is
    ''' ignored. Nothing here creates layers, so every face array touched must already hold element
    ''' 0.
    ''' </summary>
    Public Sub ReadSectionRebarsXML(ByRef asecXML As System.Xml.XmlNode, ByRef c As ConcreteSection)

        'declare locals
        Dim layerXML As Xml.XmlNode

        Dim i As Integer

        For Each layerXML In asecXML.ChildNodes
            Select Case layerXML.LocalName
                ' The bar counts go into Position2, which Slab_LongArea and the grid treat as the
                ' number of bars in the layer. All four count elements are looked for among the
                ' children of this one element. InnerText is converted to Integer implicitly, so
                ' non-numeric text raises an exception that this method does not catch.
                Case "NumOfStopStrips"
                    For i = 0 To layerXML.ChildNodes.Count - 1
                        Select Case layerXML.ChildNodes(i).LocalName
                            Case "NumOfBars"
                                Dim NumOfBars As Integer
                                NumOfBars = layerXML.ChildNodes(i).InnerText
                                c.RStop(0).Position2 = NumOfBars
                            Case "NumOfBotStrips"
                                Dim NumOfBars As Integer
                                NumOfBars = layerXML.ChildNodes(i).InnerText
                                c.RSbot(0).Position2 = NumOfBars
                            Case "NumOfLeftStrips"
                                Dim NumOfBars As Integer
                                NumOfBars = layerXML.ChildNodes(i).InnerText
                                c.RSleft(0).Position2 = NumOfBars
                            Case "NumOfRightStrips"
                                Dim NumOfBars As Integer
                                NumOfBars = layerXML.ChildNodes(i).InnerText
                                c.RSright(0).Position2 = NumOfBars
                            Case Else
                        End Select
                    Next
                ' ReadRebarsXML receives the Bar field of layer 0 ByRef and fills it in place.
                Case "ReinforcementLayers_TopStrip" : Call ReadRebarsXML(layerXML, c.RStop(0).Bar)
                Case "ReinforcementLayers_BottomStrip" : Call ReadRebarsXML(layerXML, c.RSbot(0).Bar)
                Case "ReinforcementLayers_LeftStrip" : Call ReadRebarsXML(layerXML, c.RSleft(0).Bar)
                Case "ReinforcementLayers_RightStrip" : Call ReadRebarsXML(layerXML, c.RSright(0).Bar)
                Case "AvReinforcementLayers" : Call ReadRebarsXML(layerXML, c.ShearRebar)
                Case "N_stirrup_legs" : c.N_stirrup_legs = layerXML.InnerText
                Case "UserBarSettings" : Call c.ReadUserBarSettingsXML(layerXML)
                Case Else
            End Select    'layer options
        Next
    End Sub  'end readSectionRebarsxml


    ''' <summary>
    ''' Finds the moment capacity at the axial load Allowable_N. Inter_ClosedPath_Y gets the
    ''' envelope in a.AxialLoads and a.BarDiametersY together with Allowable_N and returns ym1 and
    ''' ym2. ym2 becomes the positive and ym1 the negative allowable moment. If the helper finds
    ''' nothing or throws, both moments are 0 and the magnitude step below is skipped.
    ''' </summary>
    Public Sub DetermineAllowableMomentsFromEnvelope(ByRef a As ConcreteSection, _
                                                     ByRef Allowable_M_posi As Double, _
                                                     ByRef Allowable_M_neg As Double, _
                                                     ByRef Allowable_N As Double, _
                                                     ByRef VectorIndicatorIsPositive As Boolean)

        Dim ym1 As Double     'Y Moment (+)
        Dim ym2 As Double     'Y Moment (-)
        Dim found As Boolean  'Clsoed Path Yaxis = found & closed

        Try
            found = GeometryHelpers.Inter_ClosedPath_Y(a.AxialLoads, a.BarDiametersY, _
                                       ym1, ym2, Allowable_N)
            If found Then
                Allowable_M_posi = ym2
                Allowable_M_neg = ym1
            Else
                Allowable_M_posi = 0
                Allowable_M_neg = 0
            End If   'found
        Catch ex As Exception
            Allowable_M_posi = 0
            Allowable_M_neg = 0
        End Try   'try to find it

        ' With VectorIndicatorIsPositive both results become magnitudes, for example ym1 = -120
        ' and ym2 = 95 give a positive moment of 95 and a negative one of 120.
        If VectorIndicatorIsPositive And found Then
            Allowable_M_posi = Math.Abs(Allowable_M_posi)
            Allowable_M_neg = Math.Abs(Allowable_M_neg)
        End If

    End Sub


    ''' <param name="Allowable_N_Tension">has negative value</param>
    Public Sub DetermineAllowableAxialLoadFromEnvelope(ByRef a As ConcreteSection, _
                                                       ByRef Allowable_N_Tension As Double, _
                                                       ByRef Allowable_N_Compression As Double, _
                                                       ByRef Allowable_m As Double, _
                                                       ByRef VectorIndicatorIsPositive As Boolean)

        ' Counterpart for a given moment. Inter_ClosedPath_X gets the same envelope arrays and
        ' Allowable_m and returns xf1 as the tension and xf2 as the compression capacity. Both are
        ' 0 when nothing is found or the helper throws.
        Dim xf1 As Double
        Dim xf2 As Double
        Dim found As Boolean

        Try
            found = GeometryHelpers.Inter_ClosedPath_X(a.AxialLoads, a.BarDiametersY, _
                                       xf1, xf2, Allowable_m)
            If found Then
                Allowable_N_Compression = xf2
                Allowable_N_Tension = xf1
            Else
                Allowable_N_Tension = 0
                Allowable_N_Compression = 0
            End If
        Catch ex As Exception
            Allowable_N_Tension = 0
            Allowable_N_Compression = 0
        End Try

        ' Tension is documented as negative; with VectorIndicatorIsPositive it becomes a
        ' magnitude, so -300 is reported as 300.
        If VectorIndicatorIsPositive And found Then
            Allowable_N_Tension = Math.Abs(Allowable_N_Tension)
            Allowable_N_Compression = Math.Abs(Allowable_N_Compression)
        End If

    End Sub


    ''' <summary>
    ''' Intersects the envelope with the direction of the load point (M_Vect, N_Vect), using
    ''' reference point (0, 0). The envelope is copied into xp and yp and passed with that angle to
    ''' Path_Vector_Intesect. Its two results go to Allowable_N_pos and Allowable_N_neg. Only when
    ''' VectorIndicatorIsPositive is set and the first search succeeded does a second search fill
    ''' Allowable_M_pos and Allowable_M_neg; otherwise those keep the caller's values.
    ''' </summary>
    Public Sub DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(ByRef a As ConcreteSection, _
                                                                          ByRef Allowable_N_neg As Double, _
                                                                          ByRef Allowable_N_pos As Double, _
                                                                          ByRef Allowable_M_neg As Double, _
                                                                          ByRef Allowable_M_pos As Double, _
                                                                          ByRef M_Vect As Double, _
                                                                          ByRef N_Vect As Double, _
                                                                          ByRef VectorIndicatorIsPositive As Boolean)

        Dim found As Boolean, th As Double
        Dim nInt As Double, mInt As Double
        Dim xp(), yp() As Double
        Try
            Dim n As Integer
            ' yp is indexed up to the bound of AxialLoads, so both envelope arrays must have the
            ' same length. A missing envelope throws here and leads to the zero results.
            n = a.AxialLoads.GetUpperBound(0)
            ReDim xp(n), yp(n)
            For i As Integer = 0 To n
                xp(i) = a.AxialLoads(i)
                yp(i) = a.BarDiametersY(i)
            Next

            th = GeometryHelpers.FindAnglefromX(M_Vect, N_Vect, 0, 0)  'find the angle of the vector
            found = GeometryHelpers.Path_Vector_Intesect(xp, yp, nInt, mInt, th, 0, 0)
            If found Then
                Allowable_N_pos = nInt
                Allowable_N_neg = mInt
            Else
                Allowable_N_neg = 0
                Allowable_N_pos = 0
            End If     'found
        Catch ex As Exception
            Allowable_N_neg = 0
            Allowable_N_pos = 0
        End Try     'try to find it

        'find the + increments
        If VectorIndicatorIsPositive And found Then
            ' Adding pi reverses the direction, for example 0.5 rad becomes about 3.64 rad, so the
            ' second search runs on the opposite side of the origin.
            th += Math.PI
            Try
                found = GeometryHelpers.Path_Vector_Intesect(xp, yp, _
                                             nInt, mInt, th, 0, 0)
                If found Then
                    Allowable_M_pos = nInt
                    Allowable_M_neg = mInt
                Else
                    Allowable_M_neg = 0
                    Allowable_M_pos = 0
                End If
            Catch ex As Exception
                Allowable_M_neg = 0
                Allowable_M_pos = 0
            End Try     'try to find it
        End If   'VectorIndicatorIsPositive and found

    End Sub

    ''' <summary>
    ''' Writes one grid row per section in LayerSet, with X(j) in column 0 and the section's bar
    ''' data from column 1 on. With addnew the grid is emptied and rows start at 0. Otherwise new
    ''' rows follow the existing ones, so 3 existing rows and 2 sections fill rows 3 and 4. X needs
    ''' at least as many entries as LayerSet. Any exception ends the filling silently, which can
    ''' leave added rows partly filled.
    ''' </summary>
    Public Sub UpdateMultipleSlabsGrid(ByRef DG As DataGridView, _
                                       ByRef LayerSet() As ConcreteSection, _
                                       ByRef X() As Double, _
                                       ByRef addnew As Boolean)
        Dim k As Integer
        Dim n As Integer, i As Integer, j As Integer

        If addnew Then
            Try
                DG.Rows.Clear()
                n = -1
            Catch ex As Exception
                n = -1
            End Try

        Else
            Try
                n = DG.Rows.Count - 1
            Catch ex As Exception
                n = -1
            End Try
        End If

        Try
            k = LayerSet.GetUpperBound(0)
            For j = 0 To k
                ' All rows are added first so that the row indices computed in the next loop
                ' already exist.
                Call DG.Rows.Add()
            Next
            For j = 0 To k
                i = n + j + 1
                DG.Item(0, i).Value = X(j)
                Call UpdateDataGridRowFromSlab(DG, i, LayerSet(j), 1)
            Next
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Fills 14 consecutive cells of row r starting at column c. For layer 0 of the top face and
    ''' then the bottom face it writes the bar name, bar count, steel area and centre coordinate. It
    ''' then writes a 0/1 shear flag, the shear bar name and area, the horizontal and vertical
    ''' spacing, and a 0/1 multiple-layers flag. Column order here must match the grid's columns.
    ''' </summary>
    Public Sub UpdateDataGridRowFromSlab(ByRef DG As DataGridView, _
                                         ByRef r As Integer, _
                                         ByRef WL As ConcreteSection, _
                                         ByRef c As Integer)
        Dim j As Integer = c
        DG.Item(j, r).Value = WL.RStop(0).Bar.Name
        j += 1
        DG.Item(j, r).Value = WL.RStop(0).Position2.ToString
        j += 1
        DG.Item(j, r).Value = WL.RStop(0).SteelArea.ToString
        j += 1
        DG.Item(j, r).Value = WL.RStop(0).CentreCoord.ToString
        j += 1
        DG.Item(j, r).Value = WL.RSbot(0).Bar.Name
        j += 1
        DG.Item(j, r).Value = WL.RSbot(0).Position2.ToString
        j += 1
        DG.Item(j, r).Value = WL.RSbot(0).SteelArea.ToString
        j += 1
        DG.Item(j, r).Value = WL.RSbot(0).CentreCoord.ToString
        j += 1
        ' Shear reinforcement counts as present when its bar has a non-zero area.
        If WL.ShearRebar.SteelArea = 0 Then
            DG.Item(j, r).Value = 0
        Else
            DG.Item(j, r).Value = 1
        End If
        j += 1
        DG.Item(j, r).Value = WL.ShearRebar.Name
        j += 1
        DG.Item(j, r).Value = WL.ShearRebar.SteelArea.ToString
        j += 1
        DG.Item(j, r).Value = WL.ShearSpacingHorizontal.ToString
        j += 1
        DG.Item(j, r).Value = WL.ShearSpacingVertical.ToString
        j += 1
        If WL.UseMultipleLayers Then
            DG.Item(j, r).Value = 1
        Else
            DG.Item(j, r).Value = 0
        End If

    End Sub

    ''' <summary>
    ''' Returns the longitudinal area (the top/one side only for MP tension members)
    ''' </summary>
    Public Function Slab_LongArea(ByRef a As ConcreteSection, _
                                  ByRef one_side_only As Boolean) As Double
        ' Each layer adds its bar area times Position2, the bar count. Two top layers of 5 bars of
        ' 200 and 4 bars of 100 give 1400. With one_side_only only the top face counts. If reading
        ' a face throws, the top keeps its partial sum while the bottom is reset to 0.
        Dim Atop As Double, Abot As Double 'total top bot steel 
        Dim i As Integer

        'find the top area
        Try
            For i = 0 To a.RStop.GetUpperBound(0)
                Atop += (a.RStop(i).Bar.SteelArea * a.RStop(i).Position2)
            Next
        Catch ex As Exception
        End Try

        If Not one_side_only Then
            Try
                For i = 0 To a.RSbot.GetUpperBound(0)
                    Abot += (a.RSbot(i).Bar.SteelArea * a.RSbot(i).Position2)
                Next
            Catch ex As Exception
                Abot = 0
            End Try
        End If

        Slab_LongArea = Abot + Atop

    End Function

    ''' <summary>
    ''' Lists each top layer and, unless one_side_only is set, each bottom layer with its bar count
    ''' and bar name. Strips are numbered from 1, and each entry is preceded by lbreak, so the text
    ''' starts with a break. With no readable layers the result is Nothing.
    ''' </summary>
    Public Function Slab_ReturnReinforcementString(ByRef a As ConcreteSection, _
                                                   ByRef lbreak As String, _
                                                   ByRef one_side_only As Boolean) As String
        Dim s As String
        Dim i As Integer
        'find the top area
        Try
            For i = 0 To a.RStop.GetUpperBound(0)
                s = s & lbreak & "Top Strip #" & i + 1 & " No. Bars = " & a.RStop(i).Position2 & " " & a.RStop(i).Bar.Name & ""
            Next
        Catch ex As Exception
        End Try

        If Not one_side_only Then
            Try
                For i = 0 To a.RSbot.GetUpperBound(0)
                    s = s & lbreak & "Bot Strip #" & i + 1 & " No. Bars = " & a.RSbot(i).Position2 & " " & a.RSbot(i).Bar.Name & ""
                Next
            Catch ex As Exception
            End Try
        End If

        Slab_ReturnReinforcementString = s
    End Function

    ''' <summary>
    ''' Sets a rectangular section from a code made of two leading characters, a height, "X" and a
    ''' width: "W-12X8" gives height text 12 and width text 8. Each value is scaled by
    ''' MaterialTable(0).Dx, or MaterialTable(1).Dx when the code does not start with "W", over the
    ''' Dx of the current unit system's entry, then rounded to 2 decimals. Because re is ByRef, the
    ''' caller's string is upper-cased.
    ''' </summary>
    Public Function Slab_GetFromREString_RC(ByRef this As ConcreteSection, _
                               ByRef re As String, _
                               ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)

        Try
            re = re.ToUpper
            If re.StartsWith("W") Then
                Dim i As Integer, S_Height As String
                ' The search starts at index 1, so a leading X is never taken as the separator.
                ' With no X at all, IndexOf gives -1 and Substring throws into the empty Catch,
                ' leaving any fields already set.
                i = re.IndexOf("X", 1)
                S_Height = re.Substring(2, i - 2)
                this.Height = Math.Round(CDbl(S_Height) * MaterialTable(0).Dx / _
                                    MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).Dx, 2)
                S_Height = re.Substring(i + 1, re.Length - i - 1)
                this.FlangeWidth = Math.Round(CDbl(S_Height) * MaterialTable(0).Dx / _
                                     MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).Dx, 2)
                this.WebThickness = this.FlangeWidth

                ' Rectangle formulas with width b and height h: for h = 12 and b = 8 after
                ' scaling, Area is 96 and I = 8 × 1728 / 12 = 1152. Web thickness is set equal to
                ' the width.
                this.Area = this.FlangeWidth * this.Height
                this.MomentOfInertiaX = this.FlangeWidth * this.Height ^ 3 / 12.0

            Else
                Dim i As Integer, S_Height As String
                i = re.IndexOf("X", 1)
                S_Height = re.Substring(2, i - 2)
                this.Height = Math.Round(CDbl(S_Height) * MaterialTable(1).Dx / _
                                    MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).Dx, 2)
                S_Height = re.Substring(i + 1, re.Length - i - 1)
                this.FlangeWidth = Math.Round(CDbl(S_Height) * MaterialTable(1).Dx / _
                                     MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).Dx, 2)
                this.WebThickness = this.FlangeWidth

                this.Area = this.FlangeWidth * this.Height
                this.MomentOfInertiaX = this.FlangeWidth * this.Height ^ 3 / 12.0
            End If

        Catch ex As Exception
        End Try
    End Function

End Module
