' Draws a pile's analysis results and its 3D model. PlotValuesLocalMaximaMin writes moment and
' shear values as text beside a 2D diagram, placing each label across the pile axis in proportion
' to its value. The update3D and update3Ddeformed routines clear the shared _cachedObjects list
' and refill it with shaft, grout, external sleeve and helix plate meshes for the pile type.
' renderGraphics3D and drawGraphics3D then draw whatever that list holds, so an update must run
' before a render to show the current pile. PassSampleDataToMomentShearDX fills a result set with
' generated values, and getDispScale turns the largest displacement into a drawing scale.
Imports OpenTK.Graphics.OpenGL

Partial Module CylinderDrawings
    Partial Public Class PileRenderer

        ''' <summary>
        ''' Labels a moment/shear diagram on a GDI+ canvas. Which points get a label depends on
        ''' singleLoad and on whether the moment array has an interior peak. moments and shears are
        ''' read at every index of stressPoint.Z, so both need at least as many elements. Any
        ''' exception, such as an index out of range, ends plotting with no error reported, and
        ''' labels drawn before it stay on the canvas.
        ''' </summary>
        Sub PlotValuesLocalMaximaMin(ByRef canvas As System.Drawing.Graphics, ByRef stressPoint As MOD_HelicalPileResults.StressPoint, ByVal settings As GraphDrawing2.GraphSettings, ByVal valueScale As Double, ByVal originX As Double, ByVal originY As Double, ByRef textBrush As SolidBrush, ByVal linePen As Pen, ByRef offset As Double, ByRef moments As Double(), ByRef shears As Double(), ByVal digits As Integer, ByRef unitText As String, ByRef singleLoad As Boolean)
            Dim xScale As Double = settings.XScale
            Dim yScale As Double = settings.YScale
            Dim idx, lastIndex, textX, textY As Integer
            Dim label As String
            Dim found As Boolean
            Try
                ' lastIndex is the last node. The interior loops run from 1 to lastIndex - 1 so
                ' that idx - 1 and idx + 1 always exist.
                lastIndex = stressPoint.Z.GetUpperBound(0)
                Dim value, level As Double
                Dim shift As Integer
                ' The angle is measured from the last node to the first, so one direction serves
                ' the whole pile, and every label is pushed off the axis along it.
                Dim angle As Double = GeometryHelpers.FindAnglefromX(stressPoint.X(lastIndex), stressPoint.Z(lastIndex), stressPoint.X(0), stressPoint.Z(0))
                'φ(x) is the angle of the beam to the horizon
                angle += BinaryResources.GetDouble(12)
                ' With several loads, labels go at moment peaks and at shear ends. With a single
                ' load, the branch at the bottom is used instead.
                If Not singleLoad Then
                    'dimensioning of moment/shear envelope sets further from the character of load
                    For idx = 1 To lastIndex - 1
                        'plot the position of local maximum and minimum bending moments
                        If Math.Abs(moments(idx)) > Math.Abs(moments(idx - 1)) And Math.Abs(moments(idx)) >
                           Math.Abs(moments(idx + 1)) Then
                            shift = 0
                            value = moments(idx)
                            level = stressPoint.Z(idx)
                            'Moment cursor offset for near zero moment in supports
                            If idx = 1 AndAlso Math.Abs(shears(0)) > Math.Abs(value) Then
                                value = shears(0)
                                level = stressPoint.Z(0)
                                shift = BinaryResources.GetInt(42)
                            End If
                            ' Screen y is the node's level measured down from Ymax, plus a
                            ' perpendicular push of value*valueScale*sin(angle) pixels and a fixed
                            ' offset. For example, value 10, valueScale 2 and sin(angle) 1 put the
                            ' label 20 pixels lower than a zero value would.
                            textY = CInt(originY + (settings.Ymax - level) * yScale - shift + value * valueScale * Math.Sin(angle) + offset * Math.Sin(angle) * yScale)
                            ' x uses the matching cosine term with the opposite sign, so positive
                            ' and negative values land on opposite sides of the axis.
                            textX = CInt(originX + (stressPoint.X(idx) - settings.Xmin) * xScale - value * valueScale * Math.Cos(angle) - offset * Math.Cos(angle) * xScale) 'cosφ2

                            'draws text and values for local maximum/minimum shear/moment
                            label = Math.Round(value, digits) & unitText
                            canvas.DrawString(label, UnitConversions.TitleFont, Drawing.Brushes.Black, textX, textY)
                            ' found only records that some moment peak was labeled. It then picks
                            ' the Else branch below.
                            found = True
                        End If
                    Next
                    ' With no moment peak, the shear at both ends is labeled, unless it equals the
                    ' resource value GetDouble(8). Then the interior shear with the largest
                    ' magnitude is labeled as well.
                    If Not found Then
                        'if the moment has no local maximum/minimum then we check whether the shear has a local maximum/minimum value
                        'for the beginning
                        idx = 0
                        textY = CInt(originY + (settings.Ymax - stressPoint.Z(idx)) * yScale + shears(idx) * valueScale * Math.Sin(angle) + offset * Math.Sin(angle) * yScale)
                        textX = CInt(originX + (stressPoint.X(idx) - settings.Xmin) * xScale - shears(idx) * valueScale * Math.Cos(angle) - offset * Math.Cos(angle) * xScale) 'cosφ2
                        If shears(idx) <> BinaryResources.GetDouble(8) Then
                            label = Math.Round(shears(idx), digits) & unitText
                            canvas.DrawString(label, UnitConversions.TitleFont, Drawing.Brushes.Black, textX, textY)
                        End If
                        ' maxShear starts as the larger end magnitude, so an interior shear is
                        ' labeled only if it exceeds both ends.
                        Dim maxShear As Double = Math.Abs(shears(idx))
                        'for the end of moment/shear arrays
                        idx = lastIndex
                        textY = CInt(originY + (settings.Ymax - stressPoint.Z(idx)) * yScale + shears(idx) * valueScale * Math.Sin(angle) + offset * Math.Sin(angle) * yScale)
                        textX = CInt(originX + (stressPoint.X(idx) - settings.Xmin) * xScale - shears(idx) * valueScale * Math.Cos(angle) - offset * Math.Cos(angle) * xScale) 'cosφ2
                        If shears(idx) <> BinaryResources.GetDouble(8) Then
                            label = Math.Round(shears(idx), digits) & unitText
                            canvas.DrawString(label, UnitConversions.TitleFont, Drawing.Brushes.Black, textX, textY)
                        End If
                        maxShear = Math.Max(Math.Abs(shears(idx)), maxShear)
                        'cases of equal maximum and minimum shear values
                        idx = -1
                        ' For shears {4, -2, 7, 3}, maxShear starts at 4. Index 1 (|-2|) is
                        ' skipped and index 2 (|7| > 4) is chosen.
                        For candidate As Integer = 1 To lastIndex - 1
                            If Math.Abs(shears(candidate)) > maxShear Then
                                idx = candidate
                                maxShear = Math.Abs(shears(candidate))
                            End If
                        Next candidate
                        ' idx > 0 rather than >= 0 also works, because the candidates start at 1.
                        If idx > 0 Then
                            textY = CInt(originY + (settings.Ymax - stressPoint.Z(idx)) * yScale + shears(idx) * valueScale * Math.Sin(angle) + offset * Math.Sin(angle) * yScale)
                            textX = CInt(originX + (stressPoint.X(idx) - settings.Xmin) * xScale - shears(idx) * valueScale * Math.Cos(angle) - offset * Math.Cos(angle) * xScale) 'cosφ2
                            If shears(idx) <> BinaryResources.GetDouble(8) Then
                                label = Math.Round(shears(idx), digits) & unitText
                                canvas.DrawString(label, UnitConversions.TitleFont, Drawing.Brushes.Black, textX, textY)
                            End If
                        End If
                    Else
                        'shear value at the beginning of the beam
                        If shears(0) <> BinaryResources.GetDouble(8) Then
                            ' In this branch the start label is gated on shears(0), the value
                            ' that gets printed.
                            idx = 0
                            textY = CInt(originY + (settings.Ymax - stressPoint.Z(idx)) * yScale + shears(idx) * valueScale * Math.Sin(angle) + offset * Math.Sin(angle) * yScale)
                            textX = CInt(originX + (stressPoint.X(idx) - settings.Xmin) * xScale - shears(idx) * valueScale * Math.Cos(angle) - offset * Math.Cos(angle) * xScale) 'cosφ2
                            label = Math.Round(shears(idx), digits) & unitText
                            canvas.DrawString(label, UnitConversions.TitleFont, Drawing.Brushes.Black, textX, textY)
                        End If
                        'Shear cursor values of the end of the beam/arrays
                        idx = lastIndex
                        ' The end shear is printed in both multi-load branches, gated the same way
                        ' as the start.
                        textY = CInt(originY + (settings.Ymax - stressPoint.Z(idx)) * yScale + shears(idx) * valueScale * Math.Sin(angle) + offset * Math.Sin(angle) * yScale)
                        textX = CInt(originX + (stressPoint.X(idx) - settings.Xmin) * xScale - shears(idx) * valueScale * Math.Cos(angle) - offset * Math.Cos(angle) * xScale) 'cosφ2
                        If shears(idx) <> BinaryResources.GetDouble(8) Then
                            label = Math.Round(shears(idx), digits) & unitText
                            canvas.DrawString(label, UnitConversions.TitleFont, Drawing.Brushes.Black, textX, textY)
                        End If
                    End If
                Else
                    'For special cases of only one external load acting in the beam (special dimensioning cases)
                    idx = 0
                    textY = CInt(originY + (settings.Ymax - stressPoint.Z(idx)) * yScale + shears(idx) * valueScale * Math.Sin(angle) + offset * Math.Sin(angle) * yScale)
                    textX = CInt(originX + (stressPoint.X(idx) - settings.Xmin) * xScale - shears(idx) * valueScale * Math.Cos(angle) - offset * Math.Cos(angle) * xScale) 'cosφ2
                    label = Math.Round(shears(idx), digits) & unitText
                    canvas.DrawString(label, UnitConversions.TitleFont, Drawing.Brushes.Black, textX, textY)
                    ' Where moment and shear differ at an interior node, both are labeled at that
                    ' node. Each label is offset by its own value, so the two land at different
                    ' distances from the axis.
                    For idx = 1 To lastIndex - 1
                        'plot the values of the bending moment and the shear where they differ
                        If moments(idx) <> shears(idx) Then
                            textY = CInt(originY + (settings.Ymax - stressPoint.Z(idx)) * yScale + moments(idx) * valueScale * Math.Sin(angle) + offset * Math.Sin(angle) * yScale)
                            textX = CInt(originX + (stressPoint.X(idx) - settings.Xmin) * xScale - moments(idx) * valueScale * Math.Cos(angle) - offset * Math.Cos(angle) * xScale) 'cosφ2
                            label = Math.Round(moments(idx), digits) & unitText
                            canvas.DrawString(label, UnitConversions.TitleFont, Drawing.Brushes.Black, textX, textY)
                            textY = CInt(originY + (settings.Ymax - stressPoint.Z(idx)) * yScale + shears(idx) * valueScale * Math.Sin(angle) + offset * Math.Sin(angle) * yScale)
                            textX = CInt(originX + (stressPoint.X(idx) - settings.Xmin) * xScale - shears(idx) * valueScale * Math.Cos(angle) - offset * Math.Cos(angle) * xScale) 'cosφ2
                            label = Math.Round(shears(idx), digits) & unitText
                            canvas.DrawString(label, UnitConversions.TitleFont, Drawing.Brushes.Black, textX, textY)
                        End If
                    Next
                    'moment cursor values at end of the beam
                    idx = lastIndex
                    textY = CInt(originY + (settings.Ymax - stressPoint.Z(idx)) * yScale + moments(idx) * valueScale * Math.Sin(angle) + offset * Math.Sin(angle) * yScale)
                    textX = CInt(originX + (stressPoint.X(idx) - settings.Xmin) * xScale - moments(idx) * valueScale * Math.Cos(angle) - offset * Math.Cos(angle) * xScale) 'cosφ2
                    label = Math.Round(moments(idx), digits) & unitText
                    canvas.DrawString(label, UnitConversions.TitleFont, Drawing.Brushes.Black, textX, textY)
                End If
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Fills every PYpileRES entry with generated values so the diagrams can be drawn without a
        ''' computed result. Top and bottom values are set equal at each node. Moment follows a sine
        ''' of the node's position, idx / lastIndex. Shear falls by exactly 1 per node from
        ''' lastIndex / GetDouble(11). DX changes linearly with idx / lastIndex. With a single
        ''' entry, lastIndex is 0, and VB's floating-point / turns 0/0 into NaN rather than
        ''' throwing.
        ''' </summary>
        Sub PassSampleDataToMomentShearDX(ByRef stressPoint As MOD_HelicalPileResults.StressPoint)
            'assign sample moment/shear/displacement values to the pile results
            Dim idx, lastIndex As Integer
            lastIndex = stressPoint.PYpileRES.GetUpperBound(0)
            For idx = 0 To lastIndex
                stressPoint.PYpileRES(idx).MTOP_XX = BinaryResources.GetDouble(359) * Math.Sin(idx / lastIndex * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))
                stressPoint.PYpileRES(idx).MBOT_XX = stressPoint.PYpileRES(idx).MTOP_XX
                stressPoint.PYpileRES(idx).VTOP_XX = lastIndex / BinaryResources.GetDouble(11) - idx
                stressPoint.PYpileRES(idx).VBOT_XX = stressPoint.PYpileRES(idx).VTOP_XX
                stressPoint.PYpileRES(idx).DX = BinaryResources.GetDouble(11) - BinaryResources.GetInt(3) * idx / lastIndex
            Next idx
        End Sub

        ''' <summary>
        ''' Draws each soil FEM object as a wireframe first, then as a surface. If the design
        ''' section at index is marked calculated and the object has texture coordinates, the
        ''' surface is textured. Otherwise it is drawn with opacity 1.
        ''' </summary>
        Public Sub renderSoilFemGraphics(ByVal index As Object)
            If GraphicsObjects.Count <> 0 Then
                For i As Integer = 0 To GraphicsObjects.Count - 1
                    GraphicsObjects(i).drawWire()
