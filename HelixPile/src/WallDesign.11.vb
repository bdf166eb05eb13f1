Partial Module WallDesign

    ''' <summary>
    ''' Computes the shear capacity of a steel plate wall for each element of stage i that is not
    ''' excluded, and stores it in both the positive and the negative reserve arrays. The capacity
    ''' is t × W_load_per_meter × kt, where W_load_per_meter is the plate's shear area and kt is the
    ''' design stress. In design mode the capacity is simply assigned. With IsVerification the lower
    ''' of the new value and the value already stored is kept. Each element's report gets its length
    ''' and the formula lines.
    ''' </summary>
    Public Sub VSPsteelPlate_Wall(ByRef MyProject As CountryLookup.ProjectModel, ByRef MySoilProfile As WallAnalysis3.WallSection, ByVal i As Integer, ByVal jj As Integer, ByRef myFoundation As SummaryTableBuilder.DesignSection, ByVal IsVerification As Boolean, ByRef mywall As Wall, Optional ByVal ConsiderGammaSteel As Boolean = True)
        Dim j As Integer
        Dim VplRd As Double
        Dim t As Double = BinaryResources.GetDouble(9)

        Dim W_load_per_meter As Double
        If ConsiderGammaSteel Then
            ' `^` binds tighter than `*`, so only Scale is raised to the resource exponent here:
            ' the result is Width × Scale^e × S. This differs from the other branch, which raises
            ' the whole product (Width × Scale) to e and omits the spacing S.
            W_load_per_meter = mywall.Width * (myFoundation.ProjectInfo.Scale) ^ BinaryResources.GetDouble(11) * mywall.S
        Else
            W_load_per_meter = BinaryResources.GetDouble(231) * (mywall.Width * myFoundation.ProjectInfo.Scale) ^ BinaryResources.GetDouble(11)
        End If

        ' kt does not depend on the element, so it is computed once before the loop. It is the
        ' steel's Fb times the steel code's Strength times the project Ratio.
        Dim kt = MyProject.Steel(mywall.SteelMatIndex).Fb * SteelCodes.CodeRecords(myFoundation.SteelCodeIndex).Strength * myFoundation.ProjectInfo.Ratio

        If Not IsVerification Then
            ' The loop runs from the resource start index to the last element. An excluded element
            ' jumps to label 50, just before Next, so that label acts as Continue For.
            For j = BinaryResources.GetInt(1) To MySoilProfile.GetElementUpperBound()
                If MySoilProfile.Excluded(j, i) = True Then GoTo 50
                MySoilProfile.MyXML(j, i).Add_SimpleText(TextDecoder.Decode("", 58015) + CStr(Math.Round(MySoilProfile.ElementLengths(j), BinaryResources.GetInt(2))))
                VplRd = W_load_per_meter * kt
                ' The stored capacity includes the factor t, while VplRd itself does not. The
                ' report line below shows the stored, factored value as the product's result.
                MySoilProfile.ReserveRatioPositive(j, i) = t * VplRd  'Alias VRdc
                ' kt is rounded with Style plus a resource offset, so the report can show it with
                ' more digits than the final capacity, which uses GeneralInfo.Style.
                MySoilProfile.MyXML(j, i).Add_TwoParameterMultiply(TextDecoder.Decode("", 63219), TextDecoder.Decode("", 61929), CStr(Math.Round(W_load_per_meter, myFoundation.ProjectInfo.Precision)), "", CStr(Math.Round(kt, myFoundation.ProjectInfo.Style + BinaryResources.GetInt(0))), "", CStr(Math.Round(MySoilProfile.ReserveRatioPositive(j, i), MyProject.GeneralInfo.Style)), MyProject.GeneralInfo.Material)
                ' Capacity is taken as symmetric: the negative direction gets the same value as
                ' the positive one.
                MySoilProfile.ReserveRatioNegative(j, i) = MySoilProfile.ReserveRatioPositive(j, i)
50:
            Next
        Else
            ' The verification pass runs over the same elements. It assumes a prior pass has
            ' already filled the reserve arrays, because it only lowers them.
            For j = BinaryResources.GetInt(1) To MySoilProfile.GetElementUpperBound()
                If MySoilProfile.Excluded(j, i) = True Then GoTo 51

                MySoilProfile.MyXML(j, i).Add_SimpleText(TextDecoder.Decode("", 58015) + CStr(Math.Round(MySoilProfile.ElementLengths(j), BinaryResources.GetInt(2))))
                Dim ca As Double
                ca = kt * W_load_per_meter
                ' This is the same product as in design mode, t × kt × W, here kept in VplRd so it
                ' can be compared with the stored capacity.
                VplRd = t * ca
                MySoilProfile.MyXML(j, i).Add_TwoParameterMultiply(TextDecoder.Decode("", 63219), TextDecoder.Decode("", 57444), CStr(Math.Round(W_load_per_meter, myFoundation.ProjectInfo.Precision)) + myFoundation.ProjectInfo.Texture, "", CStr(Math.Round(kt, myFoundation.ProjectInfo.Style + BinaryResources.GetInt(0))), "", CStr(Math.Round(VplRd, MyProject.GeneralInfo.Style)), MyProject.GeneralInfo.Material)
                ' The report's minimum line is written before the arrays are updated, so it
                ' compares VplRd with the capacity left by earlier checks.
                MySoilProfile.MyXML(j, i).Add_TwoParameterMinComma(TextDecoder.Decode("", 60897), TextDecoder.Decode("", 61929), CStr(Math.Round(VplRd, MyProject.GeneralInfo.Style)), "", CStr(Math.Round(VplRd, MyProject.GeneralInfo.Style)), "", CStr(Math.Round(Math.Min(VplRd, MySoilProfile.ReserveRatioPositive(j, i)), MyProject.GeneralInfo.Style)), MyProject.GeneralInfo.Material)
                ' Keeping the minimum makes this check only ever reduce a capacity. For example, a
                ' stored value of 120 and a VplRd of 95 give 95, while a VplRd of 140 leaves 120.
                MySoilProfile.ReserveRatioPositive(j, i) = Math.Min(VplRd, MySoilProfile.ReserveRatioPositive(j, i))
                ' The negative side is compared with its own stored value, so the two directions
                ' can end up different if earlier checks set them differently.
                MySoilProfile.ReserveRatioNegative(j, i) = Math.Min(VplRd, MySoilProfile.ReserveRatioNegative(j, i))
