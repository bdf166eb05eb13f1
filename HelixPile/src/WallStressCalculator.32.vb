Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Net.NetworkInformation
Imports Point = System.Drawing.Point
Imports Clipper2Lib

Partial Module WallStressCalculator

    ''' <summary>
    ''' Converts the wall's node bounding box to screen pixels, then dimensions each consecutive
    ''' node pair in red. A change in X is drawn on a horizontal line above or below the wall. A
    ''' change in Y is drawn on a vertical line to the left or right. Dimensions whose span in
    ''' pixels does not exceed the BinaryResources.GetInt(26) threshold are skipped.
    ''' </summary>
    Public Sub RT_Wall_DrawDimensions(ByRef gr As Graphics, ByRef su As Font, ByRef sc As GraphDrawing2.GraphSettings, ByRef w As WallData, ByRef ScreenLeftX As Integer, ByRef ScreenTopY As Integer, ByRef oM As ProjectInfoHelper.ProjectInfo2, ByRef uD As Font)
        Dim br As SolidBrush = New SolidBrush(Color.Black)
        Dim pe As New Pen(Color.Black)

        Dim sr_pix As Integer
        Dim ss_pix As Integer
        Dim st As Integer
        Dim str As String
        Dim su_pix As Integer
        Dim sv_pix As Integer
        Dim length_meter As Double
        Dim sw As Integer
        Dim VisibleMod As Double = sc.XScale
        Dim VisibleModY As Double = sc.YScale

        Dim minx, maxx, miny, maxy As Double
        sv_pix = w.NodeX.GetUpperBound(0)
        minx = w.NodeX(0)
        maxx = w.NodeX(0)
        miny = w.NodeY(0)
        maxy = w.NodeY(0)
        For sw = 1 To sv_pix
            minx = Math.Min(minx, w.NodeX(sw))
            maxx = Math.Max(maxx, w.NodeX(sw))
            miny = Math.Min(miny, w.NodeY(sw))
            maxy = Math.Max(maxy, w.NodeY(sw))
        Next

        ' Screen Y grows downward, so the lowest wall Y gives the largest pixel value. For
        ' example, ScreenTopY=50, Ymax=10, miny=0 and YScale=20 give maxy_pix = 50 + (10-0)*20 =
        ' 250.
        Dim maxy_pix As Double = ScreenTopY + (sc.Ymax - miny) * VisibleModY
        Dim miny_pix As Double = ScreenTopY + (sc.Ymax - maxy) * VisibleModY
        Dim minx_pix As Double = ScreenLeftX + (minx - sc.Xmin) * VisibleMod
        Dim maxx_pix As Double = ScreenLeftX + (maxx - sc.Xmin) * VisibleMod
        ' The vertical dimension lines sit one BinaryResources.GetDouble(97) offset outside the
        ' wall: Hdraw_Pix to the left of the leftmost node and Vdraw_Pix to the right of the
        ' rightmost.
        Dim Hdraw_Pix As Double = minx_pix - BinaryResources.GetDouble(97)
        Dim Vdraw_Pix As Double = maxx_pix + BinaryResources.GetDouble(97)
        Dim horizontal_draw_pix As Double
        Dim vertical_draw_pix As Double

        ' The horizontal dimension lines use the same offset, one below the lowest node and one
        ' above the highest.
        horizontal_draw_pix = maxy_pix + BinaryResources.GetDouble(97)
        vertical_draw_pix = miny_pix - BinaryResources.GetDouble(97)


        'ΟΡΙΖΟΝΤΙΕΣ ΔΙΑΣΤΑΣΕΙΣ
        sv_pix = w.NodeX.GetUpperBound(0)
        ' Each pass handles the segment from node st to st+1, so a wall with n+1 nodes gives n
        ' segments.
        For st = 0 To sv_pix - 1
            ' Rounding to three decimals makes tiny X differences count as equal, so no
            ' zero-length horizontal dimension is drawn.
            If Math.Round(w.NodeX(st), 3) <> Math.Round(w.NodeX(st + 1), 3) Then
                ' The test compares against node 0's Y, not node st's. Segments ending above the
                ' first node are dimensioned on the upper line with side -1 and reversed
                ' endpoints. All other segments go on the lower line.
                If w.NodeY(st + 1) > w.NodeY(0) Then
                    ' The Double result is implicitly rounded into an Integer pixel.
                    sr_pix = ScreenLeftX + (w.NodeX(st) - sc.Xmin) * VisibleMod
                    ss_pix = ScreenLeftX + (w.NodeX(st + 1) - sc.Xmin) * VisibleMod
                    length_meter = Math.Abs(w.NodeX(st) - w.NodeX(st + 1))
                    If Math.Abs(sr_pix - ss_pix) > BinaryResources.GetInt(26) Then
                        ' The label is the length rounded to two decimals, a space, then oM.Panel.
                        str = Math.Round(length_meter, 2) & " " & oM.Panel
                        GraphDrawing2.DrawDimension(gr, ss_pix, vertical_draw_pix, sr_pix, vertical_draw_pix, 10, -1, str, Color.Red, uD)
                    End If
                Else
                    sr_pix = ScreenLeftX + (w.NodeX(st) - sc.Xmin) * VisibleMod
                    ss_pix = ScreenLeftX + (w.NodeX(st + 1) - sc.Xmin) * VisibleMod
                    length_meter = Math.Abs(w.NodeX(st) - w.NodeX(st + 1))
                    If Math.Abs(sr_pix - ss_pix) > BinaryResources.GetInt(26) Then
                        str = Math.Round(length_meter, 2) & " " & oM.Panel
                        GraphDrawing2.DrawDimension(gr, sr_pix, horizontal_draw_pix, ss_pix, horizontal_draw_pix, 10, 0, str, Color.Red, uD)
                    End If
                End If
            End If
            If Math.Round(w.NodeY(st), 3) <> Math.Round(w.NodeY(st + 1), 3) Then
                ' A segment rising from st to st+1 is dimensioned on the left line. A falling one
                ' is dimensioned on the right line with side -1.
                If w.NodeY(st + 1) > w.NodeY(st) Then
                    su_pix = ScreenTopY + (sc.Ymax - w.NodeY(st)) * VisibleModY
                    ' sv_pix is reused here as a pixel coordinate. This is harmless because a VB
                    ' For loop evaluates its upper bound only once, when the loop starts.
                    sv_pix = ScreenTopY + (sc.Ymax - w.NodeY(st + 1)) * VisibleModY
                    'κάθετες διαστάσεις
                    If Math.Abs(su_pix - sv_pix) > BinaryResources.GetInt(26) Then
                        length_meter = Math.Abs(w.NodeY(st) - w.NodeY(st + 1))
                        str = Math.Round(length_meter, 2) & " " & oM.Panel
                        GraphDrawing2.DrawDimension(gr, Hdraw_Pix, su_pix, Hdraw_Pix, sv_pix, 10, 0, str, Color.Red, uD)
                    End If
                Else
                    su_pix = ScreenTopY + (sc.Ymax - w.NodeY(st)) * VisibleModY
                    sv_pix = ScreenTopY + (sc.Ymax - w.NodeY(st + 1)) * VisibleModY
                    'κάθετες διαστάσεις
                    If Math.Abs(su_pix - sv_pix) > BinaryResources.GetInt(26) Then
                        length_meter = Math.Abs(w.NodeY(st) - w.NodeY(st + 1))
                        str = Math.Round(length_meter, 2) & " " & oM.Panel
                        GraphDrawing2.DrawDimension(gr, Vdraw_Pix, su_pix, Vdraw_Pix, sv_pix, 10, -1, str, Color.Red, uD)
                    End If
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Builds the wall's text record from Separator-delimited fields and vbCrLf-terminated lines.
    ''' Each section after the first four is appended only when vers meets its threshold. Sections
    ''' are written in code order, not threshold order (1.16 and 1.27 come before 1.14), so that
    ''' order defines the layout.
    ''' </summary>
    Function RT_WallToString(ByRef w As WallData, ByRef Separator As String, ByRef vers As Double, ByRef oM As ProjectInfoHelper.ProjectInfo2) As String
        Dim s As String = ""
        Dim i, j, k As Integer

        s = w.BaseWidth & Separator & w.WallHeight & Separator & w.Th &
            Separator & w.Tk & Separator & w.Ts &
            Separator & w.Tt & Separator
        s = s & w.Xh & Separator & w.Xk &
            Separator & w.Xs & Separator & w.Xt &
            Separator & w.Yk & Separator & w.Ys & vbCrLf
        s = s & w.UseBackSlope & Separator & w.UseFrontSlope &
            Separator & w.UseKey & vbCrLf

        s = s & w.BottomRightIndex & Separator & w.iKey1 & Separator & w.iKey2 &
            Separator & w.iTopL & Separator & w.iTopR & vbCrLf

        Try
            ' If NodeX is Nothing, GetUpperBound throws and the Catch writes only an empty line.
            ' If the exception comes part-way through the loop, the node lines already appended
            ' remain.
            j = w.NodeX.GetUpperBound(0)
            ' The upper bound is written, not the count: five nodes write 4.
            s = s & j & vbCrLf
            For i = 0 To j
                s = s & w.NodeX(i) & Separator & w.NodeY(i) & vbCrLf
            Next
        Catch ex As Exception
            s = s & vbCrLf
        End Try

        ' A failure anywhere in this block leaves whatever was already appended and adds an empty
        ' line.
        If vers >= 1.125 Then
            Try
                s = s & w.UseStem & Separator & w.UseToe &
                    Separator & w.UseHeel & Separator & w.UseDriveAtBackEdge &
                    Separator & w.DrainBackFace & vbCrLf
                If vers >= 1.15 Then
                    s = s & w.REB_Shrink.Name & Separator
                    s = s & w.REB_Shrink.Diameter & Separator
                    s = s & w.REB_Shrink.SteelArea & Separator
                    s = s & w.Depth & Separator
                    s = s & w.ProfileCount & vbCrLf
                End If
                ' With no reinforcements, k is -1, so -1 is written and the loop writes nothing.
                k = w.Reinforcements.Count - 1
                s = s & k & vbCrLf
                For i = 0 To k
                    ' Each reinforcement line holds eight fields: use flag, bar name, diameter,
                    ' steel area, area, cover, count and spacing.
                    s = s & w.REB_Use(i) & Separator
                    s = s & w.GetReinforcement(i).Name & Separator
                    s = s & w.GetReinforcement(i).Diameter & Separator
                    s = s & w.GetReinforcement(i).SteelArea & Separator
                    s = s & w.GetReinforcementArea(i) & Separator
                    s = s & w.GetReinforcementCover(i) & Separator
                    s = s & w.GetReinforcementCount(i) & Separator
                    s = s & w.GetReinforcementSpacing(i) & vbCrLf
                Next
            Catch ex As Exception
                s = s & vbCrLf
            End Try
        End If

        If vers >= 1.16 Then
            s = s & w.ConcMatIndex & Separator & w.ConcSteelIndex & vbCrLf
        End If

        If vers >= 1.27 Then
            s = s & w.Type & vbCrLf
        End If

        ' isT is True only when GeneralType is 1; any other type writes False.
        If vers >= 1.14 Then
            Dim isT As Boolean
            If w.GeneralType = 1 Then
                isT = True
            End If
            s = s & isT & Separator & w.WidthH & Separator & w.SpaceH &
                Separator & w.Sact & Separator & w.Spass & vbCrLf
        End If

        ' This assignment changes the caller's wall object and runs whatever vers is.
        If w.Name = "" Then w.Name = "WallB"
        If vers >= 1.15 Then
            s = s & w.Name & vbCrLf
            s = s & w.useUserPTS & vbCrLf
            ' UserPT writes its actual count, unlike the other lists here, which write Count - 1.
            s = s & w.UserPT.Count & vbCrLf
            If w.UserPT.Count > 0 Then
                Dim elx As Integer = w.UserPT.Count - 1
                For i = 0 To elx
                    s = s & w.UserPT(i).X & Separator & w.UserPT(i).Y & vbCrLf
                Next
            End If
        End If

        If vers >= 1.155 Then
            s = s & w.UseCap & vbCrLf
            s = s & w.h1_cap & vbCrLf
            s = s & w.h2_cap & vbCrLf
            s = s & w.L1_cap & vbCrLf
            s = s & w.L2_cap & vbCrLf
        End If

        If vers >= 1.165 Then
            s = s & w.CopeTop & vbCrLf
            s = s & w.AngleCope & vbCrLf
            s = s & w.Hcope & vbCrLf
        End If

        If vers >= 1.18 Then
            s = s & w.GeneralType & vbCrLf
            s = s & w.PilesAreFixed & vbCrLf
            s = s & w.AbutmentWidth & vbCrLf
            ' Subtraction binds tighter than &, so Count - 1 is computed before concatenation. An
            ' empty pile list writes -1 and no tag.
            s = s & w.FootingPiles.Count - 1 & vbCrLf
            If w.FootingPiles.Count > 0 Then
                ' A non-empty list is written as a tag line, the XML text, then a line of
                ' GeometryHelpers.DaggerSearchText after it.
                s = s & "<Piles>" & vbCrLf
                s = s & w.writePilesXMLString & vbCrLf
                s = s & GeometryHelpers.DaggerSearchText & vbCrLf
            End If
        End If

        If vers >= 1.19 Then
            s = s & w.Quay_Nx & vbCrLf
            s = s & w.Quay_Ny & vbCrLf
            s = s & w.Quay_TwallExternal & vbCrLf
            s = s & w.Quay_TwallInternal & vbCrLf
            s = s & w.Quay_Tceiling & vbCrLf
            s = s & w.Quay_Tfloor & vbCrLf
        End If

        If vers >= 1.2 Then
            ' Infill zones follow the same pattern as the piles: Count - 1, then the tag, the XML
            ' and the DaggerSearchText line only when the list is non-empty.
            s = s & w.InfillZones.Count - 1 & vbCrLf
            If w.InfillZones.Count > 0 Then
                s = s & "<InfillZones>" & vbCrLf
                s = s & w.WriteInfillZonesXMLstring & vbCrLf
                s = s & GeometryHelpers.DaggerSearchText & vbCrLf
            End If
        End If

        If vers >= 1.21 Then
            ' Blocks are serialized through SegmentBlock.WriteSegmentBlockXMLstring rather than a
            ' method on the wall, with the same count-minus-one header and closing
            ' DaggerSearchText line.
            s = s & w.Blocks.Count - 1 & vbCrLf
            If w.Blocks.Count > 0 Then
                s = s & "<Blocks>" & vbCrLf
                s = s & SegmentGeometry.SegmentBlock.WriteSegmentBlockXMLstring(w.Blocks) & vbCrLf
                s = s & GeometryHelpers.DaggerSearchText & vbCrLf
            End If
        End If


        ' The result keeps a trailing vbCrLf from its last section.
        Return s

    End Function

End Module
