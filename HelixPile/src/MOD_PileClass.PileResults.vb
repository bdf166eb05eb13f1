' Draws the calculated capacity results for one pile and one stage onto a Graphics surface.
' ControlResultDrawingsPlates decides whether plate-method or cylinder-method results are drawn,
' can pick the governing direction and method itself, then has the plates, the tip plate and the
' side arrows draw themselves. DrawCapacity builds a text block of capacity values and places it
' to the left of the pile's plotted position. Both methods read per-stage arrays of MyRes indexed
' by MyStage. Both draw only when the design section is calculated and MyStage is within the
' bounds of ResultsExist.
Imports System
Imports System.Drawing
Imports System.Windows.Forms

Partial Module MOD_PileClass

    Partial Class Pile


        'others


#Region "results"

        ''' <summary>
        ''' Draws the result graphics for stage MyStage. With Show_ResultControling set, it ignores
        ''' the caller's method flags and direction flag and shows the governing case. Otherwise it
        ''' uses Show_ResultTensionB, Show_ResultCylinderB and Show_ResultPlatesB as passed.
        ''' </summary>
        Public Sub ControlResultDrawingsPlates(ByRef g As Graphics,
                                       ByVal MyTB As MOD_Helical.Helical_Anchor,
                                       ByVal MyStage As Integer,
                                       ByVal Xo As Integer,
                                       ByVal Yo As Integer,
                                       ByRef MyG As GraphDrawing2.GraphSettings,
                                       ByVal MyI As ProjectInfoHelper.ProjectInfo2,
                                       ByRef ShowTransparentB As Boolean,
                                       ByRef TranLevel As Integer,
                                       ByRef ShowStressCheckB As Boolean,
                                       ByRef MyFont As Font,
                                       ByRef SCLdraw As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Show_ResultTensionB As Boolean, ByRef Show_ResultCylinderB As Boolean, ByRef Show_ResultPlatesB As Boolean)
            ' Fixed at True, so the side-arrow block near the end of the method always runs once
            ' the guards pass.
            Dim ShowSideArrow As Boolean = True
            ' Both start False and stay False when the stage has no results, so in that case only
            ' a side arrow is drawn.
            Dim ShowResultPlate As Boolean, ShowResultCylinder As Boolean
            ' Starts from the caller's direction flag and is replaced only in the automatic
            ' (Show_ResultControling) branch.
            Dim ResultTension As Boolean = Show_ResultTensionB

            ' Always True, so the later test ResultTension = PlateLine is the same as
            ' ResultTension = True.
            Dim PlateLine As Boolean = True

            If DS.IsCalculated Then
                ' Keeps MyStage inside the ResultsExist array so the indexed reads below cannot
                ' run past its end.
                If MyRes.ResultsExist.GetUpperBound(0) >= MyStage Then
                    If DS.IsCalculated And MyRes.ResultsExist(MyStage) Then
                        ShowResultCylinder = Show_ResultCylinderB
                        ShowResultPlate = Show_ResultPlatesB
                        If Show_ResultControling = True Then
                            ' Picks the governing direction from the two stress checks, and a tie
                            ' counts as compression. Example: comp 0.8 against tension 0.6 gives
                            ' ResultTension = False.
                            If MyRes.StressCheckGEOcomp(MyStage) >= MyRes.StressCheckGEOtension(MyStage) Then
                                ResultTension = False
                            Else
                                ResultTension = True
                            End If

                            If ResultTension = True Then
                                If ResultTension = PlateLine Then
                                    ' Shows whichever tension method gives the lower capacity, and
                                    ' a tie shows the plates. Example: cylinder 120 against plate
                                    ' 150 shows the cylinder.
                                    If MyRes.FXcylinderMethod_Tension(MyStage) < MyRes.FXindividualPlateTension(MyStage) Then
                                        ShowResultCylinder = True
                                        ShowResultPlate = False
                                    Else
                                        ShowResultCylinder = False
                                        ShowResultPlate = True
                                    End If
                                End If
                            Else
                                ' Same choice for compression, using the compression capacities:
                                ' the lower value wins and a tie goes to the plates.
                                If MyRes.FXcylinderMethod(MyStage) < MyRes.FXindividualPlate(MyStage) Then
                                    ShowResultCylinder = True
                                    ShowResultPlate = False
                                Else
                                    ShowResultCylinder = False
                                    ShowResultPlate = True
                                End If

                            End If
                        End If
                    End If

                    ' Runs even when the stage has no results, but then both flags are still False
                    ' and nothing is drawn here.
                    Dim i As Integer
                    If ShowResultPlate Then

                        ' Plate method: every plate draws its own result in red for the chosen
                        ' direction.
                        For i = 0 To MyRes.MyPlates.GetUpperBound(0)
                            MyRes.MyPlates(i).DrawResult(MyStage, g, MyPile, Xo, Yo, MyG, MyI, Pens.Red, SCLdraw, 0, ResultTension, False, MyFont)
                        Next

                    ElseIf ShowResultCylinder Then
                        Dim j As Integer
                        ' Cylinder method is drawn through a single plate: the first plate (index
                        ' 0) for compression, the last plate for tension.
                        If ResultTension = False Then
                            j = 0
                        Else
                            j = MyRes.MyPlates.GetUpperBound(0)
                        End If
                        MyRes.MyPlates(j).DrawResult(MyStage, g, MyPile, Xo, Yo, MyG, MyI, Pens.Red, SCLdraw, 0, ResultTension, False, MyFont)
                    End If
                    'helix cap
                    If (ShowResultCylinder Or ShowResultPlate) AndAlso (MyRes.MyTipPlate.CAPGEO(MyStage) > 0 And ResultTension = False) Then
                        ' The tip-plate cap is drawn in OrangeRed only in compression, only when
                        ' its CAPGEO for this stage is positive, and only when some method is
                        ' shown.
                        MyRes.MyTipPlate.DrawResult(MyStage, g, MyPile, Xo, Yo, MyG, MyI, Pens.OrangeRed, SCLdraw, 0, False, True, MyFont)
                    End If
                    ' Passed to the arrow routines as False, so they are never asked for the old
                    ' reactions.
                    Dim ShowOldReactions = False
                    If ShowSideArrow Then
                        ' DS.IsCalculated is already True here, so only a missing stage result
                        ' reaches this branch, which picks the helical or the non-helical arrow.
                        If DS.IsCalculated = False Or MyRes.ResultsExist(MyStage) = False Then
                            If IsHelical() Then
                                MyPile.DrawSideArrow(g, MyTB, MyStage, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ShowOldReactions, MyFont, DS.Stages(MyStage).GeneralInfo.IncludeShaftFriction, ResultTension)
                            Else
                                MyPile.DrawSideArrowNH(g, MyTB, MyStage, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ShowOldReactions, MyFont, DS.Stages(MyStage).GeneralInfo.IncludeShaftFriction, ResultTension)
                            End If
                        Else

                            ' The ordinary arrow is used when plates are shown or neither method
                            ' is, and the beyond-plates arrow when only the cylinder is shown.
                            ' Once results exist, a non-helical pile gets no arrow at all.
                            If ShowResultPlate Or Not ShowResultCylinder Then
                                If IsHelical() Then
                                    MyPile.DrawSideArrow(g, MyTB, MyStage, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ShowOldReactions, MyFont, DS.Stages(MyStage).GeneralInfo.IncludeShaftFriction, ResultTension)
                                End If
                            Else
                                If IsHelical() Then
                                    MyPile.DrawSideArrowBeyondPlates(g, MyTB, MyStage, Xo, Yo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ShowOldReactions, MyFont, DS.Stages(MyStage).GeneralInfo.IncludeShaftFriction, ResultTension)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes a multi-line capacity label for stage MyStage. OptShowCapOnlyFailureModeB and
        ''' OptShowAllFailureModesB choose the layout, and an optional settlement-based line and a
        ''' torque line are added. It returns without drawing when the section is not calculated or
        ''' the stage has no results.
        ''' </summary>
        Public Sub DrawCapacity(ByRef g As Graphics,
                                        ByVal MyTB As MOD_Helical.Helical_Anchor,
                                        ByVal MyStage As Integer,
                                        ByVal Xo As Integer,
                                        ByVal Yo As Integer,
                                        ByRef MyG As GraphDrawing2.GraphSettings,
                                        ByVal MyI As ProjectInfoHelper.ProjectInfo2,
                                        ByRef ShowTransparentB As Boolean,
                                        ByRef TranLevel As Integer,
                                        ByRef ShowStressCheckB As Boolean,
                                        ByRef MyFont As Font,
                                        ByRef SCLdraw As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef Show_ResultTensionB As Boolean, ByRef Show_ResultCylinderB As Boolean, ByRef Show_ResultPlatesB As Boolean,
                                        ByRef OptShowCapOnlyFailureModeB As Boolean, ByRef OptShowAllFailureModesB As Boolean)


            ' These stay Nothing unless a branch assigns them. In the cap-only layout the names
            ' are reused as plain line slots, so Resul_Tension may hold a compression value.
            Dim Resul_Comp As String
            Dim Resul_Tension As String
            Dim ResultPlates As String
            Dim ResultPlatesTension As String
            Dim Resul_CompULT As String
            Dim Resul_TensionULT As String
            Dim ResultPlatesULT As String
            Dim ResultPlatesTensionULT As String
            Dim LoadSettlementCurve As String

            ' Nothing is drawn for an uncalculated section.
            If DS.IsCalculated = False Then
                Return
            End If


            If MyRes.ResultsExist.GetUpperBound(0) >= MyStage Then
                If DS.IsCalculated And MyRes.ResultsExist(MyStage) Then

                    ' Three layouts follow: the summary (default), all failure modes, and cap-only
                    ' for one direction.
                    If OptShowCapOnlyFailureModeB = False Then
                        If OptShowAllFailureModesB = False Then
                            ' Summary layout: allowable and ultimate capacities in tension and
                            ' compression. Each is rounded to the project's RoundF decimals and
                            ' followed by UnitF.
                            Resul_Tension = "Fcap.tension= " & Math.Round(MyRes.PallGEOtension(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            Resul_Comp = "Fcap.comp= " & Math.Round(MyRes.PallGEO(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            Resul_TensionULT = "Fcap.ten.ULT= " & Math.Round(MyRes.PultGEOtension(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            Resul_CompULT = "Fcap.comp.ULT= " & Math.Round(MyRes.PultGEO(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                        Else

                            ' All-failure-modes layout: cylinder and plate capacities, design and
                            ' ultimate, in both directions. That makes eight labels.
                            Resul_Tension = "Cylinder.tension.DES= " & Math.Round(MyRes.FXcylinderMethod_Tension(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            Resul_TensionULT = "Cylinder.tension.ULT= " & Math.Round(MyRes.FXcylinderMethod_Tension_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF

                            ResultPlatesTension = "Plate.tension.DES= " & Math.Round(MyRes.FXindividualPlateTension(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            ResultPlatesTensionULT = "Plate.tension.ULT= " & Math.Round(MyRes.FXindividualPlateTension_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF

                            ResultPlates = "Plate.comp.DES= " & Math.Round(MyRes.FXindividualPlate(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            ResultPlatesULT = "Plate.comp.ULT= " & Math.Round(MyRes.FXindividualPlate_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF

                            Resul_Comp = "Cylinder.comp.DES= " & Math.Round(MyRes.FXcylinderMethod(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            Resul_CompULT = "Cylinder.comp.ULT= " & Math.Round(MyRes.FXcylinderMethod_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF

                            ' Non-helical piles show the same cylinder values relabelled as CAP.
                            If IsHelical() = False Then
                                Resul_Tension = "CAP.tension.DES= " & Math.Round(MyRes.FXcylinderMethod_Tension(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                                Resul_TensionULT = "CAP.tension.ULT= " & Math.Round(MyRes.FXcylinderMethod_Tension_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF

                                Resul_Comp = "CAP.comp.DES= " & Math.Round(MyRes.FXcylinderMethod(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                                Resul_CompULT = "CAP.comp.ULT= " & Math.Round(MyRes.FXcylinderMethod_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF

                            End If
                        End If


                        ' The settlement-based line is added only when PYcriteria exists, its
                        ' capacity for the stage is positive, and both settlement options are on
                        ' for that stage.
                        If IsNothing(MyRes.PYcriteria) = False Then
                            If MyRes.PYcriteria(MyStage).PallGEO > 0 And DS.Stages(MyStage).GeneralInfo.DefineCapFromSettlement And DS.Stages(MyStage).GeneralInfo.PerformSettlementAnalysis Then
                                LoadSettlementCurve = "Fcap.comp.PY= " & Math.Round(MyRes.PYcriteria(MyStage).PallGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            End If
                        End If

                    ElseIf Show_ResultTensionB Then

                        ' Cap-only tension layout: the Resul_Comp slots carry plate tension, and
                        ' the Resul_Tension slots carry cylinder or shaft tension.
                        If IsHelical() Then

                            If Show_ResultCylinderB Then
                                Resul_Tension = "Cylinder.tension= " & Math.Round(MyRes.FXcylinderMethod_Tension(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                                Resul_TensionULT = "Cylinder.tensionULT= " & Math.Round(MyRes.FXcylinderMethod_Tension_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            End If
                            If Show_ResultPlatesB Then

                                Resul_Comp = "Plate.tension= " & Math.Round(MyRes.FXindividualPlateTension(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                                Resul_CompULT = "Plate.tensionULT= " & Math.Round(MyRes.FXindividualPlateTension_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            End If
                        Else

                            If Show_ResultCylinderB Then
                                Resul_Tension = "Shaft.tension= " & Math.Round(MyRes.FXcylinderMethod_Tension(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                                Resul_TensionULT = "Shaft.tensionULT= " & Math.Round(MyRes.FXcylinderMethod_Tension_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            End If
                            If Show_ResultPlatesB Then

                                Resul_Comp = "Plate.tension= " & Math.Round(MyRes.FXindividualPlateTension(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                                Resul_CompULT = "Plate.tensionULT= " & Math.Round(MyRes.FXindividualPlateTension_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            End If

                        End If


                    Else
                        ' Cap-only compression layout. A non-helical pile fills only the CAP
                        ' lines, and its plate slots stay empty.
                        If IsHelical() Then

                            If Show_ResultCylinderB Then

                                Resul_Tension = "Cylinder.comp= " & Math.Round(MyRes.FXcylinderMethod(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                                Resul_TensionULT = "Cylinder.compULT= " & Math.Round(MyRes.FXcylinderMethod_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            End If
                            If Show_ResultPlatesB Then

                                Resul_Comp = "Plate.comp= " & Math.Round(MyRes.FXindividualPlate(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                                Resul_CompULT = "Plate.compULT= " & Math.Round(MyRes.FXindividualPlate_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                            End If
                        Else
                            If Show_ResultCylinderB Then

                                Resul_Tension = "CAP.comp= " & Math.Round(MyRes.FXcylinderMethod(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                                Resul_TensionULT = "CAP.compULT= " & Math.Round(MyRes.FXcylinderMethod_ULT(MyStage), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF

                            End If
                        End If

                    End If

                    ' In VB an unassigned String is Nothing and compares equal to "", so each
                    ' unset summary slot becomes a single space.
                    If Resul_Tension = "" Then
                        Resul_Tension = " "
                    End If
                    If Resul_Comp = "" Then
                        Resul_Comp = " "
                    End If
                    If Resul_TensionULT = "" Then
                        Resul_TensionULT = " "
                    End If
                    If Resul_CompULT = "" Then
                        Resul_CompULT = " "
                    End If

                    Dim MyLine As Pen = New Pen(Color.DimGray)
                    Dim RectBruch As SolidBrush = New SolidBrush(Color.Black)

                    Dim x As Integer
                    Dim Y As Integer
                    Dim x1 As Integer
                    Dim Y1 As Integer

                    Dim SignX As Integer
                    Dim SignY As Integer
                    Dim XX As Double
                    Dim YY As Double

                    ' Picks the X reference edge and direction. The normal axis measures from
                    ' Xmin, and a reversed axis measures from Xmax with the sign flipped.
                    If MyG.ReverseXAxis = False Then
                        SignX = 1
                        XX = MyG.Xmin
                    Else
                        SignX = -1
                        XX = MyG.Xmax
                    End If
                    ' DrawCurve flips the vertical direction and measures from Ymax instead of
                    ' Ymin.
                    If MyG.DrawCurve = False Then
                        SignY = 1
                        YY = MyG.Ymin
                    Else
                        SignY = -1
                        YY = MyG.Ymax
                    End If

                    ' Pixel X of the pile, rounded when stored in the Integer. Example: Xo = 50,
                    ' pile X = 3, Xmin = 0, XScale = 20 gives 110.
                    x = (Xo + (MyPile.X - XX) * SignX * MyG.XScale)
                    ' Pixel Y of the pile, lifted 20 pixels so the label sits above the reference
                    ' point.
                    Y = (Yo + (MyPile.Z - YY) * SignY * MyG.YScale) - 20
                    Dim HT As Integer
                    Dim HTT As Integer
                    ' HT reserves six text lines of height, and HTT is one line height, used below
                    ' as the unit for every offset.
                    HT = 6 * g.MeasureString("A", MyFont).Height
                    HTT = g.MeasureString("A", MyFont).Height
                    Dim Result1 As String
                    ' Summary order is ultimate tension, ultimate compression, allowable tension,
                    ' then allowable compression.
                    If OptShowAllFailureModesB = False Then
                        Result1 = Resul_TensionULT & vbNewLine & Resul_CompULT & vbNewLine & Resul_Tension & vbNewLine & Resul_Comp
                    Else
                        ' All-failure-modes order lists the plate tension labels first and ends
                        ' with the cylinder/CAP compression labels. Each line ends in a newline.
                        Result1 = ResultPlatesTension & vbNewLine
                        Result1 += ResultPlatesTensionULT & vbNewLine
                        Result1 += Resul_Tension & vbNewLine
                        Result1 += Resul_TensionULT & vbNewLine
                        Result1 += ResultPlates & vbNewLine
                        Result1 += ResultPlatesULT & vbNewLine
                        Result1 += Resul_Comp & vbNewLine
                        Result1 += Resul_CompULT & vbNewLine


                    End If

                    ' Nothing <> "" is False in VB, so this line is appended only when the
                    ' settlement branch set it. HT is reset to six whole line heights, essentially
                    ' its starting value.
                    If LoadSettlementCurve <> "" Then
                        Result1 &= vbNewLine & LoadSettlementCurve
                        HT = HTT * (6)
                    End If
                    ' The eight-line layout needs four more lines of upward offset. Example: HTT =
                    ' 15 raises HT from 90 to 150.
                    If OptShowAllFailureModesB Then
                        HT += HTT * (4)
                    End If
                    ' A positive computed torque is prepended, rounded to 3 decimals with UnitM.
                    ' HT grows by 4/3 of a line, so HTT = 15 adds 20.
                    If MyRes.TorqueIsCalculated Then
                        If MyRes.TorqueRequired > 0 Then
                            Result1 = "Torque= " & Math.Round(MyRes.TorqueRequired, 3) & MOD_3D_Project.GeneralInfo.UnitM & vbNewLine & Result1
                            HT += HTT * (4 / 3)
                        End If
                    End If
                    ' The layout box is 15 line heights wide (225 × HTT / 15), so long labels wrap
                    ' at that width.
                    Dim UB As New System.Drawing.SizeF(225 * HTT / 15, HT)
                    ' UB becomes the size the wrapped text actually needs, which is used to place
                    ' it to the left of and above the pile point.
                    UB = g.MeasureString(Result1, MyFont, UB)
                    ' The text's right edge ends one and a half line heights left of the pile.
                    x1 = x - UB.Width - HTT * 1.5
                    Y1 = Y - UB.Height - HTT / 3


                    ' Shifts the label up by HT scaled by |cos(Angle)|. A vertical pile (0°) moves
                    ' up the full HT, 60° moves up half of it, and 90° does not move.
                    Y1 = Y1 + (0 - HT) * Math.Abs(Math.Cos(MyPile.Angle * Math.PI / 180))

                    ' Draws the label in black.
                    g.DrawString(Result1, MyFont, RectBruch, x1, Y1)
                    ' The brush and pen are created on every call, so they are disposed here after
                    ' drawing.
                    RectBruch.Dispose()
                    MyLine.Dispose()

                End If
            End If
        End Sub
#End Region

    End Class

End Module
