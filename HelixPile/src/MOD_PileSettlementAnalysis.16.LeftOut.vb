' Works out, for each stress point along a pile, the shaft diameter, perimeter and plan widths,
' and the side area of the cylinder between the helical plates. These values go into the
' StressPoint arrays. Most routines turn a stress point index into a distance along the pile with
' StressPointDistanceFromStart. They then compare that distance with lengths such as LeXTERNAL,
' the grouted length, a fin span or a section in HP.Li. Set_Dshaft_AtStressPoints drives
' Return_ShaftGroutDiameterAtPoint and GetFinEffectiveDepthAtPosition for helical anchors, while
' the NH and StoneColumns routines read section lists shared through ModMain and Project3D.
' Return_CylinderGEO writes D_Cylinder and needs tf_cylinder already filled for the same points.
Imports HelixPile.ModMain

Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator
        ''' <summary>
        ''' Returns the shaft grout diameter
        ''' </summary>
        ''' <param name="SP"></param>
        ''' <param name="iP">The stress points index</param>
        ''' <param name="H"></param>
        ''' <param name="DS"></param>
        ''' <param name="HP"></param>
        ''' <returns></returns>
        Public Function Return_ShaftGroutDiameterAtPoint(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef iP As Integer, ByRef H As Helical_Anchor, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HP As Helical_Pile, OptIncludeExternalRC As Boolean, Optional MyFIN As PileFinModule.PileFinConfiguration = Nothing) As Double
            Dim ans As Double

            ' The result starts as the bare shaft diameter in ConvDX units. The RC, pipe and grout
            ' blocks below can only widen it through Math.Max, while the fin block at the end
            ' replaces it.
            ans = H.DP * DS.ProjectInfo.ConvDX

            ' Distance of this stress point along the pile; every length test below compares
            ' against it.
            Dim l As Double = StressPointDistanceFromStart(iP, SP)

            ' The RC casing counts only when the caller asks for it and the point lies within the
            ' first LeXTERNAL of the pile, while the external pipe below needs no option.
            If OptIncludeExternalRC Then
                If H.HasExternalRC Then
                    If l <= HP.LeXTERNAL Then
                        ans = Math.Max(ans, H.RC.Height * DS.ProjectInfo.ConvDX)
                    End If
                End If
            End If

            If H.HasExternalPipe Then
                If l <= HP.LeXTERNAL Then
                    ans = Math.Max(ans, H.ExternalPipe.DP * DS.ProjectInfo.ConvDX)
                End If
            End If

            ' With ShaftGroutLimitLength off the grout covers the whole shaft; with it on, only
            ' points up to Lfix + Lfree - ShaftGrout_Offset take the grout diameter, e.g. 6 + 4 -
            ' 2 = 8.
            If HP.ShaftIsGrouted Then
                If HP.ShaftGroutLimitLength = False Then
                    ans = Math.Max(ans, HP.ShaftGroutDiameter * DS.ProjectInfo.ConvDX)
                Else
                    Dim lgrs As Double = HP.Lfix + HP.Lfree - HP.ShaftGrout_Offset
                    If l <= lgrs Then
                        ans = Math.Max(ans, HP.ShaftGroutDiameter * DS.ProjectInfo.ConvDX)
                    End If
                End If
            End If

            ' Fins apply only when a configuration is passed and the point lies in the closed span
            ' from the fin start to start plus fin length; a negative start skips them.
            If H.HasFins Then
                If MyFIN IsNot Nothing Then
                    Dim ltot As Double = HP.GetLength
                    Dim lstartFIN As Double = H.MyFin.GetLstart(ltot, 0)
                    If lstartFIN >= 0 Then
                        If l >= lstartFIN And l <= lstartFIN + MyFIN.GetLength(DS.ProjectInfo.ConvDX) Then
                            Dim FINS As Double = MyFIN.ReturnFinAtDepth(l, DS.ProjectInfo.ConvLD, H.MyFin.Offset, True)
                            Dim Pfull As Double = MyFIN.ReturnPerimeterFull(ans, FINS)
                            Dim Pexc As Double = MyFIN.ReturnPerimeterArroundFins(ans, FINS)
                            ' The smaller of the full perimeter and the perimeter around the fins
                            ' is turned back into an equivalent diameter, e.g. 0.942 / π = 0.3;
                            ' this can come out smaller than the value built so far.
                            ans = Math.Min(Pfull, Pexc) / Math.PI
                        End If
                    End If
                End If
            End If


            Return ans


        End Function

        ''' <summary>
        ''' Adds the fin depth at LPOS to DP when LPOS lies in the closed span where the anchor's
        ''' fin arrangement places the fins on a pile of length LPILE. Outside that span, or with a
        ''' negative start, DP comes back unchanged, so passing DP = 0 yields the fin depth alone.
        ''' </summary>
        Public Function GetFinEffectiveDepthAtPosition(ByRef MyFIN As PileFinModule.PileFinConfiguration, ByRef LPOS As Double, ByRef H As Helical_Anchor, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DP As Double, ByRef LPILE As Double) As Double

            Dim lstartFIN As Double = H.MyFin.GetLstart(LPILE, 0)
            If lstartFIN >= 0 AndAlso (LPOS >= lstartFIN And LPOS <= lstartFIN + MyFIN.GetLength(MyI.ConvDX)) Then
                Dim FINS As Double = MyFIN.ReturnFinAtDepth(LPOS, MyI.ConvLD, lstartFIN, False)
                Return DP + FINS
            Else
                Return DP
            End If

        End Function

        ''' <summary>
        ''' Same rule as the overload above, but the fin start comes from a given arrangement
        ''' instead of the anchor, which lets Set_XYwidthsStressPointsNH walk each arrangement in
        ''' HP.MyFins.
        ''' </summary>
        Public Function GetFinEffectiveDepthAtPosition(ByRef MyFIN As PileFinModule.PileFinConfiguration, ByRef LPOS As Double, ByRef MyA As PileFinModule.PileFinArrangement, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DP As Double, ByRef LPILE As Double) As Double

            Dim lstartFIN As Double = MyA.GetLstart(LPILE, 0)
            If lstartFIN >= 0 AndAlso (LPOS >= lstartFIN And LPOS <= lstartFIN + MyFIN.GetLength(MyI.ConvDX)) Then
                Dim FINS As Double = MyFIN.ReturnFinAtDepth(LPOS, MyI.ConvLD, lstartFIN, False)
                Return DP + FINS
            Else
                Return DP
            End If

        End Function

        ''' <summary>
        ''' Returns the shaft grout perimeter 
        ''' </summary>
        ''' <param name="SP"></param>
        ''' <param name="iP">The stress points index</param>
        ''' <param name="H"></param>
        ''' <param name="DS"></param>
        ''' <param name="HP"></param>
        ''' <returns></returns>
        Public Function Return_ShaftGroutPerimeterAtPoint(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef iP As Integer, ByRef H As Helical_Anchor, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HP As Helical_Pile, Optional MyFIN As PileFinModule.PileFinConfiguration = Nothing) As Double
            Dim ans As Double

            ' ShaftDIAMETER is tracked apart from the perimeter so the fin step at the end can
            ' rebuild a perimeter from a diameter.
            Dim ShaftDIAMETER As Double = H.DP * DS.ProjectInfo.ConvDX
            ' A pipe section starts from π times its diameter, e.g. DP 0.3 gives 0.942; any other
            ' section type uses its user perimeter instead.
            ans = H.DP * Math.PI * DS.ProjectInfo.ConvDX

            If H.SectionType <> MOD_Helical.Helical_Anchor.SectionType_PIPE Then
                ans = H.PerimeterUser * DS.ProjectInfo.ConvDX
            End If

            Dim l As Double = StressPointDistanceFromStart(iP, SP)

            If HP.ShaftIsGrouted Then
                If HP.ShaftGroutLimitLength = False Then
                    ShaftDIAMETER = Math.Max(ShaftDIAMETER, HP.ShaftGroutDiameter * DS.ProjectInfo.ConvDX)

                    ' In the full-length grout case a non-pipe section keeps its user perimeter
                    ' whichever of shaft and grout is larger, while a pipe takes π times the
                    ' larger of the two diameters.
                    If H.SectionType <> MOD_Helical.Helical_Anchor.SectionType_PIPE Then
                        If H.DP >= HP.ShaftGroutDiameter Then
                            ans = H.PerimeterUser * DS.ProjectInfo.ConvDX
                        End If
                    Else
                        ans = ShaftDIAMETER * Math.PI
                    End If
                Else
                    ' Limited grout changes only points up to Lfix + Lfree - ShaftGrout_Offset;
                    ' there a non-pipe section at least as wide as the grout keeps its user
                    ' perimeter and a narrower one takes the grout circle.
                    Dim lgrs As Double = HP.Lfix + HP.Lfree - HP.ShaftGrout_Offset
                    If l <= lgrs Then
                        ShaftDIAMETER = Math.Max(ShaftDIAMETER, HP.ShaftGroutDiameter * DS.ProjectInfo.ConvDX)
                        If H.SectionType <> MOD_Helical.Helical_Anchor.SectionType_PIPE Then
                            If H.DP >= HP.ShaftGroutDiameter Then
                                ans = H.PerimeterUser * DS.ProjectInfo.ConvDX
                            Else
                                ans = ShaftDIAMETER * Math.PI
                            End If
                        Else
                            ans = ShaftDIAMETER * Math.PI
                        End If
                    End If
                End If
            End If

            ' Within LeXTERNAL the external pipe can only enlarge the perimeter, and its DP
            ' becomes the diameter the fin step works from.
            If H.HasExternalPipe Then
                If l <= HP.LeXTERNAL Then
                    ShaftDIAMETER = H.ExternalPipe.DP
                    ans = Math.Max(ans, Math.PI * H.ExternalPipe.DP * DS.ProjectInfo.ConvDX)
                End If
            End If

            ' The RC casing replaces the perimeter outright rather than through Math.Max, and
            ' since it runs after the pipe block it wins when both exist; unlike the diameter
            ' routine it needs no option flag.
            If H.HasExternalRC Then
                If l <= HP.LeXTERNAL Then
                    ShaftDIAMETER = H.RC.Height
                    ans = H.RC.Height * Math.PI * DS.ProjectInfo.ConvDX
                End If
            End If

            ' Fins change the result only where the fin depth at the point is positive, and then
            ' the perimeter becomes the smaller of the full and around-fins perimeters of
            ' ShaftDIAMETER.
            If H.HasFins Then
                If MyFIN IsNot Nothing Then
                    Dim ltot As Double = HP.GetLength
                    Dim lstartFIN As Double = H.MyFin.GetLstart(ltot, 0)
                    If lstartFIN >= 0 Then
                        If l >= lstartFIN And l <= lstartFIN + MyFIN.GetLength(DS.ProjectInfo.ConvDX) Then
                            Dim FINS As Double = MyFIN.ReturnFinAtDepth(l, DS.ProjectInfo.ConvLD, lstartFIN, True)
                            If FINS > 0 Then
                                Dim Pfull As Double = MyFIN.ReturnPerimeterFull(ShaftDIAMETER, FINS)
                                Dim Pexc As Double = MyFIN.ReturnPerimeterArroundFins(ShaftDIAMETER, FINS)
                                ans = Math.Min(Pfull, Pexc)
                            End If

                        End If
                    End If
                End If
            End If


            Return ans


        End Function

        ''' <summary>
        ''' Fills D_Shaft for a pile built from non-helical sections. Each point takes the diameter
        ''' of the first HP.Li section containing it, or a value interpolated at r when that section
        ''' has IsTampered set.
        ''' </summary>
        Public Sub Set_Dshaft_AtStressPointsNH(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile)


            Dim ns As Integer = SP.X.GetUpperBound(0)
            Dim i As Integer
            For i = 0 To ns
                Dim L As Double = StressPointDistanceFromStart(i, SP)

                Dim j As Integer
                Dim n As Integer = HP.Li.Count
                ' iSection has no initializer, so when no section contains L it keeps the value
                ' from the previous point (0 for the first), as a VB local in a loop body is not
                ' reset on each pass.
                Dim iSection As Integer

                For j = 1 To n
                    If HP.Li(j - 1).isWithIn(L) Then
                        iSection = j - 1
                        Exit For
                    End If
                Next

                SP.D_Shaft(i) = ModMain.NonHelicalSections(HP.Li(iSection).NonHelicalIndex).getD
                ' r is the fraction of the section length already covered, e.g. Li = 2, dL = 4 and
                ' L = 3 give r = 0.25.
                Dim r As Single = (L - HP.Li(iSection).Li) / HP.Li(iSection).dL

                If HP.Li(iSection).IsTampered Then
                    SP.D_Shaft(i) = ModMain.NonHelicalSections(HP.Li(iSection).NonHelicalIndex).getD(r, HP.Li(iSection).PreviousSection, True)
                End If

            Next

        End Sub

        Public Sub Set_XYwidthsStressPointsNH(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile, ByRef MyI As ProjectInfoHelper.ProjectInfo2)

            ' Hs and Bs hold one x and one y width per non-helical section in ConvDX units,
            ' indexed below by NonHelicalIndex and PreviousSection; a section without a concrete
            ' section adds no entry.
            Dim Hs As New List(Of Double)
            Dim Bs As New List(Of Double)
            Dim i As Integer
            Dim n As Integer = ModMain.NonHelicalSections.Count - 1

            For i = 0 To n

                Dim CS As ConcreteSection = ModMain.NonHelicalSections(i).getConcreteSection

                If CS IsNot Nothing Then
                    Select Case CS.Type
                        ' Square and round sections both take FlangeWidth as the x width and
                        ' Height as the y width.
                        Case CONCRETESECTIONTYPE.SQUARE
                            Hs.Add(CS.FlangeWidth * MyI.ConvDX)
                            Bs.Add(CS.Height * MyI.ConvDX)
                        Case CONCRETESECTIONTYPE.CIRCULAR, CONCRETESECTIONTYPE.CIRCULARVOID
                            Hs.Add(CS.FlangeWidth * MyI.ConvDX)
                            Bs.Add(CS.Height * MyI.ConvDX)
                        ' For a steel-beam section the first beam sets the widths: a round or
                        ' hollow round shape uses D both ways, any other uses bf across and D
                        ' along.
                        Case CONCRETESECTIONTYPE.BMS
                            'BMS
                            Select Case CS.SteelBeams(0).SteelSection.Type
                                Case DeepEx.BiMaterialSectionType.Circular, DeepEx.BiMaterialSectionType.CircularHollow
                                    Hs.Add(CS.SteelBeams(0).SteelSection.D * MyI.ConvDX)
                                    Bs.Add(CS.SteelBeams(0).SteelSection.D * MyI.ConvDX)
                                Case Else
                                    Hs.Add(CS.SteelBeams(0).SteelSection.bf * MyI.ConvDX)
                                    Bs.Add(CS.SteelBeams(0).SteelSection.D * MyI.ConvDX)
                            End Select
                        ' Every other type, the plain rectangle included, is treated as Height
                        ' wide in both directions.
                        Case Else
                            Hs.Add(CS.Height * MyI.ConvDX)
                            Bs.Add(CS.Height * MyI.ConvDX)
                    End Select
                End If
            Next

            Dim ns As Integer = SP.X.GetUpperBound(0)

            For i = 0 To ns

                Dim L As Double = StressPointDistanceFromStart(i, SP)

                Dim j As Integer
                Dim n2 As Integer = HP.Li.Count
                Dim iSection As Integer

                For j = 1 To n2
                    If HP.Li(j - 1).isWithIn(L) Then
                        iSection = j - 1
                        Exit For
                    End If
                Next

                Dim r As Single = (L - HP.Li(iSection).Li) / HP.Li(iSection).dL

                ' When IsTampered is set the widths run linearly from the previous section to this
                ' one, e.g. 0.4 to 0.6 at r = 0.25 gives 0.45.
                If HP.Li(iSection).IsTampered Then
                    Dim xb As Double = Hs(HP.Li(iSection).NonHelicalIndex)
                    Dim yb As Double = Bs(HP.Li(iSection).NonHelicalIndex)
                    Dim x1 As Double = Hs(HP.Li(iSection).PreviousSection)
                    Dim y1 As Double = Bs(HP.Li(iSection).PreviousSection)

                    SP.xWidth(i) = x1 + (xb - x1) * r
                    SP.yWidth(i) = y1 + (yb - y1) * r
                Else
                    SP.xWidth(i) = Hs(HP.Li(iSection).NonHelicalIndex)
                    SP.yWidth(i) = Bs(HP.Li(iSection).NonHelicalIndex)
                End If

            Next

            'p.23 handbook new
            Dim xW As Double
            Dim yW As Double
            Dim XA As Double
            Dim YA As Double
            Dim FinI1 As Double
            ' Fins can only widen the widths just set. Each arrangement is looked up by its tag in
            ' the project's fin configurations, and a negative index or fin start skips it.
            If HP.MyFins.Count > 0 Then
                Dim LPILE As Double = HP.GetLength

                For Each FINO As PileFinModule.PileFinArrangement In HP.MyFins

                    Dim iNAGRANG2 As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, FINO.ConfigTag)
                    If iNAGRANG2 >= 0 Then
                        Dim MyFIN As PileFinModule.PileFinConfiguration = MOD_3D_Project.Project3D.PileFinConfigs(iNAGRANG2).Clone(True)
                        Dim LFINSTART As Double = FINO.GetLstart(LPILE, 0)
                        Dim _Ltot As Double = MyFIN.GetLength(MOD_3D_Project.Project3D.GeneralInfo.ConvDX)
                        Dim LFINSTOP As Double = LFINSTART + _Ltot
                        If LFINSTART >= 0 Then
                            Dim ns2 As Integer = SP.X.GetUpperBound(0)
                            For i = 0 To ns2

                                Dim L As Double = StressPointDistanceFromStart(i, SP)

                                ' Each arrangement with a valid start clears D_FINS at every point
                                ' before filling its own span, which is closed at the start and
                                ' open at the end.
                                SP.D_FINS(i) = 0
                                If L >= LFINSTART And L < LFINSTOP Then

                                    ' DP = 0 makes DPE the fin depth alone, which the next line
                                    ' scales by ConvDX.
                                    Dim DPE As Double = GetFinEffectiveDepthAtPosition(MyFIN, L, FINO, MOD_3D_Project.Project3D.GeneralInfo, 0, LPILE)

                                    DPE = DPE * MOD_3D_Project.Project3D.GeneralInfo.ConvDX
                                    yW = SP.yWidth(i)

                                    ' XA and YA are spans across the section plus a fin on each
                                    ' side, e.g. DPE 0.1 and a width of 0.3 give 0.5.
                                    XA = 2 * DPE + yW
                                    YA = 2 * DPE + SP.xWidth(i)
                                    SP.D_FINS(i) = XA

                                    ' Two plates form one straight blade, so the span is projected
                                    ' on x by cos θ and on y by sin θ. At θ = 0 the x width
                                    ' becomes XA and y keeps its section width.
                                    If MyFIN.NPLATES = 2 Then
                                        xW = Math.Abs(XA * Math.Cos(ToRadians(FINO.THETA_DEG)))
                                        yW = Math.Abs(YA * Math.Sin(ToRadians(FINO.THETA_DEG)))
                                        SP.xWidth(i) = Math.Max(SP.xWidth(i), xW)
                                        SP.yWidth(i) = Math.Max(SP.yWidth(i), yW)
                                    Else

                                        ' For other plate counts the plates sit 2π/NPLATES apart
                                        ' starting from THETA_DEG, and the widths become the
                                        ' bounding box of their tips, each half a span from the
                                        ' axis.
                                        Dim Theta0 As Double = ToRadians(FINO.THETA_DEG)
                                        Dim Theta As Double = 2 * Math.PI / MyFIN.NPLATES
                                        Dim Ff As Double
                                        Dim [iF] As Integer

                                        Dim minX_F As Double
                                        Dim maxX_F As Double
                                        Dim minY_F As Double
                                        Dim maxY_F As Double
                                        Dim ddiw As Double

                                        FinI1 = DPE

                                        For [iF] = 1 To MyFIN.NPLATES

                                            ' A plate within about 45° of the x axis (|cos| ≥
                                            ' 0.707) uses XA as its span; any other uses YA.
                                            If Math.Abs(Math.Cos(Theta0)) >= 0.707 Then ' forma rettangolare
                                                ddiw = XA
                                            Else
                                                ddiw = YA
                                            End If

                                            Ff = 0.5 * ddiw * Math.Cos(Theta0)
                                            Dim Ft As Double = 0.5 * ddiw * Math.Sin(Theta0)

                                            ' The extremes start at zero and only widen, so the
                                            ' box always includes the axis. E.g. three plates from
                                            ' 90° with XA = YA = 0.6 have tips at x 0, -0.26, 0.26
                                            ' and y 0.3, -0.15, -0.15, a box of 0.52 by 0.45.
                                            minX_F = Math.Min(Ff, minX_F)
                                            maxX_F = Math.Max(Ff, maxX_F)
                                            minY_F = Math.Min(Ft, minY_F)
                                            maxY_F = Math.Max(Ft, maxY_F)

                                            Theta0 += Theta

                                        Next

                                        SP.xWidth(i) = Math.Max(SP.xWidth(i), Math.Abs(maxX_F - minX_F))
                                        SP.yWidth(i) = Math.Max(SP.yWidth(i), Math.Abs(maxY_F - minY_F))
                                    End If


                                End If
                            Next
                        End If


                    End If
                Next

            End If
        End Sub

        ''' <summary>
        ''' Stone-column counterpart of Set_Dshaft_AtStressPointsNH: diameters come from
        ''' Project3D.StoneColumnSections and getDside interpolates when IsTampered is set. The
        ''' section search and the carry-over of iSection work the same way.
        ''' </summary>
        Public Sub Set_Dshaft_AtStressPointsStoneColumns(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile)

            Dim ns As Integer = SP.X.GetUpperBound(0)
            Dim i As Integer
            For i = 0 To ns
                Dim L As Double = StressPointDistanceFromStart(i, SP)

                Dim j As Integer
                Dim n As Integer = HP.Li.Count
                Dim iSection As Integer

                For j = 1 To n
                    If HP.Li(j - 1).isWithIn(L) Then
                        iSection = j - 1
                        Exit For
                    End If
                Next

                SP.D_Shaft(i) = MOD_3D_Project.Project3D.StoneColumnSections.Item(HP.Li(iSection).NonHelicalIndex).Diameter

                Dim r As Single = (L - HP.Li(iSection).Li) / HP.Li(iSection).dL

                If HP.Li(iSection).IsTampered Then
                    SP.D_Shaft(i) = MOD_3D_Project.Project3D.StoneColumnSections.Item(HP.Li(iSection).NonHelicalIndex).getDside(r, HP.Li(iSection).PreviousSection, True)
                End If

            Next

        End Sub

        Public Sub Set_XYwidthsStressPointsStoneColumns(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile, ByRef MyI As ProjectInfoHelper.ProjectInfo2)

            ' Each stone column counts as round, so its diameter serves as both widths, taken as
            ' stored with no ConvDX factor.
            Dim Hs As New List(Of Double)
            Dim Bs As New List(Of Double)

            For Each SC As StoneColumn In MOD_3D_Project.Project3D.StoneColumnSections
                Hs.Add(SC.Diameter)
                Bs.Add(SC.Diameter)
            Next

            Dim ns As Integer = SP.X.GetUpperBound(0)
            Dim i As Integer
            For i = 0 To ns

                Dim L As Double = StressPointDistanceFromStart(i, SP)

                Dim j As Integer
                Dim n As Integer = HP.Li.Count
                Dim iSection As Integer

                For j = 1 To n
                    If HP.Li(j - 1).isWithIn(L) Then
                        iSection = j - 1
                        Exit For
                    End If
                Next

                Dim r As Single = (L - HP.Li(iSection).Li) / HP.Li(iSection).dL

                ' Same linear blend as for non-helical sections; no fin widening follows for stone
                ' columns.
                If HP.Li(iSection).IsTampered Then
                    Dim xb As Double = Hs(HP.Li(iSection).NonHelicalIndex)
                    Dim yb As Double = Bs(HP.Li(iSection).NonHelicalIndex)
                    Dim x1 As Double = Hs(HP.Li(iSection).PreviousSection)
                    Dim y1 As Double = Bs(HP.Li(iSection).PreviousSection)

                    SP.xWidth(i) = x1 + (xb - x1) * r
                    SP.yWidth(i) = y1 + (yb - y1) * r
                Else
                    SP.xWidth(i) = Hs(HP.Li(iSection).NonHelicalIndex)
                    SP.yWidth(i) = Bs(HP.Li(iSection).NonHelicalIndex)
                End If

            Next


        End Sub

        ''' <summary>
        ''' Set Dshaft stress points
        ''' </summary>
        ''' <param name="SP"></param>
        ''' <param name="H"></param>
        ''' <param name="DS"></param>
        ''' <param name="HP"></param>
        ''' <param name="OptIncludeExternalRC"></param>
        Public Sub Set_Dshaft_AtStressPoints(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef H As Helical_Anchor, ByRef DS As SummaryTableBuilder.DesignSection, ByRef HP As Helical_Pile, OptIncludeExternalRC As Boolean, OptConsiderFINS As Boolean)


            ' A fin configuration is looked up only when the anchor has fins and the caller asks
            ' for them. Without one, every point gets the plain diameter as D_Shaft, xWidth and
            ' yWidth, and zero D_FINS.
            Dim MyFIN As PileFinModule.PileFinConfiguration = Nothing
            If H.HasFins And OptConsiderFINS Then
                Dim finConfigIndex As Integer = PileFinModule.PileFinConfiguration.ReturnIndexFromTag(MOD_3D_Project.Project3D.PileFinConfigs, H.MyFin.ConfigTag)
                MyFIN = MOD_3D_Project.Project3D.PileFinConfigs(finConfigIndex)
            End If

            If MyFIN Is Nothing Then
                Dim ns As Integer = SP.X.GetUpperBound(0)
                Dim i As Integer
                For i = 0 To ns
                    ' The diameter comes back in ConvDX units and is scaled by ConvLD before it is
                    ' stored.
                    SP.D_Shaft(i) = Return_ShaftGroutDiameterAtPoint(SP, i, H, DS, HP, OptIncludeExternalRC) * DS.ProjectInfo.ConvLD
                    SP.D_FINS(i) = 0
                    SP.xWidth(i) = SP.D_Shaft(i)
                    SP.yWidth(i) = SP.D_Shaft(i)
                Next
            Else
                Dim LPILE As Double = HP.GetLength
                Dim LFINSTART As Double = H.MyFin.GetLstart(LPILE, 0)

                Dim _Ltot As Double = MyFIN.GetLength(DS.ProjectInfo.ConvDX)

                Dim LFINSTOP As Double = LFINSTART + _Ltot
                ' With a fin configuration but a negative fin start, no array is written at all,
                ' so earlier values stay.
                If LFINSTART >= 0 Then
                    Dim ns As Integer = SP.X.GetUpperBound(0)
                    Dim i As Integer
                    For i = 0 To ns

                        Dim L As Double = StressPointDistanceFromStart(i, SP)
                        SP.D_Shaft(i) = Return_ShaftGroutDiameterAtPoint(SP, i, H, DS, HP, OptIncludeExternalRC) * DS.ProjectInfo.ConvLD
                        SP.D_FINS(i) = 0

                        ' Only points in the half-open fin span get fin widths; the rest keep a
                        ' round footprint of D_Shaft.
                        If L >= LFINSTART And L < LFINSTOP Then

                            SP.xWidth(i) = SP.D_Shaft(i)
                            SP.yWidth(i) = SP.D_Shaft(i)

                            ' Here DPE is the stored shaft diameter plus the fin depth, through
                            ' the anchor overload.
                            Dim DPE As Double = GetFinEffectiveDepthAtPosition(MyFIN, L, H, DS.ProjectInfo, SP.D_Shaft(i), LPILE)

                            ' D_FINS is the equivalent diameter from the fin perimeter, got by
                            ' passing the configuration back into
                            ' Return_ShaftGroutDiameterAtPoint.
                            Dim DF As Double = Return_ShaftGroutDiameterAtPoint(SP, i, H, DS, HP, OptIncludeExternalRC, MyFIN)
                            SP.D_FINS(i) = DF * DS.ProjectInfo.ConvLD


                            ' Two plates: the span 2·DPE + D_Shaft is projected on the axes by
                            ' THETA_DEG, and neither width drops below D_Shaft.
                            If MyFIN.NPLATES = 2 Then
                                Dim xW As Double
                                Dim yW As Double
                                DPE = 2 * DPE + SP.D_Shaft(i)
                                xW = Math.Abs(DPE * Math.Cos(ToRadians(H.MyFin.THETA_DEG)))
                                yW = Math.Abs(DPE * Math.Sin(ToRadians(H.MyFin.THETA_DEG)))
                                SP.xWidth(i) = Math.Max(SP.xWidth(i), xW)
                                SP.yWidth(i) = Math.Max(SP.yWidth(i), yW)
                            Else

                                ' Plates sit 2π/NPLATES apart with tips at DPE / 2 from the axis;
                                ' e.g. DPE 0.4 and four plates from 0° put tips at ±0.2 on each
                                ' axis, a 0.4 by 0.4 box.
                                Dim Theta0 As Double = ToRadians(H.MyFin.THETA_DEG)
                                Dim Theta As Double = 2 * Math.PI / MyFIN.NPLATES
                                Dim Ff As Double
                                Dim [iF] As Integer

                                Dim minX_F As Double
                                Dim maxX_F As Double
                                Dim minY_F As Double
                                Dim maxY_F As Double

                                For [iF] = 1 To MyFIN.NPLATES
                                    Ff = 0.5 * DPE * Math.Cos(Theta0)
                                    Dim Ft As Double = 0.5 * DPE * Math.Sin(Theta0)
                                    minX_F = Math.Min(Ff, minX_F)
                                    maxX_F = Math.Max(Ff, maxX_F)
                                    minY_F = Math.Min(Ft, minY_F)
                                    maxY_F = Math.Max(Ft, maxY_F)
                                    Theta0 += Theta
                                Next

                                SP.xWidth(i) = Math.Max(SP.xWidth(i), Math.Abs(maxX_F - minX_F))
                                SP.yWidth(i) = Math.Max(SP.yWidth(i), Math.Abs(maxY_F - minY_F))
                            End If


                        Else
                            SP.xWidth(i) = SP.D_Shaft(i)
                            SP.yWidth(i) = SP.D_Shaft(i)
                        End If

                    Next

                End If
            End If

        End Sub

        ''' <summary>
        ''' Integrates the side resistance over the cylinder between the outer helical plates, using
        ''' widths from the shaft, plates, external pipe, grout and RC casing. It also stores each
        ''' point's width in D_Cylinder. With a plate upper bound of 0 nothing runs and the function
        ''' returns 0.
        ''' </summary>
        Public Function Return_CylinderGEO(ByRef H As Helical_Anchor, ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile) As Double
            Dim ShaftDIAMETER As Double = H.DP
            Dim MyI As ProjectInfoHelper.ProjectInfo2 = DS.ProjectInfo

            Dim [iS] As Integer = HP.MyPlates.GetUpperBound(0)

            If [iS] <> 0 Then

                    ' A virtual last plate farther than 2.5 plate diameters from the previous one
                    ' is left out, e.g. D 0.3 allows at most 0.75.
                    If HP.MyPlates([iS]).IsVirtualPlate = True Then
                        Dim dPlates As Double = Math.Sqrt((HP.MyPlates([iS]).X - HP.MyPlates([iS] - 1).X) ^ 2 + (HP.MyPlates([iS]).Z - HP.MyPlates([iS] - 1).Z) ^ 2 + (HP.MyPlates([iS]).Y - HP.MyPlates([iS] - 1).Y) ^ 2)
                        If dPlates > HP.MyPlates([iS]).D * 2.5 * DS.ProjectInfo.ConvDX Then [iS] -= 1
                    End If


                    Dim ns As Integer = SP.Z.GetUpperBound(0)

                    Dim zStress(ns) As Double
                    Dim wwSTRESS(ns) As Double

                    Dim iP As Integer
                    Dim zH([iS]) As Double
                    Dim DH([iS]) As Double
                    Dim ii As Integer
                    Dim dSH As Double = ShaftDIAMETER * DS.ProjectInfo.ConvDX
                    ' dGH and DExt stay -1 unless grout, RC or a pipe sets them.
                    Dim dGH As Double = -1
                    Dim DExt As Double = -1

                    If H.HasExternalPipe Then
                        DExt = (H.ExternalPipe.DP) * DS.ProjectInfo.ConvDX
                    End If

                    If HP.ShaftIsGrouted Then
                        dGH = Math.Max(dSH, HP.ShaftGroutDiameter * DS.ProjectInfo.ConvDX)
                    End If

                    ' The RC height overrides the grout diameter when both are present.
                    If H.HasExternalRC Then
                        dGH = H.RC.Height * DS.ProjectInfo.ConvDX
                    End If

                    'save diameters at plates
                    For iP = [iS] To 0 Step -1
                        ' Plates are stored in reverse, so zH(0) and DH(0) belong to
                        ' HP.MyPlates(iS); zH is the straight distance from the first stress point
                        ' to each plate.
                        ii = [iS] - iP
                        zH(ii) = Math.Sqrt((SP.X(0) - HP.MyPlates(iP).X) ^ 2 + (SP.Z(0) - HP.MyPlates(iP).Z) ^ 2 + (SP.Y(0) - HP.MyPlates(iP).Y) ^ 2)
                        DH(ii) = HP.MyPlates(iP).D * DS.ProjectInfo.ConvDX
                        Select Case HP.MyPlates(iP).Shape
                            Case MOD_Helical.Helical_Plate.SHAPE_RECT
                                ' (2D + 2B)/π gives a circle with the rectangle's perimeter, e.g.
                                ' D 0.3 and B 0.2 give 1.0/π ≈ 0.318.
                                DH(ii) = (2 * DH(ii) + 2 * HP.MyPlates(iP).B * DS.ProjectInfo.ConvDX) / Math.PI 'circumference
                            Case MOD_Helical.Helical_Plate.SHAPE_RECT_TWOBLADE
                                DH(ii) = 2 * (HP.MyPlates(iP).Bext + 0.5 * (HP.MyPlates(iP).B + HP.MyPlates(iP).Bext) * DS.ProjectInfo.ConvDX) / Math.PI
                            Case MOD_Helical.Helical_Plate.SHAPE_CIRCULAR
                                'dl is defined as the diameter of a circle having the same area as the flat projected area of the helical plate.
                                DH(ii) = 4 * DH(ii) / Math.PI
                        End Select
                    Next


                    ' LfreeCond is the reach of the grout or casing: the last point's distance
                    ' minus ShaftGrout_Offset for limited grout, or LeXTERNAL when an RC casing
                    ' exists, which takes over; otherwise -1.
                    Dim LfreeCond As Double = -1

                    If HP.ShaftIsGrouted = True And HP.ShaftGroutLimitLength = True Then
                        LfreeCond = StressPointDistanceFromStart(ns, SP) - HP.ShaftGrout_Offset
                    End If

                    If H.HasExternalRC Then
                        LfreeCond = HP.LeXTERNAL
                    End If


                    For iP = 0 To ns
                        zStress(iP) = StressPointDistanceFromStart(iP, SP)

                        ' Before the first plate reached the width is the shaft, at that plate
                        ' (equal after rounding to five decimals) its width, past the last plate
                        ' that plate's width, and in between Find_VALatX interpolates on zH and
                        ' DH.
                        If zStress(iP) < zH(0) Then
                            wwSTRESS(iP) = dSH
                        Else
                            If Math.Round(zStress(iP), 5) = Math.Round(zH(0), 5) Then
                                wwSTRESS(iP) = DH(0)
                            Else
                                If zStress(iP) >= zH([iS]) Then
                                    wwSTRESS(iP) = DH([iS])
                                Else
                                    Find_VALatX(zH, DH, zStress(iP), wwSTRESS(iP), 0)
                                End If

                            End If
                        End If

                        ' Shaft, pipe and grout only widen the width, but within LfreeCond the RC
                        ' casing replaces it.
                        wwSTRESS(iP) = Math.Max(wwSTRESS(iP), dSH)

                        If H.HasExternalPipe Then
                            If zStress(iP) <= HP.LeXTERNAL Then
                                wwSTRESS(iP) = Math.Max(wwSTRESS(iP), DExt)
                            End If
                        End If

                        If HP.ShaftIsGrouted Then
                            If HP.ShaftGroutLimitLength Then
                                If zStress(iP) <= LfreeCond Then wwSTRESS(iP) = Math.Max(wwSTRESS(iP), dGH)
                            Else
                                wwSTRESS(iP) = Math.Max(wwSTRESS(iP), dGH)
                            End If

                        End If

                        If H.HasExternalRC Then
                            If zStress(iP) <= LfreeCond Then wwSTRESS(iP) = dGH
                        End If

                        SP.D_Cylinder(iP) = wwSTRESS(iP) * DS.ProjectInfo.ConvLD

                    Next

                    ' The ends are pinned: the first point to distance 0 and the last to Lfix +
                    ' Lfree with the larger of last plate and shaft width, and D_Cylinder is
                    ' rewritten for that last point.
                    iP = 0
                    zStress(0) = 0
                    iP = ns
                    zStress(ns) = (HP.Lfix + HP.Lfree)
                    wwSTRESS(ns) = Math.Max(DH([iS]), dSH)
                    SP.D_Cylinder(iP) = wwSTRESS(iP) * DS.ProjectInfo.ConvLD

                    Dim PPP(ns) As Double, ALFA(ns) As Double
                    ALFA(0) = 0
                    Dim D1 As Double
                    Dim D2 As Double
                    ' ALFA is the slope angle of the outline between consecutive points from their
                    ' half widths. Its |cos| scales π·width·tf_cylinder, and the first point's
                    ' angle is 0.
                    For iP = 1 To ns
                        D1 = wwSTRESS(iP - 1) / 2
                        D2 = wwSTRESS(iP) / 2
                        ALFA(iP) = FindAnglefromX(zStress(iP - 1), D1, zStress(iP), D2)
                    Next
                    For iP = 0 To ns
                        PPP(iP) = wwSTRESS(iP) * SP.tf_cylinder(iP) * Math.PI * Math.Abs(Math.Cos(ALFA(iP)))
                    Next

                    ' Only the stretch between the distances of the two outer plates is
                    ' integrated.
                    Return_CylinderGEO = Integral_Array(zStress, PPP, zH(0), zH([iS]))

            End If
        End Function

        ''' ConcreteSection.Type codes as the section descriptions read them: 0 rectangle, 4 round, 7 round with a
        ''' void, 8 square, 9 the section of steel beams.
        Private Enum CONCRETESECTIONTYPE As Integer
            SIMPLE_CONCRETE = 0
            CIRCULAR = 4
            CIRCULARVOID = 7
            SQUARE = 8
            BMS = 9
            ''' <summary>
            ''' STEELBEAM shares the value 9 with BMS, so a Case on either matches the same
            ''' sections.
            ''' </summary>
            STEELBEAM = BMS
            ' The section drawn from its slices' contours (SectionState.SetDrawScale's type 20, the
            ' type SetFromConcreteSection copies from the concrete section).
            DetailedSection = 20
        End Enum
    End Class

End Module
