Partial Module SummaryTableBuilder

    ''' <summary>
    ''' Fills in the Title and Subtitle of a fixed list of series slots in Chart_Geotech1 with
    ''' decoded text, so the legend drawn by DrawDesignSectionResultLegend shows those labels. nut1
    ''' picks one of two complete text sets. Each slot index comes from BinaryResources.GetInt with
    ''' a fixed key, and both branches visit the same 21 keys in the same order. Any exception, such
    ''' as a key giving an index outside the array, is caught silently, so slots written before the
    ''' failure keep their new text and later slots keep their old text.
    ''' </summary>
    Public Function ResetResultDataSeriesSettingsLanguage(ByRef Chart_Geotech1() As GraphDrawing2.SeriesStyle, ByRef nut1 As Integer)
        Try

            ' Holds the slot index for each line; it is reassigned before every use, so the index
            ' of one line never carries over to the next.
            Dim k As Integer


            ' nut1 is compared with the value stored under key 0; any other value takes the first
            ' text set, so only an exact match selects the second.
            If nut1 <> BinaryResources.GetInt(0) Then

                ' Each line resolves one slot index and then writes that slot's Title and
                ' Subtitle; the decode calls pass an empty first argument and differ only in their
                ' numeric second argument.
                k = BinaryResources.GetInt(1) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 57380) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61238)
                k = BinaryResources.GetInt(0) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 57776) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 59673)
                k = BinaryResources.GetInt(3) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 60806) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 62217)
                k = BinaryResources.GetInt(2) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 61787) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 63684)
                k = BinaryResources.GetInt(15) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 59418) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 57851)
                k = BinaryResources.GetInt(17) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 62231) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 58265)
                k = BinaryResources.GetInt(18) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 62375) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 59231)
                k = BinaryResources.GetInt(19) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 59245) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61466)
                k = BinaryResources.GetInt(20) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 61698) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 58610)
                k = BinaryResources.GetInt(21) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 60215) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 60419)
                k = BinaryResources.GetInt(69) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 61189) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 63452)
                k = BinaryResources.GetInt(70) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 58294) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 63167)
                ' The Title and Subtitle here are decoded with the same arguments, so in this
                ' branch this slot gets identical text for both fields.
                k = BinaryResources.GetInt(72) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 59251) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 59251)
                k = BinaryResources.GetInt(73) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 58450) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 58350)
                k = BinaryResources.GetInt(74) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 57537) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 58531)
                k = BinaryResources.GetInt(75) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 57626) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61539)
                k = BinaryResources.GetInt(76) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 61691) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 63423)
                ' Key 43 sits between keys 76 and 77 in this sequence; the order only affects
                ' which slots are already written if a later line throws.
                k = BinaryResources.GetInt(43) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 61000) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 62334)
                k = BinaryResources.GetInt(77) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 60689) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 58275)
                k = BinaryResources.GetInt(78) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 58460) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61274)
                k = BinaryResources.GetInt(79) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 59948) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 58531)

            Else
                ' Second text set: the slots are the same as in the first branch, and only the
                ' decode arguments differ, so switching nut1 relabels the same series without
                ' moving them.
                k = BinaryResources.GetInt(1) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 58472) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 63404)
                k = BinaryResources.GetInt(0) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 63528) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 59566)
                k = BinaryResources.GetInt(3) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 62366) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 59524)
                k = BinaryResources.GetInt(2) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 61066) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61216)
                k = BinaryResources.GetInt(15) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 58133) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61841)
                k = BinaryResources.GetInt(17) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 60510) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61318)
                k = BinaryResources.GetInt(18) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 61444) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 59741)
                k = BinaryResources.GetInt(19) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 60091) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61378)
                k = BinaryResources.GetInt(20) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 63010) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 58558)
                k = BinaryResources.GetInt(21) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 63539) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 58566)
                k = BinaryResources.GetInt(69) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 60136) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 59201)
                k = BinaryResources.GetInt(70) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 58678) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 62372)
                k = BinaryResources.GetInt(72) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 58764) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 59362)
                k = BinaryResources.GetInt(73) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 60818) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 63636)
                k = BinaryResources.GetInt(74) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 59900) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 59407)
                k = BinaryResources.GetInt(75) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 61543) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61539)
                k = BinaryResources.GetInt(76) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 61375) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61918)
                k = BinaryResources.GetInt(43) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 63463) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61428)
                k = BinaryResources.GetInt(77) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 57649) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 62165)
                ' These last two slots use exactly the same decode arguments as in the first
                ' branch, so their labels do not change with nut1.
                k = BinaryResources.GetInt(78) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 58460) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 61274)
                k = BinaryResources.GetInt(79) : Chart_Geotech1(k).Title = TextDecoder.Decode("", 59948) : Chart_Geotech1(k).Subtitle = TextDecoder.Decode("", 58531)

            End If

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Draws the legend for the design section results. It first builds dolImgShow, a per-series
    ''' visibility array, from the caller's doDesinShow flags plus some global settings and the
    ''' current stage, and then calls GraphDrawing2.DrawLegendAtXY_Custom with that array and the
    ''' Chart_Geotech styles, whose labels are set by ResetResultDataSeriesSettingsLanguage. The
    ''' legend is drawn only when at least one branch that sets DoShow was taken. Exceptions
    ''' anywhere, including an index past the end of either array, are swallowed, and nothing is
    ''' drawn after the failure point.
    ''' </summary>
    Public Sub DrawDesignSectionResultLegend(ByRef grLegend As Graphics, ByRef DrawScaleSettings As GraphDrawing2.GraphSettings, ByRef nX_Image As Integer, ByRef nY_Image As Integer, ByRef NPixels As Integer,
                                             ByRef doDesinShow() As Boolean,
                                             ByRef Chart_Geotech() As GraphDrawing2.SeriesStyle, ByRef UserInput_is_To_Draw_Design_Horizontal As Boolean, ByRef UserInput_FontForLegend As Font, ByRef UserInput_IsTo_Draw_All_In_Line As Boolean, ByRef nXOffset1 As Integer, ByRef CurrentStageR As DesignSection)

        ' Starts False; only the branches that also assign DoShow can enable drawing, so series
        ' enabled on their own, such as keys 172, 259 and 174, never cause the legend to appear by
        ' themselves.
        Dim DoShow As Boolean
        ' Sized from the upper bound of doDesinShow adjusted by two stored values. Because it is
        ' declared outside the Try, a failure here propagates to the caller instead of being
        ' swallowed. Entries not set below keep their default False and are passed to the legend
        ' that way.
        Dim dolImgShow(doDesinShow.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0) - 1) As Boolean
        Try

            ' Each gated line copies an enabled series into dolImgShow under the same slot key
            ' that ResetResultDataSeriesSettingsLanguage used for its label.
            If doDesinShow(BinaryResources.GetInt(1)) Then
                dolImgShow(BinaryResources.GetInt(1)) = BinaryResources.GetInt(0) <> 0
                DoShow = BinaryResources.GetInt(0) <> 0
            End If

            If doDesinShow(BinaryResources.GetInt(0)) Then dolImgShow(BinaryResources.GetInt(0)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            If doDesinShow(BinaryResources.GetInt(3)) Then dolImgShow(BinaryResources.GetInt(3)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            If doDesinShow(BinaryResources.GetInt(2)) Then dolImgShow(BinaryResources.GetInt(2)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            If doDesinShow(BinaryResources.GetInt(15)) Then dolImgShow(BinaryResources.GetInt(15)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            If doDesinShow(BinaryResources.GetInt(17)) Then dolImgShow(BinaryResources.GetInt(17)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            If doDesinShow(BinaryResources.GetInt(18)) Then dolImgShow(BinaryResources.GetInt(18)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            If doDesinShow(BinaryResources.GetInt(72)) Then dolImgShow(BinaryResources.GetInt(72)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            ' This writes into the caller's doDesinShow array, not just the local copy, so the
            ' flag for key 73 is reset every time the legend is drawn and is set again only
            ' through the key 20 branch below.
            doDesinShow(BinaryResources.GetInt(73)) = BinaryResources.GetInt(1) <> 0
            If doDesinShow(BinaryResources.GetInt(20)) Then
                dolImgShow(BinaryResources.GetInt(20)) = BinaryResources.GetInt(0) <> 0
                If UnitConversions.UseLiveUpdate Then doDesinShow(BinaryResources.GetInt(73)) = BinaryResources.GetInt(0) <> 0
                dolImgShow(BinaryResources.GetInt(73)) = doDesinShow(BinaryResources.GetInt(73))
                DoShow = BinaryResources.GetInt(0) <> 0
            End If

            If doDesinShow(BinaryResources.GetInt(21)) Then dolImgShow(BinaryResources.GetInt(21)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            If doDesinShow(BinaryResources.GetInt(69)) Then dolImgShow(BinaryResources.GetInt(69)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0

            ' Slot 81 is set here when slot 70 is on, but the key 81 block further down reassigns
            ' it whenever doDesinShow(81) is set, so that later block decides its final value.
            If doDesinShow(BinaryResources.GetInt(70)) Then
                dolImgShow(BinaryResources.GetInt(70)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0

                If doDesinShow(BinaryResources.GetInt(81)) Then dolImgShow(BinaryResources.GetInt(81)) = BinaryResources.GetInt(0) <> 0
            End If

            ' Slots 78 and 79 are shown only when slot 74 is on and UnitConversions.ShowMembers is
            ' set; slot 39 copies the caller's flag unchanged, so it may be False even in this
            ' branch.
            If doDesinShow(BinaryResources.GetInt(74)) Then
                dolImgShow(BinaryResources.GetInt(74)) = BinaryResources.GetInt(0) <> 0
                If UnitConversions.ShowMembers Then dolImgShow(BinaryResources.GetInt(78)) = BinaryResources.GetInt(0) <> 0
                If UnitConversions.ShowMembers Then dolImgShow(BinaryResources.GetInt(79)) = BinaryResources.GetInt(0) <> 0
                dolImgShow(BinaryResources.GetInt(39)) = doDesinShow(BinaryResources.GetInt(39))
                DoShow = BinaryResources.GetInt(0) <> 0
            End If

            If doDesinShow(BinaryResources.GetInt(75)) Then dolImgShow(BinaryResources.GetInt(75)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0

            ' Slots 76, 43 and 77 are considered only when UnitConversions.ConfirmExit is set;
            ' otherwise they stay at their default even if the caller enabled them.
            If UnitConversions.ConfirmExit Then
                If doDesinShow(BinaryResources.GetInt(76)) Then dolImgShow(BinaryResources.GetInt(76)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
                If doDesinShow(BinaryResources.GetInt(43)) Then dolImgShow(BinaryResources.GetInt(43)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
                If doDesinShow(BinaryResources.GetInt(77)) Then dolImgShow(BinaryResources.GetInt(77)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            End If

            ' Slot 81 is first given the key 1 value and is switched to the key 0 value only when
            ' the stage's load test index reaches the key 1 threshold and the project has load
            ' test records. This branch never sets DoShow.
            If doDesinShow(BinaryResources.GetInt(81)) Then
                dolImgShow(BinaryResources.GetInt(81)) = BinaryResources.GetInt(1) <> 0
                ' CurrentStageR.Stages is indexed with the key 1 value before the load test
                ' records are checked, so a missing stage entry throws here and ends the whole
                ' method through the Catch.
                If CurrentStageR.Stages(BinaryResources.GetInt(1)).LoadTestIndex >= BinaryResources.GetInt(1) AndAlso CountryLookup.Project3D.LoadTestRecords IsNot Nothing Then
                    dolImgShow(BinaryResources.GetInt(81)) = BinaryResources.GetInt(0) <> 0
                End If
            End If

            If doDesinShow(BinaryResources.GetInt(82)) Then dolImgShow(BinaryResources.GetInt(82)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            If doDesinShow(BinaryResources.GetInt(256)) Then dolImgShow(BinaryResources.GetInt(256)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0

            ' Slots 257 and 37 are considered only when the anchor at the key 1 index reports
            ' IsHelical. Slot 37 is nested inside, so it cannot appear without slot 257.
            If CurrentStageR.Anchors3(BinaryResources.GetInt(1)).IsHelical() AndAlso doDesinShow(BinaryResources.GetInt(257)) Then
                dolImgShow(BinaryResources.GetInt(257)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
                If doDesinShow(BinaryResources.GetInt(37)) Then dolImgShow(BinaryResources.GetInt(37)) = BinaryResources.GetInt(0) <> 0 : DoShow = BinaryResources.GetInt(0) <> 0
            End If

            ' These three slots only add entries to the legend when it is already being drawn;
            ' they do not set DoShow.
            If doDesinShow(BinaryResources.GetInt(172)) Then dolImgShow(BinaryResources.GetInt(172)) = BinaryResources.GetInt(0) <> 0
            If doDesinShow(BinaryResources.GetInt(259)) Then dolImgShow(BinaryResources.GetInt(259)) = BinaryResources.GetInt(0) <> 0
            If doDesinShow(BinaryResources.GetInt(174)) Then dolImgShow(BinaryResources.GetInt(174)) = BinaryResources.GetInt(0) <> 0


            ' Default vertical position for the legend, offset from the image origin by the value
            ' stored under key 42; the horizontal layout replaces it below.
            Dim iTotalAddPixels As Integer = nY_Image + BinaryResources.GetInt(42)

            If DoShow Then

                ' In the horizontal layout, the y position is the image top plus the plotted Y
                ' range in pixels (YScale times the Ymax to Ymin span) minus a stored offset,
                ' which puts the legend near the bottom of the plot area.
                If UserInput_is_To_Draw_Design_Horizontal = True Then iTotalAddPixels = CInt(nY_Image + DrawScaleSettings.YScale * (DrawScaleSettings.Ymax - DrawScaleSettings.Ymin) - BinaryResources.GetDouble(85))

                ' The two calls differ in the x position and in the tenth argument. When the
                ' legend is not drawn all in line, it is placed at the right edge of the plotted X
                ' range (XScale times the Xmax to Xmin span) minus a stored offset plus nXOffset1.
                ' The in-line layout uses a fixed offset from nX_Image instead, and nXOffset1 is
                ' ignored there.
                If UserInput_IsTo_Draw_All_In_Line = False Then
                    GraphDrawing2.DrawLegendAtXY_Custom(grLegend, nX_Image, nY_Image, DrawScaleSettings, Chart_Geotech, CInt(nX_Image + DrawScaleSettings.XScale * (DrawScaleSettings.Xmax - DrawScaleSettings.Xmin) - BinaryResources.GetDouble(97) + nXOffset1), iTotalAddPixels, dolImgShow, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(0) <> 0, UserInput_is_To_Draw_Design_Horizontal, UserInput_FontForLegend)
                Else
                    GraphDrawing2.DrawLegendAtXY_Custom(grLegend, nX_Image, nY_Image, DrawScaleSettings, Chart_Geotech, nX_Image + BinaryResources.GetInt(42), iTotalAddPixels, dolImgShow, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, UserInput_is_To_Draw_Design_Horizontal, UserInput_FontForLegend)

                End If

            End If
        Catch ex As Exception

        End Try

    End Sub

End Module
