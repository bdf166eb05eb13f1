''' <summary>
''' Describes a road deck's plan alignment, either as a single circular arc of given radius and
''' length or as a spline of transverse offset against arc length, and turns a length along the deck
''' into plan X, Y and rotation for getPoint, getX, getY and the drawing. Both modes share one
''' object, and useSingleValue picks which set of fields every method reads. The constructors, load
''' and copyme set that flag together with the matching data, so the flag and the filled fields must
''' stay in step. SectionEvolution keeps parallel lists of cross-section ids, their positions and
''' variation types. It returns the section or depth at a given length, interpolated linearly or
''' through runs of parabolic data.
''' </summary>
Public Class XYdeckGeometry
    ''' <summary>
    ''' Spline with values measured in length of the road deck axis
    ''' </summary>
    Public XYSpline As New SplineArcLength
    ''' <summary>
    ''' if true data is read from variables radius and length else calculated from spline 
    ''' </summary>
    Public useSingleValue As Boolean = True
    ''' <summary>
    ''' local radius of the deck assumed as a deck with a single radius of curvature 
    ''' </summary>
    Public RadiusCurv As Double
    ''' <summary>
    ''' Length of the deck 
    ''' </summary>
    Public Length As Double
    ''' <summary>
    ''' Drawing helper kept between calls; Draw2DSection redefines it on the target picture box each
    ''' time, so it is not tied to one control.
    ''' </summary>
    Dim gr2d As New graphics2dLORNETIA
    Public Sub New()

    End Sub

    Public Sub New(ByVal Radius As Double, ByVal L As Double)
        RadiusCurv = Radius
        Length = L
        useSingleValue = True
    End Sub
    ''' <summary>
    ''' Method to generate spline with scaled arc length
    ''' </summary>
    ''' <param name="x">values of lengths of the deck</param>
    ''' <param name="y">values of transversal deviations from the deck axis</param>
    Public Sub New(ByVal x() As Object, ByVal y() As Object)
        ' The spline is built from length/offset pairs, and the flag is cleared so later calls
        ' read the spline instead of RadiusCurv and Length.
        XYSpline = New SplineArcLength(x, y)
        useSingleValue = False
    End Sub
    ''' <summary>
    ''' make copy of the current object 
    ''' </summary>
    Public Function copyme()
        ' Only the fields of the active mode are copied; the spline is duplicated through its own
        ' copyme, so the copy does not share the original's spline.
        Dim XYG As New XYdeckGeometry
        If useSingleValue = True Then
            XYG.useSingleValue = useSingleValue
            XYG.Length = Length
            XYG.RadiusCurv = RadiusCurv
        Else
            XYG.useSingleValue = useSingleValue
            XYG.XYSpline = XYSpline.copyme()
        End If
        Return XYG

    End Function
    ''' <summary>
    ''' Public method to save the geometry data to a txt file 
    ''' </summary>
    Public Sub save()
        ' Writes to file number 1, which the caller must already have opened. The arc mode writes
        ' two values, the spline mode writes alternating x,y pairs.
        If useSingleValue = True Then
            PrintLine(1, "," & RadiusCurv & "," & Length)

        Else
            Dim s As String = ""
            For i = 0 To XYSpline.XValues.Count - 1
                s = s & "," & XYSpline.XValues(i) & "," & XYSpline.YValues(i)
            Next
            PrintLine(1, "," & s)
        End If
    End Sub
    ''' <summary>
    ''' loads geometry of the deck from the data in a txt file 
    ''' </summary>
    ''' <param name="sr">pointer to the txt file to read</param>
    Public Sub load(ByVal sr)
        Dim line = sr.ReadLine
        ' Splitting on commas with empty entries removed drops the empty fields made by leading or
        ' doubled commas, so only the values are indexed.
        Dim linedata() As String = line.Split(New String() {",", ","}, System.StringSplitOptions.RemoveEmptyEntries)
        Dim i As Double
        ' Exactly three entries mean the arc mode: entries 1 and 2 are radius and length, and
        ' entry 0 is not used.
        If linedata.GetUpperBound(0) = 2 Then
            useSingleValue = True
            RadiusCurv = CDbl(linedata(1))
            Length = CDbl(linedata(2))
        Else
            useSingleValue = False

            ' Entries after the first are taken as x,y pairs. With upper bound 4, for example,
            ' 4/2-1 = 1 gives two points: (entry1, entry2) and (entry3, entry4).
            Dim xv(linedata.GetUpperBound(0) / 2 - 1) As Double
            Dim yv(linedata.GetUpperBound(0) / 2 - 1) As Double
            For i = 0 To linedata.GetUpperBound(0) / 2 - 1
                xv(i) = CDbl(linedata(i * 2 + 1))
                yv(i) = CDbl(linedata(i * 2 + 2))
            Next
            XYSpline = New SplineArcLength(xv, yv)
        End If
    End Sub
    Function decklength()
        ' In spline mode the total length is the last cumulative arc length the spline stores.
        If useSingleValue = True Then decklength = Length Else decklength = XYSpline.ArcLengths(XYSpline.ArcLengths.GetUpperBound(0))
    End Function
    Public Sub getPoint(ByRef point As pointLornetia)
        Dim L = point.Length
        If useSingleValue = True Then
            ' Circular arc starting tangent to the X axis, with angle θ = L/R; Y = R·sinθ·tan(θ/2)
            ' is the same as R(1−cosθ). For R=100 and L=50: θ=0.5, X≈47.94, Y≈12.24,
            ' RotationZ=-0.5.
            point.X = RadiusCurv * Math.Sin(L / RadiusCurv)
            point.Y = RadiusCurv * Math.Sin(L / RadiusCurv) * Math.Tan(L / RadiusCurv / 2)
            point.RotationZ = -L / RadiusCurv
        Else
            ' The spline is parameterised by arc length, so X is found first and then passed with
            ' L to get Y and the slope angle.
            point.X = Splinegetx(L)
            point.Y = Splinegety(point.X, L)
            point.RotationZ = -Splinegetangle(point.X, L)
        End If
    End Sub
    Function getX(ByVal li)
        If useSingleValue = True Then
            getX = RadiusCurv * Math.Sin(li / RadiusCurv)
        Else
            getX = Splinegetx(li)
        End If

    End Function
    Function getY(ByVal li)
        If useSingleValue = True Then
            getY = RadiusCurv * Math.Sin(li / RadiusCurv) * Math.Tan(li / RadiusCurv / 2)
        Else
            getY = Splinegety(Splinegetx(li), li)
        End If
    End Function
    Public Sub Draw2DSection(ByRef illustration As PictureBox, ByRef graphics As Graphics)
        gr2d.define(illustration, illustration.BackColor, False, 0)
        gr2d.clearBackGround()
        Dim l0 As Double = 0
        Dim lf As Double = decklength()
        Dim dxh As Double = getX(lf) - getX(l0)
        Dim dyh As Double = getY(lf) - getY(l0)
        Dim penBe As New Pen(Brushes.Black, 13)
        Dim penpo As New Pen(Brushes.DimGray, 1)
        ' The chord from start to end is centred on the origin, and the scale is 40% of the
        ' tighter of the width and height fits, so the whole curve fits in the picture in both
        ' directions.
        Dim radMom As Single = 0.4 * Math.Min(gr2d.width / dxh, gr2d.height / dyh)
        ' The deck axis is drawn as 42 straight segments of equal length; a curve with more bends
        ' is shown only this coarsely.
        For j As Integer = 0 To 41

            Dim x0 As Double = getX(j * lf / 42) - dxh / 2
            Dim x1 As Double = getX((j + 1) * lf / 42) - dxh / 2
            Dim y0 As Double = getY((j) * lf / 42) - dyh / 2
            Dim y1 As Double = getY((j + 1) * lf / 42) - dyh / 2
            gr2d.drawline(penBe, x0, x1, y0, y1, radMom, radMom)
        Next
        ' End markers at length 0 and at the full length are shifted by the same half-chord
        ' offsets as the segments, so they sit on the drawn ends.
        gr2d.drawFillCircle(penBe, Brushes.DarkSlateGray, 4 * lf, radMom, getX(0) - dxh / 2, getY(0) - dyh / 2, False)
        gr2d.drawFillCircle(penBe, Brushes.DarkSlateGray, 4 * lf, radMom, getX(lf) - dxh / 2, getY(lf) - dyh / 2, False)
        gr2d.drawCartesian(penBe, Brushes.DarkSlateGray, "x (m)", "y (m)", -gr2d._originX * 0.4, -gr2d._originY * 0.25, 50)
        gr2d.RenderInPicture(graphics)
    End Sub
    Function Splinegetx(ByVal Li)
        Return XYSpline.SplineXvalue(Li)
    End Function
    Function Splinegety(ByVal x, ByVal Li)
        Return XYSpline.SplineValue(x, Li)
    End Function
    Function Splinegetangle(ByVal x, ByVal Li)
        ' SplineAngle is turned into an angle through its arctangent, and getPoint negates the
        ' result as the rotation.
        Return Math.Atan(XYSpline.SplineAngle(x, Li))
    End Function
End Class

''' <summary>
''' The lists are parallel: item i of each list refers to the same section. TypeToNext(i) is "l" or
''' "p" and controls the change from section i−1 to section i.
''' </summary>
Public Class SectionEvolution
    Public sectionIds As New List(Of Integer) 'cross section id 
    Public Positions As New List(Of Double)  'position of cross seciton in arc length 
    Public TypeToNext As New List(Of String) 'type of geometrical variantion linear or parabolic
    Public ParabolaSectionData As New List(Of ParabolaSectionData) ' data to create parabolic variation 
    Public Sub New()

    End Sub
    Public Sub clear()
        Me.sectionIds.Clear()
        Me.Positions.Clear()
        Me.TypeToNext.Clear()
        Me.ParabolaSectionData.Clear()
    End Sub
    Function CopyMe()
        Dim SE As New SectionEvolution
        For i = 0 To Me.sectionIds.Count - 1
            SE.sectionIds.Add(Me.sectionIds(i))
        Next
        For i = 0 To Me.Positions.Count - 1
            SE.Positions.Add(Me.Positions(i))
        Next
        For i = 0 To Me.TypeToNext.Count - 1
            SE.TypeToNext.Add(Me.TypeToNext(i))
        Next
        ' Parabolic data is rebuilt from the copied lists rather than copied, so the copy gets its
        ' own ParabolaSectionData objects.
        If Me.sectionIds.Count > 1 Then
            SE.CalculatesParabolaData()
        End If
        Return SE
    End Function
    ''' <summary>
    ''' One id means a prismatic deck, so the same section is returned for any length. With no ids
    ''' no branch returns, so the result is Nothing.
    ''' </summary>
    Function getSectionAt(ByRef Li As Double)
        If Me.sectionIds.Count = 1 Then
            Return AppState.DeckSections.sections(sectionIds(0))
        Else
            If Me.sectionIds.Count > 1 Then
                Return getSectionNonPrismatic(Li)
            End If
        End If
    End Function
    Function getDepthAt(ByRef Li As Double)
        If Me.sectionIds.Count = 1 Then
            Return AppState.DeckSections.sections(sectionIds(0)).getH()
        Else
            If Me.sectionIds.Count > 1 Then
                Return getSectionNonPrismatic(Li).getH()
            End If
        End If
    End Function
    ''' <summary>
    ''' Looks through the intervals in order and uses the first one that contains Li, ends included.
    ''' A length outside every interval returns Nothing.
    ''' </summary>
    Function getSectionNonPrismatic(ByRef Li As Double)

        For i = 0 To Me.Positions.Count - 2
            If Not Li < Me.Positions(i) And Not Li > Me.Positions(i + 1) Then
                If Me.TypeToNext(i + 1) = "l" Then             ' linear variation of depth 
                    ' Fraction of the way through the interval. With positions 0 and 20 and Li=5,
                    ' e=0.25 is passed to the linear blend of the two end sections.
                    Dim e As Double = (Li - Me.Positions(i)) / (Me.Positions(i + 1) - Me.Positions(i))
                    Return AppState.DeckSections.sections(sectionIds(i)).getIntermediateSectionLinear(AppState.DeckSections.sections(Me.sectionIds(i + 1)), e)
                End If
                If Me.TypeToNext(i + 1) = "p" Then               'parabolic variation of depth 
                    ' A parabolic section comes from whichever run of parabolic data covers Li,
                    ' not from the two sections of this interval.
                    For j = 0 To Me.ParabolaSectionData.Count - 1
                        If Not Li < Me.ParabolaSectionData(j).StartPosition And Not Li > Me.ParabolaSectionData(j).EndPosition Then
                            Return Me.ParabolaSectionData(j).getIntermediateSection(Li)
                        End If
                    Next
                End If
            End If
        Next
    End Function
    Function getSectionNonPrismaticLinear(ByRef percentage, ByRef secId1, ByRef secId2)
    End Function


    ''' <summary>
    ''' Groups consecutive "p" entries into runs, so each run can be fitted with one set of splines.
    ''' For example, types [?, p, p, l] give a single run over sections 0, 1 and 2.
    ''' </summary>
    Public Sub CalculatesParabolaData()                                                'To be use in case of parabolic change 
        Me.ParabolaSectionData.Clear()              'resets data 
        Dim go As Boolean = False
        If TypeToNext.Count > 1 Then

            ' A parabola starting at the first interval must include section 0, which the loop
            ' below would otherwise skip.
            If TypeToNext(1) = "p" Then
                go = True
                Me.ParabolaSectionData.Add(New ParabolaSectionData)
                Me.ParabolaSectionData(0).AddSection(Positions(0), sectionIds(0))
            End If
            For j = 1 To Me.sectionIds.Count - 1
                If TypeToNext(j) = "p" Then
                    If go Then
                        Me.ParabolaSectionData(Me.ParabolaSectionData.Count - 1).AddSection(Positions(j), sectionIds(j))
                    Else
                        go = True
                        Me.ParabolaSectionData.Add(New ParabolaSectionData)
                        Me.ParabolaSectionData(Me.ParabolaSectionData.Count - 1).AddSection(Positions(j), sectionIds(j))
                    End If
                Else
                    ' Only "l" ends a run; any other type string leaves the current run open.
                    If TypeToNext(j) = "l" Then go = False
                End If
            Next
            ' The splines of each run are fitted only after all of its sections have been added.
            For j = 0 To Me.ParabolaSectionData.Count - 1
                Me.ParabolaSectionData(j).tuneSplines()
            Next

        End If

    End Sub
    Sub ReAdjustWithDeleteofSection()
        CalculatesParabolaData()
    End Sub
    Sub replaceSection(ByVal secInit, ByVal secNow)
        For i = 0 To sectionIds.Count - 1
            If sectionIds(i) = secInit Then sectionIds(i) = secNow
        Next
    End Sub
    ''' <summary>
    ''' The id is set to 0 instead of being removed, so the parallel lists keep the same length and
    ''' positions.
    ''' </summary>
    Sub DeleteSection(ByVal sec)
        For i = 0 To sectionIds.Count - 1
            If sectionIds(i) = sec Then sectionIds(i) = 0
        Next
    End Sub
End Class
