''' <summary>
''' Holds one pile's geometry between calls and renders its cross section and side view into a
''' PictureBox's Graphics. addL stores the free and embedded lengths and derives the depth of the
''' section cut. DrawSectionPlot and DrawSidePlot compare that depth with those lengths to decide
''' which layers (grout, outer sleeve, reinforced-concrete casing) appear, then pass the dimensions
''' to a shape-specific renderer chosen by SectionType. addLandIndex holds a list of depth ranges
''' and sums their lengths into DH, which Lindex and SectionIndex search by depth. Until addL or
''' addLandIndex runs, those fields are zero and Li is empty, so the depth checks and lookups see an
''' empty pile.
''' </summary>
Friend Class SectionPlotter
    Dim Lfree As Single
    Dim Lembed As Single
    ''' <summary>
    ''' sectionRatio is kept alongside sectionDepth because the side renderers take the ratio
    ''' itself, while the cross-section logic compares the absolute depth with Lfree and Lembed.
    ''' </summary>
    Dim sectionRatio As Single
    Dim sectionDepth As Single

    ''' <summary>
    ''' addLandIndex replaces this with the caller's list reference, so the searches below see
    ''' whatever that list holds when they run.
    ''' </summary>
    Dim Li As New List(Of Lsection)
    Public Sub addL(ByVal freeLength As Single, ByVal embedLength As Single, ByVal ratio As Single)
        Lfree = freeLength
        Me.Lembed = embedLength
        Me.sectionRatio = ratio
        ' Depth is measured from the top of the free length; e.g. free 2, embedded 8 and ratio
        ' 0.25 give a cut at depth 2.5.
        Me.sectionDepth = ratio * (freeLength + embedLength)
    End Sub

    ''' <summary>
    ''' DH is the summed length of the Li ranges; it stays 0 until addLandIndex runs.
    ''' </summary>
    Dim DH As Single = 0


    ''' <summary>
    ''' GroutD is passed ByVal, so zeroing it below affects only this drawing.
    ''' </summary>
    Public Sub DrawSectionPlot(ByRef obj As MOD_Helical.Helical_Anchor, ByRef pictureBox1 As PictureBox, ByRef g As Graphics, ByVal showExtensions As Boolean, ByVal ShowGroutWhEMbdH As Boolean, ByVal GroutD As Single, ByVal EmbdH As Single, ByVal tTemp As Single, ByVal LE As Double)
        Dim Du As Double = CountryLookup.GeneralInfo().x
        Dim DpInner As Single = obj.Dp
        ' DpInner is widened to the grout diameter whenever extensions are shown, even where the
        ' ring is later hidden, so the frame size does not depend on the cut depth.
        If showExtensions Then
            DpInner = Math.Max(GroutD, obj.Dp)
            If ShowGroutWhEMbdH Then
                ' The depth is compared with Lembed alone, not with Lfree + Lembed; e.g. with
                ' Lembed 8 and EmbdH 3 the ring shows at depth 5 and is hidden at 2 and at 9.
                If sectionDepth > Me.Lembed Or sectionDepth < EmbdH Then
                    GroutD = 0
                End If
            ElseIf sectionDepth > Me.Lembed Then
                GroutD = 0
            End If
        Else
            GroutD = 0
        End If

        ' s and Rc act as 0/1 multipliers on the sleeve and casing dimensions, so a hidden layer
        ' reaches the renderer with zero size instead of taking a separate code path.
        Dim s As Single = 1
        Dim Rc As Single = 1
        Dim epsilon1 As Double = obj.ExternalPipe.Dp
        Dim epsilon2 As Double = obj.Dp
        ' With a sleeve, the casing is always off and the sleeve appears only at or below Lfree +
        ' Lembed - tTemp; e.g. lengths 2 and 8 with tTemp 3 put that limit at 7, so a cut at 5
        ' omits it and one at 8 shows it.
        If obj.HasExternalPipe Then
            Rc = 0
            DpInner = Math.Max(DpInner, obj.ExternalPipe.Dp)
            If sectionDepth < Lfree + Me.Lembed - tTemp Then
                s = 0
            End If
        ElseIf obj.HasExternalRC Then
            s = 0
            DpInner = Math.Max(DpInner, obj.RC.Height)
            If sectionDepth < Lfree + Me.Lembed - tTemp Then
                Rc = 0
            End If
            If LE > BinaryResources.GetDouble(8) Then
                ' When LE exceeds the GetDouble(8) threshold and the cut lies within LE of the
                ' pile bottom, the core diameter given to the renderer becomes that threshold
                ' value.
                If Lfree + Me.Lembed - Me.sectionDepth < LE Then
                    epsilon2 = BinaryResources.GetDouble(8)
                End If
            End If
        Else
            Rc = 0
            s = 0
        End If


        ' Only SectionType 0, 1 and 2 have a renderer; any other value draws nothing, and the box
        ' is not cleared either.
        Select Case obj.SectionType
            Case 0
                Dim pipe As New GraphicsHelicalPipe
                pipe.define(pictureBox1, pictureBox1.BackColor, False, 0)
                ' Every cross-section dimension is multiplied by Du before it reaches a renderer.
                pipe.inputDrawdata(DpInner * Du, epsilon2 * Du, obj.Tp * Du, GroutD * Du, s * epsilon1 * Du, s * obj.ExternalPipe.Tp * Du)
                If obj.HasExternalRC Then
                    ' Only the first top reinforcement layer, RStop(0), supplies the bar position,
                    ' count and diameter.
                    pipe.inputDrawdata_RC(Rc * obj.RC.Height * Du, Rc * obj.RC.RStop(0).CentreCoord * Du, obj.RC.RStop(0).Position2, Rc * obj.RC.RStop(0).Bar.Diameter * Du)
                End If
                pipe.rendering(g)
            Case 1
                Dim solidsquare As New GraphicsHelicalSolidSquare
                solidsquare.define(pictureBox1, pictureBox1.BackColor, False, 0)
                ' The solid square takes no wall thickness, so obj.Tp is not passed.
                solidsquare.inputDrawdata(DpInner * Du, epsilon2 * Du, GroutD * Du, s * epsilon1 * Du, s * obj.ExternalPipe.Tp * Du)
                If obj.HasExternalRC Then
                    solidsquare.inputDrawdata_RC(Rc * obj.RC.Height * Du, Rc * obj.RC.RStop(0).CentreCoord * Du, obj.RC.RStop(0).Position2, Rc * obj.RC.RStop(0).Bar.Diameter * Du)
                End If
                solidsquare.rendering(g)
            Case 2
                Dim HollowSquare As New GraphicsHelicalHollowSquare
                HollowSquare.define(pictureBox1, pictureBox1.BackColor, False, 0)
                HollowSquare.inputDrawdata(DpInner * Du, epsilon2 * Du, obj.Tp * Du, GroutD * Du, s * epsilon1 * Du, s * obj.ExternalPipe.Tp * Du)
                If obj.HasExternalRC Then
                    HollowSquare.inputDrawdata_RC(Rc * obj.RC.Height * Du, Rc * obj.RC.RStop(0).CentreCoord * Du, obj.RC.RStop(0).Position2, Rc * obj.RC.RStop(0).Bar.Diameter * Du)
                End If
                HollowSquare.rendering(g)
        End Select


    End Sub
    Public Sub DrawSidePlot(ByRef obj As MOD_Helical.Helical_Anchor, ByRef pictureBox1 As PictureBox, ByRef g As Graphics, ByVal showExtensions As Boolean, ByVal ShowGroutWhEMbdH As Boolean, ByVal GroutD As Single, ByVal EmbdH As Single, ByVal tTemp As Single, ByVal showallScale As Boolean)
        Dim Du As Double = CountryLookup.GeneralInfo().x
        Dim DpInner As Single = obj.Dp
        For i = 1 To obj.Nhelix
            ' When MyPlates has more than two elements, helix i uses plate i-1; otherwise plate 0
            ' sizes every helix.
            If UBound(obj.MyPlates) > 1 Then DpInner = Math.Max(DpInner, BinaryResources.GetDouble(111) * obj.MyPlates(i - 1).Dh) Else DpInner = Math.Max(DpInner, BinaryResources.GetDouble(111) * obj.MyPlates(0).Dh)
        Next
        ' Unlike the cross section, the grout is not filtered by depth here; the renderer receives
        ' its whole extent.
        If showExtensions = False Then
            GroutD = 0
        Else
            DpInner = Math.Max(DpInner, Math.Max(GroutD, obj.Dp))
        End If
        Dim s As Single = 1
        Dim Rc As Single = 1

        If obj.HasExternalPipe = False Then
            s = 0
        Else
            DpInner = Math.Max(DpInner, obj.ExternalPipe.Dp)
        End If
        If obj.HasExternalRC = False Then
            Rc = 0
        Else
            DpInner = Math.Max(DpInner, obj.RC.Height)
        End If
        ' A zero EmbdH tells the renderer there is no grout depth to mark.
        If ShowGroutWhEMbdH = False Then
            EmbdH = 0
        End If

        ' Vertical pixels per length unit, chosen so the whole pile length fits within a
        ' GetDouble(155) share of the box height.
        Dim scale As Single = BinaryResources.GetDouble(155) * pictureBox1.Height / (Lfree + Lembed)
        Dim scaleD As Single
        ' With showallScale the widest feature found above (DpInner * Du) is stretched across a
        ' GetDouble(1) share of the box width; otherwise both axes share one scale and proportions
        ' are kept.
        If showallScale Then
            scaleD = (BinaryResources.GetDouble(1)) * pictureBox1.Width / (DpInner * Du)
        Else
            scaleD = scale
        End If

        If obj.SectionType = 2 Then
            Dim solidsquare As New GraphicsHelicalHollowSquareSide
            solidsquare.define(pictureBox1, pictureBox1.BackColor, False, 0)
            ' Diameters are multiplied by Du but the lengths Lfree, Lembed, EmbdH and tTemp are
            ' passed as they stand; DpInner is used only to set the width scale.
            solidsquare.inputDrawdata(obj.Dp * Du, Lfree, Lembed, sectionRatio, obj.Tp * Du, GroutD * Du, EmbdH, s * obj.ExternalPipe.Dp * Du, s * obj.ExternalPipe.Tp * Du, tTemp, Rc * obj.RC.Height * Du, scaleD, scale, obj.InitialOffset, obj.MyPlates, obj.Nhelix)
            solidsquare.rendering(g)
        ElseIf obj.SectionType = 1 Then
            Dim pipe As New GraphicsHelicalSolidSquareSide
            pipe.define(pictureBox1, pictureBox1.BackColor, False, 0)
            pipe.inputDrawdata(obj.Dp * Du, Lfree, Lembed, sectionRatio, GroutD * Du, EmbdH, s * obj.ExternalPipe.Dp * Du, s * obj.ExternalPipe.Tp * Du, tTemp, Rc * obj.RC.Height * Du, scaleD, scale, obj.InitialOffset, obj.MyPlates, obj.Nhelix)
            pipe.rendering(g)
        ElseIf obj.SectionType = 0 Then
            'pipe cross section
            Dim pipe As New GraphicsHelicalPipeSide
            pipe.define(pictureBox1, pictureBox1.BackColor, False, 0)
            pipe.inputDrawdata(obj.Dp * Du, Lfree, Lembed, sectionRatio, obj.Tp * Du, GroutD * Du, EmbdH, s * obj.ExternalPipe.Dp * Du, s * obj.ExternalPipe.Tp * Du, tTemp, Rc * obj.RC.Height * Du, scaleD, scale, obj.InitialOffset, obj.MyPlates, obj.Nhelix)
            pipe.rendering(g)
        End If

    End Sub


    ''' <summary>
    ''' Stores the list and sums each Increment; e.g. increments 2, 3 and 5 give DH = 10. The bounds
    ''' are not checked against these sums.
    ''' </summary>
    Public Sub addLandIndex(ByVal sections As List(Of Lsection))
        Li = sections
        DH = 0
        For i = 1 To Li.Count
            DH = Li(i - 1).Increment + DH
        Next
    End Sub

    ''' <summary>
    ''' Returns the NonHelicalIndex of the first range whose closed interval [LowerBound,
    ''' UpperBound] contains l, so at a shared boundary the earlier range wins; with no match the
    ''' function ends and returns Nothing.
    ''' </summary>
    Public Function SectionIndex(ByVal l) As Object
        For i = 1 To Li.Count
            If l <= Li(i - 1).UpperBound And l >= Li(i - 1).LowerBound Then Return Li(i - 1).NonHelicalIndex
        Next

    End Function
    ''' <summary>
    ''' Uses the same search as SectionIndex but returns the list position; DrawSectionPlotNH treats
    ''' a Nothing result as an empty plot.
    ''' </summary>
    Public Function Lindex(ByVal l) As Object
        For i = 1 To Li.Count
            If l <= Li(i - 1).UpperBound And l >= Li(i - 1).LowerBound Then Return i - 1
        Next

    End Function
    ''' <summary>
    ''' The arguments are Object, so the call is resolved at run time against whatever
    ''' DrawSectionPlot member myPlot exposes.
    ''' </summary>
    Public Sub DrawSectionPlot(ByRef myPlot As Object, ByRef obj As Object, ByRef g As Object)
        myPlot.DrawSectionPlot(obj, g)
    End Sub

    Public Sub DrawEmpty(ByRef pictureBox1 As PictureBox, ByRef g As Graphics)
        g.Clear(pictureBox1.BackColor)
    End Sub
End Class
