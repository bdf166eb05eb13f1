Partial Module FootingModule

    Partial Class Footing



        ''' <summary>
        ''' Draw slab Moment mxx along defined slabStrip line, in X direction
        ''' </summary>
        ''' <param name="slabIndex"></param>
        ''' <param name="YCoordinate"></param>
        Public Sub DrawCapMomentXX(ByRef slabIndex As Integer, ByRef YCoordinate As Double, _
                                    ByRef CapDrawing As Graphics, ByRef iniX As Double, ByRef iniY As Double, _
                                    ByRef scaler As GraphDrawing2.GraphSettings, ByRef sectionHeight As Double, ByRef CapIndex As Integer, _
                                    ByRef baseBrush As Brush, ByRef PenDraw As Pen, _
                                    ByRef aDraw As Boolean)

            'define slabstrip intersection points
            Dim points As New List(Of Double)

            points = ReturnListOfIntersectsAtY(YCoordinate)

            If points.Count = 0 Then Exit Sub

            'start drawing slabstrips
            Dim step1 As Double = BinaryResources.GetDouble(17) 'mm, defines the length of each element in m
            Dim str As String = MOD_3D_Project.GeneralInfo().FootingName & " () " & MOD_3D_Project.GeneralInfo().UnitsDisplay


            'Draw Lines along y axis
            For k = 0 To points.Count - 1 Step 3

                Dim SStripXp As New List(Of Double)
                Dim SStripYp As New List(Of Double)

                'construct points list of equally separated points
                Dim elements As Integer = (points(k + 1) - points(k)) / step1
                elements = Math.Max(elements, 3)
                For j = 0 To elements
                    Dim NewXp As Double = points(k) + j * (points(k + 1) - points(k)) / elements
                    'Define the slab value
                    Dim yy As Double

                    If CountryLookup.DesignSections(SelectedLoadCase).ModelType = 0 Then
                        yy = FeSlabs(slabIndex).getM11slabValue(NewXp, YCoordinate, FeSlabs(slabIndex).CentroidZ)
                    Else
                        'FEM Model
                        yy = CountryLookup.DesignSections(SelectedLoadCase).FemModel.Foundations(0).slab.getM11slabValue(NewXp, YCoordinate, CountryLookup.DesignSections(SelectedLoadCase).FemModel.Foundations(0).slab.CentroidZ)
                    End If


                    If Not (Double.IsNaN(yy)) Then
                        SStripXp.Add(NewXp)
                        SStripYp.Add(yy)
                    End If

                Next j

                If SStripXp.Count > 1 Then
                    Draw_Along_Points(CapDrawing, CapIndex, SStripXp, _
                                        SStripYp, scaler, sectionHeight, iniX, iniY, baseBrush, PenDraw, _
                                        0.0, str, aDraw, MOD_3D_Project.Project3D.GeneralInfo.DrawScaleFactor)
                End If
            Next k
        End Sub

        ''' <summary>
        ''' Draw slab Moment myy along defined slabStrip line, in Y direction
        ''' </summary>
        ''' <param name="slabIndex"></param>
        ''' <param name="YCoordinate"></param>
        Public Sub DrawCapMomentYY(ByRef slabIndex As Integer, ByRef YCoordinate As Double, _
                                    ByRef CapDrawing As Graphics, ByRef iniX As Double, ByRef iniY As Double, _
                                    ByRef scaler As GraphDrawing2.GraphSettings, ByRef sectionHeight As Double, ByRef CapIndex As Integer, _
                                    ByRef baseBrush As Brush, ByRef PenDraw As Pen, _
                                    ByRef aDraw As Boolean)

            'define slabstrip intersection points
            Dim points As New List(Of Double)

            points = ReturnListOfIntersectsAtY(YCoordinate)

            If points.Count = 0 Then Exit Sub

            'start drawing slabstrips
            Dim step1 As Double = BinaryResources.GetDouble(17) 'mm, defines the length of each element in m
            Dim str As String = MOD_3D_Project.GeneralInfo().FootingName & " () " & MOD_3D_Project.GeneralInfo().UnitsDisplay

            'Draw Lines along y axis
            For k = 0 To points.Count - 1 Step 3

                Dim SStripXp As New List(Of Double)
                Dim SStripYp As New List(Of Double)

                'construct points list of equally separated points
                Dim elements As Integer = (points(k + 1) - points(k)) / step1
                elements = Math.Max(elements, 3)
                For j = 0 To elements
                    Dim NewXp As Double = points(k) + j * (points(k + 1) - points(k)) / elements
                    'Define the slab value
                    Dim yy As Double
                    'Check Whether it is FEM Based or Classic
                    If CountryLookup.DesignSections(SelectedLoadCase).ModelType = 0 Then
                        yy = FeSlabs(slabIndex).getM22slabValue(NewXp, YCoordinate, FeSlabs(slabIndex).CentroidZ)
                    Else
                        'FEM Model
                        yy = CountryLookup.DesignSections(SelectedLoadCase).FemModel.Foundations(0).slab.getM22slabValue(NewXp, YCoordinate, CountryLookup.DesignSections(SelectedLoadCase).FemModel.Foundations(0).slab.CentroidZ)
                    End If
                    If Not (Double.IsNaN(yy)) Then
                        SStripXp.Add(NewXp)
                        SStripYp.Add(yy)
                    End If

                Next j

                If SStripXp.Count > 1 Then
                    Draw_Along_Points(CapDrawing, CapIndex, SStripXp, _
                                        SStripYp, scaler, sectionHeight, iniX, iniY, baseBrush, PenDraw, _
                                        0.0, str, aDraw, MOD_3D_Project.Project3D.GeneralInfo.DrawScaleFactor)
                End If
            Next k


        End Sub

        ''' <summary>
        ''' Draw slab settlement along defined slabStrip line, in X direction
        ''' </summary>
        ''' <param name="slabIndex"></param>
        ''' <param name="YCoordinate"></param>
        Public Sub DrawCapSettlement(ByRef slabIndex As Integer, ByRef YCoordinate As Double,
                                    ByRef CapDrawing As Graphics, ByRef iniX As Double, ByRef iniY As Double, _
                                    ByRef scaler As GraphDrawing2.GraphSettings, ByRef sectionHeight As Double, ByRef CapIndex As Integer, _
                                    ByRef baseBrush As Brush, ByRef PenDraw As Pen, _
                                    ByRef aDraw As Boolean)
            'define slabstrip intersection points
            Dim points As New List(Of Double)

            points = ReturnListOfIntersectsAtY(YCoordinate)
            If points.Count = 0 Then Exit Sub

            'start drawing slabstrips
            Dim step1 As Double = BinaryResources.GetDouble(17) 'mm, defines the length of each element in m
            Dim str As String = MOD_3D_Project.GeneralInfo().settlementunits

            'Draw Lines along y axis
            For k = 0 To points.Count - 1 Step 3

                Dim SStripXp As New List(Of Double)
                Dim SStripYp As New List(Of Double)

                'construct points list of equally separated points
                Dim elements As Integer = (points(k + 1) - points(k)) / step1
                elements = Math.Max(elements, 3)
                For j = 0 To elements
                    Dim NewXp As Double = points(k) + j * (points(k + 1) - points(k)) / elements
                    'Define the slab value
                    Dim yy As Double
                    If CountryLookup.DesignSections(SelectedLoadCase).ModelType = 0 Then
                        yy = FeSlabs(slabIndex).getUzGslabValue(NewXp, YCoordinate, FeSlabs(slabIndex).CentroidZ)
                    Else
                        'FEM based model
                        yy = CountryLookup.DesignSections(SelectedLoadCase).FemModel.Foundations(0).slab.getUzGslabValue(NewXp, YCoordinate, CountryLookup.DesignSections(SelectedLoadCase).FemModel.Foundations(0).slab.CentroidZ)
                    End If
                    If Not (Double.IsNaN(yy)) Then
                        SStripXp.Add(NewXp)
                        SStripYp.Add(yy)
                    End If

                Next j

                If SStripXp.Count > 1 Then
                    Draw_Along_Points(CapDrawing, CapIndex, SStripXp, _
                                        SStripYp, scaler, sectionHeight, iniX, iniY, baseBrush, PenDraw, _
                                        0.0, str, aDraw, MOD_3D_Project.Project3D.GeneralInfo.DrawScaleFactor)
                End If
            Next k



        End Sub


        ''' <summary>
        ''' Draw slabShearXX along defined slabStrip line, in X direction
        ''' </summary>
        ''' <param name="slabIndex"></param>
        ''' <param name="YCoordinate"></param>
        Public Sub DrawCapShearXX(ByRef slabIndex As Integer, ByRef YCoordinate As Double,
                                    ByRef CapDrawing As Graphics, ByRef iniX As Double, ByRef iniY As Double, _
                                    ByRef scaler As GraphDrawing2.GraphSettings, ByRef sectionHeight As Double, ByRef CapIndex As Integer, _
                                    ByRef baseBrush As Brush, ByRef PenDraw As Pen, _
                                    ByRef aDraw As Boolean)
            'define slabstrip intersection points
            Dim points As New List(Of Double)

            points = ReturnListOfIntersectsAtY(YCoordinate)
            If points.Count = 0 Then Exit Sub

            'start drawing slabstrips
            Dim step1 As Double = BinaryResources.GetDouble(17) 'mm, defines the length of each element in m
            Dim str As String = MOD_3D_Project.GeneralInfo().shearunits & " () " & MOD_3D_Project.GeneralInfo().UnitsDisplay

            'Draw Lines along y axis
            For k = 0 To points.Count - 1 Step 3

                Dim SStripXp As New List(Of Double)
                Dim SStripYp As New List(Of Double)

                'construct points list of equally separated points
                Dim elements As Integer = (points(k + 1) - points(k)) / step1
                elements = Math.Max(elements, 3)
                For j = 0 To elements
                    Dim NewXp As Double = points(k) + j * (points(k + 1) - points(k)) / elements
                    'Define the slab value
                    Dim yy As Double
                    If CountryLookup.DesignSections(SelectedLoadCase).ModelType = 0 Then
                        yy = FeSlabs(slabIndex).getQ1slabValue(NewXp, YCoordinate, FeSlabs(slabIndex).CentroidZ)
                    Else
                        yy = CountryLookup.DesignSections(SelectedLoadCase).FemModel.Foundations(0).slab.getQ1slabValue(NewXp, YCoordinate, CountryLookup.DesignSections(SelectedLoadCase).FemModel.Foundations(0).slab.CentroidZ)
                    End If
                    If Not (Double.IsNaN(yy)) Then
                        SStripXp.Add(NewXp)
                        SStripYp.Add(yy)
                    End If

                Next j
                If SStripXp.Count > 1 Then
                    Draw_Along_Points(CapDrawing, CapIndex, SStripXp, _
                                        SStripYp, scaler, sectionHeight, iniX, iniY, baseBrush, PenDraw, _
                                        0.0, str, aDraw, MOD_3D_Project.Project3D.GeneralInfo.DrawScaleFactor)
                End If
            Next k


        End Sub

        ''' <summary>
        ''' Draw slabShearYY along defined slabStrip line, in Y direction
        ''' </summary>
        ''' <param name="slabIndex"></param>
        ''' <param name="YCoordinate"></param>
        Public Sub DrawCapShearYY(ByRef slabIndex As Integer, ByRef YCoordinate As Double,
                                    ByRef CapDrawing As Graphics, ByRef iniX As Double, ByRef iniY As Double, _
                                    ByRef scaler As GraphDrawing2.GraphSettings, ByRef sectionHeight As Double, ByRef CapIndex As Integer, _
                                    ByRef baseBrush As Brush, ByRef PenDraw As Pen, _
                                    ByRef aDraw As Boolean)
            'define slabstrip intersection points
            Dim points As New List(Of Double)

            points = ReturnListOfIntersectsAtY(YCoordinate)
            If points.Count = 0 Then Exit Sub

            'start drawing slabstrips
            Dim step1 As Double = BinaryResources.GetDouble(17) 'mm, defines the length of each element in m
            Dim str As String = MOD_3D_Project.GeneralInfo().shearunits & " () " & MOD_3D_Project.GeneralInfo().UnitsDisplay

            'Draw Lines along y axis
            For k = 0 To points.Count - 1 Step 3

                Dim SStripXp As New List(Of Double)
                Dim SStripYp As New List(Of Double)

                'construct points list of equally separated points
                Dim elements As Integer = (points(k + 1) - points(k)) / step1
                elements = Math.Max(elements, 3)
                For j = 0 To elements
                    Dim NewXp As Double = points(k) + j * (points(k + 1) - points(k)) / elements
                    'Define the slab value
                    Dim yy As Double
                    If CountryLookup.DesignSections(SelectedLoadCase).ModelType = 0 Then
                        yy = FeSlabs(slabIndex).getQ2slabValue(NewXp, YCoordinate, FeSlabs(slabIndex).CentroidZ)
                    Else
                        yy = CountryLookup.DesignSections(SelectedLoadCase).FemModel.Foundations(0).slab.getQ2slabValue(NewXp, YCoordinate, CountryLookup.DesignSections(SelectedLoadCase).FemModel.Foundations(0).slab.CentroidZ)
                    End If


                    If Not (Double.IsNaN(yy)) Then
                        SStripXp.Add(NewXp)
                        SStripYp.Add(yy)
                    End If

                Next j
                If SStripXp.Count > 1 Then
                    Draw_Along_Points(CapDrawing, CapIndex, SStripXp, _
                                        SStripYp, scaler, sectionHeight, iniX, iniY, baseBrush, PenDraw, _
                                        0.0, str, aDraw, MOD_3D_Project.Project3D.GeneralInfo.DrawScaleFactor)
                End If
            Next k


        End Sub

        ''' <summary>
        ''' Draw slab BasePressures along defined slabStrip line, in X direction
        ''' </summary>
        ''' <param name="slabIndex"></param>
        ''' <param name="YCoordinate"></param>
        Public Sub DrawCapBasePressures(ByRef slabIndex As Integer, ByRef YCoordinate As Double,
                                ByRef CapDrawing As Graphics, ByRef iniX As Double, ByRef iniY As Double, _
                                ByRef scaler As GraphDrawing2.GraphSettings, ByRef sectionHeight As Double, ByRef CapIndex As Integer, _
                                ByRef baseBrush As Brush, ByRef PenDraw As Pen, _
                                ByRef aDraw As Boolean)


            'define slabstrip intersection points
            Dim points As New List(Of Double)

            points = ReturnListOfIntersectsAtY(YCoordinate)
            If points.Count = 0 Then Exit Sub

            'start drawing slabstrips
            Dim step1 As Double = BinaryResources.GetDouble(17) 'mm, defines the length of each element in m
            Dim str As String = MOD_3D_Project.GeneralInfo().baseunits

            'Draw Lines along y axis
            For k = 0 To points.Count - 1 Step 3

                Dim SStripXp As New List(Of Double)
                Dim SStripYp As New List(Of Double)

                'construct points list of equally separated points
                Dim elements As Integer = (points(k + 1) - points(k)) / step1
                elements = Math.Max(elements, 3)
                For j = 0 To elements
                    Dim NewXp As Double = points(k) + j * (points(k + 1) - points(k)) / elements
                    'Define the slab value
                    Dim yy As Double = CType(PileSprings(slabIndex).getReactionslabValue(NewXp, YCoordinate), Double)

                    If Not (Double.IsNaN(yy)) Then
                        SStripXp.Add(NewXp)
                        SStripYp.Add(yy)
                    End If

                Next j

                If SStripXp.Count > 1 Then
                    Draw_Along_Points(CapDrawing, CapIndex, SStripXp, _
                                        SStripYp, scaler, sectionHeight, iniX, iniY, baseBrush, PenDraw, _
                                        0.0, str, aDraw, MOD_3D_Project.Project3D.GeneralInfo.DrawScaleFactor)
                End If
            Next k


        End Sub


        ''' <summary>
        ''' Draws values along points specified
        ''' </summary>
        ''' <param name="CapDrawing">Graphic Parameter</param>
        ''' <param name="CapIndex">PileCap Index</param>
        ''' <param name="XM">List of X Values</param>
        ''' <param name="YM">List of Y Values</param>
        ''' <param name="sectionHeight">Scale constant</param>
        ''' <param name="iniX">Initial drawing coordinates</param>
        ''' <param name="baseBrush">Default brush color</param>
        ''' <param name="MaxMinScalar">Value for max min scale comparison</param>
        ''' <param name="str">Parameter name - Used to specify units</param>
        ''' <param name="aDraw">Draw Anotation ?</param>
        Shared Sub Draw_Along_Points(ByRef CapDrawing As Graphics, ByRef CapIndex As Integer, ByRef XM As List(Of Double), ByRef YM As List(Of Double), _
                                    ByVal scaler As GraphDrawing2.GraphSettings, ByVal sectionHeight As Double, ByVal iniX As Double, ByVal iniY As Double, ByRef baseBrush As SolidBrush, _
                                    ByVal PenDraw As Pen, ByRef MaxMinScalar As Double, ByVal str As String, ByRef aDraw As Boolean, ByRef DecimalPto As Integer)

            Dim paintDrawFont As New Font("Arial", BinaryResources.GetFloat(5), FontStyle.Regular)
            Dim j As Integer
            Dim imax As Integer

            Dim PileCapTextBrush As System.Drawing.SolidBrush = New SolidBrush(Color.Black)
            Dim PileCapTextBrush2 As System.Drawing.SolidBrush = New SolidBrush(Color.Black)

            Dim scale11 As Double = scaler.XScale
            Dim scaler22 As Double = scaler.YScale

            Dim mypath = New Drawing2D.GraphicsPath
            Dim ytext, xtext As Integer
            Dim currX As Double
            Dim currY As Double
            Dim Xmax, Xmin As Integer

            Dim minIndexPoint As Integer = 0
            Dim maxIndexPoint As Integer = 0

            Try
                imax = YM.Count - 1 'set index of the last point
                j = 0
                xtext = CapIndex - YM(j) * sectionHeight + MaxMinScalar * scaler22
                ytext = iniX + (XM(j) - scaler.Xmin) * scale11
                currX = Math.Min(YM(j), 0.0) 'find min value
                currY = Math.Max(YM(j), 0.0) 'find max value

                For j = 1 To imax
                    Xmax = CapIndex - YM(j) * sectionHeight + MaxMinScalar * scaler22 'calculate real value of gmax on screen
                    Xmin = iniX + (XM(j) - scaler.Xmin) * scale11
                    mypath.AddLine(ytext, xtext, Xmin, Xmax)

                    If YM(j) > currY Then
                        maxIndexPoint = j
                        currY = YM(j)
                    End If
                    If YM(j) < currX Then
                        minIndexPoint = j
                        currX = YM(j)
                    End If

                    ytext = Xmin
                    xtext = Xmax
                Next

                'draw maintain line
                j = imax
                Xmax = CapIndex
                Xmin = iniX + (XM(j) - scaler.Xmin) * scale11
                mypath.AddLine(Xmin, Xmax, ytext, xtext)

                j = 0
                xtext = CapIndex
                ytext = iniX + (XM(j) - scaler.Xmin) * scale11
                mypath.AddLine(Xmin, Xmax, ytext, xtext)
                mypath.CloseFigure()

                Dim MaxMinimScaler2 As Integer = Math.Max(CutoffDepth, BinaryResources.GetDouble(288))
                PileCapTextBrush.Color = ReturnColor(ShowGridNumbers, MaxMinimScaler2, baseBrush.Color)
                CapDrawing.FillPath(PileCapTextBrush, mypath) 'draw filled pathgraphics
                CapDrawing.DrawPath(PenDraw, mypath)

            Catch ex As Exception
            End Try

            'Added annonations
            If aDraw Then
                Dim anotationText As String
                If currX < 0 And minIndexPoint >= 0 Then
                    j = minIndexPoint

                    anotationText = Math.Round(currX, DecimalPto) & Space(1) & str
                    xtext = CapIndex - YM(j) * sectionHeight + MaxMinScalar * scaler22 + CapDrawing.MeasureString(anotationText, TitleFont).Height / BinaryResources.GetFloat(1)
                    ytext = iniX + (XM(j) - scaler.Xmin) * scale11 - CapDrawing.MeasureString(anotationText, TitleFont).Width / BinaryResources.GetFloat(2)

                    CapDrawing.DrawString(anotationText, TitleFont, Brushes.Black, ytext, xtext)
                End If
                If currY > 0 And maxIndexPoint >= 0 Then
                    j = maxIndexPoint
                    anotationText = Math.Round(currY, DecimalPto) & Space(1) & str
                    xtext = CapIndex - YM(j) * sectionHeight + MaxMinScalar * scaler22 - CapDrawing.MeasureString(anotationText, TitleFont).Height - BinaryResources.GetDouble(60)
                    ytext = iniX + (XM(j) - scaler.Xmin) * scale11 - CapDrawing.MeasureString(anotationText, TitleFont).Width / BinaryResources.GetFloat(2)

                    CapDrawing.DrawString(anotationText, TitleFont, Brushes.Black, ytext, xtext)
                End If

            End If


        End Sub

        ''' <summary>
        ''' Returns a list of pile strips contained in strip list with IsPileStrip property equal to the pile strip
        ''' </summary>
        Public Function ReturnListOfPileStripMatch(ByVal Stripproperty As Boolean) As List(Of StripModel.SlabStrip)
            Dim strips As New List(Of StripModel.SlabStrip)
            For Each st In SlabStrips
                If st.IsPileStrip = Stripproperty Then
                    strips.Add(st)
                End If
            Next
            Return strips
        End Function
        ''' <summary>
        ''' Returns a list of the angle of direction of the strips passed as input parameters
        ''' </summary>
        Public Function ReturnListOfAngleDirectionsForSlabStrips(ByRef strips As List(Of StripModel.SlabStrip), Optional ByVal Approx As Integer = -1) As List(Of Double)
            Dim Angles As New List(Of Double)
            Dim curAngle As Double
            For Each st In strips
                curAngle = FindAnglefromX(st.StartNode, st.EndNode)
                If Approx > 0 Then
                    curAngle = Math.Round(curAngle, Approx)
                End If
                Angles.Add(curAngle)
            Next
            If Angles.Count > 1 Then
                ListRemoveDuplicates(Angles)
            End If

            Return Angles
        End Function

        Public Sub PassMatchSlabStripGlobalMax(ByRef vpileCap As Footing)
            'Matches values of the compared pile cap to the slab larger over the two
            'Used for generating external then matching

            Dim count1 As Integer = SlabStrips.Count - 1
            Dim count2 As Integer = vpileCap.SlabStrips.Count - 1

            If count1 < 0 Or count2 < 0 Then Exit Sub

            Dim countMin As Integer = Math.Min(count1, count2)

            'Compare all the strips to the same of the vpilecap
            For j = 0 To countMin
                'Max number of strip is the minimum
                Dim countminStrip As Integer = Math.Min(SlabStrips(j).Strips.Count - 1, vpileCap.SlabStrips(j).Strips.Count - 1)
                'now compari values
                For k = 0 To countminStrip
                    SlabStrips(j).Strips(k).MmaxUglobal = Math.Max(SlabStrips(j).Strips(k).MmaxUglobal, vpileCap.SlabStrips(j).Strips(k).MmaxUglobal)
                    vpileCap.SlabStrips(j).Strips(k).MmaxUglobal = SlabStrips(j).Strips(k).MmaxUglobal
                    SlabStrips(j).Strips(k).MminUglobal = Math.Min(SlabStrips(j).Strips(k).MminUglobal, vpileCap.SlabStrips(j).Strips(k).MminUglobal)
                    vpileCap.SlabStrips(j).Strips(k).MminUglobal = SlabStrips(j).Strips(k).MminUglobal
                    SlabStrips(j).Strips(k).VmaxUglobal = Math.Max(SlabStrips(j).Strips(k).VmaxUglobal, vpileCap.SlabStrips(j).Strips(k).VmaxUglobal)
                    vpileCap.SlabStrips(j).Strips(k).VmaxUglobal = SlabStrips(j).Strips(k).VmaxUglobal
                Next
            Next


        End Sub

    End Class

End Module
