Partial Module SectionModule
    Partial Public Class ConcreteSection
        'A basic template cross-section
        '


        'Material Properties
        '

        'Dimensions
        '

        'Section Limit Controled Parameters

        'Spiral Parameters
        '

#Region "User Rebars Definition"
#End Region


#Region "T-sections side bar definition"
#End Region


        ''' <summary>
        ''' Sums the longitudinal steel area as bar count times bar area. A section with prestress
        ''' type 1 returns BinaryResources.GetDouble(8) at once. With UseUserRebars set, only the
        ''' user layers count, as nBars times the layer's bar area. Otherwise the top groups always
        ''' count, and the bottom and side groups count unless Type equals one of three codes read
        ''' from BinaryResources.
        ''' </summary>
        Public Function ReturnTotalLongBarArea() As Double
            If PrestressType() = 1 Then
                Return BinaryResources.GetDouble(8)
            End If

            Dim Sum As Double = 0
            Dim k As Integer
            If UseUserRebars Then
                For Each UR As ReinforcementLayer In UserRebars
                    Sum += UR.nBars * UR.Bar.SteelArea
                Next
                Return Sum
            End If
            If Not Me.RStop Is Nothing Then
                For k = 0 To RStop.GetUpperBound(0)
                    ' Position2 serves as the number of bars in a group. For example, 4 top bars
                    ' of area 200 plus 3 bottom bars of area 300 give 800 + 900 = 1700.
                    Sum += Me.RStop(k).Position2 * Me.RStop(k).Bar.SteelArea
                Next
            End If
            ' For the three excluded types only the top groups are summed, so bars left in the
            ' other arrays add nothing.
            If Me.Type <> BinaryResources.GetInt(15) AndAlso Me.Type <> BinaryResources.GetInt(18) AndAlso Me.Type <> BinaryResources.GetInt(19) Then
                If Not Me.RSbot Is Nothing Then
                    For k = 0 To RSbot.GetUpperBound(0)
                        Sum += Me.RSbot(k).Position2 * Me.RSbot(k).Bar.SteelArea
                    Next
                End If
                If Not Me.RSleft Is Nothing Then
                    For k = 0 To RSleft.GetUpperBound(0)
                        Sum += Me.RSleft(k).Position2 * Me.RSleft(k).Bar.SteelArea
                    Next
                End If
                If Not Me.RSright Is Nothing Then
                    For k = 0 To RSright.GetUpperBound(0)
                        Sum += Me.RSright(k).Position2 * Me.RSright(k).Bar.SteelArea
                    Next
                End If
            End If
            ReturnTotalLongBarArea = Sum
        End Function
        ''' <summary>
        ''' Returns the bar with the largest diameter, searching the same groups
        ''' ReturnTotalLongBarArea sums. With UseUserRebars set it checks only the user layers.
        ''' Otherwise it checks the top groups and, unless Type is one of the three excluded codes,
        ''' the bottom and side groups as well.
        ''' </summary>
        Public Function ReturnMaxBar() As SlabDesign.Rebar
            Dim MaxBar As SlabDesign.Rebar
            Dim k As Integer
            If UseUserRebars Then
                For Each UR As ReinforcementLayer In UserRebars
                    ' A bar replaces MaxBar only when it is strictly larger, so on a tie the first
                    ' bar met is kept. If no bar is larger, MaxBar's default value is what gets
                    ' returned.
                    If UR.Bar.Diameter > MaxBar.Diameter Then MaxBar = UR.Bar
                Next
            Else
                If Not Me.RStop Is Nothing Then
                    For k = 0 To RStop.GetUpperBound(0)
                        If Me.RStop(k).Bar.Diameter > MaxBar.Diameter Then MaxBar = Me.RStop(k).Bar
                    Next
                End If
                If Me.Type <> BinaryResources.GetInt(15) AndAlso Me.Type <> BinaryResources.GetInt(18) AndAlso Me.Type <> BinaryResources.GetInt(19) Then
                    If Not Me.RSbot Is Nothing Then
                        For k = 0 To RSbot.GetUpperBound(0)
                            If Me.RSbot(k).Bar.Diameter > MaxBar.Diameter Then MaxBar = Me.RSbot(k).Bar
                        Next
                    End If
                    If Not Me.RSleft Is Nothing Then
                        For k = 0 To RSleft.GetUpperBound(0)
                            If Me.RSleft(k).Bar.Diameter > MaxBar.Diameter Then MaxBar = Me.RSleft(k).Bar
                        Next
                    End If
                    If Not Me.RSright Is Nothing Then
                        For k = 0 To RSright.GetUpperBound(0)
                            If Me.RSright(k).Bar.Diameter > MaxBar.Diameter Then MaxBar = Me.RSright(k).Bar
                        Next
                    End If
                End If
            End If
            ReturnMaxBar = MaxBar
        End Function

        ''' <summary>
        ''' Makes S2 a copy of this section. A Nothing S2 is replaced by a new type-0 section, and
        ''' the caller sees it because S2 is ByRef. S2's top and bottom arrays are sized first and
        ''' then filled with cloned groups. The side arrays, user layers, T-section settings, steel
        ''' beams and prestress follow.
        ''' </summary>
        Public Sub Copy(ByRef S2 As ConcreteSection)
            Dim k, i, j As Integer

            If S2 Is Nothing Then S2 = New ConcreteSection(0)
            S2.TreatAsSlab = Me.TreatAsSlab

            ' If the top or bottom array is Nothing, GetUpperBound throws. The catch then resets
            ' this section's own layers through ConcElResetReinforcementLayers with bounds 0 and
            ' 0, and copying goes on with both bounds at 0.
            Try
                i = Me.RStop.GetUpperBound(0)
                j = Me.RSbot.GetUpperBound(0)
            Catch ex As System.Exception
                i = 0
                j = 0
                SectionModule.ConcElResetReinforcementLayers(Me, 0, 0)

            End Try

            Dim iLeft, iRight As Integer

            ' A Nothing side array gives a bound of -1, which later sets the matching S2 array to
            ' Nothing instead of copying it.
            Try
                If Not Me.RSleft Is Nothing Then
                    iLeft = Me.RSleft.GetUpperBound(0)
                Else
                    iLeft = -1
                End If

                If Not Me.RSright Is Nothing Then
                    iRight = Me.RSright.GetUpperBound(0)
                Else
                    iRight = -1
                End If
            Catch ey As Exception

            End Try

            ' This section's nLtop and nLbot are overwritten with the real array bounds before
            ' they are copied. Both sections then agree with RStop and RSbot, which Matches
            ' depends on when it loops to those counts.
            Me.nLtop = i
            Me.nLbot = j
            ' Called with bounds i and j ahead of the loops that fill S2.RStop(0 To i) and
            ' S2.RSbot(0 To j).
            SectionModule.ConcElResetReinforcementLayers(S2, i, j)

            S2.Name = Me.Name
            S2.Section = Me.Section
            S2.ClearanceType = Me.ClearanceType

            ' Type, colour, section properties, strengths and limits come across through
            ' CopyBasicDimensions.
            Me.CopyBasicDimensions(S2)

            S2.UseMultipleLayers = Me.UseMultipleLayers

            S2.nLtop = Me.nLtop
            S2.nLbot = Me.nLbot

            S2.ShearRebar = Me.ShearRebar
            S2.ShearSpacingVertical = Me.ShearSpacingVertical
            S2.Sh_crit = Me.Sh_crit
            S2.Sv_crit = Me.Sv_crit
            S2.ShearSpacingHorizontal = Me.ShearSpacingHorizontal
            S2.IsSpiral = Me.IsSpiral
            S2.omega = Me.omega
            S2.ConcMatIndex = Me.ConcMatIndex
            S2.RebarMatIndex = Me.RebarMatIndex
            S2.TimberMatIndex = Me.TimberMatIndex
            S2.UseGFRP = Me.UseGFRP
            S2.GFRPmatIndex = Me.GFRPmatIndex
            S2.N_stirrup_legs = Me.N_stirrup_legs
            S2.Alpha = Me.Alpha
            S2.Theta = Me.Theta
            S2.Shear_Spacing = Me.Shear_Spacing
            S2.Shear_Spacing_Critical = Me.Shear_Spacing_Critical

            ' Groups are copied with clone for every index up to the bounds found above.
            For k = 0 To i
                S2.RStop(k) = Me.RStop(k).clone
            Next
            For k = 0 To j
                S2.RSbot(k) = Me.RSbot(k).clone
            Next
            If iLeft >= 0 Then
                ReDim S2.RSleft(iLeft)
                For k = 0 To iLeft
                    ' A Nothing entry in this section's side array is replaced in place by a new
                    ' RebarGroup before cloning, so Copy can change the source section as well as
                    ' S2.
                    If Me.RSleft(k) Is Nothing Then Me.RSleft(k) = New SectionModule.RebarGroup
                    S2.RSleft(k) = Me.RSleft(k).clone
                Next
            Else
                S2.RSleft = Nothing
            End If

            If iRight >= 0 Then
                For k = 0 To iRight
                    If Me.RSright(k) Is Nothing Then Me.RSright(k) = New SectionModule.RebarGroup
                    S2.RSright(k) = Me.RSright(k).clone
                Next
            Else
                S2.RSright = Nothing
            End If

            ' S2's user layers are cleared and then rebuilt from copies made by
            ' copyReinforcmentLayer, one for each layer here.
            S2.UseUserRebars = Me.UseUserRebars
            S2.UserRebars.Clear()
            If Not Me.UserRebars Is Nothing Then
                For k = 0 To Me.UserRebars.Count - 1
                    Dim UR1 As New ReinforcementLayer
                    UR1 = copyReinforcmentLayer(Me.UserRebars(k))
                    S2.UserRebars.Add(UR1)
                Next
            End If

            S2.Tsection_DefineSideBars = Me.Tsection_DefineSideBars
            S2.Tsection_RBside = Me.Tsection_RBside
            S2.Tsection_RBspace = Me.Tsection_RBspace
            S2.Tsection_HasInnerFlangeReinf = Me.Tsection_HasInnerFlangeReinf
            S2.Tsection_InnerFlange = Me.Tsection_InnerFlange
            S2.Tsection_UseWeb2ndLayer = Me.Tsection_UseWeb2ndLayer
            S2.Tsection_Web2ndLayer = Me.Tsection_Web2ndLayer

            S2.UseSingleLayer = Me.UseSingleLayer

            S2.HasSteelBeams = Me.HasSteelBeams
            ' S2's beam list is cleared first, and this section's beams are then added in order.
            S2.SteelBeams.Clear()
            S2.SteelSecHasConc = Me.SteelSecHasConc
            If Me.SteelBeams.Count > 0 Then
                For k = 0 To Me.SteelBeams.Count - 1
                    S2.SteelBeams.Add(Me.SteelBeams(k))
                Next
            End If

            ' Prestress settings are written into S2's existing PrestressParameters through
            ' PrestressParameters.Copy.
            Me.Prestress.Copy(S2.Prestress)

            S2.UseFiberReinforcement = Me.UseFiberReinforcement
            S2.fiberReinfPercent = Me.fiberReinfPercent
            S2.ElasticModulusSteel = Me.ElasticModulusSteel
        End Sub
        ''' <summary>
        ''' Copies onto a the type, colour, stiffness and geometric properties, weight, material
        ''' strengths, and the Fall, Fmax and Mmax values. Copy relies on this method, and Matches
        ''' compares these same fields.
        ''' </summary>
        Public Sub CopyBasicDimensions(ByRef a As ConcreteSection)
            a.Type = Me.Type
            a.MyColor = Me.MyColor
            a.ElasticModulus = Me.ElasticModulus
            a.MomentOfInertiaX = Me.MomentOfInertiaX
            a.InertiaY = Me.InertiaY
            a.Area = Me.Area
            a.FlangeThickness = Me.FlangeThickness
            a.WebThickness = Me.WebThickness
            a.FlangeWidth = Me.FlangeWidth
            a.Height = Me.Height
            a.Weight = Me.Weight
            a.ConcreteStrength = Me.ConcreteStrength
            a.ConcreteDesignStrength = Me.ConcreteDesignStrength
            a.SteelYieldStrength = Me.SteelYieldStrength
            a.DesignSteelYield = Me.DesignSteelYield
            a.Fall = Me.Fall
            a.Fmax = Me.Fmax
            a.Mmax = Me.Mmax
        End Sub
        ''' <summary>
        ''' Checks field by field whether a describes the same section and returns False at the
        ''' first difference. Doubles are compared for exact equality, so values that differ only by
        ''' rounding do not match. A Nothing a is replaced by a new type-0 section, which the caller
        ''' sees because a is ByRef, and compared as that.
        ''' </summary>
        Public Function Matches(ByRef a As ConcreteSection) As Boolean
            Dim k As Integer
            If a Is Nothing Then a = New ConcreteSection(0)
            If a.Name <> Me.Name Then Return False
            If a.Type <> Me.Type Then Return False
            If a.PrestressType <> Me.PrestressType Then Return False
            If a.TreatAsSlab <> Me.TreatAsSlab Then Return False
            If a.Section <> Me.Section Then Return False
            If a.ElasticModulus <> Me.ElasticModulus Then Return False
            If a.MomentOfInertiaX <> Me.MomentOfInertiaX Then Return False
            If a.InertiaY <> Me.InertiaY Then Return False
            If a.Area <> Me.Area Then Return False
            If a.FlangeThickness <> Me.FlangeThickness Then Return False
            If a.WebThickness <> Me.WebThickness Then Return False
            If a.FlangeWidth <> Me.FlangeWidth Then Return False
            If a.Height <> Me.Height Then Return False
            If a.Weight <> Me.Weight Then Return False
            If a.ConcreteStrength <> Me.ConcreteStrength Then Return False
            If a.ConcreteDesignStrength <> Me.ConcreteDesignStrength Then Return False
            If a.SteelYieldStrength <> Me.SteelYieldStrength Then Return False
            If a.DesignSteelYield <> Me.DesignSteelYield Then Return False
            If a.Fall <> Me.Fall Then Return False
            If a.Fmax <> Me.Fmax Then Return False
            If a.Mmax <> Me.Mmax Then Return False

            If a.UseMultipleLayers <> Me.UseMultipleLayers Then Return False

            ' Bar groups are compared only after the counts match, which lets the loops index a's
            ' arrays with this section's bounds. Only SteelArea is compared; side groups are not
            ' checked.
            If a.nLtop <> Me.nLtop Then Return False
            If a.nLbot <> Me.nLbot Then Return False
            If Me.nLtop >= 0 Then
                For k = 0 To Me.nLtop
                    If Me.RStop(k).SteelArea <> a.RStop(k).SteelArea Then Return False
                Next
            End If

            If Me.nLbot >= 0 Then
                For k = 0 To Me.nLbot
                    If Me.RSbot(k).SteelArea <> a.RSbot(k).SteelArea Then Return False
                Next
            End If
            ' Shear bars must match on both area and name.
            If a.ShearRebar.SteelArea <> Me.ShearRebar.SteelArea Then Return False
            If a.ShearRebar.Name <> Me.ShearRebar.Name Then Return False
            If a.ShearSpacingVertical <> Me.ShearSpacingVertical Then Return False
            If a.Sh_crit <> Me.Sh_crit Then Return False
            If a.Sv_crit <> Me.Sv_crit Then Return False
            If a.ShearSpacingHorizontal <> Me.ShearSpacingHorizontal Then Return False
            If a.IsSpiral <> Me.IsSpiral Then Return False
            If a.omega <> Me.omega Then Return False
            If a.ConcMatIndex <> Me.ConcMatIndex Then Return False
            If a.RebarMatIndex <> Me.RebarMatIndex Then Return False
            If a.UseGFRP <> Me.UseGFRP Then Return False
            If a.GFRPmatIndex <> Me.GFRPmatIndex Then Return False

            If a.N_stirrup_legs <> Me.N_stirrup_legs Then Return False
            If a.Alpha <> Me.Alpha Then Return False
            If a.Theta <> Me.Theta Then Return False

            If a.Shear_Spacing <> Me.Shear_Spacing Then Return False
            If a.Shear_Spacing_Critical <> Me.Shear_Spacing_Critical Then Return False

            ' User layers are compared in list order, so the same layers in a different order do
            ' not match. If this section's list is Nothing, the check is skipped.
            If a.UseUserRebars <> Me.UseUserRebars Then Return False
            If Not Me.UserRebars Is Nothing Then
                If a.UserRebars.Count <> Me.UserRebars.Count Then Return False
                For k = 0 To Me.UserRebars.Count - 1
                    If a.UserRebars(k).Bar.SteelArea <> Me.UserRebars(k).Bar.SteelArea Then Return False
                    If a.UserRebars(k).nBars <> Me.UserRebars(k).nBars Then Return False
                    If a.UserRebars(k).ang1 <> Me.UserRebars(k).ang1 Then Return False
                    If a.UserRebars(k).ang2 <> Me.UserRebars(k).ang2 Then Return False
                    If a.UserRebars(k).Cover <> Me.UserRebars(k).Cover Then Return False
                    If a.UserRebars(k).X1 <> Me.UserRebars(k).X1 Then Return False
                    If a.UserRebars(k).X2 <> Me.UserRebars(k).X2 Then Return False
                    If a.UserRebars(k).Y1 <> Me.UserRebars(k).Y1 Then Return False
                    If a.UserRebars(k).Y2 <> Me.UserRebars(k).Y2 Then Return False
                Next
            End If


            ' T-section bars are compared by name only.
            If a.Tsection_DefineSideBars <> Me.Tsection_DefineSideBars Then Return False
            If a.Tsection_RBside.Name <> Me.Tsection_RBside.Name Then Return False
            If a.Tsection_RBspace <> Me.Tsection_RBspace Then Return False
            If a.Tsection_HasInnerFlangeReinf <> Me.Tsection_HasInnerFlangeReinf Then Return False
            If a.Tsection_InnerFlange.Bar.Name <> Me.Tsection_InnerFlange.Bar.Name Then Return False
            If a.Tsection_UseWeb2ndLayer <> Me.Tsection_UseWeb2ndLayer Then Return False
            If a.Tsection_Web2ndLayer.Bar.Name <> Me.Tsection_Web2ndLayer.Bar.Name Then Return False

            ' Steel beams count only through these two flags; the beam list itself is not
            ' compared.
            If a.HasSteelBeams <> Me.HasSteelBeams Then Return False
            If a.SteelSecHasConc <> Me.SteelSecHasConc Then Return False

            Return True
        End Function
        ''' <summary>
        ''' Writes the user layers under a single UserBarsParameters element. It holds the
        ''' UseUserRebars flag, URCount as the upper index (Count minus one, or -1 when empty), and
        ''' then one UserRebar element per layer with IDs UR0, UR1 and so on.
        ''' </summary>
        Public Sub WriteUserBarSettingsToXML(ByRef a As System.Xml.XmlWriter)
            a.WriteStartElement("UserBarsParameters")
            a.WriteAttributeString("version", "2.000")
            a.WriteElementString("UseUserRebars", UseUserRebars)
            Dim k As Integer = Me.UserRebars.Count - 1

            ' ReadUserBarSettingsXML ignores URCount and the IDs and rebuilds the list from the
            ' UserRebar elements alone.
            a.WriteElementString("URCount", k)
            If k >= 0 Then
                For i As Integer = 0 To k
                    Me.WriteReinforcementLayerToXML(a, "UR" & i, Me.UserRebars(i), "UserRebar")
                Next
            End If

            a.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Accepts either the UserBarsParameters element itself or a parent that contains it. The
        ''' list is cleared only when the node passed in is that element. A child of that name is
        ''' handled by a recursive call, which then clears and reads it. UserRebar elements are
        ''' appended in document order.
        ''' </summary>
        Public Sub ReadUserBarSettingsXML(ByRef node As System.Xml.XmlNode)
            If node.LocalName = "UserBarsParameters" Then UserRebars.Clear()
            For Each elem As System.Xml.XmlNode In node.ChildNodes
                Select Case elem.LocalName
                    Case "UserBarsParameters" : ReadUserBarSettingsXML(elem)
                    ' The text is turned into the flag by Visual Basic's implicit Boolean
                    ' conversion, matching the text the writer produced from the Boolean.
                    Case "UseUserRebars" : UseUserRebars = elem.InnerText
                    Case "UserRebar"
                        UserRebars.Add(New ReinforcementLayer)
                        SteelBeamHelpers.ReadReinforcementLayerXML(elem, UserRebars(UserRebars.Count - 1))
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Writes one layer as an element named d with ID b. Some children use short names: c holds
        ''' Cover, a holds ClearCover and b holds Radius. SteelBeamHelpers.ReadReinforcementLayerXML
        ''' reads back both user layers and prestress layers, so these names must stay in step with
        ''' it.
        ''' </summary>
        Public Sub WriteReinforcementLayerToXML(ByRef a As System.Xml.XmlWriter, ByRef b As String, ByRef c As ReinforcementLayer, Optional ByVal d As String = "ReinforcementLayer")
            ' The default name, ReinforcementLayer, is the element PrestressParameters.ReadXML
            ' turns into a layer. User layers pass UserRebar, which ReadUserBarSettingsXML
            ' expects.
            a.WriteStartElement(d)
            a.WriteAttributeString("ID", b)
            a.WriteElementString("ang1", c.ang1)
            a.WriteElementString("ang2", c.ang2)
            a.WriteElementString("c", c.Cover)
            a.WriteElementString("a", c.ClearCover)
            a.WriteElementString("cIsToOuter", c.cIsToOuter)
            a.WriteElementString("IsCircular", c.IsCircular)
            a.WriteElementString("nBars", c.nBars)
            a.WriteElementString("b", c.Radius)
            a.WriteElementString("X1", c.X1)
            a.WriteElementString("X2", c.X2)
            a.WriteElementString("Y1", c.Y1)
            a.WriteElementString("Y2", c.Y2)
            a.WriteElementString("Placement", c.Placement)
            ' The bar is nested as a Bar element through SlabDesign.WriteRebarToXML.
            SlabDesign.WriteRebarToXML(a, "def", c.Bar, "Bar")
            a.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Rebuilds the user layers from the face bar groups, using the first contour of GM.Slice.
        ''' armax and armin of its nodes give the corners pa and pb. For some types their x values
        ''' are then replaced by particular contour nodes before the lines are laid out.
        ''' </summary>
        Public Sub ResetUserBarLinesFromGeneral(ByRef GM As SectionAnalysis.SectionState)
            Dim pa As New HelixPile.sNodeCl
            Dim pb As New HelixPile.sNodeCl
            Dim c As Double = Me.RStop(0).CentreCoord * CountryLookup.GeneralInfo.y / CountryLookup.GeneralInfo.x

            pa = GM.Slice.armax(GM.Slice.Contours(0).Nodes)
            pb = GM.Slice.armin(GM.Slice.Contours(0).Nodes)

            ' Clearing first means a Type outside 0 to 4 leaves no user layers at all.
            UserRebars.Clear()

            Select Case Type
                Case 0 'rectangular
                    ' pb goes in as the corner the bottom and left bars are measured from, and pa
                    ' as the corner for the top and right bars.
                    Me.AddReinforcementLinesFromRect(pb, pa)
                Case 1 'L
                    pa.x = GM.Slice.Contours(0).Nodes(BinaryResources.GetInt(16)).x
                    pb.x = GM.Slice.Contours(0).Nodes(BinaryResources.GetInt(17)).x
                    AddReinforcementLinesFromRect(pb, pa)
                Case 2 'C
                    pa.x = GM.Slice.Contours(0).Nodes(BinaryResources.GetInt(16)).x
                    pb.x = GM.Slice.Contours(0).Nodes(BinaryResources.GetInt(17)).x
                    AddReinforcementLinesFromRect(pb, pa)
                Case 3 'I
                    ' This case takes the larger and smaller x of node 0 and the other indexed
                    ' node, so the order of those two nodes in the contour does not matter.
                    pa.x = Math.Max(GM.Slice.Contours(0).Nodes(0).x, GM.Slice.Contours(0).Nodes(BinaryResources.GetInt(16)).x)
                    pb.x = Math.Min(GM.Slice.Contours(0).Nodes(0).x, GM.Slice.Contours(0).Nodes(BinaryResources.GetInt(16)).x)
                    AddReinforcementLinesFromRect(pb, pa)
                Case 4 'Circular
                    pa.x = BinaryResources.GetDouble(8)
                    pa.y = BinaryResources.GetDouble(8)
                    ' For the circular case the centre comes from resources. The ring is built
                    ' from Height less the top cover scaled by D = GetDouble(CircularDivisor), and
                    ' AddCircularUserBars divides by D again. With cover c, the stored radius is
                    ' therefore (Height - D*c)/D.
                    Dim r As Double = Me.Height - BinaryResources.GetDouble(ConcreteSection.CircularDivisor) * RStop(0).CentreCoord
                    ' A single ring receives the top group's bar and its Position2 count.
                    ' Position2 is converted to Integer on the way in, because N is an Integer.
                    AddCircularUserBars(r, pa, RStop(0).Bar, RStop(0).Position2)
            End Select
        End Sub
        ''' <summary>
        ''' Appends a layer whose bar is the entry named 16 in CountryLookup.Rebars. Callers then
        ''' fill in the last list entry and overwrite its bar and geometry.
        ''' </summary>
        Public Sub AddReinforcementLine()
            Dim qb As New ReinforcementLayer
            qb.Bar = SlabDesign.RebarFrom(CountryLookup.Rebars, "16")
            UserRebars.Add(qb)
        End Sub
        ''' <summary>
        ''' Lays out one straight user layer for each group whose Position2 exceeds
        ''' BinaryResources.GetDouble(8). Positions are measured from corner a (bottom and left
        ''' faces) and corner b (top and right faces). The top group's centre distance c serves as
        ''' both the inset from each face and the pitch between layers.
        ''' </summary>
        Public Sub AddReinforcementLinesFromRect(ByRef a As HelixPile.sNodeCl, ByRef b As HelixPile.sNodeCl)
            Dim c As Double = Me.RStop(0).CentreCoord
            Dim k As Integer

            If Not Me.RStop Is Nothing Then
                For k = 0 To RStop.GetUpperBound(0)
                    If Me.RStop(k).Position2 > BinaryResources.GetDouble(8) Then
                        Me.AddReinforcementLine()
                        Dim lastIndex As Integer = Me.UserRebars.Count - 1
                        Me.UserRebars(lastIndex).Bar = Me.RStop(k).Bar
                        Me.UserRebars(lastIndex).IsCircular = False
                        Me.UserRebars(lastIndex).X1 = a.x + c
                        Me.UserRebars(lastIndex).X2 = b.x - c
                        ' Layer k sits c*(k+1) below the top face. With c = 0.06 and b.y = 0.5,
                        ' layer 0 is at y = 0.44 and layer 1 at 0.38, and each runs from a.x +
                        ' 0.06 to b.x - 0.06.
                        Me.UserRebars(lastIndex).Y1 = b.y - c * (k + 1)
                        Me.UserRebars(lastIndex).Y2 = Me.UserRebars(lastIndex).Y1
                        Me.UserRebars(lastIndex).nBars = Me.RStop(k).Position2
                    End If
                Next
            End If

            If Not Me.RSbot Is Nothing Then
                For k = 0 To RSbot.GetUpperBound(0)
                    If Me.RSbot(k).Position2 > BinaryResources.GetDouble(8) Then
                        Me.AddReinforcementLine()
                        Dim lastIndex As Integer = Me.UserRebars.Count - 1
                        Me.UserRebars(lastIndex).Bar = Me.RSbot(k).Bar
                        Me.UserRebars(lastIndex).IsCircular = False
                        Me.UserRebars(lastIndex).X1 = a.x + c
                        Me.UserRebars(lastIndex).X2 = b.x - c
                        ' Bottom layers mirror the top ones, rising c*(k+1) from a.y. With a.y =
                        ' 0, layer 0 sits at 0.06.
                        Me.UserRebars(lastIndex).Y1 = a.y + c * (k + 1)
                        Me.UserRebars(lastIndex).Y2 = Me.UserRebars(lastIndex).Y1
                        Me.UserRebars(lastIndex).nBars = Me.RSbot(k).Position2
                    End If
                Next
            End If

            If Not Me.RSleft Is Nothing Then
                For k = 0 To RSleft.GetUpperBound(0)
                    If Me.RSleft(k).Position2 > BinaryResources.GetDouble(8) Then
                        Me.AddReinforcementLine()
                        Dim lastIndex As Integer = Me.UserRebars.Count - 1
                        ' Side lines are vertical, at x = a.x + c*(k+1). Their ends are inset from
                        ' the top and bottom by the face height divided by Position2 plus
                        ' BinaryResources.GetDouble(9).
                        Dim Spacing As Double = (b.y - a.y) / (RSleft(k).Position2 + BinaryResources.GetDouble(9))
                        Me.UserRebars(lastIndex).Bar = Me.RSleft(k).Bar
                        Me.UserRebars(lastIndex).IsCircular = False
                        Me.UserRebars(lastIndex).X1 = a.x + c * (k + 1)
                        Me.UserRebars(lastIndex).X2 = a.x + c * (k + 1)
                        Me.UserRebars(lastIndex).Y1 = b.y - Spacing
                        Me.UserRebars(lastIndex).Y2 = a.y + Spacing
                        Me.UserRebars(lastIndex).nBars = Me.RSleft(k).Position2
                    End If
                Next
            End If

            If Not Me.RSright Is Nothing Then
                For k = 0 To RSright.GetUpperBound(0)
                    If Me.RSright(k).Position2 > BinaryResources.GetDouble(8) Then
                        Me.AddReinforcementLine()
                        Dim lastIndex As Integer = Me.UserRebars.Count - 1
                        Dim Spacing As Double = (b.y - a.y) / (RSright(k).Position2 + BinaryResources.GetDouble(9))
                        Me.UserRebars(lastIndex).Bar = Me.RSright(k).Bar
                        Me.UserRebars(lastIndex).IsCircular = False
                        ' Right-side lines mirror the left ones, stepping inward from b.x.
                        Me.UserRebars(lastIndex).X1 = b.x - c * (k + 1)
                        Me.UserRebars(lastIndex).X2 = b.x - c * (k + 1)
                        Me.UserRebars(lastIndex).Y1 = b.y - Spacing
                        Me.UserRebars(lastIndex).Y2 = a.y + Spacing
                        Me.UserRebars(lastIndex).nBars = Me.RSright(k).Position2
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Adds one ring layer of N bars of R1, centred at a. The stored Radius is r divided by the
        ''' same CircularDivisor value used by the caller.
        ''' </summary>
        Public Sub AddCircularUserBars(ByRef r As Double, ByRef a As HelixPile.sNodeCl, ByRef R1 As SlabDesign.Rebar, ByVal N As Integer)
            Dim s As Double = r / BinaryResources.GetDouble(ConcreteSection.CircularDivisor)
            Me.AddReinforcementLine()
            Dim lastIndex As Integer = Me.UserRebars.Count - 1
            Me.UserRebars(lastIndex).Bar = R1
            Me.UserRebars(lastIndex).Radius = s
            Me.UserRebars(lastIndex).IsCircular = True
            Me.UserRebars(lastIndex).nBars = N
            Me.UserRebars(lastIndex).X1 = a.x
            Me.UserRebars(lastIndex).Y1 = a.y
            Me.UserRebars(lastIndex).ang1 = BinaryResources.GetDouble(8)
            Me.UserRebars(lastIndex).ang2 = BinaryResources.GetDouble(719) 'This is done so that all bars will be included in resistance calculation
        End Sub
    End Class

End Module
