Option Strict Off
Option Explicit On
#Disable Warning IDE1006 ' Naming Styles
Partial Module WallDesign
    Partial Public Class Wall

        ''' <summary>
        ''' WallType picks the default branch in SetDefaultWallByWallTypeClass and the offset
        ''' formula in GetDrawOffset. Several checks compare it to stored codes rather than to
        ''' literals.
        ''' </summary>
        Public WallType As Integer
        Public WallTypeClassIndex As Integer
        Public PileType As Integer
        Public Width As Double
        ''' <summary>
        ''' S is the divisor that turns combined-section totals into per-unit-length values, and it
        ''' is reassigned whenever a combined wall is loaded.
        ''' </summary>
        Public S As Double
        Public Sheet As SheetPileTools.SheetPileSection
        Public Beam As SteelBeamXml.SteelBeamSection
        Public ChannelOffset As Double
        ''' <summary>
        ''' Diaphragm is indexed at a stored position and walked with For Each in several methods,
        ''' so the array must exist before any of them runs.
        ''' </summary>
        Public Diaphragm() As SectionModule.ConcreteSection
        Public Offsets() As Double
        Public Bearing As Double
        Public Spass As Double 'passive width
        Public Sact As Double 'active width
        Public Swater As Double 'water width
        Public CapThickness As Double
        Public PileOffset As Double
        Public IsCombined As Boolean
        Public Secant_EmptyPile_Different As Boolean
        Public Secant_EmptyPile_Size As Double
        Public EccentricityOffset As Double
        Public MyBoxSheet As SheetPileModule.SheetPile

        Public Const BaseTypeCode As Integer = 0

        ''' <summary>
        ''' Resets the wall to the defaults of a catalogue wall type class, in five steps. First the
        ''' type codes and pile type are set, then the class settings are applied through
        ''' PassSettingsToWall. When subtypes are reset, default widths for the new type are written
        ''' for the active unit system. Classes with a cover then get a default steel section, and
        ''' reinforced classes get default rebar. Later steps can overwrite fields written by
        ''' earlier ones, so this order matters.
        ''' </summary>
        Public Sub SetDefaultWallByWallTypeClass(ByRef uc As ProjectInfoHelper.ProjectInfo2, ByRef WallTypeClassIndex As Integer, ByRef NewWallType As Integer, ByRef WT As WallTypeCatalog.WallTypeClass, WallTypeCurrentStage As Integer, Optional AcceptedPileDimension As Boolean = False, Optional MinimumPileDimension As Double = -1)

            Dim ResetSubtypes As Boolean

            'Reset subtypes when changing walltypes
            If Me.WallType <> NewWallType Then
                ' If neither condition fires, ResetSubtypes keeps its False default. A call that
                ' keeps the same wall type and passes no accepted pile dimension therefore leaves
                ' the subtype widths untouched.
                ResetSubtypes = CBool(BinaryResources.GetInt(0))
            End If
            ' WallType is set both before and after PassSettingsToWall, so NewWallType stands even
            ' if that call writes WallType.
            Me.WallType = NewWallType

            'reset subtypes
            If AcceptedPileDimension Then
                ResetSubtypes = CBool(BinaryResources.GetInt(0))
            End If
            ' This runs before the defaults below, so the widths written there replace whatever
            ' the class settings put in the same fields.
            WT.PassSettingsToWall(Me, uc)

            Me.WallType = NewWallType
            Me.WallTypeClassIndex = WallTypeClassIndex
            Me.PileType = WT.PileType

            ' The Select uses literal type codes. A type code with no Case here gets no default
            ' widths.
            If ResetSubtypes Then
                Select Case NewWallType

                    Case 0
                        ' Each default has two stored values; the second replaces the first when
                        ' UnitSystem is above the stored threshold. Every branch below repeats
                        ' this pattern.
                        Dim Interpile_Spacing As Double = BinaryResources.GetDouble(11)

                        Dim Effective_Width As Double = BinaryResources.GetDouble(94)
                        If uc.UnitSystem > BinaryResources.GetInt(0) Then
                            Interpile_Spacing = BinaryResources.GetDouble(111)

                            Effective_Width = BinaryResources.GetDouble(239)
                        End If

                        Dim NormalFlangeLength As Double = BinaryResources.GetDouble(316)
                        If uc.UnitSystem > BinaryResources.GetInt(0) Then
                            NormalFlangeLength = BinaryResources.GetDouble(85)
                        End If
                        ' A wider spacing is chosen only when MinimumPileDimension (default -1) is
                        ' above the stored lower bound and also exceeds the normal flange length
                        ' for the unit system.
                        If MinimumPileDimension > BinaryResources.GetDouble(8) Then
                            If MinimumPileDimension > NormalFlangeLength Then
                                Interpile_Spacing = BinaryResources.GetDouble(43)
                                If uc.UnitSystem > BinaryResources.GetInt(0) Then
                                    Interpile_Spacing = BinaryResources.GetDouble(247)
                                End If
                            End If
                        End If

                        Me.Width = Interpile_Spacing
                        Me.S = Effective_Width

                        ' The active and water widths equal the spacing. The passive width is the
                        ' spacing times a stored factor, capped at the effective width: a product
                        ' of 3.0 with an effective width of 2.4 gives Spass 2.4.
                        Me.Sact = Interpile_Spacing
                        Me.Spass = Math.Min(Interpile_Spacing * BinaryResources.GetDouble(43), Effective_Width)
                        Me.Swater = Interpile_Spacing
                    ' All four widths take one stored value. Width is not touched, so it keeps the
                    ' value the class settings gave it.
                    Case 1

                        Me.S = BinaryResources.GetDouble(9)
                        Me.Sact = BinaryResources.GetDouble(9)
                        Me.Spass = BinaryResources.GetDouble(9)
                        Me.Swater = BinaryResources.GetDouble(9)

                    Case 2

                        ' Lagging thickness goes to Width, and the effective width goes to S and
                        ' all three load widths. As in the first branch, a thicker lagging
                        ' replaces the default only when MinimumPileDimension exceeds the normal
                        ' thickness.
                        Dim Lagging_Thickness As Double = BinaryResources.GetDouble(43)
                        Dim Effective_Width As Double = BinaryResources.GetDouble(60)
                        If uc.UnitSystem > BinaryResources.GetInt(0) Then
                            Lagging_Thickness = BinaryResources.GetDouble(247)
                            Effective_Width = BinaryResources.GetDouble(83)
                        End If

                        Dim NormalLaggingThickness As Double = BinaryResources.GetDouble(317)
                        If uc.UnitSystem > BinaryResources.GetInt(0) Then
                            NormalLaggingThickness = BinaryResources.GetDouble(318)
                        End If
                        If MinimumPileDimension > BinaryResources.GetDouble(8) Then
                            If MinimumPileDimension > NormalLaggingThickness Then
                                Lagging_Thickness = BinaryResources.GetDouble(15)
                                If uc.UnitSystem > BinaryResources.GetInt(0) Then
                                    Lagging_Thickness = BinaryResources.GetDouble(51)
                                End If
                            End If
                        End If

                        Me.Width = Lagging_Thickness
                        Me.S = Effective_Width

                        Me.Sact = Me.S
                        Me.Spass = Me.S
                        Me.Swater = Me.S

                    Case 3

                        ' One thickness serves as both Width and S, and therefore as all three
                        ' load widths.
                        Dim TremieConcrete_Thickness As Double = BinaryResources.GetDouble(43)
                        If uc.UnitSystem > BinaryResources.GetInt(0) Then
                            TremieConcrete_Thickness = BinaryResources.GetDouble(247)
                        End If


                        Me.S = TremieConcrete_Thickness
                        Me.Sact = Me.S
                        Me.Spass = Me.S
                        Me.Swater = Me.S

                        Me.Width = TremieConcrete_Thickness

                    Case 4

                        Dim EffectiveThickness As Double = BinaryResources.GetDouble(43)
                        If uc.UnitSystem > BinaryResources.GetInt(0) Then
                            EffectiveThickness = BinaryResources.GetDouble(247)
                        End If

                        ' This selects on the WallTypeClassIndex parameter, which equals
                        ' Me.WallTypeClassIndex after the assignment above. Case values are
                        ' evaluated in order and the first match wins. A class that matches none
                        ' leaves everything except the local thickness unchanged.
                        Select Case WallTypeClassIndex
                            Case BinaryResources.GetInt(42)
                                Me.S = BinaryResources.GetDouble(9)
                                Me.Sact = Me.S
                                Me.Spass = Me.S
                                Me.Swater = Me.S
                                Me.Width = EffectiveThickness
                            Case BinaryResources.GetInt(75)

                                Dim PileCenters As Double = BinaryResources.GetDouble(96)
                                Dim GirderWidth As Double = BinaryResources.GetDouble(95)
                                If uc.UnitSystem > BinaryResources.GetInt(0) Then
                                    PileCenters = BinaryResources.GetDouble(60)
                                    GirderWidth = BinaryResources.GetDouble(15)
                                End If
                                Me.Width = GirderWidth
                                'Set Girder
                                For Each Girder As SectionModule.ConcreteSection In Me.Diaphragm
                                    With Girder
                                        .Type = BinaryResources.GetInt(0)
                                        .FlangeWidth = EffectiveThickness * uc.Scale
                                        .WebThickness = .FlangeWidth
                                        .FlangeThickness = .WebThickness
                                        .Height = GirderWidth * uc.Scale
                                        .Area = .Return_Area(CBool(BinaryResources.GetInt(1)), uc)
                                        .MomentOfInertiaX = .Return_Ixx(CBool(BinaryResources.GetInt(1)), uc)
                                    End With
                                Next

                                Me.S = PileCenters
                                Me.Sact = Me.S
                                Me.Spass = Me.S
                                Me.Swater = Me.S

                            ' Identical to the previous branch except for the section Type written
                            ' to each girder.
                            Case BinaryResources.GetInt(76)

                                Dim PileCenters As Double = BinaryResources.GetDouble(96)
                                Dim GirderWidth As Double = BinaryResources.GetDouble(95)
                                If uc.UnitSystem > BinaryResources.GetInt(0) Then
                                    PileCenters = BinaryResources.GetDouble(60)
                                    GirderWidth = BinaryResources.GetDouble(15)
                                End If
                                Me.Width = GirderWidth
                                'Set Girder
                                For Each Girder As SectionModule.ConcreteSection In Me.Diaphragm
                                    With Girder
                                        .Type = BinaryResources.GetInt(3)
                                        .FlangeWidth = EffectiveThickness * uc.Scale
                                        .WebThickness = .FlangeWidth
                                        .FlangeThickness = .WebThickness
                                        .Height = GirderWidth * uc.Scale
                                        .Area = .Return_Area(CBool(BinaryResources.GetInt(1)), uc)
                                        .MomentOfInertiaX = .Return_Ixx(CBool(BinaryResources.GetInt(1)), uc)
                                    End With
                                Next

                                Me.S = PileCenters
                                Me.Sact = Me.S
                                Me.Spass = Me.S
                                Me.Swater = Me.S
                        End Select

                    Case 5
                        Dim EffectiveThickness As Double = BinaryResources.GetDouble(43)
                        Dim SteelBeamSpacing As Double = BinaryResources.GetDouble(60)
                        If uc.UnitSystem > BinaryResources.GetInt(0) Then
                            EffectiveThickness = BinaryResources.GetDouble(247)
                            SteelBeamSpacing = BinaryResources.GetDouble(83)
                        End If
                        ' The beam spacing becomes S and the three load widths, while Width takes
                        ' the effective thickness.
                        Me.S = SteelBeamSpacing
                        Me.Sact = Me.S
                        Me.Spass = Me.S
                        Me.Swater = Me.S
                        Me.Width = EffectiveThickness

                    Case 8
                        ' Designation2 keeps its default name except in the pipe branch, which
                        ' overrides both names. A class matching none of the cases leaves
                        ' Designation1 empty when the combination wall is loaded.
                        Dim Designation2 As String = TextDecoder.Decode("", 57892)
                        Dim Designation1 As String = ""
                        Select Case Me.WallTypeClassIndex
                            Case BinaryResources.GetInt(72)
                                Designation1 = TextDecoder.Decode("", 61455)
                            Case BinaryResources.GetInt(72) + 1
                                Designation1 = TextDecoder.Decode("", 61183)
                            ' These two class codes share the pipe case, matching the dispatch in
                            ' LoadCombinationWallFromDesignation.
                            Case BinaryResources.GetInt(72) + 2, BinaryResources.GetInt(173)
                                Designation1 = TextDecoder.Decode("", 60349)
                                Designation2 = TextDecoder.Decode("", 59969)
                        End Select
                        LoadCombinationWallFromDesignation(Designation1, Designation2, Me, uc)

                    Case 9
                        Dim LayoutOption As Integer
                        ' A class matching neither case leaves LayoutOption at 0, the Integer
                        ' default.
                        Select Case Me.WallTypeClassIndex
                            Case BinaryResources.GetInt(43)
                                LayoutOption = BinaryResources.GetInt(1)
                            Case BinaryResources.GetInt(77)
                                LayoutOption = BinaryResources.GetInt(0)
                        End Select
                        Dim BoxSheet As New SheetPileModule.SheetPile
                        ' The four widths are reset only when the box sheet is found in the
                        ' database; otherwise they keep their earlier values.
                        If BoxSheet.ReadFromDatabase(TextDecoder.Decode("", 59026), uc, LayoutOption) Then
                            BoxSheet.Copy(Me.MyBoxSheet)
                            Me.S = BinaryResources.GetDouble(9)
                            Me.Sact = BinaryResources.GetDouble(9)
                            Me.Spass = BinaryResources.GetDouble(9)
                            Me.Swater = BinaryResources.GetDouble(9)
                        End If

                    Case 10
                        ' Only Width depends on the unit system; the four widths all share one
                        ' stored value.
                        Me.Width = BinaryResources.GetDouble(17)
                        If uc.UnitSystem > BinaryResources.GetInt(0) Then
                            Me.Width = BinaryResources.GetDouble(286)
                        End If
                        Me.S = BinaryResources.GetDouble(9)
                        Me.Sact = BinaryResources.GetDouble(9)
                        Me.Spass = BinaryResources.GetDouble(9)
                        Me.Swater = BinaryResources.GetDouble(9)

                    Case 11

                        ' Section data for a fixed vinyl designation is passed into this wall
                        ' before the widths are reset.
                        SheetPileDataReader.VinylSheetPile.PassMatchedSectionDataToWall("Curbsave", Me, uc)

                        Me.S = BinaryResources.GetDouble(9)
                        Me.Sact = BinaryResources.GetDouble(9)
                        Me.Spass = BinaryResources.GetDouble(9)
                        Me.Swater = BinaryResources.GetDouble(9)
                End Select
            End If

            ' A default steel section is chosen only for classes with a cover whose wall type is
            ' neither of these two stored codes.
            If Me.WallType <> BinaryResources.GetInt(19) And Me.WallType <> BinaryResources.GetInt(22) AndAlso WT.HasCover Then
                ' SizeIndex picks which of the two names in the chosen list is used. It switches
                ' to the other stored index when Width exceeds the largest channel size for the
                ' unit system.
                Dim SizeIndex As Integer = BinaryResources.GetInt(1)

                Dim ChannelMaxSize As Double = BinaryResources.GetDouble(101)
                If uc.UnitSystem > BinaryResources.GetInt(0) Then
                    ChannelMaxSize = BinaryResources.GetDouble(155)
                End If
                If Me.Width > ChannelMaxSize Then
                    SizeIndex = BinaryResources.GetInt(0)
                End If

                Dim AllSizes As New List(Of String)
                ' The candidate names depend on WallTypeCurrentStage and, in this branch, on which
                ' steel database is read. Every branch adds exactly two names for pile types 0 to
                ' 3, counted after the stored base is subtracted. A pile type outside these cases
                ' leaves AllSizes empty.
                If WallTypeCurrentStage <= BinaryResources.GetInt(0) Then
                    If UnitConversions.ReadCanadianSteelMemberDatabase = False Then


                        Select Case WT.PileType - BinaryResources.GetInt(0)
                            Case 0
                                AllSizes.Add("W305X465X401")


                                AllSizes.Add("W610X767")


                            Case 2, 3
                                AllSizes.Add("Channel-M12")
                                AllSizes.Add("M12.6")

                            Case 1
                                AllSizes.Add("W760X685")


                                AllSizes.Add("W610X767")

                        End Select
                    Else
                        Select Case WT.PileType - BinaryResources.GetInt(0)
                            Case 0
                                AllSizes.Add("W310X500")


                                AllSizes.Add("W310X500")

                            Case 2, 3
                                AllSizes.Add("M12.6")


                                AllSizes.Add("M12.6")

                            Case 1
                                AllSizes.Add("W760X685")

                                AllSizes.Add("W610X767")

                        End Select

                    End If

                Else
                    ' The stage code is offset by a stored base before it is matched against 0, 1
                    ' or 4. Any other offset adds no names.
                    Select Case WallTypeCurrentStage - BinaryResources.GetInt(3)
                        Case 0
                            Select Case WT.PileType - BinaryResources.GetInt(0)
                                Case 0


                                    AllSizes.Add("W530X150")

                                    AllSizes.Add("C310X168")


                                Case 2, 3
                                    AllSizes.Add("HSS508X508X45.5")


                                    AllSizes.Add("HSS508X508X45.5")
                                Case 1


                                    AllSizes.Add("W760X685")

                                    AllSizes.Add("W610X767")

                            End Select
                        Case 1
                            Select Case WT.PileType - BinaryResources.GetInt(0)
                                Case 0


                                    AllSizes.Add("W760X581")
                                    AllSizes.Add("W760X534")


                                Case 2, 3
                                    AllSizes.Add("HSS508X508X45.5")
                                    AllSizes.Add("HSS508X508X45.5")

                                Case 1


                                    AllSizes.Add("W760X685")

                                    AllSizes.Add("W610X767")

                            End Select
                        Case 4
                            Select Case WT.PileType - BinaryResources.GetInt(0)
                                Case 0

                                    AllSizes.Add("W610X767")
                                    AllSizes.Add("W610X767")

                                Case 2, 3


                                    AllSizes.Add("WT305X305X202.5")

                                    AllSizes.Add("WT305X305X202.5")

                                Case 1

                                    AllSizes.Add("W760X685")

                                    AllSizes.Add("W610X767")

                            End Select
                    End Select


                End If


                ' The lookup runs only when SizeIndex passes this bound against the list size;
                ' otherwise Beam keeps its current section.
                If SizeIndex <= AllSizes.Count - BinaryResources.GetInt(0) Then
                    Dim SizeName As String = AllSizes(SizeIndex)

                    ' Pipe piles are built from the name together with the class's concrete-fill
                    ' flag. Other pile types read the named section from the steel database into
                    ' Beam.
                    If WT.PileType = BinaryResources.GetInt(3) Then
                        SteelBeamXml.PipeSectionEnter(SizeName, WT.FillWithConcrete, Me.Beam, uc)

                    Else
                        SteelBeamXml.GetSteelBeamFromDataBaseNew(SizeName, Me.Beam, UnitConversions.IsDesignMode, uc.UnitSystem, CBool(BinaryResources.GetInt(0)))
                    End If
                End If
            End If

            ' For reinforced classes, the indexed diaphragm's height is set from the scaled Width
            ' first. PassSettingsToWall then runs again, so the class bounds are applied against
            ' that new height.
            If WT.UseReinforcement Then

                Me.Diaphragm(BinaryResources.GetInt(1)).Height = (Me.Width * uc.Scale)
                'Set bounds
                WT.PassSettingsToWall(Me, uc)
                ' Two stored sizes, one per unit system. The chosen one becomes the multiplier on
                ' both faces of type 0 sections below.
                Dim SmallestRebarSize As Integer = BinaryResources.GetInt(3)
                If uc.UnitSystem > BinaryResources.GetInt(0) Then
                    SmallestRebarSize = BinaryResources.GetInt(15)
                End If
                Dim DefaultRebarType As New SlabDesign.Rebar
                ' The default bar is looked up by name in the country's rebar list. For later
                ' stages, the configured text is prefixed to the name.
                If WallTypeCurrentStage <= BinaryResources.GetInt(0) Then
                    DefaultRebarType = SlabDesign.RebarFrom(CountryLookup.Rebars(), "20m")
                Else
                    DefaultRebarType = SlabDesign.RebarFrom(CountryLookup.Rebars(), GeometryHelpers.ConfigTextTwo & "20m")
                End If

                ' For each face, SteelArea is Position2 times the bar's area, so Position2 acts as
                ' a multiplier: 4 with a bar area of 300 gives 1200. Which faces are set, and from
                ' what values, depends on the section Type. Types not listed keep their existing
                ' rebar.
                For Each ThisConcreteMember As SectionModule.ConcreteSection In Me.Diaphragm
                    Select Case ThisConcreteMember.Type
                        ' Only the top face is set for this type, from a stored value.
                        Case 4
                            ThisConcreteMember.UseUserRebars = CBool(BinaryResources.GetInt(1))
                            'Apply default values
                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(95)
                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Bar = DefaultRebarType
                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).SteelArea = ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Position2 * ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Bar.SteelArea

                        Case 0
                            ThisConcreteMember.UseUserRebars = CBool(BinaryResources.GetInt(1))
                            'Apply default values
                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Position2 = SmallestRebarSize
                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Bar = DefaultRebarType
                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).SteelArea = ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Position2 * ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Bar.SteelArea
                            ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Position2 = SmallestRebarSize
                            ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Bar = DefaultRebarType
                            ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).SteelArea = ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Position2 * ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea
                        ' The bottom face gets a stored value, and the top face scales it by
                        ' FlangeWidth over WebThickness: 3 with a 600 flange and a 300 web gives
                        ' 6. WebThickness must be non-zero.
                        Case 1
                            ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(92)
                            ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Bar = DefaultRebarType
                            ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).SteelArea = ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Position2 * ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea

                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Position2 = ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Position2 * ThisConcreteMember.FlangeWidth / ThisConcreteMember.WebThickness
                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Bar = DefaultRebarType
                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).SteelArea = ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Position2 * ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Bar.SteelArea
                        ' The reverse of the previous case: the top value is stored and the bottom
                        ' one is scaled by the same flange-to-web ratio.
                        Case 2

                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(92)
                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Bar = DefaultRebarType
                            ThisConcreteMember.RStop(BinaryResources.GetInt(1)).SteelArea = ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Position2 * ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Bar.SteelArea
                            ''' calculated N                                                  N1          Bf                      Tw
                            ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Position2 = ThisConcreteMember.RStop(BinaryResources.GetInt(1)).Position2 * ThisConcreteMember.FlangeWidth / ThisConcreteMember.WebThickness
                            ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Bar = DefaultRebarType
                            ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).SteelArea = ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Position2 * ThisConcreteMember.RSbot(BinaryResources.GetInt(1)).Bar.SteelArea
                    End Select
                Next

            End If

        End Sub

        ' A combined wall from the section databases: king piles (Designation1) read from the steel
        ' shapes file as the steel beam forms read a section, the intermediate sheet pile
        ' (Designation2) from the sheet pile file. CombinedSheet holds the system per unit length of
        ' wall as a sheet does (section units per wall length unit, Scale between them): Count king
        ' piles plus one sheet over the system width n bf + sheet width, which becomes S.
        Private Shared Function CombinedSheetPile_OpenFromDataBase(ByRef Designation1 As String, ByRef wA As Wall, ByRef Designation2 As String, ByVal Count As Integer, ByRef uc As ProjectInfoHelper.ProjectInfo2) As Boolean
            Dim king As SteelBeamXml.SteelBeamSection = wA.Beam
            ' A failed king pile lookup returns here, before S, Sheet or CombinedSheet are
            ' touched.
            If Not SteelBeamXml.GetSteelBeamFromDataBaseNew(Designation1, king, UnitConversions.IsDesignMode, uc.UnitSystem, True) Then Return False
            wA.Beam = king
            Dim sheet As New SheetPileTools.SheetPileSection
            Dim sheetArea, sheetI, sheetMass, sheetWidth, sheetHeight As Double
            If Designation2 <> "" Then
                SheetPileTools.GetSheetPileFromDatabase(Designation2, sheet, uc.UnitSystem, True)
                ' Success is judged by comparing the returned designation with the requested one,
                ' ignoring case. On a mismatch the function returns False, but wA.Beam has already
                ' been replaced.
                If sheet.Designation Is Nothing OrElse sheet.Designation.ToUpper() <> Designation2.ToUpper() Then Return False
                wA.Sheet = sheet
                sheetWidth = sheet.FlangeWidth : sheetHeight = sheet.Height
                ' Multiplying by the sheet width gives totals for one sheet, in the same terms as
                ' the king pile totals they are added to below.
                sheetArea = sheet.Area * sheetWidth / uc.Scale
                sheetI = sheet.Ixx * sheetWidth / uc.Scale
                sheetMass = sheet.Mass * sheetWidth / uc.Scale
            End If
            ' With Count 2, bf 0.3 and a sheet width of 1.4, the system is 2.0 wide; with Scale 1,
            ' S then becomes 2.0.
            Dim systemWidth As Double = Count * king.bf + sheetWidth
            ' Pipe piles alone have no sheet width, so a positive existing S is kept as the
            ' spacing, but never narrower than one pile's flange. With Scale 1 and bf 0.6, an S of
            ' 1.5 stays 1.5 and an S of 0.4 becomes 0.6.
            If Designation2 = "" AndAlso wA.S > 0 Then systemWidth = Math.Max(wA.S * uc.Scale, king.bf)
            ' This guard protects every later division by S.
            If systemWidth <= 0 Then Return False
            wA.S = systemWidth / uc.Scale
            Dim c As New SheetPileTools.SheetPileSection
            c.Designation = Designation1 & If(Designation2 <> "", " + " & Designation2, "")
            ' Descriptive data is taken from the sheet. For pipe piles alone, that sheet is the
            ' newly constructed section above.
            c.Manufacturer = sheet.Manufacturer : c.Country = sheet.Country : c.Shape = sheet.Shape : c.Interlock = sheet.Interlock : c.HotRolled = sheet.HotRolled
            c.Height = Math.Max(king.D, sheetHeight)
            c.FlangeWidth = systemWidth
            c.Tf = king.tf : c.Tw = king.tw
            ' System totals divided by S give values per unit length of wall: two king piles of
            ' area 100 plus a sheet total of 50, over S 2, give 125.
            c.Area = (Count * king.A + sheetArea) / wA.S
            c.Ixx = (Count * king.Ixx + sheetI) / wA.S
            c.Sxx = c.Ixx / (c.Height / 2.0)
            c.Zxx = Count * king.Zxx / wA.S + If(sheetHeight > 0, sheetI / (sheetHeight / 2.0) / wA.S, 0)
            c.Mass = (Count * king.W + sheetMass) / wA.S
            c.Alpha = sheet.Alpha
            wA.CombinedSheet = c
            ' SystemWidth is stored before the division by Scale, unlike S.
            wA.CombinedSheetData.SystemWidth = systemWidth
            Return True
        End Function

        Public Shared Function CombinedSheetPile_DoublePile_OpenFromDataBase(ByRef Designation1 As String, ByRef wA As Wall, ByRef Designation2 As String, ByRef uc As ProjectInfoHelper.ProjectInfo2) As Boolean
            Return CombinedSheetPile_OpenFromDataBase(Designation1, wA, Designation2, 2, uc)
        End Function

        Public Shared Function CombinedSheetPile_SinglePile_OpenFromDataBase(ByRef Designation1 As String, ByRef wA As Wall, ByRef Designation2 As String, ByRef uc As ProjectInfoHelper.ProjectInfo2) As Boolean
            Return CombinedSheetPile_OpenFromDataBase(Designation1, wA, Designation2, 1, uc)
        End Function

        ' Pipe piles alone (their caller names no sheet): one pipe per the wall's spacing S.
        Public Shared Function CombinedSheetPile_PipePile_OpenFromDataBase(ByRef Designation1 As String, ByRef wA As Wall, ByRef uc As ProjectInfoHelper.ProjectInfo2) As Boolean
            Return CombinedSheetPile_OpenFromDataBase(Designation1, wA, "", 1, uc)
        End Function

        ''' <summary>
        ''' Dispatches on the wall's class index to the double, single or pipe loader. The Boolean
        ''' result is returned as a Double: a class matching no case gives 0, and VB converts True
        ''' to -1.
        ''' </summary>
        Public Shared Function LoadCombinationWallFromDesignation(ByRef Designation1 As String, ByRef Designation2 As String, ByRef wA As Wall, ByRef uc As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Success As Boolean
            Select Case wA.WallTypeClassIndex

                Case BinaryResources.GetInt(72) + 1
                    Success = CombinedSheetPile_DoublePile_OpenFromDataBase(Designation1, wA, Designation2, uc)

                Case BinaryResources.GetInt(72)
                    Success = CombinedSheetPile_SinglePile_OpenFromDataBase(Designation1, wA, Designation2, uc)

                Case BinaryResources.GetInt(72) + 2, BinaryResources.GetInt(173)
                    Success = CombinedSheetPile_PipePile_OpenFromDataBase(Designation1, wA, uc)
                    ' Only this class resets its concrete area from the external pipe, and only
                    ' after the pipe has been loaded.
                    If wA.WallTypeClassIndex = BinaryResources.GetInt(173) Then
                        wA.ResetConcreteAreaFromExternalPipe()
                    End If

            End Select

            Return Success

        End Function

        ''' <summary>
        ''' Applies SetRectangular to every wall in the array, so no element may be Nothing.
        ''' </summary>
        Public Shared Sub SetRectangularForList(ByRef WallArray() As Wall)
            For Each ThisWall As Wall In WallArray
                ThisWall.SetRectangular()
            Next
        End Sub
        ''' <summary>
        ''' Sets the wall to stored type codes and turns every diaphragm section into a rectangle.
        ''' Area is recomputed as flange width times height and Ixx from the same two values, so a
        ''' 0.3 by 0.6 section gets an area of 0.18.
        ''' </summary>
        Public Sub SetRectangular()
            Me.WallType = BinaryResources.GetInt(15)
            Me.WallTypeClassIndex = BinaryResources.GetInt(42)
            For Each ConcreteSection As SectionModule.ConcreteSection In Me.Diaphragm
                ConcreteSection.Type = BinaryResources.GetInt(1)
                ConcreteSection.Area = (ConcreteSection.FlangeWidth * ConcreteSection.Height)
                ConcreteSection.MomentOfInertiaX = SteelBeamXml.RectIxx(ConcreteSection.FlangeWidth, ConcreteSection.Height)
            Next
        End Sub

        ''' <summary>
        ''' Compares the pile's plan extent with Width, both rounded to the same stored number of
        ''' decimals. For two beam types the extent is the section depth; otherwise it combines
        ''' flange width and depth through stored exponents. When BlnCorner is set, the flange term
        ''' includes ChannelOffset instead. The extent is scaled by Span. One stored Boolean is
        ''' returned when the extent fits within Width; the other when it is larger or the class has
        ''' no cover.
        ''' </summary>
        Public Function HasExternalConcreteSoldierPile(ByRef uc As ProjectInfoHelper.ProjectInfo2) As Boolean
            Dim wt As WallTypeCatalog.WallTypeClass = WallTypeCatalog.WallTypeClasses(Me.WallTypeClassIndex)
            If wt.HasCover Then

                Dim PileWidthSolider As Double = BinaryResources.GetDouble(3)
                Dim PileWallBeamSec As SteelBeamXml.SteelBeamSection = Me.Beam

                Dim BlnCorner As Boolean
                Select Case wt.WallType
                    Case BinaryResources.GetInt(15), BinaryResources.GetInt(258)
                        BlnCorner = CBool(BinaryResources.GetInt(0))
                End Select


                If BlnCorner Then
                    PileWidthSolider = (((BinaryResources.GetDouble(11) * PileWallBeamSec.bf + Me.ChannelOffset) ^ BinaryResources.GetDouble(11) + PileWallBeamSec.D ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)) * uc.Span
                Else
                    Select Case PileWallBeamSec.Type
                        Case BinaryResources.GetInt(0), BinaryResources.GetInt(16)
                            PileWidthSolider = PileWallBeamSec.D * uc.Span
                        Case Else
                            PileWidthSolider = ((PileWallBeamSec.bf ^ BinaryResources.GetDouble(11) + PileWallBeamSec.D ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)) * uc.Span
                    End Select
                End If
                If Math.Round(PileWidthSolider, BinaryResources.GetInt(2)) <= Math.Round(Me.Width, BinaryResources.GetInt(2)) Then
                    Return CBool(BinaryResources.GetInt(0))
                Else

                    Return CBool(BinaryResources.GetInt(1))
                End If


            Else

                Return CBool(BinaryResources.GetInt(1))
            End If
        End Function

        ''' <summary>
        ''' Returns the wall's drawing offset as a node, with X and Y chosen by WallType. Most types
        ''' derive Y from Width. X comes from Width, S, the sheet or diaphragm flange width, or a
        ''' stored value.
        ''' </summary>
        Public Function GetDrawOffset(ByRef uc As ProjectInfoHelper.ProjectInfo2) As NodeTools.Node

            Dim drawPt As New NodeTools.Node(CBool(BinaryResources.GetInt(1)))
            Select Case Me.WallType

                Case 0
                    Dim wt As WallTypeCatalog.WallTypeClass = WallTypeCatalog.WallTypeClasses(Me.WallTypeClassIndex)
                    Dim blnCorner As Boolean

                    Dim PileWidthSolider As Double = BinaryResources.GetDouble(3)


                    Dim pileColumndFlangeThickness As Double = BinaryResources.GetDouble(8)
                    Dim PileWallBeamSec As SteelBeamXml.SteelBeamSection = Nothing
                    ' Cover classes repeat the extent test of HasExternalConcreteSoldierPile. A
                    ' pile that fits within Width takes both offsets from Width; a larger one
                    ' takes them from its web term and flange depth.
                    If wt.HasCover Then
                        PileWallBeamSec = Me.Beam


                        Dim PileWebThickness As Double = BinaryResources.GetDouble(8)


                        Select Case wt.WallType

                            Case BinaryResources.GetInt(15), BinaryResources.GetInt(258)
                                blnCorner = CBool(BinaryResources.GetInt(0))

                        End Select

                        If blnCorner Then
                            PileWidthSolider = (((BinaryResources.GetDouble(11) * PileWallBeamSec.bf + Me.ChannelOffset) ^ BinaryResources.GetDouble(11) + PileWallBeamSec.D ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)) * uc.Span
                            PileWebThickness = ((BinaryResources.GetDouble(11) * PileWallBeamSec.bf) + Me.ChannelOffset) / BinaryResources.GetDouble(11)
                        Else
                            Select Case PileWallBeamSec.Type
                                Case BinaryResources.GetInt(0), BinaryResources.GetInt(16)
                                    PileWidthSolider = PileWallBeamSec.D * uc.Span
                                    PileWebThickness = PileWidthSolider / BinaryResources.GetDouble(11)
                                Case Else
                                    PileWidthSolider = ((PileWallBeamSec.bf ^ BinaryResources.GetDouble(11) + PileWallBeamSec.D ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)) * uc.Span
                                    PileWebThickness = (PileWallBeamSec.bf * uc.Span) / BinaryResources.GetDouble(11)
                            End Select

                            ' This is set only outside the BlnCorner branch, so with BlnCorner the
                            ' stored initial value feeds Y.
                            pileColumndFlangeThickness = PileWallBeamSec.D * uc.Span
                        End If
                        If Math.Round(PileWidthSolider, BinaryResources.GetInt(2)) <= Math.Round(Me.Width, BinaryResources.GetInt(2)) Then
                            'The pile is smaller than the defined spacing between the piles 
                            drawPt.X = Me.Width / BinaryResources.GetDouble(11)
                            drawPt.Y = Me.Width / BinaryResources.GetDouble(11)
                        Else
                            drawPt.X = PileWebThickness
                            drawPt.Y = pileColumndFlangeThickness / BinaryResources.GetDouble(11)
                        End If


                    ElseIf wt.HasTopPlate Then
                        ' Top-plate classes set an offset only for these two class codes; other
                        ' codes keep the node's constructed coordinates.
                        Select Case Me.WallTypeClassIndex
                            Case BinaryResources.GetInt(78), BinaryResources.GetInt(172)
                                drawPt.X = Me.Width / BinaryResources.GetDouble(11)
                                drawPt.Y = Me.Width / BinaryResources.GetDouble(11)
                        End Select
                    Else 'no section is selected
                        drawPt.X = Me.Width / BinaryResources.GetDouble(11)
                        drawPt.Y = Me.Width / BinaryResources.GetDouble(11)
                    End If

                Case 1
                    ' Sheet must be set here, since its flange width is read.
                    drawPt.X = Me.Sheet.FlangeWidth * uc.Span

                    drawPt.Y = Me.Width / BinaryResources.GetDouble(11)

                Case 2, 3
                    drawPt.X = Me.Width / BinaryResources.GetDouble(11)
                    drawPt.Y = Me.Width / BinaryResources.GetDouble(11)

                Case 4
                    Select Case Me.Diaphragm(BinaryResources.GetInt(1)).Type
                        ' The range is built from one stored value. Diaphragm types inside it take
                        ' X from the indexed section's scaled flange width; all others take X from
                        ' S.
                        Case BinaryResources.GetInt(0) To BinaryResources.GetInt(0) * 2
                            drawPt.X = Me.Diaphragm(BinaryResources.GetInt(1)).FlangeWidth * uc.Span / BinaryResources.GetDouble(11)
                            drawPt.Y = Me.Width / BinaryResources.GetDouble(11)
                        Case Else
                            drawPt.X = Me.S / BinaryResources.GetDouble(11)
                            drawPt.Y = Me.Width / BinaryResources.GetDouble(11)

                    End Select


                Case 5

                    drawPt.X = BinaryResources.GetDouble(8)
                    drawPt.Y = Me.Width / BinaryResources.GetDouble(11)

                Case Else
                    drawPt.X = Me.S / BinaryResources.GetDouble(11)
                    drawPt.Y = Me.Width / BinaryResources.GetDouble(11)
            End Select


            Return drawPt


        End Function

        ''' <summary>
        ''' Only this wall type with a filler pile gets a computed offset; every other wall keeps
        ''' its current PileOffset.
        ''' </summary>
        Public Sub SetOffsetForTangentOffsetWall()
            If Me.WallType = BinaryResources.GetInt(2) AndAlso Me.HasFillerPile Then

                Dim FPMAlongWallStartToPileEdge As Double = CalculateNormalDistanceOffsetTangentWall()
                Me.PileOffset = FPMAlongWallStartToPileEdge

            End If
        End Sub
        ''' <summary>
        ''' Width serves as the pile diameter and S as the centre distance. The gap is Width unless
        ''' Secant_EmptyPile_Different selects Secant_EmptyPile_Size.
        ''' </summary>
        Public Function CalculateNormalDistanceOffsetTangentWall() As Double
            Dim EmptyAllowableSpaceBetweenPiles As Double = Me.Width
            If Me.Secant_EmptyPile_Different Then
                EmptyAllowableSpaceBetweenPiles = Me.Secant_EmptyPile_Size
            End If

            Return CalculateNormalDistanceOffsetTangentWall(Me.Width, Me.S, EmptyAllowableSpaceBetweenPiles)
        End Function

        ''' <summary>
        ''' Any input at or below the stored lower bound, or a diameter that reaches the centre
        ''' distance, returns one stored Boolean at once. Otherwise all three values are divided by
        ''' the same stored divisor, and the check is whether the pile term and gap term together
        ''' reach the centre term.
        ''' </summary>
        Public Shared Function IsGeometryValidOffsetTangentWall(WallPileDiameter As Double, RegularPileCenterDistance As Double, EmptyAllowableSpaceBetweenPiles As Double) As Boolean
            If WallPileDiameter <= BinaryResources.GetDouble(8) OrElse RegularPileCenterDistance <= BinaryResources.GetDouble(8) OrElse EmptyAllowableSpaceBetweenPiles <= BinaryResources.GetDouble(8) Then Return CBool(BinaryResources.GetInt(1))

            'Both wall piles must be a smaller diameter than the centre to centre distance in order to fit the wall configuration selected.
            If WallPileDiameter >= RegularPileCenterDistance Then Return CBool(BinaryResources.GetInt(1))

            Dim rBig As Double = WallPileDiameter / BinaryResources.GetDouble(11)


            Dim rSmall As Double = EmptyAllowableSpaceBetweenPiles / BinaryResources.GetDouble(11)

            Dim r As Double = RegularPileCenterDistance / BinaryResources.GetDouble(11)


            Return rBig + rSmall >= r
        End Function
        ''' <summary>
        ''' If the space between pile edges (centre distance minus diameter) already holds the gap,
        ''' a stored value is returned. Otherwise the result is the Pythagorean leg from the summed
        ''' pile and gap terms and the centre term: with terms 0.4, 0.2 and 0.5, 0.6² − 0.5² = 0.11,
        ''' giving about 0.332. A difference below the stored threshold throws. No instance fields
        ''' are read here.
        ''' </summary>
        Public Function CalculateNormalDistanceOffsetTangentWall(WallPileDiameter As Double, RegularPileCenterDistance As Double, EmptyAllowableSpaceBetweenPiles As Double) As Double
            If RegularPileCenterDistance - WallPileDiameter >= EmptyAllowableSpaceBetweenPiles Then Return BinaryResources.GetDouble(8)

            Dim r1 As Double = WallPileDiameter / BinaryResources.GetDouble(11)

            Dim ersmallcircle As Double = EmptyAllowableSpaceBetweenPiles / BinaryResources.GetDouble(11)

            Dim ERbigGirCircle As Double = RegularPileCenterDistance / BinaryResources.GetDouble(11)

            Dim rr As Double = ((r1 + ersmallcircle) * (r1 + ersmallcircle) - ERbigGirCircle * ERbigGirCircle)
            If rr < BinaryResources.GetDouble(8) Then Throw New ArgumentException("r1 and rbig Are Not consistent.")
            Return Math.Sqrt(rr)
        End Function
    End Class
    Partial Public Class UserPlate
        Public Depth As Double
        Public gamma As Double
        Public ElasticModulus1 As Double
        Public ElasticModulus2 As Double
        Public ShearModulus12 As Double
        Public ShearModulus13 As Double
        Public ShearModulus23 As Double
        Public PoissonRatio12 As Double
        Public PoissonRatio As Double
        Public Area1 As Double
        Public Area2 As Double
        Public Area12 As Double
        Public Area13 As Double
        Public Area23 As Double
        Public Inertia1 As Double
        Public Inertia2 As Double
        Public Inertia12 As Double

        ''' <summary>
        ''' MemberwiseClone returns a new UserPlate with every field copied. Since all fields are
        ''' Doubles, the copy shares no state with the original.
        ''' </summary>
        Public Function Clone() As UserPlate
            Dim newB As New UserPlate
            Return DirectCast(MemberwiseClone(), UserPlate)

        End Function


    End Class

End Module
#Enable Warning IDE1006 ' Naming Styles
