Partial Module WallDesign
    ''' <summary>
    ''' Rebuilds Grip.UserRebars from scratch for a T section whose flange is at the top. It first
    ''' copies the top (RStop) and bottom (RSbot) layer arrays, then appends optional inner flange
    ''' layers, web side bars and a second web layer. Each Add is followed by writes to UserRebars
    ''' at a computed index, so that index must always equal Count - 1 after the Add. The list is
    ''' cleared first so that top layer i lands at index i. Y is measured up from the bottom face
    ''' and X from the section centreline.
    ''' </summary>
    Public Sub ConcreteTsection_DetermineUserBarsFromWall(ByRef Grip As SectionModule.ConcreteSection)
        'assuming the RStop and RSbot has been already adjusted (reimposed) from the grid data
        Dim iBarTop As Integer = Grip.RStop.GetUpperBound(0)
        ' Upper bounds are one less than the layer counts, so a single layer gives 0 and each loop
        ' runs bound + 1 times.
        Dim iBarBot As Integer = Grip.RSbot.GetUpperBound(0)
        'Reset the UserBars
        Grip.UserRebars.Clear()
        ' Top layers: Position2 is read as the number of bars in a layer, and Y turns the distance
        ' from the top face into a height above the bottom face. For example, Height 1000 and
        ' CentreCoord 60 give Y1 = Y2 = 940. Every top layer spans the flange width less the first
        ' top layer's CentreCoord at each end, so a 1200 wide flange with that coord at 60 runs
        ' from X = -540 to 540.
        For iTopBars As Integer = 0 To iBarTop Step 1
            Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
            Grip.UserRebars(iTopBars).Cover = Grip.RStop(iTopBars).CentreCoord
            Grip.UserRebars(iTopBars).nBars = CInt(Grip.RStop(iTopBars).Position2)
            Grip.UserRebars(iTopBars).Bar = Grip.RStop(iTopBars).Bar
            Grip.UserRebars(iTopBars).Y1 = Grip.Height - Grip.RStop(iTopBars).CentreCoord
            Grip.UserRebars(iTopBars).Y2 = Grip.UserRebars(iTopBars).Y1 'single layer
            Grip.UserRebars(iTopBars).X1 = -Grip.FlangeWidth / 2 + Grip.RStop(0).CentreCoord
            Grip.UserRebars(iTopBars).X2 = +Grip.FlangeWidth / 2 - Grip.RStop(0).CentreCoord
        Next
        Dim iBotBars As Integer
        Dim iLayer As Integer = -1
        ' Bottom layers follow the top ones in the list. iBotBars runs over list indices while
        ' iLayer walks RSbot from 0, so two top and two bottom layers put RSbot(0) and RSbot(1) at
        ' indices 2 and 3. Their Y is CentreCoord itself because it is measured from the bottom
        ' face, and they span the web thickness rather than the flange.
        For iBotBars = iBarTop + 1 To iBarBot + iBarTop + 1 Step 1
            iLayer += 1
            Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
            Grip.UserRebars(iBotBars).Cover = Grip.RSbot(iLayer).CentreCoord
            Grip.UserRebars(iBotBars).nBars = CInt(Grip.RSbot(iLayer).Position2)
            Grip.UserRebars(iBotBars).Bar = Grip.RSbot(iLayer).Bar
            Grip.UserRebars(iBotBars).Y1 = Grip.RSbot(iLayer).CentreCoord
            Grip.UserRebars(iBotBars).Y2 = Grip.UserRebars(iBotBars).Y1 'single layer
            Grip.UserRebars(iBotBars).X1 = -Grip.WebThickness / 2 + Grip.RSbot(0).CentreCoord
            Grip.UserRebars(iBotBars).X2 = +Grip.WebThickness / 2 - Grip.RSbot(0).CentreCoord
        Next
        ' After the loop the loop variable sits one past the last index, so it is reset to the
        ' last used index. Every later block increments it before its Add, which keeps the index
        ' aligned with the new element.
        iBotBars = Grip.UserRebars.Count - 1
        ' Inner flange reinforcement is split into two halves, one under each overhang. Y sits
        ' RStop(0).CentreCoord above the flange underside, and X runs from the flange edge, less
        ' that coord, to the web face. With 8 bars, each half holds 4.
        If Grip.Tsection_HasInnerFlangeReinf Then
            iBotBars = Grip.UserRebars.Count - 1
            iBotBars += 1
            Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
            Grip.UserRebars(iBotBars).Cover = Grip.RStop(0).CentreCoord
            Grip.UserRebars(iBotBars).nBars = Grip.Tsection_InnerFlange.nBars / 2
            Grip.UserRebars(iBotBars).Bar = Grip.Tsection_InnerFlange.Bar
            Grip.UserRebars(iBotBars).Y1 = Grip.Height - Grip.FlangeThickness + Grip.RStop(0).CentreCoord
            Grip.UserRebars(iBotBars).Y2 = Grip.UserRebars(iBotBars).Y1 'single layer
            Grip.UserRebars(iBotBars).X1 = -Grip.FlangeWidth / 2 + Grip.RStop(0).CentreCoord
            Grip.UserRebars(iBotBars).X2 = -Grip.WebThickness / 2
            iBotBars += 1
            Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
            Grip.UserRebars(iBotBars).Cover = Grip.RStop(0).CentreCoord
            Grip.UserRebars(iBotBars).nBars = Grip.Tsection_InnerFlange.nBars / 2
            Grip.UserRebars(iBotBars).Bar = Grip.Tsection_InnerFlange.Bar
            Grip.UserRebars(iBotBars).Y1 = Grip.Height - Grip.FlangeThickness + Grip.RStop(0).CentreCoord
            Grip.UserRebars(iBotBars).Y2 = Grip.UserRebars(iBotBars).Y1 'single layer
            Grip.UserRebars(iBotBars).X1 = +Grip.FlangeWidth / 2 - Grip.RStop(0).CentreCoord
            Grip.UserRebars(iBotBars).X2 = +Grip.WebThickness / 2
        End If
        ' Side bars run down each face of the web, from the flange underside (Ytop) to the deepest
        ' bottom layer (Ybot). When there is a single bottom layer and a second web layer, Ybot
        ' moves up to where that second layer sits: the bottom bar centre plus the shear bar
        ' diameter and the two half bar diameters.
        If Grip.Tsection_DefineSideBars And Grip.Tsection_RBspace > 0 Then
            Dim YdivTop As Double = Grip.Height
            Dim Ytop As Double = Grip.Height - Grip.FlangeThickness
            iLayer = Grip.RSbot.GetUpperBound(0)
            Dim Ybot As Double = Grip.RSbot(iLayer).CentreCoord
            If iLayer = 0 AndAlso Grip.Tsection_UseWeb2ndLayer Then
                Ybot = Grip.RSbot(0).CentreCoord + Grip.ShearRebar.Diameter + Grip.RSbot(0).Bar.Diameter / 2 + Grip.Tsection_Web2ndLayer.Bar.Diameter / 2
            End If
            Dim area As Double = Ytop - Ybot
            ' The count is the whole number of RBspace steps that fit, and spacing then divides
            ' the height evenly. For example, Ytop 800, Ybot 50 and RBspace 200 give Int(3.75) = 3
            ' bars at spacing 250, a layer from Y1 = 800 down to Y2 = 300. spacing is used only
            ' when the count is positive.
            Dim nsideBars As Integer = Math.Abs(Int(area / Grip.Tsection_RBspace))
            Dim spacing As Double = area / nsideBars
            If nsideBars > 0 Then
                ' Two vertical layers are added, one per web face. X1 equals X2, inset
                ' RSbot(0).CentreCoord from the face, and nsideBars bars are spread between Y1 and
                ' Y2.
                iBotBars += 1
                Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
                Grip.UserRebars(iBotBars).Cover = Grip.RSbot(0).CentreCoord
                Grip.UserRebars(iBotBars).nBars = nsideBars
                Grip.UserRebars(iBotBars).Bar = Grip.Tsection_RBside
                Grip.UserRebars(iBotBars).Y1 = Grip.Height - Grip.FlangeThickness
                Grip.UserRebars(iBotBars).Y2 = Ybot + spacing
                Grip.UserRebars(iBotBars).X1 = +Grip.WebThickness / 2 - Grip.RSbot(0).CentreCoord
                Grip.UserRebars(iBotBars).X2 = +Grip.WebThickness / 2 - Grip.RSbot(0).CentreCoord
                iBotBars += 1
                Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
                Grip.UserRebars(iBotBars).Cover = Grip.RSbot(0).CentreCoord
                Grip.UserRebars(iBotBars).nBars = nsideBars
                Grip.UserRebars(iBotBars).Bar = Grip.Tsection_RBside
                Grip.UserRebars(iBotBars).Y1 = Grip.Height - Grip.FlangeThickness
                Grip.UserRebars(iBotBars).Y2 = Ybot + spacing
                Grip.UserRebars(iBotBars).X1 = -Grip.WebThickness / 2 + Grip.RSbot(0).CentreCoord
                Grip.UserRebars(iBotBars).X2 = -Grip.WebThickness / 2 + Grip.RSbot(0).CentreCoord
            End If
        End If
        ' The second web layer is added only when RSbot has exactly one layer (upper bound 0). Its
        ' cover stacks the layer's own Cover, the bottom bar centre, half the bottom bar, the
        ' shear bar and half of its own bar. That cover is then used directly as Y above the
        ' bottom face.
        If Grip.Tsection_UseWeb2ndLayer And iBarBot = 0 Then
            iBotBars += 1
            Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
            Grip.UserRebars(iBotBars).Cover = Grip.Tsection_Web2ndLayer.Cover + Grip.RSbot(0).CentreCoord + Grip.RSbot(0).Bar.Diameter / 2 + Grip.ShearRebar.Diameter + Grip.Tsection_Web2ndLayer.Bar.Diameter / 2
            Grip.UserRebars(iBotBars).nBars = Grip.Tsection_Web2ndLayer.nBars
            Grip.UserRebars(iBotBars).Bar = Grip.Tsection_Web2ndLayer.Bar
            Grip.UserRebars(iBotBars).Y1 = Grip.UserRebars(iBotBars).Cover
            Grip.UserRebars(iBotBars).Y2 = Grip.UserRebars(iBotBars).Y1 'single layer
            Grip.UserRebars(iBotBars).X1 = -Grip.WebThickness / 2 + Grip.RSbot(0).CentreCoord
            Grip.UserRebars(iBotBars).X2 = +Grip.WebThickness / 2 - Grip.RSbot(0).CentreCoord
        End If
    End Sub
    ''' <summary>
    ''' Same construction for an inverted T with the flange at the bottom. Here top layers span the
    ''' web and bottom layers span the flange. The inner flange layers sit RSbot(0).CentreCoord
    ''' below the flange's upper face, at Y = FlangeThickness - CentreCoord. As in the upright case,
    ''' each written index must equal Count - 1 after its Add.
    ''' </summary>
    Public Sub ConcreteInvertedTsection_DetermineUserBarsFromWall(ByRef Grip As SectionModule.ConcreteSection)
        'assuming the RStop and RSbot has been already adjusted (reimposed) from the grid data
        Dim iBarTop As Integer = Grip.RStop.GetUpperBound(0)
        Dim iBarBot As Integer = Grip.RSbot.GetUpperBound(0)
        'Reset the UserBars
        Grip.UserRebars.Clear()
        For iTopBars As Integer = 0 To iBarTop Step 1
            Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
            Grip.UserRebars(iTopBars).Cover = Grip.RStop(iTopBars).CentreCoord
            Grip.UserRebars(iTopBars).nBars = CInt(Grip.RStop(iTopBars).Position2)
            Grip.UserRebars(iTopBars).Bar = Grip.RStop(iTopBars).Bar
            Grip.UserRebars(iTopBars).Y1 = Grip.Height - Grip.RStop(iTopBars).CentreCoord
            Grip.UserRebars(iTopBars).Y2 = Grip.UserRebars(iTopBars).Y1 'single layer
            Grip.UserRebars(iTopBars).X1 = -Grip.WebThickness / 2 + Grip.RStop(0).CentreCoord
            Grip.UserRebars(iTopBars).X2 = +Grip.WebThickness / 2 - Grip.RStop(0).CentreCoord
        Next
        Dim iBotBars As Integer
        Dim iLayer As Integer = -1
        For iBotBars = iBarTop + 1 To iBarBot + iBarTop + 1 Step 1
            iLayer += 1
            Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
            Grip.UserRebars(iBotBars).Cover = Grip.RSbot(iLayer).CentreCoord
            Grip.UserRebars(iBotBars).nBars = CInt(Grip.RSbot(iLayer).Position2)
            Grip.UserRebars(iBotBars).Bar = Grip.RSbot(iLayer).Bar
            Grip.UserRebars(iBotBars).Y1 = Grip.RSbot(iLayer).CentreCoord
            Grip.UserRebars(iBotBars).Y2 = Grip.UserRebars(iBotBars).Y1 'single layer
            Grip.UserRebars(iBotBars).X1 = -Grip.FlangeWidth / 2 + Grip.RSbot(0).CentreCoord
            Grip.UserRebars(iBotBars).X2 = +Grip.FlangeWidth / 2 - Grip.RSbot(0).CentreCoord
        Next
        iBotBars = Grip.UserRebars.Count - 1
        If Grip.Tsection_HasInnerFlangeReinf Then
            iBotBars = iBotBars + 1
            Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
            Grip.UserRebars(iBotBars).Cover = Grip.RStop(0).CentreCoord
            Grip.UserRebars(iBotBars).nBars = Grip.Tsection_InnerFlange.nBars / 2
            Grip.UserRebars(iBotBars).Bar = Grip.Tsection_InnerFlange.Bar
            Grip.UserRebars(iBotBars).Y1 = Grip.FlangeThickness - Grip.RSbot(0).CentreCoord
            Grip.UserRebars(iBotBars).Y2 = Grip.UserRebars(iBotBars).Y1 'single layer
            Grip.UserRebars(iBotBars).X1 = -Grip.FlangeWidth / 2 + Grip.RSbot(0).CentreCoord
            Grip.UserRebars(iBotBars).X2 = -Grip.WebThickness / 2
            iBotBars += 1
            Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
            Grip.UserRebars(iBotBars).Cover = Grip.RStop(0).CentreCoord
            Grip.UserRebars(iBotBars).nBars = Grip.Tsection_InnerFlange.nBars / 2
            Grip.UserRebars(iBotBars).Bar = Grip.Tsection_InnerFlange.Bar
            Grip.UserRebars(iBotBars).Y1 = Grip.FlangeThickness - Grip.RSbot(0).CentreCoord
            Grip.UserRebars(iBotBars).Y2 = Grip.UserRebars(iBotBars).Y1 'single layer
            Grip.UserRebars(iBotBars).X1 = +Grip.FlangeWidth / 2 - Grip.RSbot(0).CentreCoord
            Grip.UserRebars(iBotBars).X2 = +Grip.WebThickness / 2
        End If
        ' Side bar limits here come from the top layers: Ybot is the height of the last RStop
        ' layer. It is lowered by the shear bar and two half bar diameters when there is one top
        ' layer and a second web layer. Math.Abs takes the bar count from the magnitude of area,
        ' while spacing keeps the sign of area. Either way, Y2 = Ybot + spacing steps from Ybot
        ' toward Ytop, and Y1 is FlangeThickness.
        If Grip.Tsection_DefineSideBars And Grip.Tsection_RBspace > 0 Then
            Dim YdivTop As Double = Grip.Height
            Dim Ytop As Double = Grip.Height - Grip.FlangeThickness
            iLayer = Grip.RStop.GetUpperBound(0)
            Dim Ybot As Double = Grip.Height - Grip.RStop(iLayer).CentreCoord
            If iLayer = 0 AndAlso Grip.Tsection_UseWeb2ndLayer Then
                Ybot = Grip.Height - Grip.RStop(0).CentreCoord - Grip.ShearRebar.Diameter - Grip.RStop(0).Bar.Diameter / 2 - Grip.Tsection_Web2ndLayer.Bar.Diameter / 2
            End If
            Dim area As Double = Ytop - Ybot
            Dim nsideBars As Integer = Math.Abs(Int(area / Grip.Tsection_RBspace))
            Dim spacing As Double = area / nsideBars
            If nsideBars > 0 Then
                iBotBars += 1
                Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
                Grip.UserRebars(iBotBars).Cover = Grip.RSbot(0).CentreCoord
                Grip.UserRebars(iBotBars).nBars = nsideBars
                Grip.UserRebars(iBotBars).Bar = Grip.Tsection_RBside
                Grip.UserRebars(iBotBars).Y1 = Grip.FlangeThickness
                Grip.UserRebars(iBotBars).Y2 = Ybot + spacing
                Grip.UserRebars(iBotBars).X1 = +Grip.WebThickness / 2 - Grip.RStop(0).CentreCoord
                Grip.UserRebars(iBotBars).X2 = +Grip.WebThickness / 2 - Grip.RStop(0).CentreCoord
                iBotBars += 1
                Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
                Grip.UserRebars(iBotBars).Cover = Grip.RSbot(0).CentreCoord
                Grip.UserRebars(iBotBars).nBars = nsideBars
                Grip.UserRebars(iBotBars).Bar = Grip.Tsection_RBside
                Grip.UserRebars(iBotBars).Y1 = Grip.FlangeThickness
                Grip.UserRebars(iBotBars).Y2 = Ybot + spacing
                Grip.UserRebars(iBotBars).X1 = -Grip.WebThickness / 2 + Grip.RStop(0).CentreCoord
                Grip.UserRebars(iBotBars).X2 = -Grip.WebThickness / 2 + Grip.RStop(0).CentreCoord
            End If
        End If
        ' This still tests the number of bottom layers, but the second web layer is placed from
        ' the top. Its cover is the first top layer's CentreCoord plus half its bar, the shear bar
        ' and half the second layer's bar, with no separate Cover term. Y is Height minus that
        ' cover.
        If Grip.Tsection_UseWeb2ndLayer And iBarBot = 0 Then
            iBotBars += 1
            Grip.UserRebars.Add(New SectionModule.ReinforcementLayer)
            Grip.UserRebars(iBotBars).Cover = Grip.RStop(0).CentreCoord + Grip.RStop(0).Bar.Diameter / 2 + Grip.ShearRebar.Diameter + Grip.Tsection_Web2ndLayer.Bar.Diameter / 2
            Grip.UserRebars(iBotBars).nBars = Grip.Tsection_Web2ndLayer.nBars
            Grip.UserRebars(iBotBars).Bar = Grip.Tsection_Web2ndLayer.Bar
            Grip.UserRebars(iBotBars).Y1 = Grip.Height - Grip.UserRebars(iBotBars).Cover
            Grip.UserRebars(iBotBars).Y2 = Grip.UserRebars(iBotBars).Y1 'single layer
            Grip.UserRebars(iBotBars).X1 = -Grip.WebThickness / 2 + Grip.RStop(0).CentreCoord
            Grip.UserRebars(iBotBars).X2 = +Grip.WebThickness / 2 - Grip.RStop(0).CentreCoord
        End If
    End Sub

    ''' <summary>
    ''' Utilisation of a moment: mr is used for Mrad &gt;= 0 and Mrc for negative Mrad, and the
    ''' result is Sf times the absolute ratio. For example, Mrad -120, Mrc 300 and Sf 1.5 give 0.6.
    ''' A chosen resistance of zero or less returns NaN instead of dividing. The ByRef arguments are
    ''' only read.
    ''' </summary>
    Public Function WALL_STR_CHECK(ByRef Mrad As Double, ByRef mr As Double, ByRef Mrc As Double, ByRef Sf As Double) As Double
        Dim StressCheck As Double
        Dim Mrd As Double
        If Mrad >= 0 Then
            Mrd = mr
        Else
            Mrd = Mrc
        End If
        If Mrd > 0 Then
            StressCheck = Sf * Math.Abs(Mrad / Mrd)
        Else
            StressCheck = Double.NaN
        End If
        Return StressCheck
    End Function
    ''' <summary>
    ''' Same ratio as the four-argument overload, but it also writes the working to Lx. Msd is
    ''' rounded to D.Flags decimals and passed with D.Packaging. The fraction line then names Mrd or
    ''' Mrc to match the branch taken and shows the result to two decimals. The NaN case writes a
    ''' single "Nan" line instead.
    ''' </summary>
    Public Function WALL_STR_CHECK(ByRef Mrad As Double, ByRef mr As Double, ByRef Mrc As Double, ByRef Sf As Double, ByRef Lx As FormulaFormatting.FractionBuilder, ByRef D As ProjectInfoHelper.ProjectInfo2) As Double
        Dim StressCheck As Double
        Dim Mrd As Double
        If Mrad >= 0 Then
            Mrd = mr
        Else
            Mrd = Mrc
        End If
        If Mrd > 0 Then
            StressCheck = Sf * Math.Abs(Mrad / Mrd)
            If Mrad >= 0 Then
                Lx.Add_SimpleEqual("=", "Msd", CStr(Math.Round(Mrad, D.Flags)), D.Packaging)
                Lx.Add_FractionTwoByOne("Us", "=", "Sf", "·", "", "=", "Msd", "", "=", "Mrd", "", CStr(Math.Round(StressCheck, 2)), "")
            Else
                Lx.Add_SimpleEqual("=", "Msd", CStr(Math.Round(Mrad, D.Flags)), D.Packaging)
                Lx.Add_FractionTwoByOne("Us", "=", "Sf", "·", "", "=", "Msd", "", "=", "Mrc", "", CStr(Math.Round(StressCheck, 2)), "")
            End If
        Else
            StressCheck = Double.NaN
            Lx.Add_SimpleEqual("Us", "=", "Nan", "No")
        End If

        Return StressCheck
    End Function
    ''' <summary>
    ''' Returns the index along RES.EL where the group's larger of StressCheck and StressCheckM is
    ''' greatest, skipping points marked Excluded for that group. StrMax starts at 0, so only
    ''' positive ratios count, and if none are positive or all points are excluded the result is 0.
    ''' Comparisons with NaN are false, so NaN ratios are never picked. On ties the earlier index
    ''' wins because the test is strict.
    ''' </summary>
    Public Function GetCriticalSTR_MomentPoint(ByRef tmpAna As WallAnalysis.WallSolver, ByRef iGroup As Integer) As Integer
        Dim iSIdxMax As Integer = 0
        Dim StrMax As Double
        For iGSt = 0 To tmpAna.RES.EL.GetUpperBound(0) Step 1
            'both isActive at the start of the Stage and at Initial condition
            If tmpAna.RES.Excluded(iGSt, iGroup) = True Then
                Continue For
            End If
            If tmpAna.RES.StressCheck(iGSt, iGroup) > StrMax Then
                iSIdxMax = iGSt
                StrMax = tmpAna.RES.StressCheck(iGSt, iGroup)
            End If
            If tmpAna.RES.StressCheckM(iGSt, iGroup) > StrMax Then
                iSIdxMax = iGSt
                StrMax = tmpAna.RES.StressCheckM(iGSt, iGroup)
            End If
        Next
        Return iSIdxMax
    End Function
    '''<summary> Initialize the RCWallClass </summary>
    Public Sub SetUpDefaultWall(ByRef Wall As WallDesign.Wall, ByRef CurrExcavationProjectSettings As ProjectInfoHelper.ProjectInfo2, ByVal u As Integer, ByRef InputModelMaterials As CountryLookup.ProjectModel)
        ' L0 and D0 scale the default lengths and section dimensions, and areas scale by D0
        ' squared. They stay 1 for unit systems below 3, so the literal defaults apply as written.
        ' From system 3 up, they are ratios between MaterialTable entry 0 and the entry at
        ' UnitSystem - 1.
        Dim L0 As Double = 1
        Dim D0 As Double = 1
        ' Wall is ByRef, so a wall created here replaces the caller's Nothing. An existing wall
        ' keeps its object and has the fields below overwritten.
        If Wall Is Nothing Then Wall = New WallDesign.Wall
        Wall.Width = 1 'just a default value
        If CurrExcavationProjectSettings.UnitSystem >= 3 Then
            L0 = UnitConversions.MaterialTable(0).L / UnitConversions.MaterialTable(CurrExcavationProjectSettings.UnitSystem - 1).L
            D0 = UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(CurrExcavationProjectSettings.UnitSystem - 1).Dx 'in model [mm] / In Section [in] -> Its to convert from model D [mm] to Section D [in]
            Wall.Width = 17 'just a default value
        End If
        Wall.Name = "Wall"
        Wall.WallType = WallTypeENUM.UserCustom
        Wall.WallTypeClassIndex = 18
        Wall.S = 1
        Wall.Sact = 1
        Wall.Spass = 1
        Wall.Swater = 1
        Wall.UsePileOffset = False
        Wall.PileOffset = 0
        Wall.PileOffsetStiffnessFactor = 0
        Wall.PileOffsetRigidBehavior = False
        Wall.Secant_NemptyPiles = 1
        ' Material values come from the first entry of each list in InputModelMaterials, so those
        ' lists need at least one element.
        Wall.Econc = InputModelMaterials.Concrete(0).E
        Wall.Fc = InputModelMaterials.Concrete(0).Fc
        Wall.FcTP = InputModelMaterials.Concrete(0).FcTP
        Wall.FyRebar = InputModelMaterials.RebarSteel(0).E
        Wall.FySteel = InputModelMaterials.Steel(0).Ft(0)
        Wall.Esteel = InputModelMaterials.Steel(0).E
        Wall.Beam.A = 1
        Wall.Beam.bf = CurrExcavationProjectSettings.Scale
        Wall.Beam.D = 15 * D0
        Wall.Beam.DES = ""
        Wall.Beam.Ixx = 1
        Wall.Beam.Iyy = 1
        Wall.Beam.k = 2
        Wall.Beam.Sxx = 1
        Wall.Beam.Syy = 1
        Wall.Beam.T = 85
        Wall.Beam.tf = 1
        Wall.Beam.tw = 1
        Wall.Beam.Type = 0
        Wall.Beam.IsComposite = False
        Wall.Beam.IsCustom = False
        Wall.Beam.IsFlat = False
        Wall.Beam.E = Wall.Esteel
        Wall.Beam.Fy = Wall.FySteel
        Wall.LxUnbraced_Subgrade = 60
        Wall.Lb = Math.Round(43 * L0, 1)
        Wall.Sheet.Area = Math.Round(85 * (D0 ^ 2), 1)
        Wall.Sheet.FlangeWidth = Math.Round(306 * D0, 3)
        Wall.Sheet.Country = "Eu"
        Wall.Sheet.Designation = ""
        Wall.Sheet.Height = Math.Round(306 * D0, 3)
        Wall.Sheet.HotRolled = "N"
        Wall.Sheet.Interlock = "JS"
        Wall.Sheet.Ixx = Double.NaN
        Wall.Sheet.Manufacturer = "JS"
        Wall.Sheet.Shape = "U"
        Wall.Sheet.Sxx = 0
        Wall.Sheet.Sxx = 0
        Wall.Sheet.Tf = Math.Round(17 * D0, 3)
        Wall.Sheet.Tw = Math.Round(17 * D0, 3)
        Wall.Sheet.Mass = 1
        Wall.Sheet.Alpha = 0
        ' The wall ends up with exactly one diaphragm section. The writes to RSbot(0) and RStop(0)
        ' below rely on SlabResetReinforcementLayers leaving an element 0 in each array.
        ReDim Wall.Diaphragm(0)
        Wall.Diaphragm(0) = New SectionModule.ConcreteSection(0)
        SlabReportHelpers.SlabResetReinforcementLayers(Wall.Diaphragm(0), 0, 0)
        Wall.Diaphragm(0).nLtop = 0
        Wall.Diaphragm(0).nLbot = 0
        Wall.Diaphragm(0).UseMultipleLayers = False
        Wall.UnreinforcedConcMatIndex = -1
        Wall.UseMultipleSlabs = False
        ReDim Wall.Offsets(0)
        Wall.Offsets(0) = 25
        Wall.Diaphragm(0).Height = Math.Round(306 * D0, 3)
        Wall.Diaphragm(0).FlangeWidth = CurrExcavationProjectSettings.Scale
        ' Area is computed from Height and FlangeWidth as just set, so those two assignments must
        ' stay before it. MomentOfInertiaX below also uses them through I_rect.
        Wall.Diaphragm(0).Area = Math.Round(Wall.Diaphragm(0).Height * Wall.Diaphragm(0).FlangeWidth, 3)

        Wall.Diaphragm(0).RSbot(0).SteelArea = 1
        Wall.Diaphragm(0).RStop(0).SteelArea = 1

        ' WebThickness is set again to 0 further down, and that later value is the one kept.
        Wall.Diaphragm(0).WebThickness = CurrExcavationProjectSettings.Scale
        Wall.Diaphragm(0).RSbot(0).CentreCoord = Math.Round(43 * D0, 3)
        Wall.Diaphragm(0).RStop(0).CentreCoord = Math.Round(43 * D0, 3)
        Wall.Diaphragm(0).ElasticModulus = InputModelMaterials.Concrete(0).E
        Wall.Diaphragm(0).Fall = 0
        Wall.Diaphragm(0).ConcreteStrength = InputModelMaterials.Concrete(0).Fc
        Wall.Diaphragm(0).Fmax = 0
        Wall.Diaphragm(0).SteelYieldStrength = InputModelMaterials.RebarSteel(0).Ft(0)
        Wall.Diaphragm(0).Type = 0
        Wall.Diaphragm(0).MomentOfInertiaX = Math.Round(SlabDesign.I_rect(Wall.Diaphragm(0).FlangeWidth, Wall.Diaphragm(0).Height), 0)
        Wall.Diaphragm(0).InertiaY = Math.Round(SlabDesign.I_rect(306, 15), 0)
        Wall.Diaphragm(0).Mmax = 0
        Wall.Diaphragm(0).Name = ""
        ' Position2 is what the DetermineUserBarsFromWall routines read as the bar count. Each
        ' default layer therefore yields 2 bars of CountryLookup.Rebars(17), centred 43 × D0 from
        ' its face.
        Wall.Diaphragm(0).RSbot(0).Position2 = 2
        Wall.Diaphragm(0).RStop(0).Position2 = 2
        Wall.Diaphragm(0).RSbot(0).Bar = CountryLookup.Rebars(17)
        Wall.Diaphragm(0).RStop(0).Bar = CountryLookup.Rebars(17)
        Wall.Diaphragm(0).Section = ""
        Wall.Diaphragm(0).FlangeThickness = Math.Round(306 * D0, 1)
        Wall.Diaphragm(0).WebThickness = 0
        Wall.Diaphragm(0).Weight = 0
        Wall.gConc = InputModelMaterials.Concrete(0).g
        Wall.gSteel = InputModelMaterials.Steel(0).g
        Wall.FcTP = InputModelMaterials.Concrete(0).FcTP
        Wall.UseReinforcement = False
        Wall.UsePlainConcrete = False
        Wall.CapThickness = 0
        Wall.LagIndex_Conc = 0
        Wall.LagIndex_Timber = 0
        Wall.LagType = 0
        Wall.LagPosition = 0
        Wall.Lag_Settings = New LaggingDesign.LaggingSettings
        Wall.MyBoxSheet = New SheetPileModule.SheetPile
    End Sub
    ''' <summary>
    ''' Reports whether the wall type counts as reinforced concrete, and returns two more results
    ''' through ByRef: UsesPConc and Sv, a shear reinforcement ratio. UsesPConc is False only in the
    ''' three branches that require UseReinforcement set and UsePlainConcrete zero. It is True for
    ''' WALL_RC_RD1, UserCustom, WALL_RC_D1C and any value with no Case. Sv is reset to 0 first, so
    ''' it stays 0 wherever no case sets it.
    ''' </summary>
    Public Function WallUsesRConcrete(ByRef Wall As WallDesign.Wall, ByRef UsesPConc As Boolean, ByRef Sv As Double, ByRef CurrExcavationProjectSettings As ProjectInfoHelper.ProjectInfo2) As Boolean
        Dim WallUsesRC = False
        Dim UseReinforcement As Boolean = True
        Sv = 0
        Select Case Wall.WallType
            Case WallTypeENUM.Undefined
                ' And evaluates both operands. Comparing the flag with 0 holds only when
                ' UsePlainConcrete is False, since True converts to -1.
                If Wall.UseReinforcement And Wall.UsePlainConcrete = 0 Then
                    WallUsesRC = True
                    UseReinforcement = False
                    ' Sv is 2 legs times the shear bar area, over vertical spacing times Span. For
                    ' example, area 100, spacing 200 and Span 1 give 1. Any exception while
                    ' computing it, such as a missing diaphragm, leaves Sv at 0.
                    Try
                        Sv = 2 * Wall.Diaphragm(0).ShearRebar.SteelArea / (Wall.Diaphragm(0).ShearSpacingVertical * CurrExcavationProjectSettings.Span)
                    Catch ex As Exception
                        Sv = 0
                    End Try
                End If
            Case WallTypeENUM.UserCustom
                WallUsesRC = False
            Case WallTypeENUM.WALL_RC_S
                If Wall.UseReinforcement And Wall.UsePlainConcrete = 0 Then
                    WallUsesRC = True
                    UseReinforcement = False
                    Try
                        Sv = 2 * Wall.Diaphragm(0).ShearRebar.SteelArea / (Wall.Diaphragm(0).ShearSpacingVertical * CurrExcavationProjectSettings.Span)
                    Catch ex As Exception
                        Sv = 0
                    End Try
                End If
            Case WallTypeENUM.WALL_RC_S1
                If Wall.UseReinforcement And Wall.UsePlainConcrete = 0 Then
                    WallUsesRC = True
                    UseReinforcement = False
                    Try
                        Sv = 2 * Wall.Diaphragm(0).ShearRebar.SteelArea / (Wall.Diaphragm(0).ShearSpacingVertical * CurrExcavationProjectSettings.Span)
                    Catch ex As Exception
                        Sv = 0
                    End Try
                End If
            ' This case takes the number of legs from the section width over the horizontal
            ' spacing instead of a fixed 2. FlangeWidth 1000, horizontal spacing 250, area 100,
            ' vertical spacing 200 and Span 1 give 4 × 100 / 200 = 2. It does not check
            ' UseReinforcement.
            Case WallTypeENUM.WALL_RC_RD1
                WallUsesRC = True
                UseReinforcement = True
                Try
                    Sv = Wall.Diaphragm(0).FlangeWidth / Wall.Diaphragm(0).ShearSpacingHorizontal * Wall.Diaphragm(0).ShearRebar.SteelArea / (Wall.Diaphragm(0).ShearSpacingVertical * CurrExcavationProjectSettings.Span)
                Catch ex As Exception
                    Sv = 0
                End Try
            Case WallTypeENUM.WALL_RC_D1C
                WallUsesRC = False
        End Select
        UsesPConc = UseReinforcement
        Return WallUsesRC
    End Function

    ''' <summary>Reinforced concrete wall kinds that Wall.WallType holds for the RC wall class</summary>
    Private Enum WallTypeENUM
        ''' <summary>
        ''' Undefined, WALL_RC_S, WALL_RC_S1 and WALL_RC_RD1 can make WallUsesRConcrete return True.
        ''' UserCustom, the type SetUpDefaultWall assigns, and WALL_RC_D1C never do.
        ''' </summary>
        Undefined = 0
        UserCustom = 1
        WALL_RC_S = 2
        WALL_RC_S1 = 3
        WALL_RC_RD1 = 4
        WALL_RC_D1C = 5
    End Enum
End Module
