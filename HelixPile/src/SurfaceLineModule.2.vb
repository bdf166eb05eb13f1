Partial Module SurfaceLineModule
    ' StageSettings.UndrainedAnalysis of a cohesive layer: 0 drained (c and phi), 1 undrained
    ' (Su, phi 0), 2 undrained only where the layer is flagged IsUndrained.
    Private Enum enumAmmissibleTractionMode
        ''' <summary>
        ''' The drawing routines compare Stages(StgI).UndrainedAnalysis against these values. Under
        ''' mode 0 a cohesive layer shows its stored Cohesion and FrictionAngle, while its name gets
        ''' a suffix and a strength caption different from mode 1.
        ''' </summary>
        ShortTerm_and_LongTerm = 0
        ShortTerm = 1
        ''' <summary>
        ''' Correlated always shows UndrainedShearStrength as the strength. The friction angle is
        ''' replaced by the zero-strength constant only for layers with IsUndrained set; other
        ''' layers keep their stored FrictionAngle.
        ''' </summary>
        Correlated = 2
    End Enum
    ' SoilLayer2.Model, the spring stiffness model, numbered as the support drawing's soil labels read it.
    Private Enum soil_type
        ''' <summary>
        ''' Matched against SoilLayer2.Model in both Select Case blocks. A Model value with no
        ''' member here matches no branch, so its spring or modulus text keeps its prior value.
        ''' </summary>
        sand = 0
        OCR_clay = 1
        NC_clay = 2
        ''' <summary>
        ''' No member has the value 3, so a Model of 3 falls through both Select Case blocks
        ''' unchanged.
        ''' </summary>
        ELASTIC = 4
    End Enum


    ''' <summary>
    ''' Draws one boring as a vertical column of filled rectangles, one per layer, starting at pixel
    ''' column x0. An elevation maps to a pixel row as y0 + (Info.Ymax - EL) * YScale, so higher
    ''' elevations sit nearer the top. Each layer is labelled with its soil name and, when
    ''' UnitConversions.HasUnsavedChanges is set, with its strength and spring parameters. Column
    ''' width is fixed here, unlike DrawBoringSectionTableFormat, which widens to fit its text.
    ''' </summary>
    Public Sub DrawBoringSection(ByRef g As Graphics,
                          ByVal boring As BoringHelpers.Boring,
                          ByVal Info As GraphDrawing2.GraphSettings,
                          ByVal x0 As Double,
                          ByVal y0 As Double,
                          ByVal StgI As Integer,
                          ByRef Settings As SummaryTableBuilder.DesignSection,
                          ByRef UseBackAlpha As Boolean, ByRef BackAlpha As Integer,
                          ByRef StratiFont As Font,
                          ByRef SmallFont As Font,
                          ByRef Soils As List(Of EarthPressure.SoilLayer2))


        Dim pen As New Pen(Color.Black)
        ' Pen width, brush colours and column width all come from BinaryResources, so the layout
        ' scales with those stored values rather than with the fonts.
        pen.Width = BinaryResources.GetFloat(0)
        Dim y1, x1, hh, lw As Integer
        Dim br As New SolidBrush(Color.Black)
        Dim bw As New SolidBrush(Color.Black)

        Dim STR, SpringStr As String
        Dim Appo As String
        Dim ScaleY As Double = Info.YScale
        Dim Nlayers As Integer = boring.Nlayers

        Dim ix1 As Integer


        lw = BinaryResources.GetInt(21)

        ' Nothing at all is drawn when DrawCurve is false, including the boring name.
        If Info.DrawCurve = True Then

            y1 = y0 - (Info.Ymax - boring.EL(BinaryResources.GetInt(0))) * ScaleY
            ' Pixel row of the plot bottom (Ymin). Only the deepest layer uses it, to extend its
            ' rectangle down to the plot edge.
            hh = Math.Abs(Info.Ymax - Info.Ymin) * ScaleY + y0
            x1 = x0
            STR = boring.Name
            ' Pixel row of the boring's first elevation. The name is drawn a fixed offset above it
            ' and centred by estimating text width from character count rather than by measuring
            ' the string.
            ix1 = y0 + (Info.Ymax - boring.EL(BinaryResources.GetInt(0))) * ScaleY
            g.DrawString(STR, StratiFont, bw, x1 + lw / BinaryResources.GetDouble(11) - STR.Length * BinaryResources.GetDouble(100), ix1 - BinaryResources.GetInt(26))

            ' The loop reads EL(i) and, for every i below Nlayers, EL of the next index as well.
            ' Elevations are therefore expected to descend with i, with one more entry than the
            ' deepest layer index uses.
            For i = BinaryResources.GetInt(0) To Nlayers Step BinaryResources.GetInt(0)
                y1 = y0 + (Info.Ymax - boring.EL(i)) * ScaleY
                ' Several layers may point at the same SoilLayer2 through SoilTypeIndex and then
                ' share its colour and parameters.
                br.Color = Soils.Item(boring.Layers(i).SoilTypeIndex).Color
                ' Only the alpha channel is replaced. The soil's RGB stays, so translucent columns
                ' keep their soil colour.
                If UseBackAlpha Then br.Color = Color.FromArgb(BackAlpha, CInt(br.Color.R), CInt(br.Color.G), CInt(br.Color.B))

                Dim hs As Integer

                If i < Nlayers Then
                    ' Rectangle height is the layer thickness in pixels, with a resource value as
                    ' the lower limit. For example, EL values of 10 and 7 at YScale 20 give (10 -
                    ' 7) * 20 = 60 px.
                    hs = Math.Max(BinaryResources.GetDouble(8), (boring.EL(i) - boring.EL(i + BinaryResources.GetInt(0))) * ScaleY)
                    ' A layer straddling Ymin is clipped at the plot bottom. For example, a top of
                    ' -2 and a bottom of -8 with Ymin -5 at YScale 20 gives 60 px instead of 120
                    ' px.
                    If boring.EL(i) > Info.Ymin And boring.EL(i + BinaryResources.GetInt(0)) < Info.Ymin Then
                        hs = Math.Max(BinaryResources.GetDouble(8), (boring.EL(i) - Info.Ymin) * ScaleY)

                    End If
                Else
                    ' The deepest layer has no lower elevation, so it runs from its top down to
                    ' hh, with a resource value as the minimum height.
                    hs = Math.Max(BinaryResources.GetInt(1), hh - y1)
                End If

                ' Layers whose top lies below Ymin are skipped. No matching test against Ymax
                ' exists, so layers above the plot top are still drawn.
                If boring.EL(i) >= Info.Ymin Then

                    g.FillRectangle(br, x1, y1, lw, hs)
                    g.DrawRectangle(pen, x1, y1, lw, hs)
                    Appo = ""
                    ' Only soils whose SoilType equals this resource value receive a
                    ' drained/undrained suffix. For every other soil Appo stays empty and the name
                    ' is shown bare.
                    If Soils(boring.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                        Select Case Settings.Stages(StgI).UndrainedAnalysis
                            Case enumAmmissibleTractionMode.ShortTerm_and_LongTerm
                                Appo = TextDecoder.Decode("", 61935)
                            Case enumAmmissibleTractionMode.ShortTerm
                                Appo = TextDecoder.Decode("", 61785)
                            Case enumAmmissibleTractionMode.Correlated
                                Appo = TextDecoder.Decode("", 61935)
                                If Soils(boring.Layers(i).SoilTypeIndex).IsUndrained Then Appo = TextDecoder.Decode("", 61785)
                        End Select

                    End If

                    STR = Soils(boring.Layers(i).SoilTypeIndex).Name & Appo

                    g.DrawString(STR, StratiFont, bw, x1 + lw / BinaryResources.GetDouble(11) - STR.Length * BinaryResources.GetInt(2), y1 + hs / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15))

                    ' All parameter text, both strength and springs, is gated on
                    ' UnitConversions.HasUnsavedChanges. Without it only the coloured rectangles
                    ' and names appear.
                    If UnitConversions.HasUnsavedChanges Then
                        Dim ch, fr As Double

                        ' These rounded values are the defaults. The cohesive branches below
                        ' replace ch, and sometimes fr, with unrounded values. ch is rounded again
                        ' when the string is built, but fr is printed as stored.
                        ch = Math.Round(Soils(boring.Layers(i).SoilTypeIndex).Cohesion, BinaryResources.GetInt(1))
                        fr = Math.Round(Soils(boring.Layers(i).SoilTypeIndex).FrictionAngle, BinaryResources.GetInt(3))


                        Appo = TextDecoder.Decode("", 63205)
                        If Soils(boring.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                            Select Case Settings.Stages(StgI).UndrainedAnalysis
                                Case enumAmmissibleTractionMode.ShortTerm_and_LongTerm
                                    Appo = TextDecoder.Decode("", 58661)
                                    ch = Soils(boring.Layers(i).SoilTypeIndex).Cohesion
                                    fr = Soils(boring.Layers(i).SoilTypeIndex).FrictionAngle
                                Case enumAmmissibleTractionMode.ShortTerm
                                    Appo = TextDecoder.Decode("", 58252)
                                    ch = Soils(boring.Layers(i).SoilTypeIndex).UndrainedShearStrength
                                    fr = BinaryResources.GetDouble(8)
                                Case enumAmmissibleTractionMode.Correlated
                                    Appo = TextDecoder.Decode("", 63445)
                                    ch = Soils(boring.Layers(i).SoilTypeIndex).UndrainedShearStrength
                                    ' With IsUndrained false, fr keeps the rounded FrictionAngle
                                    ' from above while ch switches to UndrainedShearStrength. The
                                    ' text then pairs undrained strength with a nonzero friction
                                    ' angle.
                                    If Soils(boring.Layers(i).SoilTypeIndex).IsUndrained Then fr = BinaryResources.GetDouble(8)
                            End Select

                        End If

                        ' The parameter line joins unit weight, with the unit from ProjectInfo.e,
                        ' and the chosen strength ch, with the unit from ProjectInfo.f. The
                        ' friction angle is appended below, after a label chosen by StageCount.
                        STR =
                            GeometryHelpers.ConfigTextNine &
                            TextDecoder.Decode("", 61832) & Math.Round(Soils(boring.Layers(i).SoilTypeIndex).UnitWeightTotal, BinaryResources.GetInt(2)) &
                            TextDecoder.Decode("", 58567) & Settings.ProjectInfo.e &
                            TextDecoder.Decode("", 62673) & Appo &
                            Math.Round(ch, BinaryResources.GetInt(1)) &
                            TextDecoder.Decode("", 58567) & Settings.ProjectInfo.f

                        ' Only the closing text after the friction angle depends on StageCount;
                        ' the rest of the friction segment is identical in both branches.
                        If UnitConversions.StageCount <> BinaryResources.GetInt(0) Then
                            STR =
                                STR &
                                TextDecoder.Decode("", 62673) &
                                GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63114) & fr & TextDecoder.Decode("", 63409)
                        Else
                            STR =
                                STR &
                                TextDecoder.Decode("", 62673) &
                                GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63114) & fr & TextDecoder.Decode("", 60625)
                        End If

                        ' Drawn a fixed resource offset below the layer name, with the same
                        ' character-count centring estimate used for the name.
                        g.DrawString(STR, SmallFont, bw, x1 + lw / BinaryResources.GetDouble(11) - STR.Length * BinaryResources.GetDouble(101), y1 + BinaryResources.GetInt(21) + hs / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15))

                        ' The spring line appears only when stiffness springs are enabled in
                        ' Settings.Stages. It is drawn one SmallFont line below the parameter
                        ' line.
                        If UnitConversions.HasUnsavedChanges And Settings.Stages(BinaryResources.GetInt(1)).UseSprings Then
                            SpringStr = TextDecoder.Decode("", 58567)
                            ' Each model prints different inputs. Sand shows ElasticModulus and
                            ' EurRatio. OCR_clay adds ModulusExponent. NC_clay shows
                            ' InterfaceFriction in ProjectInfo.b per ProjectInfo.pan with
                            ' EurRatio. ELASTIC shows Eu.
                            Select Case Soils(boring.Layers(i).SoilTypeIndex).Model
                                Case soil_type.sand
                                    SpringStr = TextDecoder.Decode("", 59198) & Math.Round(Soils(boring.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) &
                                          TextDecoder.Decode("", 58567) & Settings.ProjectInfo.c & TextDecoder.Decode("", 60969) & Math.Round(Soils(boring.Layers(i).SoilTypeIndex).EurRatio, BinaryResources.GetInt(3))
                                Case soil_type.OCR_clay
                                    SpringStr = TextDecoder.Decode("", 59198) & Math.Round(Soils(boring.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) &
                                          TextDecoder.Decode("", 58567) & Settings.ProjectInfo.c & TextDecoder.Decode("", 63499) & Math.Round(Soils(boring.Layers(i).SoilTypeIndex).EurRatio, BinaryResources.GetInt(3)) &
                                          TextDecoder.Decode("", 62385) & Math.Round(Soils(boring.Layers(i).SoilTypeIndex).ModulusExponent, BinaryResources.GetInt(2))
                                Case soil_type.NC_clay
                                    SpringStr = TextDecoder.Decode("", 59564) & Math.Round(Soils(boring.Layers(i).SoilTypeIndex).InterfaceFriction, BinaryResources.GetInt(1)) &
                                          TextDecoder.Decode("", 58567) & Settings.ProjectInfo.b & TextDecoder.Decode("", 57974) & Settings.ProjectInfo.pan &
                                          TextDecoder.Decode("", 60577) & Math.Round(Soils(boring.Layers(i).SoilTypeIndex).EurRatio, BinaryResources.GetInt(3))
                                Case soil_type.ELASTIC
                                    SpringStr = TextDecoder.Decode("", 60352) & Math.Round(Soils(boring.Layers(i).SoilTypeIndex).Eu, BinaryResources.GetInt(1)) &
                                       TextDecoder.Decode("", 58567) & Settings.ProjectInfo.c
                            End Select

                            g.DrawString(SpringStr, SmallFont, bw, x1 + lw / BinaryResources.GetDouble(11) - SpringStr.Length * BinaryResources.GetDouble(101), y1 + BinaryResources.GetInt(21) + hs / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15) + SmallFont.Size + BinaryResources.GetDouble(15))
                        End If

                    End If
                End If
            Next
        End If
    End Sub


    ''' <summary>
    ''' Two-pass variant of DrawBoringSection that lays out each layer's text as a centred table.
    ''' The first loop builds every layer's text lines, widens lw to the widest measured string and
    ''' totals each layer's text height in allh. The second loop draws the rectangles at the final
    ''' width and centres each text block vertically in its layer. When tr is set, the column grows
    ''' leftward from x0 and the elevation labels move to its left side.
    ''' </summary>
    Public Sub DrawBoringSectionTableFormat(ByRef g As Graphics,
                          ByVal boring As BoringHelpers.Boring,
                          ByVal Info As GraphDrawing2.GraphSettings,
                          ByVal x0 As Double, ByVal y0 As Double, ByVal StgI As Integer,
                          ByRef Settings As SummaryTableBuilder.DesignSection,
                          ByRef UseBackAlpha As Boolean, ByRef BackAlpha As Integer,
                          ByRef StratiFont As Font,
                          ByRef SmallFont As Font,
                          ByRef tr As Boolean,
                          ByRef Soils As List(Of EarthPressure.SoilLayer2))


        Dim pen As New Pen(Color.Black)
        pen.Width = BinaryResources.GetFloat(0)
        Dim x1, hh, lw, vv, y0s As Integer
        Dim br As New SolidBrush(Color.Black)
        Dim bw As New SolidBrush(Color.Black)

        Dim STR As String
        Dim lghts As Double = Info.YScale
        Dim Nlayers As Integer = boring.Nlayers

        Dim ix1 As Integer



        lw = BinaryResources.GetInt(21)

        Dim TT As Double
        Dim FR As Double
        Dim Dr As String
        Dim ldx, rdx As Integer

        Dim dcorr As Integer = BinaryResources.GetInt(0)
        ' The number of decimals for cohesion (dcorr) depends on the unit system reported by
        ' CountryLookup.GeneralInfo().
        If CountryLookup.GeneralInfo().UnitSystem = BinaryResources.GetInt(15) Then dcorr = BinaryResources.GetInt(2)
        ' Line advances for the title font (ldx) and the detail font (rdx). Each is the font size
        ' plus a fixed padding. They drive both the allh totals and the drawing steps, so the two
        ' passes stay aligned.
        ldx = StratiFont.Size + BinaryResources.GetFloat(6)
        rdx = SmallFont.Size + BinaryResources.GetFloat(6)

        ' Per-layer text is filled in the first loop and read back by layer index i in the second.
        ' Any entry a loop leaves unset stays Nothing.
        Dim Derivate(Nlayers + BinaryResources.GetInt(0) - 1), UndheightDr(Nlayers + BinaryResources.GetInt(0) - 1), DepthsStr(Nlayers + BinaryResources.GetInt(0) - 1) As String
        Dim ModulusStr(Nlayers + BinaryResources.GetInt(0) - 1), Titles(Nlayers + BinaryResources.GetInt(0) - 1), Bonds(Nlayers + BinaryResources.GetInt(0) - 1) As String
        Dim Uns(Nlayers + BinaryResources.GetInt(0) - 1) As Double
        Dim FRs(Nlayers + BinaryResources.GetInt(0) - 1) As Double

        ' allh(i) accumulates the pixel height of layer i's text block. The second loop uses it to
        ' centre the block inside the layer rectangle.
        Dim allh(Nlayers + BinaryResources.GetInt(0) - 1) As Integer
        Dim DrawBond As Boolean = False
        ' A bond line is shown only if all of the following hold for Anchors3 at the resource
        ' index: the shaft is grouted, the grout diameter exceeds the helical anchor's Dp, and the
        ' stage uses soil bonds. Otherwise Bonds stays Nothing, which Visual Basic compares equal
        ' to "", so the drawing loop skips it.
        If Settings.Anchors3(BinaryResources.GetInt(1)).MyPile.ShaftIsGrouted AndAlso (Settings.Anchors3(BinaryResources.GetInt(1)).MyPile.ShaftGroutDiameter > CountryLookup.HelicalAnchors(Settings.Anchors3(BinaryResources.GetInt(1)).MyPile.Index).Dp) AndAlso Settings.Stages(StgI).GeneralInfo.UseSoilBonds Then DrawBond = True

        If Info.DrawCurve = True Then

            vv = y0 - (Info.Ymax - boring.EL(BinaryResources.GetInt(0))) * lghts
            hh = Math.Abs(Info.Ymax - Info.Ymin) * lghts + y0
            x1 = x0

            For i = BinaryResources.GetInt(0) To Nlayers Step BinaryResources.GetInt(0)

                ' Default strength values, replaced below for cohesive soils. TT is rounded here
                ' to one decimal fewer than dcorr and rounded again to dcorr when formatted.
                TT = Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).Cohesion, dcorr - BinaryResources.GetInt(0))
                FR = Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).FrictionAngle, BinaryResources.GetInt(3))

                Dr = TextDecoder.Decode("", 60577)

                Titles(i) = ""
                If DrawBond Then Bonds(i) = TextDecoder.Decode("", 60600) & Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).Bond, BinaryResources.GetInt(2)) & Settings.ProjectInfo.q
                ' Same per-mode selection as in DrawBoringSection. In addition, Titles(i) receives
                ' the name suffix, and Dr the strength caption, for each mode.
                If Soils.Item(boring.Layers(i).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                    Select Case Settings.Stages(StgI).UndrainedAnalysis
                        Case enumAmmissibleTractionMode.ShortTerm_and_LongTerm
                            Dr = TextDecoder.Decode("", 59587)

                            TT = Soils.Item(boring.Layers(i).SoilTypeIndex).Cohesion
                            FR = Soils.Item(boring.Layers(i).SoilTypeIndex).FrictionAngle
                            Titles(i) = TextDecoder.Decode("", 58847)
                        Case enumAmmissibleTractionMode.ShortTerm
                            Dr = TextDecoder.Decode("", 57859)
                            TT = Soils.Item(boring.Layers(i).SoilTypeIndex).UndrainedShearStrength
                            FR = BinaryResources.GetDouble(8)
                            Titles(i) = TextDecoder.Decode("", 61834)
                        Case enumAmmissibleTractionMode.Correlated
                            Dr = TextDecoder.Decode("", 57859)
                            TT = Soils.Item(boring.Layers(i).SoilTypeIndex).UndrainedShearStrength
                            If Soils.Item(boring.Layers(i).SoilTypeIndex).IsUndrained Then
                                FR = BinaryResources.GetDouble(8)
                                Titles(i) = TextDecoder.Decode("", 61834)
                            Else
                                Titles(i) = TextDecoder.Decode("", 58847)
                            End If

                    End Select

                End If

                ' UndheightDr is set for every layer, so the non-empty test in the drawing loop
                ' always passes.
                UndheightDr(i) = GeometryHelpers.ConfigTextNine &
                            TextDecoder.Decode("", 58806) & Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).UnitWeightTotal, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60874) & Settings.ProjectInfo.e
                ' The strength line is built only when TT exceeds the resource threshold. The
                ' drawing loop repeats the same test on Uns(i), so an unset DepthsStr is never
                ' drawn.
                If TT > BinaryResources.GetDouble(8) Then
                    DepthsStr(i) = Dr & Math.Round(TT, dcorr) & TextDecoder.Decode("", 60874) & Settings.ProjectInfo.f
                End If
                If UnitConversions.StageCount <> BinaryResources.GetInt(0) Then
                    Derivate(i) = GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58090) & Math.Round(FR, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57462)
                Else
                    Derivate(i) = GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58090) & Math.Round(FR, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 60450)
                End If

                ' Only the name, the unit-weight line, the strength line (when built) and the
                ' friction line (when the flag is set) widen lw. The bond and modulus strings are
                ' not measured.
                lw = Math.Max(lw, g.MeasureString(Soils.Item(boring.Layers(i).SoilTypeIndex).Name, StratiFont).Width)
                lw = Math.Max(lw, g.MeasureString(UndheightDr(i), SmallFont).Width)
                Uns(i) = TT
                FRs(i) = FR

                If TT > BinaryResources.GetDouble(8) Then
                    lw = Math.Max(lw, g.MeasureString(DepthsStr(i), SmallFont).Width)

                    ' The strength line adds height only when HasUnsavedChanges is set, but a
                    ' positive friction angle always adds rdx. For example, TT > 0, FR > 0, the
                    ' flag set and settlement off give allh = 2 * rdx + ldx + GetInt(3) * rdx.
                    If UnitConversions.HasUnsavedChanges Then allh(i) += rdx
                End If
                If FR > BinaryResources.GetDouble(8) Then
                    allh(i) += rdx
                    If UnitConversions.HasUnsavedChanges Then lw = Math.Max(lw, g.MeasureString(Derivate(i), SmallFont).Width)
                End If
                allh(i) += ldx

                If UnitConversions.HasUnsavedChanges Then allh(i) += BinaryResources.GetInt(3) * rdx


                ' Settlement analysis adds one more rdx and builds the model's modulus text. A
                ' Model outside soil_type leaves ModulusStr(i) as Nothing.
                If UnitConversions.HasUnsavedChanges And Settings.Stages(StgI).GeneralInfo.PerformSettlementAnalysis Then
                    allh(i) += rdx

                    Select Case Soils.Item(boring.Layers(i).SoilTypeIndex).Model
                        Case soil_type.sand
                            ModulusStr(i) = TextDecoder.Decode("", 60044) & Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) &
                                 TextDecoder.Decode("", 60874) & Settings.ProjectInfo.c
                        Case soil_type.OCR_clay
                            ModulusStr(i) = TextDecoder.Decode("", 60044) & Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) &
                                 TextDecoder.Decode("", 60874) & Settings.ProjectInfo.c & TextDecoder.Decode("", 58425) &
                                 Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).ModulusExponent, BinaryResources.GetInt(2))
                        Case soil_type.NC_clay
                            ModulusStr(i) = TextDecoder.Decode("", 60044) & Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) &
                                 TextDecoder.Decode("", 60874) & Settings.ProjectInfo.c & TextDecoder.Decode("", 58425) &
                                 Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).ModulusExponent, BinaryResources.GetInt(2)) &
                                 TextDecoder.Decode("", 57824) & Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).eRF, BinaryResources.GetInt(0))
                        Case soil_type.ELASTIC
                            ModulusStr(i) = TextDecoder.Decode("", 60474) & Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).InterfaceFriction, BinaryResources.GetInt(1)) &
                                 TextDecoder.Decode("", 60874) & Settings.ProjectInfo.b & TextDecoder.Decode("", 60177) & Settings.ProjectInfo.pan &
                                 TextDecoder.Decode("", 57872) & Math.Round(Soils.Item(boring.Layers(i).SoilTypeIndex).InterfaceFriction * Soils.Item(boring.Layers(i).SoilTypeIndex).EurRatio, BinaryResources.GetInt(1)) &
                                 TextDecoder.Decode("", 60874) & Settings.ProjectInfo.b & TextDecoder.Decode("", 60177) & Settings.ProjectInfo.pan &
                                 TextDecoder.Decode("", 63695)

                    End Select

                End If
            Next
            ' Fixed side padding is added once, after all layers have been measured.
            lw += BinaryResources.GetInt(42)

            ' With tr the column's right edge sits at x0, so measured width growth extends
            ' leftward.
            If tr Then
                x1 -= lw
            End If

            For i = BinaryResources.GetInt(0) To Nlayers Step BinaryResources.GetInt(0)
                ' Pixel row of the layer top. y0s keeps it as the upper limit for the centred
                ' text.
                ix1 = y0 + (Info.Ymax - boring.EL(i)) * lghts
                y0s = ix1

                br.Color = Soils.Item(boring.Layers(i).SoilTypeIndex).Color
                If UseBackAlpha Then br.Color = Color.FromArgb(BackAlpha, br.Color.R, br.Color.G, br.Color.B)

                Dim hs As Integer

                If i < Nlayers Then
                    hs = Math.Max(BinaryResources.GetDouble(8), (boring.EL(i) - boring.EL(i + BinaryResources.GetInt(0))) * lghts)
                    If boring.EL(i) > Info.Ymin And boring.EL(i + BinaryResources.GetInt(0)) < Info.Ymin Then hs = Math.Max(BinaryResources.GetDouble(8), (boring.EL(i) - Info.Ymin) * lghts)
                Else
                    hs = Math.Max(BinaryResources.GetInt(1), hh - ix1)
                End If

                If boring.EL(i) >= Info.Ymin Then

                    g.FillRectangle(br, x1, ix1, lw, hs)
                    g.DrawRectangle(pen, x1, ix1, lw, hs)

                    ' The elevation is printed at each layer boundary except the first. It sits
                    ' right of the column, or left when tr is set, where the measured width
                    ' right-aligns it against the column with a small gap.
                    If i > BinaryResources.GetInt(0) AndAlso UnitConversions.HasUnsavedChanges Then
                        STR = Math.Round(boring.EL(i), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 60874) & CountryLookup.GeneralInfo().pan
                        If Not tr Then
                            g.DrawString(STR, SmallFont, bw, x1 + lw + BinaryResources.GetInt(3), ix1 - SmallFont.Size)
                        Else
                            g.DrawString(STR, SmallFont, bw, x1 - g.MeasureString(STR, SmallFont).Width - BinaryResources.GetFloat(2), ix1 - SmallFont.Size)
                        End If
                    End If

                    ' Shifts the text block down by a fraction of the spare height. For example,
                    ' hs 100 and allh 40 leave 60 px, which is scaled by the resource factor.
                    ix1 = ix1 + (hs - allh(i)) * BinaryResources.GetDouble(17)

                    ' When the text is taller than the layer, hs - allh is negative. Clamping to
                    ' the layer top makes the text overflow downward instead of upward into the
                    ' layer above.
                    ix1 = Math.Max(ix1, y0s)

                    STR = Soils.Item(boring.Layers(i).SoilTypeIndex).Name & Titles(i)

                    ' Horizontal centring uses the measured string width times the same resource
                    ' factor used for the vertical offset, instead of the character-count estimate
                    ' of DrawBoringSection.
                    g.DrawString(STR, StratiFont, bw, x1 + lw / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * g.MeasureString(STR, StratiFont).Width, ix1)
                    ix1 = ix1 + ldx

                    ' Detail lines are drawn only when both the flag and the custom table position
                    ' allow it. Each drawn line advances ix1 by rdx, matching the height counted
                    ' in allh.
                    If UnitConversions.HasUnsavedChanges And Settings.CustomSoilLineTablePosition < BinaryResources.GetInt(1) Then
                        If UndheightDr(i) <> "" Then
                            g.DrawString(UndheightDr(i), SmallFont, bw, x1 + lw / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * g.MeasureString(UndheightDr(i), SmallFont).Width, ix1)
                            ix1 = ix1 + rdx
                        End If

                        If Uns(i) > BinaryResources.GetDouble(8) Then
                            g.DrawString(DepthsStr(i), SmallFont, bw, x1 + lw / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * g.MeasureString(DepthsStr(i), SmallFont).Width, ix1)
                            ix1 = ix1 + rdx
                        End If

                        If FRs(i) > BinaryResources.GetDouble(8) Then
                            g.DrawString(Derivate(i), SmallFont, bw, x1 + lw / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * g.MeasureString(Derivate(i), SmallFont).Width, ix1)
                            ix1 = ix1 + rdx
                        End If

                        If Bonds(i) <> "" Then
                            g.DrawString(Bonds(i), SmallFont, bw, x1 + lw / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * g.MeasureString(Bonds(i), SmallFont).Width, ix1)
                            ix1 = ix1 + rdx
                        End If

                        ' The modulus line advances by GetInt(3) * rdx, which is more than a
                        ' single line. Any text drawn after it would start further down.
                        If Settings.Stages(StgI).GeneralInfo.PerformSettlementAnalysis Then
                            g.DrawString(ModulusStr(i), SmallFont, bw, x1 + lw / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(17) * g.MeasureString(ModulusStr(i), SmallFont).Width, ix1)
                            ix1 = ix1 + BinaryResources.GetInt(3) * rdx
                        End If
                    End If
                End If
            Next
            ' Unless text boxes are shown, the boring name is drawn at the plot bottom (Ymin),
            ' centred by measured width and lifted by a multiple of its own height.
            If Not UnitConversions.ShowTextBoxes Then
                STR = boring.Name

                ix1 = y0 + (Info.Ymax - Info.Ymin) * lghts

                Dim FontSize As SizeF = g.MeasureString(STR, StratiFont)
                g.DrawString(STR, StratiFont, bw, x1 + lw / BinaryResources.GetDouble(11) - FontSize.Width / BinaryResources.GetFloat(2), ix1 - FontSize.Height * BinaryResources.GetDouble(502))
            End If
        End If
    End Sub


End Module