#Disable Warning BC42016 ' Implicit conversion from 'Object' to 'Integer'.
                    ' The Object index is converted to Integer for the
                    ' CountryLookup.DesignSections lookup. A value that cannot convert throws, and
                    ' this method has no handler.
                    Dim j As Integer = index
                    Dim section As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(j)
                    index = j
#Enable Warning BC42016 ' Implicit conversion from 'Object' to 'Integer'.
                    If section.IsCalculated And IsNothing(GraphicsObjects(i).texcoords) = False Then
                        ' The texture-coordinate client state is switched on only around the
                        ' textured draw and then off again, so later untextured draws do not read
                        ' a texture array.
                        GL.EnableClientState(OpenTK.Graphics.OpenGL.ArrayCap.TextureCoordArray)
                        GraphicsObjects(i).drawGraphicsTexture(1)
                        GL.DisableClientState(OpenTK.Graphics.OpenGL.ArrayCap.TextureCoordArray)
                    Else
                        GraphicsObjects(i).drawGraphicsOpacity(1)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Scans DX, DY and DZ of every result node at the given stress point for the largest
        ''' magnitude, starting from the resource value GetDouble(8). If no node exceeds that start
        ''' value, 0 is returned. Otherwise GetDouble(9) / max is returned, so the scale shrinks as
        ''' displacements grow. A max of 0.5 gives twice GetDouble(9). The result is returned as
        ''' Object.
        ''' </summary>
        Public Function getDispScale(ByVal index As Object) As Object
            Dim maxValue As Double = BinaryResources.GetDouble(8)
            For i As Integer = 0 To Me.Results.StressPoints(index).PYpileRES.GetUpperBound(0)
                maxValue = Math.Max(maxValue, Math.Abs(Me.Results.StressPoints(index).PYpileRES(i).DX))
                maxValue = Math.Max(maxValue, Math.Abs(Me.Results.StressPoints(index).PYpileRES(i).DY))
                maxValue = Math.Max(maxValue, Math.Abs(Me.Results.StressPoints(index).PYpileRES(i).DZ))
            Next
            If maxValue = BinaryResources.GetDouble(8) Then
                Return 0
            Else
                Return BinaryResources.GetDouble(9) / maxValue
            End If
        End Function

        ''' <summary>
        ''' Draws every cached mesh, wireframe first and then surface, in the order the update
        ''' routines added them. It does not rebuild the list.
        ''' </summary>
        Public Sub renderGraphics3D()
            For j As Integer = 0 To _cachedObjects.Count - 1
                _cachedObjects(j).drawWire()
                _cachedObjects(j).drawGraphics()
            Next
        End Sub

        ''' <summary>
        ''' The cache is emptied before rebuilding, so meshes from an earlier pile or shape do not
        ''' stay behind. The builder is chosen by IsHelical.
        ''' </summary>
        Public Sub updateGraphics3Ddeformed(ByVal x As Object, ByVal y As Object, ByVal z As Object, ByVal deformation As Object,
                                            ByVal deformedShape As Object)
            _cachedObjects.Clear()
            If IsHelical() Then
                update3DhelicalDeformed(x, y, z, deformation, deformedShape)
            Else
                update3dnonhelicaldeformed(x, y, z, deformation, deformedShape)
            End If
        End Sub

        ''' <summary>
        ''' This is the undeformed counterpart of updateGraphics3Ddeformed. Same rule: clear the
        ''' cache, then rebuild for helical or non-helical piles.
        ''' </summary>
        Public Sub updateGraphics3D(ByVal x As Object, ByVal y As Object, ByVal z As Object, ByVal angle As Object)
            _cachedObjects.Clear()
            If IsHelical() Then
                update3Dhelical(x, y, z, angle)
            Else
                update3dNonhelical(x, y, z, angle)
            End If
        End Sub

        ''' <summary>
        ''' Adds the helical anchor's meshes to _cachedObjects in this order: shaft, optional grout
        ''' column, optional external pipe, optional external RC, then one mesh per helix plate. The
        ''' anchor is looked up from CountryLookup.HelicalAnchors by the pile's Index. Cross-section
        ''' sizes are multiplied by GeneralInfo().x. The start and end positions along the axis are
        ''' passed as they are.
        ''' </summary>
        Public Sub update3Dhelical(ByVal x As Object, ByVal y As Object, ByVal z As Object, ByVal angle As Object)
            Dim ji As Integer = Me.Pile.Index
            Dim k As MOD_Helical.Helical_Anchor = CountryLookup.HelicalAnchors(ji)
            ' z is Object, so this addition is late-bound. It moves the whole model by the pile's
            ' own Z.
            z += Me.Pile.Z
            ' Section type 0 is drawn as a pipe of diameter Dp and wall Tp. Type 2 is drawn as a
            ' rectangle with wall Tp. Type 1 is a rectangle whose second size is Dp /
            ' GetDouble(2735). Any other value adds no shaft mesh.
            Select Case k.SectionType
                Case 0
                    _cachedObjects.Add(FunDrawPipe(k.Dp * CountryLookup.GeneralInfo().x, k.Tp * CountryLookup.GeneralInfo().x, Drawing.Color.Gray, x, y, z, 0,
                                      Lfree() + Lfix(), angle))
                Case 2
                    _cachedObjects.Add(FunDrawRec(k.Dp * CountryLookup.GeneralInfo().x, k.Tp * CountryLookup.GeneralInfo().x, Drawing.Color.Gray, x, y, z, 0,
                                     Lfree() + Lfix(), angle))
                Case 1
                    _cachedObjects.Add(FunDrawRec(k.Dp * CountryLookup.GeneralInfo().x, k.Dp * CountryLookup.GeneralInfo().x / BinaryResources.GetDouble(2735), Drawing.Color.Gray, x, y, z,
                                     0, Lfree() + Lfix(), angle))
            End Select

            ' The grout column runs from Lfree() to the full shaft length minus ShaftGrout_Offset.
            ' Its wall is the grout diameter divided by GetDouble(2735).
            Dim s1, sn As Double
            If Me.Pile.ShaftIsGrouted = True Then
                s1 = Lfree()
                sn = Lfree() + Lfix() - Me.Pile.ShaftGrout_Offset
                _cachedObjects.Add(FunDrawPipe(Me.Pile.ShaftGroutDiameter * CountryLookup.GeneralInfo().x,
                                  Me.Pile.ShaftGroutDiameter / BinaryResources.GetDouble(2735) * CountryLookup.GeneralInfo().x, Drawing.Color.LightGray, x, y, z, s1,
                                  sn, angle))
            End If

            ' The external pipe and the RC sleeve both run from position 0 to Lexternal.
            Dim L As Double
            If k.HasExternalPipe = True Then
                L = Me.Pile.Lexternal
                _cachedObjects.Add(FunDrawPipe(k.ExternalPipe.Dp * CountryLookup.GeneralInfo().x, k.ExternalPipe.Tp * CountryLookup.GeneralInfo().x, Drawing.Color.DarkGray, x, y, z, 0,
                                  L, angle))
            End If
            Dim sl As Double
            If k.HasExternalRC = True Then
                sl = Me.Pile.Lexternal
                _cachedObjects.Add(FunDrawPipe(k.RC.Height * CountryLookup.GeneralInfo().x, k.RC.Height * BinaryResources.GetDouble(17) * CountryLookup.GeneralInfo().x, Drawing.Color.LightGray, x, y,
                                  z, 0, sl, angle))
            End If

            Dim jj As Integer
            Dim jv, kin As Double
            For jj = 0 To k.MyPlates.Count - 1
                ' Each plate is drawn as a pipe whose outer size is the plate diameter Dh and
                ' whose wall jv comes from the radial gap (Dh - Dp) / GetDouble(11).
                jv = (k.MyPlates(jj).Dh - k.Dp) / BinaryResources.GetDouble(11)
                ' kin accumulates plate depth. The first plate sits at InitialOffset, and each
                ' later plate adds its own spacing S. For example, with InitialOffset 0.3 and S
                ' 0.9 the second plate is at 1.2, both measured back from Lfree() + Lfix().
                If jj = 0 Then
                    kin = k.InitialOffset
                Else
                    kin += k.MyPlates(jj).S
                End If
                ' The plate spans from its depth position toward the shaft end by its thickness
                ' Th. Th is scaled by GeneralInfo().x, while kin and the shaft lengths are not.
                _cachedObjects.Add(FunDrawPipe(k.MyPlates(jj).Dh * CountryLookup.GeneralInfo().x, jv * CountryLookup.GeneralInfo().x, Drawing.Color.DarkGray, x, y, z, Lfree() + Lfix() - kin,
                                  Lfree() + Lfix() - kin + k.MyPlates(jj).Th * CountryLookup.GeneralInfo().x, angle))
            Next
        End Sub

        ''' <summary>
        ''' Builds the same set of helical meshes as update3Dhelical, but from the deformed-shape
        ''' drawing functions, passing deformedShape and deformation through. The angle argument is
        ''' fixed at the resource value jk instead of being supplied by the caller.
        ''' </summary>
        Public Sub update3DhelicalDeformed(ByVal x As Object, ByVal y As Object, ByVal z As Object, ByVal deformation As Object,
                                           ByVal deformedShape As Object)
            Dim jk As Double = BinaryResources.GetDouble(8)
            Dim ji As Integer = Me.Pile.Index
            Dim k As MOD_Helical.Helical_Anchor = CountryLookup.HelicalAnchors(ji)
            z += Me.Pile.Z
            ' The rectangle-with-Tp case is matched against GetInt(3) here, where update3Dhelical
            ' uses the literal 2.
            If k.SectionType = 0 Then
                _cachedObjects.Add(FunDrawPipeDeformed(deformedShape, deformation, k.Dp * CountryLookup.GeneralInfo().x, k.Tp * CountryLookup.GeneralInfo().x, Drawing.Color.Gray, x, y, z,
                                             0, Lfree() + Lfix(), jk))
            ElseIf k.SectionType = BinaryResources.GetInt(3) Then
                _cachedObjects.Add(FunDrawRecDeformed(deformedShape, deformation, k.Dp * CountryLookup.GeneralInfo().x, k.Tp * CountryLookup.GeneralInfo().x, Drawing.Color.Gray, x, y, z,
                                            0, Lfree() + Lfix(), jk))
            ElseIf k.SectionType = 1 Then
                _cachedObjects.Add(FunDrawRecDeformed(deformedShape, deformation, k.Dp * CountryLookup.GeneralInfo().x, k.Dp * CountryLookup.GeneralInfo().x / BinaryResources.GetDouble(2735), Drawing.Color.Gray,
                                            x, y, z, 0, Lfree() + Lfix(), jk))
            End If

            Dim s1, sn As Double
            If Me.Pile.ShaftIsGrouted = True Then
                s1 = Lfree()
                sn = Lfree() + Lfix() - Me.Pile.ShaftGrout_Offset
                _cachedObjects.Add(FunDrawPipeDeformed(deformedShape, deformation, Me.Pile.ShaftGroutDiameter * CountryLookup.GeneralInfo().x,
                                             Me.Pile.ShaftGroutDiameter / BinaryResources.GetDouble(2735) * CountryLookup.GeneralInfo().x, Drawing.Color.LightGray, x,
                                             y, z, s1, sn, jk))
            End If

            Dim L As Double
            If k.HasExternalPipe = True Then
                L = Me.Pile.Lexternal
                _cachedObjects.Add(FunDrawPipeDeformed(deformedShape, deformation, k.ExternalPipe.Dp * CountryLookup.GeneralInfo().x, k.ExternalPipe.Tp * CountryLookup.GeneralInfo().x, Drawing.Color.DarkGray, x,
                                             y, z, 0, L, jk))
            End If
            Dim sl As Double
            If k.HasExternalRC = True Then
                sl = Me.Pile.Lexternal
                _cachedObjects.Add(FunDrawPipeDeformed(deformedShape, deformation, k.RC.Height * CountryLookup.GeneralInfo().x, k.RC.Height * BinaryResources.GetDouble(17) * CountryLookup.GeneralInfo().x, Drawing.Color.LightGray, x,
                                             y, z, 0, sl, jk))
            End If

            Dim jj As Integer
            Dim jv, kin As Double
            ' Plate positions follow the same cumulative kin rule as update3Dhelical. The plates
            ' are built with FunDrawPipe, not the deformed variant, so they take the
            ' straight-shaft placement.
            For jj = 0 To k.MyPlates.Count - 1
                jv = (k.MyPlates(jj).Dh - k.Dp) / BinaryResources.GetDouble(11)
                If jj = 0 Then
                    kin = k.InitialOffset
                Else
                    kin += k.MyPlates(jj).S
                End If
                _cachedObjects.Add(FunDrawPipe(k.MyPlates(jj).Dh * CountryLookup.GeneralInfo().x, jv * CountryLookup.GeneralInfo().x, Drawing.Color.DarkGray, x, y, z,
                                     Lfree() + Lfix() - kin, Lfree() + Lfix() - kin + k.MyPlates(jj).Th * CountryLookup.GeneralInfo().x, jk))
            Next
        End Sub

#Disable Warning IDE0060 ' Remove unused parameter
        Friend Sub renderText(ByVal arg1 As Object, ByVal arg2 As Object, ByVal arg3 As Object, ByVal arg4 As Object, ByVal arg5 As Object, ByVal arg6 As Object, ByVal arg7 As Object, ByVal arg8 As Object, ByVal arg9 As Object)

        End Sub

        Friend Sub updateText(ByVal arg1 As Object, ByVal arg2 As Object, ByVal arg3 As Object, ByVal arg4 As Object, ByVal arg5 As Object, ByVal arg6 As Object, ByVal arg7 As Object, ByVal arg8 As Object, ByVal arg9 As Object)

        End Sub

        ''' <summary>
        ''' Same drawing loop as renderGraphics3D: wireframe then surface for each cached mesh, in
        ''' list order.
        ''' </summary>
        Public Sub drawGraphics3D()
            For j As Integer = 0 To _cachedObjects.Count - 1
                _cachedObjects(j).drawWire()
                _cachedObjects(j).drawGraphics()
            Next
        End Sub

        ''' <summary>
        ''' Helical piles are passed to draw3Dhelical with angle 0, so deformation and deformedShape
        ''' are not forwarded for them. Non-helical piles use the deformed non-helical routine.
        ''' </summary>
        Public Sub draw3dDeformed(ByVal x As Object, ByVal y As Object, ByVal z As Object, ByVal deformation As Object,
                                  ByVal deformedShape As Object)
            If IsHelical() Then
                draw3Dhelical(x, y, z, 0)
            Else
                draw3dNHdeformed(x, y, z, deformation, deformedShape)
            End If
        End Sub

        ''' <summary>
        ''' Only non-helical piles are drawn here. For helical piles the call does nothing.
        ''' </summary>
        Public Sub draw3D(ByVal x As Object, ByVal y As Object, ByVal z As Object, ByVal angle As Object)
            If Not IsHelical() Then
                draw3DNH(x, y, z, angle)
            End If
        End Sub

        Public Sub draw3DhelicalAlternate(ByVal x As Object, ByVal y As Object, ByVal z As Object, ByVal angle As Object)

        End Sub
    End Class
End Module
