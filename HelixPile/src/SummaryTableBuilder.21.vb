Imports System.Math

Partial Module SummaryTableBuilder

    ' Force and load case of a support's stress colour, numbered as the other SupportStressColor
    ' routines (CodeTables, SupportDrawingModule) branch on them.
    Private Enum enuSupportForce
        ''' <summary>
        ''' These values match the numbers SupportStressColor branches on for its TypeOfLoad
        ''' argument.
        ''' </summary>
        Hor = 0
        Lat = 1
        Vert = 2
    End Enum
    Private Enum enuLoadCase
        ''' <summary>
        ''' These values match the numbers SupportStressColor branches on for its LoadCase argument.
        ''' </summary>
        BasicOrMin = 0
        Max = 1
        Accident = 2
    End Enum

    ''' <summary>
    ''' Draws one support as a tieback for stage i. It draws a thick bond zone between the ends of
    ''' the free and fixed lengths, then the strand from the fixed end to the head. Optional
    ''' prestress and stress labels follow.
    ''' </summary>
    Public Sub DrawTieback(ByRef g As Graphics, ByVal sp As SoilReinforcement.Support, ByVal cl As Calculations.Tieback, ByVal i As Integer, ByVal LEdge As Integer, ByVal TopEdge As Integer, ByRef t As GraphDrawing2.GraphSettings, ByVal tool As ProjectInfoHelper.ProjectInfo2, ByRef isPrinting As Boolean, ByRef ColorCode As Integer, ByRef isPrinting_stress As Boolean, ByRef stress_type As Integer, ByRef txtFont As Font)
        Dim tempPen As New Pen(Color.DimGray)
        Dim tx, ty As Single
        Dim myBrush As New SolidBrush(Color.Black)

        Dim scale As Double = t.XScale
        Dim scaleY As Double = t.YScale
        Dim Xsign As Integer
        Dim Xedge As Double
        ' As in FillDataSeries, a reversed axis measures from Xmax with a negative sign. The
        ' normal-case sign is read from BinaryResources.
        If t.ReverseXAxis = False Then
            Xsign = BinaryResources.GetInt(0)
            Xedge = t.Xmin
        Else
            Xsign = -1
            Xedge = t.Xmax
        End If
        Dim yedge As Double
        Dim Yext As Integer
        If t.DrawCurve = False Then
            Yext = BinaryResources.GetInt(0)
            yedge = t.Ymin
        Else
            Yext = -1
            yedge = t.Ymax
        End If

        ' sX,sY is the support head. sX0,sY0 lies Lfree back along the angle, and sX2,sY2 lies
        ' Lfree + Lfix back. The angle is scaled by a ratio of two BinaryResources values before
        ' Cos and Sin.
        Dim sX As Integer = LEdge + (sp.BaseOffset - Xedge) * Xsign * scale
        Dim sY As Integer = TopEdge + (sp.Elevation - yedge) * Yext * scaleY

        Dim sX0 As Integer = LEdge + (sp.BaseOffset - sp.Lfree * Math.Cos(sp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - Xedge) * Xsign * scale
        Dim sY0 As Integer = TopEdge + (sp.Elevation - sp.Lfree * Math.Sin(sp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - yedge) * Yext * scaleY

        Dim sX2 As Integer = LEdge + (sp.BaseOffset - (sp.Lfree + sp.Lfix) * Math.Cos(sp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - Xedge) * Xsign * scale
        Dim sY2 As Integer = TopEdge + (sp.Elevation - (sp.Lfree + sp.Lfix) * Math.Sin(sp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - yedge) * Yext * scaleY

        tempPen.Color = Color.DimGray
        tempPen.DashStyle = CType(BinaryResources.GetInt(0), Drawing2D.DashStyle)

        tempPen.Width = BinaryResources.GetFloat(4)


        ' An active support first gets a wider outer bond-zone line, at least
        ' cl.Dfix·tool.Span·scale pixels. The narrower FixColor line drawn afterwards leaves a rim
        ' of the outer colour.
        If sp.IsActive(i) Then
            tempPen.DashStyle = CType(BinaryResources.GetInt(1), Drawing2D.DashStyle)
            tempPen.Color = Color.Black

            tempPen.Width = BinaryResources.GetFloat(5)
            If UnitConversions.ShowTextBoxes = True Then tempPen.Width = BinaryResources.GetFloat(6)


            tempPen.Width = Math.Max(tempPen.Width, cl.Dfix * tool.Span * scale)

            If isPrinting = True Then
                ' When printing, ColorCode replaces the alpha channel while keeping the RGB of the
                ' current pen colour.
                tempPen.Color = Color.FromArgb(ColorCode, tempPen.Color.R, tempPen.Color.G, tempPen.Color.B)
            End If
            g.DrawLine(tempPen, sX2, sY2, sX0, sY0)

            tempPen.Color = cl.FixColor
            tempPen.Width = tempPen.Width - BinaryResources.GetFloat(2)
        End If

        If isPrinting = True Then
            tempPen.Color = Color.FromArgb(ColorCode, tempPen.Color.R, tempPen.Color.G, tempPen.Color.B)
        End If

        ' If the stress colour lookup throws, the pen keeps the colour set above and the bond zone
        ' is still drawn.
        Try
            If isPrinting_stress = True And sp.IsActive(i) Then
                tempPen.Color = SupportStressColor(sp, i, BinaryResources.GetInt(3), stress_type)
            End If
        Catch ex As Exception

        End Try

        ' For an inactive support this is the only bond-zone line, drawn in dim gray with the
        ' initial dash style and width.
        g.DrawLine(tempPen, sX2, sY2, sX0, sY0)

        tempPen.Width = BinaryResources.GetFloat(2)
        tempPen.Color = Color.DimGray
        If sp.IsActive(i) Then tempPen.Color = cl.StrandColor
        If isPrinting = True Then
            tempPen.Color = Color.FromArgb(ColorCode, tempPen.Color.R, tempPen.Color.G, tempPen.Color.B)
        End If

        If sp.IsActive(i) And isPrinting_stress = True Then
            tempPen.Color = SupportStressColor(sp, i, BinaryResources.GetInt(0), stress_type)
        End If
        ' The strand runs over the whole length, from the fixed end to the head, on top of the
        ' bond zone.
        g.DrawLine(tempPen, sX2, sY2, sX, sY)
        Dim havePrestress As String = ""
        If sp.IsPrestressed(i) = True And sp.IsActive(i) Then
            ' The prestress is divided by the spacing and rounded to a whole number before the
            ' unit text from tool.Material and tool.Panel is appended.
            havePrestress = ": " & Math.Round(sp.Prestress(i) / sp.Spacing) & " " & tool.Material & "/" & tool.Panel
            tx = (sX2 + sX0) / BinaryResources.GetDouble(11) - havePrestress.Length * BinaryResources.GetInt(16)
            ty = (sY2 + sY0) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(92)
            g.DrawString(havePrestress, txtFont, myBrush, tx, ty)
        End If

        If sp.IsActive(i) = True And isPrinting_stress = True And UnitConversions.ShowMeshLines = True Then
            Dim fx_common As String
            Dim fx_Left As String
            Dim fx_Right As String
            Dim scale_modifier As Double

            ' Each label part starts from the per-stage value and is overridden in turn by the
            ' metric value, then the solving value. If both flags are set, ForceFactorC and
            ' ForceFactorB win. These are the same three fields SupportStressColor uses for its
            ' Vert and Lat force types.
            fx_Left = Math.Round(sp.SubgradeReactions(i), BinaryResources.GetInt(2))
            If UnitConversions.IsMetric = True Then fx_Left = Math.Round(sp.StressLimitB, BinaryResources.GetInt(2))
            If UnitConversions.IsSolving = True Then fx_Left = Math.Round(sp.ForceFactorC, BinaryResources.GetInt(2))

            fx_Left = "         " & fx_Left

            fx_Right = Math.Round(sp.UtilizationStr(i), BinaryResources.GetInt(2))
            If UnitConversions.IsMetric = True Then fx_Right = Math.Round(sp.LoadFactor, BinaryResources.GetInt(2))
            If UnitConversions.IsSolving = True Then fx_Right = Math.Round(sp.ForceFactorB, BinaryResources.GetInt(2))

            fx_Right = "        " & fx_Right

            fx_common = fx_Left & " : " & fx_Right

            ' Dividing cos by its absolute value leaves only its sign. That sign is then raised to
            ' at least a BinaryResources minimum and decides how far left of the fixed end the
            ' label starts.
            scale_modifier = Math.Cos(sp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Math.Abs(Math.Cos(sp.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
            If scale_modifier < BinaryResources.GetDouble(8) Then scale_modifier = BinaryResources.GetDouble(8)

            tx = sX2 - scale_modifier * g.MeasureString(fx_common, txtFont, BinaryResources.GetInt(41)).ToSize.Width
            ty = sY2 - BinaryResources.GetDouble(17) * g.MeasureString(fx_common, txtFont, BinaryResources.GetInt(41)).ToSize.Height

            g.DrawString(fx_common, txtFont, myBrush, tx, ty)
        End If

    End Sub


    ''' <summary>
    ''' Picks one stored result of the support by force type and load case, and turns it into a
    ''' colour through UnitConversions.interpolatedColor. Only the basic case reads the per-stage
    ''' arrays at BoltCounter.
    ''' </summary>
    Public Function SupportStressColor(ByRef sp As SoilReinforcement.Support, ByRef BoltCounter As Integer, ByRef TypeOfLoad As Integer, ByRef LoadCase As Integer) As Color
        Dim value As Double
        Try

            ' An unmatched type or case leaves value at zero. An exception returns the default
            ' Color.
            Select Case TypeOfLoad
                Case enuSupportForce.Hor
                    Select Case LoadCase
                        Case enuLoadCase.BasicOrMin
                            value = sp.StressCheck(BoltCounter)
                        Case enuLoadCase.Max
                            value = sp.StressCheckMax
                        Case enuLoadCase.Accident
                            value = sp.ForceFactorA
                    End Select
                Case enuSupportForce.Lat
                    Select Case LoadCase
                        Case enuLoadCase.BasicOrMin
                            value = sp.UtilizationStr(BoltCounter)
                        Case enuLoadCase.Max
                            value = sp.LoadFactor
                        Case enuLoadCase.Accident
                            value = sp.ForceFactorB
                    End Select
                Case enuSupportForce.Vert
                    Select Case LoadCase
                        Case enuLoadCase.BasicOrMin
                            value = sp.SubgradeReactions(BoltCounter)
                        Case enuLoadCase.Max
                            value = sp.StressLimitB
                        Case enuLoadCase.Accident
                            value = sp.ForceFactorC
                    End Select
            End Select

            SupportStressColor = UnitConversions.interpolatedColor(value)
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Scales the view about its centre by zoomFactor. The horizontal extent is written into
    ''' myDeepEx.Geometry, while the vertical extent is written back into r.
    ''' </summary>
    Public Sub Zoom_InOut(ByRef r As ProjectInfoHelper.ProjectInfo2, ByRef zoomFactor As Double, ByRef myDeepEx As DesignSection)
        Dim Left As Double
        Dim Rght As Double
        Dim temp_Ctr As Double

        temp_Ctr = BinaryResources.GetDouble(17) * (r.Left + r.Right)

        ' Each edge's distance from the centre is multiplied by zoomFactor. For example, with
        ' centre 5, r.Left 3, r.Right 7 and factor 2, the result is Left = 1 and Right = 9.
        Left = temp_Ctr - (temp_Ctr - r.Left) * zoomFactor
        Rght = temp_Ctr + (r.Right - temp_Ctr) * zoomFactor

        myDeepEx.Geometry.Left = Left
        myDeepEx.Geometry.Right = Rght

        temp_Ctr = BinaryResources.GetDouble(17) * (r.Top + r.Bottom)

        ' Left and Rght are reused here for bottom and top.
        Left = temp_Ctr - (temp_Ctr - r.Bottom) * zoomFactor
        Rght = temp_Ctr + (r.Top - temp_Ctr) * zoomFactor

        r.Bottom = Left
        r.Top = Rght
    End Sub

    ''' <summary>
    ''' Converts a support's lengths, stiffnesses, forces and per-stage loads in place using the
    ''' factors in Units. Values are optionally rounded afterwards. Temperatures are converted only
    ''' when ChangeTemperatureUnits is set.
    ''' </summary>
    Public Sub ModifyUnits_Supports(ByRef mySupports As SoilReinforcement.Support, ByVal Units As UnitConversions.UnitConversion, ByVal TrimNumbers As Boolean, ByRef Stages As Integer, ByRef ChangeTemperatureUnits As Boolean, ByRef metricTemp As Boolean)
        mySupports.Elevation *= Units.L
        mySupports.BaseOffset *= Units.L
        mySupports.Lfix *= Units.L
        mySupports.Lfree *= Units.L
        mySupports.LuH *= Units.L
        mySupports.LuV *= Units.L
        mySupports.Spacing *= Units.L
        ' Stiffness-type values are multiplied by Units.PoissonRatio and divided by the
        ' length-based factors. Plain forces are only multiplied by Units.PoissonRatio.
        mySupports.Kx *= Units.PoissonRatio / (Units.Dx * Units.L)
        mySupports.kROT *= Units.PoissonRatio / Units.L
        mySupports.TranslationalStiffness *= Units.PoissonRatio / (Units.Dx * Units.L)
        mySupports.EA *= Units.PoissonRatio
        mySupports.EI *= Units.E * Units.SecondMoment
        mySupports.FSP_MAX *= Units.PoissonRatio
        mySupports.FSP_MIN *= Units.PoissonRatio
        mySupports.BaseSubgradeReaction *= Units.PoissonRatio / (Units.L ^ BinaryResources.GetDouble(43))
        mySupports.MinEccentricity *= Units.D
        mySupports.MinEccentricityY *= Units.D

        If TrimNumbers Then
            mySupports.MinEccentricity = Math.Round(mySupports.MinEccentricity, Units.i)
            mySupports.MinEccentricityY = Math.Round(mySupports.MinEccentricityY, Units.i)
        End If
        ' If any stage's array access throws, conversion stops at that stage without notice.
        ' Earlier stages stay converted and later ones stay in the old units.
        Try
            For i As Integer = BinaryResources.GetInt(1) To Stages Step BinaryResources.GetInt(0)
                mySupports.Prestress(i) *= Units.PoissonRatio
                mySupports.Pall(i) *= Units.PoissonRatio
                mySupports.Pthermal(i) *= Units.PoissonRatio
                mySupports.PallGEO(i) *= Units.PoissonRatio
                mySupports.PallSTR(i) *= Units.PoissonRatio
                mySupports.Pult(i) *= Units.PoissonRatio
                mySupports.PultGEO(i) *= Units.PoissonRatio
                mySupports.PultSTR(i) *= Units.PoissonRatio
                mySupports.AxialForces(i) *= Units.PoissonRatio
                mySupports.FxBasic(i) *= Units.PoissonRatio
                mySupports.LiveLoads(i) *= Units.SectionModulus
                mySupports.PaccidentH(i) *= Units.PoissonRatio
                mySupports.PaccidentY(i) *= Units.PoissonRatio
            Next

        Catch ex As Exception
        End Try

        If ChangeTemperatureUnits = True Then
            ' With metricTemp set, temperatures are converted from Fahrenheit to Celsius.
            ' Otherwise they go from Celsius to Fahrenheit.
            If metricTemp = True Then
                For i As Integer = BinaryResources.GetInt(1) To Stages Step BinaryResources.GetInt(0)
                    mySupports.Temperature(i) = GeometryHelpers.Temperature_ConvertFtoC(mySupports.Temperature(i))
                Next
            Else
                For i As Integer = BinaryResources.GetInt(1) To Stages Step BinaryResources.GetInt(0)
                    mySupports.Temperature(i) = GeometryHelpers.Temperature_ConvertCtoF(mySupports.Temperature(i))
                Next
            End If

            If TrimNumbers Then
                For i As Integer = BinaryResources.GetInt(1) To Stages Step BinaryResources.GetInt(0)
                    mySupports.Temperature(i) = Math.Round(mySupports.Temperature(i), BinaryResources.GetInt(3))
                Next
            End If

        End If

        ' Rounding comes after every conversion so that no precision is lost during
        ' multiplication. Lengths use Units.h digits and forces use Units.rF digits.
        If TrimNumbers Then
            mySupports.Elevation = Math.Round(mySupports.Elevation, Units.h)
            mySupports.BaseOffset = Math.Round(mySupports.BaseOffset, Units.h)
            mySupports.Lfix = Math.Round(mySupports.Lfix, Units.h)
            mySupports.Lfree = Math.Round(mySupports.Lfree, Units.h)
            mySupports.LuH = Math.Round(mySupports.LuH, Units.h)
            mySupports.LuV = Math.Round(mySupports.LuV, Units.h)
            mySupports.Spacing = Math.Round(mySupports.Spacing, Units.h)
            mySupports.Kx = Math.Round(mySupports.Kx, BinaryResources.GetInt(2))
            mySupports.kROT = Math.Round(mySupports.kROT, BinaryResources.GetInt(16))
            mySupports.TranslationalStiffness = Math.Round(mySupports.TranslationalStiffness, BinaryResources.GetInt(19))
            mySupports.EA = Math.Round(mySupports.EA, Units.rF)
            mySupports.EI = Math.Round(mySupports.EI, Units.ModulusDigits * Units.r)
            mySupports.FSP_MAX = Math.Round(mySupports.FSP_MAX, Units.rF)
            mySupports.FSP_MIN = Math.Round(mySupports.FSP_MIN, Units.rF)
            mySupports.BaseSubgradeReaction = Math.Round(mySupports.BaseSubgradeReaction, Units.rF + BinaryResources.GetInt(3))

            ' Per-stage rounding has its own try block, so a failure here leaves the earlier
            ' scalar rounding in place.
            Try
                For i As Integer = BinaryResources.GetInt(1) To Stages Step BinaryResources.GetInt(0)
                    mySupports.Prestress(i) = Math.Round(mySupports.Prestress(i), Units.rF)
                    mySupports.Pall(i) = Math.Round(mySupports.Pall(i), Units.rF)
                    mySupports.Pthermal(i) = Math.Round(mySupports.Pthermal(i), Units.rF)
                    mySupports.PallSTR(i) = Math.Round(mySupports.PallSTR(i), Units.rF)
                    mySupports.PallGEO(i) = Math.Round(mySupports.PallGEO(i), Units.rF)
                    mySupports.Pult(i) = Math.Round(mySupports.Pult(i), Units.rF)
                    mySupports.PultGEO(i) = Math.Round(mySupports.PultGEO(i), Units.rF)
                    mySupports.PultSTR(i) = Math.Round(mySupports.PultSTR(i), Units.rF)
                    mySupports.AxialForces(i) = Math.Round(mySupports.AxialForces(i), Units.rF)
                    mySupports.FxBasic(i) = Math.Round(mySupports.FxBasic(i), Units.rF)
                    mySupports.LiveLoads(i) = Math.Round(mySupports.LiveLoads(i), BinaryResources.GetInt(2))
                    mySupports.PaccidentH(i) = Math.Round(mySupports.PaccidentH(i), Units.rF)
                    mySupports.PaccidentY(i) = Math.Round(mySupports.PaccidentY(i), Units.rF)
                Next

            Catch ex As Exception
            End Try
        End If

    End Sub

End Module
