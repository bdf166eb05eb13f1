Partial Module SlabReinforcement
    Partial Public Class RcSlab

        ''' <summary>
        ''' Pass_Points must run first, because every later index into Points relies on what it
        ''' fills. World coordinates map to pixels as offsetX + (x - bounds.Left) * scale and
        ''' offsetY + (bounds.Top - y) * scale, which flips Y because screen Y grows downward. For
        ''' example, x = 3, Left = 1, scale = 50 and offsetX = 10 give pixel 110.
        ''' </summary>
        Public Sub DrawSideView_Slab(ByRef gr As System.Drawing.Graphics, ByRef scale As Double, ByRef offsetX As Integer,
                                         ByRef offsetY As Integer, ByRef bounds As ProjectInfoHelper.ProjectInfo2, ByRef optionA As Boolean, ByRef optionB As Boolean)
            Dim pointX, pointY As Integer

            Dim plr As Double = scale
            ' Both limits start from the same seed value and are widened by every rebar point's Z.
            ' Zmin then serves as the base height for the stacking offset IR.
            Dim Zmax As Double = BinaryResources.GetDouble(8)
            Dim Zmin As Double = BinaryResources.GetDouble(8)
            Dim font1 As New Font("", BinaryResources.GetFloat(13), FontStyle.Regular)
            Pass_Points()
            Dim OriginX = CInt(offsetX + (Points(0).X - bounds.Left) * scale)
            Dim OriginY = CInt(offsetY + (bounds.Top - Points(0).Y) * scale)

            Dim MAIN_CENTERS(), ADD_CENTERS() As Integer

            'Draw Slab

            Dim my_Path As New System.Drawing.Drawing2D.GraphicsPath()
            ' Chains a segment from each point to the next, starting at Points(0). CloseFigure
            ' then joins the last point back to the first, so the outline is always a closed
            ' polygon.
            For i = 1 To Points.GetUpperBound(0)
                pointX = CInt(offsetX + (Points(i).X - bounds.Left) * scale)
                pointY = CInt(offsetY + (bounds.Top - Points(i).Y) * scale)

                my_Path.AddLine(OriginX, OriginY, pointX, pointY)

                OriginX = pointX
                OriginY = pointY
            Next i
            my_Path.CloseFigure()
            plr = scale
            'Draw Slab
            gr.FillPath(System.Drawing.Brushes.LightGray, my_Path)
            gr.DrawPath(System.Drawing.Pens.DarkGray, my_Path)

            'Lx Dimension 
            OriginX = CInt(offsetX + (Points(BinaryResources.GetInt(2)).X - bounds.Left) * scale)
            OriginY = CInt(offsetY + (bounds.Top - Points(BinaryResources.GetInt(2)).Y) * scale)
            Dim pointX1 = CInt(offsetX + (Points(BinaryResources.GetInt(3)).X - bounds.Left) * scale)
            Dim pointY1 = CInt(offsetY + (bounds.Top - Points(BinaryResources.GetInt(3)).Y) * scale)
            ' The label is the length rounded to BinaryResources.GetInt(2) decimals, followed by
            ' the text from CountryLookup.GeneralInfo().Panel.
            GraphDrawing2.DrawDimension(gr, OriginX, OriginY, pointX1, pointY1, BinaryResources.GetInt(21), BinaryResources.GetInt(707), System.Math.Round(LengthX, BinaryResources.GetInt(2)) & "" & CountryLookup.GeneralInfo().Panel, System.Drawing.Color.Black, UnitConversions.LabelFont)

            'Ly 
            OriginX = CInt(offsetX + (Points(0).X - bounds.Left) * scale)
            OriginY = CInt(offsetY + (bounds.Top - Points(0).Y) * scale)
            pointX1 = CInt(offsetX + (Points(BinaryResources.GetInt(2)).X - bounds.Left) * scale)
            pointY1 = CInt(offsetY + (bounds.Top - Points(BinaryResources.GetInt(2)).Y) * scale)
            GraphDrawing2.DrawDimension(gr, OriginX, OriginY, pointX1, pointY1, BinaryResources.GetInt(21), BinaryResources.GetInt(707), System.Math.Round(LengthY, BinaryResources.GetInt(2)) & "" & CountryLookup.GeneralInfo().Panel, System.Drawing.Color.Black, UnitConversions.LabelFont)

            'Draw rebars 
            'Main/X 
            SlabReinforcement.CreateGroupArrays(Me.Reinforcements, MAIN_CENTERS, ADD_CENTERS)
            Dim rebarPen As New Pen(System.Drawing.Color.Black)
            Dim UpperLimit, Section As Integer, STR_ As String
            ' All points of all reinforcements are scanned for the Z range before any bar is
            ' drawn. With no reinforcements, the sub ends after the outline and the two
            ' dimensions.
            If Me.Reinforcements Is Nothing Then
                UpperLimit = -1
            Else
                UpperLimit = Me.Reinforcements.GetUpperBound(0)
                For Section = 0 To UpperLimit
                    For i = 0 To Me.Reinforcements(Section).Points.GetUpperBound(0)
                        Zmax = Math.Max(Me.Reinforcements(Section).Points(i).Z, Zmax)
                        Zmin = Math.Min(Me.Reinforcements(Section).Points(i).Z, Zmin)
                    Next i
                Next Section
            End If
            If Me.Reinforcements Is Nothing Then
                UpperLimit = -1
                Exit Sub
            End If
            Dim MinimumXdistance As Integer = BinaryResources.GetInt(42) 'apostaseis
            Dim Xlength As Integer
            UpperLimit = Me.Reinforcements.GetUpperBound(0)
            Dim IR As Integer = 0
            Dim XLower As Integer
            ' For each kind in MAIN_CENTERS, only the first reinforcement of that kind with
            ' IsSecondary True is drawn, followed by Exit For. IR carries the vertical gap from
            ' one drawn kind to the next one.
            If MAIN_CENTERS IsNot Nothing Then
                XLower = MAIN_CENTERS.GetUpperBound(0)
                For i = 0 To XLower

                    Xlength = UpperLimit
                    For MainPointer = 0 To Xlength
                        If ((Me.Reinforcements(MainPointer).Kind = MAIN_CENTERS(i)) And Me.Reinforcements(MainPointer).IsSecondary = True) Then
                            STR_ = Me.Reinforcements(MainPointer).Rebar.Name & "/" & Me.Reinforcements(MainPointer).Area
                            If Me.Reinforcements(MainPointer).HasStartHook = True Then
                                ' A start hook enlarges the shift by the first section's
                                ' EffectiveDepth * plr * Span * BinaryResources.GetDouble(11),
                                ' leaving room for the hook.
                                IR = CInt(IR + BinaryResources.GetDouble(11) * Me.Sections(0).EffectiveDepth * plr * CountryLookup.GeneralInfo().Span)
                            Else
                                MainPointer = MainPointer
                            End If

                            ' The bar is moved up the screen by IR (shiftY = -IR) and drawn with
                            ' direction -1. Its dimension is aligned in Y.
                            DrawSlabReinforcementLine(gr, Me.Reinforcements(MainPointer), offsetX, offsetY, bounds, scale, plr, BinaryResources.GetDouble(8), -IR, -1, rebarPen, True, False, True, STR_)

                            ' Reset IR
                            IR = 0
                            Dim UpperLimitY As Integer = Me.Reinforcements(MainPointer).Points.GetUpperBound(0)

                            For j = 0 To UpperLimitY
                                ' The next offset becomes the bar's greatest height above Zmin in
                                ' pixels. For example, Z values 0.2 and 0.5 with Zmin 0, plr 100
                                ' and Span 1 give IR = 50, which is raised to MinimumXdistance
                                ' when that value is larger.
                                IR = CInt(Math.Max((Me.Reinforcements(MainPointer).Points(j).Z - Zmin) * plr * CountryLookup.GeneralInfo().Span, IR))
                            Next j
                            IR = Math.Max(IR, MinimumXdistance)
                            Exit For
                        End If
                    Next MainPointer
                Next i
            End If

            '-------------------------secondary direction-------------------------
            If ADD_CENTERS Is Nothing Then
                Exit Sub
            End If
            Dim iend As Integer = ADD_CENTERS.GetUpperBound(0)
            For i = 0 To iend
                ' For each secondary kind, IR restarts at EffectiveDepth * plr * Span and is used
                ' as the horizontal shift shiftX rather than a vertical one.
                IR = CInt(Me.Sections(0).EffectiveDepth * plr * CountryLookup.GeneralInfo().Span)

                Xlength = UpperLimit
                For MainPointer = 0 To Xlength

                    ' In this branch only reinforcements with IsSecondary False are drawn, again
                    ' with just the first match per kind.
                    If ((Me.Reinforcements(MainPointer).Kind = ADD_CENTERS(i)) And Me.Reinforcements(MainPointer).IsSecondary = False) Then
                        STR_ = Me.Reinforcements(MainPointer).Rebar.Name & "/" & Me.Reinforcements(MainPointer).Area
                        If Me.Reinforcements(MainPointer).HasStartHook = True Then
                            IR = CInt(IR + Me.Sections(0).EffectiveDepth * plr * BinaryResources.GetDouble(11) * CountryLookup.GeneralInfo().Span)
                        Else
                            MainPointer = MainPointer
                        End If

                        DrawSlabReinforcementLine(gr, Me.Reinforcements(MainPointer), offsetX, offsetY, bounds, scale, plr, IR, BinaryResources.GetDouble(8), -1, rebarPen, False, False, True, STR_)

                        ' Reset IR
                        IR = CInt(Me.Sections(0).EffectiveDepth * plr * CountryLookup.GeneralInfo().Span)

                        Dim UpperLimitY As Integer = Me.Reinforcements(MainPointer).Points.GetUpperBound(0)

                        For j = 0 To UpperLimitY
                            IR = CInt(Math.Max((Me.Reinforcements(MainPointer).Points(j).Z - Zmin) * plr, IR))
                        Next j
                        IR = Math.Max(IR, MinimumXdistance)
                        Exit For
                    End If
                Next MainPointer
            Next i
        End Sub
        ''' <summary>
        ''' Builds an axis-aligned rectangle centred on the origin, with half sizes derived from
        ''' sizeX and sizeY. Note that sizeY comes before sizeX in the parameter list. The
        ''' coordinate arrays hold BinaryResources.GetInt(15) entries, and four corners are set
        ''' before both arrays go to classPolygonSlice. The slice size there is proportional to the
        ''' smaller half size.
        ''' </summary>
        Public Sub SetFromRectangle_Slab(ByRef section As Slab, ByRef sizeY As Double, ByRef sizeX As Double, ByRef optionA As Boolean, ByRef optionB As Boolean)
            Dim halfX As Double = sizeX / BinaryResources.GetDouble(11)
            Dim halfY As Double = sizeY / BinaryResources.GetDouble(11)
            Dim sliceSize As Double = BinaryResources.GetDouble(11) * Math.Min(halfX, halfY)

            Dim xCoords(BinaryResources.GetInt(15) - 1), yCoords(BinaryResources.GetInt(15) - 1) As Double

            xCoords(0) = -halfX : yCoords(0) = halfY
            xCoords(1) = halfX : yCoords(1) = halfY
            xCoords(BinaryResources.GetInt(3)) = halfX : yCoords(BinaryResources.GetInt(3)) = -halfY
            xCoords(BinaryResources.GetInt(2)) = -halfX : yCoords(BinaryResources.GetInt(2)) = -halfY

            Dim upper As Integer = xCoords.GetUpperBound(0)

            Me.Polygon = New HelixPile.classPolygonSlice(xCoords, yCoords, BinaryResources.GetDouble(8), sliceSize, optionB)
        End Sub
        ''' <summary>
        ''' ReDim discards any earlier BarGroups and creates one SectionState per section. ktFactor
        ''' depends only on general info and the material code, so it is computed once before the
        ''' loop. Me.Group must index MySEC, and CurrentConcreteCode must index
        ''' SlabDesign.MaterialCodes.
        ''' </summary>
        Public Sub Generate_DetailedSections_Slabs(ByRef MySEC As Slab(), ByRef Typ As Integer, ByRef OptReslice As Boolean, ByRef RCS As ShearDesign.ShearCalculator, ByRef CurrentConcreteCode As Integer, ByRef P3 As CountryLookup.ProjectModel)
            Dim UpperLimit As Integer = Me.Sections.GetUpperBound(0)
            ReDim Me.BarGroups(UpperLimit)
            Dim sliceIndex As Integer

            Dim forces As New SectionXmlHelper.ElementForces

            Dim ktFactor As Double = RCS.Return_kt(CountryLookup.GeneralInfo(), SlabDesign.MaterialCodes(CurrentConcreteCode))

            For i = 0 To UpperLimit
                Me.BarGroups(i) = New SectionAnalysis.SectionState
                ' Every section takes its design strengths and material indexes from the same
                ' group entry MySEC(Me.Group). These values are set before SetFromSlabSection
                ' reads the section.
                Me.Sections(i).DesignConcreteStrength = RCS.Return_Fcd(MySEC(Me.Group).ConcreteStrength, SlabDesign.MaterialCodes(CurrentConcreteCode).gConc, SlabDesign.MaterialCodes(CurrentConcreteCode).TensionStrength, ktFactor)
                Me.Sections(i).DesignSteelYield = RCS.Return_Fyd(SlabDesign.MaterialCodes(CurrentConcreteCode), MySEC(Me.Group).SteelYield, SlabDesign.MaterialCodes(CurrentConcreteCode).gSteel, CountryLookup.Project3D.GeneralInfo)
                Me.Sections(i).ConcMatIndex = MySEC(Me.Group).ConcMatIndex
                Me.Sections(i).RebarMatIndex = MySEC(Me.Group).RebarMatIndex
                Me.Sections(i).Type = MySEC(Me.Group).Type
                Me.BarGroups(i).SetFromSlabSection(Me.Sections(i), Me.BarGroups(i).Area, True, OptReslice, True, sliceIndex, RCS.BarCountBottom, P3)
            Next i

        End Sub

        ''' <summary>
        ''' Fills a string table with one column per bar kind. Its rows hold the id, the default
        ''' name for the kind, the count of identical bars, the rebar name, and the length Span *
        ''' BinaryResources.GetDouble(86) rounded to a whole number. If bars is Nothing, the
        ''' caller's table is left untouched. Otherwise ReDim replaces it.
        ''' </summary>
        Public Sub PopulateLongBarTable(ByRef table(,) As String, ByRef bars() As BarSegment, ByVal withHeader As Boolean, ByRef calculator As ShearDesign.ShearCalculator)

            Dim i, j, PointerY, MaxNumberOfElements, Xpointer As Integer

            PointerY = -1
            Xpointer = -1
            Dim Xgroup() As Integer
            Dim Ygroup() As Integer
            Dim XNumberOfIdenticalBars() As Integer
            Dim YNumberOfIdenticalBars() As Integer

            If bars Is Nothing Then
                Exit Sub
            End If

            Dim UpperLimit As Integer = bars.GetUpperBound(0)

            ' The group arrays and count arrays are read in parallel, so entry i of Xgroup pairs
            ' with XNumberOfIdenticalBars(i), and the same holds for Y.
            SlabReinforcement.CreateGroupArrays(bars, Xgroup, Ygroup)
            SlabReinforcement.CreatNumberOfIdenticalBarsArray(bars, XNumberOfIdenticalBars, YNumberOfIdenticalBars)

            ReDim table(BinaryResources.GetInt(16) - 1, 0)

            If withHeader = True Then
                table(0, 0) = ""
                table(1, 0) = ""
                table(BinaryResources.GetInt(3), 0) = ""
                table(BinaryResources.GetInt(2), 0) = ""
                table(BinaryResources.GetInt(15), 0) = ""
            End If

            'X-dir Main
            If ((Xgroup IsNot Nothing) And (XNumberOfIdenticalBars IsNot Nothing)) Then
                Xpointer = Xgroup.GetUpperBound(0)
                ReDim Preserve table(BinaryResources.GetInt(16) - 1, Xpointer)
                For i = 0 To Xpointer
                    PointerY = i

                    ' Only the first bar of each kind supplies the name and length. The count
                    ' comes from the count array, not from counting matches here.
                    For j = 0 To UpperLimit
                        If bars(j).Kind = Xgroup(i) Then

                            table(0, PointerY) = (PointerY + 1).ToString                           'id
                            table(1, PointerY) = SlabReinforcement.DefaultReinfStrings(bars(j).Kind)          'rebar name e.g. R01
                            table(BinaryResources.GetInt(3), PointerY) = XNumberOfIdenticalBars(i)
                            table(BinaryResources.GetInt(2), PointerY) = (bars(j).Rebar.Name)     'rebar name
                            table(BinaryResources.GetInt(15), PointerY) = Math.Round(bars(j).Span * BinaryResources.GetDouble(86), 0)              'rebar length

                            Exit For
                        End If
                    Next j
                Next i
            End If

            'Y-dir Main
            Dim YUpper As Integer
            ' Y-direction columns follow the X-direction ones because PointerY keeps counting from
            ' the last X column, or from -1 when there was none. As a result, the ids run on
            ' across both directions.
            If Ygroup IsNot Nothing And YNumberOfIdenticalBars IsNot Nothing Then

                YUpper = Ygroup.GetUpperBound(0)
                If Xpointer > 0 Then
                    MaxNumberOfElements = Xpointer + YUpper
                Else
                    MaxNumberOfElements = YUpper
                End If
                ReDim Preserve table(BinaryResources.GetInt(16) - 1, MaxNumberOfElements)
                For i = 0 To YUpper
                    PointerY = PointerY + 1
                    For j = 0 To UpperLimit
                        If bars(j).Kind = Ygroup(i) Then

                            table(0, PointerY) = (PointerY + 1).ToString                           'id
                            table(1, PointerY) = SlabReinforcement.DefaultReinfStrings(bars(j).Kind)          'rebar name e.g. R01
                            table(BinaryResources.GetInt(3), PointerY) = YNumberOfIdenticalBars(i)
                            table(BinaryResources.GetInt(2), PointerY) = bars(j).Rebar.Name    'rebar name e.g. 28
                            table(BinaryResources.GetInt(15), PointerY) = Math.Round(bars(j).Span * BinaryResources.GetDouble(86), 0)               'rebar length

                            Exit For
                        End If
                    Next j
                Next i
            End If
        End Sub

        ''' <summary>
        ''' Draws one bar in side view. Points are projected to pixels, shifted by shiftX and
        ''' shiftY, and then pushed sideways to the bar's overall direction by their height above
        ''' minZ, so bends and cranks become visible.
        ''' </summary>
        Public Sub DrawSlabReinforcementLine(ByRef gr As System.Drawing.Graphics, ByRef bar As BarSegment, ByRef offsetX As Integer,
                                         ByRef offsetY As Integer, ByRef bounds As ProjectInfoHelper.ProjectInfo2, ByRef scale As Double, ByRef plr As Double,
                                         ByRef shiftX As Double, ByRef shiftY As Double,
                                         ByRef direction As Integer,
                                         ByVal rebarPen As System.Drawing.Pen, ByRef showDimension As Boolean, ByRef alignX As Boolean, ByRef alignY As Boolean, ByRef label As String)

            Dim idx As Integer
            Dim lastIndex As Integer = bar.Points.GetUpperBound(0)
            Dim xs(lastIndex) As Integer
            Dim ys(lastIndex) As Integer
            Dim RotAngle As Double

            Dim Znode As Double = BinaryResources.GetDouble(86)
            Dim minZ As Double
            Dim m_dia_X As Double
            Dim rmax As Integer

            For idx = 0 To lastIndex
                xs(idx) = CInt(offsetX + (bar.Points(idx).X - bounds.Left) * scale + shiftX)
                ys(idx) = CInt(offsetY + (bounds.Top - bar.Points(idx).Y) * scale + shiftY)

                ' minZ starts at the Double default of 0. The sideways push is therefore measured
                ' from the smaller of 0 and the lowest Z.
                minZ = Math.Min(minZ, bar.Points(idx).Z)
            Next idx

            ' The angle of the line from the last point to the first. Its sine and cosine split
            ' each height offset into x and y.
            RotAngle = GeometryHelpers.FindAnglefromX(xs(lastIndex), ys(lastIndex), xs(0), ys(0))

            For idx = 0 To lastIndex
                ' For example, a point 0.3 above minZ with plr 100, direction -1 and RotAngle 0
                ' keeps its x (sin 0 = 0) and moves 30 pixels up.
                xs(idx) = CInt(xs(idx) + direction * (bar.Points(idx).Z - minZ) * plr * Math.Sin(RotAngle))
                ys(idx) = CInt(ys(idx) + direction * (bar.Points(idx).Z - minZ) * plr * Math.Cos(RotAngle))
            Next idx

            ' Pen width follows the bar diameter scaled to pixels, but never drops below
            ' BinaryResources.GetDouble(11), so thin bars stay visible.
            m_dia_X = Math.Max(BinaryResources.GetDouble(11), bar.Rebar.Diameter * BinaryResources.GetDouble(16) * scale / Znode)
            rebarPen.Width = CSng(m_dia_X)

            Dim ia As Integer
            rmax = lastIndex - 1
            ' Joins consecutive points with lastIndex segments. A bar with a single point draws no
            ' line.
            For ia = 0 To rmax
                gr.DrawLine(rebarPen, xs(ia), ys(ia), xs(ia + 1), ys(ia + 1))
            Next ia

            ' The dimension runs from the first drawn point to the last. alignX puts both ends on
            ' the smaller x, and alignY puts them on the smaller y. For example, alignY with y
            ' values 120 and 80 places both ends at 80.
            If showDimension = True Then
                Dim px1 As Double = xs(0)
                Dim py1 As Double = ys(0)

                Dim px2 As Double = xs(lastIndex)
                Dim py2 As Double = ys(lastIndex)

                If alignX = True Then
                    px1 = Math.Min(px1, px2)
                    px2 = px1
                End If

                If alignY = True Then
                    py1 = Math.Min(py1, py2)
                    py2 = py1
                End If
                Dim p As New Pen(Color.Empty)

                GraphDrawing2.DrawDimension(gr, px1, py1, px2, py2, 0, BinaryResources.GetInt(176), label, Color.Black, UnitConversions.LabelFont, p)

            End If

        End Sub

        ''' <summary>
        ''' Positions 0 and 1 return the literal shown. Any other position leaves the result at its
        ''' default, Nothing.
        ''' </summary>
        Public Function GetSectionPositionString(ByRef position As Integer) As String
            Select Case position

                Case Is = 0
                    GetSectionPositionString = ""
                Case Is = 1
                    GetSectionPositionString = ""
            End Select

        End Function

        ''' <summary>
        ''' Lengths are scaled by U.L and rounded to U.h places only when DoRound is set. Moments
        ''' are converted with the factor U.PoissonRatio, and shears with U.PoissonRatio / U.L, one
        ''' length power fewer.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            LengthX *= U.L
            LengthY *= U.L

            If DoRound = True Then
                LengthX = Math.Round(LengthX, U.h)
                LengthY = Math.Round(LengthY, U.h)
            End If
            ' For Each over Sections, Points or Reinforcements throws when that array is Nothing.
            ' Nothing elements inside the arrays are skipped.
            For Each el In Sections
                If el IsNot Nothing Then el.ModifyUnits(U, DoRound)
            Next

            For Each el In Points
                If el IsNot Nothing Then el.ModifyUnits(U, DoRound)
            Next

            UnitConversions.UnitsConvertArray(MomentX, U.PoissonRatio, U.rF, DoRound)
            UnitConversions.UnitsConvertArray(MomentY, U.PoissonRatio, U.rF, DoRound)
            UnitConversions.UnitsConvertArray(ShearX, U.PoissonRatio / U.L, U.rF, DoRound)
            UnitConversions.UnitsConvertArray(ShearY, U.PoissonRatio / U.L, U.rF, DoRound)
            For Each el In Reinforcements
                If el IsNot Nothing Then el.ModifyUnits(U, DoRound)
            Next
            If Sections IsNot Nothing Then
                For Each el In Sections
                    el.ModifyUnits(U, DoRound)
                Next
            End If

        End Sub
        ''' <summary>
        ''' Reinforcements is cleared and then rebuilt according to Type. For Type 0, MainDirection
        ''' picks which direction is laid first, and the other direction gets the secondary bars.
        ''' For Type 1, both directions are laid, each using the broken or straight routine as
        ''' brokenReinforcement selects. Any other Type leaves Reinforcements unchanged. All
        ''' counters start at 0, and the same variables are handed to each call in turn.
        ''' </summary>
        Public Sub Pass_To_SlabReinforcements(ByVal brokenReinforcement As Boolean, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)
            Dim x1, x2, x3, y1, y2, y3, n1, n2 As Integer
            Dim xValue, yValue As Double

            x1 = 0
            x2 = 0
            x3 = 0
            y1 = 0
            y2 = 0
            y3 = 0
            n1 = 0
            n2 = 0

            Select Case Me.Type

                Case Is = 0
                    Me.Reinforcements = Nothing
                    Select Case Me.MainDirection
                        Case Is = 0
                            Pass_to_slabReinf_X_dir(x1, x2, x3, n1, n2, xValue, projectInfo)
                            'secondary direction 
                            Pass_secondary_SlabReinf_Ydir(n1, n2, yValue, projectInfo)

                        Case Is = 1
                            Pass_to_slabReinf_Y_dir(y1, y2, y3, n1, n2, yValue, projectInfo)
                            'secondary direction 
                            Pass_secondary_SlabReinf_Xdir(n1, n2, xValue, projectInfo)
                    End Select

                Case Is = 1
                    Me.Reinforcements = Nothing
                    If brokenReinforcement = True Then
                        Pass_to_slabReinf_X_dir(x1, x2, x3, n1, n2, xValue, projectInfo)
                    Else
                        Pass_to_slabReinf_X_dir_NoBrokenReinforcement(x1, x2, x3, n1, n2, xValue, projectInfo)
                    End If

                    If brokenReinforcement = True Then
                        Pass_to_slabReinf_Y_dir(y1, y2, y3, n1, n2, yValue, projectInfo)
                    Else
                        Pass_to_slabReinf_Y_dir_NoBrokenReinforcement(x1, x2, x3, n1, n2, xValue, projectInfo)
                    End If

            End Select

        End Sub

        ''' <summary>
        ''' Grows Reinforcements by addCount + 1 slots and keeps the existing entries. The old and
        ''' new upper bounds go back through the ByRef parameters so the caller can fill slots
        ''' oldUpper + 1 through newUpper. For example, upper bound 2 with addCount 1 gives newUpper
        ''' 4, with new Nothing slots 3 and 4. A Nothing array counts as upper bound -1.
        ''' </summary>
        Public Sub Define_Slab_reinforcement_table_length(ByRef addCount As Integer, ByRef newUpper As Integer, ByRef oldUpper As Integer)

            If Me.Reinforcements Is Nothing Then
                oldUpper = -1
            Else
                oldUpper = Me.Reinforcements.GetUpperBound(0)
            End If
            newUpper = oldUpper + (addCount + 1)
            ReDim Preserve Me.Reinforcements(newUpper)
        End Sub
    End Class
End Module