51:
            Next
        End If

    End Sub

    ''' <summary>
    ''' Shear capacity of a soldier pile wall whose piles are steel beams (mywall.Beam), for every
    ''' element of stage i: the shear capacity of the beam as Vcap_SoldierPile gives it, with the
    ''' design's steel code and the overstress factor gamma_t, in both directions. With
    ''' IsVerification a lower capacity already set stays, as VSPsteelPlate_Wall does.
    ''' </summary>
    Public Sub VSP_Wall(ByRef MySoilProfile As WallAnalysis3.WallSection, ByVal i As Integer, ByVal jj As Integer, ByRef myFoundation As SummaryTableBuilder.DesignSection, ByVal IsVerification As Boolean, ByRef mywall As Wall, ByVal gamma_t As Double)
        ' VSP_Wall, shown here for context: IsInPileCap stays False, so Tall_Steel never takes its
        ' pile-cap branch from this path.
        Dim VplRd As Double
        Dim IsInPileCap As Boolean = False
        ' The steel code record is looked up once and passed to Vcap_SoldierPile for every
        ' element.
        Dim steelCode As SteelCodes.SteelCode = SteelCodes.CodeRecords(myFoundation.MySteelCode)
        For j As Integer = BinaryResources.GetInt(1) To MySoilProfile.GetElementUpperBound()
            If MySoilProfile.Excluded(j, i) = True Then Continue For
            ' Vcap_SoldierPile also writes its shear area and formula lines into this element's
            ' report.
            VplRd = Vcap_SoldierPile(mywall.Beam, myFoundation.MySteelCode, jj, MySoilProfile.MyXML(j, i), steelCode, myFoundation.ProjectInfo, IsInPileCap, gamma_t)
            If IsVerification Then
                MySoilProfile.ReserveRatioPositive(j, i) = Math.Min(VplRd, MySoilProfile.ReserveRatioPositive(j, i))
                MySoilProfile.ReserveRatioNegative(j, i) = Math.Min(VplRd, MySoilProfile.ReserveRatioNegative(j, i))
            Else
                MySoilProfile.ReserveRatioPositive(j, i) = VplRd
                MySoilProfile.ReserveRatioNegative(j, i) = VplRd
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns a shear resistance for the strength l under steel code MatIndex, and writes the
    ''' matching formula lines into myXML. When the code UsesAlternate, the result is l / (√c ×
    ''' Lower), with c read from the resource table. Otherwise it is l × t × kt, where kt is the
    ''' code's Strength and t is a factor chosen by code index. Callers multiply the result by an
    ''' area to get a force.
    ''' </summary>
    Public Function Tall_Steel(ByVal MatIndex As Integer, l As Double, ByRef myXML As FormulaFormatting.FractionBuilder, ByRef MyReportSetup As ProjectInfoHelper.ProjectInfo2, ByRef IsInPileCap As Boolean, Optional ByVal gamma_t As Double = 1) As Double
        ' This starting value of t is what remains for any MatIndex whose Case sets nothing, and
        ' for indices that match no Case.
        Dim t As Double = BinaryResources.GetDouble(9)

        Dim VplRd As Double
        Dim kt As Double = SteelCodes.CodeRecords(MatIndex).Strength

        ' The last two Case labels are evaluated at run time. Select Case takes the first matching
        ' label in order, so a resource value equal to an earlier constant would be caught by that
        ' earlier Case.
        Select Case MatIndex
            Case 0
                t = BinaryResources.GetDouble(9)
            Case 1
                t = BinaryResources.GetDouble(247)
            Case 2
                t = BinaryResources.GetDouble(247)
            Case 3
                t = BinaryResources.GetDouble(9)
            Case 4
                t = BinaryResources.GetDouble(251)
            Case 5
            Case 6, BinaryResources.GetInt(70)
                t = BinaryResources.GetDouble(247)
            Case BinaryResources.GetInt(80)
                ' For this code, the pile-cap factor takes precedence over gamma_t. A report note
                ' records that the pile-cap factor applies.
                If IsInPileCap Then
                    t = BinaryResources.GetDouble(83)
                    myXML.Add_SimpleText(TextDecoder.Decode("", 58680))
                Else
                    ' gamma_t replaces t only when it differs from the resource comparison value.
                    ' Otherwise t keeps its initial value and no note is written.
                    If Not gamma_t = BinaryResources.GetDouble(9) Then
                        t = gamma_t
                        myXML.Add_SimpleText(TextDecoder.Decode("", 60605) & CStr(Math.Round(gamma_t, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 59824))
                    End If
                End If
        End Select

        ' On the alternate path, t, kt and gamma_t are not used. The resistance depends only on l,
        ' the resource constant and the code's Lower factor.
        If SteelCodes.CodeRecords(MatIndex).UsesAlternate Then

            VplRd = l / (Math.Sqrt(BinaryResources.GetDouble(43)) * SteelCodes.CodeRecords(MatIndex).Lower)
            myXML.Add_FractionOneByTwo(TextDecoder.Decode("", 57620), TextDecoder.Decode("", 62977), TextDecoder.Decode("", 57493), TextDecoder.Decode("", 59245), "", TextDecoder.Decode("", 63739), "", TextDecoder.Decode("", 62606), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 57531), "", CStr(Math.Round(VplRd, MyReportSetup.Style)), MyReportSetup.Solvent)

        Else
            ' For example, with l = 275, t = 0.6 and kt = 1.0, VplRd = 275 × 0.6 × 1.0 = 165.
            VplRd = l * t * kt

            ' The report first shows the design stress t × kt rounded, then its product with the
            ' strength.
            myXML.Add_SimpleEqual(TextDecoder.Decode("", 58732) & GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 59893), CStr(Math.Round(t * kt, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57735))
            myXML.Add_TwoParameterMultiply(TextDecoder.Decode("", 57620), TextDecoder.Decode("", 62977), GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63112), TextDecoder.Decode("", 59245), CStr(Math.Round(t * kt, BinaryResources.GetInt(2))), "", CStr(Math.Round(VplRd, MyReportSetup.Style)), MyReportSetup.Solvent)

        End If

        Return VplRd


    End Function

    ''' <summary>
    ''' Computes the shear capacity of a steel soldier-pile beam. When the code does not use the
    ''' alternate path, the shear area Aw is chosen by beam Type. That area is multiplied by
    ''' Tall_Steel's stress, scaled by the report setup's Height and Width factors, and returned.
    ''' When the code uses the alternate path, the work is handed to a BeamChecker's shear-area and
    ''' VplRd routines, and IsInPileCap, gamma_t and index play no part.
    ''' </summary>
    Public Function Vcap_SoldierPile(ByRef MyPiles As SteelBeamXml.SteelBeamSection, ByVal index As Integer, ByRef I_op As Integer, ByRef myXML As FormulaFormatting.FractionBuilder, ByRef myDesignCode As SteelCodes.SteelCode, ByRef MyReportSetup As ProjectInfoHelper.ProjectInfo2, ByRef IsInPileCap As Boolean, Optional ByVal gamma_t As Double = 1.0) As Double

        Dim Aw, t As Double
        If Not myDesignCode.UsesAlternate Then 'SE NON E' EUROCODE 3
            ' A beam Type outside 0 to 3 leaves Aw at its default of zero, so the returned
            ' capacity is zero.
            Select Case MyPiles.Type
                Case 0
                    'AREA PARAGONABILE AL TAGLIO generico
                    Aw = (MyPiles.D - BinaryResources.GetDouble(11) * MyPiles.tf) * MyPiles.tw
                    myXML.Add_ThreeParameterMerge(TextDecoder.Decode("", 61295), TextDecoder.Decode("", 58285), TextDecoder.Decode("", 62234), "", "", TextDecoder.Decode("", 60954), "", TextDecoder.Decode("", 62716), TextDecoder.Decode("", 61822), "", "", TextDecoder.Decode("", 61230), TextDecoder.Decode("", 60210), "", "", CStr(Math.Round(Aw, MyReportSetup.Precision)), MyReportSetup.Texture)

                Case 3
                    'AREA PARAGONABILE AL TAGLIO generico
                    Aw = (MyPiles.D - BinaryResources.GetDouble(11) * MyPiles.tf) * MyPiles.tw
                    myXML.Add_ThreeParameterMerge(TextDecoder.Decode("", 61295), TextDecoder.Decode("", 58285), TextDecoder.Decode("", 62234), "", "", TextDecoder.Decode("", 60954), "", TextDecoder.Decode("", 62716), TextDecoder.Decode("", 61822), "", "", TextDecoder.Decode("", 61230), TextDecoder.Decode("", 60210), "", "", CStr(Math.Round(Aw, MyReportSetup.Precision)), MyReportSetup.Texture)


                Case 2
                    'AREA PARAGONABILE AL TAGLIO generico
                    Aw = (MyPiles.D - BinaryResources.GetDouble(11) * MyPiles.tf) * MyPiles.tw * BinaryResources.GetDouble(11)
                    myXML.Add_ThreeParameterMerge(TextDecoder.Decode("", 61295), TextDecoder.Decode("", 58285), TextDecoder.Decode("", 58755), "", "", TextDecoder.Decode("", 60954), "", TextDecoder.Decode("", 62716), TextDecoder.Decode("", 61822), "", "", TextDecoder.Decode("", 61230), TextDecoder.Decode("", 60210), "", "", CStr(Math.Round(Aw, MyReportSetup.Precision)), MyReportSetup.Texture)


                Case 1
                    'AREA PARAGONABILE AL TAGLIO generico
                    Aw = MyPiles.A
                    myXML.Add_SimpleEqual(TextDecoder.Decode("", 63482), TextDecoder.Decode("", 58285), CStr(Math.Round(Aw, MyReportSetup.Precision)), MyReportSetup.Texture)

            End Select
            ' t here is the stress from Tall_Steel already scaled by Height × Width, not a
            ' thickness. Multiplying it by Aw below gives the force.
            t = Tall_Steel(index, MyPiles.Fy, myXML, MyReportSetup, IsInPileCap, gamma_t) * MyReportSetup.Height * MyReportSetup.Width

            myXML.Add_TwoParameterMultiply(TextDecoder.Decode("", 63314), TextDecoder.Decode("", 59420), TextDecoder.Decode("", 63116), TextDecoder.Decode("", 60262), TextDecoder.Decode("", 58322), TextDecoder.Decode("", 58285), CStr(Math.Round(t * Aw, MyReportSetup.Style)), MyReportSetup.Material)

            Return t * Aw
        Else
            Dim x As New SteelDesignChecks.BeamChecker
            ' Nothing is passed as the last argument of the shear-area routine. Its result feeds
            ' straight into the VplRd routine.
            Aw = x.EC7_ShearArea_Avx(MyPiles, myXML, MyReportSetup, Nothing)
            Return x.EC7_Shear_VplRD(Aw, MyPiles.Fy, myDesignCode, MyReportSetup, myXML, TextDecoder.Decode("", 57736))
        End If
    End Function

    ''' <summary>
    ''' Calcola vcap per i Sheet Pile
    ''' </summary>
    Public Function Vcap_SheetPile(ByRef val As SheetPileTools.SheetPileSection, ByVal I_op As Integer, ByRef myWall As Wall, ByRef index As Integer, ByRef myXML As FormulaFormatting.FractionBuilder, ByRef MyReportSetup As ProjectInfoHelper.ProjectInfo2, ByRef IsInPileCap As Boolean, Optional ByVal gamma_t As Double = 1.0) As Double
        ' t is the design shear stress for the steel code I_op, using the wall's FySteel as the
        ' strength.
        Dim t As Double = Tall_Steel(I_op, myWall.FySteel, myXML, MyReportSetup, IsInPileCap, gamma_t)
        Dim tw As Double
        ' When Tw equals the resource comparison value, the flange thickness Tf is used as the web
        ' thickness.
        If val.Tw = BinaryResources.GetDouble(8) Then
            tw = val.Tf
        Else
            tw = val.Tw
        End If

        ' The product t × Height × tw is the shear force of one sheet's web. It is multiplied by
        ' the scaled spacing S and the report factors, then divided by FlangeWidth. FlangeWidth
        ' must be nonzero; SheetWall_Vcapacity only calls this when it is positive.
        Vcap_SheetPile = t * val.Height * tw * (myWall.S * MyReportSetup.Scale) * MyReportSetup.Height * MyReportSetup.Width / val.FlangeWidth 'A/2 con A una unità con larghezza resistente ad un metro

    End Function


    ''' <summary>
    ''' Assigns a uniform allowable shear to the elements of stage i. The allowable value is the
    ''' sheet pile's Vallow per unit height times the spacing S, and the same value goes to both
    ''' directions.
    ''' </summary>
    Public Sub VvinylSheetPile_Wall(ByRef mywall As Wall, ByVal i As Integer, ByVal jj As Integer, ByRef myFoundation As SummaryTableBuilder.DesignSection, ByRef MySoilProfile As WallAnalysis3.WallSection, ByVal IsVerification As Boolean, ByRef IRimax As Double)
        Dim j As Integer
        Dim Vallow As Double
        Vallow = mywall.SheetPile.Vallow * mywall.S

        'RICORDA CHE VALLOW E' STATO ESPRESSO IN PRECEDENZA PER METRO DI ALTEZZA (Height Joint)
        If Not IsVerification Then
            ' In design mode, the allowable value is also divided by IRimax. A zero IRimax would
            ' give an infinite Double rather than an exception.
            Vallow = mywall.SheetPile.Vallow * mywall.S / IRimax
        End If


        For j = BinaryResources.GetInt(1) To MySoilProfile.GetElementUpperBound()


            If Not MySoilProfile.Excluded(j, i) = True Then

                MySoilProfile.ReserveRatioPositive(j, i) = Vallow
                MySoilProfile.ReserveRatioNegative(j, i) = MySoilProfile.ReserveRatioPositive(j, i)
            Else
                GoTo 41
            End If
        Next
        Exit Sub
