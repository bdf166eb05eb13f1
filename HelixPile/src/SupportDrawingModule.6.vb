Partial Module SupportDrawingModule

    Partial Public Class BoringSectionRenderer

        ''' <summary>
        ''' Draws one boring as a vertical column of filled rectangles, one per layer, at column x.
        ''' The boring name goes above the column. Inside each rectangle it draws the soil name,
        ''' optional weight and strength text, optional spring-model text and any soil-change note.
        ''' Nothing is drawn unless settings.DrawCurve is set. Colours and properties come from
        ''' soilslist, indexed by each layer's SoilTypeIndex, so every such index must be valid for
        ''' soilslist.
        ''' </summary>
        Public Shared Sub DrawBoringSection(ByRef g As Graphics, ByRef boring As BoringHelpers.Boring, ByVal settings As GraphDrawing2.GraphSettings, ByVal x As Double, ByVal y As Double, ByVal analysismode As Integer, ByRef Pr As SummaryTableBuilder.DesignSection, ByRef transparency As Boolean, ByRef alpha As Integer, ByRef fs As Font, ByRef fs2 As Font, ByRef soilslist As List(Of EarthPressure.SoilLayer2))
            Dim p As New Pen(Color.Black)
            p.Width = BinaryResources.GetFloat(0)
            Dim colw, roww, rowbottom, rowb2 As Integer
            Dim b As New SolidBrush(Color.Black)
            Dim bval As New SolidBrush(Color.Black)
            Dim t As String
            ' Vertical pixels per elevation unit. Each row position below is y plus (Ymax minus
            ' elevation) times this factor, so higher elevations land nearer the top.
            Dim ScaleY As Double = settings.YScale
            Dim Nstrati As Integer = boring.Nlayers()
            Dim altint As Integer
            Dim w As Integer = BinaryResources.GetInt(21)

            If settings.DrawCurve Then
                roww = CInt(y - (settings.Ymax - boring.Layers(BinaryResources.GetInt(0)).EL) * ScaleY)
                ' Bottom pixel row of the plotting window, which the last layer is stretched down
                ' to. Example: Ymax=10, Ymin=-20, ScaleY=5, y=40 gives 30*5+40=190.
                rowbottom = CInt(Math.Abs(settings.Ymax - settings.Ymin) * ScaleY + y)
                colw = CInt(x)
                t = boring.Name
                ' Pixel row of the first layer's elevation, used as the anchor for the boring
                ' name, which is drawn a fixed resource offset above it.
                rowb2 = CInt(y + (settings.Ymax - boring.Layers(BinaryResources.GetInt(0)).EL) * ScaleY)
                ' The name is roughly centred by shifting left in proportion to its character
                ' count, not by measuring the rendered string, so wide or narrow fonts drift off
                ' centre.
                g.DrawString(t, fs, bval, colw + w / BinaryResources.GetDouble(11) - t.Length * BinaryResources.GetDouble(100), rowb2 - BinaryResources.GetInt(26))
                For s As Integer = BinaryResources.GetInt(0) To Nstrati Step BinaryResources.GetInt(0)
                    ' Top of this layer's rectangle. Example: y=40, Ymax=10, EL=4, ScaleY=5 gives
                    ' 40+(10-4)*5=70.
                    roww = CInt(y + (settings.Ymax - boring.Layers(s).EL) * ScaleY)
                    b.Color = soilslist(boring.Layers(s).SoilTypeIndex).Color
                    ' With transparency on, only the alpha channel changes; the RGB of the soil
                    ' colour is kept.
                    If transparency Then b.Color = Color.FromArgb(alpha, b.Color.R, b.Color.G, b.Color.B)
                    ' Interior layers take their height from the elevation drop to the next layer,
                    ' held at or above a resource minimum. The last layer instead fills down to
                    ' rowbottom.
                    If s < Nstrati Then
                        altint = CInt(Math.Max(BinaryResources.GetDouble(8), (boring.Layers(s).EL - boring.Layers(s + BinaryResources.GetInt(0)).EL) * ScaleY))
                        ' A layer whose top is above Ymin while the next layer starts below Ymin
                        ' has its height recomputed from the gap between its top elevation and
                        ' Ymin.
                        If boring.Layers(s).EL > settings.Ymin And boring.Layers(s + BinaryResources.GetInt(0)).EL < settings.Ymin Then
                            altint = CInt(Math.Max(BinaryResources.GetDouble(8), boring.Layers(s).EL - settings.Ymin))
                        End If

                    Else
                        altint = Math.Max(BinaryResources.GetInt(1), rowbottom - roww)
                    End If
                    ' The height is computed before this test, but any layer whose top lies below
                    ' Ymin is skipped entirely, so nothing is drawn below the window.
                    If boring.Layers(s).EL < settings.Ymin Then Continue For
                    g.FillRectangle(b, colw, roww, w, altint)
                    g.DrawRectangle(p, colw, roww, w, altint)
                    Dim st As String = ""
                    ' Only layers of the soil type matched here get a drainage suffix. The suffix
                    ' depends on the UndrainedAnalysis setting of the stage chosen by
                    ' analysismode, on the wall at the fixed resource index. Setting 2 decides per
                    ' layer from IsUndrained; any other setting leaves st empty.
                    If soilslist(boring.Layers(s).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                        Select Case Pr.Walls(BinaryResources.GetInt(1)).Stages(analysismode).UndrainedAnalysis
                            Case 0
                                st = TextDecoder.Decode("", 58780)
                            Case 1
                                st = TextDecoder.Decode("", 61052)
                            Case 2
                                st = TextDecoder.Decode("", 58780)
                                If soilslist(boring.Layers(s).SoilTypeIndex).IsUndrained Then
                                    st = TextDecoder.Decode("", 61052)
                                End If
                        End Select
                    End If

                    ' The name is followed by the suffix and drawn near the vertical middle of the
                    ' rectangle.
                    t = soilslist(boring.Layers(s).SoilTypeIndex).Name & st

                    g.DrawString(t, fs, bval, colw + w / BinaryResources.GetDouble(11) - t.Length * BinaryResources.GetInt(2), roww + altint / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15))
                    ' The weight and strength lines are drawn only while this shared flag is set;
                    ' otherwise each layer shows just its colour and name.
                    If UnitConversions.HasUnsavedChanges Then

                        ' Rounded cohesion and friction angle are the defaults. For the matched
                        ' soil type, the switch below can replace them with the undrained shear
                        ' strength and a friction value from the resource table.
                        Dim c As Double = Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).Cohesion, BinaryResources.GetInt(1))
                        Dim FR As Double = Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).FrictionAngle, BinaryResources.GetInt(3))
                        st = TextDecoder.Decode("", 60258)
                        If soilslist(boring.Layers(s).SoilTypeIndex).SoilType = BinaryResources.GetInt(0) Then
                            Select Case Pr.Walls(BinaryResources.GetInt(1)).Stages(analysismode).UndrainedAnalysis
                                Case 0
                                    st = TextDecoder.Decode("", 57818)
                                    c = soilslist(boring.Layers(s).SoilTypeIndex).Cohesion
                                    FR = soilslist(boring.Layers(s).SoilTypeIndex).FrictionAngle
                                Case 1


                                    st = TextDecoder.Decode("", 59947)
                                    c = soilslist(boring.Layers(s).SoilTypeIndex).UndrainedShearStrength
                                    FR = BinaryResources.GetDouble(8)
                                ' Under setting 2 the undrained shear strength is shown as c for
                                ' every matched layer. The friction value is replaced only for
                                ' layers flagged IsUndrained; the others keep the rounded friction
                                ' angle.
                                Case 2

                                    st = TextDecoder.Decode("", 57988)
                                    c = soilslist(boring.Layers(s).SoilTypeIndex).UndrainedShearStrength
                                    If soilslist(boring.Layers(s).SoilTypeIndex).IsUndrained Then
                                        FR = BinaryResources.GetDouble(8)
                                    End If

                            End Select
                        End If
                        ' Builds total unit weight with its project unit, then the strength label,
                        ' c and its unit. The friction part is appended next, with a suffix chosen
                        ' by whether StageCount equals the resource value.
                        t = TextDecoder.Decode("", 60503) & Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).UnitWeightTotal, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 58778) & Pr.ProjectInfo.e & TextDecoder.Decode("", 60679) & st & Math.Round(c, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 58778) & Pr.ProjectInfo.f
                        If UnitConversions.StageCount <> BinaryResources.GetInt(0) Then
                            t = t & TextDecoder.Decode("", 60882) & FR & TextDecoder.Decode("", 63366)

                        Else
                            t = t & TextDecoder.Decode("", 60882) & FR & TextDecoder.Decode("", 59868)

                        End If
                        ' The property line sits one resource offset below the name line, using
                        ' the smaller font fs2.
                        g.DrawString(t, fs2, bval, colw + w / BinaryResources.GetDouble(11) - t.Length * BinaryResources.GetDouble(101), roww + BinaryResources.GetInt(21) + altint / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15))

                        ' Model text is added only when springs are in use. rr keeps its initial
                        ' text if Model matches none of the four cases.
                        If UnitConversions.HasUnsavedChanges And Pr.UseSprings Then

                            Dim rr As String = TextDecoder.Decode("", 58778)

                            Select Case soilslist(boring.Layers(s).SoilTypeIndex).Model
                                Case 0
                                    rr = TextDecoder.Decode("", 58835) & Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 58778) & Pr.ProjectInfo.c & TextDecoder.Decode("", 61299) & Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).EurRatio, BinaryResources.GetInt(0))
                                Case 1
                                    rr = TextDecoder.Decode("", 58835) & Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).ElasticModulus, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 58778) & Pr.ProjectInfo.c & TextDecoder.Decode("", 58029) & Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).EurRatio, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 59410) & Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).ModulusExponent, BinaryResources.GetInt(2))
                                Case 2
                                    rr = TextDecoder.Decode("", 61674) & Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).InterfaceFriction, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 58778) & Pr.ProjectInfo.b & TextDecoder.Decode("", 58740) & Pr.ProjectInfo.pan & TextDecoder.Decode("", 59655) & Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).rkur, BinaryResources.GetInt(0))
                                Case 3
                                    rr = TextDecoder.Decode("", 63074) & Math.Round(soilslist(boring.Layers(s).SoilTypeIndex).Eu, BinaryResources.GetInt(1)) & TextDecoder.Decode("", 58778) & Pr.ProjectInfo.c
                            End Select
                            ' Placed one fs2 height plus a resource offset further down than the
                            ' property line.
                            g.DrawString(rr, fs2, bval, colw + w / BinaryResources.GetDouble(11) - rr.Length * BinaryResources.GetDouble(101), roww + BinaryResources.GetInt(21) + altint / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15) + fs2.Size + BinaryResources.GetDouble(15))
                        End If
                        ' The soil-change note for this layer and stage is drawn near the
                        ' rectangle's top-left corner. Any exception from building it is
                        ' swallowed, so drawing continues with the next layer.
                        Try
                            t = SoilChangeFunctions.RETURN_SoilChangeString(Pr.SoilChanges, boring.Layers(s).SoilTypeIndex, analysismode, Pr.ProjectInfo.UnitSystem, soilslist, s, boring, Pr.ProjectInfo)
                            If t <> "" Then g.DrawString(t, fs2, bval, colw + BinaryResources.GetInt(45), roww + BinaryResources.GetInt(3))
                        Catch ex As Exception

                        End Try
                    End If

                Next s

            End If
        End Sub

    End Class

End Module
