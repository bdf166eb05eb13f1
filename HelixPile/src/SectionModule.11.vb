Partial Module SectionModule
    ' ConcreteSection.Type as the slab design reads it: 0 rectangle, 1 T, 2 C/U, 3 I (the codes the shear
    ' routines and ReturnDescribeShape give); no file gives the reversed L a code, it takes 5, the first
    ' number no shape uses.
    Public Enum SectionShape
        ''' <summary>
        ''' Code 0 is the case the RECT_ routines, Return_ACI_pw and both describe functions treat
        ''' with FlangeWidth as the section's breadth and Height as its depth.
        ''' </summary>
        Rect = 0
        T_beam = 1
        CEE = 2
        I_beam = 3
        ''' <summary>
        ''' No Select or If branch in ConcreteSection tests code 5, so a section of this type takes
        ''' the Else paths: Return_ACI_pw divides by Area, Return_Asw uses its default multiplier,
        ''' and both describe functions return Nothing.
        ''' </summary>
        L_reverse = 5
    End Enum
    Partial Public Class ConcreteSection




        ''' <summary>
        ''' Counts the tendons implied by the layout and multiplies the count by one per-bar force:
        ''' jackPercentage scaled by the resource constant at index 88, times the area of the bar
        ''' type at PrestressBarIndex in the project's rebar table. ReturnTotalprestressTensionCap
        ''' repeats the same counting, so a change to one layout's bar count must be made in both.
        ''' </summary>
        Public Function returnTotalprestressForce() As Double
            ' Assigning Nothing to a Double gives 0, so a layout outside the four codes returns 0,
            ' and the layer loop below starts its sum from 0.
            Dim Fp As Double = Nothing
            If Prestress.PrestressBarLayout = PrestressLayoutEnum.SingleLine Then
                ' One line of NbarsX bars. For example, 5 bars give 5 times the per-bar force.
                Fp = Prestress.PrestressSet_NbarsX * (Prestress.jackPercentage / BinaryResources.GetDouble(88) * MOD_3D_Project.Project3D.RebarUnitEntries(Prestress.PrestressBarIndex).Area)
            ElseIf Prestress.PrestressBarLayout = PrestressLayoutEnum.TwoLine Then
                ' The count is two full lines plus two side lines less their shared corners. With
                ' NbarsX = 4 this gives 4*2 + 2*(4-2) = 12 bars.
                Fp = (Prestress.PrestressSet_NbarsX * 2 + 2 * (Prestress.PrestressSet_NbarsX - 2)) * (Prestress.jackPercentage / BinaryResources.GetDouble(88) * MOD_3D_Project.Project3D.RebarUnitEntries(Prestress.PrestressBarIndex).Area)
            ElseIf Prestress.PrestressBarLayout = PrestressLayoutEnum.RectangularGrid Then
                ' The count is bars around the grid's perimeter. With NbarsX = 3 and NbarsY = 2 it
                ' gives 2*(3+2) = 10 bars.
                Fp = (2 * (Prestress.PrestressSet_NbarsX + Prestress.PrestressSet_NbarsY)) * (Prestress.jackPercentage / BinaryResources.GetDouble(88) * MOD_3D_Project.Project3D.RebarUnitEntries(Prestress.PrestressBarIndex).Area)
            ElseIf Prestress.PrestressBarLayout = PrestressLayoutEnum.ThreeOrMoreLines Then
                ' Sums nBars over every layer, all using the same bar type. An empty Layers list
                ' leaves the result at 0.
                For j = 0 To Prestress.Layers.Count - 1
                    Fp += Prestress.Layers(j).nBars * (Prestress.jackPercentage / BinaryResources.GetDouble(88) * MOD_3D_Project.Project3D.RebarUnitEntries(Prestress.PrestressBarIndex).Area)
                Next
            End If

            Return Fp
        End Function

        ''' <summary>
        ''' Uses the same bar counts as returnTotalprestressForce, but multiplies only by the bar
        ''' area, without the jack factor. The result is total tendon steel area, and an unknown
        ''' layout gives 0.
        ''' </summary>
        Public Function ReturnTotalprestressTensionCap() As Double
            Dim Fp As Double = Nothing
            If Prestress.PrestressBarLayout = PrestressLayoutEnum.SingleLine Then
                Fp = Prestress.PrestressSet_NbarsX * MOD_3D_Project.Project3D.RebarUnitEntries(Prestress.PrestressBarIndex).Area
            ElseIf Prestress.PrestressBarLayout = PrestressLayoutEnum.TwoLine Then
                Fp = (Prestress.PrestressSet_NbarsX * 2 + 2 * (Prestress.PrestressSet_NbarsX - 2)) * MOD_3D_Project.Project3D.RebarUnitEntries(Prestress.PrestressBarIndex).Area
            ElseIf Prestress.PrestressBarLayout = PrestressLayoutEnum.RectangularGrid Then
                Fp = (2 * (Prestress.PrestressSet_NbarsX + Prestress.PrestressSet_NbarsY)) * MOD_3D_Project.Project3D.RebarUnitEntries(Prestress.PrestressBarIndex).Area
            ElseIf Prestress.PrestressBarLayout = PrestressLayoutEnum.ThreeOrMoreLines Then
                For j = 0 To Prestress.Layers.Count - 1
                    Fp += Prestress.Layers(j).nBars * MOD_3D_Project.Project3D.RebarUnitEntries(Prestress.PrestressBarIndex).Area
                Next
            End If
            Return Fp
        End Function

        ''' <summary>
        ''' Returns the larger of the concrete Height and each steel beam's profile depth D, so a
        ''' steel profile that projects beyond the concrete sets the depth. For example, Height 400
        ''' with beams of D 300 and 500 returns 500. Beams are read only when HasSteelBeams is set
        ''' and the list exists.
        ''' </summary>
        Public Function ReturnSectionDepth() As Double
            Dim Hret As Double 'Višina poprečnog presjeka
            Hret = Height
            If Me.HasSteelBeams AndAlso Me.SteelBeams IsNot Nothing Then
                For j = 0 To Me.SteelBeams.Count - 1
                    Hret = Math.Max(Hret, Me.SteelBeams(j).SteelSection.D)
                Next
            End If
            Return Hret
        End Function

        ''' <summary>
        ''' Looks up the section's own material indices in the arrays passed in, and takes the first
        ''' entry of the rebar material's Stresses as the yield strength. Pass_Fcd_Fyd reads the two
        ''' fields set here, so this must run first.
        ''' </summary>
        Public Sub SetFcFy(ByRef ConcMat() As MaterialRoutines.Material, ByRef RebarMat() As MaterialRoutines.Material)
            ConcreteStrength = ConcMat(ConcMatIndex).CompressiveStrength
            SteelYieldStrength = RebarMat(RebarMatIndex).Stresses(0)
        End Sub
        'GLAVNA funkcija dimenzionirani fcd i fyd
        ''' <summary>
        ''' Function Pass_Fcd_Fyd is used to return 
        ''' design strengths of concrete and steel to be used in deformation analysis and 
        ''' for dimensioning the section
        ''' </summary>
        ''' <param name="Ec">existing class containing general concrete parameters</param>
        Public Sub Pass_Fcd_Fyd(ByRef Ec As ConcreteCodeDefaults.ConcreteCode)

            ' The partial safety factors for concrete and steel come from the code defaults
            ' object; neither input field is changed here.
            Dim yC As Double = Ec.gConc

            Dim ys As Double = Ec.gSteel

            Dim ay As Double = Ec.TensionStrength
            Dim ab As Double = Ec.ShearLimit

            ' Under ACI the shear limit from the defaults is ignored and replaced by the resource
            ' constant at index 9.
            If Ec.IsACI Then ab = BinaryResources.GetDouble(9)

            ' The design values are written into ConcreteDesignStrength and DesignSteelYield,
            ' which later design steps read instead of the raw strengths.
            Dim c As New ShearDesign.ShearCalculator
            ConcreteDesignStrength = c.Return_Fcd(ConcreteStrength, yC, ay, ab)

            DesignSteelYield = c.Return_Fyd(SteelYieldStrength, ys)
        End Sub

        ''' <summary>
        ''' This function returns rescaled section 
        ''' </summary>
        ''' <param name="c">interaction factor</param>
        ''' <param name="onlyConcRect">if exterior steel in present then treat special, not only rescale concrete part</param>
        ''' <returns></returns>
        Public Function RescaleSection(ByVal c As Double, ByVal onlyConcRect As Boolean) As ConcreteSection

            ' Decides whether to rescale. Type 10 is always rescaled. Type 9 is rescaled only when
            ' its first steel beam has SteelSection.Type 1, so SteelBeams(0) must exist. Any other
            ' type, when onlyConcRect is True, is rescaled only if it is Type 4. When a test
            ' fails, the caller gets Me itself rather than a copy.
            If Me.Type <> 10 Then
                If Me.Type = 9 Then
                    If Me.SteelBeams(0).SteelSection.Type <> 1 Then Return Me
                ElseIf onlyConcRect AndAlso Me.Type <> 4 Then
                    Return Me 'Exterior steel aren't rescaled, just return original section
                End If
            End If

            ' The scaling below is applied to mySectionCopy, after Copy fills it from Me.
            Dim mySectionCopy As New ConcreteSection(1)
            Me.Copy(mySectionCopy)
            'Exec factor
            mySectionCopy.Height *= c 'multiply with exec.factor

            ' Area and the moment of inertia are recomputed from the scaled Height alone, with
            ' resource constants, for every type that reaches this point; FlangeWidth and the
            ' other dimensions play no part in them.
            mySectionCopy.Area = BinaryResources.GetDouble(231) * mySectionCopy.Height ^ BinaryResources.GetDouble(11)
            mySectionCopy.MomentOfInertiaX = BinaryResources.GetDouble(10) * mySectionCopy.Height ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(244)
            ' Both axes get the same inertia value.
            mySectionCopy.InertiaY = mySectionCopy.MomentOfInertiaX

            ' Each remaining dimension is multiplied by c. For example, with c = 0.9 a FlangeWidth
            ' of 300 becomes 270.
            mySectionCopy.FlangeWidth *= c 'all dimension rescaled
            mySectionCopy.FlangeThickness *= c
            mySectionCopy.WebThickness *= c

            ' User bar end points are scaled about the coordinate origin, so a bar at X1 = 100
            ' moves to 90 when c = 0.9.
            If mySectionCopy.UserRebars IsNot Nothing AndAlso mySectionCopy.UserRebars.Count > 0 Then
                'user rebar inside circle
                For j = 0 To mySectionCopy.UserRebars.Count - 1
                    mySectionCopy.UserRebars(j).X1 *= c
                    mySectionCopy.UserRebars(j).Y1 *= c
                    mySectionCopy.UserRebars(j).X2 *= c
                    mySectionCopy.UserRebars(j).Y2 *= c
                Next
            End If

            ' The count is read from Me while the loop runs over the copy, so Me.SteelBeams must
            ' not be Nothing here. Only exterior beams whose profile Type is 1 are resized;
            ' interior beams and other profiles keep their original properties.
            If Me.SteelBeams.Count > 0 Then
                For j = 0 To mySectionCopy.SteelBeams.Count - 1

                    If Not mySectionCopy.SteelBeams(j).IsInterior AndAlso mySectionCopy.SteelBeams(j).SteelSection.Type = 1 Then RescaleSteelPipe(mySectionCopy.SteelBeams(j).SteelSection, c)

                Next
            End If

            Return mySectionCopy

        End Function

        ''' <summary>
        ''' Multiplies the outer diameter by c but leaves the wall thickness tP as it is. It then
        ''' recomputes area, inertia, torsion constant and both section moduli from the new D
        ''' through StrutFunctions with code 10. D must be scaled first, because every later call
        ''' reads it. The y-axis values copy the x-axis values.
        ''' </summary>
        Public Sub RescaleSteelPipe(ByRef a1 As SteelBeamXml.SteelBeamSection, ByRef c As Double)
            Dim SecCode As Integer = 10
            a1.D *= c
            a1.A = StrutFunctions.PipeA(a1.D, a1.tP, SecCode)

            a1.Ixx = StrutFunctions.PipeI(a1.D, a1.tP, SecCode)
            a1.Iyy = a1.Ixx

            a1.J = StrutFunctions.PipeJ(a1.D, a1.tP, SecCode)

            a1.Sxx = StrutFunctions.PipeSxx(a1.D, a1.tP, SecCode)
            a1.Syy = a1.Sxx

            a1.Zxx = StrutFunctions.PipeZ(a1.D, a1.tP, SecCode)
            a1.Zyy = a1.Zxx
        End Sub


        ''' <summary>
        ''' Applies the same area update to the four side arrays in the order top, bottom, left,
        ''' right.
        ''' </summary>
        Public Sub SetReinforcementLayerAreas() 'This function loops throug all sets and all its substructures
            Me.SetReinforcementSetAreas(Me.RStop)
            Me.SetReinforcementSetAreas(Me.RSbot)
            Me.SetReinforcementSetAreas(Me.RSleft)
            Me.SetReinforcementSetAreas(Me.RSright)
        End Sub

        ''' <summary>
        ''' Stores each group's steel area as Position2 times its bar's area, so Position2 acts as
        ''' the bar count. For example, 4 bars of 201 give 804. A Nothing array is skipped without
        ''' error.
        ''' </summary>
        Public Sub SetReinforcementSetAreas(ByRef arr() As RebarGroup) 'This function loops through a one set
            If arr IsNot Nothing Then
                For j = 0 To arr.GetUpperBound(0)
                    arr(j).SteelArea = arr(j).Position2 * arr(j).Bar.SteelArea
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds a short label by joining decoded text pieces with dimensions rounded to
        ''' GeneralInfo.ah digits, and some cases also add the GeneralInfo.d suffix. Type 9 gets
        ''' text only. Any Type outside 0, 1, 4, 7, 8 and 9 returns Nothing, so callers must handle
        ''' a missing label.
        ''' </summary>
        Public Function ReturnQuickDescribeShape() As String
            Dim endS As String = Nothing
            Select Case Me.Type
                Case 0
                    endS = TextDecoder.Decode(Nothing, 59450) & Math.Round(FlangeWidth, MOD_3D_Project.Project3D.GeneralInfo.ah) & TextDecoder.Decode(Nothing, 60284) & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah)  'bxh
                Case 4
                    endS = GeometryHelpers.ConfigTextTwo & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah) & MOD_3D_Project.GeneralInfo.d  'Dia
                Case 7
                    endS = GeometryHelpers.ConfigTextTwo & TextDecoder.Decode(Nothing, 58723) & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah) & MOD_3D_Project.GeneralInfo.d & TextDecoder.Decode(Nothing, 57807) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode(Nothing, 61888) & Math.Round(Dinside, MOD_3D_Project.Project3D.GeneralInfo.ah) & MOD_3D_Project.GeneralInfo.d
                Case 8
                    endS = TextDecoder.Decode(Nothing, 63011) & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah) & MOD_3D_Project.GeneralInfo.d
                Case 1
                    endS = TextDecoder.Decode(Nothing, 60024) & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah) & TextDecoder.Decode(Nothing, 57917) &
                       Math.Round(FlangeWidth, MOD_3D_Project.Project3D.GeneralInfo.ah) & TextDecoder.Decode(Nothing, 57507) &
                       Math.Round(FlangeThickness, MOD_3D_Project.Project3D.GeneralInfo.ah) & TextDecoder.Decode(Nothing, 59029) & Math.Round(WebThickness, MOD_3D_Project.Project3D.GeneralInfo.ah)
                Case 9
                    endS = TextDecoder.Decode(Nothing, 58609)
            End Select

            Return endS
        End Function

        ''' <summary>
        ''' Covers the same cases as ReturnQuickDescribeShape but with its own text pieces. For Type
        ''' 9 it appends the rounded Height only when SteelSecHasConc is True.
        ''' </summary>
        Public Function ReturnDescribeShape() As String
            Dim endS As String = Nothing
            Select Case Me.Type
                Case 0
                    endS = TextDecoder.Decode(Nothing, 61233) & Math.Round(FlangeWidth, MOD_3D_Project.Project3D.GeneralInfo.ah) & TextDecoder.Decode(Nothing, 57579) & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah)
                Case 4
                    endS = TextDecoder.Decode(Nothing, 57673) & GeometryHelpers.ConfigTextTwo & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah) & MOD_3D_Project.GeneralInfo.d 'Dia
                Case 7
                    endS = TextDecoder.Decode(Nothing, 59007) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode(Nothing, 57659) & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah) & MOD_3D_Project.GeneralInfo.d & TextDecoder.Decode(Nothing, 60796) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode(Nothing, 58714) & Math.Round(Dinside, MOD_3D_Project.Project3D.GeneralInfo.ah) & MOD_3D_Project.GeneralInfo.d
                Case 8
                    endS = TextDecoder.Decode(Nothing, 60099) & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah) & MOD_3D_Project.GeneralInfo.d
                Case 1
                    endS = TextDecoder.Decode(Nothing, 59351) & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah) & TextDecoder.Decode(Nothing, 58495) &
                       Math.Round(FlangeWidth, MOD_3D_Project.Project3D.GeneralInfo.ah) & TextDecoder.Decode(Nothing, 57763) &
                       Math.Round(FlangeThickness, MOD_3D_Project.Project3D.GeneralInfo.ah) & TextDecoder.Decode(Nothing, 58263) & Math.Round(WebThickness, MOD_3D_Project.Project3D.GeneralInfo.ah)
                Case 9
                    endS = TextDecoder.Decode(Nothing, 57413)
                    If Me.SteelSecHasConc = True Then
                        endS &= TextDecoder.Decode(Nothing, 58780) & Math.Round(Height, MOD_3D_Project.Project3D.GeneralInfo.ah) & MOD_3D_Project.GeneralInfo.d
                    End If
            End Select

            Return endS
        End Function

        ''' <summary>
        ''' Returns one entry per exterior steel beam, in list order. Each entry is the profile
        ''' name, a decoded separator, Fy rounded to RoundingDigits, and the unit suffix. With no
        ''' beams it returns an empty list, never Nothing.
        ''' </summary>
        Public Function ReturnExtShapeDescribe() As List(Of String)
            Dim endS As String
            Dim ns As New List(Of String)

            If Me.HasSteelBeams AndAlso Me.SteelBeams IsNot Nothing AndAlso Me.SteelBeams.Count > 0 Then
                For j = 0 To Me.SteelBeams.Count - 1

                    If Not Me.SteelBeams(j).IsInterior Then  'not interior
                        endS = Me.SteelBeams(j).SteelSection.Section & TextDecoder.Decode(Nothing, 60543) & Math.Round(Me.SteelBeams(j).SteelSection.Fy, MOD_3D_Project.Project3D.GeneralInfo.RoundingDigits) & MOD_3D_Project.GeneralInfo.m
                        ns.Add(endS)
                    End If

                Next
            End If

            Return ns
        End Function

        ''' <summary>
        ''' Mirrors ReturnExtShapeDescribe for interior beams, so together the two lists hold one
        ''' entry for every steel beam.
        ''' </summary>
        Public Function ReturnIntShapeDescribe() As List(Of String)
            Dim endS As String
            Dim ns As New List(Of String)
            If Me.HasSteelBeams AndAlso Me.SteelBeams IsNot Nothing AndAlso Me.SteelBeams.Count > 0 Then
                For j = 0 To Me.SteelBeams.Count - 1
                    If Me.SteelBeams(j).IsInterior Then  'interior
                        endS = Me.SteelBeams(j).SteelSection.Section & TextDecoder.Decode(Nothing, 61672) & Math.Round(Me.SteelBeams(j).SteelSection.Fy, MOD_3D_Project.Project3D.GeneralInfo.RoundingDigits) & MOD_3D_Project.GeneralInfo.m
                        ns.Add(endS)
                    End If
                Next
            End If
            Return ns
        End Function

        ''' <summary>
        ''' Divides the total longitudinal bar area from ReturnTotalLongBarArea by a width times Dv.
        ''' Type 0 uses FlangeWidth; types 1, 2, 3 and 6 use WebThickness; type 4 uses a term built
        ''' from Dv and resource constants; any other type uses Area. For example, 1500 / (300 *
        ''' 450) gives about 0.0111. A zero divisor yields Infinity or NaN rather than an exception.
        ''' </summary>
        Public Function Return_ACI_pw(ByRef Dv As Double) As Double
            Dim As_Tens As Double = Me.ReturnTotalLongBarArea()
            Dim ret_pw As Double
            If Type = 0 Then
                ret_pw = As_Tens / (FlangeWidth * Dv)
            ElseIf Type = 6 Then
                ret_pw = As_Tens / (WebThickness * Dv)
            ElseIf Type = 2 Then
                ret_pw = As_Tens / (WebThickness * Dv)
            ElseIf Type = 1 Then
                ret_pw = As_Tens / (WebThickness * Dv)
            ElseIf Type = 3 Then
                ret_pw = As_Tens / (WebThickness * Dv)
            ElseIf Type = 4 Then
                ' Only Dv enters this divisor; no width field is read for type 4.
                ret_pw = As_Tens / (BinaryResources.GetDouble(10) * Dv ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15))
            Else
                ret_pw = As_Tens / Area
            End If

            Return ret_pw
        End Function

        ''' <summary>
        ''' Returns a multiplier times ShearRebar.SteelArea. The multiplier is the resource constant
        ''' at index 11 by default. For Type 0 with a1 True it is FlangeWidth /
        ''' ShearSpacingHorizontal, so width 300 and spacing 100 give 3 times the bar area. For
        ''' types 4, 7 and 8 with IsSpiral it is the constant at index 9.
        ''' </summary>
        Public Function Return_Asw(ByVal a1 As Boolean) As Double
            Dim Aven As Double
            If Type = 0 Then
                Aven = BinaryResources.GetDouble(11)
                If a1 = True Then Aven = FlangeWidth / ShearSpacingHorizontal
            ElseIf Type = 1 Then
                Aven = BinaryResources.GetDouble(11)
            ElseIf Type = 4 Or Type = 7 Or Type = 8 Then
                Aven = BinaryResources.GetDouble(11)
                If IsSpiral Then Aven = BinaryResources.GetDouble(9)

            Else
                Aven = BinaryResources.GetDouble(11)
            End If

            Return Aven * ShearRebar.SteelArea
        End Function

        ''' <summary>
        ''' The depth is measured from the first bar group: IsTop True uses RSbot(0) and False uses
        ''' RStop(0). RStop(0) must exist in both cases. For example, Height 500 with CentreCoord 50
        ''' gives 450.
        ''' </summary>
        Public Function Return_Dv(ByRef IsTop As Boolean) As Double

            Dim Dv As Double = Height - RStop(0).CentreCoord

            If IsTop Then Dv = Height - RSbot(0).CentreCoord
            Select Case Type
                ' For types 4 and 8 the result is replaced by the resource constant at index 247
                ' times a combination of Height and the RStop(0) depth, whatever IsTop is.
                Case 4, 8
                    Dim dArea As Double = Height / BinaryResources.GetDouble(11) + (Height - RStop(0).CentreCoord) / BinaryResources.GetDouble(10)

                    Dv = BinaryResources.GetDouble(247) * dArea

            End Select

            Return Dv
        End Function

        ''' <summary>
        ''' Same depth as Return_D, without the type-specific override. Height 500 and CentreCoord
        ''' 60 give 440.
        ''' </summary>
        Public Function Return_D(ByRef IsTop As Boolean) As Double

            Dim D As Double = Height - RStop(0).CentreCoord

            If IsTop Then D = Height - RSbot(0).CentreCoord

            Return D
        End Function

        '**********************************************************
        'Start3D
        Public Function RECT_IgrossXX(ByRef FiberSj As Double, ByRef yBar As Double, ByRef Total_A As Double) As Double
            Dim IgrossXX As Double
            Dim AL As Double, AR As Double, d2 As Double, d3 As Double
            Dim IAs1 As Double, IAs2 As Double


            ' Top groups measure CentreCoord from the top face, while bottom groups below use
            ' Height minus CentreCoord. d2 and d3 read each group's stored SteelArea, the value
            ' SetReinforcementSetAreas writes, whereas AL and AR recompute area from
            ' Bar.SteelArea.
            For Each r1 As RebarGroup In Me.RStop
                AL += r1.Position2 * r1.Bar.SteelArea
                d2 += r1.Position2 * r1.SteelArea * (FiberSj - BinaryResources.GetDouble(9)) * r1.CentreCoord
            Next
            For Each r1 As RebarGroup In Me.RSbot
                AR += r1.Position2 * r1.Bar.SteelArea
                d3 += r1.Position2 * r1.SteelArea * (FiberSj - BinaryResources.GetDouble(9)) * (Height - r1.CentreCoord)
            Next

            ' Total_A is returned through its ByRef argument: the concrete rectangle plus the bars
            ' weighted by FiberSj less the constant at index 9.
            Total_A = Me.FlangeWidth * Me.Height + (FiberSj - BinaryResources.GetDouble(9)) * (AL + AR)

            ' yBar is also written back to the caller; the inertia sums below measure bar
            ' distances from it.
            yBar = (Me.FlangeWidth * Height ^ BinaryResources.GetDouble(11) + d3 + d2) / (Me.FlangeWidth * Me.Height + AL + AR)

            For Each r1 As RebarGroup In Me.RStop
                IAs1 += r1.Position2 * r1.Bar.SteelArea * (yBar - r1.CentreCoord) ^ BinaryResources.GetDouble(11)
            Next
            For Each r1 As RebarGroup In Me.RSbot
                IAs2 += r1.Position2 * r1.Bar.SteelArea * (Me.Height - r1.CentreCoord - yBar) ^ BinaryResources.GetDouble(11)
            Next

            ' Adds the rectangle's own term, its parallel-axis term about yBar, and the weighted
            ' bar terms from the two loops.
            IgrossXX = Me.FlangeWidth * Me.Height ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95) + FlangeWidth * Me.Height * (Me.Height / BinaryResources.GetDouble(11) - yBar) ^ BinaryResources.GetDouble(11) + (FiberSj - BinaryResources.GetDouble(9)) * (IAs1 + IAs2)

            Return IgrossXX
        End Function

        ''' <summary>
        ''' Evaluates a single expression from its arguments and changes none of them, though all
        ''' are passed ByRef. Igross and MaxForce must be nonzero.
        ''' </summary>
        Public Function McrackingRECT(ByRef Fy As Double, ByRef yBar As Double, ByRef yT As ProjectInfoHelper.ProjectInfo2, ByRef frp As Double, _
        ByRef Igross As Double, ByRef MaxForce As Double) As Double 'output
            Dim Mcra As Double

            Mcra = (Fy * yT.Ratio + frp / Igross) * yBar / MaxForce * yT.Span

            Return Mcra
        End Function

        ''' <summary>
        ''' Uses only the first group of the chosen side: IsTop picks RStop, otherwise RSbot. kx
        ''' should be the depth from FindNeutralAxisRectSimpleDepth called with the same pb1 and
        ''' side.
        ''' </summary>
        Public Function RECT_IcrackXXSimple(ByRef pb1 As Double, ByRef IsTop As Boolean, ByRef kx As Double) As Double
            Dim As1 As Double, d1 As Double
            If IsTop Then
                As1 = RStop(0).Position2 * RStop(0).Bar.SteelArea
                d1 = Me.Height - RStop(0).CentreCoord
            Else
                As1 = RSbot(0).Position2 * RSbot(0).Bar.SteelArea
                d1 = Me.Height - RSbot(0).CentreCoord
            End If

            Return Me.FlangeWidth * kx ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(43) + pb1 * As1 * (d1 - kx) ^ BinaryResources.GetDouble(11)
        End Function

        ''' <summary>
        ''' Solves for the neutral axis depth from ns1 = b / (pb1 * As) and ns2 = d, giving kx =
        ''' (sqrt(k11*ns1*ns2 + k9) - k9) / ns1. The first group of the chosen side must exist, with
        ''' nonzero pb1 and bar area. The kx returned here feeds RECT_IcrackXXSimple and
        ''' RECT_fsReinforcementSimple.
        ''' </summary>
        Public Function FindNeutralAxisRectSimpleDepth(ByRef pb1 As Double, ByRef Top As Boolean) As Double

            Dim ns1 As Double, ns2 As Double
            Dim ns, kx As Double

            If Top = True Then
                ns1 = Me.FlangeWidth / (pb1 * RStop(0).Position2 * RStop(0).Bar.SteelArea)
                ns2 = Me.Height - RStop(0).CentreCoord
                ns = Math.Sqrt(BinaryResources.GetDouble(11) * ns1 * ns2 + BinaryResources.GetDouble(9)) - BinaryResources.GetDouble(9)
                kx = ns / ns1
            Else
                ns1 = Me.FlangeWidth / (pb1 * RSbot(0).Position2 * RSbot(0).Bar.SteelArea)
                ns2 = Me.Height - RSbot(0).CentreCoord
                ns = Math.Sqrt(BinaryResources.GetDouble(11) * ns1 * ns2 + BinaryResources.GetDouble(9)) - BinaryResources.GetDouble(9)
                kx = ns / ns1
            End If

            Return kx
        End Function

        ''' <summary>
        ''' Divides the moment by the first group's area times the lever arm, which is d1 less kx
        ''' over the constant at index 43. kx must come from FindNeutralAxisRectSimpleDepth for the
        ''' same side.
        ''' </summary>
        Public Function RECT_fsReinforcementSimple(ByRef pb1 As Double, ByRef Ma2 As Double, ByRef IsTop As Boolean, ByRef kx As Double) As Double
            Dim As1 As Double, d1 As Double
            If IsTop Then
                As1 = RStop(0).Position2 * RStop(0).Bar.SteelArea
                d1 = Me.Height - RStop(0).CentreCoord
            Else
                As1 = RSbot(0).Position2 * RSbot(0).Bar.SteelArea
                d1 = Me.Height - RSbot(0).CentreCoord
            End If

            Return Ma2 / (As1 * (d1 - kx / BinaryResources.GetDouble(43)))
        End Function

        ''' <summary>
        ''' Hands each side's groups, with the section's own ShearRebar, to
        ''' RebarGroup.SetCvalueFromCclear, in the same side order as SetReinforcementLayerAreas.
        ''' </summary>
        Public Sub SetCvalueAll()
            RebarGroup.SetCvalueFromCclear(Me.RStop, Me.ShearRebar)
            RebarGroup.SetCvalueFromCclear(Me.RSbot, Me.ShearRebar)
            RebarGroup.SetCvalueFromCclear(Me.RSleft, Me.ShearRebar)
            RebarGroup.SetCvalueFromCclear(Me.RSright, Me.ShearRebar)
        End Sub

        ''' <summary>
        ''' Same pass over the four sides, but with a rebar and value supplied by the caller in
        ''' place of the section's ShearRebar.
        ''' </summary>
        Public Sub SetCvalueAll(ByRef MytHEXACT As Double, ByRef frmR As SlabDesign.Rebar)
            RebarGroup.SetCvalueFromCclear(Me.RStop, frmR, MytHEXACT)
            RebarGroup.SetCvalueFromCclear(Me.RSbot, frmR, MytHEXACT)
            RebarGroup.SetCvalueFromCclear(Me.RSleft, frmR, MytHEXACT)
            RebarGroup.SetCvalueFromCclear(Me.RSright, frmR, MytHEXACT)
        End Sub


        ''' <summary>
        ''' Runs the reverse conversion over the four sides with the section's ShearRebar.
        ''' </summary>
        Public Sub SetCclearFromC()
            'pomocni set Cclear iz C tj samo intrerna kalkulacija
            RebarGroup.SetCclearvalueFromC(Me.RStop, Me.ShearRebar)
            RebarGroup.SetCclearvalueFromC(Me.RSbot, Me.ShearRebar)
            RebarGroup.SetCclearvalueFromC(Me.RSleft, Me.ShearRebar)
            RebarGroup.SetCclearvalueFromC(Me.RSright, Me.ShearRebar)
        End Sub

        ''' <summary>
        ''' Reverse conversion using the caller's rebar and value.
        ''' </summary>
        Public Sub SetCclearFromC(ByRef MytHEXACT As Double, ByRef frmRv As SlabDesign.Rebar)
            'samo za ucitavanje u formu umjesto Cclear je ucitni C vrijednost
            RebarGroup.SetCclearvalueFromC(Me.RStop, frmRv, MytHEXACT)
            RebarGroup.SetCclearvalueFromC(Me.RSbot, frmRv, MytHEXACT)
            RebarGroup.SetCclearvalueFromC(Me.RSleft, frmRv, MytHEXACT)
            RebarGroup.SetCclearvalueFromC(Me.RSright, frmRv, MytHEXACT)
        End Sub

    End Class
    ''' <summary>
    ''' A steel profile placed in the section at a centroid. RescaleSection and the describe
    ''' functions read its IsInterior flag.
    ''' </summary>
    Public Structure PositionedSteelBeam
        Public SteelSection As SteelBeamXml.SteelBeamSection 'This is from internal db
        Public CentroidX As Double
        Public CentroidY As Double

        ''' <summary>
        ''' True sends the beam to ReturnIntShapeDescribe and keeps RescaleSection from resizing it;
        ''' False makes it exterior.
        ''' </summary>
        Public IsInterior As Boolean
    End Structure

    ''' Prestress.PrestressBarLayout, as the reinforcement description reads it: one layer (0), two
    ''' lines (1), a rectangular grid (2), a set of layers (3).
    Public Enum PrestressLayoutEnum As Integer
        ''' <summary>
        ''' The count formulas in returnTotalprestressForce and ReturnTotalprestressTensionCap
        ''' depend on these codes: SingleLine uses NbarsX, TwoLine and RectangularGrid derive
        ''' perimeter counts, and ThreeOrMoreLines sums Layers.
        ''' </summary>
        SingleLine = 0
        TwoLine = 1
        RectangularGrid = 2
        ThreeOrMoreLines = 3
    End Enum
End Module
