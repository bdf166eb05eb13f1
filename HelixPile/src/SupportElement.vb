' Models a soil support member (tieback, raker, slab, pile or hidden) as a segment from StartNode
' to EndNode, with per-stage activation and prestress flags. Each element keeps three stage
' representations in step: the StageInput list, the MySupport record used for drawing and
' analysis, and the Footing pile's IsActive array. The stage editors change StageInput first and
' then mirror the change into the other two. HandleFormLaunch feeds an edit form and writes its
' values back into the nodes. The CheckCoordinates routines then move this element's ends and
' those of elements attached to it by tag. XML routines write and read the element with its
' stages, footing, connectors and support; reading rebuilds MySupport when its stage count differs
' from StageInput.
Imports System.IO
Imports System.Xml

Module SupportElements

    ''' <summary>
    ''' Class for soil reinforcement members
    ''' These members, although in 2D space, have a 3D functionality (self load calculation in 3D, as well as their effect on soil plates in 3D)
    ''' </summary>
    Public Class SupportElement

        Public Name As String
        ''' <summary>
        ''' Holds one of the Type constants below. GetDescription, Draw, SetSupport and
        ''' HandleFormLaunch branch on it, and none of their selects has a case for TypeHidden, so a
        ''' hidden element takes no action in any of them.
        ''' </summary>
        Public Type As Integer
        Public Tag As String
        ''' <summary>
        ''' The collection this indexes depends on Type. GetDescription and Draw use f.Slots for
        ''' tiebacks, f.Corners for rakers and f.Slabs for slabs. The FEM stiffness routines near
        ''' the end use Project3D.Slots.
        ''' </summary>
        Public SectionIndex As Integer = 0
        ''' <summary>
        ''' Used in the Type property
        ''' </summary>
        Public Const TypeTieback As Integer = 0
        Public Const TypeRaker As Integer = 1
        Public Const TypeSlab As Integer = 2
        Public Const TypeHidden As Integer = 3
        Public Const TypePile As Integer = 4

        ''' <summary>
        ''' HandleFormLaunch tests these tags for the prefixes "excav_" (an excavation support) and
        ''' "suppelm_" (another SupportElement). CheckCoordinates ignores the prefixes and uses
        ''' ConnectionTypeStart and ConnectionTypeEnd instead.
        ''' </summary>
        Public ConnectStartItemTag As String
        Public ConnectEndItemTag As String
        ''' <summary>
        ''' Lengths along the member axis. In the unconnected 2D case the end node sits Lfree + Lfix
        ''' from the start, and GetDrawNodesTieback splits the member at Lfree.
        ''' </summary>
        Public Lfree As Double
        Public Lfix As Double
        ''' <summary>
        ''' CheckCoordinates measures these along the connected item's angle, with a sign.
        ''' RecheckLoffset1 resets LOff1 to an unsigned straight-line distance.
        ''' </summary>
        Public LOff1 As Double 'offsets from the connected items (from ConnectStartItemTag/ConnectEndItemTag)
        Public LOff2 As Double
        ''' <summary>
        ''' In 2D, 33 means the end is tied to a support found by tag, 34 means it is tied to
        ''' another SupportElement, and -1 means unconnected. CheckCoordinates3D also handles 871
        ''' and 38 (slab), 40 (waler) and 41 (strut).
        ''' </summary>
        Public ConnectionTypeStart As Integer
        Public ConnectionTypeEnd As Integer

        ''' <summary>
        ''' Prestress is divided by Spacing to give a force per unit width, both in the drawing
        ''' labels and in TotalPressureFromTiedownPrestress. It is stored in XML under the name
        ''' "Length".
        ''' </summary>
        Public Spacing As Double
        Public StartNode As New NodeTools.Node(False)
        Public EndNode As New NodeTools.Node(False)
        ''' <summary>
        ''' Angle is in degrees. In 2D the end lies at start minus L·(cos, sin), so a positive angle
        ''' runs toward lower X and lower Z.
        ''' </summary>
        Public Angle As Double
        Public PlaneAngle As Double 'Angle of tieback in plan
        ''' <summary>
        ''' Holds one entry per construction stage, and the list index is the stage number.
        ''' MySupport.IsActive and the pile's IsActive array are sized from this count.
        ''' </summary>
        Public StageInput As New List(Of SupportElementStageParameters)

        ''' <summary>
        ''' Mirror of this element's geometry and stage flags that the drawing and result code
        ''' consume. SetSupport and HandleFormLaunch refresh it from the fields above.
        ''' </summary>
        Public MySupport As New SoilReinforcement.Support
        Public Footing As New FootingModule.FootingPile 'Used when Type = TypePile
        Public Results As New MOD_HelicalPileResults.HelicalPileResults
        ''' <summary>
        ''' Indexed by stage in AmplifyMomentShearAxialResults. CopyFEMresults sets the target's
        ''' array to Nothing instead of copying it.
        ''' </summary>
        Public FemResults As HelixPile.supportElement_FEMresults()

        ''' <summary>
        ''' Copied by CopyTo and round-tripped through XML; no other member here reads it.
        ''' </summary>
        Public coupledTunneInstance As String = ""

        ''' <summary>
        ''' For piles, CheckCoordinates3D reads only the first entry of this list.
        ''' </summary>
        Public MyConnections As New List(Of ElementConnector)

        ''' <summary>
        ''' These accessors read the node coordinates. The 2D code treats Z as elevation and X as
        ''' horizontal offset, and Y is set only by the 3D routines.
        ''' </summary>
        Public Function StartX() As Double
            Return StartNode.X
        End Function
        Public Function StartY() As Double
            Return StartNode.Y
        End Function
        Public Function StartZ() As Double
            Return StartNode.Z
        End Function
        Public Function EndX() As Double
            Return EndNode.X
        End Function
        Public Function EndY() As Double
            Return EndNode.Y
        End Function
        Public Function EndZ() As Double
            Return EndNode.Z
        End Function

        ''' <summary>
        ''' Builds a one-line label from the section that SectionIndex points into for this Type.
        ''' For TypeHidden the function reaches its end without a Return and yields Nothing.
        ''' </summary>
        Public Function GetDescription(ByRef f As CountryLookup.ProjectModel) As String

            Select Case Type
                Case TypeTieback
                    ' Spacing is rounded to three decimals, so 2.34567 appears as 2.346.
                    Return "Tieback " & Name & " from section " & f.Slots(SectionIndex).Name & " with S=" & Math.Round(Spacing, 3) & f.GeneralInfo.Panel
                Case TypeRaker
                    Return "Raker " & Name & " from section " & f.Corners(SectionIndex).name & " with S=" & Math.Round(Spacing, 3) & f.GeneralInfo.Panel
                Case TypeSlab
                    Return "Slab " & Name & " from section " & f.Slabs(SectionIndex).Name & " with S=" & Math.Round(Spacing, 3) & f.GeneralInfo.Panel
                Case TypePile

                    Return "Anchor " & Name


            End Select

        End Function

        ''' <summary>
        ''' n is the last stage index, not the count, so n = 3 creates four stages. The pile's
        ''' IsActive array is recreated with n + 1 entries, all False, and is not filled from
        ''' StageInput here.
        ''' </summary>
        Public Sub SetStages(ByRef n As Integer)

            StageInput.Clear()
            For i = 0 To n
                StageInput.Add(New SupportElementStageParameters)
            Next

            ' Callers that need the pile flags to match StageInput should follow this with
            ' ResetPileActiveStages.
            Footing.Element.MyPile.IsActive = New Boolean(n) {}

        End Sub
        ''' <summary>
        ''' Rebuilds the pile's IsActive array to the StageInput count and copies each stage's flag
        ''' into it. With an empty StageInput the array becomes empty and the loop does not run.
        ''' </summary>
        Public Sub ResetPileActiveStages()

            Dim n = StageInput.Count - 1
            Footing.Element.MyPile.IsActive = New Boolean(n) {}
            For i = 0 To n

                Footing.Element.MyPile.IsActive(i) = StageInput(i).IsActive

            Next

        End Sub
        ''' <summary>
        ''' Resizes MySupport's stage arrays to the StageInput count, then copies the geometry and
        ''' activity flags into it. BaseOffset takes StartX and Elevation takes StartZ.
        ''' </summary>
        Public Sub SetSupport()

            Dim n = StageInput.Count - 1
            ' Both resize calls must come before the IsActive loop below, because that loop
            ' indexes MySupport.IsActive up to n.
            SoilReinforcement.Redim_Support_Nstages(MySupport, n, -1)
            SoilReinforcement.REDIM_Support_Parameters(n, MySupport)

            MySupport.Lfree = Lfree
            MySupport.Lfix = Lfix
            MySupport.BaseOffset = StartX()
            MySupport.Elevation = StartZ()
            MySupport.Angle = Angle

            ' Tieback, raker and slab map to support types 0, 2 and 3. Piles and hidden elements
            ' leave MySupport.Type as it was.
            Select Case Type

                Case TypeTieback
                    MySupport.Type = 0
                Case TypeRaker
                    MySupport.Type = 2
                Case TypeSlab
                    MySupport.Type = 3
            End Select

            For i = 0 To n

                MySupport.IsActive(i) = StageInput(i).IsActive

            Next

        End Sub
        ''' <summary>
        ''' Sets stages a through b inclusive. The StageInput loop starts at 0 when a is negative.
        ''' </summary>
        Public Sub SetActive(ByRef a As Integer, ByRef b As Integer, ByRef c As Boolean)

            For i = Math.Max(a, 0) To b

                StageInput(i).IsActive = c

            Next

            ' The two mirror loops use a without clamping. Each runs inside a Try, so an index
            ' outside MySupport's or the pile's array ends that loop silently, and the indices
            ' already written keep the new value.
            Try
                For i = a To b

                    MySupport.IsActive(i) = c

                Next

            Catch ex As Exception

            End Try

            Try
                For i = a To b

                    Footing.Element.MyPile.IsActive(i) = c

                Next

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Clamps the requested stage into 0..last. With seven stages, stage 9 reads stage 6 and
        ''' stage -2 reads stage 0. An empty StageInput still gives index 0, and the lookup then
        ''' throws.
        ''' </summary>
        Public Function IsActive(ByRef a As Integer) As Boolean

            Dim i = Math.Min(a, StageInput.Count - 1)
            i = Math.Max(i, 0)
            Return StageInput(i).IsActive

        End Function
        ''' <summary>
        ''' Only the upper end is clamped here, so a negative stage index reaches the list
        ''' unchanged.
        ''' </summary>
        Public Function IsPrestressed(ByRef a As Integer) As Boolean

            Dim i = Math.Min(a, StageInput.Count - 1)
            Return StageInput(i).IsPrestressed

        End Function
        ''' <summary>
        ''' Returns True when the stage's prestress is nonzero. For example, a prestress of 0 gives
        ''' False and 120 gives True.
        ''' </summary>
        Public Function ReturnPress(ByRef a As Integer) As Boolean

            Dim i = Math.Min(a, StageInput.Count - 1)
            Return (StageInput(i).Prestress = 0) = False

        End Function

        ''' <summary>
        ''' S2 is ByRef and is replaced by a fresh instance, so the caller's variable receives the
        ''' copy. The Tag is copied only when OptCopyTag is set; otherwise the copy's Tag is
        ''' Nothing. PlaneAngle, Results and FemResults are not carried over.
        ''' </summary>
        Public Sub CopyTo(ByRef S2 As SupportElement, ByRef OptCopyTag As Boolean)

            S2 = New SupportElement

            S2.Name = Name
            If OptCopyTag Then S2.Tag = Tag
            S2.Type = Type
            S2.Angle = Angle
            S2.coupledTunneInstance = coupledTunneInstance
            S2.SectionIndex = SectionIndex
            S2.ConnectEndItemTag = ConnectEndItemTag
            S2.ConnectionTypeEnd = ConnectionTypeEnd
            S2.ConnectionTypeStart = ConnectionTypeStart
            S2.ConnectStartItemTag = ConnectStartItemTag
            S2.Lfix = Lfix
            S2.Lfree = Lfree
            S2.LOff1 = LOff1
            S2.LOff2 = LOff2
            S2.Spacing = Spacing
            ' The nodes are cloned, so moving the copy's ends later does not move this element's
            ' ends.
            S2.StartNode = StartNode.Clone(False)
            S2.EndNode = EndNode.Clone(False)

            ' Each stage is copied into a new parameter object, so the two stage lists share no
            ' entries.
            For Each Stage In StageInput

                Dim S1 As New SupportElementStageParameters
                Stage.CopyTo(S1)
                S2.StageInput.Add(S1)

            Next

            ' The support record and the footing are copied through their own module routines
            ' rather than assigned by reference.
            SoilReinforcement.CopySupport(MySupport, S2.MySupport, False, True, True)

            Footing.Copy(S2.Footing)

            S2.MyConnections = ElementConnector.CloneList(MyConnections)

        End Sub
        Public Sub CopyAxLoads(ByRef S2 As SupportElement)

        End Sub
        Public Sub CopyFEMresults(ByRef s2 As SupportElement)

            s2.FemResults = Nothing

        End Sub
        ''' <summary>
        ''' Dispatches drawing by Type. radSup is passed both as a radius argument and, in
        ''' DrawConcreteElem, DrawSurcharge and the pile branch, as the stage index whose activity
        ''' is tested.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByRef Tr As GraphDrawing2.GraphSettings, ByRef UX As Integer, ByRef UY As Integer, ByRef radSup As Integer, ByRef sectionUnity As ProjectInfoHelper.ProjectInfo2, ByRef doTransparent As Boolean, ByRef alpha As Integer, ByRef ShowStress As Boolean, ByRef LWeight As Integer, ByRef Font As Font, ByRef Mylabel As SummaryTableBuilder.DesignSection, ByRef ShowIDs As Boolean, ByRef f As CountryLookup.ProjectModel, ByRef totLoads As Double)

            Select Case Type

                Case TypeTieback

                    SupportDrawingModule.BoringSectionRenderer.DrawTieback(g, MySupport, f.Slots(SectionIndex), radSup, UX, UY, Tr, sectionUnity, doTransparent, alpha, ShowStress, LWeight, Font, ShowIDs, Mylabel)

                Case TypeRaker

                    SupportDrawingModule.BoringSectionRenderer.DrawRaker(g, MySupport, f.Corners(SectionIndex), radSup, UX, UY, Tr, sectionUnity, doTransparent, alpha, ShowStress, LWeight, Font, Mylabel)

                Case TypeSlab

                    DrawConcreteElem(g, MySupport, f.Slabs(SectionIndex), radSup, UX, UY, Tr, sectionUnity, doTransparent, alpha, ShowStress, LWeight, Font, Mylabel)
                    DrawSurcharge(g, radSup, UX, UY, Tr, sectionUnity, totLoads, doTransparent, alpha, UnitConversions.LabelFont, Color.Green)

                ' In Visual Basic, CInt(True) is -1, so DrawSide receives -1 for an active stage
                ' and 0 for an inactive one.
                Case TypePile

                    'draws the center line of the pile and the numbered section and small text
                    Footing.DrawSide(g, Tr, radSup, UX, UY, sectionUnity, f.NonHelicalSections, f.ExtraSettings, doTransparent, alpha, Font, LWeight, CInt(IsActive(radSup)), False)

            End Select

        End Sub
        ''' <summary>
        ''' Draws a slab member in screen pixels. An active stage gets a filled band outlined in
        ''' solid black; an inactive stage gets a dashed gray centre line. An optional prestress
        ''' label and utilization label follow.
        ''' </summary>
        Public Sub DrawConcreteElem(ByRef g As Graphics, ByRef S As SoilReinforcement.Support, ByRef P As SectionModule.ConcreteSection, ByVal radSup As Integer, ByVal UX As Integer, ByVal UY As Integer, ByRef Tr As GraphDrawing2.GraphSettings, ByVal sectionUnity As ProjectInfoHelper.ProjectInfo2, ByRef doTransparent As Boolean, ByRef alpha As Integer, ByRef ShowStress As Boolean, ByRef LWeight As Integer, ByRef Font As Font, ByRef Mylabel As SummaryTableBuilder.DesignSection)

            Dim xx1, xx2 As Integer
            Dim yy1, yy2 As Integer
            Dim xx3, yy3 As Integer
            Dim pTIE As Pen = New Pen(Color.DimGray)
            Dim xx, yy As Single
            Dim pb As New SolidBrush(Color.LightGray)

            Dim USF As Double = Tr.XScale
            Dim USFX As Double = Tr.YScale
            Dim fraz, fraz1 As Integer
            Dim fraz2, fraz3 As Double
            Dim stro As String
            Dim wUnits As Double = 95

            ' wUnits is the divisor in the pen-width formula below, and it changes when the unit
            ' system is US customary.
            If sectionUnity.UnitSystem >= 2 Then 'US customary
                wUnits = 88
            End If

            ' World-to-screen mapping: screen = U + (value − origin) × sign × scale. With Xmin 0,
            ' XScale 20, UX 50 and BaseOffset 3, xx1 = 110. With the X axis reversed, origin Xmax
            ' 10 and sign -1, the same point maps to 50 + 7 × 20 = 190.
            If Tr.ReverseXAxis = False Then
                fraz = 1
                fraz2 = Tr.Xmin
            Else
                fraz = -1
                fraz2 = Tr.Xmax
            End If
            If Tr.DrawCurve = False Then
                fraz1 = 1
                fraz3 = Tr.Ymin
            Else
                fraz1 = -1
                fraz3 = Tr.Ymax
            End If

            'find the coordinates of the drawing
            Dim f1 = S.BaseOffset

            ' The start point is the support's base. The far point lies Lfree back along the
            ' angle; Lfix is not drawn here.
            xx1 = UX + (f1 - fraz2) * fraz * USF
            yy1 = UY + (S.Elevation - fraz3) * fraz1 * USFX
            xx2 = UX + (f1 - S.Lfree * Math.Cos(S.Angle * Math.PI / 180) - fraz2) * fraz * USF
            yy2 = UY + (S.Elevation - S.Lfree * Math.Sin(S.Angle * Math.PI / 180) - fraz3) * fraz1 * USFX
            Dim angle As Double = S.Angle * Math.PI / 180

            Dim grPA As New Drawing2D.GraphicsPath
            ' The half-width is at least 2 px. With Height 2, XScale 500 and wUnits 95, 0.5 × 2 ×
            ' 500 / 95 = 5.26 becomes 5 px; small sections fall back to 2.
            Dim width_pen As Integer = Math.Max(2, 0.5 * P.Height * USF / wUnits)
            pTIE.Width = width_pen
            pTIE.Color = Color.DimGray
            pTIE.DashStyle = Drawing2D.DashStyle.Dash

            ' Transparency keeps the colour channels and replaces only the alpha of the pen and
            ' brush.
            If doTransparent = True Then
                pTIE.Color = Color.FromArgb(alpha, pTIE.Color.R, pTIE.Color.G, pTIE.Color.B)
                pb.Color = Color.FromArgb(alpha, pb.Color.R, pb.Color.G, pb.Color.B)
            End If

            ' Active-stage branch. The pen is reset to a solid 4 px black line, and the band is
            ' built as a closed path around the centre line.
            If S.IsActive(radSup) = True Then

                pTIE.DashStyle = Drawing2D.DashStyle.Solid
                pTIE.Width = 4
                pTIE.Color = Color.Black
                If doTransparent = True Then
                    pTIE.Color = Color.FromArgb(alpha, pTIE.Color.R, pTIE.Color.G, pTIE.Color.B)
                End If

                ' These default top-edge offsets are used by the near-horizontal branch below.
                yy3 = yy1 - width_pen
                yy = yy2 - width_pen

                ' ff is the sine of 0.998 degrees, about 0.0174. Members inclined by roughly one
                ' degree or more take the rotated-corner branch; flatter members use plain
                ' vertical offsets.
                Dim SAI As Double = 0.998
                Dim ff As Double = Math.Sin(ToRadians(SAI))

                ' Each end is shifted by width_pen along the normal (sin, cos) of the member
                ' angle, in both directions, giving the four corners of the band. The path then
                ' joins them in order.
                If Math.Abs(Math.Sin(ToRadians(S.Angle))) >= ff Then

                    xx3 = xx1 + width_pen * Math.Sin(angle)
                    xx1 = xx1 - width_pen * Math.Sin(angle)
                    xx = xx2 + width_pen * Math.Sin(angle)
                    xx2 = xx2 - width_pen * Math.Sin(angle)

                    yy3 = yy1 + width_pen * Math.Cos(angle)
                    yy1 = yy1 - width_pen * Math.Cos(angle)
                    yy = yy2 + width_pen * Math.Cos(angle)
                    yy2 = yy2 - width_pen * Math.Cos(angle)

                    grPA.AddLine(xx1, yy1, xx2, yy2)
                    grPA.AddLine(CSng(xx2), CSng(yy2), xx, yy)
                    grPA.AddLine(xx, yy, CSng(xx3), CSng(yy3))
                    grPA.AddLine(xx3, yy3, xx1, yy1)
                Else
                    ' For a near-horizontal member the band is a rectangle. It runs from the top
                    ' edge to the far end cap, along the bottom edge, and back up the near end
                    ' cap.
                    grPA.AddLine(CSng(xx1), CSng(yy3), CSng(xx2), yy)
                    grPA.AddLine(xx2, yy2 - width_pen, xx2, yy2 + width_pen)
                    grPA.AddLine(xx2, yy2 + width_pen, xx1, yy1 + width_pen)
                    grPA.AddLine(xx1, yy1 + width_pen, xx1, yy1 - width_pen)
                End If

                ' With ShowStress on, the fill colour comes from the support's stress at this
                ' stage instead of light gray.
                If ShowStress Then
                    pb.Color = SupportDrawingModule.BoringSectionRenderer.SupportStressColor(S, radSup, 0, LWeight)
                End If

                g.FillPath(pb, grPA)
                g.DrawPath(pTIE, grPA)

            End If

            ' For an inactive stage, the pen still carries the dashed gray style set above, so
            ' only the centre line is drawn.
            If S.IsActive(radSup) = False Then
                g.DrawLine(pTIE, xx1, yy1, xx2, yy2)
            End If

            ' The label shows prestress per unit spacing. With prestress 300 and spacing 2 it
            ' reads F=150. For ShapeType 3 it is also multiplied by the cosine of the plan angle,
            ' so a plan angle of 60 degrees gives 75.
            If S.IsPrestressed(radSup) Then

                If Mylabel.ShapeType <> 3 Then
                    stro = "F=" & Math.Round(S.Prestress(radSup) / S.Spacing, 2) & sectionUnity.Material & " " & sectionUnity.Panel
                Else
                    stro = "F=" & Math.Round(Math.Cos(S.AnglePlane * Math.PI / 180) * S.Prestress(radSup) / S.Spacing, 2) & sectionUnity.Material & " " & sectionUnity.Panel
                End If
                ' The text is shifted left 5 px per character to centre it roughly, so a
                ' 12-character label moves 60 px.
                xx = (xx3 + xx2) / 2 - stro.Length * 5
                yy = (yy3 + yy2) / 2 - 92
                g.DrawString(stro, Font, pb, xx, yy)

            End If

            ' Any failure while building or drawing the utilization label is swallowed, so the
            ' member itself stays drawn.
            Try

                ' The shown value is chosen by overrides in order: IsSolving wins over IsMetric,
                ' which wins over UtilizationStr.
                If S.IsActive(radSup) And ShowStress Then

                    stro = Math.Round(S.UtilizationStr(radSup), 3)
                    If UnitConversions.IsMetric = True Then stro = Math.Round(S.LoadFactor, 3)
                    If UnitConversions.IsSolving = True Then stro = Math.Round(S.ForceFactorB, 3)
                    stro = " " & stro

                    ' teta is the member's on-screen angle after unequal axis scales. For a 45
                    ' degree member with YScale 10 and XScale 20, teta = atan(0.5) ≈ 26.57
                    ' degrees, and the text is rotated by −teta.
                    Dim teta = Math.Atan(Math.Sin(S.Angle * Math.PI / 180) * Tr.YScale / (Math.Cos(S.Angle * Math.PI / 180) * Tr.XScale)) * 180 / Math.PI

                    xx = (xx1 + xx2) / 2
                    yy = (yy3 + yy2) / 2 - width_pen / 2
                    GraphDrawing2.DrawRotatedText(g, stro, -teta, xx, yy, Font, Brushes.Black)
                End If

            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Draws a uniform live load as a band of arrows along the element. It draws only when the
        ''' element is active at stage radSup and the load at the clamped stage index is nonzero.
        ''' </summary>
        Public Sub DrawSurcharge(ByRef g As Graphics, ByVal radSup As Integer, ByVal UX As Integer, ByVal UY As Integer, ByRef Tr As GraphDrawing2.GraphSettings, ByVal sectionUnity As ProjectInfoHelper.ProjectInfo2, ByVal totLoads As Double, ByRef doTransparent As Boolean, ByRef alpha As Integer, ByRef Font As Font, ByVal dimensionColor As Color)

            If IsActive(radSup) Then

                ' The stage index is clamped to the LiveLoads bounds, so later stages reuse the
                ' last load entry.
                Dim j = Math.Min(radSup, Me.MySupport.LiveLoads.GetUpperBound(0))
                If Me.MySupport.LiveLoads(j) <> 0 Then

                    Dim ll As Integer
                    Dim xx1, xx2 As Integer
                    Dim xx3, yy3, xx4, yy4 As Integer
                    Dim yy1, yy2 As Integer
                    ' kx converts load magnitude to arrow length in pixels.
                    Dim kx As Double = totLoads 'interval of load from profile
                    Dim Dimension As Integer = 19
                    Dim pDim As New Pen(Color.DimGray)
                    Dim pb As New SolidBrush(dimensionColor)

                    Dim USF As Double = Tr.XScale
                    Dim USFX As Double = Tr.YScale
                    Dim fraz, fraz1 As Integer
                    Dim fraz2, fraz3 As Double

                    If Tr.ReverseXAxis = False Then
                        fraz = 1
                        fraz2 = Tr.Xmin
                    Else
                        fraz = -1
                        fraz2 = Tr.Xmax
                    End If
                    If Tr.DrawCurve = False Then
                        fraz1 = 1
                        fraz3 = Tr.Ymin
                    Else
                        fraz1 = -1
                        fraz3 = Tr.Ymax
                    End If

                    pDim.Width = 4
                    xx1 = UX + (Me.StartX() - fraz2) * fraz * USF
                    yy1 = UY + (Me.StartZ() - fraz3) * fraz1 * USFX

                    pDim.Color = dimensionColor
                    If IsActive(j) = False Then
                        pDim.Color = Color.DimGray
                        pb.Color = Color.DimGray
                    End If

                    If doTransparent = True Then
                        pDim.Color = Color.FromArgb(alpha, pDim.Color.R, pDim.Color.G, pDim.Color.B)
                        pb.Color = Color.FromArgb(alpha, pb.Color.R, pb.Color.G, pb.Color.B)
                    End If
                    Dim dy, hx As Double
                    Dim yi1(1), yi2(1), yi3(1), yi4(1) As Double

                    yi1(0) = Me.StartX()
                    yi2(0) = Me.StartZ()
                    ' The load is resolved into components perpendicular to the member, and the
                    ' same values are used at both ends. With q = 10 and Angle 0, yi3 = 0 and yi4
                    ' = −10.
                    yi3(0) = -Me.MySupport.LiveLoads(j) * Math.Sin(ToRadians(Angle))
                    yi4(0) = -Me.MySupport.LiveLoads(j) * Math.Cos(ToRadians(Angle))
                    yi1(1) = Me.EndX()
                    yi2(1) = Me.EndZ()
                    yi4(1) = yi4(0)
                    yi3(1) = yi3(0)

                    xx2 = UX + (yi1(0) - fraz2) * fraz * USF
                    yy2 = UY + (yi2(0) - fraz3) * fraz1 * USFX

                    xx4 = xx2
                    yy4 = yy2

                    If IsActive(j) Then
                        pDim.Color = dimensionColor
                        pDim.Width = 11
                        pDim.DashStyle = Drawing2D.DashStyle.Solid
                    Else
                        pDim.Color = Color.DimGray
                        pDim.Width = 4
                        pDim.DashStyle = Drawing2D.DashStyle.Dash
                    End If

                    If doTransparent = True Then
                        pDim.Color = Color.FromArgb(alpha, pDim.Color.R, pDim.Color.G, pDim.Color.B)
                    End If

                    ' Each pass draws an arrow at one end and links it to the previous end. On the
                    ' first pass the links have zero length. On the second pass they draw the top
                    ' line joining the two arrow tails and the base line joining the two ends,
                    ' closing the load band.
                    For ll = 0 To 1

                        xx1 = UX + (yi1(ll) - fraz2) * fraz * USF
                        yy1 = UY + (yi2(ll) - fraz3) * fraz1 * USFX
                        xx3 = xx1 - yi3(ll) * kx
                        yy3 = yy1 - yi4(ll) * kx

                        ' yi3 / yi4 equals tan(Angle), so hx is the member angle folded into
                        ' −90..90 degrees. When yi4 is zero the division gives infinity and Atan
                        ' returns π/2.
                        hx = Math.Atan(yi3(ll) / yi4(ll))
                        ' dy is the load magnitude, so q = −10 gives an arrow 10 × kx pixels long.
                        dy = Math.Round(((yi3(ll) ^ 2) + (yi4(ll) ^ 2)) ^ 0.5, 3)

                        GraphDrawing2.DrawLeader(g, xx1, yy1, dy * kx, Math.PI - hx, Dimension, 0, Me.MySupport.LiveLoads(j), pDim, Font)
                        g.DrawLine(pDim, xx3, yy3, xx2, yy2)
                        g.DrawLine(pDim, xx1, yy1, xx4, yy4)
                        xx2 = xx3
                        yy2 = yy3

                        xx4 = xx1
                        yy4 = yy1

                    Next

                    ' Intermediate arrows are added only for a horizontal member whose ends share
                    ' one elevation.
                    If yi3(0) = 0 And yi3(1) = 0 Then
                        If yi2(0) = yi2(1) And yi4(0) = yi4(1) Then

                            ll = 0
                            xx3 = UX + (yi1(ll) - fraz2) * fraz * USF
                            yy3 = UY + (yi2(ll) - fraz3) * fraz1 * USFX
                            hx = Math.Atan(yi3(ll) / yi4(ll))
                            xx2 = UX + (yi1(1) - fraz2) * fraz * USF
                            yy1 = yy3
                            dy = Math.Round(((yi3(0) ^ 2) + (yi4(0) ^ 2)) ^ 0.5, 3)

                            ' Arrows are spaced 54 px apart, leaving 54 px clear at each end. From
                            ' 100 to 300 they fall at 154, 208 and 262. If the end lies left of
                            ' the start, the positive step means none are drawn.
                            For xx1 = xx3 + 54 To xx2 - 54 Step 54
                                GraphDrawing2.DrawLeader(g, xx1, yy1, dy * kx, Math.PI - hx, Dimension, 0, "", pDim, Font)
                            Next

                        End If
                    End If
                End If
            End If

        End Sub

        ''' <summary>
        ''' Serializes the list under a "SupportElements" root into a string with tab indentation.
        ''' Any exception returns an empty string instead of partial XML.
        ''' </summary>
        Shared Function writeElementsToXMLString(ByRef f1 As List(Of SupportElement)) As String

            Dim str As New System.Text.StringBuilder
            Try
                Dim x2 As New XmlWriterSettings
                x2.Indent = True
                x2.IndentChars = ControlChars.Tab
                x2.Encoding = New System.Text.UTF8Encoding
                Dim writer As XmlWriter = XmlWriter.Create(str, x2)
                WriteElementsToXML(writer, f1, "SupportElements")
                writer.Flush()
                writer.Close()

            Catch ex As Exception
                Return ""
            End Try

            Return str.ToString

        End Function
        ''' <summary>
        ''' Expects a document whose root is XMLSpec, containing a SupportElements child that holds
        ''' SupportElement nodes. Other nodes are skipped.
        ''' </summary>
        Shared Function readXMLString(ByRef S As String, ByRef f1 As List(Of SupportElement)) As Boolean

            ' The list is cleared first. On a parse failure the method returns False and keeps
            ' whatever elements were added before the exception.
            f1.Clear()

            Try

                Dim stringReader As XmlReader = XmlReader.Create(New StringReader(S))

                Dim doc As New XmlDocument

                doc.Load(stringReader)

                Dim x2 As XmlNodeList = doc.SelectNodes("XMLSpec")

                For Each X1 As XmlNode In x2

                    Select Case X1.LocalName
                        Case "SupportElements"
                            For Each x As XmlNode In X1.ChildNodes
                                Select Case x.LocalName
                                    Case "SupportElement"
                                        Dim fd As New SupportElement
                                        fd.ReadFromXML(x.ChildNodes)
                                        f1.Add(fd)
                                End Select
                            Next


                    End Select

                Next
                stringReader.Close()

            Catch ex As Exception
                Return False

            End Try

            Return True

        End Function
        ''' <summary>
        ''' Writes a wrapper element with a count attribute, then each element with its zero-based
        ''' position as its _ID.
        ''' </summary>
        Shared Sub WriteElementsToXML(ByRef x1 As XmlWriter, ByRef f As List(Of SupportElement), Optional ByVal Name As String = "SupportElements")

            x1.WriteStartElement(Name)
            x1.WriteAttributeString("count", f.Count)
            Dim i = -1
            For Each f0 As SupportElement In f

                i += 1
                f0.WriteToXML(x1, i)

            Next
            x1.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Writes this element as a SupportElement node
        ''' </summary>
        ''' <param name="x"></param>
        ''' <param name="ID"></param>
        ''' <remarks></remarks>
        Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)

            ' The XML element names must match the cases in ReadFromXML. ConnectEndItemTag is
            ' stored as "ConnectionItemTag" and Spacing as "Length", so renaming either side
            ' breaks round-tripping.
            x.WriteStartElement("SupportElement")
            x.WriteAttributeString("_ID", ID)

            x.WriteElementString("Name", Name)
            x.WriteElementString("_type", Type)
            x.WriteElementString("Tag", Tag)
            x.WriteElementString("SectionIndex", SectionIndex)
            x.WriteElementString("ConnectStartItemTag", ConnectStartItemTag)
            x.WriteElementString("ConnectionItemTag", ConnectEndItemTag)
            x.WriteElementString("Lfree", Lfree)
            x.WriteElementString("Lfix", Lfix)
            x.WriteElementString("LOff1", LOff1)
            x.WriteElementString("LOff2", LOff2)
            x.WriteElementString("ConnectionTypeStart", ConnectionTypeStart)
            x.WriteElementString("ConnectionTypeEnd", ConnectionTypeEnd)

            x.WriteElementString("Length", Spacing)
            x.WriteElementString("Angle", Angle)
            ' The nodes are written as x1/z1 and x2/z2 pairs, which ReadFromXML maps back to X and
            ' Z.
            XmlStore.WriteNode3ToXML(x, StartNode, "x1", "z1")
            XmlStore.WriteNode3ToXML(x, EndNode, "x2", "z2")
            x.WriteElementString("coupledTunneInstance", coupledTunneInstance)

            Dim ii As Integer = -1

            ' Stages are written in list order, and the reader appends them in document order,
            ' which preserves stage numbering.
            For Each Stage In StageInput
                ii += 1
                Stage.WriteToXML(x, ii)
            Next
            Footing.WriteToXML(x)
            ElementConnector.WriteListXML(x, MyConnections, "ElementConnector")

            ' The support record is written only when present. ReadFromXML falls back to
            ' rebuilding it from the stages.
            If MySupport IsNot Nothing Then MySupport.WriteToXML(x, "Supports", "Support")

            x.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Clears the target list and reads every SupportElement child, ignoring siblings with
        ''' other names.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef x1 As XmlNodeList, ByRef f As List(Of SupportElement))

            f.Clear()
            For Each x As XmlNode In x1

                Select Case x.LocalName
                    Case "SupportElement" 'used to read the content of a "SupportElement" node
                        Dim fd As New SupportElement
                        fd.ReadFromXML(x.ChildNodes)
                        f.Add(fd)

                End Select

            Next

        End Sub
        ''' <summary>
        ''' Fields absent from the XML keep their current values, except StageInput, which is
        ''' emptied first. Entries read for connectors are appended to MyConnections as it stands.
        ''' </summary>
        Sub ReadFromXML(ByRef x1 As XmlNodeList)

            StageInput.Clear()

            Dim l As Integer = -1

            For Each x As XmlNode In x1

                Select Case x.LocalName
                    Case "Name"
                        Name = x.InnerText
                    Case "_type"
                        Type = CInt(x.InnerText)
                    Case "Tag"
                        Tag = x.InnerText
                    Case "SectionIndex"
                        SectionIndex = CInt(x.InnerText)
                    Case "ConnectStartItemTag"
                        ConnectStartItemTag = x.InnerText
                    Case "ConnectionItemTag"
                        ConnectEndItemTag = x.InnerText
                    Case "Lfree"
                        Lfree = CDbl(x.InnerText)
                    Case "Lfix"
                        Lfix = CDbl(x.InnerText)
                    Case "LOff1"
                        LOff1 = CDbl(x.InnerText)
                    Case "LOff2"
                        LOff2 = CDbl(x.InnerText)
                    Case "ConnectionTypeStart"
                        ConnectionTypeStart = CInt(x.InnerText)
                    Case "ConnectionTypeEnd"
                        ConnectionTypeEnd = CInt(x.InnerText)

                    Case "Length"
                        Spacing = CDbl(x.InnerText)
                    ' Both a node element and the x1/z1/x2/z2 pairs are accepted. Whichever
                    ' appears later in the document wins for each coordinate.
                    Case "start_node"
                        XmlStore.ReadNodeFromXML(x, StartNode)
                    Case "End_node"
                        XmlStore.ReadNodeFromXML(x, EndNode)

                    Case "x1"
                        StartNode.X = CDbl(x.InnerText)
                    Case "z1"
                        StartNode.Z = CDbl(x.InnerText)
                    Case "x2"
                        EndNode.X = CDbl(x.InnerText)
                    Case "z2"
                        EndNode.Z = CDbl(x.InnerText)

                    Case "Angle"
                        Angle = CDbl(x.InnerText)
                    Case "coupledTunneInstance"
                        coupledTunneInstance = x.InnerText

                    ' Each Stage node appends one stage, so the stage count equals the number of
                    ' Stage nodes.
                    Case "Stage"
                        Dim fd As New SupportElementStageParameters
                        fd.ReadFromXML(x.ChildNodes)
                        StageInput.Add(fd)

                    Case "Footing"
                        Footing = New FootingModule.FootingPile
                        Footing.ReadFromXML(x)

                    Case "Supports"
                        MySupport = New SoilReinforcement.Support
                        MySupport.ReadXML(x.ChildNodes)
                        ' l records the stage upper bound stored in the support record; it stays
                        ' −1 when no Supports node is present.
                        l = MySupport.IsActive.GetUpperBound(0)

                    Case "ElementConnector"
                        ElementConnector.ReadXMLList(x.ChildNodes, MyConnections)

                End Select

            Next

            'Match l to StageInput.count
            Dim i = StageInput.Count - 1
            'Make sure the pile input arrays match the support stage count
            ResetPileActiveStages()

            ' MySupport is rebuilt when its stage count disagrees with StageInput. For example,
            ' five Stage nodes against a support sized for four gives i = 4 and l = 3, so
            ' SetSupport runs. With no stages and no Supports node, both are −1 and nothing is
            ' rebuilt.
            If i <> l Then SetSupport() 'create the Me.MySupport to match the number of stages in StageInput

        End Sub
        ''' <summary>
        ''' Opens the support edit form for this element and applies the result. Fields are pushed
        ''' into MySupport so the form shows them, and read back only when GetValues returns True.
        ''' After that, this element's end nodes and the elements attached to it are recomputed.
        ''' </summary>
        Public Sub HandleFormLaunch(ByRef SelG As Integer, ByRef SelS As Integer, ByRef nn As Boolean, ByRef f As SummaryTableBuilder.DesignSection, Optional ByVal ForceList As Boolean = False)

            Select Case Type

                Case TypeTieback

                    ' WallIndexEnd is set to −1 before the form opens in every branch.
                    MySupport.Spacing = Spacing             'the form shows the support
                    MySupport.Angle = Angle                 'so it must match the key parameters
                    MySupport.Lfree = Lfree
                    MySupport.Lfix = Lfix
                    MySupport.Index = SectionIndex
                    MySupport.Elevation = StartZ()
                    MySupport.BaseOffset = StartX()
                    MySupport.WallIndexEnd = -1

                    Dim f1 As Double = MySupport.BaseOffset
                    Dim js As Object = MySupport
                    Dim onExcavationLine As Boolean = False
                    Dim txtExtra As String = "Offset from connected item="
                    Dim fraz, fraz3 As Double
                    Dim fraz1 As Boolean

                    ' For a start on an excavation support, fraz and fraz3 are the smaller and
                    ' larger X of that support's free length. fraz1 flags the range, and the form
                    ' receives all three as the allowed span.
                    If ConnectStartItemTag.StartsWith("excav_") Then
                        onExcavationLine = True
                        Dim S1 As SoilReinforcement.Support = f.CalculationOptions.ReturnSupportFromTag(f, ConnectStartItemTag)
                        txtExtra = "Coordinate of connected item=" & Math.Round(S1.BaseOffset, 3)
                        fraz = Math.Min(S1.BaseOffset, S1.BaseOffset - S1.Lfree * Math.Cos(ToRadians(S1.Angle)))
                        fraz3 = Math.Max(S1.BaseOffset, S1.BaseOffset - S1.Lfree * Math.Cos(ToRadians(S1.Angle)))
                        fraz1 = True
                    End If

                    ' Stage prestress is pushed into MySupport before the form and copied back
                    ' afterwards, so edits made in the form reach StageInput.
                    For i = 0 To StageInput.Count - 1
                        MySupport.IsPrestressed(i) = StageInput(i).IsPrestressed
                        MySupport.Prestress(i) = StageInput(i).Prestress
                    Next

                    Dim CreateSup As New HelixPile.FRM_ModSupport(js, SelS, SelG, nn, onExcavationLine, fraz, fraz3, fraz1, True, txtExtra)

                    If CreateSup.GetValues = True Then

                        Spacing = MySupport.Spacing
                        Angle = MySupport.Angle
                        Lfree = MySupport.Lfree
                        Lfix = MySupport.Lfix
                        SectionIndex = MySupport.Index
                        StartNode.Z = MySupport.Elevation
                        StartNode.X = MySupport.BaseOffset

                        ' LOff1 shifts by the same amount the form moved the start. A start moved
                        ' from X 2.0 to 2.5 adds 0.5.
                        LOff1 += StartX() - f1

                        If onExcavationLine = True Then
                            Dim Ss1 As SoilReinforcement.Support = f.CalculationOptions.ReturnSupportFromTag(f, ConnectStartItemTag)
                            ' On an excavation line LOff1 is replaced by a signed horizontal
                            ' distance. With base 10, StartX 8 and angle 15 degrees it is +2; at
                            ' 165 degrees it is −2.
                            If Ss1 IsNot Nothing Then LOff1 = (Ss1.BaseOffset - StartX()) * Math.Cos(ToRadians(Ss1.Angle)) / Math.Abs(Math.Cos(ToRadians(Ss1.Angle)))
                        End If

                        For i = 0 To StageInput.Count - 1
                            StageInput(i).IsPrestressed = MySupport.IsPrestressed(i)
                            StageInput(i).Prestress = MySupport.Prestress(i)
                        Next
                        CheckCoordinatesConnectedElements(Tag, f, Nothing)


                    End If


                ' Rakers and slabs can also attach at either end to another SupportElement, so the
                ' connection text shown in the form gathers both ends.
                Case TypeRaker, TypeSlab
                    MySupport.Spacing = Spacing
                    MySupport.Angle = Angle
                    MySupport.Lfree = Lfree
                    MySupport.Lfix = Lfix
                    MySupport.Index = SectionIndex
                    MySupport.Elevation = StartZ()
                    MySupport.BaseOffset = StartX()
                    MySupport.WallIndexEnd = -1

                    Dim f1 As Double = MySupport.BaseOffset
                    Dim js As Object = MySupport
                    Dim onExcavationLine As Boolean = False
                    Dim txtExtra As String = "Offset from connected item="
                    Dim fraz, fraz3 As Double
                    Dim fraz1 As Boolean
                    Dim S1 As SupportElement = Nothing
                    Dim S2 As SupportElement = Nothing

                    If ConnectStartItemTag.StartsWith("excav_") Then
                        onExcavationLine = True
                        Dim SupStart As SoilReinforcement.Support = f.CalculationOptions.ReturnSupportFromTag(f, ConnectStartItemTag)
                        txtExtra = "Coordinate of connected item=" & Math.Round(SupStart.BaseOffset, 3)
                        fraz = Math.Min(SupStart.BaseOffset, SupStart.BaseOffset - SupStart.Lfree * Math.Cos(ToRadians(SupStart.Angle)))
                        fraz3 = Math.Max(SupStart.BaseOffset, SupStart.BaseOffset - SupStart.Lfree * Math.Cos(ToRadians(SupStart.Angle)))
                        fraz1 = True
                    End If
                    If ConnectStartItemTag.StartsWith("suppelm_") Then
                        onExcavationLine = True
                        S1 = f.CalculationOptions.ReturnSupportElementFromTag(f, ConnectStartItemTag)
                        txtExtra = "Connected to item=" & S1.Name
                        fraz = Math.Min(S1.StartX(), S1.EndX())
                        fraz3 = Math.Max(S1.StartX(), S1.EndX())
                        fraz1 = True
                    End If
                    If ConnectEndItemTag.StartsWith("suppelm_") Then
                        S2 = f.CalculationOptions.ReturnSupportElementFromTag(f, ConnectEndItemTag)
                        txtExtra &= ", Connected to item=" & S2.Name
                    End If
                    If ConnectEndItemTag.StartsWith("excav_") Then
                        Dim Ss2 As SoilReinforcement.Support = f.CalculationOptions.ReturnSupportFromTag(f, ConnectEndItemTag)
                        txtExtra &= ", Coordinate of connected item=" & Math.Round(Ss2.Elevation, 3)
                    End If

                    ' The end position before editing is kept so that elements gripping this one
                    ' can slide by the same distance in CheckCoordinates.
                    Dim PreviousEnd As New SlabReinforcement.SlabPoint With {.X = EndX(), .Z = EndZ()}

                    Dim CreateSup As New HelixPile.FRM_ModSupport(js, SelS, SelG, nn, onExcavationLine, fraz, fraz3, fraz1, False, txtExtra)

                    If CreateSup.GetValues = True Then

                        Spacing = MySupport.Spacing
                        Angle = MySupport.Angle
                        Lfree = MySupport.Lfree
                        Lfix = MySupport.Lfix
                        SectionIndex = MySupport.Index
                        StartNode.Z = MySupport.Elevation
                        StartNode.X = MySupport.BaseOffset

                        Dim deltaLoff1 As Double = StartX() - f1 'change wall offset

                        LOff1 += deltaLoff1

                        If ConnectStartItemTag.StartsWith("suppelm_") Then
                            Dim v As NodeTools.Node = Nothing
                            ' The start is projected along this member's angle onto the connected
                            ' element's segment. The intersection's Y is taken as the elevation.
                            If GeometryHelpers.VectorLineSegmentIntersect(StartNode, ToRadians(Angle), S1.StartNode, S1.EndNode, v, False) Then
                                StartNode.Z = v.Y
                                StartNode.X = v.X
                            End If
                        End If
                        ' An end on an excavation support keeps its elevation, and Lfree is
                        ' recomputed to span the vertical gap. With StartZ 10, EndZ 6 and Angle
                        ' 30, Lfree = 4 / 0.5 = 8 and EndX = StartX − 6.928. LOff2 follows the
                        ' start shift.
                        If ConnectEndItemTag.StartsWith("excav_") Then      'we set Lfree now so we carry that
                            Me.Lfree = Math.Abs(StartZ() - EndZ()) / Math.Abs(Math.Sin(ToRadians(Me.Angle)))
                            EndNode.X = Math.Round(StartX() - Me.Lfree * Math.Cos(ToRadians(Me.Angle)), 6)
                            MySupport.Lfree = Me.Lfree
                            LOff2 += deltaLoff1
                        End If
                        ' If the member meets the target element, its end snaps there and Lfree
                        ' and Angle are recomputed from the two nodes. Otherwise the end is placed
                        ' along the current angle and keeps Lfree.
                        If ConnectEndItemTag.StartsWith("suppelm_") Then
                            Dim v As NodeTools.Node = Nothing
                            If GeometryHelpers.VectorLineSegmentIntersect(StartNode, ToRadians(Angle), S2.StartNode, S2.EndNode, v, False) Then
                                EndNode.Z = v.Y
                                EndNode.X = v.X
                                Me.Lfree = Math.Sqrt((StartX() - EndX()) ^ 2 + (StartZ() - EndZ()) ^ 2)
                                Me.LOff2 = GeometryHelpers.Node_DistancePlan(Me.EndNode, v)
                                Angle = GeometryHelpers.FindAnglefromX(Me.StartNode, Me.EndNode)
                                Me.MySupport.Angle = Angle
                            Else
                                EndNode.X = Math.Round(StartX() - Me.Lfree * Math.Cos(ToRadians(Me.Angle)), 6)
                            End If

                            MySupport.Lfree = Me.Lfree
                        End If

                        ' CheckCoordinates runs here only when no end tag exists. The attached
                        ' elements are updated in every case, using the saved previous end.
                        If Me.ConnectEndItemTag = "" Then CheckCoordinates(f, Nothing)
                        CheckCoordinatesConnectedElements(Tag, f, PreviousEnd) 'because we have computed the new coordinates

                        If ForceList = True Then CheckCoordinates3D(CountryLookup.Project3D)

                    End If

                ' For piles, the form edits the Footing element directly, so the values are read
                ' back from it rather than from MySupport.
                Case TypePile

                    MySupport.Spacing = Spacing
                    MySupport.Angle = Angle
                    MySupport.Lfree = Lfree
                    MySupport.Lfix = Lfix
                    MySupport.Index = SectionIndex
                    MySupport.Elevation = StartZ()
                    MySupport.BaseOffset = StartX()
                    MySupport.WallIndexEnd = -1
                    MySupport.WallIndexEnd = -1

                    Dim f1 As Double = Footing.Element.X()

                    Dim onExcavationLine As Boolean = False

                    If ConnectStartItemTag.StartsWith("excav_") Then
                        onExcavationLine = True
                    End If

                    ' Values are read back from the Footing element only when it is helical; a
                    ' non-helical pile leaves the element's fields unchanged.
                    If Footing.Element.IsHelical() Then

                        Me.Angle = Footing.Element.Angle()          'has been fetched in the form: need to feed the properties
                        Me.Lfree = Footing.Element.Lfree()
                        Me.Lfix = Footing.Element.Lfix()
                        Me.SectionIndex = MySupport.Index
                        StartNode.Z = Footing.Element.Z()
                        StartNode.X = Footing.Element.X()

                        'Now compute the change in LOff
                        If ForceList = False Then
                            ' Only a start of connection type 34 on a slab element changes the
                            ' start here. The elevation becomes the slab's elevation plus sin(slab
                            ' angle) × LOff1; elevation 5, angle 10 degrees and LOff1 2 give
                            ' 5.347. Type 33 takes no action.
                            Select Case ConnectionTypeStart
                                Case Is > 0
                                    Select Case ConnectionTypeStart
                                        Case 33
                                        Case 34


                                            Dim S As SupportElement = ReturnFromTag(f.Surcharges2, ConnectStartItemTag)
                                            If S IsNot Nothing Then
                                                Select Case S.Type
                                                    Case TypeSlab
                                                        Dim DeltaZtieback = S.MySupport.Elevation + Math.Sin(ToRadians(S.Angle)) * LOff1
                                                        StartNode.Z = DeltaZtieback
                                                        Me.Footing.Element.MyPile.Z = DeltaZtieback
                                                End Select

                                            End If

                                    End Select
                            End Select
                        End If

                        ' The end is placed at the full length Lfree + Lfix from the start,
                        ' rounded to six decimals. A 10-unit pile at 90 degrees from (0, 0) ends
                        ' at (0, −10).
                        EndNode.X = Math.Round(StartX() - (Me.Lfree + Me.Lfix) * Math.Cos(ToRadians(Angle)), 6)
                        EndNode.Z = Math.Round(StartZ() - (Me.Lfree + Me.Lfix) * Math.Sin(ToRadians(Angle)), 6)

                        Dim deltaLoff1 As Double = StartX() - f1
                        LOff1 += deltaLoff1

                        If ForceList = False Then
                            ' RecheckLoffset1 replaces the shifted LOff1 with the distance to the
                            ' connected item for types 33 and 34. The excavation-line rule below
                            ' can override it again.
                            RecheckLoffset1(f, Nothing)
                        End If

                        If onExcavationLine = True Then
                            Dim Ss1 As SoilReinforcement.Support = f.CalculationOptions.ReturnSupportFromTag(f, ConnectStartItemTag)
                            If Ss1 IsNot Nothing Then LOff1 = (Ss1.BaseOffset - StartX()) * Math.Cos(ToRadians(Ss1.Angle)) / Math.Abs(Math.Cos(ToRadians(Ss1.Angle)))
                        End If

                        CheckCoordinatesConnectedElements(Tag, f, Nothing)
                        If ForceList = True Then CheckCoordinates3D(CountryLookup.Project3D)
                        ' This refreshes the detailed sections for every excavation in the
                        ' project, not only this pile's.
                        SupportGroupUtils.SupportGroup.ResetDetailedSection(CountryLookup.Project3D.Excavations, CountryLookup.Project3D)

                    End If

            End Select

        End Sub
        ''' <summary>
        ''' Places this element's ends from the items they are tagged to, then mirrors the start
        ''' into MySupport and the pile. A Nothing design section or a missing target leaves that
        ''' end where it is.
        ''' </summary>
        Public Sub CheckCoordinates(ByRef f As SummaryTableBuilder.DesignSection, Optional ByVal PreviousEnd As SlabReinforcement.SlabPoint = Nothing)

            Select Case ConnectionTypeStart
                Case 33     'whole element connected to a connection point

                    If f Is Nothing = False Then
                        Dim SSU As SoilReinforcement.Support = f.CalculationOptions.ReturnSupportFromTag(f, ConnectStartItemTag)
                        If SSU Is Nothing = False Then
                            ' The start sits LOff1 back along the support's angle from its base.
                            ' Base (10, 5), angle 0 and LOff1 2 give a start at (8, 5).
                            StartNode.X = SSU.BaseOffset - Me.LOff1 * Math.Cos(ToRadians(SSU.Angle))
                            StartNode.Z = SSU.Elevation - Me.LOff1 * Math.Sin(ToRadians(SSU.Angle))

                            Me.MySupport.BaseOffset = StartX()
                            Me.MySupport.Elevation = StartZ()
                            Me.Footing.Element.MyPile.X = StartX()
                            Me.Footing.Element.MyPile.Z = StartZ()

                            Me.Lfree = MySupport.Lfree

                        End If
                    End If

                Case 34                   'connected to another support element

                    If f Is Nothing = False Then
                        Dim SSU As SupportElement = f.CalculationOptions.ReturnSupportElementFromTag(f, ConnectStartItemTag)
                        If SSU Is Nothing = False Then
                            ' The start is measured from the other element's start node along that
                            ' element's angle.
                            StartNode.X = SSU.StartX() - Me.LOff1 * Math.Cos(ToRadians(SSU.Angle))
                            StartNode.Z = SSU.StartZ() - Me.LOff1 * Math.Sin(ToRadians(SSU.Angle))

                            Me.MySupport.BaseOffset = StartX()
                            Me.MySupport.Elevation = StartZ()
                            Me.Footing.Element.MyPile.X = StartX()
                            Me.Footing.Element.MyPile.Z = StartZ()

                            Me.Lfree = MySupport.Lfree
                        End If
                    End If
            End Select

            Select Case ConnectionTypeEnd
                Case 33
                    If f Is Nothing = False Then
                        Dim SSU As SoilReinforcement.Support = f.CalculationOptions.ReturnSupportFromTag(f, ConnectEndItemTag)
                        If SSU Is Nothing = False Then
                            ' Lfree becomes the straight span between the nodes. The angle
                            ' returned by FindAnglefromX is converted from radians to degrees and
                            ' shifted by 180.
                            EndNode.X = SSU.BaseOffset - Me.LOff2 * Math.Cos(ToRadians(SSU.Angle))
                            EndNode.Z = SSU.Elevation - Me.LOff2 * Math.Sin(ToRadians(SSU.Angle))

                            Me.MySupport.Lfree = Math.Sqrt((EndX() - StartX()) ^ 2 + (EndZ() - StartZ()) ^ 2)
                            Me.Lfree = Me.MySupport.Lfree

                            Angle = GeometryHelpers.FindAnglefromX(Me.EndX(), Me.EndZ(), Me.StartX(), Me.StartZ()) * 180 / Math.PI - 180



                        End If
                    End If
                Case 34                    'connection point is to another support element

                    If f Is Nothing = False Then
                        Dim Sjk As SupportElement = f.CalculationOptions.ReturnSupportElementFromTag(f, ConnectEndItemTag)
                        If Sjk Is Nothing = False Then
                            ' Without a previous end, the end lies LOff2 forward from the target's
                            ' start along its angle. Note the plus sign here, against the minus
                            ' used for starts.
                            If PreviousEnd Is Nothing Then
                                EndNode.X = Sjk.StartX() + LOff2 * Math.Cos(ToRadians(Sjk.Angle))
                                EndNode.Z = Sjk.StartZ() + LOff2 * Math.Sin(ToRadians(Sjk.Angle))

                            Else
                                ' With a previous end, the distance this element has moved
                                ' (onGrip) is re-applied from the target's end node along the
                                ' target's angle. When the fetched element's Tag matches the end
                                ' tag, the grip is measured from this element's end to the
                                ' previous end; otherwise it is measured from this element's
                                ' start. LOff2 is then re-derived from the target's start.
                                If Sjk.Tag = ConnectEndItemTag Then
                                    Dim onGrip As Double = Math.Sqrt((EndX() - PreviousEnd.X) ^ 2 + (EndZ() - PreviousEnd.Z) ^ 2)
                                    EndNode.X = Sjk.EndX() + onGrip * Math.Cos(ToRadians(Sjk.Angle))
                                    EndNode.Z = Sjk.EndZ() + onGrip * Math.Sin(ToRadians(Sjk.Angle))
                                    Me.LOff2 = Math.Sqrt((Sjk.StartX() - EndX()) ^ 2 + (Sjk.StartZ() - EndZ()) ^ 2)
                                Else
                                    Dim onGrip As Double = Math.Sqrt((StartX() - PreviousEnd.X) ^ 2 + (StartZ() - PreviousEnd.Z) ^ 2)
                                    EndNode.X = Sjk.EndX() + onGrip * Math.Cos(ToRadians(Sjk.Angle))
                                    EndNode.Z = Sjk.EndZ() + onGrip * Math.Sin(ToRadians(Sjk.Angle))
                                    Me.LOff2 = Math.Sqrt((Sjk.StartX() - EndX()) ^ 2 + (Sjk.StartZ() - EndZ()) ^ 2)

                                End If
                            End If

                            Me.MySupport.Lfree = Math.Sqrt((EndX() - StartX()) ^ 2 + (EndZ() - StartZ()) ^ 2)
                            Me.Lfree = Me.MySupport.Lfree
                            ' A member spanning between two elements is treated as entirely free
                            ' length, so Lfix is zeroed in both places.
                            Me.Lfix = 0
                            Me.MySupport.Lfix = 0
                            Angle = GeometryHelpers.FindAnglefromX(Me.EndX(), Me.EndZ(), Me.StartX(), Me.StartZ()) * 180 / Math.PI - 180

                        End If


                    End If

                ' An unconnected end lies Lfree + Lfix along MySupport.Angle, not this element's
                ' Angle. From (0, 10) with length 12 at 30 degrees, it lands at (−10.392305, 4).
                Case Else
                    EndNode.X = StartX() - Math.Round((Lfree + Lfix) * Math.Cos(ToRadians(MySupport.Angle)), 6)
                    EndNode.Z = StartZ() - Math.Round((Lfree + Lfix) * Math.Sin(ToRadians(MySupport.Angle)), 6)


            End Select

        End Sub
        ''' <summary>
        ''' Recomputes LOff1 as the unsigned straight-line distance from the anchor point to this
        ''' element's start. Base (10, 5) and start (8, 5) give 2. A missing target sets it to 0,
        ''' and a Nothing section leaves it unchanged.
        ''' </summary>
        Public Sub RecheckLoffset1(ByRef f As SummaryTableBuilder.DesignSection, Optional ByVal PreviousEnd As SlabReinforcement.SlabPoint = Nothing)

            Select Case ConnectionTypeStart
                Case 33     'whole element connected to a connection point

                    If f Is Nothing = False Then
                        Dim SSU As SoilReinforcement.Support = f.CalculationOptions.ReturnSupportFromTag(f, ConnectStartItemTag)
                        If SSU Is Nothing = False Then
                            Dim d1 As Double = StartX()

                            LOff1 = Math.Sqrt((SSU.BaseOffset - d1) ^ 2 + (SSU.Elevation - StartZ()) ^ 2)
                        Else
                            LOff1 = 0.0

                        End If
                    End If

                Case 34                   'connected to another support element
                    If f Is Nothing = False Then
                        Dim SSU As SupportElement = f.CalculationOptions.ReturnSupportElementFromTag(f, ConnectStartItemTag)
                        If SSU Is Nothing = False Then
                            Dim d1 As Double = StartX()

                            LOff1 = Math.Sqrt((SSU.StartX() - d1) ^ 2 + (SSU.StartZ() - StartZ()) ^ 2)

                        Else
                            LOff1 = 0.0

                        End If
                    End If
            End Select

        End Sub
        ''' <summary>
        ''' The 3D counterpart of CheckCoordinates. It positions the start and then the end from
        ''' slabs, piles, walers or struts according to the connection type codes.
        ''' </summary>
        Public Sub CheckCoordinates3D(ByRef f As CountryLookup.ProjectModel)

            Select Case ConnectionTypeStart
                Case 871, 38

                    ' A slab connection sets only the start elevation, to the slab's centre
                    ' elevation over the topography. It is then mirrored into the support or pile
                    ' according to Type.
                    Dim R As SlabHelpers.Slab = SlabHelpers.Slab.ReturnFromTag(f.DesignSectionLinks, ConnectStartItemTag)
                    If R IsNot Nothing Then
                        StartNode.Z = R.GetCenterElevation(f.TopoSurfaces, f)
                    End If

                    Select Case Type
                        Case TypeTieback
                            If MySupport IsNot Nothing Then
                                MySupport.Elevation = StartNode.Z
                            End If

                        Case TypePile
                            If Footing.Element IsNot Nothing Then
                                Footing.Element.MyPile.Z = StartNode.Z
                            End If

                        Case TypeRaker
                            If MySupport IsNot Nothing Then
                                MySupport.Elevation = StartNode.Z
                            End If

                    End Select

                Case -1

                    Select Case Type
                        Case TypePile

                            ' An unconnected pile takes its start from the pile's own X, Y and Z.
                            If Footing.Element IsNot Nothing Then

                                StartNode.Z = Footing.Element.MyPile.Z
                                StartNode.X = Footing.Element.MyPile.X
                                StartNode.Y = Footing.Element.MyPile.Y

                            End If

                            If MyConnections.Count > 0 Then

                                Dim M = MyConnections(0)

                                ' When the first connector targets type 468, the pile is moved to
                                ' the point LOff1 along that strut.
                                If M.TargetType = 468 Then

                                    Dim FaceOfbeam As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(f.Struts, M.TargetTag)
                                    If FaceOfbeam IsNot Nothing Then
                                        Dim v As NodeTools.Node = FaceOfbeam.ReturnNodeFromStartOffset(LOff1, f)

                                        If v IsNot Nothing Then

                                            ' The higher of the two elevations is kept, so a strut
                                            ' point at Z 3 under a pile at Z 4 leaves Z at 4.
                                            Footing.Element.MyPile.Z = Math.Max(v.Z, Footing.Element.MyPile.Z)
                                            Footing.Element.MyPile.X = v.X
                                            Footing.Element.MyPile.Y = v.Y

                                            StartNode.Z = Footing.Element.MyPile.Z
                                            StartNode.X = Footing.Element.MyPile.X
                                            StartNode.Y = Footing.Element.MyPile.Y

                                        End If

                                    End If

                                End If

                            End If
                    End Select

                Case 40

                    ' The start elevation is first set from the waler. When the waler returns a
                    ' node at LOff1 along its axis, that node replaces the whole start, including
                    ' Z.
                    Dim R As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(f.Walers, ConnectStartItemTag)
                    If R IsNot Nothing Then
                        StartNode.Z = R.Elevation

                        Dim v As NodeTools.Node = R.GetNodeAlongAxis(LOff1, f, False)

                        If v IsNot Nothing Then
                            StartNode = v.Clone(False)
                        End If
                    End If

                Case 41

                    Dim FaceOfbeam As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(f.Struts, ConnectStartItemTag)
                    If FaceOfbeam IsNot Nothing Then
                        Dim v As NodeTools.Node = FaceOfbeam.GetNodeAlongAxis(LOff1, f, False)

                        If v IsNot Nothing Then StartNode = v.Clone(False)
                    End If

            End Select

            Select Case ConnectionTypeEnd
                Case 871, 38
                    Dim R As SlabHelpers.Slab = SlabHelpers.Slab.ReturnFromTag(f.DesignSectionLinks, ConnectEndItemTag)
                    If R IsNot Nothing Then
                        EndNode.Z = R.GetCenterElevation(f.TopoSurfaces, f)

                        If Me.Type = TypeRaker Then

                            ' For a raker ending on a slab, Lfree is taken as the elevation drop
                            ' times sin(angle), rounded to six decimals. The end's X and Y are
                            ' then set from Lfree and the plan angle.
                            Dim Lfree As Double = Math.Round((Me.StartNode.Z - Me.EndNode.Z) * Math.Sin(ToRadians(MySupport.Angle)), 6)

                            MySupport.Lfree = Lfree

                            If Math.Round(Math.Abs(ToRadians(MySupport.Angle)), 4) = Math.PI / 2 Then Exit Sub

                            EndNode.X = StartNode.X + Lfree * Math.Cos(ToRadians(MySupport.Angle)) * Math.Cos(ToRadians(PlaneAngle))
                            EndNode.Y = StartNode.Y + Lfree * Math.Cos(ToRadians(MySupport.Angle)) * Math.Sin(ToRadians(PlaneAngle))

                        End If

                    End If

                ' An unconnected tieback or pile end is projected in 3D. Footing.localROT gives
                ' the plan direction and the footing element's angle gives the inclination. With
                ' localROT 0, angle 0 and length 10, the end lies at X + 10.
                Case -1

                    Select Case Type
                        Case TypeTieback
                            EndNode.X = StartNode.X + Math.Cos(ToRadians(Footing.localROT)) * (Lfree + Lfix) * Math.Cos(ToRadians(Footing.Element.Angle()))
                            EndNode.Y = StartNode.Y + Math.Sin(ToRadians(Footing.localROT)) * (Lfree + Lfix) * Math.Cos(ToRadians(Footing.Element.Angle()))
                            EndNode.Z = StartNode.Z - (Lfree + Lfix) * Math.Sin(ToRadians(Footing.Element.Angle()))
                        Case TypePile
                            EndNode.X = StartNode.X + Math.Cos(ToRadians(Footing.localROT)) * (Lfree + Lfix) * Math.Cos(ToRadians(Footing.Element.Angle()))
                            EndNode.Y = StartNode.Y + Math.Sin(ToRadians(Footing.localROT)) * (Lfree + Lfix) * Math.Cos(ToRadians(Footing.Element.Angle()))
                            EndNode.Z = StartNode.Z - (Lfree + Lfix) * Math.Sin(ToRadians(Footing.Element.Angle()))
                    End Select


                Case 40

                    Dim R As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(f.Walers, ConnectEndItemTag)
                    If R IsNot Nothing Then
                        EndNode.Z = R.Elevation

                        Dim v As NodeTools.Node = R.GetNodeAlongAxis(LOff2, f, False)

                        If v IsNot Nothing Then
                            EndNode = v.Clone(False)
                        End If
                    End If

                Case 41

                    Dim FaceOfbeam As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(f.Struts, ConnectEndItemTag)
                    If FaceOfbeam IsNot Nothing Then
                        Dim v As NodeTools.Node = FaceOfbeam.GetNodeAlongAxis(LOff2, f, False)

                        If v IsNot Nothing Then EndNode = v.Clone(False)

                    End If

            End Select

        End Sub
        ''' <summary>
        ''' Returns the list positions of elements whose start tag matches SelTag, ignoring case.
        ''' </summary>
        Public Shared Function ListOfAttachedTiedownElements(ByRef SP As List(Of SupportElement), ByRef SelTag As String) As List(Of Integer)

            ListOfAttachedTiedownElements = New List(Of Integer)

            Dim i As Integer = -1

            For Each TB In SP
                i += 1
                If TB.ConnectStartItemTag.ToUpper = SelTag.ToUpper Then
                    ListOfAttachedTiedownElements.Add(i)
                End If

            Next

        End Function
        Public Shared Function TotalPressureFromTiedownPrestress(ByRef Ai As Integer, ByRef DR As Double, ByRef SP As List(Of SupportElement), ByRef EleList As List(Of Integer), ByRef f1 As Double) As Double

            'returns: Total surface pressure applied to the element under consideration by the prestress of the listed tiebacks
            'Inputs:
            'EleList: List of tieback indexes in SP
            'f1 = Elevation of top of the element

            If EleList Is Nothing Then
                ' An empty list of indexes or an empty element list contributes no pressure.
                Return 0
            ElseIf EleList.Count = 0 Then
                Return 0
            ElseIf SP.Count = 0 Then
                Return 0
            Else

                Dim S As Double = 0.0
                For i1 = 0 To EleList.Count - 1
                    Dim SP1 As SupportElement = SP(EleList(i1))
                    If SP1.Type = SupportElement.TypeTieback Then
                        If SP1.StageInput(Ai).IsPrestressed = True Then
                            ' Only prestressed tiebacks at stage Ai whose vertical extent
                            ' straddles f1 count. f1 above the start, or at or below the end, is
                            ' skipped.
                            If f1 > SP1.StartZ() Then
                                Continue For
                            ElseIf f1 <= SP1.EndZ() Then
                                Continue For
                            Else
                                ' The head is the elevation at the end of the free length. Above
                                ' the head the full prestress per unit width applies; within the
                                ' fixed length it falls off linearly. With StartZ 10, Lfree 6 and
                                ' Angle 30 the head is 7; prestress 200, spacing 2 and DR 1 give
                                ' 100 at f1 = 8, and with Lfix 4 give (7 − 6) / 4 × 100 = 25 at f1
                                ' = 6.
                                Dim TieBackHead As Double = SP1.StartZ() - SP1.Lfree * Math.Sin(ToRadians(SP1.Angle))
                                If f1 >= TieBackHead Then
                                    S += SP1.StageInput(Ai).Prestress / (SP1.Spacing * DR)
                                ElseIf SP1.Lfix > 0 Then
                                    S += (TieBackHead - f1) / SP1.Lfix * SP1.StageInput(Ai).Prestress / (SP1.Spacing * DR)
                                End If
                            End If

                        End If

                    End If
                Next

                Return S

            End If

        End Function

        ''' <summary>
        ''' Updates only the elements whose type-34 start or end is tagged to Tag. CheckCoordinates
        ''' does not call back here, so elements attached to those elements are not moved by this
        ''' call.
        ''' </summary>
        Public Shared Sub CheckCoordinatesConnectedElements(ByRef Tag As String, ByRef f1 As SummaryTableBuilder.DesignSection, Optional ByVal PreviousEnd As SlabReinforcement.SlabPoint = Nothing)
            'PreviousEnd carries the previous end coordinates of the element that was modified

            For Each Tiex In f1.Surcharges2

                Dim Go As Boolean = False

                If Tiex.ConnectionTypeStart = 34 AndAlso Tiex.ConnectStartItemTag = Tag Then Go = True

                If Tiex.ConnectionTypeEnd = 34 AndAlso Tiex.ConnectEndItemTag = Tag Then Go = True

                If Go Then 'we do not want to cycle coordinate checking for everyone
                    Tiex.CheckCoordinates(f1, PreviousEnd)

                End If

            Next

        End Sub
        ''' <summary>
        ''' Copies stage k over stage i in all three stage stores. A failure in the support record
        ''' or the pile is ignored, leaving that store unchanged.
        ''' </summary>
        Public Sub CopyStage(ByRef k As Integer, ByRef i As Integer)

            StageInput(k).CopyTo(StageInput(i))

            Try
                MySupport.CopyStage(k, i)
            Catch ex As Exception

            End Try

            Try
                Footing.Element.CopyStage(k, i)
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' Appends a stage that copies stage vStart, or the last stage when vStart is negative or
        ''' out of range. With an empty list, the new stage keeps default values.
        ''' </summary>
        Public Sub AddStage(Optional ByVal vStart As Integer = -1)

            Dim SPE2 As New SupportElementStageParameters
            Dim last As Integer = StageInput.Count - 1
            If vStart < 0 Or vStart > last Then vStart = last
            If vStart >= 0 Then StageInput(vStart).CopyTo(SPE2)
            StageInput.Add(SPE2)

            Dim i = StageInput.Count - 1
            If MySupport IsNot Nothing Then
                MySupport.AddStage(i)
            End If

            If Footing IsNot Nothing Then
                If Footing.Element IsNot Nothing Then
                    Footing.Element.AddStage(i)
                End If
            End If

        End Sub
        ''' <summary>
        ''' Inserts a copy of stage k at position k, so the old stage k moves to k + 1 and both hold
        ''' the same values.
        ''' </summary>
        Public Sub InsertStage(ByRef k As Integer)

            Dim SPE2 As New SupportElementStageParameters
            StageInput(k).CopyTo(SPE2)
            StageInput.Insert(k, SPE2)

            Dim i = StageInput.Count - 1
            If MySupport IsNot Nothing Then
                MySupport.AddStage(i)
            End If

            If Footing IsNot Nothing Then
                If Footing.Element IsNot Nothing Then
                    Footing.Element.AddStage(i)
                End If
            End If

            ' The mirrors first gain a slot at the end and are then shifted up by copying
            ' downward. With four stages and k = 1, the copies run 3→4, 2→3 and 1→2, leaving 1 and
            ' 2 equal, as in StageInput.
            For n = i To k + 1 Step -1

                If MySupport IsNot Nothing Then
                    MySupport.CopyStage(n - 1, n)
                End If
                If Footing IsNot Nothing Then
                    Footing.Element.CopyStage(n - 1, n)
                End If
            Next

        End Sub


        ''' <summary>
        ''' StageInput never drops below one stage. The mirrors are still asked to delete even when
        ''' StageInput was not shortened, and their failures are ignored.
        ''' </summary>
        Public Sub DeleteStage(ByRef i1 As Integer, ByRef i2 As Integer)

            If StageInput.Count > 1 Then StageInput.RemoveAt(i1)

            Try
                MySupport.DeleteStage(i1, i2)
            Catch ex As Exception

            End Try

            Try
                Footing.Element.DeleteStage(i1, i2)
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Every length field is multiplied by U.L. When DoRound is set, the results are passed
        ''' through Math.Round with U.h as the digit count. Stage flags and prestress are converted
        ''' through the support routine and the footing element.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByVal ConvertTemp As Boolean, ByVal ConvertToC As Boolean)

            StartNode.ModifyUnits(U.L, DoRound)
            EndNode.ModifyUnits(U.L, DoRound)
            Lfix *= U.L
            Lfree *= U.L
            Spacing *= U.L
            LOff1 *= U.L
            LOff2 *= U.L

            'round
            If DoRound Then
                Lfree = Math.Round(Lfree, U.h)
                Lfix = Math.Round(Lfix, U.h)
                Spacing = Math.Round(Spacing, U.h)
                LOff1 = Math.Round(LOff1, U.h)
                LOff2 = Math.Round(LOff2, U.h)
            End If

            ' The last stage index is passed so the support converts only its existing stage
            ' entries.
            SummaryTableBuilder.ModifyUnits_Supports(MySupport, U, DoRound, StageInput.Count - 1, ConvertTemp, ConvertToC)

            Footing.Element.ModifyUnits(U, DoRound, Nothing)

        End Sub

        ''' <summary>
        ''' Resizes the support and pile result arrays to NStage and zeroes the support's summary
        ''' maxima. The pile results are sized using the helix plate count from GetNplates.
        ''' </summary>
        Public Sub ResetResults(ByRef NStage As Integer, ByRef IsCalculated As Boolean, ByRef f As CountryLookup.ProjectModel)

            SoilReinforcement.REDIM_Support_Results(NStage, MySupport, IsCalculated, f.Slabs, f.GeneralInfo)

            MySupport.StressCheckMax = 0
            MySupport.LoadFactor = 0
            MySupport.StressLimitB = 0

            'Input values
            Results.Redim_ResultsNstages(NStage, IsCalculated, GetNplates())

        End Sub
        ''' <summary>
        ''' Returns −1 when there is no footing or the pile is not helical. Otherwise it returns the
        ''' zero-based plate count from the pile's settings entry in Project3D.
        ''' </summary>
        Public Function GetNplates() As Integer

            If Footing Is Nothing Then
                Return -1
            Else
                If Footing.Element.IsHelical() = False Then Return -1
                Return CountryLookup.Project3D.ExtraSettings(Footing.Element.MyPile.Index).NumberOfHelixPlatesZeroBased()
            End If

        End Function

        ''' <summary>
        ''' Stacks each element's envelope table vertically into one array. Elements without stress
        ''' points are skipped.
        ''' </summary>
        Shared Function GenerateEnvelopeResultsForListOfElements(ByRef FEMT As List(Of SupportElement), ByRef ia As Integer, ByRef ib As Integer, ByRef UY As ProjectInfoHelper.ProjectInfo2, ByVal showagain As Boolean, ByRef f As SummaryTableBuilder.DesignSection) As String(,)

            Dim cols As Integer
            ' TotRowCount ends as the upper row bound. Tables of 3 and 5 rows give −1 + 3 + 5 = 7,
            ' or 8 rows, and no tables give an array with no rows.
            Dim TotRowCount As Integer = -1

            Dim ListArray As New List(Of String(,))
            For Each cel In FEMT

                If cel.Results.StressPoints IsNot Nothing Then
                    Dim SxFORM_Start = cel.Footing.Element.Name() & " (Global element index = )"
                    Dim A1 = cel.Results.GenerateEnvelopeCustomTable(ia, ib, UY, showagain, f, SxFORM_Start)
                    ListArray.Add(A1)

                    cols = Math.Max(cols, A1.GetUpperBound(1))
                    TotRowCount += A1.GetUpperBound(0) + 1
                End If

            Next

            ' Columns are sized to the widest table, so narrower tables leave their extra cells as
            ' Nothing.
            Dim B1 As String(,) = New String(TotRowCount, cols) {}
            ' Placement for tables of 3 and 5 rows: the first lands at row 0, rowCount advances to
            ' 2, and the second lands at row 3.
            Dim rowCount As Integer = -1
            For Each A1 In ListArray
                rowCount += 1
                CopyArrayStringToOtherAtPosition(A1, B1, rowCount)
                rowCount += A1.GetUpperBound(0)
            Next

            Return B1

        End Function
        ''' <summary>
        ''' Copies every cell of A1 into B1 starting at row j and column 0. B1 must already be large
        ''' enough.
        ''' </summary>
        Shared Sub CopyArrayStringToOtherAtPosition(ByRef A1 As String(,), ByRef B1 As String(,), ByRef j As Integer)

            Dim totRow As Integer

            For i1 = 0 To A1.GetUpperBound(0)
                totRow = j + i1
                For i2 = 0 To A1.GetUpperBound(1)

                    B1(totRow, i2) = A1(i1, i2)

                Next
            Next

        End Sub
        ''' <summary>
        ''' Returns the start, the end of the free length and the end of the bonded length as new
        ''' nodes. They are placed in 3D from Angle (inclination) and PlaneAngle (plan direction).
        ''' </summary>
        Public Function GetDrawNodesTieback() As List(Of NodeTools.Node)

            Dim x2 As New List(Of NodeTools.Node)
            x2.Add(StartNode.Clone(False))
            x2.Add(New NodeTools.Node(False))
            x2.Add(New NodeTools.Node(False))

            Dim t1 As Double = ToRadians(Angle)
            Dim t2 As Double = ToRadians(PlaneAngle)

            If x2(1) Is Nothing Then x2(1) = New NodeTools.Node(False)

            If x2(2) Is Nothing Then x2(2) = New NodeTools.Node(False)

            ' With Angle 30, PlaneAngle 0 and Lfree 10, the second node lies at X + 8.660 and Z −
            ' 5.
            x2(1).X = x2(0).X + Math.Cos(t1) * Lfree * Math.Cos(t2)
            x2(1).Y = x2(0).Y + Math.Cos(t1) * Lfree * Math.Sin(t2)
            x2(1).Z = x2(0).Z - Math.Sin(t1) * Lfree
            x2(2).X = x2(0).X + Math.Cos(t1) * (Lfree + Lfix) * Math.Cos(t2)
            x2(2).Y = x2(0).Y + Math.Cos(t1) * (Lfree + Lfix) * Math.Sin(t2)
            x2(2).Z = x2(0).Z - Math.Sin(t1) * (Lfree + Lfix)
            Return x2


        End Function

        ''' <summary>
        ''' Lazily creates the path shape and then returns the same instance on later calls. Piles
        ''' use their pile's BottomEnd; every other type uses MySupport.PileModel.
        ''' </summary>
        Public Function MyDetect() As PathDetection.PathShape

            Select Case Type


                Case TypePile

                    If Footing.Element.MyPile.BottomEnd Is Nothing Then Footing.Element.MyPile.BottomEnd = New PathDetection.PathShape
                    Return Footing.Element.MyPile.BottomEnd

                Case Else
                    If MySupport.PileModel Is Nothing Then MySupport.PileModel = New PathDetection.PathShape
                    Return MySupport.PileModel

            End Select

        End Function
        ''' <summary>
        ''' EA_No_Grout is Afree × Span². EA is E / Span² when UnitSystem is 1 or Finish equals
        ''' Revision, and E × Width otherwise.
        ''' </summary>
        Public Sub GetTiebackEAFEM3D(ByRef EA_No_Grout As Double, ByRef EA As Double)

            'returns the axial stiffness terms of the tieback elements
            EA_No_Grout = CountryLookup.Project3D.Slots(SectionIndex).Afree * CountryLookup.Project3D.GeneralInfo.Span ^ 2

            Dim iRebarMat = CountryLookup.Project3D.Slots(SectionIndex).RebarMatIndex
            If CountryLookup.Project3D.GeneralInfo.UnitSystem = 1 Or CountryLookup.Project3D.GeneralInfo.Finish = CountryLookup.Project3D.GeneralInfo.Revision Then

                EA = CountryLookup.Project3D.RebarSteel(iRebarMat).E / CountryLookup.Project3D.GeneralInfo.Span ^ 2

            Else
                EA = CountryLookup.Project3D.RebarSteel(iRebarMat).E * CountryLookup.Project3D.GeneralInfo.Width

            End If

        End Sub
        ''' <summary>
        ''' Gives grout-related stiffness terms from the tieback section that SectionIndex points
        ''' to.
        ''' </summary>
        Public Sub GetTiebackEAgroutFEM3D(ByRef ConcretePartOnly As Double, ByRef Ec As Double, ByRef InJectionPartOnly As Double)

            Dim x2 As Calculations.Tieback = CountryLookup.Project3D.Slots(SectionIndex)

            Dim ModularRatio As Double = x2.Efree / CountryLookup.Project3D.Concrete(x2.ConcMatIndex).E

            ' Transformed area: the full bonded circle, minus the steel area, plus the steel area
            ' times the modular ratio, scaled by Span². With Dfix 0.2, Afree 0.001 and ratio 7:
            ' 0.031416 − 0.001 + 0.007 = 0.037416.
            ConcretePartOnly = (Math.PI * x2.Dfix ^ 2 / 4 - x2.Afree + ModularRatio * x2.Afree) * CountryLookup.Project3D.GeneralInfo.Span ^ 2

            If CountryLookup.Project3D.GeneralInfo.UnitSystem = 1 Or CountryLookup.Project3D.GeneralInfo.Finish = CountryLookup.Project3D.GeneralInfo.Revision Then

                Ec = CountryLookup.Project3D.Concrete(x2.ConcMatIndex).E / CountryLookup.Project3D.GeneralInfo.Span ^ 2

            Else
                Ec = CountryLookup.Project3D.Concrete(x2.ConcMatIndex).E * CountryLookup.Project3D.GeneralInfo.Width

            End If
            ' Circular second moment of area, π d⁴ / 64, with d = Dfix × Span.
            InJectionPartOnly = (Math.PI * (x2.Dfix * CountryLookup.Project3D.GeneralInfo.Span) ^ 4) / 64



        End Sub
        ''' <summary>
        ''' Returns the first element whose Tag matches exactly, with case-sensitive comparison, or
        ''' Nothing when none does.
        ''' </summary>
        Shared Function ReturnFromTag(ByRef t As List(Of SupportElement), ByRef Tag As String) As SupportElement

            For Each elm In t
                If elm.Tag = Tag Then Return elm
            Next

            Return Nothing

        End Function
        Shared Function ReturnIndexFromTag(ByRef t As List(Of SupportElement), ByRef Tag As String) As Integer

            Dim i As Integer = -1
            For Each elm In t

                i += 1
                If elm.Tag = Tag Then Return i

            Next

            Return -1

        End Function
        ''' <summary>
        ''' Scales stage k's force and moment results by Multiplier. Piles also scale this element's
        ''' own FemResults and Results. Failures in the FEM arrays, such as k outside their range,
        ''' are ignored.
        ''' </summary>
        Public Sub AmplifyMomentShearAxialResults(ByVal k As Integer, ByVal Multiplier As Double)

            Select Case Type

                Case TypePile

                    If MySupport IsNot Nothing Then

                        ' These stage arrays are indexed without a guard, so k must lie within
                        ' MySupport's stage range.
                        MySupport.AxialForces(k) *= Multiplier
                        MySupport.AdhesionFactors(k) *= Multiplier
                        MySupport.AuxValue6(k) *= Multiplier
                        MySupport.LeftMoments(k) *= Multiplier
                        MySupport.RightMoments(k) *= Multiplier
                        MySupport.MomentsPrimary(k) *= Multiplier

                        If MySupport.FemResults IsNot Nothing Then
                            Try
                                MySupport.FemResults(k).MultMomentsShears(Multiplier)
                            Catch ex As Exception

                            End Try
                        End If

                        If FemResults IsNot Nothing Then
                            Try
                                FemResults(k).MultMomentsShears(Multiplier)
                            Catch ex As Exception

                            End Try
                        End If


                    End If

                    If Results IsNot Nothing Then Results.AmplifyResults(k, Multiplier)

                Case Else

                    If MySupport IsNot Nothing Then

                        MySupport.AxialForces(k) *= Multiplier
                        MySupport.AdhesionFactors(k) *= Multiplier
                        MySupport.AuxValue6(k) *= Multiplier
                        MySupport.LeftMoments(k) *= Multiplier
                        MySupport.RightMoments(k) *= Multiplier
                        MySupport.MomentsPrimary(k) *= Multiplier

                        If MySupport.FemResults IsNot Nothing Then
                            Try
                                MySupport.FemResults(k).MultMomentsShears(Multiplier)
                            Catch ex As Exception

                            End Try
                        End If

                    End If

            End Select


        End Sub
        ''' <summary>
        ''' Drops a type-34 connection whose target tag is no longer found in Surcharges2 by setting
        ''' it to −1. CheckCoordinates then leaves the start where it is and places the end by the
        ''' unconnected rule.
        ''' </summary>
        Public Sub CheckConnections2D(ByRef f As SummaryTableBuilder.DesignSection)

            Select Case ConnectionTypeStart

                Case 34
                    If ReturnFromTag(f.Surcharges2, ConnectStartItemTag) Is Nothing Then
                        ConnectionTypeStart = -1
                    End If
            End Select

            Select Case ConnectionTypeEnd

                Case 34
                    If ReturnFromTag(f.Surcharges2, ConnectEndItemTag) Is Nothing Then
                        ConnectionTypeEnd = -1
                    End If

            End Select

        End Sub
    End Class

    ''' <summary>
    ''' Per-stage input for one support element: whether it is installed, whether it is prestressed,
    ''' and the prestress force.
    ''' </summary>
    Public Class SupportElementStageParameters
        Public IsActive, IsPrestressed As Boolean
        Public Prestress As Double


        ''' <summary>
        ''' Booleans are written as their string forms, which CBool reads back in ReadFromXML.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)


            x.WriteStartElement("Stage")
            x.WriteAttributeString("_ID", ID)
            x.WriteElementString("IsActive", IsActive)
            x.WriteElementString("IsPrestressed", IsPrestressed)
            x.WriteElementString("Prestress", Prestress)
            x.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Elements missing from the node list leave the matching field unchanged.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x1 As XmlNodeList)

            For Each x As XmlNode In x1

                Select Case x.LocalName
                    Case "IsActive"
                        IsActive = CBool(x.InnerText)
                    Case "IsPrestressed"
                        IsPrestressed = CBool(x.InnerText)
                    Case "Prestress"
                        Prestress = CDbl(x.InnerText)

                End Select

            Next

        End Sub
        ''' <summary>
        ''' Copies into an existing instance rather than creating one, so S must not be Nothing.
        ''' </summary>
        Public Sub CopyTo(ByRef S As SupportElementStageParameters)

            S.IsPrestressed = IsPrestressed
            S.IsActive = IsActive
            S.Prestress = Prestress

        End Sub

    End Class

    ''' <summary>
    ''' One spring link from an element to a target item found by tag and type. TYPE selects which
    ''' translational and rotational springs are rigid.
    ''' </summary>
    Public Class ElementConnector
        ' Spring stiffness that stands for a fixed (rigid) restraint.
        Private Const bx_Spring_HUGEVALUE As Double = 10000000000.0#
        Public Stiffness As Double
        Public TargetType As Integer
        Public TargetTag As String
        Public TYPE As Integer = 0
        ''' <summary>
        ''' Returns Nothing for a Nothing input. Otherwise each connector is cloned, so the new list
        ''' shares no entries with the old one.
        ''' </summary>
        Shared Function CloneList(ByRef A As List(Of ElementConnector)) As List(Of ElementConnector)

            If A Is Nothing Then Return Nothing

            CloneList = New List(Of ElementConnector)

            For Each cel In A
                CloneList.Add(cel.Clone)
            Next

        End Function
        Public Function Clone() As ElementConnector

            Return New ElementConnector With {.Stiffness = Me.Stiffness, .TargetType = TargetType, .TargetTag = Me.TargetTag, .TYPE = TYPE}

        End Function
        Shared Sub WriteListXML(ByRef x As XmlWriter, ByRef f As List(Of ElementConnector), Optional ByVal Name As String = "ElementConnector")


            x.WriteStartElement(Name)
            x.WriteAttributeString("count", f.Count)
            Dim i = -1
            For Each f0 In f

                i += 1
                f0.WriteToXML(x, i)

            Next
            x.WriteEndElement()

        End Sub
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)

            w.WriteStartElement("ElementConnectorCore")
            w.WriteAttributeString("_ID", ID)

            ' The XML names differ from the field names: "id" holds Stiffness and "type" holds
            ' TargetType. "type" and "TYPE" are told apart only by case, which the readers' Select
            ' Case distinguishes under Visual Basic's default binary comparison.
            w.WriteElementString("id", Me.Stiffness)
            w.WriteElementString("type", Me.TargetType)
            w.WriteElementString("Tag", Me.TargetTag)
            w.WriteElementString("TYPE", Me.TYPE)

            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Fields missing from the node list keep their current values.
        ''' </summary>
        Public Sub ReadXML(ByRef a As XmlNodeList)

            For Each x As XmlNode In a

                Select Case x.LocalName
                    Case "id"
                        Me.Stiffness = CDbl(x.InnerText)
                    Case "type"
                        Me.TargetType = CInt(x.InnerText)
                    Case "Tag"
                        Me.TargetTag = x.InnerText
                    Case "TYPE"
                        Me.TYPE = CInt(x.InnerText)

                End Select

            Next

        End Sub

        ''' <summary>
        ''' The list is ByRef and is created when Nothing, so the caller receives the new list.
        ''' Entries are appended to any already present.
        ''' </summary>
        Shared Sub ReadXMLList(ByRef a As XmlNodeList, ByRef f As List(Of ElementConnector))

            If f Is Nothing Then f = New List(Of ElementConnector)

            For Each x As XmlNode In a


                Select Case x.LocalName
                    Case "ElementConnector"      'loads data from xml into the list
                        Dim fd As New ElementConnector
                        fd.ReadXML(x.ChildNodes)
                        f.Add(fd)

                End Select

            Next

        End Sub

        ''' <summary>
        ''' TYPE 0 or 1 gives rigid translation in all three directions. TYPE 2, or any other value,
        ''' returns the node as constructed.
        ''' </summary>
        Public Function ReturnKxKyKz() As NodeTools.Node

            Dim r As New NodeTools.Node(False)

            Select Case Me.TYPE
                Case 0, 1
                    r.X = bx_Spring_HUGEVALUE
                    r.Y = bx_Spring_HUGEVALUE
                    r.Z = bx_Spring_HUGEVALUE
                Case 2

            End Select

            Return r

        End Function
        ''' <summary>
        ''' TYPE 0 gives a near-free rotation of 1/1000 per axis, TYPE 1 gives rigid rotation, and
        ''' other values return the node as constructed.
        ''' </summary>
        Public Function ReturnRotationKxKyKz() As NodeTools.Node

            Dim r As New NodeTools.Node(False)

            Select Case Me.TYPE
                Case 0
                    r.X = 1 / 1000
                    r.Y = 1 / 1000
                    r.Z = 1 / 1000
                Case 1
                    r.X = bx_Spring_HUGEVALUE
                    r.Y = bx_Spring_HUGEVALUE
                    r.Z = bx_Spring_HUGEVALUE

                Case 2

            End Select

            Return r

        End Function
        ''' <summary>
        ''' Types −1 and 0, and unknown types, return "Connected to". Types 38 and 468 append the
        ''' slab or strut name when the tag is found; otherwise the text ends with a trailing space.
        ''' </summary>
        Public Function ReturnName(ByRef f As CountryLookup.ProjectModel) As String


            Dim s0 As String = "Connected to"
            Select Case Me.TargetType

                Case -1, 0
                    Return "Connected to"

                Case 38

                    s0 = "Connected to "
                    Dim R As SlabHelpers.Slab = SlabHelpers.Slab.ReturnFromTag(f.DesignSectionLinks, Me.TargetTag)
                    If R IsNot Nothing Then
                        s0 &= R.Name
                    End If

                Case 468

                    s0 = "Connected to "
                    Dim FaceOfbeam As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(f.Struts, Me.TargetTag)
                    If FaceOfbeam IsNot Nothing Then
                        s0 &= FaceOfbeam.Name
                    End If

            End Select

            Return s0

        End Function
        ''' <summary>
        ''' A connType below 1, including the default −1, matches on the tag alone. Otherwise both
        ''' the tag and TargetType must match.
        ''' </summary>
        Public Function IsConnectedToItem(ByRef Tag1 As String, Optional ByRef connType As Integer = -1) As Boolean

            If connType < 1 Then
                If Tag1 = Me.TargetTag Then
                    Return True
                End If
            Else
                If Tag1 = Me.TargetTag And connType = Me.TargetType Then
                    Return True
                End If
            End If

            Return False

        End Function
        ''' <summary>
        ''' Returns the position of the first matching connector, or −1 when the list is Nothing or
        ''' nothing matches.
        ''' </summary>
        Shared Function IsConnectedToIndex(ByRef SE As List(Of ElementConnector), ByRef Tag As String, Optional ByRef connType As Integer = -1) As Integer

            If SE Is Nothing Then Return -1

            Dim i As Integer

            For i = 0 To SE.Count - 1

                If SE(i).IsConnectedToItem(Tag, connType) Then Return i

            Next

            Return -1

        End Function

    End Class

End Module
