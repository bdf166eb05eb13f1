' Draws a steel section profile into an entity collection as lines and circles. The constructor
' stores the section, and its D, bf, tf, tw and tP dimensions drive the drawing. renderSection
' converts those dimensions through the passed SectionRenderer, sets up two crossing reference
' lines at the insertion point and builds each edge as an offset of one of them. renderWithCuts
' instead collects geometry into a named simple block via renderWithCutsSimple and then adds that
' block to the caller's collection. Both methods write into the collection passed in, so the
' caller decides where the entities land.
Imports HelixPile.ObbeNia

Partial Friend Class SectionRenderer2
    ''' <summary>
    ''' Every render call reads this section, and its Type selects which outline renderSection
    ''' draws.
    ''' </summary>
    Friend Section As SteelBeamXml.SteelBeamSection
    Private _shapes As classEntitiesCollection

    Public Sub New(ByRef profile As SteelBeamXml.SteelBeamSection)
        Me._shapes = New classEntitiesCollection()
        Me.Section = profile
    End Sub

#Region "Renders of a simple section profile (Type, D, bf, tf, tw, tp), including cuts"
    ''' <summary>
    ''' Geometry goes into a fresh block rather than straight into shapes, so the member is added as
    ''' one block entry only after renderWithCutsSimple has filled it. TailAngle and HeadAngle
    ''' default to 90 and are passed through unchanged.
    ''' </summary>
    Friend Function renderWithCuts(ByRef shapes As classEntitiesCollection, ByRef drawTr As SectionRenderer, x As Double, y As Double, layer1 As Double, Length As Double, angle As Double, ByVal Name As String, Optional ByVal TailAngle As Double = 90, Optional ByVal HeadAngle As Double = 90)
        Dim block As New sSimpleBlock(Name, TextDecoder.Decode("", 58838))
        renderWithCutsSimple(block, drawTr, x, y, layer1, Length, angle, Name, TailAngle, HeadAngle)
        'Add the block to the shapes
        shapes.addSimpleBlock(block)

    End Function

    ''' <summary>
    ''' Type values outside 0 to 3 match no case, so nothing is added, not even the two reference
    ''' lines.
    ''' </summary>
    Friend Function renderSection(ByRef shapes As classEntitiesCollection, ByRef drawTr As SectionRenderer, x As Double, y As Double, angle As Double, ByVal layerName As String)
        ' Every dimension goes through convDXtoBig first, so all offsets and radii below use the
        ' converted values, not the raw section values.
        Dim D = drawTr.convDXtoBig(Me.Section.D)
        Dim bf = drawTr.convDXtoBig(Me.Section.bf)
        Dim tf = drawTr.convDXtoBig(Me.Section.tf)
        Dim tw = drawTr.convDXtoBig(Me.Section.tw)
        Dim tp = drawTr.convDXtoBig(Me.Section.tP)
        ' p1 and p2 lie on either side of the insertion point along angle, so kprof runs through
        ' it. p3 and p4 branch from p1 at angle turned both ways, so parall passes through p1
        ' across kprof and is the base from which depth offsets are measured.
        Dim p00 As New sVertexType(x, y, BinaryResources.GetDouble(8))
        Dim p1, p2, p3, p4 As sVertexType
        p1 = p00.themA_deg(angle, -D / BinaryResources.GetDouble(11))
        p2 = p00.themA_deg(angle, D / BinaryResources.GetDouble(11))
        p3 = p1.themA_deg(angle - BinaryResources.GetDouble(198), bf / BinaryResources.GetDouble(11))
        p4 = p1.themA_deg(angle + BinaryResources.GetDouble(198), bf / BinaryResources.GetDouble(11))
        ' Only kprof, parall, kprof2 and the circles get layerName set explicitly here.
        Dim kprof As New slineType(p1, p2, "6", "Ranrel118")
        kprof.layer = layerName
        Dim parall As New slineType(p4, p3, "6", "Ranrel118")
        parall.layer = layerName
        Dim cercle1, cercle2 As sCircleType
        Dim line1, line2, line3, line4, line5, line6, line7 As slineType
        Select Case Me.Section.Type
            Case 0 '*** Box I
                ' Offsets from parall mark the outer and inner faces. With D = 300 and tf = 10,
                ' the lines sit at 0, 10, 290 and 300 from it. Each web and flange edge is then
                ' passed through calcExtendtoMeetLines with the pair of lines that bound it.
                line1 = parall.calcOffset(D)
                line2 = parall.calcOffset(D - tf)
                line3 = parall.calcOffset(tf)
                line4 = kprof.calcOffset(tw / BinaryResources.GetDouble(11))
                line5 = kprof.calcOffset(-tw / BinaryResources.GetDouble(11))
                line6 = kprof.calcOffset(bf / BinaryResources.GetDouble(11))
                line7 = kprof.calcOffset(-bf / BinaryResources.GetDouble(11))
                shapes.addLine(parall)
                shapes.addLine(line1)
                shapes.addLine(line4.calcExtendtoMeetLines(line2, line3))
                shapes.addLine(line5.calcExtendtoMeetLines(line2, line3))
                shapes.addLine(line2.calcExtendtoMeetLines(line7, line5))
                shapes.addLine(line2.calcExtendtoMeetLines(line6, line4))
                shapes.addLine(line3.calcExtendtoMeetLines(line7, line5))
                shapes.addLine(line3.calcExtendtoMeetLines(line6, line4))
                shapes.addLine(line7.calcExtendtoMeetLines(parall, line3))
                shapes.addLine(line7.calcExtendtoMeetLines(line2, line1))
                shapes.addLine(line6.calcExtendtoMeetLines(parall, line3))
                shapes.addLine(line6.calcExtendtoMeetLines(line2, line1))
            Case 1 '*** Circular 
                cercle1 = New sCircleType(p00, D / BinaryResources.GetDouble(11)) With {.layer = layerName}
                ' The inner circle's radius is the outer radius less the wall thickness tp.
                cercle2 = New sCircleType(p00, D / BinaryResources.GetDouble(11) - tp) With {.layer = layerName}
                shapes.addCircle(cercle1)
                shapes.addCircle(cercle2)
            Case 2 '*** Welded H
                line1 = parall.calcOffset(D)
                ' In this case tw, not tf, sets the inset of the inner horizontal lines and of
                ' line6 and line7. The outer side edges line4 and line5 are added without
                ' calcExtendtoMeetLines.
                line2 = parall.calcOffset(D - tw)
                line3 = parall.calcOffset(tw)
                line4 = kprof.calcOffset(bf / BinaryResources.GetDouble(11))
                line5 = kprof.calcOffset(-bf / BinaryResources.GetDouble(11))
                line6 = kprof.calcOffset(bf / BinaryResources.GetDouble(11) - tw)
                line7 = kprof.calcOffset(-bf / BinaryResources.GetDouble(11) + tw)
                shapes.addLine(parall)
                shapes.addLine(line1)
                shapes.addLine(line4)
                shapes.addLine(line5)
                shapes.addLine(line6.calcExtendtoMeetLines(line2, line3))
                shapes.addLine(line7.calcExtendtoMeetLines(line2, line3))
                shapes.addLine(line2.calcExtendtoMeetLines(line7, line6))
                shapes.addLine(line3.calcExtendtoMeetLines(line7, line6))
            Case 3 '*** Angle
                ' kprof2 runs from p4 back to p1 along parall. kprof2trans is kprof shifted by the
                ' scaled bf, and kprof2_offset steps back from it by tw, giving the two faces of
                ' one leg. parall1 and parall2 are kprof2 offset by tf and by D, and parall3 is
                ' parall1 offset further by D less a multiple of tf.
                Dim kprof2 = New slineType(p4, p1, "6", "Ranrel118") With {.layer = layerName}
                Dim kprof2trans = kprof.calcOffset(bf / BinaryResources.GetDouble(11))
                Dim kprof2_offset = kprof2trans.calcOffset(-tw)
                Dim parall1 = kprof2.calcOffset(tf)
                Dim parall2 = kprof2.calcOffset(D)
                Dim parall3 = parall1.calcOffset(D - BinaryResources.GetDouble(11) * tf)
                shapes.addLine(kprof2)
                shapes.addLine(kprof2trans)
                shapes.addLine(kprof.calcExtendtoMeetLines(parall2, parall3))
                shapes.addLine(kprof.calcExtendtoMeetLines(parall1, kprof2))
                shapes.addLine(kprof2_offset.calcExtendtoMeetLines(parall1, parall3))
                shapes.addLine(parall1.calcExtendtoMeetLines(kprof2_offset, kprof))
                shapes.addLine(parall2)
                shapes.addLine(parall3.calcExtendtoMeetLines(kprof2_offset, kprof))
        End Select
    End Function

#End Region

End Class
