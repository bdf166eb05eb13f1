' Geometry, colour, text and table helpers shared across the module, mostly stateless functions
' that work on NodeTools.Node and SlabReinforcement.SlabPoint coordinates. Many routines take
' ByRef arguments and write results back into them (MoveNode, OffSetNodeRAD, OffSetNode, the
' Projection_PointToLine subs) rather than returning values. Numeric factors are read from
' BinaryResources at each call, so changing a stored value changes every routine that reads it.
' The path routines build on the projection subs: ProjectionPointAtPath calls
' ProjectionPointAtPathMultiple, which calls the angle form of Projection_PointToLine, which hands
' off to LinesInfiniteIntersect.
Option Strict Off
Option Explicit On

Imports System.Math
Imports DevExpress.Utils.Menu
Imports netDxf
Imports netDxf.Entities
Imports Clipper2Lib
Imports System.Runtime.InteropServices
Imports System.Security
Imports TopoMarkMapProjections

Partial Module GeometryHelpers

    ''' <summary>
    ''' Returns the unit normal of the triangle as the cross product (A−B)×(B−C). Example:
    ''' A=(1,0,0), B=(0,0,0), C=(0,1,0) gives v1=(1,0,0), v2=(0,−1,0) and the normal (0,0,−1).
    ''' Swapping two vertices flips the sign.
    ''' </summary>
    Public Function CalculateNormalFromTriangle(ByRef aE() As NodeTools.Node) As NodeTools.Node
        Dim v1 As New NodeTools.Node(False)
        Dim v2 As New NodeTools.Node(False)
        v1.X = aE(0).X - aE(1).X
        v1.Y = aE(0).Y - aE(1).Y
        v1.Z = aE(0).Z - aE(1).Z

        v2.X = aE(1).X - aE(2).X
        v2.Y = aE(1).Y - aE(2).Y
        v2.Z = aE(1).Z - aE(2).Z

        Dim bRes As New NodeTools.Node(False)
        bRes.X = v1.Y * v2.Z - v1.Z * v2.Y
        bRes.Y = v1.Z * v2.X - v1.X * v2.Z
        bRes.Z = v1.X * v2.Y - v1.Y * v2.X

        Dim bLength As Double = Math.Sqrt((bRes.X ^ 2 + bRes.Y ^ 2 + bRes.Z ^ 2))
        ' Collinear or repeated vertices give a zero-length cross product, and that zero vector is
        ' returned without normalising, which avoids a division by zero.
        If bLength > 0 Then
            bRes.X = bRes.X / bLength
            bRes.Y = bRes.Y / bLength
            bRes.Z = bRes.Z / bLength
        End If

        Return bRes
    End Function

    ''' <summary>
    ''' Same cross product and normalisation as the array overload, with the three vertices passed
    ''' as separate arguments.
    ''' </summary>
    Public Function CalculateNormalFromTriangle(ByRef aA As NodeTools.Node, ByRef aB As NodeTools.Node, ByRef aC As NodeTools.Node) As NodeTools.Node
        Dim v1 As New NodeTools.Node(False)
        Dim v2 As New NodeTools.Node(False)
        v1.X = aA.X - aB.X
        v1.Y = aA.Y - aB.Y
        v1.Z = aA.Z - aB.Z

        v2.X = aB.X - aC.X
        v2.Y = aB.Y - aC.Y
        v2.Z = aB.Z - aC.Z

        Dim bRes As New NodeTools.Node(False)
        bRes.X = v1.Y * v2.Z - v1.Z * v2.Y
        bRes.Y = v1.Z * v2.X - v1.X * v2.Z
        bRes.Z = v1.X * v2.Y - v1.Y * v2.X

        Dim bLength As Double = Math.Sqrt((bRes.X ^ 2 + bRes.Y ^ 2 + bRes.Z ^ 2))
        If bLength > 0 Then
            bRes.X = bRes.X / bLength
            bRes.Y = bRes.Y / bLength
            bRes.Z = bRes.Z / bLength
        End If

        Return bRes
    End Function

    '''<summary>We translate node by its length in to Axis X and Y</summary>
    Public Sub MoveNode(ByRef aP As NodeTools.Node, ByRef aX As Double, ByRef aY As Double)

        ' aP is ByRef, so the caller's node is shifted in place and nothing is returned.
        aP.X += aX
        aP.Y += aY

    End Sub

    ''' <summary>
    ''' Shifts only the Z coordinate of the caller's node in place; X and Y are left untouched.
    ''' </summary>
    Public Sub MoveNodeZ(ByRef aP As NodeTools.Node, ByRef aZ As Double)

        aP.Z += aZ

    End Sub

    Public Sub MoveNode(ByRef aP As NodeWithLayers, ByRef aX As Double, ByRef aY As Double)

        aP.X += aX
        aP.Y += aY

    End Sub

    ''' <summary>
    ''' Maps aValue to a colour: at or below aMin it returns the first colour, at or above aMax the
    ''' second colour (or fixed blue/red in spectrum mode), and in between it interpolates. Because
    ''' aMin is tested before aMax, the interpolation branch is reached only when aMin &lt; aValue
    ''' &lt; aMax, so the divisor is always positive.
    ''' </summary>
    Public Function RangeColor_VAL(ByRef aValue As Double, ByRef aMin As Double, ByRef aMax As Double, ByRef aR1 As Integer, ByRef aG1 As Integer, aB1 As Integer, ByRef aR2 As Integer, ByRef aG2 As Integer, ByRef aB2 As Integer, ByRef aUseSpectrum As Boolean) As System.Drawing.Color
        Dim bRatio As Double
        Dim bColor As System.Drawing.Color = System.Drawing.Color.Empty
        Dim bR, bG, bB As Integer
        Dim bFull As Double = 255
        Dim bZero As Double = 0
        If aValue <= aMin Then
            If Not aUseSpectrum Then
                bColor = System.Drawing.Color.FromArgb(255, aR1, aG1, aB1)
            Else
                bColor = System.Drawing.Color.FromArgb(255, CInt(bZero), CInt(bZero), CInt(bFull))
            End If
        ElseIf aValue >= aMax Then
            If Not aUseSpectrum Then
                bColor = System.Drawing.Color.FromArgb(255, aR2, aG2, aB2)
            Else
                bColor = System.Drawing.Color.FromArgb(255, CInt(bFull), CInt(bZero), CInt(bZero))
            End If
        Else
            Try
                ' Linear interpolation per channel. Example: aMin=0, aMax=10, aValue=5 gives
                ' bRatio=0.5, and with aR1=0, aR2=200 this gives bR=100.
                bRatio = (aValue - aMin) / (aMax - aMin)
                bR = CInt(aR1 + bRatio * (aR2 - aR1))
                bG = CInt(aG1 + bRatio * (aG2 - aG1))
                bB = CInt(aB1 + bRatio * (aB2 - aB1))
                ' Spectrum mode overrides the interpolated channels in three ratio bands whose
                ' limits and factors are stored constants. In each band one channel is pinned to
                ' 255 and the other two are scaled.
                If aUseSpectrum Then
                    If bRatio <= BinaryResources.GetDouble(429) Then
                        bG = CInt(bG * BinaryResources.GetDouble(17))
                        bR = CInt(bR * BinaryResources.GetDouble(1))
                        bB = CInt(bFull)
                    ElseIf bRatio > BinaryResources.GetDouble(429) And bRatio <= BinaryResources.GetDouble(2) Then
                        bG = CInt(bFull)
                        bR = CInt(bR * BinaryResources.GetDouble(1))
                        bB = CInt(bB * BinaryResources.GetDouble(17))
                    Else
                        bR = CInt(bFull)
                        bB = CInt(bB * BinaryResources.GetDouble(17))
                        bG = CInt(bG * BinaryResources.GetDouble(1))
                    End If
                End If
            Catch ex As Exception
                bR = aR1
                bB = aB1
                bG = aG1
            End Try
            ' Clamps every channel to 0..255, because Color.FromArgb throws for values outside
            ' that range.
            bR = Math.Min(bR, 255)
            bB = Math.Min(bB, 255)
            bG = Math.Min(bG, 255)
            bR = Math.Max(bR, 0)
            bB = Math.Max(bB, 0)
            bG = Math.Max(bG, 0)
            bColor = System.Drawing.Color.FromArgb(255, bR, bG, bB)
        End If
        Return bColor
    End Function

    ''' <summary>
    ''' Moves the caller's point in place by aDist. The plan length is aDist·Cos(aAngleZ), split
    ''' along aAngle into X and Y; both angles go to Cos/Sin without scaling. Example: aDist=10,
    ''' aAngle=0, aAngleZ=0 adds 10 to X only.
    ''' </summary>
    Public Sub OffSetNodeRAD(ByRef aP As NodeTools.Node, ByRef aDist As Double, ByRef aAngle As Double, ByRef aAngleZ As Double)
        Dim bPlan As Double = aDist * Math.Cos(aAngleZ)
        aP.X = aP.X + bPlan * Math.Cos(aAngle)
        aP.Y = aP.Y + bPlan * Math.Sin(aAngle)
        aP.Z = aP.Z + bPlan * Math.Sin(aAngleZ)
    End Sub

    ''' <summary>
    ''' Same in-place offset as the Node overload, applied to a SlabPoint.
    ''' </summary>
    Public Sub OffSetNodeRAD(ByRef aP As SlabReinforcement.SlabPoint, ByRef aDist As Double, ByRef aAngle As Double, ByRef aAngleZ As Double)
        Dim bPlan As Double = aDist * Math.Cos(aAngleZ)
        aP.X = aP.X + bPlan * Math.Cos(aAngle)
        aP.Y = aP.Y + bPlan * Math.Sin(aAngle)
        aP.Z = aP.Z + bPlan * Math.Sin(aAngleZ)
    End Sub

    ''' <summary>
    ''' Mutates aP in place and always returns Nothing. Unlike OffSetNodeRAD, each angle is
    ''' multiplied by the ratio of two stored constants before the trigonometric calls.
    ''' </summary>
    Public Function OffSetNode(ByRef aP As NodeTools.Node, ByRef aDist As Double, ByRef aAngle As Double, ByRef aAngleZ As Double) As Object
        Dim bRes As Object = Nothing
        Dim bPlan As Double = aDist * Math.Cos(aAngleZ * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        aP.X = aP.X + bPlan * Math.Cos(aAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        aP.Y = aP.Y + bPlan * Math.Sin(aAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        aP.Z = aP.Z + bPlan * Math.Sin(aAngleZ * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        Return bRes
    End Function

    ''' <summary>
    ''' Builds a new SlabPoint from raw coordinates using the same scaled-angle offset as
    ''' OffSetNode; the inputs are left unchanged.
    ''' </summary>
    Public Function OffSetNode(ByRef aX As Double, ByRef aY As Double, ByRef aZ As Double, ByRef aDist As Double, ByRef aAngle As Double, ByRef aAngleZ As Double) As SlabReinforcement.SlabPoint
        Dim bPlan As Double = aDist * Math.Cos(aAngleZ * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        Return New SlabReinforcement.SlabPoint() With {
            .X = aX + bPlan * Math.Cos(aAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)),
            .Y = aY + bPlan * Math.Sin(aAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)),
            .Z = aZ + bPlan * Math.Sin(aAngleZ * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))}
    End Function

    ''' <summary>
    ''' Returns a new node and leaves aP unchanged. Only the plan length uses the scaled aAngleZ;
    ''' the X, Y and Z terms pass aAngle and aAngleZ to Cos/Sin unscaled.
    ''' </summary>
    Public Function OffSetNodeObj(ByRef aP As NodeTools.Node, ByRef aDist As Double, ByRef aAngle As Double, ByRef aAngleZ As Double) As NodeTools.Node
        Dim bPlan As Double = aDist * Math.Cos(aAngleZ * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        Return New NodeTools.Node(False) With {
            .X = aP.X + bPlan * Math.Cos(aAngle),
            .Y = aP.Y + bPlan * Math.Sin(aAngle),
            .Z = aP.Z + bPlan * Math.Sin(aAngleZ)}
    End Function

    ''' <summary>
    ''' Non-mutating SlabPoint version of OffSetNode: both angles are scaled by the stored-constant
    ''' ratio everywhere.
    ''' </summary>
    Public Function OffSetNode3D(ByRef aP As SlabReinforcement.SlabPoint, ByRef aDist As Double, ByRef aAngle As Double, ByRef aAngleZ As Double) As SlabReinforcement.SlabPoint
        Dim bPlan As Double = aDist * Math.Cos(aAngleZ * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        Return New SlabReinforcement.SlabPoint() With {
            .X = aP.X + bPlan * Math.Cos(aAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)),
            .Y = aP.Y + bPlan * Math.Sin(aAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)),
            .Z = aP.Z + bPlan * Math.Sin(aAngleZ * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))}
    End Function

    ''' <summary>
    ''' aAngle is passed unscaled to Cos/Sin, while aAngleZ is scaled by the stored-constant ratio
    ''' in both the plan length and the Z term.
    ''' </summary>
    Public Function OffSetNode3DRad(ByRef aP As SlabReinforcement.SlabPoint, ByRef aDist As Double, ByRef aAngle As Double, ByRef aAngleZ As Double) As SlabReinforcement.SlabPoint
        Dim bPlan As Double = aDist * Math.Cos(aAngleZ * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        Return New SlabReinforcement.SlabPoint() With {
            .X = aP.X + bPlan * Math.Cos(aAngle),
            .Y = aP.Y + bPlan * Math.Sin(aAngle),
            .Z = aP.Z + bPlan * Math.Sin(aAngleZ * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))}
    End Function

    ''' <summary>
    ''' Tests whether aP lies between two parallel lines that run at aAngle through aP1 and aP2. It
    ''' projects aP onto each line and compares the sum of the two perpendicular distances with the
    ''' strip width times a stored factor. For a point inside the strip the sum equals the width;
    ''' for a point outside it is larger.
    ''' </summary>
    Public Function PointIsWithinStrip(ByRef aP1 As SlabReinforcement.SlabPoint, ByRef aP2 As SlabReinforcement.SlabPoint, ByRef aAngle As Double, ByRef aP As SlabReinforcement.SlabPoint) As Boolean
        Dim bRes As Boolean
        Dim bProj1 As New SlabReinforcement.SlabPoint()
        FindProjectionPointToLine(aP1.Y, aP1.X, aAngle, aP.X, aP.Y, bProj1.X, bProj1.Y)
        Dim bProj2 As New SlabReinforcement.SlabPoint()
        FindProjectionPointToLine(aP2.Y, aP2.X, aAngle, aP.X, aP.Y, bProj2.X, bProj2.Y)
        Dim bDist1 As Double = Node_DistancePlan(aP, bProj1)
        Dim bDist2 As Double = Node_DistancePlan(aP, bProj2)
        Dim bWidth As Double = Node_DistancePlan(bProj1, bProj2)
        If bDist1 + bDist2 < BinaryResources.GetDouble(1801) * bWidth Then
            bRes = True
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Projects (aX,aY) onto the line through point 1 at the angle FindAnglefromX derives from the
    ''' two endpoints, and writes the foot into aXp/aYp for the caller. Returns True only if the
    ''' foot is within aLimit of the point, no farther from point 1 than the segment length, and in
    ''' the segment's direction from point 1.
    ''' </summary>
    Public Function PointIsWithinLineSearchLimits(ByRef aX As Double, ByRef aY As Double, ByRef aX1 As Double, ByRef aY1 As Double, ByRef aX2 As Double, ByRef aY2 As Double, ByRef aXp As Double, ByRef aYp As Double, ByRef aLimit As Double) As Boolean
        Dim bRes As Boolean
        Dim bAngle As Double = FindAnglefromX(aX2, aY2, aX1, aY1)
        FindProjectionPointToLine(aY1, aX1, bAngle, aX, aY, aXp, aYp)
        If Math.Sqrt((aXp - aX) ^ 2 + (aYp - aY) ^ 2) > aLimit Then
            bRes = False
        Else
            Dim bDistP As Double = Math.Sqrt((aXp - aX1) ^ 2 + (aYp - aY1) ^ 2)
            Dim bLength As Double = Math.Sqrt((aX2 - aX1) ^ 2 + (aY2 - aY1) ^ 2)
            If bDistP > bLength Then
                bRes = False
            ElseIf Math.Round(FindAnglefromX(aXp, aYp, aX1, aY1), BinaryResources.GetInt(2)) = Math.Round(bAngle, BinaryResources.GetInt(2)) Then
                bRes = True
            Else
                bRes = False
            End If
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Returns the text from the aSkip-th aOpen (found from aStart) up to, but not including, the
    ''' next aClose; the returned text keeps the opening character. Example: "a(b)(c)", start 0, '('
    ''' and ')', aSkip=2 gives opens at 1 and then 4, the close at 6, and the result "(c".
    ''' </summary>
    Public Function GetString_SkipChar(ByRef aText As String, ByRef aStart As Integer, ByRef aOpen As Char, ByRef aClose As Char, ByRef aSkip As Integer, ByRef aEndPos As Integer) As String
        Dim bRes As String = Nothing
        Try
            Dim i As Integer
            Dim bPos As Integer = aStart
            Dim bOpen As Integer = aText.IndexOf(aOpen, bPos)
            bPos = bPos + 1
            Dim bClose As Integer = aText.IndexOf(aClose, bPos)
            ' Both delimiters must be found at an index above 0 for anything to be returned.
            ' Otherwise, and on any exception such as aStart out of range, the result stays
            ' Nothing and aEndPos is left unchanged.
            If bOpen > 0 And bClose > 0 Then
                bPos = aStart
                ' With aSkip <= 0 the loop does not run, so the first open found from aStart is
                ' used.
                For i = 1 To aSkip
                    bOpen = aText.IndexOf(aOpen, bPos)
                    bPos = bOpen + 1
                    If bOpen = 0 Then
                        Exit Try
                    End If
                Next
                bClose = aText.IndexOf(aClose, bPos)
                If bClose > 0 Then
                    bRes = aText.Substring(bOpen, bClose - bOpen)
                    aEndPos = bClose
                    ' aEndPos moves one character past the close for one closing delimiter and two
                    ' characters past it for any other, so a caller can resume scanning from
                    ' aEndPos.
                    If CStr(aClose) = TextDecoder.Decode("", 57408) Then
                        aEndPos = aEndPos + 1
                    Else
                        aEndPos = aEndPos + 2
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        Return bRes
    End Function

    ''' <summary>
    ''' Starts from a base area of a stored factor times aD² divided by a stored divisor. When aD
    ''' exceeds aDist, it subtracts the segment area left after removing the right triangle whose
    ''' legs are bHalfDist and bHalfChord. When aD is at most aDist, the base area is returned
    ''' unchanged.
    ''' </summary>
    Public Function Area_InteresectingCircles(ByRef aD As Double, ByRef aDist As Double) As Double
        Dim bArea As Double
        Try
            bArea = BinaryResources.GetDouble(10) * aD ^ 2 / BinaryResources.GetDouble(15)
            If aD > aDist Then
                Dim bSegment, bTriangle As Double
                Dim bHalfDist As Double = BinaryResources.GetDouble(17) * aDist
                Dim bHalfChord As Double = Math.Sqrt((BinaryResources.GetDouble(17) * aD) ^ 2 - bHalfDist ^ 2)
                ' Atan of the ratio of the triangle legs gives the half angle, so it is doubled
                ' before being passed to CircularSegmentArea.
                Dim bAngle As Double = Math.Atan(bHalfChord / bHalfDist)
                bSegment = CircularSegmentArea(BinaryResources.GetDouble(17) * aD, bAngle * 2)
                bTriangle = bHalfDist * bHalfChord
                bSegment -= bTriangle
                bArea -= bSegment
            End If
        Catch ex As Exception
        End Try
        Return bArea
    End Function

    Public Function Area_InteresectionCircles(ByRef aR1 As Double, ByRef aDist As Double, ByRef aR2 As Double) As Double
        Return HelixPile.ObbeNia.sCircleType.calculateCircleOverlapArea(aR1, aR2, aDist)
    End Function

    ''' <summary>
    ''' Computes the centre distance from the two coordinates and delegates to the same overlap
    ''' routine as the distance overload. A NaN or negative result is returned as 0, so callers can
    ''' add the value without checking it.
    ''' </summary>
    Public Function Area_InteresectionCircles(ByRef aR1 As Double, ByRef aR2 As Double, ByRef aX1 As Double, ByRef aY1 As Double, ByRef aX2 As Double, ByRef aY2 As Double) As Double
        Dim bArea As Double
        Dim bDist As Double = Math.Sqrt((aX2 - aX1) ^ 2 + (aY2 - aY1) ^ 2)
        bArea = HelixPile.ObbeNia.sCircleType.calculateCircleOverlapArea(aR1, aR2, bDist)
        If Double.IsNaN(bArea) Or bArea < 0 Then
            bArea = 0
        End If
        Return bArea
    End Function

    Public Function CircularSegmentArea(ByRef aR As Double, ByRef aAngle As Double) As Double
        ' The angle is clamped to between 0 and a stored upper limit before applying angle·r²/2,
        ' so out-of-range angles cannot produce negative or oversized areas.
        Return Math.Max(Math.Min(aAngle, BinaryResources.GetDouble(397)), 0) * aR ^ 2 / 2
    End Function

    ''' <summary>
    ''' Copies every cell of the grid to the clipboard. Selecting all cells also changes the grid's
    ''' visible selection. The copy mode comes from a stored integer, and any clipboard or grid
    ''' failure is silently ignored.
    ''' </summary>
    Public Sub CopyDataGridToClipBoard(ByRef aGrid As System.Windows.Forms.DataGridView)
        Try
            System.Windows.Forms.Clipboard.Clear()
            aGrid.SelectAll()
            aGrid.ClipboardCopyMode = CType(BinaryResources.GetInt(2), System.Windows.Forms.DataGridViewClipboardCopyMode)
            System.Windows.Forms.Clipboard.SetDataObject(aGrid.GetClipboardContent())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The second array dimension is treated as rows and the first as columns. Each row is joined
    ''' with aSeparator, and the last cell is followed by a decoded row terminator. Example: a 2×1
    ''' table {"a","b"} with ";" gives "a;b" plus the terminator.
    ''' </summary>
    Public Function WriteTableStringToString(ByRef aTable(,) As String, ByRef aSeparator As String) As String
        Dim bRes As String = Nothing
        Dim i As Integer
        For j As Integer = 0 To aTable.GetUpperBound(1)
            For i = 0 To aTable.GetUpperBound(0) - 1
                bRes = bRes & aTable(i, j) & aSeparator
            Next
            ' After the inner For loop finishes, i equals GetUpperBound(0), so this appends the
            ' last column without a trailing separator; with a single column, i is 0.
            bRes = bRes & aTable(i, j) & TextDecoder.Decode("", 57678)
        Next
        Return bRes
    End Function

    ''' <summary>
    ''' Returns a new bitmap that the caller owns and should dispose. With aKeepRatio, the smaller
    ''' of the two scale factors is used so the image fits inside aSize. Example: 400×200 into
    ''' 100×100 gives ratios 0.25 and 0.5, so the result is 100×50.
    ''' </summary>
    Public Function ResizeImage(aImage As System.Drawing.Image, aSize As System.Drawing.Size, Optional aKeepRatio As Boolean = True) As System.Drawing.Image
        Dim bWidth, bHeight As Integer
        Dim bRes As System.Drawing.Image
        If aKeepRatio Then
            Dim bOrigWidth As Integer = aImage.Width
            Dim bOrigHeight As Integer = aImage.Height
            Dim bRatioW As Single = CSng(aSize.Width) / CSng(bOrigWidth)
            Dim bRatioH As Single = CSng(aSize.Height) / CSng(bOrigHeight)
            Dim bRatio As Single = If(bRatioH < bRatioW, bRatioH, bRatioW)
            bWidth = CInt(bOrigWidth * bRatio)
            bHeight = CInt(bOrigHeight * bRatio)
        Else
            bWidth = aSize.Width
            bHeight = aSize.Height
        End If
        bRes = New System.Drawing.Bitmap(bWidth, bHeight)
        Using bGraphics As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bRes)
            bGraphics.InterpolationMode = CType(BinaryResources.GetInt(18), System.Drawing.Drawing2D.InterpolationMode)
            bGraphics.DrawImage(aImage, 0, 0, bWidth, bHeight)
        End Using
        Return bRes
    End Function

    ''' <summary>
    ''' Wrapper around the coordinate overload; the returned node carries only X and Y, and Z keeps
    ''' its default.
    ''' </summary>
    Public Function Projection_PointToLine(ByRef aL1 As NodeTools.Node, ByRef aL2 As NodeTools.Node, ByRef aP As NodeTools.Node) As NodeTools.Node
        Dim bX, bY As Double
        Projection_PointToLine(aL1.X, aL1.Y, aL2.X, aL2.Y, aP.X, aP.Y, bX, bY)
        Return New NodeTools.Node(False) With {.X = bX, .Y = bY}
    End Function

    Public Function Projection_PointToLine(ByRef aL1 As SlabReinforcement.SlabPoint, ByRef aL2 As SlabReinforcement.SlabPoint, ByRef aP As SlabReinforcement.SlabPoint) As SlabReinforcement.SlabPoint
        Dim bX, bY As Double
        Projection_PointToLine(aL1.X, aL1.Y, aL2.X, aL2.Y, aP.X, aP.Y, bX, bY)
        Return New SlabReinforcement.SlabPoint() With {.X = bX, .Y = bY}
    End Function

    ''' <summary>
    ''' Writes the foot of the perpendicular from (aX,aY) to the line through the two points into
    ''' aXp/aYp. Vertical and horizontal lines are handled directly because their slope or
    ''' perpendicular slope would need a division by zero.
    ''' </summary>
    Public Sub Projection_PointToLine(ByRef aX1 As Double, ByRef aY1 As Double, ByRef aX2 As Double, ByRef aY2 As Double, ByRef aX As Double, ByRef aY As Double, ByRef aXp As Double, ByRef aYp As Double)
        If aX1 = aX2 Then
            aXp = aX1
            aYp = aY
            Exit Sub
        End If
        If aY2 = aY1 Then
            aXp = aX
            aYp = aY1
            Exit Sub
        End If
        Dim bSlope As Double = (aY2 - aY1) / (aX2 - aX1)
        ' The perpendicular slope is a stored constant divided by the line slope. The intersection
        ' of the two lines is then delegated to LinesInfiniteIntersect.
        Dim bSlopePerp As Double = BinaryResources.GetDouble(9) / bSlope
        LinesInfiniteIntersect(aX1, aY1, bSlope, False, aX, aY, bSlopePerp, aXp, aYp)
    End Sub

    ''' <summary>
    ''' Angle-based version: a zero cosine marks a vertical line, and a cosine equal to the stored
    ''' constant is treated as horizontal. Both tests are exact floating-point comparisons, so
    ''' angles that are only close to these cases go through the Tan path.
    ''' </summary>
    Public Sub Projection_PointToLine(ByRef aX1 As Double, ByRef aY1 As Double, ByRef aAngle As Double, ByRef aX As Double, ByRef aY As Double, ByRef aXp As Double, ByRef aYp As Double)
        If Math.Cos(aAngle) = 0 Then
            aXp = aX1
            aYp = aY
            Exit Sub
        End If
        If Math.Cos(aAngle) = BinaryResources.GetDouble(9) Then
            aXp = aX
            aYp = aY1
            Exit Sub
        End If
        Dim bSlope As Double = Math.Tan(aAngle)
        ' The perpendicular direction is aAngle shifted by a stored constant, and its Tan gives
        ' the slope passed to LinesInfiniteIntersect.
        Dim bSlopePerp As Double = Math.Tan(aAngle - BinaryResources.GetDouble(12))
        LinesInfiniteIntersect(aX1, aY1, bSlope, False, aX, aY, bSlopePerp, aXp, aYp)
    End Sub

    Public Function PointDistanceToLine(ByRef aX1 As Double, ByRef aY1 As Double, ByRef aAngle As Double, ByRef aX As Double, ByRef aY As Double) As Double
        Dim bX, bY As Double
        Projection_PointToLine(aX1, aY1, aAngle, aX, aY, bX, bY)
        ' Distance to the foot of the perpendicular, i.e. the shortest distance to the infinite
        ' line, not to a segment.
        Return Math.Sqrt((aX - bX) ^ 2 + (aY - bY) ^ 2)
    End Function

    ''' <summary>
    ''' Sign of the 2D cross product of AB and AC: True only when C is strictly left of A→B, so
    ''' collinear points give False. Example: A(0,0), B(1,0), C(0,1) gives 1 &gt; 0, which is True.
    ''' </summary>
    Public Function PointIsLeft(ByRef aA As GraphDrawing2.DataPoint, ByRef aB As GraphDrawing2.DataPoint, ByRef aC As GraphDrawing2.DataPoint) As Boolean
        Dim bRes As Boolean
        If (aB.X - aA.X) * (aC.Y - aA.Y) - (aB.Y - aA.Y) * (aC.X - aA.X) > 0 Then
            bRes = True
        Else
            bRes = False
        End If
        Return bRes
    End Function

    Public Function PointIsLeft(ByRef aA As NodeTools.Node, ByRef aAngle As Double, ByRef aC As NodeTools.Node) As Boolean
        Dim bRes As Boolean
        ' Builds a second point on the ray from A at a stored distance along aAngle, so the same
        ' cross-product test can be applied.
        Dim bB As New NodeTools.Node(False) With {
            .X = aA.X + BinaryResources.GetDouble(85) * Math.Cos(aAngle),
            .Y = aA.Y + BinaryResources.GetDouble(85) * Math.Sin(aAngle)}
        If (bB.X - aA.X) * (aC.Y - aA.Y) - (bB.Y - aA.Y) * (aC.X - aA.X) > 0 Then
            bRes = True
        Else
            bRes = False
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Returns the first segment whose perpendicular foot lies between its two end vertices, and
    ''' sets aIndex to that segment's start index. If no segment qualifies, or the path has fewer
    ''' than two points, it returns Nothing with aIndex = -1.
    ''' </summary>
    Public Function ProjectionPointAtPath(ByRef aPath As List(Of NodeTools.Node), ByRef aX As Double, ByRef aY As Double, Optional ByRef aIndex As Integer = -1) As NodeTools.Node
        aIndex = -1
        Dim bRes As NodeTools.Node
        If aPath Is Nothing Then
            bRes = Nothing
        ElseIf aPath.Count <= 1 Then
            bRes = Nothing
        Else
            For i As Integer = 0 To aPath.Count - 2
                Dim bProj As New NodeTools.Node(False)
                Dim bAngle, bAngle2 As Double
                bAngle = FindAnglefromX(aPath(i), aPath(i + 1))
                Projection_PointToLine(aPath(i).X, aPath(i).Y, bAngle, aX, aY, bProj.X, bProj.Y)
                Dim bAngle1 As Double = FindAnglefromX(aPath(i), bProj)
                bAngle2 = FindAnglefromX(bProj, aPath(i + 1))
                ' The foot lies inside the segment when the direction from its start to the foot
                ' matches the direction from the foot to its end, compared after rounding.
                If Math.Round(bAngle1, BinaryResources.GetInt(15)) = Math.Round(bAngle2, BinaryResources.GetInt(15)) Then
                    aIndex = i
                    bRes = bProj
                    Return bRes
                End If
            Next
            bRes = Nothing
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Collects every qualifying foot via ProjectionPointAtPathMultiple and returns the one nearest
    ''' in plan to (aX,aY). On equal distances the earlier segment wins, because only a strictly
    ''' smaller distance replaces the current best.
    ''' </summary>
    Public Function ProjectionPointAtPath(ByRef aPath As List(Of SlabReinforcement.SlabPoint), ByRef aX As Double, ByRef aY As Double, Optional ByRef aIndex As Integer = -1) As SlabReinforcement.SlabPoint
        aIndex = -1
        Dim bRes As SlabReinforcement.SlabPoint
        If aPath Is Nothing Then
            bRes = Nothing
        ElseIf aPath.Count <= 1 Then
            bRes = Nothing
        Else
            ' A fresh list is passed because ProjectionPointAtPathMultiple appends to it; the
            ' indices stay parallel to bPoints, so bIndices(k) is the segment of bPoints(k).
            Dim bIndices As New List(Of Integer)
            Dim bPoints As List(Of SlabReinforcement.SlabPoint) = ProjectionPointAtPathMultiple(aPath, aX, aY, bIndices)
            If bPoints Is Nothing Then
                bRes = Nothing
            ElseIf bPoints.Count = 1 Then
                aIndex = bIndices(0)
                bRes = bPoints(0)
            ElseIf bPoints.Count > 1 Then
                Dim bP As New SlabReinforcement.SlabPoint() With {.X = aX, .Y = aY}
                aIndex = bIndices(0)
                Dim bMinDist, bDist As Double
                Dim bMinIndex As Integer
                bMinDist = Node_DistancePlan(bP, bPoints(0))
                bMinIndex = 0
                For i As Integer = 1 To bPoints.Count - 1
                    bDist = Node_DistancePlan(bP, bPoints(i))
                    If bDist < bMinDist Then
                        bMinDist = bDist
                        aIndex = bIndices(i)
                        bMinIndex = i
                    End If
                Next
                bRes = bPoints(bMinIndex)
            Else
                bRes = Nothing
            End If
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Tests every segment and appends each accepted foot to the result and its segment index to
    ''' aIndices in the same order. aIndices must be a non-null list, and it is appended to rather
    ''' than cleared. Returns Nothing when no segment qualifies.
    ''' </summary>
    Public Function ProjectionPointAtPathMultiple(ByRef aPath As List(Of SlabReinforcement.SlabPoint), ByRef aX As Double, ByRef aY As Double, ByRef aIndices As List(Of Integer)) As List(Of SlabReinforcement.SlabPoint)
        Dim bRes As List(Of SlabReinforcement.SlabPoint)
        If aPath Is Nothing Then
            bRes = Nothing
        ElseIf aPath.Count <= 1 Then
            bRes = Nothing
        Else
            Dim bPoints As New List(Of SlabReinforcement.SlabPoint)
            For i As Integer = 0 To aPath.Count - 2
                Dim bProj As New SlabReinforcement.SlabPoint()
                Dim bAngle, bAngle2 As Double
                bAngle = FindAnglefromX(aPath(i), aPath(i + 1))
                Projection_PointToLine(aPath(i).X, aPath(i).Y, bAngle, aX, aY, bProj.X, bProj.Y)
                ' A foot that rounds onto the segment's start vertex is accepted as a clone of
                ' that vertex. This avoids the direction test, which would compare directions from
                ' a point to itself.
                If Math.Round(aPath(i).X, BinaryResources.GetInt(16)) = Math.Round(bProj.X, BinaryResources.GetInt(16)) AndAlso Math.Round(aPath(i).Y, BinaryResources.GetInt(16)) = Math.Round(bProj.Y, BinaryResources.GetInt(16)) Then
                    aIndices.Add(i)
                    bPoints.Add(aPath(i).Clone())
                Else
                    Dim bAngle1 As Double = FindAnglefromX(aPath(i), bProj)
                    bAngle2 = FindAnglefromX(bProj, aPath(i + 1))
                    If Math.Round(bAngle1, BinaryResources.GetInt(15)) = Math.Round(bAngle2, BinaryResources.GetInt(15)) Then
                        aIndices.Add(i)
                        bPoints.Add(bProj)
                    Else
                        ' If the first direction test fails, the angle is shifted by a stored
                        ' constant and the vertex and direction tests are repeated once. The
                        ' segment is skipped only if both attempts fail.
                        bAngle += BinaryResources.GetDouble(10)
                        Projection_PointToLine(aPath(i).X, aPath(i).Y, bAngle, aX, aY, bProj.X, bProj.Y)
                        If Math.Round(aPath(i).X, BinaryResources.GetInt(16)) = Math.Round(bProj.X, BinaryResources.GetInt(16)) AndAlso Math.Round(aPath(i).Y, BinaryResources.GetInt(16)) = Math.Round(bProj.Y, BinaryResources.GetInt(16)) Then
                            aIndices.Add(i)
                            bPoints.Add(aPath(i).Clone())
                        Else
                            Dim bAngle3 As Double = FindAnglefromX(aPath(i), bProj)
                            bAngle2 = FindAnglefromX(bProj, aPath(i + 1))
                            If Math.Round(bAngle3, BinaryResources.GetInt(15)) = Math.Round(bAngle2, BinaryResources.GetInt(15)) Then
                                aIndices.Add(i)
                                bPoints.Add(bProj)
                            End If
                        End If
                    End If
                End If
            Next
            If bPoints.Count = 0 Then
                bRes = Nothing
            Else
                bRes = bPoints
            End If
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Sums the plan lengths of the first aIndex segments, capped at the path end. Example: (0,0),
    ''' (3,4), (3,10) with aIndex 2 gives 5+6=11, and aIndex 5 is capped to 2 and also gives 11. A
    ''' null path, fewer than two points, or aIndex &lt;= 0 gives 0.
    ''' </summary>
    Public Function PathDistanceToNode(ByRef aPath As List(Of NodeTools.Node), ByRef aIndex As Integer) As Double
        Dim bRes, bDist As Double
        If aPath Is Nothing Then
            bRes = 0
        ElseIf aPath.Count <= 1 Then
            bRes = 0
        ElseIf aIndex <= 0 Then
            bRes = 0
        Else
            For i As Integer = 0 To Math.Min(aIndex, aPath.Count - 1) - 1
                bDist += Node_DistancePlan(aPath(i), aPath(i + 1))
            Next
            bRes = bDist
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Same capped cumulative plan length as the Node overload, for SlabPoint paths.
    ''' </summary>
    Public Function PathDistanceToNode(ByRef aPath As List(Of SlabReinforcement.SlabPoint), ByRef aIndex As Integer) As Double
        Dim bRes, bDist As Double
        If aPath Is Nothing Then
            bRes = 0
        ElseIf aPath.Count <= 1 Then
            bRes = 0
        ElseIf aIndex <= 0 Then
            bRes = 0
        Else
            For i As Integer = 0 To Math.Min(aIndex, aPath.Count - 1) - 1
                bDist += Node_DistancePlan(aPath(i), aPath(i + 1))
            Next
            bRes = bDist
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Returns a clone of the vertex nearest in plan, so changing the result does not alter the
    ''' path. On equal distances the first vertex wins; an empty or null path gives Nothing.
    ''' </summary>
    Public Function PathFindClosestNode(ByRef aPath As List(Of SlabReinforcement.SlabPoint), ByRef aP As SlabReinforcement.SlabPoint) As SlabReinforcement.SlabPoint
        Dim bRes As SlabReinforcement.SlabPoint
        If aPath Is Nothing Then
            bRes = Nothing
        ElseIf aPath.Count = 0 Then
            bRes = Nothing
        ElseIf aPath.Count = 1 Then
            bRes = aPath(0).Clone()
        Else
            Dim bMinDist As Double
            Dim bMinIndex As Integer
            bMinDist = Node_DistancePlan(aPath(0), aP)
            bMinIndex = 0
            For i As Integer = 1 To aPath.Count - 1
                Dim bDist As Double = Node_DistancePlan(aPath(i), aP)
                If bDist < bMinDist Then
                    bMinDist = bDist
                    bMinIndex = i
                End If
            Next
            bRes = aPath(bMinIndex).Clone()
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Returns the index of the (aX(i), aY(i)) pair nearest to (aXp, aYp): -1 for a null array, 0
    ''' for a single element, and the first index on ties. aY must be at least as long as aX.
    ''' </summary>
    Public Function PathFindClosestPointIndex(ByRef aX() As Double, ByRef aY() As Double, ByRef aXp As Double, ByRef aYp As Double) As Integer
        Dim bRes As Integer
        If aX Is Nothing Then
            bRes = -1
        ElseIf aX.GetUpperBound(0) = 0 Then
            bRes = 0
        Else
            Dim bMinDist As Double = Math.Sqrt((aX(0) - aXp) ^ 2 + (aY(0) - aYp) ^ 2)
            Dim bIndex As Integer = 0
            For i As Integer = 1 To aX.GetUpperBound(0)
                Dim bDist As Double = Math.Sqrt((aX(i) - aXp) ^ 2 + (aY(i) - aYp) ^ 2)
                If bDist < bMinDist Then
                    bMinDist = bDist
                    bIndex = i
                End If
            Next
            bRes = bIndex
        End If
        Return bRes
    End Function

    ''' <summary>
    ''' Scales by the ratio of two stored constants with no offset term; Temperature_ConvertCtoF
    ''' uses the inverse ratio, so applying one after the other returns the input.
    ''' </summary>
    Public Function Temperature_ConvertFtoC(ByRef aT As Double) As Double
        Return aT * BinaryResources.GetDouble(60) / BinaryResources.GetDouble(690)
    End Function

    Public Function Temperature_ConvertCtoF(ByRef aT As Double) As Double
        Return aT * BinaryResources.GetDouble(690) / BinaryResources.GetDouble(60)
    End Function

    ''' <summary>
    ''' Assumes aX is in ascending order and returns the first i with aX(i) &lt;= aValue &lt;=
    ''' aX(i+1), or -1 when aValue is outside the range. A value on a shared boundary goes to the
    ''' lower interval. Example: {0,10,20} with 10 gives 0.
    ''' </summary>
    Public Function Find_StartPointInX(ByRef aX() As Double, ByRef aValue As Double) As Integer
        Dim bRes As Integer = -1
        If Not (aValue < aX(0) Or aValue > aX(aX.GetUpperBound(0))) Then
            For i As Integer = 0 To aX.GetUpperBound(0) - 1
                If aValue >= aX(i) And aValue <= aX(i + 1) Then
                    bRes = i
                    Exit For
                End If
            Next
        End If
        Return bRes
    End Function

End Module
