''' <summary>
''' Renders per-stage results onto a GDI+ surface, either as displacement arrows or as colour-graded
''' polylines with optional numeric labels. Each plotted quantity has a pair of methods: a
''' list-level one takes the owners' results, asks each owner for the stage chosen by setOnStage,
''' and forwards that StageResult to a per-stage method along with the same Graphics, slice settings
''' and origin. The per-stage methods map each result's POS from model coordinates to pixels using
''' the slice bounds, scales and origin. They keep only points inside the slice, colour each one by
''' the ratio of its value to a maximum through UnitConversions.interpolatedColor, and then decide
''' from ShowMeshLines, WhiteColor and the horizontal scale whether to draw labels. Nothing is
''' stored between calls; each call works only from its arguments and from shared settings read at
''' that moment.
''' </summary>
Module SettlementDrawingModule
    Public Class PointDrawer
        ''' <summary>
        ''' List-level entry for arrows: for each owner it fetches the StageResult for setOnStage
        ''' and hands it to the per-stage overload below with the same drawing arguments. A Nothing
        ''' or empty list draws nothing, and owners with no result for that stage are skipped
        ''' without affecting the rest. None of the methods here assigns to its ByRef parameters, so
        ''' callers never see them change.
        ''' </summary>
        Public Shared Sub DrawSettlementPointsDXY_Arrow(ByRef polyList As List(Of ResultModels.OwnerResult), ByRef setOnStage As Int32, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.Count = 0 Then Exit Sub

            For Each p As ResultModels.OwnerResult In polyList
                Dim pss As ResultModels.StageResult = p.ReturnSetOnStage(setOnStage)
                If pss IsNot Nothing Then
                    DrawSettlementPointsDXY_Arrow(pss, g, sliceValues, Originx, Originy, WhiteColor)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Draws one arrow for each in-slice result whose Dxy exceeds the resource-241 threshold.
        ''' Each arrow starts at the result's pixel position, points along DIR, has a length
        ''' proportional to Dxy, and is labelled with the rounded Dxy.
        ''' </summary>
        Public Shared Sub DrawSettlementPointsDXY_Arrow(ByRef polyList As ResultModels.StageResult, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.RES Is Nothing Then Exit Sub
            ' The base arrow length factor depends on the project's unit system: resource 92
            ' normally, or resource 43 when UnitSystem is greater than 1.
            Dim PenWidth As Double = BinaryResources.GetDouble(92)
            If CountryLookup.Project3D.GeneralInfo.UnitSystem > 1 Then PenWidth = BinaryResources.GetDouble(43)
            ' Gives pixels per unit of Dxy. Dividing by MaxDisplacement means a result at the
            ' maximum displacement gets an arrow PenWidth * XScale pixels long. For example, with
            ' a factor of 2 and an XScale of 20, a Dxy of half the maximum gives 2 * 20 * 0.5 = 20
            ' pixels.
            Dim carrowSize = PenWidth * sliceValues.XScale / Settlements.GlobalSettlementSettings.MaxDisplacement
            ' The normal view draws arrows whenever ShowMeshLines is set; the WhiteColor branch
            ' below adds a scale condition.
            If Not WhiteColor Then
                If UnitConversions.ShowMeshLines Then
                    For pcounter As Int32 = 0 To polyList.RES.Count - 1
                        ' Inclusive bounds test on both axes, so a result lying exactly on Xmin,
                        ' Xmax, Ymin or Ymax is still drawn.
                        If (sliceValues.Xmin <= polyList.RES(pcounter).POS.X) And (polyList.RES(pcounter).POS.X <= sliceValues.Xmax) And (polyList.RES(pcounter).POS.Y <= sliceValues.Ymax) And (polyList.RES(pcounter).POS.Y >= sliceValues.Ymin) Then 'inSlice
                            ' Results at or below the resource-241 threshold get no arrow and no
                            ' label.
                            If polyList.RES(pcounter).Dxy > BinaryResources.GetDouble(241) Then 'then we have coloring arrows
                                ' Maps model coordinates to the screen. X grows rightward from
                                ' Xmin, and Y is flipped because screen Y grows downward, which
                                ' places Ymax at Originy. With Xmin 10, XScale 20, Originx 50 and
                                ' POS.X 12.5, X = 2.5 * 20 + 50 = 100; with Ymax 5, POS.Y 3,
                                ' YScale 20 and Originy 40, Y = 2 * 20 + 40 = 80.
                                Dim X As Single = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
                                Dim Y As Single = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                                ' The colour comes from Dxy as a fraction of the global
                                ' MaxDisplacement, so the same displacement gets the same colour
                                ' across owners and stages.
                                Dim colcounter As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).Dxy / Settlements.GlobalSettlementSettings.MaxDisplacement)
                                ' Assigning the Double product to Int32 rounds to the nearest
                                ' integer with ties to even, so 12.5 becomes 12 and 13.5 becomes
                                ' 14.
                                Dim lengthArrow As Int32 = carrowSize * polyList.RES(pcounter).Dxy
                                ' The label is Dxy rounded to the number of digits given by
                                ' integer resource 2. A new Pen in the graded colour is created
                                ' for each arrow.
                                GraphDrawing2.Draw_Arrow_From(g, BinaryResources.GetInt(16), X, Y, lengthArrow, polyList.RES(pcounter).DIR, Math.Round(polyList.RES(pcounter).Dxy, BinaryResources.GetInt(2)), True, New Pen(colcounter), UnitConversions.TitleFont)
                            End If
                        End If
                    Next
                End If
            Else
                ' White-background branch: the drawing is the same as above, but it runs only when
                ' the horizontal scale exceeds the resource-43 value as well as ShowMeshLines
                ' being set, so a zoomed-out white render gets no arrows.
                If UnitConversions.ShowMeshLines And sliceValues.XScale > BinaryResources.GetDouble(43) Then
                    For pcounter As Int32 = 0 To polyList.RES.Count - 1
                        If (sliceValues.Xmin <= polyList.RES(pcounter).POS.X) And (polyList.RES(pcounter).POS.X <= sliceValues.Xmax) And (polyList.RES(pcounter).POS.Y <= sliceValues.Ymax) And (polyList.RES(pcounter).POS.Y >= sliceValues.Ymin) Then 'inSlice
                            If polyList.RES(pcounter).Dxy > BinaryResources.GetDouble(241) Then 'then we have coloring arrows
                                Dim X As Single = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
                                Dim Y As Single = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                                Dim colcounter As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).Dxy / Settlements.GlobalSettlementSettings.MaxDisplacement)
                                Dim lengthArrow As Int32 = carrowSize * polyList.RES(pcounter).Dxy
                                GraphDrawing2.Draw_Arrow_From(g, BinaryResources.GetInt(16), X, Y, lengthArrow, polyList.RES(pcounter).DIR, Math.Round(polyList.RES(pcounter).Dxy, BinaryResources.GetInt(2)), True, New Pen(colcounter), UnitConversions.TitleFont)
                            End If
                        End If
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' List-level entry for the Z-displacement view. It uses the same per-owner stage lookup
        ''' and skipping as the arrow entry and forwards to DrawSettlementPointsDZ.
        ''' </summary>
        Public Shared Sub DrawSettlements_Coloring(ByRef polyList As List(Of ResultModels.OwnerResult), ByRef setOnStage As Int32, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.Count = 0 Then Exit Sub

            For Each p As ResultModels.OwnerResult In polyList
                Dim pss As ResultModels.StageResult = p.ReturnSetOnStage(setOnStage)
                If pss IsNot Nothing Then
                    DrawSettlementPointsDZ(pss, g, sliceValues, Originx, Originy, WhiteColor)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Draws one owner's stage as a polyline coloured by Displacement.Z, then optionally writes
        ''' each result's Z value next to its point. RES must hold at least one entry, because index
        ''' 0 is read to seed the start of the line before any bounds test.
        ''' </summary>
        Public Shared Sub DrawSettlementPointsDZ(ByRef polyList As ResultModels.StageResult, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.RES Is Nothing Then Exit Sub
            Dim PenWidth As Double = BinaryResources.GetDouble(92)
            If CountryLookup.Project3D.GeneralInfo.UnitSystem > 1 Then PenWidth = BinaryResources.GetDouble(43)
            Dim carrowSize = PenWidth * sliceValues.XScale / Settlements.ScaleOffsets.MaxDV
            Dim X, X0 As Single
            Dim Y, Y0 As Single
            Dim pcounter As Int32 = 0
            ' The first result seeds the polyline's starting point whether or not it lies inside
            ' the slice.
            X0 = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
            Y0 = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
            ' Each accepted result becomes the next vertex: a segment is drawn from the previous
            ' accepted vertex to it, and then X0/Y0 move forward. Rejected results are bridged
            ' over; for results 0..3 with result 2 filtered out, the segments are 0→1 and 1→3.
            For pcounter = 1 To polyList.RES.Count - 1
                If (sliceValues.Xmin <= polyList.RES(pcounter).POS.X) And (polyList.RES(pcounter).POS.X <= sliceValues.Xmax) And (polyList.RES(pcounter).POS.Y <= sliceValues.Ymax) And (polyList.RES(pcounter).POS.Y >= sliceValues.Ymin) Then 'inSlice
                    ' A vertex is admitted when Dxy exceeds the resource-241 threshold, while the
                    ' colour below comes from Displacement.Z.
                    If polyList.RES(pcounter).Dxy > BinaryResources.GetDouble(241) Then
                        X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
                        Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                        ' The colour is Z as a fraction of the global MaxDisplacement; any sign of
                        ' Z passes straight into interpolatedColor.
                        Dim lineColor As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).Displacement.Z / Settlements.GlobalSettlementSettings.MaxDisplacement)
                        ' Segment width is float resource 2, a fixed pixel width that does not
                        ' change with XScale.
                        g.DrawLine(New Pen(lineColor, BinaryResources.GetFloat(2)), X0, Y0, X, Y)
                        X0 = X
                        Y0 = Y
                    End If
                End If
            Next
            ' The label gate follows the arrow gate. With WhiteColor, both ShowMeshLines and an
            ' XScale above the resource-43 value are needed; otherwise ShowMeshLines alone is
            ' enough. For example, ShowMeshLines on with XScale below that value gives labels on
            ' the normal view but none on the white one.
            Dim showLabels As Boolean = False
            If WhiteColor Then
                If UnitConversions.ShowMeshLines And sliceValues.XScale > BinaryResources.GetDouble(43) Then
                    showLabels = True
                End If
            ElseIf UnitConversions.ShowMeshLines Then
                showLabels = True
            End If
            If showLabels Then
                ' Labels start from index 0 and apply no slice or threshold test, so one label is
                ' written for every entry in RES.
                For pcounter = 0 To polyList.RES.Count - 1
                    ' Same mapping as the vertices, shifted right by the resource-43 value so the
                    ' text sits beside the point rather than on top of it.
                    X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx + BinaryResources.GetDouble(43)
                    Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                    Dim colcounter As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).Displacement.Z / Settlements.GlobalSettlementSettings.MaxDisplacement)
                    Dim writeBrush As SolidBrush = New SolidBrush(colcounter)
                    ' Z is rounded to the project's Decimals setting and implicitly converted to
                    ' text. The brush uses the same graded colour as the line.
                    g.DrawString(Math.Round(polyList.RES(pcounter).Displacement.Z, CountryLookup.Project3D.GeneralInfo.Decimals), UnitConversions.TitleFont, writeBrush, X, Y)
                Next
            End If
        End Sub

        ''' <summary>
        ''' List-level entry for axial strain, forwarding each owner's stage result to
        ''' DrawAxialStrainPoints.
        ''' </summary>
        Public Shared Sub DrawAxialStrains_Coloring(ByRef polyList As List(Of ResultModels.OwnerResult), ByRef setOnStage As Int32, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.Count = 0 Then Exit Sub

            For Each p As ResultModels.OwnerResult In polyList
                Dim pss As ResultModels.StageResult = p.ReturnSetOnStage(setOnStage)
                If pss IsNot Nothing Then
                    DrawAxialStrainPoints(pss, g, sliceValues, Originx, Originy, WhiteColor)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Uses the same polyline-and-labels scheme as DrawSettlementPointsDZ, but colours by
        ''' StrainAxial. The maximum is a fixed value from resource 1841 rather than the global
        ''' displacement setting, so the colour scale does not depend on the results.
        ''' </summary>
        Public Shared Sub DrawAxialStrainPoints(ByRef polyList As ResultModels.StageResult, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.RES Is Nothing Then Exit Sub
            Dim maxValue = BinaryResources.GetDouble(1841)
            Dim X, X0 As Single
            Dim Y, Y0 As Single
            Dim pcounter As Int32 = 0
            X0 = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
            Y0 = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
            For pcounter = 1 To polyList.RES.Count - 1
                If (sliceValues.Xmin <= polyList.RES(pcounter).POS.X) And (polyList.RES(pcounter).POS.X <= sliceValues.Xmax) And (polyList.RES(pcounter).POS.Y <= sliceValues.Ymax) And (polyList.RES(pcounter).POS.Y >= sliceValues.Ymin) Then 'inSlice
                    If polyList.RES(pcounter).Dxy > BinaryResources.GetDouble(241) Then
                        X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
                        Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                        ' The colour ratio is StrainAxial over the fixed maximum; a strain equal
                        ' to that maximum gives a ratio of exactly 1.
                        Dim lineColor As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).StrainAxial / maxValue)
                        g.DrawLine(New Pen(lineColor, BinaryResources.GetFloat(2)), X0, Y0, X, Y)
                        X0 = X
                        Y0 = Y
                    End If
                End If
            Next
            Dim showLabels As Boolean = False
            If WhiteColor Then
                If UnitConversions.ShowMeshLines And sliceValues.XScale > BinaryResources.GetDouble(43) Then
                    showLabels = True
                End If
            ElseIf UnitConversions.ShowMeshLines Then
                showLabels = True
            End If
            If showLabels Then
                For pcounter = 0 To polyList.RES.Count - 1
                    X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx + BinaryResources.GetDouble(43)
                    Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                    Dim colcounter As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).StrainAxial / maxValue)
                    Dim writeBrush As SolidBrush = New SolidBrush(colcounter)
                    ' The label is StrainAxial multiplied by resource 88, rounded to the digits
                    ' given by integer resource 2, with a per-mille sign appended by string
                    ' concatenation.
                    g.DrawString(Math.Round(polyList.RES(pcounter).StrainAxial * BinaryResources.GetDouble(88), BinaryResources.GetInt(2)) & "‰", UnitConversions.TitleFont, writeBrush, X, Y)
                Next
            End If
        End Sub

        ''' <summary>
        ''' List-level entry for the ShearStrainZ view, forwarding to DrawShearStrainVPoints.
        ''' </summary>
        Public Shared Sub DrawShearStrainsV_Coloring(ByRef polyList As List(Of ResultModels.OwnerResult), ByRef setOnStage As Int32, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.Count = 0 Then Exit Sub

            For Each p As ResultModels.OwnerResult In polyList
                Dim pss As ResultModels.StageResult = p.ReturnSetOnStage(setOnStage)
                If pss IsNot Nothing Then
                    DrawShearStrainVPoints(pss, g, sliceValues, Originx, Originy, WhiteColor)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Polyline and labels as in DrawAxialStrainPoints, with ShearStrainZ as the plotted value
        ''' against the same resource-1841 maximum.
        ''' </summary>
        Public Shared Sub DrawShearStrainVPoints(ByRef polyList As ResultModels.StageResult, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.RES Is Nothing Then Exit Sub
            Dim maxValue = BinaryResources.GetDouble(1841)
            Dim X, X0 As Single
            Dim Y, Y0 As Single
            Dim pcounter As Int32 = 0
            X0 = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
            Y0 = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
            For pcounter = 1 To polyList.RES.Count - 1
                If (sliceValues.Xmin <= polyList.RES(pcounter).POS.X) And (polyList.RES(pcounter).POS.X <= sliceValues.Xmax) And (polyList.RES(pcounter).POS.Y <= sliceValues.Ymax) And (polyList.RES(pcounter).POS.Y >= sliceValues.Ymin) Then 'inSlice
                    If polyList.RES(pcounter).Dxy > BinaryResources.GetDouble(241) Then
                        X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
                        Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                        Dim lineColor As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).ShearStrainZ / maxValue)
                        g.DrawLine(New Pen(lineColor, BinaryResources.GetFloat(2)), X0, Y0, X, Y)
                        X0 = X
                        Y0 = Y
                    End If
                End If
            Next
            Dim showLabels As Boolean = False
            If WhiteColor Then
                If UnitConversions.ShowMeshLines And sliceValues.XScale > BinaryResources.GetDouble(43) Then
                    showLabels = True
                End If
            ElseIf UnitConversions.ShowMeshLines Then
                showLabels = True
            End If
            If showLabels Then
                For pcounter = 0 To polyList.RES.Count - 1
                    X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx + BinaryResources.GetDouble(43)
                    Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                    Dim colcounter As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).ShearStrainZ / maxValue)
                    Dim writeBrush As SolidBrush = New SolidBrush(colcounter)
                    ' The label is ShearStrainZ scaled by resource 88, rounded, and suffixed with
                    ' the per-mille sign.
                    g.DrawString(Math.Round(polyList.RES(pcounter).ShearStrainZ * BinaryResources.GetDouble(88), BinaryResources.GetInt(2)) & "‰", UnitConversions.TitleFont, writeBrush, X, Y)
                Next
            End If
        End Sub
        ''' <summary>
        ''' List-level entry for ShearStrainH, forwarding to DrawShearStrainHPoints.
        ''' </summary>
        Public Shared Sub DrawShearStrainsH_Coloring(ByRef polyList As List(Of ResultModels.OwnerResult), ByRef setOnStage As Int32, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.Count = 0 Then Exit Sub

            For Each p As ResultModels.OwnerResult In polyList
                Dim pss As ResultModels.StageResult = p.ReturnSetOnStage(setOnStage)
                If pss IsNot Nothing Then
                    DrawShearStrainHPoints(pss, g, sliceValues, Originx, Originy, WhiteColor)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Same scheme again, this time with ShearStrainH. Only the value read for colour and label
        ''' differs between the strain views, so any change to the mapping, filtering or label gate
        ''' must be repeated in each copy.
        ''' </summary>
        Public Shared Sub DrawShearStrainHPoints(ByRef polyList As ResultModels.StageResult, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.RES Is Nothing Then Exit Sub
            Dim maxValue = BinaryResources.GetDouble(1841)
            Dim X, X0 As Single
            Dim Y, Y0 As Single
            Dim pcounter As Int32 = 0
            X0 = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
            Y0 = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
            For pcounter = 1 To polyList.RES.Count - 1
                If (sliceValues.Xmin <= polyList.RES(pcounter).POS.X) And (polyList.RES(pcounter).POS.X <= sliceValues.Xmax) And (polyList.RES(pcounter).POS.Y <= sliceValues.Ymax) And (polyList.RES(pcounter).POS.Y >= sliceValues.Ymin) Then 'inSlice
                    If polyList.RES(pcounter).Dxy > BinaryResources.GetDouble(241) Then
                        X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
                        Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                        Dim lineColor As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).ShearStrainH / maxValue)
                        g.DrawLine(New Pen(lineColor, BinaryResources.GetFloat(2)), X0, Y0, X, Y)
                        X0 = X
                        Y0 = Y
                    End If
                End If
            Next
            Dim showLabels As Boolean = False
            If WhiteColor Then
                If UnitConversions.ShowMeshLines And sliceValues.XScale > BinaryResources.GetDouble(43) Then
                    showLabels = True
                End If
            ElseIf UnitConversions.ShowMeshLines Then
                showLabels = True
            End If
            If showLabels Then
                For pcounter = 0 To polyList.RES.Count - 1
                    X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx + BinaryResources.GetDouble(43)
                    Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                    Dim colcounter As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).ShearStrainH / maxValue)
                    Dim writeBrush As SolidBrush = New SolidBrush(colcounter)
                    g.DrawString(Math.Round(polyList.RES(pcounter).ShearStrainH * BinaryResources.GetDouble(88), BinaryResources.GetInt(2)) & "‰", UnitConversions.TitleFont, writeBrush, X, Y)
                Next
            End If
        End Sub
        ''' <summary>
        ''' List-level entry for ShearStrainCOMB, forwarding to DrawShearStrainCPoints.
        ''' </summary>
        Public Shared Sub DrawShearStrainsC_Coloring(ByRef polyList As List(Of ResultModels.OwnerResult), ByRef setOnStage As Int32, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.Count = 0 Then Exit Sub

            For Each p As ResultModels.OwnerResult In polyList
                Dim pss As ResultModels.StageResult = p.ReturnSetOnStage(setOnStage)
                If pss IsNot Nothing Then
                    DrawShearStrainCPoints(pss, g, sliceValues, Originx, Originy, WhiteColor)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Same scheme with ShearStrainCOMB as the value: the resource-1841 maximum sets the colour
        ''' and resource 88 scales the label.
        ''' </summary>
        Public Shared Sub DrawShearStrainCPoints(ByRef polyList As ResultModels.StageResult, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.RES Is Nothing Then Exit Sub
            Dim maxValue = BinaryResources.GetDouble(1841)
            Dim X, X0 As Single
            Dim Y, Y0 As Single
            Dim pcounter As Int32 = 0
            X0 = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
            Y0 = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
            For pcounter = 1 To polyList.RES.Count - 1
                If (sliceValues.Xmin <= polyList.RES(pcounter).POS.X) And (polyList.RES(pcounter).POS.X <= sliceValues.Xmax) And (polyList.RES(pcounter).POS.Y <= sliceValues.Ymax) And (polyList.RES(pcounter).POS.Y >= sliceValues.Ymin) Then 'inSlice
                    If polyList.RES(pcounter).Dxy > BinaryResources.GetDouble(241) Then
                        X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
                        Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                        Dim lineColor As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).ShearStrainCOMB / maxValue)
                        g.DrawLine(New Pen(lineColor, BinaryResources.GetFloat(2)), X0, Y0, X, Y)
                        X0 = X
                        Y0 = Y
                    End If
                End If
            Next
            Dim showLabels As Boolean = False
            If WhiteColor Then
                If UnitConversions.ShowMeshLines And sliceValues.XScale > BinaryResources.GetDouble(43) Then
                    showLabels = True
                End If
            ElseIf UnitConversions.ShowMeshLines Then
                showLabels = True
            End If
            If showLabels Then
                For pcounter = 0 To polyList.RES.Count - 1
                    X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx + BinaryResources.GetDouble(43)
                    Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                    Dim colcounter As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).ShearStrainCOMB / maxValue)
                    Dim writeBrush As SolidBrush = New SolidBrush(colcounter)
                    g.DrawString(Math.Round(polyList.RES(pcounter).ShearStrainCOMB * BinaryResources.GetDouble(88), BinaryResources.GetInt(2)) & "‰", UnitConversions.TitleFont, writeBrush, X, Y)
                Next
            End If
        End Sub

        ''' <summary>
        ''' List-level entry for category scores. Unlike the other entries, it also derives a line
        ''' width for each owner from DiamDX and the project Span and passes it down, so each
        ''' owner's line can have its own thickness.
        ''' </summary>
        Public Shared Sub DamageScorePoints_Coloring(ByRef polyList As List(Of ResultModels.OwnerResult), ByRef setOnStage As Int32, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.Count = 0 Then Exit Sub

            For Each p As ResultModels.OwnerResult In polyList
                Dim pss As ResultModels.StageResult = p.ReturnSetOnStage(setOnStage)
                ' Width in model units is DiamDX times Span. It is computed even when the owner
                ' has no result for the stage, and the per-stage method converts it to pixels.
                Dim PenWidth_ As Double = p.DiamDX * projectInfo.Span
                If pss IsNot Nothing Then
                    DrawDamageScorePoints(pss, g, sliceValues, Originx, Originy, PenWidth_, WhiteColor)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Draws a polyline coloured by CategoryScore whose thickness comes from the owner's width
        ''' rather than a fixed pen size, followed by optional score labels.
        ''' </summary>
        Public Shared Sub DrawDamageScorePoints(ByRef polyList As ResultModels.StageResult, ByRef g As Graphics, ByRef sliceValues As GraphDrawing2.GraphSettings, ByRef Originx As Int32, ByRef Originy As Int32, ByRef PenWidth_ As Double, Optional ByVal WhiteColor As Boolean = False)
            If polyList Is Nothing Then Exit Sub
            If polyList.RES Is Nothing Then Exit Sub
            ' The colour maximum for scores is the resource-43 value, so interpolatedColor
            ' receives CategoryScore divided by it.
            Dim maxValue = BinaryResources.GetDouble(43)
            Dim X, X0 As Single
            Dim Y, Y0 As Single
            Dim pcounter As Int32 = 0
            X0 = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
            Y0 = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
            ' Width in pixels is the model width times XScale, with the resource-11 value as a
            ' lower bound so the line keeps a minimum thickness when zoomed out. For a width of
            ' 0.3 and an XScale of 20, the product 6 is used unless the lower bound is larger.
            Dim scaledPenWidth_ As Double = Math.Max(BinaryResources.GetDouble(11), PenWidth_ * sliceValues.XScale)
            For pcounter = 1 To polyList.RES.Count - 1
                If (sliceValues.Xmin <= polyList.RES(pcounter).POS.X) And (polyList.RES(pcounter).POS.X <= sliceValues.Xmax) And (polyList.RES(pcounter).POS.Y <= sliceValues.Ymax) And (polyList.RES(pcounter).POS.Y >= sliceValues.Ymin) Then 'inSlice
                    ' Vertices are admitted when CategoryScore exceeds the resource-8 threshold,
                    ' rather than by Dxy as in the other views.
                    If polyList.RES(pcounter).CategoryScore > BinaryResources.GetDouble(8) Then
                        X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx
                        Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                        Dim lineColor As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).CategoryScore / maxValue)
                        ' Every segment of one owner uses the same scaled width, computed once
                        ' before the loop.
                        g.DrawLine(New Pen(lineColor, scaledPenWidth_), X0, Y0, X, Y)
                        X0 = X
                        Y0 = Y
                    End If
                End If
            Next
            Dim showLabels As Boolean = False
            If WhiteColor Then
                If UnitConversions.ShowMeshLines And sliceValues.XScale > BinaryResources.GetDouble(43) Then
                    showLabels = True
                End If
            ElseIf UnitConversions.ShowMeshLines Then
                showLabels = True
            End If
            If showLabels Then
                For pcounter = 0 To polyList.RES.Count - 1
                    X = (polyList.RES(pcounter).POS.X - sliceValues.Xmin) * sliceValues.XScale + Originx + BinaryResources.GetDouble(43)
                    Y = (sliceValues.Ymax - polyList.RES(pcounter).POS.Y) * sliceValues.YScale + Originy
                    Dim colcounter As Color = UnitConversions.interpolatedColor(polyList.RES(pcounter).CategoryScore / maxValue)
                    Dim writeBrush As SolidBrush = New SolidBrush(colcounter)
                    ' Score labels are rounded to one decimal place, regardless of the project's
                    ' Decimals setting.
                    g.DrawString(Math.Round(polyList.RES(pcounter).CategoryScore, 1), UnitConversions.TitleFont, writeBrush, X, Y)
                Next
            End If
        End Sub
    End Class
End Module
