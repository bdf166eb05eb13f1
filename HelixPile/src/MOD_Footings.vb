' Turns footings into drawings and into slice loads for slope-stability checks. Draw_Footings
' paints each footing's plan view and, when the footing is active in the stage and has piles, its
' piles. P_FootingWithinSlice spreads a footing's stage load over its base area and keeps the
' share that lies over a slice strip and above the slip line. Qy_footings sums that share over
' every footing and slice into the surface's gravity loads, and MP_FootingWithinSlice turns the
' same share into a moment about a given x. The other routines keep footing stage arrays in step
' with the design sections, remove a footing and run reinforcement optimisation.
Partial Module MOD_Footings

    Public Footings As New List(Of Footing)

    Sub Draw_Footings(ByRef g As Drawing.Graphics, ByRef FF As List(Of Footing), ByRef MyN As Integer, ByRef MyG As GraphDrawing2.GraphSettings, ByVal Xo As Double, ByVal Yo As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ConsiderYlims As Boolean, y1Min As Double, y1Max As Double)
        Dim i As Integer
        For i = 0 To FF.Count - 1


            With FF(i)
                ' draw the footing plan view
                FF(i).DrawOnRotatedAxis(g, MyG.XScale, MyG.YScale, MyG, MyN, Xo, Yo, MyI, True, True, DS.AngleFromY, 0, 0)
                ' draw the piles as if they were following the plan view
                If FF(i).IsActive(MyN) = True And FF(i).Piles.Count > 0 Then
                    FF(i).DrawSideViewPiles(g, MyG, MyN, Xo, Yo, MyI, ModMain.NonHelicalSections, ModMain.HelicalAnchors, ModMain.ShowTransparentModel, ModMain.ShowTransparentLevel, ModMain.MyFontSmall, 0, ConsiderYlims, y1Min, y1Max, False)

                End If
            End With
        Next i
    End Sub

    Function P_FootingWithinSlice(ByRef F1 As Footing, ByRef MyN As Integer, ByRef y1 As Double, ByRef y2 As Double, ByRef x1 As Double, ByRef x2 As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef zB1 As Double, ByRef zB2 As Double, ByRef P3 As CountryLookup.ProjectModel) As Double
        Dim FX As Double = 0
        Dim L1, X5, Y5 As Double
        If F1.IsActive(MyN) = True Then
            Dim P1 As Double
            ' P1 is the average bearing pressure, which is the stage load divided by the base
            ' area. A zero base width gives a non-finite pressure here.
            P1 = F1.Pressures(MyN) / (F1.BaseWidthX * F1.BaseWidthY) 'check

            Try
                ' A surface footing always loads the slice with its full overlap area, whatever
                ' the depth of the slip line.
                If F1.IsSurface = True Then
                    L1 = F1.A_FootingWithinXY(x1, x2, y1, y2) ' the load will be reported as a load line in the cross section's plane
                    FX = P1 * L1 ' if the invetigated slice lies within the footring
                ElseIf ModMain.Y_SurfaceGeneral(MyN, F1.CenterX, DS) >= F1.BaseElevation Then ' the load will be reported as a location in the cross section's plane
                    L1 = F1.A_FootingWithinXY(x1, x2, y1, y2) ' if the invetigated slice lies within the footring
                    If L1 > 0 Then
                        ' x0 is the footing's right edge and x9 its left edge.
                        Dim x0 As Double = F1.CenterX + F1.BaseWidthX / 2
                        Dim x9 As Double = F1.CenterX - F1.BaseWidthX / 2
                        If F1.BaseElevation >= Math.Min(zB1, zB2) Then
                            If zB1 = zB2 And F1.BaseElevation >= zB1 Then
                                FX = L1 * P1
                            ElseIf F1.BaseElevation >= Math.Max(zB1, zB2) Then
                                FX = L1 * P1
                            Else
                                ' LinesIntersect returns X5, where the line through the footing's
                                ' right edge at base elevation meets the slice base. If the two do
                                ' not meet, no load is added.
                                If LinesIntersect(x0, F1.BaseElevation, 0, x1, zB1, x2, zB2, X5, Y5) = True Then ' the footing lies between these two points
                                    If zB1 > zB2 Then
                                        If X5 < x0 Then
                                            If x9 <= x0 And x0 > X5 Then
                                                Dim fx1, fx2 As Double
                                                fx1 = Math.Min(x0, x2)
                                                fx2 = Math.Max(X5, x9)
                                                ' The overlap load is scaled by the part of the
                                                ' footing's span that lies above the slip line,
                                                ' taken over its overlap with the slice. Example:
                                                ' x9=2, x0=6, x1=3, x2=5, X5=4 gives (5-4)/(5-3)=0.5
                                                ' of P1*L1.
                                                FX = P1 * L1 * (fx1 - fx2) / (Math.Min(x0, x2) - Math.Max(x9, x1))
                                            End If
                                        End If
                                    ElseIf zB1 < zB2 Then
                                        If X5 > x9 Then
                                            If X5 > x9 And X5 <= x0 Then
                                                Dim fx1, fx2 As Double
                                                fx1 = Math.Min(x0, x2)
                                                fx2 = Math.Max(X5, x9)
                                                FX = P1 * L1 * (fx1 - fx2) / (Math.Min(x0, x2) - Math.Max(x9, x1))
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        Return FX
    End Function
    ''' <summary>
    ''' LFP multiplies every footing load, and y1..y2 is the strip width along the section.
    ''' </summary>
    Sub Qy_footings(ByRef MyN As Integer, ByRef S As SlopeStability2.SlopeSurfaceData, ByRef DS As SummaryTableBuilder.DesignSection, ByRef F1 As List(Of Footing), ByRef y1 As Double, ByRef y2 As Double, ModifyToLinear As Boolean, ByRef LFP As Double, ByRef P3 As CountryLookup.ProjectModel)
        If F1.Count = 0 Then Exit Sub
        Dim i, J As Integer
        ' Slice i runs from Abscissas(i) to Abscissas(i+1), so there are UB slices and FX holds
        ' one running total per slice.
        Dim UB As Integer = S.Abscissas.GetUpperBound(0)
        Dim I2 As Integer = F1.Count - 1
        Dim FX((UB - 1)) As Double

        For J = 0 To I2
            For i = 0 To UB - 1
                Try
                    ' Loads from all footings on the same slice add up, and a failing call skips
                    ' only that footing-slice pair.
                    FX(i) = FX(i) + LFP * P_FootingWithinSlice(F1(J), MyN, y1, y2, S.Abscissas(i), S.Abscissas(i + 1), DS, S.Ordinates(i), S.Ordinates(i + 1), P3)
                Catch ex As Exception
                End Try
            Next
        Next J
        ' Dividing by the strip width turns a force into a load per unit length of section, so y1
        ' and y2 must differ.
        If ModifyToLinear = True Then
            For i = 0 To UB - 1
                Dim dy As Double = Math.Abs(y2 - y1)
                FX(i) = FX(i) / dy
            Next
        End If
        For i = 0 To UB - 1
            ' The totals are added to the existing GravityLoads, so calling this twice counts the
            ' footings twice.
            S.GravityLoads(i) += FX(i)
        Next
    End Sub

    ''' <summary>
    ''' Returns the moment of a footing's share of slice load about xC. It uses the same pressure
    ''' and overlap rules as P_FootingWithinSlice, but reads the surface through Y_Surface with
    ''' stage settings.
    ''' </summary>
    Public Function MP_FootingWithinSlice(ByRef F1 As Footing, ByRef MyN As Integer, ByRef y1 As Double, ByRef y2 As Double, ByRef x1 As Double, ByRef x2 As Double, ByRef ST As StageListHelpers.StageSettings, ByRef myW As WallInstance, ByRef zB1 As Double, ByRef zB2 As Double, ByRef xC As Double, ByRef zC As Double, ByRef P3 As CountryLookup.ProjectModel) As Double
        Dim Mp As Double = 0
        Dim L1, Xf1, Xf2 As Double
        Dim X5, Y5 As Double
        Dim x0, x9 As Double
        If F1.IsActive(MyN) = True Then
            x0 = F1.CenterX + F1.BaseWidthX / 2
            x9 = F1.CenterX - F1.BaseWidthX / 2
            Dim P1 As Double
            P1 = F1.Pressures(MyN) / (F1.BaseWidthX * F1.BaseWidthY)
            Try
                If F1.IsSurface = True Then
                    L1 = F1.A_FootingWithinXY(x1, x2, y1, y2) ' the load will be reported as a load line in the cross section's plane
                    Mp = P1 * L1 ' if the invetigated slice lies within the footing
                    ' Xf1 and Xf2 bound the loaded x-range, which is the footing span clipped to
                    ' the slice. Their midpoint serves as the point where the load acts.
                    Xf1 = Math.Min(x0, x2)
                    Xf2 = Math.Max(x9, x1)
                ElseIf ModMain.Y_Surface(MyN, F1.CenterX, ST) >= F1.BaseElevation Then ' the load will be reported as a location in the cross section's plane
                    L1 = F1.A_FootingWithinXY(x1, x2, y1, y2) ' if the invetigated slice lies within the footing
                    If L1 > 0 Then
                        ' Unlike P_FootingWithinSlice, this has no separate case for a base above
                        ' both slice ends. Such footings go through the intersection test.
                        If F1.BaseElevation >= Math.Min(zB1, zB2) Then
                            If zB1 = zB2 And F1.BaseElevation >= zB1 Then
                                Mp = L1 * P1
                                Xf1 = Math.Min(x0, x2)
                                Xf2 = Math.Max(x9, x1)
                            Else
                                If LinesIntersect(x0, F1.BaseElevation, 0, x1, zB1, x2, zB2, X5, Y5) = True Then ' the footiong lies between these two points
                                    If zB1 > zB2 Then
                                        If X5 < x0 Then
                                            If x9 <= x0 And x0 > X5 Then
                                                Dim fx1, fx2 As Double
                                                fx1 = Math.Min(x0, x2)
                                                fx2 = Math.Max(X5, x9)
                                                Mp = P1 * L1 * (fx1 - fx2) / (Math.Min(x0, x2) - Math.Max(x9, x1))
                                                Xf1 = Math.Min(x0, x2)
                                                Xf2 = Math.Max(x9, X5)
                                            End If
                                        End If
                                    ElseIf zB1 < zB2 Then
                                        If X5 > x9 Then
                                            If X5 <= x0 Then
                                                Dim fx1, fx2 As Double
                                                fx1 = Math.Min(x0, x2)
                                                fx2 = Math.Max(X5, x9)
                                                Mp = P1 * L1 * (fx1 - fx2) / (Math.Min(x0, x2) - Math.Max(x9, x1))
                                                ' For a slip line that rises to the right, the
                                                ' loaded range ends at X5 rather than at the
                                                ' footing's right edge.
                                                Xf1 = Math.Min(X5, x2)
                                                Xf2 = Math.Max(x9, x1)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Catch ex As Exception
            End Try
        End If
        ' Lever arm: xC=10 with Xf1=5 and Xf2=3 gives 10-4=6, so the moment is positive when the
        ' load is left of xC. When Mp stays zero the result is zero, whatever Xf1 and Xf2 are.
        Dim Delta_X As Double = xC - (Xf1 + Xf2) / 2
        Return Mp * Delta_X
    End Function
    Public Sub EraseFooting(ByRef F As List(Of Footing), ByVal n As Integer)
        Try
            ' An index out of range is silently ignored and leaves the list unchanged.
            F.RemoveAt(n)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Resizes every footing's per-stage arrays to the largest stage count found among the design
    ''' sections.
    ''' </summary>
    Sub Footings_RecheckStages(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef F As List(Of Footing))
        If F Is Nothing = True Then Exit Sub
        Dim maxNstages As Integer = -1
        Dim i, J As Integer
        Dim NStart As Integer = -1
        Dim Nst1 As Integer
        For J = 0 To DS.GetUpperBound(0)
            ' The strict comparison keeps the first section that has the most stages, and NStart
            ' remembers it for copying.
            If maxNstages < DS(J).GetNumberOfStages Then
                NStart = J
                maxNstages = DS(J).GetNumberOfStages()
            End If
        Next J
        For J = 0 To F.Count - 1
            ' A footing's current stage count is read as the upper bound of its IsActive array.
            Nst1 = F(J).IsActive.GetUpperBound(0)
            If Nst1 > maxNstages Then
                F(J).RedimStages(maxNstages, True)
            ElseIf Nst1 < maxNstages Then
                F(J).RedimStages(maxNstages, True)
                ' New stages are filled by copying the footing's last existing stage, so added
                ' stages start with the same settings.
                For i = Nst1 + 1 To maxNstages
                    F(J).CopyStage(Nst1, i, DS(NStart))
                Next i
            End If
        Next J
    End Sub
    ''' <summary>
    ''' Redesigns the reinforcement of footing iFT in section DSindex, then pushes the result to
    ''' linked sections.
    ''' </summary>
    Sub FootingOptimizeReinforcement(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef iFT As Integer, ByRef DSindex As Integer)
        ' Without the pile cap design feature, only a notice is shown and nothing is changed.
        If ModMain.EnablePileCapDesign = False Then
            MsgBox("Pile cap design module not active. Please visit www.foundationsoftware.example to purchase", MsgBoxStyle.YesNo, ModMain.MyProgName & ": Warning")
            Exit Sub
        End If
        Dim MSG As String
        MSG = "This action will optimize the pile cap reinforcement. Would you like to proceed?"
        If MsgBox(MSG, MsgBoxStyle.YesNo, ModMain.MyProgName & ": Warning") = MsgBoxResult.Yes Then
            Dim b As Boolean
            Try
                ' b reports whether the redesign succeeded. It stays False if an exception is
                ' thrown, so no completion message appears then.
                b = MOD_SlabStripGenerator.SlabStripGenerator.Redesign_FootingReinforcement(DS(DSindex).Footings(iFT), MSG, DS(DSindex))
                Dim Mylist As List(Of Integer) = DS(DSindex).GetListOfLinkedDesignSections(DSindex, DS)
                For Each J As Integer In Mylist
                    ' Each linked section is assumed to hold the same footing at index iFT. Copies
                    ' go only to linked sections that are already calculated, never back to the
                    ' source.
                    If J <> DSindex Then
                        If DS(J).IsCalculated = True Then
                            DS(DSindex).Footings(iFT).CopySlabStripReinforcementsToFooting(DS(J).Footings(iFT))
                        End If
                    End If
                Next
            Catch ex As Exception
                MsgBox("Error with pile cap optimization.", MsgBoxStyle.OkOnly, ModMain.MyProgName)
            End Try
            If b = True Then
                MsgBox("Optimization complete", MsgBoxStyle.OkOnly, ModMain.MyProgName)
            End If
        End If
    End Sub

End Module
