' Draws piles, supports and tiebacks of a design section onto a Graphics surface, and rescales
' support data for zooming and unit changes. DrawPileAndLateralResult draws the pile body, then
' one lateral result diagram scaled to the graph width, then optional dimensions. DrawTieback
' turns a support's model coordinates into screen points from the graph scale, axis-flip flags and
' origin, draws the fixed, free and bonded lengths, and adds a prestress label and GEO/STR labels,
' taking check colours from SupportStressColor. Zoom_InOut scales view limits about their centre,
' ModifyUnits_Supports multiplies support values by conversion factors and may round them, and
' REDIM_Support_Results passes each element of a support array to the single-support overload.
Imports System.Drawing.Drawing2D

Partial Module MOD_DesignSection

    ''' <summary>
    ''' Draws the pile, then only the result diagram picked by OptResultIntg, using the stage's
    ''' stress points for both the range and the drawing.
    ''' </summary>
    Public Sub DrawPileAndLateralResult(ByRef g As Graphics, ByRef MyPIL As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, MyXo As Integer, MyYo As Integer,
                                       SCLLOAD As Double, ByRef StageCur As Integer, ByRef ShowTransparentB As Boolean, ByRef TranLevel1 As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer,
                                       ByRef MyFont As System.Drawing.Font, ByRef DS As SummaryTableBuilder.DesignSection, ByRef OptShowOnlyCriticalFailureB As Boolean, ByRef OptShow_AllGEOvalues As Boolean, ByRef OptResultIntg As Integer,
                                       ByRef myGRAPHwidth As Integer, ByRef OptAxisType As Integer, ByRef OptShowCapacityV As Boolean)
        Dim MyXPos As Integer = 0

        Dim TranLevel260 As Double
        ' Transparency is never below ModMain.ShowTransparentMinSupports, so a low caller level
        ' cannot make the pile vanish.
        TranLevel260 = Math.Max(ModMain.ShowTransparentMinSupports, TranLevel1)

        ' Paper style fixes the alpha at 150 and exits before any drawing when the pile is
        ' inactive in the current stage.
        If ModMain.OptionDrawPaperStyle Then
            TranLevel260 = 150
            If Not MyPIL.MyPile.IsActive(StageCur) Then Exit Sub
        End If

        ' Helical piles are drawn with their anchor record, looked up by the pile's Index; other
        ' piles use the shared non-helical sections.
        If MyPIL.IsHelical Then
            MyPIL.Draw(g, ModMain.HelicalAnchors(MyPIL.MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel260, ShowStressCheckB, ResultOptionB, MyFont, False, 0, 0, 0)
        Else
            MyPIL.MyPile.drawNH(g, ModMain.NonHelicalSections, StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel260, ShowStressCheckB, ResultOptionB, MyFont, False, False, 0, 0, 0)
        End If

        Dim ResLatDisp, ResLatDispMin As Double
        Dim SCALX As Double
        Dim resMoment, resMomentMin As Double
        Dim SCALM As Double
        Dim resShear, resShearMin As Double
        Dim SCALV As Double
        Dim resKx, resKxMin As Double
        Dim SCALKx As Double
        ' 0 is lateral displacement, 1 moment, 2 shear and 3 lateral soil reaction; any other
        ' value draws no diagram.
        Select Case OptResultIntg
            Case 0

                ' Min and max come back through the ByRef arguments and set the scale below.
                MyPIL.ReturnMaxMinDX(StageCur, ResLatDispMin, ResLatDisp, MyPIL.MyRes.StressPoints(StageCur))

                If ResLatDisp - ResLatDispMin <> 0 Then
                    ' A negative scale maps the full min-to-max span onto myGRAPHwidth; for a span
                    ' of -2 to 8 with a width of 200 it is -200 / 10 = -20 per unit. A zero span
                    ' falls back to 1 here but to -1 in the other cases.
                    SCALX = (0 - myGRAPHwidth) / (ResLatDisp - ResLatDispMin)
                Else
                    SCALX = 1
                End If

                MyPIL.Draw_Pile_LateralDisplacements(g, StageCur, MyPIL.MyRes.StressPoints(StageCur), MyG, SCALX, MyXo, MyYo, ModMain.DrawResultsSettings(10).FillBrush, MyXPos, OptAxisType)

            Case 1

                ' The Show_CapacityM flag is forwarded with the stress points, so it can change
                ' the range used for the moment scale.
                MyPIL.ReturnMaxMinMomentXXbase(StageCur, resMomentMin, resMoment, MyPIL.MyRes.StressPoints(StageCur), ModMain.Show_CapacityM)

                If resMoment - resMomentMin <> 0 Then
                    SCALM = (0 - myGRAPHwidth) / (resMoment - resMomentMin)
                Else
                    SCALM = -1
                End If

                MyPIL.Draw_Pile_Moments(g, StageCur, MyPIL.MyRes.StressPoints(StageCur), MyG, SCALM, MyXo, MyYo, ModMain.DrawResultsSettings(8).FillBrush, MyXPos, OptAxisType)

            Case 2

                MyPIL.ReturnMaxMinShear(StageCur, resShearMin, resShear, MyPIL.MyRes.StressPoints(StageCur), OptShowCapacityV)

                If resShear - resShearMin <> 0 Then
                    SCALV = (0 - myGRAPHwidth) / (resShear - resShearMin)
                Else
                    SCALV = -1
                End If

                MyPIL.Draw_Pile_Shears(g, StageCur, MyPIL.MyRes.StressPoints(StageCur), MyG, SCALV, MyXo, MyYo, ModMain.DrawResultsSettings(9).FillBrush, MyXPos, OptAxisType)

            Case 3

                MyPIL.ReturnMaxMinHreact(StageCur, resKxMin, resKx, MyPIL.MyRes.StressPoints(StageCur))
                If resKx - resKxMin <> 0 Then
                    SCALKx = (0 - myGRAPHwidth) / (resKx - resKxMin)
                Else
                    SCALKx = -1
                End If

                MyPIL.Draw_Pile_LateralSoilReactions(g, StageCur, MyPIL.MyRes.StressPoints(StageCur), MyG, SCALKx, MyXo, MyYo, ModMain.DrawResultsSettings(0).FillBrush, MyXPos, OptAxisType)

        End Select


        ' Dimensions follow the same helical or non-helical split as the pile body.
        If ModMain.Show_Dimensions Then
            If MyPIL.MyPile.IsHelical Then
                MyPIL.MyPile.DrawDimensions(g, ModMain.HelicalAnchors(MyPIL.MyPile.Index),
                                     StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel260, ShowStressCheckB, ResultOptionB, MyFont)
            Else
                MyPIL.MyPile.drawdimensionsNH(g, ModMain.NonHelicalSections, StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel260, ShowStressCheckB, ResultOptionB, MyFont)
            End If
            MyPIL.MyPile.DrawDimensions(g, ModMain.HelicalAnchors(MyPIL.MyPile.Index),
                                                  StageCur, MyXo, MyYo,
                                                  MyG, MyI, ShowTransparentB, TranLevel260, ShowStressCheckB, ResultOptionB, MyFont)
        End If
    End Sub

    ''' <summary>
    ''' Draws only the pile body at the caller's TranLevel, with no result diagram and no minimum
    ''' transparency.
    ''' </summary>
    Public Sub DrawSupport(ByRef g As Graphics, MySP As MOD_PileClass.Pile, ByRef MyG As GraphDrawing2.GraphSettings,
                           MyI As ProjectInfoHelper.ProjectInfo2, MyXo As Integer, MyYo As Integer,
                           SCLLOAD As Double, ByRef StageCur As Integer, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer,
                           ByRef MyFont As System.Drawing.Font, ByRef DS As SummaryTableBuilder.DesignSection)

        ' A failing statement is skipped and execution goes on, so a bad anchor index or section
        ' cannot stop the caller's drawing.
        On Error Resume Next

        If MySP.IsHelical Then
            MySP.Draw(g, ModMain.HelicalAnchors(MySP.MyPile.Index), StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ResultOptionB, MyFont, False, 0, 0, 0)
        Else
            MySP.MyPile.drawNH(g, ModMain.NonHelicalSections, StageCur, MyXo, MyYo, MyG, MyI, ShowTransparentB, TranLevel, ShowStressCheckB, ResultOptionB, MyFont, False, False, 0, 0, 0)
        End If

    End Sub
    ''' <summary>
    ''' Draws a tieback as three segments running back from the support head along Angle: the fixed
    ''' length, an inner stroke over it, and a thin full-length line. Labels go on top.
    ''' </summary>
    Public Sub DrawTieback(ByRef g As Graphics, MySP As ModMain.Support, MyTB As Calculations.Tieback, MyStage As Integer, Xo As Integer, Yo As Integer,
                       ByRef MyG As GraphDrawing2.GraphSettings,
                           MyI As ProjectInfoHelper.ProjectInfo2, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer,
                       ByRef MyFont As System.Drawing.Font)

        Dim X1, X2, X3, Y1, Y2, Y3 As Integer

        Dim MyPen As New System.Drawing.Pen(Drawing.Color.DimGray)

        Dim MB As New SolidBrush(Drawing.Color.Black)

        Dim ScaleX As Double = MyG.XScale
        Dim ScaleY As Double = MyG.YScale

        Dim i1 As Integer
        Dim a As Double
        ' With a reversed X axis, positions are measured from Xmax and negated, so the axis runs
        ' right to left.
        If (MyG.ReverseXAxis = False) Then
            i1 = 1 : a = MyG.Xmin
        Else
            i1 = -1 : a = MyG.Xmax
        End If

        Dim i2 As Integer
        Dim b As Double
        ' DrawCurve does the same for the vertical axis, measuring from Ymax and flipping the
        ' sign.
        If (MyG.DrawCurve = False) Then
            i2 = 1 : b = MyG.Ymin
        Else
            i2 = -1 : b = MyG.Ymax
        End If


        ' X2,Y2 is the support head; X1,Y1 lies Lfree back along the angle and X3,Y3 lies
        ' Lfree+Lfix back. At Angle 0 with Lfree 5 and Lfix 3, X1 is at X-5 and X3 at X-8 in model
        ' units.
        X2 = CInt(Xo + (MySP.X - a) * i1 * ScaleX)
        Y2 = CInt(Yo + (MySP.Z - b) * i2 * ScaleY)
        X1 = CInt(Xo + (MySP.X - MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180) - a) * i1 * ScaleX)
        Y1 = CInt(Yo + (MySP.Z - MySP.Lfree * Math.Sin(MySP.Angle * Math.PI / 180) - b) * i2 * ScaleY)

        X3 = CInt(Xo + (MySP.X - (MySP.Lfree + MySP.Lfix) * Math.Cos(MySP.Angle * Math.PI / 180) - a) * i1 * ScaleX)
        Y3 = CInt(Yo + (MySP.Z - (MySP.Lfree + MySP.Lfix) * Math.Sin(MySP.Angle * Math.PI / 180) - b) * i2 * ScaleY)

        'show lfix

        MyPen.Color = Drawing.Color.DimGray
        ' Inactive stages keep this dashed grey 6-pixel pen for the stroke drawn further down.
        MyPen.DashStyle = Drawing2D.DashStyle.Dash
        MyPen.Width = 6

        ' Active tiebacks first get a solid black outline between X3 and X1. The pen then switches
        ' to FixColor and loses 2 pixels, so the second stroke sits inside the outline.
        If MySP.IsActive(MyStage) Then

            MyPen.DashStyle = Drawing2D.DashStyle.Solid
            MyPen.Color = Drawing.Color.Black
            MyPen.Width = 8

            If ModMain.OptionDrawPaperStyle Then MyPen.Width = 4
            ' The outline is at least as wide as the fixed diameter in pixels, Dfix * ConvDX *
            ' ScaleX.
            MyPen.Width = CSng(Math.Max(MyPen.Width, MyTB.Dfix * MyI.ConvDX * ScaleX))
            If ShowTransparentB Then
                MyPen.Color = Drawing.Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
            End If
            g.DrawLine(MyPen, X3, Y3, X1, Y1)
            MyPen.Color = MyTB.FixColor
            MyPen.Width = MyPen.Width - 2
        End If

        'show free length

        If ShowTransparentB Then
            ' Alpha is applied after the colour is chosen, so it keeps the current RGB values.
            MyPen.Color = Drawing.Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
        End If
        Try
            ' The GEO check colour (type 2) replaces the pen colour and its alpha. A failure is
            ' swallowed and the previous colour is kept.
            If ShowStressCheckB And MySP.IsActive(MyStage) Then
                MyPen.Color = SupportStressColor(MySP, MyStage, 2, ResultOptionB)
            End If
        Catch ex As Exception
        End Try

        ' Redraws the same X3 to X1 segment, so an active tieback shows a coloured core inside its
        ' black outline.
        g.DrawLine(MyPen, X3, Y3, X1, Y1)

        'draw bonded length
        MyPen.Width = 2
        ' The bonded line is always 2 pixels wide. It is grey when inactive and StrandColor when
        ' active, with the STR check colour (type 1) taking precedence when checks are shown.
        MyPen.Color = Drawing.Color.DimGray

        If MySP.IsActive(MyStage) Then
            MyPen.Color = MyTB.StrandColor
        End If
        If ShowTransparentB Then
            MyPen.Color = Drawing.Color.FromArgb(TranLevel, MyPen.Color.R, MyPen.Color.G, MyPen.Color.B)
        End If
        If MySP.IsActive(MyStage) And ShowStressCheckB Then
            MyPen.Color = SupportStressColor(MySP, MyStage, 1, ResultOptionB)
        End If
        ' Runs from X3 to the head, spanning the whole tendon, and is drawn last, so it lies over
        ' both earlier strokes.
        g.DrawLine(MyPen, X3, Y3, X2, Y2)

        Dim S As String
        If MySP.IsPrestressed(MyStage) And MySP.IsActive(MyStage) Then
            ' Prestress is divided by the spacing S and rounded to a whole number, giving force
            ' per length in the project's units.
            S = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " " & MyI.UnitF & "/" & MyI.UnitL
            ' Roughly centres the label on the midpoint of the fixed segment, allowing 5 pixels
            ' per character, and sets it 6 pixels above that point.
            Dim FX1 As Single = CSng(((X3 + X1) / 2) - (S.Length * 5))
            Dim FY1 As Single = CSng(((CInt(Y3 + Y1) / 2) - 6))
            g.DrawString(S, MyFont, MB, FX1, FY1)
        End If

        'stress results
        Dim SS1 As String
        Dim SS2 As String

        If MySP.IsActive(MyStage) And ShowStressCheckB And ModMain.Show_MinMax Then
            SS1 = CStr(Math.Round(MySP.StressCheckGEO(MyStage), 3))
            ' Global envelopes are checked last, so they win over envelopes, which win over the
            ' stage value; the STR lines follow the same order.
            If ModMain.Show_Envelopes Then SS1 = CStr(Math.Round(MySP.StressCheckMaxGEO, 3))
            If ModMain.Show_GlobalEnvelopes Then SS1 = CStr(Math.Round(MySP.StressCheckMaxGEOGlobal, 3))
            SS1 = "GEO= " & SS1

            SS2 = CStr(Math.Round(MySP.StressCheckSTR(MyStage), 3))
            If ModMain.Show_Envelopes Then SS2 = CStr(Math.Round(MySP.StressCheckMaxSTR, 3))
            If ModMain.Show_GlobalEnvelopes Then SS2 = CStr(Math.Round(MySP.StressCheckMaxSTRGlobal, 3))
            SS2 = "STR= " & SS2

            S = SS1 & vbCrLf & SS2

            ' SID is the sign of the angle's cosine, and negative is clamped to 0. With SID 1 the
            ' label block ends at X3; with 0 it starts there.
            Dim SID As Double = Math.Cos(MySP.Angle * Math.PI / 180) / Math.Abs(Math.Cos(MySP.Angle * Math.PI / 180))

            If SID < 0 Then SID = 0

            ' The text is measured with a 200-pixel layout width, so the two lines are wrapped at
            ' that width before they are positioned.
            Dim FX1 As Single = CSng(X3 - (g.MeasureString(S, MyFont, 200).ToSize.Width * SID))
            Dim FY1 As Single = CSng(Y3 - (0.5 * g.MeasureString(S, MyFont, 200).ToSize.Height))
            g.DrawString(S, MyFont, MB, FX1, FY1)

        End If

    End Sub
    ''' <summary>
    ''' Type picks the overall (0), STR (1) or GEO (2) check, and StressResultB picks the stage
    ''' value (0), the envelope maximum (1) or the global maximum (2). An unmatched value leaves id
    ''' at 0 before interpolatedColor maps it. On an exception the function returns the default
    ''' empty Color.
    ''' </summary>
    Function SupportStressColor(ByRef MySP As ModMain.Support, ByRef MyN As Integer, ByRef Type As Integer, ByRef StressResultB As Integer) As System.Drawing.Color
        Dim mycolor As System.Drawing.Color
        Dim id As Double
        Try
            Select Case Type
                Case 0
                    Select Case StressResultB
                        Case 0 : id = MySP.StressCheck(MyN)
                        Case 1 : id = MySP.StressCheckMax
                        Case 2 : id = MySP.StressCheckMaxGlobal
                    End Select
                Case 1
                    Select Case StressResultB
                        Case 0 : id = MySP.StressCheckSTR(MyN)
                        Case 1 : id = MySP.StressCheckMaxSTR
                        Case 2 : id = MySP.StressCheckMaxSTRGlobal
                    End Select
                Case 2
                    Select Case StressResultB
                        Case 0 : id = MySP.StressCheckGEO(MyN)
                        Case 1 : id = MySP.StressCheckMaxGEO
                        Case 2 : id = MySP.StressCheckMaxGEOGlobal
                    End Select
            End Select
            mycolor = ModMain.interpolatedColor(id)
        Catch ex As Exception
        End Try
        Return mycolor
    End Function


    ''' <summary>
    ''' Scales each pair of limits about its midpoint. With Left 0, Right 10 and Z 0.5, the centre
    ''' is 5 and the new limits are 2.5 and 7.5. Horizontal results go to DS.Geometry, while
    ''' vertical results are written back into MyI.
    ''' </summary>
    Public Sub Zoom_InOut(ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef Z As Double, ByRef DS As SummaryTableBuilder.DesignSection)
        Dim NewXl As Double
        Dim NewXR As Double
        Dim Center As Double
        Dim Factor As Double = Z
        Center = 0.5 * (MyI.Left + MyI.Right)
        NewXl = Center - (Center - MyI.Left) * Factor
        NewXR = Center + (MyI.Right - Center) * Factor
        DS.Geometry.Left = NewXl
        DS.Geometry.Right = NewXR

        Center = 0.5 * (MyI.Top + MyI.Bottom)
        NewXl = Center - (Center - MyI.Bottom) * Factor
        NewXR = Center + (MyI.Top - Center) * Factor
        MyI.Bottom = NewXl
        MyI.Top = NewXR

    End Sub

    ''' <summary>
    ''' Lengths scale by U.L. Stiffnesses scale by U.PoissonRatio divided by length factors.
    ''' U.PoissonRatio is also the factor used for every force-like value, including EA, FSP limits
    ''' and per-stage loads.
    ''' </summary>
    Public Sub ModifyUnits_Supports(ByRef S As ModMain.Support, U As UnitConversions.UnitConversion, DoRound As Boolean, ByRef DS As SummaryTableBuilder.DesignSection)

        Dim i As Integer


        S.Z *= U.L
        S.X *= U.L
        S.Lfix *= U.L
        S.Lfree *= U.L
        S.LuH *= U.L
        S.LuV *= U.L
        S.S *= U.L

        S.Kx *= (U.PoissonRatio / (U.Dx * U.L))
        S.kROT *= (U.PoissonRatio / (U.L))
        S.kT *= (U.PoissonRatio / (U.Dx * U.L))
        S.EA *= U.PoissonRatio
        S.EI *= (U.E * U.SecondMoment)
        S.FSP_MAX *= U.PoissonRatio
        S.FSP_MIN *= U.PoissonRatio

        ' Per-stage arrays are converted for each stage in DS.Stages. If an exception occurs, the
        ' loop stops silently and later stages stay unconverted.
        Try
            For i = 0 To DS.Stages.Count - 1
                S.Prestress(i) *= U.PoissonRatio
                S.Pall(i) *= U.PoissonRatio
                S.PallGEO(i) *= U.PoissonRatio
                S.PallSTR(i) *= U.PoissonRatio
                S.Pult(i) *= U.PoissonRatio
                S.PultGEO(i) *= U.PoissonRatio
                S.PultSTR(i) *= U.PoissonRatio
                S.Fx(i) *= U.PoissonRatio
                S.wL(i) *= U.SectionModulus
            Next
        Catch ex As Exception
        End Try

        ' Lengths are rounded to U.h digits, forces to U.rF, and EI to U.ModulusDigits * U.r. Kx,
        ' kROT, kT and wL use fixed digit counts of 3, 5, 8 and 3.
        If DoRound Then
            S.Z = Math.Round(S.Z, U.h)
            S.X = Math.Round(S.X, U.h)
            S.Lfix = Math.Round(S.Lfix, U.h)
            S.Lfree = Math.Round(S.Lfree, U.h)
            S.LuH = Math.Round(S.LuH, U.h)
            S.LuV = Math.Round(S.LuV, U.h)
            S.S = Math.Round(S.S, U.h)


            S.Kx = Math.Round(S.Kx, 3)
            S.kROT = Math.Round(S.kROT, 5)
            S.kT = Math.Round(S.kT, 8)
            S.EA = Math.Round(S.EA, U.rF)
            S.EI = Math.Round(S.EI, U.ModulusDigits * U.r)
            S.FSP_MAX = Math.Round(S.FSP_MAX, U.rF)
            S.FSP_MIN = Math.Round(S.FSP_MIN, U.rF)
            Try
                For i = 0 To DS.Stages.Count - 1
                    S.Prestress(i) = Math.Round(S.Prestress(i), U.rF)
                    S.Pall(i) = Math.Round(S.Pall(i), U.rF)
                    S.PallSTR(i) = Math.Round(S.PallSTR(i), U.rF)
                    S.PallGEO(i) = Math.Round(S.PallGEO(i), U.rF)
                    S.Pult(i) = Math.Round(S.Pult(i), U.rF)
                    S.PultGEO(i) = Math.Round(S.PultGEO(i), U.rF)
                    S.PultSTR(i) = Math.Round(S.PultSTR(i), U.rF)
                    S.Fx(i) = Math.Round(S.Fx(i), U.rF)
                    S.wL(i) = Math.Round(S.wL(i), 3)
                Next
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Walks the array from 0 to its upper bound and passes each support to the single-support
    ''' overload with the same N.
    ''' </summary>
    Public Sub REDIM_Support_Results(N As Integer, ByRef MySP() As ModMain.Support)
        Dim i As Integer
        For i = 0 To MySP.GetUpperBound(0)
            REDIM_Support_Results(N, MySP(i))
        Next i
    End Sub

End Module
