' Holds a rectangular slab record with its size, corner-node indices, sixteen section entries,
' three-entry moment and shear arrays and bar segments, and fills it with default values. The
' constructor and SetDefaultSlabs both set these fields and finish with Pass_Points, which turns
' LengthX, LengthY and the four node indices into corner coordinates, so Pass_Points must run
' again after any change to those values. WriteSlabToXML serialises the record, including those
' points, as one XML element. The two scale functions convert integer drawing sizes into drawing
' units per slab unit for the side and reinforcement views.
Partial Module SlabReinforcement
    Partial Class RcSlab
#Region "Public Constants"

        ''' <summary>
        ''' Each group below is a run of consecutive integer indices starting at 0, and the same
        ''' values reappear across groups, so a constant only has meaning alongside the array or
        ''' field it is used with.
        ''' </summary>
        Public Const EdgeFirst As Integer = 0
        Public Const EdgeSecond As Integer = 1
        Public Const EdgeThird As Integer = 2
        Public Const EdgeFourth As Integer = 3
        Public Const EdgeFifth As Integer = 4

        Public Const MomentFirst As Integer = 0
        Public Const MomentSecond As Integer = 1
        Public Const MomentThird As Integer = 2
        Public Const MomentFourth As Integer = 3
        Public Const MomentFifth As Integer = 4

        Public Const DefaultOption As Integer = 0
        Public Const ShearSecond As Integer = 1
        Public Const ShearThird As Integer = 2
        Public Const ShearFourth As Integer = 3
        Public Const ShearFifth As Integer = 4

        Public Const ReinforcementFirst As Integer = 0
        Public Const ReinforcementSecond As Integer = 1
        Public Const AltOption As Integer = 2
        Public Const ReinforcementFourth As Integer = 3
        Public Const ReinforcementFifth As Integer = 4
        Public Const ReinforcementSixth As Integer = 5
        Public Const ReinforcementSeventh As Integer = 6
        Public Const ReinforcementEighth As Integer = 7

        Public Const CornerFirst As Integer = 0
        Public Const AltOptionSecond As Integer = 1

        Public Const SideFirst As Integer = 0
        Public Const SideSecond As Integer = 1

        Public Const LayerFirst As Integer = 0
        Public Const LayerSecond As Integer = 1
        Public Const LayerThird As Integer = 2
        Public Const LayerFourth As Integer = 3
        Public Const LayerFifth As Integer = 4
        Public Const LayerSixth As Integer = 5
        Public Const LayerSeventh As Integer = 6
        Public Const LayerEighth As Integer = 7
        Public Const LayerNinth As Integer = 8
        Public Const LayerTenth As Integer = 9

#End Region ' Public Constants
#Region "Variables"
        Public Label As String

        Public Type As Integer

        Public LengthX As Double
        Public LengthY As Double

        Public Group As Integer

        Public Node_index1 As Integer
        Public Node_index2 As Integer
        Public Node_index3 As Integer
        Public Node_index4 As Integer

        Public Loads_Defined_Slab As Boolean

        Public X_Edges As Integer
        Public Y_Edges As Integer

        Public MainDirection As Integer

        ''' <summary>
        ''' The constructor and SetDefaultSlabs size this to 16 entries (indices 0 to 15), each a
        ''' new Slab.
        ''' </summary>
        Public Sections() As Slab

        Public Polygon As HelixPile.classPolygonSlice
        ''' <summary>
        ''' Holds 15 points (indices 0 to 14) once Pass_Points has run; the Node_index fields pick
        ''' which four of them are the rectangle corners, so they must stay within 0 to 14.
        ''' </summary>
        Public Points() As SlabPoint

        Public BarGroups() As SectionAnalysis.SectionState

        ''' <summary>
        ''' MomentX, MomentY, ShearX and ShearY are each given three entries (0 to 2), and
        ''' WriteSlabToXML reads all three, so none may be shorter.
        ''' </summary>
        Public MomentX() As Double
        Public MomentY() As Double
        Public ShearX() As Double
        Public ShearY() As Double
        Public Reinforcements() As BarSegment

        Public IsCalculated As Boolean

#End Region     ' Variables

        ''' <summary>
        ''' Sets each field to its default and ends with Pass_Points, which must come last because
        ''' it reads LengthX, LengthY and the Node_index fields set here; the Points array created
        ''' first is replaced by that call.
        ''' </summary>
        Sub New()

            Me.Polygon = New HelixPile.classPolygonSlice()
            Me.Points = New SlabPoint(14) {}
            Me.IsCalculated = False

            Label = "S1"


            Me.Type = 1


            Me.LengthX = 8.00
            Me.LengthY = 5.00

            Me.Group = 0

            Me.Node_index1 = 0
            Me.Node_index2 = 1
            Me.Node_index3 = 2
            Me.Node_index4 = 3

            Me.X_Edges = 0
            Me.Y_Edges = 15

            Me.MainDirection = 0


            ' Upper bound 15 gives 16 sections, and each needs its own New Slab because ReDim
            ' leaves class entries as Nothing.
            ReDim Me.Sections(15)
            For i = 0 To 15 Step +1
                Me.Sections(i) = New Slab
            Next i

            Me.Loads_Defined_Slab = False

            ' Three elements each; ReDim already yields zeros for Double, and the loop below sets
            ' them to zero again.
            ReDim Me.MomentX(2)
            ReDim Me.MomentY(2)
            ReDim Me.ShearX(2)
            ReDim Me.ShearY(2)

            For i = 0 To Me.MomentX.GetUpperBound(0) Step +1
                Me.MomentX(i) = 0
                Me.MomentY(i) = 0
                Me.ShearX(i) = 0
                Me.ShearY(i) = 0
            Next i

            Me.IsCalculated = False


            ' One default BarSegment, so Reinforcements is not Nothing after construction.
            ReDim Reinforcements(0)

            Me.Reinforcements(0) = New BarSegment


            Pass_Points()

        End Sub


        ''' <summary>
        ''' Replaces the caller's array, passed ByRef, with SlabsUpperBound + 1 new slabs and
        ''' re-applies the defaults to each; with SlabsUpperBound = 2 the labels are S0, S1 and S2.
        ''' Each RcSlab constructor has already set these same values apart from the label.
        ''' </summary>
        Public Sub SetDefaultSlabs(ByRef Slabs() As RcSlab, ByRef SlabsUpperBound As Integer)
            ReDim Slabs(SlabsUpperBound)
            For i = 0 To SlabsUpperBound Step +1
                Slabs(i) = New RcSlab
                Slabs(i).Label = "S" & i


                Slabs(i).Type = 1


                Slabs(i).LengthX = 8.00
                Slabs(i).LengthY = 5.00

                Slabs(i).Group = 0

                Slabs(i).Node_index1 = 0
                Slabs(i).Node_index2 = 1
                Slabs(i).Node_index3 = 2
                Slabs(i).Node_index4 = 3

                Slabs(i).X_Edges = 0
                Slabs(i).Y_Edges = 15

                Slabs(i).MainDirection = 0


                ReDim Slabs(i).Sections(15)
                For j = 0 To 15 Step +1
                    Slabs(i).Sections(j) = New Slab
                Next j
                Slabs(0).IsCalculated = False
                ' Each of the 16 sections is passed, together with the module-level Slabs(1), to
                ' Copy_Slab_Sections, so that module array needs at least two entries when this
                ' runs.
                For j = 0 To 15 Step +1
                    Copy_Slab_Sections(SlabReinforcement.Slabs(1), Slabs(i).Sections(j))
                Next j

                Slabs(i).Loads_Defined_Slab = False

                ReDim Slabs(i).MomentX(2)
                ReDim Slabs(i).MomentY(2)
                ReDim Slabs(i).ShearX(2)
                ReDim Slabs(i).ShearY(2)

                For j = 0 To 2 Step +1
                    Slabs(i).MomentX(j) = 0
                    Slabs(i).MomentY(j) = 0
                    Slabs(i).ShearX(j) = 0
                    Slabs(i).ShearY(j) = 0
                Next j


                ' Points are rebuilt last so the corner coordinates use the lengths and node
                ' indices set above.
                Slabs(i).Pass_Points()
            Next i
        End Sub
        ''' <summary>
        ''' Rebuilds Points as 15 new points with Z = 0 and places the rectangle corners at the
        ''' Node_index slots: with LengthX = 8 and LengthY = 5 the corners are (0,0), (8,0), (8,5)
        ''' and (0,5) in that order. The other points only get Z = 0, and if two node indices are
        ''' equal the later assignment wins.
        ''' </summary>
        Public Sub Pass_Points()
            ReDim Points(14)
            For i = 0 To Points.GetUpperBound(0)
                Points(i) = New SlabPoint
                Points(i).Z = 0
            Next
            Points(Node_index1).X = 0
            Points(Node_index1).Y = 0

            Points(Node_index2).X = LengthX
            Points(Node_index2).Y = 0

            Points(Node_index3).X = LengthX
            Points(Node_index3).Y = LengthY

            Points(Node_index4).X = 0
            Points(Node_index4).Y = LengthY



        End Sub

        ''' <summary>
        ''' Writes one Slab element with an ID attribute and a fixed sequence of child elements,
        ''' closing it before returning, so the writer must already be where an element can start.
        ''' Numeric and Boolean values become text through Visual Basic's implicit string
        ''' conversion.
        ''' </summary>
        Public Sub WriteSlabToXML(ByRef x As Xml.XmlWriter, ByRef id As String)
            x.WriteStartElement("Slab")

            x.WriteAttributeString("ID", id)
            x.WriteElementString("Name", Me.Label)

            x.WriteElementString("Type", Me.Type)
            x.WriteElementString("Lx", Me.LengthX)
            x.WriteElementString("Ly", Me.LengthY)
            x.WriteElementString("thickness", Me.Group)

            x.WriteElementString("DefinesLoads_Themselves", Me.Loads_Defined_Slab)

            x.WriteElementString("Node_index1", Me.Node_index1)

            x.WriteElementString("Node_index2", Me.Node_index2)
            x.WriteElementString("Node_index3", Me.Node_index3)
            x.WriteElementString("Node_index4", Me.Node_index4)

            x.WriteElementString("X_intervals", Me.X_Edges)
            x.WriteElementString("Y_Edges", Me.Y_Edges)
            x.WriteElementString("MainDirection", Me.MainDirection)


            ' These element names are the file format as written: Mx1 holds MomentX(0), Mx0 holds
            ' MomentX(1) and Mx3 holds MomentX(2), and the Vx, My and Vy elements follow the same
            ' index order, so a reader must map them back the same way.
            x.WriteElementString("Mx1", Me.MomentX(0))
            x.WriteElementString("Mx0", Me.MomentX(1))
            x.WriteElementString("Mx3", Me.MomentX(2))
            x.WriteElementString("Vx1", Me.ShearX(0))
            x.WriteElementString("Vx0", Me.ShearX(1))
            x.WriteElementString("Vx3", Me.ShearX(2))

            x.WriteElementString("My1", Me.MomentY(0))
            x.WriteElementString("My0", Me.MomentY(1))
            x.WriteElementString("My3", Me.MomentY(2))
            x.WriteElementString("Vy1", Me.ShearY(0))
            x.WriteElementString("Vy0", Me.ShearY(1))

            x.WriteElementString("Vy3", Me.ShearY(2))
            x.WriteElementString("Is_Calculated", Me.IsCalculated)
            ' The upper bound, not the count, is stored: the default 15 points write 14, and the
            ' elements run from Point_X_0 to Point_Z_14, so a reader loops from 0 to that value
            ' inclusive.
            Dim UpperBound As Integer = Me.Points.GetUpperBound(0)
            x.WriteElementString("Points_UpperBound", UpperBound)
            For i As Integer = 0 To UpperBound Step +1
                x.WriteElementString("Point_X_" & i, Me.Points(i).X)
                x.WriteElementString("Point_Y_" & i, Me.Points(i).Y)
                x.WriteElementString("Point_Z_" & i, Me.Points(i).Z)
            Next i
            x.WriteEndElement()


        End Sub

        ''' <summary>
        ''' Fits the slab into the drawing area: each available span is Width or Height minus its
        ''' offset and a margin EM on both sides, divided by the slab length on its axis, and the
        ''' smaller ratio is used so both lengths fit. For Width 800, Height 600, dx = dy = 0, EM =
        ''' 20 and an 8 by 5 slab, 760 / 8 = 95 and 560 / 5 = 112, so the scale is 95.
        ''' </summary>
        Public Function SetScaleAndInfoSideView(ByRef Width As Integer, ByRef Height As Integer, ByRef dx As Integer, ByRef dy As Integer, ByRef EM As Integer, ByRef VS As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ScaleVertical, ScaleHorizontal, rScale As Double
            ScaleVertical = Width - dx - EM * 2
            ScaleHorizontal = Height - dy - EM * 2
            ScaleHorizontal = ScaleHorizontal / Me.LengthY
            ScaleVertical = ScaleVertical / Me.LengthX
            rScale = Math.Min(ScaleHorizontal, ScaleVertical)

            ' The view bounds are written into VS in slab units by dividing the margin and drawing
            ' sizes by rScale; in the example Top is 5 + 20 / 95, about 5.21, and Left is -20 /
            ' 95, about -0.21.
            VS.Top = Me.LengthY + EM / rScale
            VS.Left = (0 - EM) / rScale
            VS.Bottom = VS.Top - (Height - dy) / rScale
            VS.Right = VS.Left + (Width + dx) / rScale
            Return rScale
        End Function


        ''' <summary>
        ''' Returns HDim divided by the XMax - XMin range, falling back to 1.8 when that range is
        ''' zero so no division by zero occurs; for HDim = 400, XMax = 10 and XMin = 2 the scale is
        ''' 50.
        ''' </summary>
        Public Function SetReinforcementSlab_Scale(ByRef HDim As Integer, ByRef XMax As Double, ByRef XMin As Double) As Double
            Dim retSc As Double = 1.8
            If XMax - XMin = 0 Then
                retSc = 1.8
            Else
                retSc = HDim / (XMax - XMin)
            End If
            Return retSc
        End Function

    End Class


End Module