41:
    End Sub

    ''' <summary>
    ''' Assigns the same allowable shear, a resource coefficient times the spacing S, to both
    ''' directions of every element of stage i up to the loop's exit.
    ''' </summary>
    Public Sub VcorrugatedSheetPile_Wall(ByRef mywall As Wall, ByVal i As Integer, ByRef myFoundation As SummaryTableBuilder.DesignSection, ByRef MySoilProfile As WallAnalysis3.WallSection, ByRef IRimax As Double)
        Dim j As Integer
        Dim Vallow As Double
        Dim MyCapacitySetting As New FormulaFormatting.FractionBuilder

        myFoundation.IsSeismic(i)

        Dim ManufacturerCoeff As Double = BinaryResources.GetDouble(8)

        ' Vallow does not depend on the element, so it is computed once before the loop.
        Vallow = ManufacturerCoeff * mywall.S

        For j = BinaryResources.GetInt(1) To MySoilProfile.GetElementUpperBound()

            If MySoilProfile.Excluded(j, i) = True Then GoTo 41

            MySoilProfile.ReserveRatioPositive(j, i) = Vallow
            MySoilProfile.ReserveRatioNegative(j, i) = MySoilProfile.ReserveRatioPositive(j, i)
        Next
        Exit Sub
41:
    End Sub

    ''' <summary>
    ''' Shear capacity of reinforced concrete wall sections for every element of stage stage, as
    ''' Vcapacity_SlurryWall takes it: the section of the element's slab (sections(SlabIndex), in the
    ''' units of the concrete routines), its shear reinforcement Av/Sv, the element's moment and shear,
    ''' times the code's AllowShear; round sections by Vconc_Cap_CIRC, rectangular ones by
    ''' Vconc_Cap_Rect (with the element's axial pressure where useWallAxial). With addToExisting the
    ''' capacity is added to the one already set (a second pile of the same wall).
    ''' </summary>
    Private Sub ConcreteWall_Vcapacity(ByRef section As WallAnalysis3.WallSection, ByVal stage As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByVal useWallAxial As Boolean, ByRef sections() As SectionModule.ConcreteSection, ByVal isRound As Boolean, ByVal addToExisting As Boolean)
        Dim unitSystem As Integer = info.UnitSystem
        Dim sw As Double = BinaryResources.GetDouble(9)
        Dim Puu As Double = BinaryResources.GetDouble(9)
        Dim Mut As Double = BinaryResources.GetDouble(9)
        Dim iww As UnitConversions.UnitConversion
        ' Conversion applies only for unit systems at or above the resource threshold. Otherwise
        ' sw, Puu and Mut keep their initial values and the section is used in its own units.
        Dim convert As Boolean = unitSystem >= BinaryResources.GetInt(3)
        If convert Then
            iww = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
            ' Puu scales forces into the concrete routines' units, and sw is the resource value
            ' divided by that same factor, which brings the capacity back out. Mut does the same
            ' for moments.
            sw = BinaryResources.GetDouble(9) / iww.PoissonRatio
            Puu = iww.PoissonRatio
            Mut = iww.Moment
        End If
        Dim Rf As Double = code.AllowShear
        Dim vf As SectionModule.ConcreteSection = Nothing
        ' Starting at -1 ensures the first element always builds a section copy, because k is
        ' never negative.
        Dim slabIndex As Integer = -1
        Dim Amed, Smed, Vu, Mu, Nu, Vcap As Double
        For ii As Integer = BinaryResources.GetInt(1) To section.GetElementUpperBound()
            If section.Excluded(ii, stage) Then Continue For
            Dim k As Integer = 0
            ' The element's slab index is clamped to the range 0 to the upper bound of sections.
            ' When SlabIndex is missing or shorter than the element list, section 0 is used.
            If section.SlabIndex IsNot Nothing AndAlso ii <= section.SlabIndex.GetUpperBound(0) Then k = Math.Min(Math.Max(section.SlabIndex(ii), 0), sections.GetUpperBound(0))
            ' A new copy is made only when the slab changes from the previous element, so a run of
            ' elements on the same slab reuses vf. Copying keeps ModifyUnits from altering the
            ' caller's sections.
            If k <> slabIndex Then
                slabIndex = k
                vf = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
                sections(k).Copy(vf)
                If convert Then vf.ModifyUnits(iww, CBool(BinaryResources.GetInt(1)))
                Amed = BinaryResources.GetDouble(8)
                ' The shear reinforcement is spread over the flange width: bar area × FlangeWidth
                ' / horizontal spacing. A spacing that is not positive leaves the resource
                ' default.
                If vf.ShearSpacingHorizontal > BinaryResources.GetDouble(8) Then Amed = vf.ShearRebar.SteelArea * vf.FlangeWidth / vf.ShearSpacingHorizontal
                Smed = vf.ShearSpacingVertical
            End If
            ' The end shear with the larger magnitude is used, keeping its sign. For example,
            ' ShearI = -30 and ShearJ = 20 give Vu = Puu × -30.
            If Math.Abs(section.ShearI(ii, stage)) >= Math.Abs(section.ShearJ(ii, stage)) Then
                Vu = Puu * section.ShearI(ii, stage)
            Else
                Vu = Puu * section.ShearJ(ii, stage)
            End If
            Mu = Mut * section.Moment(ii, stage)
            Nu = 0
            ' Axial force enters only for rectangular sections. The round routine below takes no
            ' axial argument.
            If useWallAxial Then Nu = Puu * section.Pressure(ii, stage)
            If isRound Then
                Vcap = Rf * sw * SlabDesign.Vconc_Cap_CIRC(vf, Amed, Smed, Mu, Vu)
            Else
                Vcap = Rf * sw * SlabDesign.Vconc_Cap_Rect(vf, Amed, Smed, Mu, Vu, Nu, CBool(BinaryResources.GetInt(0)), CBool(BinaryResources.GetInt(1)))
            End If
            ' Adding lets a second pile type stack its capacity on the one set by a previous call
            ' for the same stage.
            If addToExisting Then
                section.ReserveRatioPositive(ii, stage) += Vcap
                section.ReserveRatioNegative(ii, stage) += Vcap
            Else
                section.ReserveRatioPositive(ii, stage) = Vcap
                section.ReserveRatioNegative(ii, stage) = Vcap
            End If
        Next
    End Sub

    ''' <summary>
    ''' Shear capacity of a wall of reinforced round piles (soldier, secant or contiguous piles with
    ''' reinforcement): the piles' sections wall.Diaphragm, by ConcreteWall_Vcapacity.
    ''' </summary>
    Public Sub VSP_CIRCOL_NEW(ByRef section As WallAnalysis3.WallSection, ByVal stage As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByVal useWallAxial As Boolean, ByRef wall As Wall, ByVal isService As Boolean)
        ' Passing True, False selects the round routine and overwrites any capacity already
        ' stored.
        ConcreteWall_Vcapacity(section, stage, info, code, useWallAxial, wall.Diaphragm, True, False)
    End Sub

    ''' <summary>
    ''' Shear capacity of a diaphragm wall: its rectangular panel sections wall.Diaphragm, by
    ''' ConcreteWall_Vcapacity as Vcapacity_SlurryWall does with useRect.
    ''' </summary>
    Public Sub VSP_DIAPHRAGM_RECT(ByRef wall As Wall, ByVal stage As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByVal useWallAxial As Boolean, ByRef section As WallAnalysis3.WallSection, ByVal isService As Boolean)
        ' Passing False, False selects the rectangular routine, with axial force where
        ' useWallAxial, and overwrites stored capacity.
        ConcreteWall_Vcapacity(section, stage, info, code, useWallAxial, wall.Diaphragm, False, False)
    End Sub

    ''' <summary>
    ''' Shear of the reinforced secondary piles of a secant wall (wall.SecondaryPile, round): their
    ''' capacity is added to the primary piles' capacity that the caller has just set, as
    ''' SecantPile_2ndReinf_Mcapacity adds the secondary pile's moments (times the number of secondary
    ''' piles where there are several).
    ''' </summary>
    Public Sub VSP_SECANT_SECONDARY(ByRef wall As Wall, ByVal stage As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByVal IsVerification As Boolean, ByRef section As WallAnalysis3.WallSection, ByVal isService As Boolean)
        If wall.SecondaryPile Is Nothing Then Exit Sub
        Dim piles As Integer = 1
        If wall.Secant_MultipleEmptyPiles AndAlso wall.Secant_NemptyPiles > 1 Then piles = wall.Secant_NemptyPiles
        ' Because the array has a single entry, the slab index clamps to 0 for every element, so
        ' all elements use the secondary pile's section.
        Dim secondary() As SectionModule.ConcreteSection = {wall.SecondaryPile}
        ' Each pass adds one pile's capacity. For example, three secondary piles add three times
        ' the single-pile value. Axial force is never used here.
        For n As Integer = 1 To piles
            ConcreteWall_Vcapacity(section, stage, info, code, False, secondary, True, True)
        Next
    End Sub

    ''' <summary>
    ''' Shear capacity of a steel sheet pile wall (wall.Sheet) for every element of stage stage, as
    ''' Vcap_SheetPile gives it with the design's steel code and the overstress factor gamma_t.
    ''' </summary>
    Public Sub VSheetPile_Wall(ByRef mywall As Wall, ByVal i As Integer, ByVal jj As Integer, ByRef myFoundation As SummaryTableBuilder.DesignSection, ByRef MySoilProfile As WallAnalysis3.WallSection, ByVal gamma_t As Double)
        SheetWall_Vcapacity(mywall, i, myFoundation, MySoilProfile, {mywall.Sheet}, gamma_t)
    End Sub

    ''' <summary>
    ''' Shear capacity of a combined sheet pile wall: its combined system section (wall.CombinedSheet)
    ''' by Vcap_SheetPile, as VSheetPile_Wall takes wall.Sheet.
    ''' </summary>
    Public Sub VCombinedSheetPile_Wall(ByRef mywall As Wall, ByVal i As Integer, ByVal jj As Integer, ByRef myFoundation As SummaryTableBuilder.DesignSection, ByRef MySoilProfile As WallAnalysis3.WallSection, ByRef retWall As WallAnalysis.RetainingWall)
        SheetWall_Vcapacity(mywall, i, myFoundation, MySoilProfile, {mywall.CombinedSheet}, 1.0)
    End Sub

    ''' <summary>
    ''' Shear capacity of a box sheet pile wall: the two sheets that form the box (wall.MyBoxSheet
    ''' Primary and Secondary) each by Vcap_SheetPile, summed.
    ''' </summary>
    Public Sub VBoxSheetPile_Wall(ByRef mywall As Wall, ByVal i As Integer, ByVal jj As Integer, ByRef myFoundation As SummaryTableBuilder.DesignSection, ByRef MySoilProfile As WallAnalysis3.WallSection)
        If mywall.MyBoxSheet Is Nothing Then Exit Sub
        SheetWall_Vcapacity(mywall, i, myFoundation, MySoilProfile, {mywall.MyBoxSheet.Primary, mywall.MyBoxSheet.Secondary}, 1.0)
    End Sub

    ''' <summary>
    ''' Sets each non-excluded element's capacity in both directions to the sum of Vcap_SheetPile
    ''' over the given sheets. A sheet with zero Height or FlangeWidth is skipped, and if every
    ''' sheet is skipped the capacity becomes zero. Each sheet call also writes its formula lines
    ''' into the element's report.
    ''' </summary>
    Private Sub SheetWall_Vcapacity(ByRef mywall As Wall, ByVal i As Integer, ByRef myFoundation As SummaryTableBuilder.DesignSection, ByRef MySoilProfile As WallAnalysis3.WallSection, ByVal sheets() As SheetPileTools.SheetPileSection, ByVal gamma_t As Double)
        Dim IsInPileCap As Boolean = False
        Dim Vallow As Double
        For j As Integer = BinaryResources.GetInt(1) To MySoilProfile.GetElementUpperBound()
            If MySoilProfile.Excluded(j, i) = True Then Continue For
            ' Vallow is reset to zero for each element so the sum does not carry over from the
            ' previous element.
            Vallow = 0
            For Each sheet As SheetPileTools.SheetPileSection In sheets
                If sheet.Height > 0 AndAlso sheet.FlangeWidth > 0 Then Vallow += Vcap_SheetPile(sheet, myFoundation.MySteelCode, mywall, j, MySoilProfile.MyXML(j, i), myFoundation.ProjectInfo, IsInPileCap, gamma_t)
            Next
            MySoilProfile.ReserveRatioPositive(j, i) = Vallow
            MySoilProfile.ReserveRatioNegative(j, i) = Vallow
        Next
    End Sub

    ''' <summary>
    ''' Shear capacity of a timber wall, as VSPsteelPlate_Wall takes it for a steel plate: the shear
    ''' area (a timber net wall's board of thickness mywall.Width over mywall.S, or with
    ''' ConsiderGamma False a soldier pile of round section, diameter mywall.Width) times the timber's
    ''' shear strength with the timber code's shear factor, by DesignCalculator.ShearStrength. With
    ''' IsVerification a lower capacity already set stays.
    ''' </summary>
    Public Sub VSPtimber_Wall(ByRef MyProject As CountryLookup.ProjectModel, ByRef MySoilProfile As WallAnalysis3.WallSection, ByVal i As Integer, ByVal jj As Integer, ByRef myFoundation As SummaryTableBuilder.DesignSection, ByVal IsVerification As Boolean, ByRef mywall As Wall, Optional ByVal ConsiderGamma As Boolean = True)
        Dim info As ProjectInfoHelper.ProjectInfo2 = myFoundation.ProjectInfo
        Dim area As Double
        If ConsiderGamma Then
            ' As in the steel plate routine, only info.Scale is raised to the exponent: Width ×
            ' Scale^e × S.
            area = mywall.Width * info.Scale ^ BinaryResources.GetDouble(11) * mywall.S
        Else
            ' The round-section area is π × d² / 4. For example, d = 0.3 gives about 0.0707.
            area = Math.PI * (mywall.Width * info.Scale) ^ 2 / 4
        End If
        ' fv is the material's Fv times the timber code's ShearFactor, selected by the ultimate
        ' concrete code index.
        Dim fv As Double = MyProject.StructuralMaterials(mywall.TimberMatIndex).Fv * TimberDesignModule.TimberDesignCodes(myFoundation.ConcCodeUlt).ShearFactor
        Dim calc As New TimberDesignModule.DesignCalculator
        Dim Vn As Double
        For j As Integer = BinaryResources.GetInt(1) To MySoilProfile.GetElementUpperBound()
            If MySoilProfile.Excluded(j, i) = True Then Continue For
            ' ShearStrength receives fv, the area and the element's report, and writes its own
            ' lines there.
            Vn = calc.ShearStrength(fv, area, info, MySoilProfile.MyXML(j, i))
            If IsVerification Then
                MySoilProfile.ReserveRatioPositive(j, i) = Math.Min(Vn, MySoilProfile.ReserveRatioPositive(j, i))
                MySoilProfile.ReserveRatioNegative(j, i) = Math.Min(Vn, MySoilProfile.ReserveRatioNegative(j, i))
            Else
                MySoilProfile.ReserveRatioPositive(j, i) = Vn
                MySoilProfile.ReserveRatioNegative(j, i) = Vn
            End If
        Next
    End Sub

    ''' <summary>
    ''' Rebuilds DiaphragmConcreteSection as working copies of the wall's diaphragm sections. Each
    ''' copy gets its usage type, material links and design strengths Fcd and Fyd from the material
    ''' code index_op. For secant walls, each copy also gets rebar and stirrup-leg data derived by
    ''' wall class. The wall's own sections are modified only when TypeOfUsage is 0.
    ''' </summary>
    Public Sub Set_Dummy_ConcreteSectionsFromWall(ByRef myfoundation As ShearDesign.ShearCalculator, ByRef myWall As Wall, ByRef DiaphragmConcreteSection() As SectionModule.ConcreteSection, ByRef index_op As Integer, ByVal TreatAsSlab As Boolean, ByVal TypeOfUsage As Integer, ByRef IsSecant As Boolean, ByRef MyReportSetup As ProjectInfoHelper.ProjectInfo2)

        Dim i As Integer
        Dim ub_Nsez As Integer = myWall.Diaphragm.GetUpperBound(BinaryResources.GetInt(1))

        ' ReDim without Preserve discards whatever the caller's array held. Entries below the
        ' loop's start index remain Nothing.
        ReDim DiaphragmConcreteSection(ub_Nsez)

        ' kt depends only on the report setup and the material code, so it is computed once and
        ' reused for every section's Fcd.
        Dim kt = myfoundation.Return_kt(MyReportSetup, SlabDesign.MaterialCodes(index_op))

        For i = BinaryResources.GetInt(1) To ub_Nsez
            DiaphragmConcreteSection(i) = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            myWall.Diaphragm(i).Copy(DiaphragmConcreteSection(i))
            If TypeOfUsage = 0 Then  'MULETTO o TRAVE fondazione
                ' For usage type 0, the web is made at least as thick as the flange width. The
                ' result is also written back to the wall's section, so later uses of myWall see
                ' it.
                DiaphragmConcreteSection(i).WebThickness = Math.Max(DiaphragmConcreteSection(i).WebThickness, DiaphragmConcreteSection(i).FlangeWidth)
                myWall.Diaphragm(i).WebThickness = DiaphragmConcreteSection(i).WebThickness 'RE-ASSIGN
            End If
            DiaphragmConcreteSection(i).UseGFRP = myWall.UseGFRP
            DiaphragmConcreteSection(i).GFRPmatIndex = myWall.GFRPmatIndex
            DiaphragmConcreteSection(i).RebarMatIndex = myWall.Diaphragm(i).RebarMatIndex
            DiaphragmConcreteSection(i).Type = TypeOfUsage
            DiaphragmConcreteSection(i).TreatAsSlab = TreatAsSlab
            DiaphragmConcreteSection(i).ConcreteDesignStrength = myfoundation.Return_Fcd(DiaphragmConcreteSection(i).ConcreteStrength, SlabDesign.MaterialCodes(index_op).gConc, SlabDesign.MaterialCodes(index_op).TensionStrength, kt)
            DiaphragmConcreteSection(i).DesignSteelYield = myfoundation.Return_Fyd(SlabDesign.MaterialCodes(index_op), DiaphragmConcreteSection(i).SteelYieldStrength, SlabDesign.MaterialCodes(index_op).gSteel, MyReportSetup)
            If IsSecant Then
                ' User-defined rebars are first cleared on the copy. The branches below then
                ' decide whether bars are derived from the wall.
                DiaphragmConcreteSection(i).UseUserRebars = BinaryResources.GetInt(0)
                Select Case myWall.WallTypeClassIndex
                    Case BinaryResources.GetInt(75) 'Select Case paratia DIAFRAMMA DI CALCESTRUZZO SOLO E COMUNQUE ETEROGENEO
                        ' When the wall's section has user rebars, the jump to ct skips deriving
                        ' bars from the wall.
                        If myWall.Diaphragm(i).UseUserRebars Then GoTo ct
                        'Se non sono definibili a modello, come da input preliminare
                        ConcreteTsection_DetermineUserBarsFromWall(DiaphragmConcreteSection(i))
ct:
                    Case BinaryResources.GetInt(76) 'Select Case paratia TP con ETEROGENEO
                        If Not myWall.Diaphragm(i).UseUserRebars Then
                            ConcreteInvertedTsection_DetermineUserBarsFromWall(DiaphragmConcreteSection(i))
                        End If
                        ' Stirrup legs for every section come from the wall's section at the
                        ' resource index, not from section i.
                        DiaphragmConcreteSection(i).N_stirrup_legs = myWall.Diaphragm(BinaryResources.GetInt(1)).N_stirrup_legs
                    Case Else 'Select Case paratia DIAFRAMMA DI CALCESTRUZZO ARMATO
                        ConcreteRect_DetermineUserBarsFromWall(DiaphragmConcreteSection(i))
                        If myWall.Diaphragm(i).ShearSpacingHorizontal > BinaryResources.GetDouble(8) Then
                            ' For example, FlangeWidth 1.0 with horizontal spacing 0.25 gives 4
                            ' legs. A spacing that is not positive leaves the resource default.
                            DiaphragmConcreteSection(i).N_stirrup_legs = DiaphragmConcreteSection(i).FlangeWidth / myWall.Diaphragm(i).ShearSpacingHorizontal
                        Else
                            DiaphragmConcreteSection(i).N_stirrup_legs = BinaryResources.GetDouble(8)
                        End If
                End Select
            End If
            ' The flange layer flag is reset only for sections with no external casing and
            ' prestress type 0.
            If (Not DiaphragmConcreteSection(i).HasExternalCasing()) AndAlso (DiaphragmConcreteSection(i).PrestressType() = 0) Then DiaphragmConcreteSection(i).HasFlangeLayer = BinaryResources.GetInt(0)
        Next
    End Sub

End Module
