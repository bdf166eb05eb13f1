''' <summary>
''' Models a wall as a stack of blocks, each with bottom and top widths, a top offset, a per-area
''' weight factor and optional corner cuts (copes), and turns them into outline polygons.
''' SetCoordinates traces one block's corners. PositionBlockList and AssemblePointsFromStack stack
''' blocks upward, moving each block after the first left by its Offset times the project span, and
''' rotate about the base point when the angle is nonzero. Area, weighted centroid, weight-at-x and
''' drawing all read the built outlines, so coordinates must exist before those calls. Blocks
''' round-trip through CopeRegionClass XML elements, and StageResults gathers per-stage safety
''' factors and reports minimums over active stages.
''' </summary>
Module SegmentGeometry
    ''' <summary>
    ''' Height, Width and Btop are used directly as lengths when outlines are built, while
    ''' OffsetTop, Offset and each cope's cuts are first multiplied by the project's Span. The gamma
    ''' field is the per-area factor that WeightAndCentroid and WnetBlock multiply by. The gamma
    ''' parameters of SetCoordinates and the shared methods are rotation angles instead.
    ''' </summary>
    Public Class SegmentBlock
        Public Height As Double
        Public Width As Double
        Public Btop As Double
        Public OffsetTop As Double
        Public gamma As Double
        Public Offset As Double
        Public ShearKeyCap As Double
        ''' <summary>
        ''' Defaults to 82 degrees in radians; in this code it is only copied, written and read
        ''' back, not used in the geometry.
        ''' </summary>
        Public PHI As Double = Math.PI * (82 / 180)
        ''' <summary>
        ''' Each cope is a Cope structure, so a new block starts with every cope inactive and with
        ''' zero cuts. Copy_Cope and ReadSegmentalCopeXML change these fields in place through ByRef
        ''' arguments.
        ''' </summary>
        Public CopeBottomL As Cope
        Public CopeTopL As Cope
        Public CopeTopR As Cope
        Public CopeBottomR As Cope
        ''' <summary>
        ''' Built by SetCoordinates or read from XML. Area, AreaAndCentroid, RightSideXmin,
        ''' WnetBlock and Draw all read it, so one of those sources must fill it first.
        ''' </summary>
        Public Outline As New Generic.List(Of GraphDrawing2.DataPoint)

        ''' <summary>
        ''' The clone gets a new list of new points, so moving or rescaling its outline leaves this
        ''' block untouched; cope values are copied field by field through Copy_Cope.
        ''' </summary>
        Public Function Clone() As SegmentBlock
            Dim n As New SegmentBlock
            n.Height = Height
            n.Width = Width
            n.Btop = Btop
            n.OffsetTop = OffsetTop
            n.gamma = gamma
            n.Offset = Offset
            n.ShearKeyCap = ShearKeyCap
            n.PHI = PHI
            n.ShearKeyCap = ShearKeyCap
            Copy_Cope(Me.CopeBottomL, n.CopeBottomL)
            Copy_Cope(Me.CopeTopL, n.CopeTopL)
            Copy_Cope(Me.CopeBottomR, n.CopeBottomR)
            Copy_Cope(Me.CopeTopR, n.CopeTopR)
            For Each pt As GraphDrawing2.DataPoint In Me.Outline
                Dim pt2 As New GraphDrawing2.DataPoint
                pt2.X = pt.X
                pt2.Y = pt.Y
                n.Outline.Add(pt2)
            Next
            Return n
        End Function
        ''' <summary>
        ''' Both arguments are ByRef, so passing a block's Cope field writes straight into that
        ''' field of the target block.
        ''' </summary>
        Public Sub Copy_Cope(ByRef a As Cope, ByRef b As Cope)
            b.HorizontalCut = a.HorizontalCut
            b.Active = a.Active
            b.VerticalCut = a.VerticalCut
        End Sub


        ''' <summary>
        ''' Rebuilds Outline with the lower-left corner at (X0, Y0), visiting lower left, top left,
        ''' top right and lower right. An inactive cope adds its corner; an active one replaces the
        ''' corner with two points cut back by its horizontal and vertical cuts times Span. The top
        ''' edge starts OffsetTop * Span right of X0 and is Btop long, while the bottom edge is
        ''' Width long, so unequal widths or an offset give a sloped side.
        ''' </summary>
        Public Sub SetCoordinates(ByRef X0 As Double, ByRef Y0 As Double, ByRef gamma As Double, ByRef u As ProjectInfoHelper.ProjectInfo2)
            Me.Outline.Clear()

            'start with lower left corner
            If Me.CopeBottomL.Active Then
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.CopeBottomL.HorizontalCut * u.Span, .Y = Y0})
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0, .Y = Y0 + Me.CopeBottomL.VerticalCut * u.Span})
            Else
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0, .Y = Y0})
            End If

            'move to top left corner
            If Me.CopeTopL.Active Then
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span, .Y = Y0 + Me.Height - (Me.CopeTopL.VerticalCut * u.Span)})
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span + Me.CopeTopL.HorizontalCut * u.Span, .Y = Y0 + Me.Height})
            Else
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span, .Y = Y0 + Me.Height})
            End If

            'go to top right corner
            If Me.CopeTopR.Active Then
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span + Me.Btop - (Me.CopeTopR.HorizontalCut * u.Span), .Y = Y0 + Me.Height})
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span + Me.Btop, .Y = Y0 + Me.Height - (Me.CopeTopR.VerticalCut * u.Span)})
            Else
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span + Me.Btop, .Y = Y0 + Me.Height})
            End If


            'go to lower right corner
            If Me.CopeBottomR.Active Then
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.Width, .Y = Y0 + (Me.CopeBottomR.VerticalCut * u.Span)})
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.Width - (Me.CopeBottomR.HorizontalCut * u.Span), .Y = Y0})
            Else
                Me.Outline.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.Width, .Y = Y0})
            End If

            'check for repeated points
            For i = Me.Outline.Count - 1 To 1 Step -1
                If GeometryHelpers.PointsMatch(Me.Outline(i), Me.Outline(i - 1), BinaryResources.GetInt(19)) Then Me.Outline.RemoveAt(i)
            Next

            ' Rotation about (X0, Y0) comes after the outline is built, so cuts and offsets are
            ' laid out in the block's own unrotated frame.
            If gamma <> 0 Then
                GeometryHelpers.Rotate_Coordinates(Me.Outline, X0, Y0, gamma)
            End If

        End Sub

        ''' <summary>
        ''' Returns the lower-left and top-left points exactly as SetCoordinates builds them,
        ''' without touching Outline, so AssemblePointsFromStack can chain the left sides of several
        ''' blocks.
        ''' </summary>
        Public Function GenerateLeftSidePTS(ByRef X0 As Double, ByRef Y0 As Double, ByRef u As ProjectInfoHelper.ProjectInfo2) As Generic.List(Of GraphDrawing2.DataPoint)
            Dim rtn As New Generic.List(Of GraphDrawing2.DataPoint)

            'start with lower left corner
            If Me.CopeBottomL.Active Then
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.CopeBottomL.HorizontalCut * u.Span, .Y = Y0})
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0, .Y = Y0 + Me.CopeBottomL.VerticalCut * u.Span})
            Else
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0, .Y = Y0})
            End If

            'move to top left corner
            If Me.CopeTopL.Active Then
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span, .Y = Y0 + Me.Height - (Me.CopeTopL.VerticalCut * u.Span)})
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span + Me.CopeTopL.HorizontalCut * u.Span, .Y = Y0 + Me.Height})
            Else
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span, .Y = Y0 + Me.Height})
            End If

            Return rtn
        End Function
        ''' <summary>
        ''' Returns the top-right and lower-right points in SetCoordinates order; the caller passes
        ''' the position of this block's lower-left corner.
        ''' </summary>
        Public Function GenerateRigthSidePTS(ByRef X0 As Double, ByRef Y0 As Double, ByRef u As ProjectInfoHelper.ProjectInfo2) As Generic.List(Of GraphDrawing2.DataPoint)
            Dim rtn As New Generic.List(Of GraphDrawing2.DataPoint)

            'go to top right corner
            If Me.CopeTopR.Active Then
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span + Me.Btop - (Me.CopeTopR.HorizontalCut * u.Span), .Y = Y0 + Me.Height})
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span + Me.Btop, .Y = Y0 + Me.Height - (Me.CopeTopR.VerticalCut * u.Span)})
            Else
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.OffsetTop * u.Span + Me.Btop, .Y = Y0 + Me.Height})
            End If


            'go to lower right corner
            If Me.CopeBottomR.Active Then
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.Width, .Y = Y0 + (Me.CopeBottomR.VerticalCut * u.Span)})
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.Width - (Me.CopeBottomR.HorizontalCut * u.Span), .Y = Y0})
            Else
                rtn.Add(New GraphDrawing2.DataPoint With {.X = X0 + Me.Width, .Y = Y0})
            End If

            Return rtn
        End Function
        Public Sub RotateCoordinates(ByRef X0 As Double, ByRef Y0 As Double, ByRef gamma As Double)
            GeometryHelpers.Rotate_Coordinates(Me.Outline, X0, Y0, gamma)
        End Sub

        ''' <summary>
        ''' Stacks the blocks bottom to top: each block starts at the top of the previous one, and
        ''' each after the first moves left by its own Offset * Span. For Span 1, heights 2 and 3
        ''' and a second offset of 0.5, the blocks start at (X0, Y0) and (X0 - 0.5, Y0 + 2). All
        ''' blocks are laid out unrotated and then rotated about (X0, Y0), so the stack turns as one
        ''' piece.
        ''' </summary>
        Public Shared Sub PositionBlockList(ByRef Cpns As Generic.List(Of SegmentBlock), ByRef X0 As Double, ByRef Y0 As Double, ByRef gamma As Double, ByRef u As ProjectInfoHelper.ProjectInfo2)
            Dim Y = Y0
            Dim x = X0
            Dim cnt = 1
            For Each c As SegmentBlock In Cpns
                If cnt > 1 Then
                    x += -c.Offset * u.Span
                End If
                c.SetCoordinates(x, Y, 0, u)
                Y += c.Height
                cnt += 1
            Next

            If gamma <> 0 Then
                'loop through and rotate all points given gamma wall
                For Each c As SegmentBlock In Cpns
                    c.RotateCoordinates(X0, Y0, gamma)
                Next
            End If


        End Sub
        ''' <summary>
        ''' Every block is written with the ID -1 held in cnt, which never changes; ReadXMLlist does
        ''' not read the ID.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef x As Xml.XmlWriter, ByRef list As Generic.List(Of SegmentBlock), ByRef nodeName As String)
            x.WriteStartElement(nodeName)
            x.WriteAttributeString("type", "generic list")
            Dim cnt As Integer = -1
            For Each p As SegmentBlock In list
                p.WriteToXML(x, cnt)
            Next
            x.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Clears the list, then adds one block per CopeRegionClass child in document order and
        ''' ignores any other child.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef n As Xml.XmlNode, ByRef list As Generic.List(Of SegmentBlock))
            list.Clear()
            For Each iXMLNode As Xml.XmlNode In n.ChildNodes
                Select Case iXMLNode.LocalName
                    Case "CopeRegionClass"
                        Dim pt As New SegmentBlock
                        pt.ReadXML(iXMLNode.ChildNodes)
                        list.Add(pt)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' The element names written here, h and b for Height and Width and nve for the point list,
        ''' must match the cases in ReadXML, or those values are skipped on reading.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("CopeRegionClass")
            x.WriteAttributeString("ID", ID)

            x.WriteElementString("h", Height)
            x.WriteElementString("b", Width)
            x.WriteElementString("Btop", Btop)


            x.WriteElementString("OffsetTop", OffsetTop)
            x.WriteElementString("gamma", gamma)
            x.WriteElementString("Offset", Offset)
            x.WriteElementString("ShearKeyCap", ShearKeyCap)
            x.WriteElementString("PHI", PHI)

            WriteSegmentalCopeXML(x, "CopeBottomL", Me.CopeBottomL)
            WriteSegmentalCopeXML(x, "CopeTopL", Me.CopeTopL)
            WriteSegmentalCopeXML(x, "CopeTopR", Me.CopeTopR)
            WriteSegmentalCopeXML(x, "CopeBottomR", Me.CopeBottomR)
            XmlStore.WriteDpointListToXML(x, Outline, "nve", "nve")
            x.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Uses the given name as both the element name and the type attribute; ReadXML finds each
        ''' cope by the element name.
        ''' </summary>
        Public Sub WriteSegmentalCopeXML(ByRef x As Xml.XmlWriter, ByRef ID As String, ByRef c As Cope)
            x.WriteStartElement(ID)
            x.WriteAttributeString("type", ID)
            x.WriteElementString("DO_Cope", c.Active)
            x.WriteElementString("dz", c.VerticalCut)
            x.WriteElementString("Dis", c.HorizontalCut)
            x.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Text values are converted by the implicit conversions of the assignments. Any child that
        ''' is absent leaves that field as it was.
        ''' </summary>
        Public Sub ReadSegmentalCopeXML(ByRef n As Xml.XmlNodeList, ByRef c As Cope)
            For Each cNode As Xml.XmlNode In n
                Select Case cNode.LocalName
                    Case "DO_Cope"
                        c.Active = cNode.InnerText
                    Case "dz"
                        c.VerticalCut = cNode.InnerText
                    Case "Dis"
                        c.HorizontalCut = cNode.InnerText
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Clears Outline before reading, but other fields absent from the XML keep their current
        ''' values. The nve list is loaded into Outline as stored, so a loaded block can be measured
        ''' or drawn without calling SetCoordinates.
        ''' </summary>
        Public Sub ReadXML(ByRef n As Xml.XmlNodeList)

            Me.Outline.Clear()
            For Each i2XMLNode As Xml.XmlNode In n
                Select Case i2XMLNode.LocalName
                    Case "h"
                        Me.Height = i2XMLNode.InnerText
                    Case "b"
                        Me.Width = i2XMLNode.InnerText
                    Case "Btop"
                        Me.Btop = i2XMLNode.InnerText
                    Case "OffsetTop"
                        Me.OffsetTop = i2XMLNode.InnerText
                    Case "gamma"
                        Me.gamma = i2XMLNode.InnerText
                    Case "PHI"
                        Me.PHI = i2XMLNode.InnerText
                    Case "Offset"
                        Me.Offset = i2XMLNode.InnerText
                    Case "ShearKeyCap"
                        Me.ShearKeyCap = i2XMLNode.InnerText
                    Case "CopeBottomL"
                        ReadSegmentalCopeXML(i2XMLNode.ChildNodes, CopeBottomL)
                    Case "CopeTopL"
                        ReadSegmentalCopeXML(i2XMLNode.ChildNodes, CopeTopL)
                    Case "CopeTopR"
                        ReadSegmentalCopeXML(i2XMLNode.ChildNodes, CopeTopR)
                    Case "CopeBottomR"
                        ReadSegmentalCopeXML(i2XMLNode.ChildNodes, CopeBottomR)

                    Case "nve"
                        XmlStore.ReadDpointListFromXML(i2XMLNode, Me.Outline)
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Scales each length by the conversion's factors and optionally rounds to the precisions
        ''' it supplies. Outline points get the same factor as Height, Width and Btop, so a stored
        ''' outline stays consistent with the scaled dimensions without being rebuilt.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            'scale the geometry to the given units

            Me.Height *= u.L
            Me.Width *= u.L
            Me.Btop *= u.L
            Me.Offset *= u.Dx
            Me.OffsetTop *= u.Dx
            Me.ShearKeyCap *= u.PoissonRatio / u.L
            Me.gamma *= u.SectionModulus / u.L
            If DoRound Then
                Me.Height = Math.Round(Me.Height, u.h)
                Me.Width = Math.Round(Me.Width, u.h)
                Me.Btop = Math.Round(Me.Btop, u.h)
                Me.Offset = Math.Round(Me.Offset, u.h)
                Me.OffsetTop = Math.Round(Me.OffsetTop, u.i)
                Me.ShearKeyCap = Math.Round(Me.ShearKeyCap, u.rF)
                Me.gamma = Math.Round(Me.gamma, u.rF + 1)
            End If
            ModifyUnitsCope(Me.CopeBottomL, u, DoRound)
            ModifyUnitsCope(Me.CopeTopL, u, DoRound)
            ModifyUnitsCope(Me.CopeTopR, u, DoRound)
            ModifyUnitsCope(Me.CopeBottomR, u, DoRound)


            'modify points
            For i = 0 To Me.Outline.Count - 1
                ' Each point is copied, changed and stored back, so the new values land in the
                ' list whether the point type is a structure or a class.
                Dim p = Me.Outline(i)
                p.X *= u.L
                p.Y *= u.L
                Me.Outline(i) = p
            Next
            If DoRound Then
                For i = 0 To Me.Outline.Count - 1
                    Dim p = Me.Outline(i)
                    p.X = Math.Round(p.X, u.h)
                    p.Y = Math.Round(p.Y, u.h)
                    Me.Outline(i) = p
                Next
            End If


        End Sub
        ''' <summary>
        ''' Both cuts get the same factor as the offsets, matching how SetCoordinates multiplies
        ''' both by Span.
        ''' </summary>
        Sub ModifyUnitsCope(ByRef c As Cope, ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            c.VerticalCut *= u.Dx
            c.HorizontalCut *= u.Dx
            If DoRound Then
                c.VerticalCut = Math.Round(c.VerticalCut, u.i)
                c.HorizontalCut = Math.Round(c.HorizontalCut, u.i)
            End If
        End Sub


        ''' <summary>
        ''' Builds one closed polygon for the whole stack: left sides from the bottom block up, then
        ''' right sides from the top block down, with each block shifted as in PositionBlockList. An
        ''' empty list returns Nothing. With one block, its own Outline is built and rotated, and
        ''' the first point is appended to close it. That same list is returned, so the caller's
        ''' changes also alter the block.
        ''' </summary>
        Public Shared Function AssemblePointsFromStack(ByRef cl As Generic.List(Of SegmentBlock), ByRef x As Double, ByRef y As Double, ByRef gamma As Double, ByRef u As ProjectInfoHelper.ProjectInfo2, ByRef SurfEL As Double) As Generic.List(Of GraphDrawing2.DataPoint)
            'Assemble Points from the collection of blocks

            If cl.Count = 0 Then Return Nothing
            Dim rtn As New Generic.List(Of GraphDrawing2.DataPoint)
            If cl.Count = 1 Then
                'there is only one block
                cl(0).SetCoordinates(x, y, gamma, u)
                cl(0).Outline.Add(cl(0).Outline(0))
                Return cl(0).Outline
            End If

            'first traverse left side then traverse right side
            Dim yCurrent = y
            Dim xCurrent = x 'the current local x position of the block
            ' xCurrent and SurfXccurent move together on the way up. Only SurfXccurent is carried
            ' into the downward pass, where adding each Offset back undoes the shifts block by
            ' block.
            Dim SurfXccurent = x 'the current local x position from the original surface location
            'loop on left side first
            Dim iTop As Integer = cl.Count - 1
            For i = 0 To iTop
                'update x position of this class
                Dim c = cl(i)
                If i > 0 Then
                    xCurrent += -c.Offset * u.Span
                    SurfXccurent += -c.Offset * u.Span
                End If
                rtn.AddRange(c.GenerateLeftSidePTS(xCurrent, yCurrent, u))
                yCurrent += c.Height
            Next

            'now we are sitting in the top left corner.
            Dim iTopLeft As Integer = rtn.Count - 1
            ' The last left-side point is the top block's top-left corner. Its Y becomes the
            ' surface elevation plus a stored constant, and the first right-side point gets the
            ' same below, so the polygon top follows that elevation rather than the block height.
            PassPointElev(rtn(iTopLeft), SurfEL + BinaryResources.GetDouble(811))

            For i = iTop To 0 Step -1
                'update x position of this class
                Dim c = cl(i)
                ' Subtracting first moves yCurrent from the top of the block above down to this
                ' block's base before its right side is generated.
                yCurrent += -c.Height
                rtn.AddRange(c.GenerateRigthSidePTS(SurfXccurent, yCurrent, u))
                SurfXccurent += c.Offset * u.Span
            Next

            'on the first point of the right side, pass elevation from wall surface
            PassPointElev(rtn(iTopLeft + 1), SurfEL + BinaryResources.GetDouble(811))

            'on the last point, make it identical from the first point
            rtn.Add(rtn(0))

            'make sure no points are repeated
            For i = rtn.Count - 1 To 1 Step -1
                If GeometryHelpers.PointsMatch(rtn(i), rtn(i - 1), BinaryResources.GetInt(19)) Then rtn.RemoveAt(i)
            Next
            ' Each point is rotated separately about (x, y), the base of the bottom block,
            ' matching the rotation in PositionBlockList.
            If gamma <> 0 Then
                For i = 0 To rtn.Count - 1
                    GeometryHelpers.Rotate_Coordinates(rtn(i), x, y, gamma)
                Next
            End If

            Return rtn
        End Function

        Public Shared Sub PassPointElev(ByRef p As GraphDrawing2.DataPoint, ByRef SurfEL As Double)
            p.Y = SurfEL
        End Sub

        Public Function Area() As Double
            Return GeometryHelpers.Region_Area(Outline, True)
        End Function


        Public Function AreaAndCentroid(ByRef xcenter As Double, ByRef ycenter As Double) As Double
            Return GeometryHelpers.Region_Area_Centroid(Outline, xcenter, ycenter)
        End Function

        ''' <summary>
        ''' Sums a weight of gamma * area for each block, plus its moments about the outline
        ''' centroid. It returns the total weight and writes the weighted centroid to Xc and Ycb.
        ''' For areas 2 and 1, gamma 10 and centroids (1, 1) and (0.5, 2.5), the weights are 20 and
        ''' 10, giving Xc = 25 / 30 ≈ 0.833 and Ycb = 45 / 30 = 1.5. An empty list or zero total
        ''' weight divides by zero, giving NaN or Infinity.
        ''' </summary>
        Public Shared Function WeightAndCentroid(ByRef cp As Generic.List(Of SegmentBlock), ByRef Xc As Double,
                                                 ByRef Ycb As Double, ByRef u As ProjectInfoHelper.ProjectInfo2) As Double


            Dim SumddWidth As Double
            Dim Sumdd As Double
            Dim SumddHt As Double
            Dim Areat As Double
            Dim XcurrentO As Double
            Dim YcurrentO As Double
            Dim W As Double

            For Each c As SegmentBlock In cp
                Areat = c.AreaAndCentroid(XcurrentO, YcurrentO)
                W = c.gamma * Areat
                SumddWidth += W * XcurrentO
                SumddHt += W * YcurrentO
                Sumdd += W
            Next

            Xc = SumddWidth / Sumdd
            Ycb = SumddHt / Sumdd
            Return Sumdd
        End Function


        ''' <summary>
        ''' Writes all blocks under a Stool_XML root that carries the version, with IDs 0, 1, 2 in
        ''' list order; any exception returns an empty string instead of partial XML.
        ''' </summary>
        Public Shared Function WriteSegmentBlockXMLstring(ByRef cl As Generic.List(Of SegmentBlock)) As String
            Dim rtn As String
            Dim isb As New Text.StringBuilder()
            Try


                'create and open XML Writer
                Dim xset As New Xml.XmlWriterSettings()
                xset.Indent = True
                xset.IndentChars = vbTab
                xset.Encoding = New System.Text.UTF8Encoding()
                Dim x As Xml.XmlWriter = Xml.XmlWriter.Create(isb, xset)

                x.WriteStartElement("Stool_XML")
                x.WriteAttributeString("Version", UnitConversions.MyVersion)

                'now the blocks
                Dim i As Integer = -1
                For Each d In cl
                    i += 1
                    d.WriteToXML(x, i)
                Next


                x.WriteEndElement()
                x.Flush()
                x.Close()
            Catch ex As Exception
                Return ""
            End Try


            rtn = isb.ToString()

            Return rtn

        End Function


        ''' <summary>
        ''' Returns False when parsing succeeds and True when it fails. The list is cleared only
        ''' after the document loads, so a malformed string leaves it untouched, while an error
        ''' inside a block keeps the blocks read so far. Only CopeRegionClass children of a
        ''' Stool_XML root are used.
        ''' </summary>
        Public Shared Function readXMLStringSegmentBlocks(ByRef xml As String, ByRef cl As Generic.List(Of SegmentBlock)) As Boolean
            Try
                Dim sReader As New System.IO.StringReader(xml)
                '
                Dim reader As Xml.XmlReader = System.Xml.XmlReader.Create(sReader)

                'Create XML document
                Dim doc = New Xml.XmlDocument()

                'Load the xml from reader
                doc.Load(reader)

                'Select the root nodes from the xml doc
                Dim SelectedNode As Xml.XmlNodeList = doc.SelectNodes("Stool_XML")

                cl.Clear()
                For Each iXMLNode As Xml.XmlNode In SelectedNode
                    Select Case iXMLNode.LocalName
                        Case "Stool_XML"
                            For Each i2XMLNode As Xml.XmlNode In iXMLNode.ChildNodes
                                Select Case i2XMLNode.LocalName
                                    Case "CopeRegionClass"
                                        Dim cp As New SegmentBlock
                                        cp.ReadXML(i2XMLNode.ChildNodes)
                                        cl.Add(cp)


                                End Select
                            Next
                    End Select
                Next

                reader.Close()
            Catch ex As Exception
                Return True 'file is bad
            End Try



            Return False 'file is good

        End Function

        'draw block outline
        Public Sub Draw(ByRef gx As System.Drawing.Graphics, ByRef pen As Drawing.Pen, ByRef X0 As Integer, ByRef Y0 As Integer, ByRef xyx As GraphSettings)
            ' Maps each point to the screen as X0 + (x - Xmin) * XScale and Y0 + (Ymax - y) *
            ' YScale, flipping Y so larger elevations draw higher. Outline needs at least one
            ' point, since Points(0) is written before the loop.
            Dim gps As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
            Dim Points As PointF() = New PointF(Me.Outline.Count - 1) {}
            'Now draw each segment of the block

            Points(0).X = X0 + (Me.Outline(0).X - xyx.Xmin) * xyx.XScale
            Points(0).Y = Y0 + (xyx.Ymax - Me.Outline(0).Y) * xyx.YScale
            For i = 1 To Me.Outline.Count - 1
                Points(i).X = X0 + (Me.Outline(i).X - xyx.Xmin) * xyx.XScale
                Points(i).Y = Y0 + (xyx.Ymax - Me.Outline(i).Y) * xyx.YScale

            Next
            gps.AddPolygon(Points)
            gps.CloseFigure()
            gx.DrawPath(pen, gps)

        End Sub

        ''' <summary>
        ''' Takes the smallest X among the final outline points, counting one extra point for each
        ''' active right cope. With no right copes only the last point is used; with both active,
        ''' the last three are used. It relies on Outline being in SetCoordinates order with none of
        ''' those points merged away as duplicates.
        ''' </summary>
        Public Function RightSideXmin() As Double
            Dim i2a As Integer = Me.Outline.Count - 1
            Dim i2 As Integer = i2a
            Dim rtn = Me.Outline(i2a).X
            If Me.CopeBottomR.Active Then i2 += -1
            If Me.CopeTopR.Active Then i2 += -1

            For i = i2 To i2a - 1
                rtn = Math.Min(rtn, Me.Outline(i).X)
            Next

            Return rtn

        End Function
        ''' <summary>
        ''' Finds where a vertical line at x crosses the outline and returns gamma times the height
        ''' between the higher crossing and the greater of the lower crossing and SurfEL. For
        ''' crossings 2 and 5, SurfEL 3 and gamma 10, the result is 10 * (5 - 3) = 20. No crossing,
        ''' a single crossing, or SurfEL at or above the first crossing gives 0.
        ''' </summary>
        Public Function WnetBlock(ByRef x As Double, ByRef SurfEL As Double) As Double
            Dim y As Double()
            If Not GeometryHelpers.Inter_ClosedPath_MultiYatX(Me.Outline, y, x, False) Then Return 0
            If y.GetUpperBound(0) = 0 Then Return 0
            If SurfEL >= y(0) Then Return 0
            Return gamma * (Math.Max(y(1), y(0)) - Math.Max(Math.Min(y(0), y(1)), SurfEL))
        End Function

    End Class


    Public Structure Cope
        Public VerticalCut As Double
        Public HorizontalCut As Double
        Public Active As Boolean
    End Structure
    ''' <summary>
    ''' Filled by PassFromStage: the bearing minimum goes into SlopeA, the sliding minimum into
    ''' FsSlide, and the two end values of the chosen line segment's results into FsRot and SlopeB.
    ''' </summary>
    Public Structure StageResult
        Public SlopeA As Double
        Public FsSlide As Double
        Public SlopeB As Double
        Public FsRot As Double
    End Structure
    Public Class StageResults
        Public RES() As StageResult

        ''' <summary>
        ''' ReDim without Preserve allocates size + 1 entries and drops any results already held.
        ''' </summary>
        Public Sub Resize(ByVal size As Integer)
            ReDim RES(size)
        End Sub

        'Pass from stage
        Public Sub PassFromStage(ByRef st As StageSettings, ByRef sg As WallData, ByRef i As Integer)

            'passes the results from a stage to the destination i.

            RES(i).SlopeA = st.BearingFSmin
            ' Results are stored at index i, so Resize must already have sized RES to include i.
            RES(i).FsSlide = st.slideFSmin
            'get the minimum resultant for shear keys

            Dim k As Integer = sg.LineSegments.GetUpperBound(0)

            ' Steps back from the last line segment to the nearest one whose xp is set, since the
            ' end results are read from that segment.
            If sg.LineSegments(k).xp Is Nothing Then
                For j = k To 0 Step -1
                    k = k - 1
                    If Not sg.LineSegments(k).xp Is Nothing Then Exit For
                Next

            End If
            Dim ik As Integer = sg.LineSegments(k).st.GetUpperBound(0)

            ' st is indexed by point, then stage. Whichever end of the segment has the smaller xp
            ' supplies FsRot and the other end supplies SlopeB, so the result does not depend on
            ' which direction the points were stored. ik is the upper bound of st's first
            ' dimension and is also used to index xp.
            If (sg.LineSegments(k).xp(ik) > sg.LineSegments(k).xp(0)) Then
                'this is the correct orientation of the backslope results
                Me.RES(i).FsRot = sg.LineSegments(k).st(0, i)
                Me.RES(i).SlopeB = sg.LineSegments(k).st(ik, i)
            Else
                'the backslope results run the other way
                Me.RES(i).SlopeB = sg.LineSegments(k).st(0, i)
                Me.RES(i).FsRot = sg.LineSegments(k).st(ik, i)
            End If

        End Sub

        ''' <summary>
        ''' Returns the smallest SlopeA among active stages whose EQ_Use matches EQ, over the
        ''' indices that both sl and RES cover. It returns 999 when RES is unset or no stage
        ''' qualifies. An infinite value is replaced by 5000 in RES itself before the comparison, so
        ''' values Infinity and 1.8 give 1.8 and leave 5000 stored.
        ''' </summary>
        Public Function ReturnMinFSrot(ByRef sl As Generic.List(Of StageSettings), ByVal EQ As Boolean) As Double
            If RES Is Nothing Then Return 999
            Dim l_Top As Integer = Math.Min(sl.Count - 1, RES.GetUpperBound(0))
            Dim rtn As Double = 999
            For i = 0 To l_Top
                If sl(i).IsActive Then
                    If sl(i).EQ_Use = EQ Then

                        If Double.IsInfinity(RES(i).SlopeA) Then RES(i).SlopeA = 5000
                        rtn = Math.Min(rtn, RES(i).SlopeA)
                    End If
                End If
            Next
            Return rtn


        End Function

        'Get results for slides
        Public Function ReturnMinFSslide(ByRef sl As Generic.List(Of StageSettings), ByVal EQ As Boolean) As Double

            ' Applies the same selection as ReturnMinFSrot to FsSlide: 999 with no results or no
            ' matching active stage, and infinite values stored back as 5000.
            If RES Is Nothing Then Return 999
            Dim l_Top As Integer = Math.Min(sl.Count - 1, RES.GetUpperBound(0))
            Dim rtn As Double = 999
            For i = 0 To l_Top
                If sl(i).IsActive Then
                    If sl(i).EQ_Use = EQ Then

                        If Double.IsInfinity(RES(i).FsSlide) Then RES(i).FsSlide = 5000
                        rtn = Math.Min(rtn, RES(i).FsSlide)

                    End If
                End If
            Next
            Return rtn


        End Function

    End Class

End Module
