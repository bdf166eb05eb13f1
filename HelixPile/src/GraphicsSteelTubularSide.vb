''' <summary>
''' Draws a side view of one element of the pile as stacked rectangles, then dashed marker lines at
''' the axis point. The caller supplies separate x and y scales through inputDrawdata, which also
''' sets the dash pattern and maxSize, so it must run before Draw. Steel, grout and casing
''' rectangles share one vertical position, and each one drawn later paints over the earlier ones
''' across their common width.
''' </summary>
Public Class GraphicsSteelTubularSide
    Inherits Graphics2D

    Public SteelIdI As Integer
    Public SectionWidth As Single, SectionHeight As Single
    Public FlangeThickness As Single, WebThickness As Single
    Public HasGrouting As Boolean
    Public GroutDiameter As Single, CoverThickness As Single
    Public hasReinforcement As Boolean
    Public Nlong As Single, Dlong As Single, Nbundle As Single
    Public externalcasing As Boolean = True
    Public tfex As Single, ExternalCasingDiameter As Single
    Public scalex As Single, scaley As Single
    Public PileLength As Single, ElementLength As Single, DistanceToTop As Single, pointofaxis As Single
    Public Sub inputDrawdata(Pilelength, DL, Li, pointofaxis, H, th, B, tb, hasgrouting, D, externalcasing, tfex, dex, scaleX, ScaleY)
        Me.scalex = scaleX
        Me.scaley = ScaleY
        Me.PileLength = Pilelength
        Me.ElementLength = DL
        Me.DistanceToTop = Li
        Me.pointofaxis = pointofaxis
        Dim dashValues As Single()
        ' This gives a pattern of 3 units drawn and then 3 units blank, which is used by every
        ' dashed marker line.
        ReDim dashValues(1)
        dashValues(1) = 3
        dashValues(0) = 3
        dashPen.DashPattern = dashValues
        Me.SectionHeight = H
        Me.SectionWidth = B
        Me.WebThickness = th
        Me.FlangeThickness = tb
        Me.HasGrouting = hasgrouting
        If hasgrouting Then
            Me.GroutDiameter = D
            Me.CoverThickness = Me.CoverThickness
        End If
        Me.externalcasing = externalcasing
        If externalcasing Then
            Me.tfex = tfex
            Me.ExternalCasingDiameter = dex
        End If
        ' Unlike the cross-section view, the section width is left out of maxSize.
        Me.maxSize = Math.Max(Me.GroutDiameter, Math.Max(Me.SectionHeight, Me.ExternalCasingDiameter))
    End Sub
    Dim blackPen As Pen = New System.Drawing.Pen(Brushes.Black, 1)
    Dim maxSize As Single
    Dim dashPen As Pen = New System.Drawing.Pen(Drawing.Color.Black, 1)
    Public Sub New()
    End Sub
    Public Overrides Sub Draw()
        ' The centre y is PileLength/2 - DistanceToTop - ElementLength/2, e.g. 5000 - 2000 - 250 =
        ' 2750 for a 10000 pile, which puts the element's upper edge 2000 below the +5000 end.
        Me.drawFillRectangular(blackPen, Brushes.Gray, SectionHeight, ElementLength, scalex, scaley, 1, PileLength / 2 - DistanceToTop - ElementLength / 2)
        If GroutDiameter > 20 And HasGrouting = True Then
            Me.drawFillRectangular(blackPen, Brushes.LightGray, GroutDiameter, ElementLength, scalex, scaley, 1, PileLength / 2 - DistanceToTop - ElementLength / 2)
        End If

        ' The casing is drawn only when its wall thickness tfex, not its diameter, exceeds 20.
        If tfex > 20 And externalcasing = True Then
            Me.drawFillRectangular(blackPen, Brushes.Gray, ExternalCasingDiameter, ElementLength, scalex, scaley, 1, PileLength / 2 - DistanceToTop - ElementLength / 2)
        End If

        If PileLength - pointofaxis * PileLength >= DistanceToTop = False And PileLength - pointofaxis * PileLength <= DistanceToTop + ElementLength = False Then
            ' This is half the panel width left beside the widest part in model units, e.g.
            ' originX 200, maxSize 300 and scalex 1 give (400 - 300)/2 = 50.
            Dim offsetX As Single = (Me._originX * 2 - Me.maxSize * scalex) / 2 / scalex
            Dim offsetY As Single = (Me._originY * 2 - Me.PileLength * scaley) / 2 / scaley
            ' The horizontal dashed line sits at -L/2 + pointofaxis*L and reaches plus and minus
            ' (maxSize/2 + offsetX/2), e.g. 175 in the example above.
            Me.drawline(dashPen, -(Me.maxSize / 2 + offsetX / 2), Me.maxSize / 2 + offsetX / 2, -PileLength / 2 + pointofaxis * PileLength, -PileLength / 2 + pointofaxis * PileLength, scalex, scaley)
            Me.drawline(dashPen, -(Me.maxSize / 2 + offsetX / 2), -(Me.maxSize / 2 + offsetX / 2), -PileLength / 2 + pointofaxis * PileLength, -PileLength / 2 + pointofaxis * PileLength + offsetY / 2, scalex, scaley)
            Me.drawline(dashPen, Me.maxSize / 2 + offsetX / 2, Me.maxSize / 2 + offsetX / 2, -PileLength / 2 + pointofaxis * PileLength, -PileLength / 2 + pointofaxis * PileLength + offsetY / 2, scalex, scaley)
            ' The pixel offsets 6 and 8 are divided by the scales so the labels keep a fixed
            ' screen distance from the tick ends.
            Me.drawtext("", -(Me.maxSize / 2 + offsetX / 2) - 6 / scalex, -PileLength / 2 + pointofaxis * PileLength + offsetY / 2 + 8 / scaley, scalex, scaley)
            Me.drawtext("", Me.maxSize / 2 + offsetX / 2 - 6 / scalex, -PileLength / 2 + pointofaxis * PileLength + offsetY / 2 + 8 / scaley, scalex, scaley)
        End If
    End Sub


End Class
