Imports System.Math
Imports MathNet.Numerics
Imports MathNet
Imports System.Drawing.Imaging
Imports System.Numerics

Partial Module BuildingModel


    Partial Public Class Floor


        Public name As String
        ''' <summary>
        ''' The height level of the floor
        ''' </summary>
        Public Level_N As Integer
        Public PointCount As Integer
        ''' <summary>
        ''' The x coordinates of the floor
        ''' </summary>
        Public XCoords() As Double
        ''' <summary>
        ''' The y coordinates of the floor
        ''' </summary>
        Public YCoords() As Double
        ''' <summary>
        ''' z coordinate of the floor
        ''' </summary>
        Public Elevation As Double

        ''' <summary>
        ''' Floor thickness
        ''' </summary>
        Public Height As Double

        ''' <summary>
        ''' Determined for every stage. Tells us the floor has a beam below
        ''' </summary>
        Public HasBeam(,) As Boolean
        ''' <summary>
        ''' Determined for every stage . Tells us whether the floor has a wall below
        ''' </summary>
        Public HasWall(,) As Boolean
        Public BeamIndex() As Integer
        Public WallIndex() As Integer
        ''' <summary>
        ''' Contains true if the floor has support on a wall
        ''' </summary>
        Public IsSupportedOnWall(,) As Boolean
        ''' <summary>
        ''' Contains true if the floor has support on a column
        ''' </summary>
        Public IsSupportedOnCol(,) As Boolean
        ''' <summary>
        ''' Contains true if the floor has support on a footing.
        ''' </summary>
        Public IsSupportedOnFooting() As Boolean
        Public Sup_WallIndex(,) As Integer

        Public Sup_ColIndexI() As Integer
        Public Sup_ColIndexJ() As Integer
        Public Sup_ColIndexK() As Integer


        ''' <summary>
        ''' Live Load in ton/m2
        ''' </summary>
        Public LiveLoads() As Double
        ''' <summary>
        ''' Dead Load in ton/m2
        ''' </summary>
        Public DeadLoads() As Double

        Public Weight() As Double


        Public WeightLiveLoads() As Double

        ''' <summary>
        ''' Permanent distributed load in ton/m2
        ''' </summary>
        Public WeightDeadLoads() As Double


        ''' <summary>
        ''' Contains whether a floor exists (True) or doesn't exist (False)
        ''' </summary>
        Public IsActive() As Boolean
        ''' <summary>
        ''' 1: Isostatic (only span between its ends), 
        ''' 2: Means continuous (Multiple span)
        ''' </summary>
        Public Type As Integer


        Public Sub New()

        End Sub

        Public Sub New(a As Object)

        End Sub


        ''' <summary>
        ''' Copies a floor to a new floor
        ''' </summary>
        ''' <param name="F2">The target floor</param>
        ''' <remarks></remarks>
        Public Sub Copy(ByRef F2 As Floor)

            Copy(Me, F2)


        End Sub

        ''' <summary>
        ''' Copy floor F1 to F2
        ''' </summary>
        ''' <param name="F1">The target floor</param>
        ''' <param name="F2">The reference floor</param>
        ''' <remarks></remarks>
        Public Sub Copy(ByRef F1 As Floor, ByRef F2 As Floor)

            Dim sn As Integer
            Dim sj As Integer
            sn = F1.IsActive.GetUpperBound(0)
            sj = F1.XCoords.GetUpperBound(0)


            F2.Redim_ForStages(sn, sj)

            F2.Level_N = F1.Level_N
            F2.PointCount = F1.PointCount
            F2.name = F1.name


            F2.Height = F1.Height
            F2.Type = F1.Type
            F2.Elevation = F1.Elevation
            Dim j As Integer
            For i = 0 To sn

                F2.DeadLoads(i) = F1.DeadLoads(i)
                F2.IsActive(i) = F1.IsActive(i)

                F2.LiveLoads(i) = F1.LiveLoads(i)

                F2.Weight(i) = F1.Weight(i)

                F2.WeightDeadLoads(i) = F1.WeightDeadLoads(i)


                F2.WeightLiveLoads(i) = F1.WeightLiveLoads(i)


                For j = 0 To sj
                    F2.HasBeam(j, i) = F1.HasBeam(j, i)

                    F2.HasWall(j, i) = F1.HasWall(j, i)


                    F2.IsSupportedOnCol(j, i) = F1.IsSupportedOnCol(j, i)
                    F2.IsSupportedOnWall(j, i) = F1.IsSupportedOnWall(j, i)
                    Try
                        F2.Sup_WallIndex(j, i) = F1.Sup_WallIndex(j, i)
                    Catch ex As Exception

                    End Try

                Next

            Next


            For j = 0 To sj
                F2.BeamIndex(j) = F1.BeamIndex(j)
                F2.IsSupportedOnFooting(j) = F1.IsSupportedOnFooting(j)
                F2.Sup_ColIndexI(j) = F1.Sup_ColIndexI(j)
                F2.Sup_ColIndexJ(j) = F1.Sup_ColIndexJ(j)
                F2.Sup_ColIndexK(j) = F1.Sup_ColIndexK(j)
                F2.WallIndex(j) = F1.WallIndex(j)
                F2.XCoords(j) = F1.XCoords(j)
                F2.YCoords(j) = F1.YCoords(j)

            Next

        End Sub

        Public Sub CopyStage(ByRef a As Integer, ByRef b As Integer)


            DeadLoads(b) = DeadLoads(a)

            Weight(b) = Weight(a)

            WeightDeadLoads(b) = WeightDeadLoads(a)
            WeightLiveLoads(b) = WeightLiveLoads(a)

            IsActive(b) = IsActive(a)

            For j = 0 To HasBeam.GetUpperBound(0)
                HasBeam(j, b) = HasBeam(j, a)
                HasWall(j, b) = HasWall(j, a)


                IsSupportedOnCol(j, b) = IsSupportedOnCol(j, a)
            Next


        End Sub

        ''' <summary>
        ''' Redimensions the array
        ''' </summary>
        ''' <param name="a">The new Stage number up to which the arrays should be redimensioned</param>
        ''' <param name="b">The new floor coordinate number on which </param>
        ''' <remarks></remarks>
        Public Sub Redim_ForStages(ByRef a As Integer, ByRef b As Integer)
            ReDim Preserve IsActive(a)


            ReDim Preserve DeadLoads(a)


            ReDim Preserve HasBeam(b, a)
            ReDim Preserve HasWall(b, a)


            ReDim Preserve BeamIndex(b)
            ReDim Preserve WallIndex(b)

            ReDim Preserve Sup_ColIndexI(b)
            ReDim Preserve Sup_ColIndexJ(b)
            ReDim Preserve Sup_ColIndexK(b)

            ReDim Preserve IsSupportedOnCol(b, a)
            ReDim Preserve IsSupportedOnWall(b, a)
            ReDim Preserve IsSupportedOnFooting(b)

            ReDim Preserve LiveLoads(a)

            ReDim Preserve Weight(a)


            ReDim Preserve WeightLiveLoads(a)

            ReDim Preserve WeightDeadLoads(a)
            ReDim Preserve XCoords(b)
            ReDim Preserve YCoords(b)

        End Sub


        ''' <summary>
        ''' String all variables for passing to autocad or other purposes
        ''' </summary>
        ''' <param name="a">The defined variable to string</param>
        ''' <param name="b">The Delimeters between the variables</param>
        ''' <remarks></remarks>
        Public Sub ToString(ByRef a As String, ByRef b As String)
            Dim n As String
            n = name
            If n = "" Then n = ""
            a = a & n & ""
            a = a & Level_N & b

            a = a & Me.PointCount & b
            a = a & Height & b
            a = a & Type & b
            a = a & Elevation & ""

            Dim sn As Integer
            Dim sj As Integer
            sn = IsActive.GetUpperBound(0)
            sj = Sup_ColIndexI.GetUpperBound(0)
            a = a & sn & b & sj & ""

            For i = 0 To sn


                a = a & DeadLoads(i) & b


                a = a & IsActive(i) & b


                a = a & LiveLoads(i) & b


                a = a & Weight(i) & ""


            Next

            For j = 0 To sj

                a = a & BeamIndex(j) & b


                a = a & IsSupportedOnFooting(j) & b

                a = a & Sup_ColIndexI(j) & b
                a = a & Sup_ColIndexJ(j) & b
                a = a & Sup_ColIndexK(j) & b
                a = a & WallIndex(j) & b
                a = a & XCoords(j) & b
                a = a & YCoords(j) & ""

            Next

            For j = 0 To sj


                For i = 0 To sn
                    a = a & HasBeam(j, i) & b

                    a = a & HasWall(j, i) & b

                    a = a & IsSupportedOnCol(j, i) & b


                    a = a & IsSupportedOnWall(j, i) & ""
                Next


            Next

        End Sub


        ''' <summary>
        ''' Set all defined variables with values from a saved string
        ''' </summary>
        ''' <param name="a">The string containing all the variables</param>
        ''' <param name="b">The position of the string to start</param>
        ''' <param name="c">The delimeters between variables</param>
        ''' <remarks></remarks>
        Public Sub String_ToBuildingFLoor(ByRef a As String, ByRef b As Integer, ByRef c As String)
            Dim d As Integer
            Dim e As String
            Dim sn As Integer
            Dim sj As Integer
            d = a.IndexOf("", b)
            e = a.Substring(b, d - b)
            name = e


            b += (e.Length + 2)
            d = a.IndexOf(c, b)


            e = a.Substring(b, d - b)
            Level_N = CInt(e)


            b += (e.Length + 1)
            d = a.IndexOf(c, b)


            e = a.Substring(b, d - b)
            PointCount = CInt(e)


            b += (e.Length + 1)
            d = a.IndexOf(c, b)


            e = a.Substring(b, d - b)
            Height = CDbl(e)


            b += (e.Length + 1)
            d = a.IndexOf(c, b)


            e = a.Substring(b, d - b)
            Type = CInt(e)


            b += (e.Length + 1)
            d = a.IndexOf("", b)

            e = a.Substring(b, d - b)
            Elevation = CDbl(e)


            b += (e.Length + 2)
            d = a.IndexOf(c, b)

            e = a.Substring(b, d - b)
            sn = CInt(e)

            b += e.Length + 1
            d = a.IndexOf("", b)

            e = a.Substring(b, d - b)
            sj = CInt(e)

            b += e.Length + 2
            Redim_ForStages(sn, sj)


            For i = 0 To sn


                d = a.IndexOf(c, b)
                e = a.Substring(b, d - b)
                DeadLoads(i) = CDbl(e)


                b += (e.Length + 1)
                d = a.IndexOf(c, b)


                e = a.Substring(b, d - b)
                IsActive(i) = CBool(e)


                b = b + e.Length + 1
                d = a.IndexOf(c, b)


                e = a.Substring(b, d - b)
                LiveLoads(i) = CDbl(e)


                b += e.Length + 1
                d = a.IndexOf("", b)


                e = a.Substring(b, d - b)
                Weight(i) = CDbl(e)
                b += e.Length + 2


            Next
            For j = 0 To sj


                d = a.IndexOf(c, b)
                e = a.Substring(b, d - b)
                BeamIndex(j) = CInt(e)
                b += e.Length + 1


                d = a.IndexOf(c, b)
                e = a.Substring(b, d - b)
                IsSupportedOnFooting(j) = CBool(e)
                b += e.Length + 1


                d = a.IndexOf(c, b)
                e = a.Substring(b, d - b)
                Sup_ColIndexI(j) = CInt(e)
                b += e.Length + 1


                d = a.IndexOf(c, b)
                e = a.Substring(b, d - b)
                Sup_ColIndexJ(j) = CInt(e)
                b += e.Length + 1


                d = a.IndexOf(c, b)
                e = a.Substring(b, d - b)
                Sup_ColIndexK(j) = CInt(e)
                b += e.Length + 1


                d = a.IndexOf(c, b)
                e = a.Substring(b, d - b)
                WallIndex(j) = CInt(e)
                b += e.Length + 1


                d = a.IndexOf(c, b)


                e = a.Substring(b, d - b)
                XCoords(j) = CDbl(e)


                b += e.Length + 1

                d = a.IndexOf("", b)
                e = a.Substring(b, d - b)
                YCoords(j) = CDbl(e)
                b += e.Length + 2
            Next
            For j = 0 To sj

                For i = 0 To sn
                    d = a.IndexOf(c, b)
                    e = a.Substring(b, d - b)
                    HasBeam(j, i) = CBool(e)
                    b += e.Length + 1
                    d = a.IndexOf(c, b)
                    e = a.Substring(b, d - b)

                    HasWall(j, i) = CBool(e)
                    b += e.Length + 1


                    d = a.IndexOf(c, b)
                    e = a.Substring(b, d - b)
                    IsSupportedOnCol(j, i) = CBool(e)
                    b += e.Length + 1
                    d = a.IndexOf("", b)

                    e = a.Substring(b, d - b)
                    IsSupportedOnWall(j, i) = CBool(e)
                    b += e.Length + 2

                Next
            Next

        End Sub


        ''' <summary>
        ''' Modifies the units according to the given unit conversion factors
        ''' </summary>
        ''' <param name="U">Unit conversion factor of the imported structure</param>
        ''' <param name="DoRound">if True the floor coordinates and loads will be rounded by the number of decimal places equal to the working unit</param>
        ''' <remarks></remarks>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Dim sn As Integer
            Dim sj As Integer
            Dim i As Integer

            sn = IsActive.GetUpperBound(0)

            For i = 0 To sn
                DeadLoads(i) *= U.SectionModulus
                LiveLoads(i) *= U.SectionModulus

                Weight(i) *= U.PoissonRatio
                WeightDeadLoads(i) *= U.PoissonRatio
                WeightLiveLoads(i) *= U.PoissonRatio

            Next
            Height *= U.L

            sj = XCoords.GetUpperBound(0)
            For i = 0 To sj
                XCoords(i) *= U.L
                YCoords(i) *= U.L
            Next

            Elevation *= U.L
            If DoRound Then
                For i = 0 To sn
                    DeadLoads(i) = Round(DeadLoads(i), U.o)
                    LiveLoads(i) = Round(LiveLoads(i), U.o)

                    Weight(i) = Round(Weight(i), U.rF)
                    WeightDeadLoads(i) = Round(WeightDeadLoads(i), U.rF)
                    WeightLiveLoads(i) = Round(WeightLiveLoads(i), U.rF)

                Next
                Height = Round(Height, U.h)


                For i = 0 To sj
                    XCoords(i) = Round(XCoords(i), U.h)
                    YCoords(i) = Round(YCoords(i), U.h)
                Next
                Elevation = Round(Elevation, U.h)
            End If


        End Sub


        ''' <summary>
        ''' Draws this floor to the workspace in plan view
        ''' </summary>
        ''' <param name="a">The stage index</param>
        ''' <param name="b">The graphics</param>
        ''' <param name="c">Plan size variables</param>
        ''' <param name="d">Scale</param>
        ''' <param name="e">Scale</param>
        ''' <param name="f">Shift</param>
        ''' <param name="g">Shift</param>
        ''' <param name="h"> Set True to draw only the first floor Z plane</param>
        ''' <remarks></remarks>
        Public Sub Draw_Floor2D(ByRef a As Integer, ByRef b As System.Drawing.Graphics, ByRef c As GraphDrawing2.GraphSettings, ByRef d As Double, ByRef e As Double, ByRef f As Integer, ByRef g As Integer, ByRef h As Boolean)
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            If IsActive(a) Then
                'Draw only a floor in the first Z stage
                If h Then
                    If Me.Elevation > c.Ymax Or Me.Elevation < c.Ymin Then Exit Sub
                End If
                Dim l As New Drawing.Pen(Color.Black)
                l.Width = 2
                Dim m As New Drawing.Font("Tahoma", 5, FontStyle.Regular)
                Dim n As New Drawing.SolidBrush(Color.LightGray)
                i = CInt(f + (Me.XCoords(1) - c.Xmin) * d)
                j = CInt(g + (c.Ymax - Me.Elevation) * e)
                k = CInt(Abs(Me.XCoords(1) - Me.XCoords(0)) * d)
                Dim l2 As Integer = CInt(Me.Height * e)
                b.FillRectangle(n, i, j, k, l2)
                b.DrawRectangle(l, i, j, k, l2)

            End If
        End Sub
        Public Sub Draw_Floor2D_RotatedAxis(ByRef a As Integer, ByRef b As System.Drawing.Graphics, ByRef c As GraphDrawing2.GraphSettings, ByRef d As Double, ByRef e As Double, ByRef f As Integer, ByRef g As Integer, ByRef h As Boolean, ByRef Xref As Double, ByRef Yref As Double, ByRef Angl As Double)
            If IsActive(a) Then
                'Draw only a floor in the first Z stage
                If h Then
                    If Me.Elevation > c.Ymax Or Me.Elevation < c.Ymin Then Exit Sub
                End If

                Dim xV(), YV() As Double

                Array_Copy(XCoords, xV, 3)
                Array_Copy(YCoords, YV, 3)





                ReDim Preserve xV(4)
                ReDim Preserve YV(4)
                xV(4) = xV(0)
                YV(4) = YV(0)

                If Angl <> 360 Then
                    TransformCoordinatesXref(xV, YV, Xref, Yref, Angl, False)
                End If
                Dim XL As Double
                Dim XH As Double

                If Not Inter_ClosedPath_Y(xV, YV, XL, XH, Yref) Then Exit Sub


                Dim l As New Drawing.Pen(Color.Black)
                l.Width = 2
                Dim m As New Drawing.Font("tahoma", 5, FontStyle.Regular)
                Dim n As New Drawing.SolidBrush(Color.LightGray)


                Dim a1 As Integer

                Dim b1 As Integer
                Dim c1 As Integer
                Dim d1 As Integer
                a1 = CInt(f + (Math.Min(XL, XH) - c.Xmin) * d)
                b1 = CInt(g + (c.Ymax - Me.Elevation) * e)

                c1 = CInt(Abs(XH - XL) * d)
                d1 = CInt(Me.Height * e)

                b.FillRectangle(n, a1, b1, c1, d1)
                b.DrawRectangle(l, a1, b1, c1, d1)
            End If

        End Sub
    End Class

End Module
