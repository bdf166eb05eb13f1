' Describes a girder cross-section made of polygonal parts and turns it into drawing data.
' Draw2DSection sketches the first polygonal part in 2D, centred on (x, y). The 3D functions take
' template arrays that must be filled first and return translated, rotated copies. Their index
' lists are shifted so that several sections can share one vertex buffer. The get functions give
' section and material properties, some from the first part only and some summed over all parts.
Imports TriangleNet
Imports TriangleNet.Data
Imports TriangleNet.Geometry

Public Class deckGirder
    Public x As Double
    Public y As Double
    Public polygonals As New List(Of PolygonalSection)


    Public numVertex As Integer
    Public numIndices As Integer
    Public numSideNdices As Integer
    Public numWireIndices As Integer
    Public numWireSideIndices As Integer


    Public verticesBasic() As Single
    Public indices() As Integer
    Public colors() As Single
    Public sideindices() As Integer
    Public Wireindices() As Integer
    Public wirecolors() As Single
    Public wireSideIndices() As Integer


    ''' <summary>
    ''' Only polygonals(0) is drawn. Its bounding-box centre is moved onto (Me.x, Me.y): if x runs
    ''' from 0 to 2, xc is 1, so with Me.x = 5 a point at x = 0 is drawn at 4.
    ''' </summary>
    Public Sub Draw2DSection(ByRef sectionGraphics As graphics2dLORNETIA, ByRef illustration As System.Windows.Forms.PictureBox, ByRef graphics As System.Drawing.Graphics, ByRef scale As Double)
        ' Set up pens for drawing
        Dim blackPen As New Pen(Brushes.Black, BinaryResources.GetFloat(26))
        Dim grayPen As New Pen(Brushes.DimGray, BinaryResources.GetFloat(0))

        ' Get x,y centre of section graphic
        Dim xc As Double = (polygonals(0).getXmax + polygonals(0).getXmin) / 2
        Dim yc As Double = (polygonals(0).getYmax + polygonals(0).getYmin) / 2

        Dim polygon() As pointLornetia

        ' draw InOut = 1 polygons
        For i = 0 To polygonals(0).polygons.Count - 1
            If polygonals(0).polygons(i).InOut = 1 Then
                ReDim polygon(0 To polygonals(0).polygons(i).points2d.Count - 1)
                For j = 0 To polygonals(0).polygons(i).points2d.Count - 1
                    polygon(j) = New pointLornetia(Me.x - xc + polygonals(0).polygons(i).points2d(j).x, Me.y - yc + polygonals(0).polygons(i).points2d(j).y, 0, 0)
                Next
                sectionGraphics.drawFillPolygon(blackPen, Brushes.LightGray, polygon, scale, 0, 0)
            End If
        Next

        ' draw InOut = -1 polygons
        For i = 0 To polygonals(0).polygons.Count - 1
            If polygonals(0).polygons(i).InOut = -1 Then
                ReDim polygon(0 To polygonals(0).polygons(i).points2d.Count - 1)
                For j = 0 To polygonals(0).polygons(i).points2d.Count - 1
                    polygon(j) = New pointLornetia(Me.x - xc + polygonals(0).polygons(i).points2d(j).x, Me.y - yc + polygonals(0).polygons(i).points2d(j).y, 0, 0)
                Next
                Using holeBrush As New System.Drawing.SolidBrush(illustration.BackColor)
                    sectionGraphics.drawFillPolygon(blackPen, holeBrush, polygon, scale, 0, 0)
                End Using
            End If
        Next
        blackPen.Dispose()
        grayPen.Dispose()
    End Sub


    ''' <summary>
    ''' Side and wire-side indices are left unset unless connectWithPrevious is true. The colour
    ''' arrays are assigned directly, so the result shares those arrays with this girder.
    ''' </summary>
    Public Function DrawSection(ByVal xc, ByVal yc, ByVal zc, ByVal vertexId, ByVal connectWithPrevious, ByVal thetax, ByVal thetay, ByVal thetaz)
        Dim sectionGPU As New SectionGraphicsStorage

        sectionGPU.Sectionvertices = SectionVertices(xc, yc, zc, thetax, thetay, thetaz)
        sectionGPU.Sectionindices = SectionIndices(vertexId)
        sectionGPU.Sectioncolors = colors
        sectionGPU.Wireindices = SectionWireIndices(vertexId)
        sectionGPU.Wirecolors = wirecolors
        If connectWithPrevious Then
            sectionGPU.SideIndices = SectionSideIndices(vertexId)
            sectionGPU.WireSideIndices = sectionWireSideIndices(vertexId)
        End If
        DrawSection = sectionGPU
    End Function

    ''' <summary>
    ''' verticesBasic holds flat x, y, z triples. Each vertex is first offset by (xc, yc, zc), so
    ''' {1, 2, 3} with xc = 10, yc = 0, zc = 0 becomes {11, 2, 3}. It is then passed to
    ''' rotatePointLORNETIA with that same point as the centre.
    ''' </summary>
    Public Function SectionVertices(ByVal xc, ByVal yc, ByVal zc, Optional ByVal thetax = 0, Optional ByVal thetay = 0, Optional ByVal thetaz = 0)
        Dim temp(0 To verticesBasic.GetUpperBound(0)) As Single
        Dim j As Double
        For j = 1 To temp.Count / 3 Step 1
            temp(3 * (j - 1)) = verticesBasic(3 * (j - 1)) + xc
            temp(3 * (j - 1) + 1) = verticesBasic(3 * (j - 1) + 1) + yc
            temp(3 * (j - 1) + 2) = verticesBasic(3 * (j - 1) + 2) + zc
        Next
        ' rotate vertices through theta
        For j = 1 To temp.Count / 3 Step 1
            PointTransform.rotatePointLORNETIA(temp(3 * (j - 1)), temp(3 * (j - 1) + 1), temp(3 * (j - 1) + 2), xc, yc, zc, thetax, thetay, thetaz)
        Next
        SectionVertices = temp
    End Function

    ''' <summary>
    ''' Adds vertexId to every template index so they point into a shared buffer: {0, 1, 2} with
    ''' vertexId 30 becomes {30, 31, 32}. The three functions below do the same for their own
    ''' arrays.
    ''' </summary>
    Public Function SectionIndices(ByVal vertexId)
        Dim indi(0 To indices.GetUpperBound(0)) As Integer
        For j = 0 To indices.GetUpperBound(0) Step 1
            indi(j) = indices(j) + vertexId
        Next
        SectionIndices = indi
    End Function

    Public Function SectionSideIndices(ByVal vertexId)
        Dim indi(0 To sideindices.GetUpperBound(0)) As Integer
        For j = 0 To sideindices.GetUpperBound(0) Step 1
            indi(j) = sideindices(j) + vertexId
        Next
        SectionSideIndices = indi
    End Function

    Public Function SectionWireIndices(ByVal vertexId)
        Dim indi(0 To Wireindices.GetUpperBound(0)) As Integer
        For j = 0 To Wireindices.GetUpperBound(0) Step 1
            indi(j) = Wireindices(j) + vertexId
        Next
        SectionWireIndices = indi
    End Function
    Public Function sectionWireSideIndices(ByVal vertexId)
        Dim indi(0 To wireSideIndices.GetUpperBound(0)) As Integer
        For j = 0 To wireSideIndices.GetUpperBound(0) Step 1
            indi(j) = wireSideIndices(j) + vertexId
        Next
        sectionWireSideIndices = indi
    End Function


    ''' <summary>
    ''' All five template arrays must be assigned first, or GetUpperBound fails on Nothing.
    ''' numVertex counts single values, which is three per vertex, not vertices.
    ''' </summary>
    Public Sub calculateNums3Dgraphics()
        numVertex = verticesBasic.GetUpperBound(0) + 1
        numIndices = indices.GetUpperBound(0) + 1
        numSideNdices = sideindices.GetUpperBound(0) + 1
        numWireIndices = Wireindices.GetUpperBound(0) + 1
        numWireSideIndices = wireSideIndices.GetUpperBound(0) + 1
    End Sub

    ''' <summary>
    ''' Area is taken from the first polygonal part only, while the inertia sums below add up every
    ''' part.
    ''' </summary>
    Public Function getA()
        getA = polygonals(0).calcA()
    End Function

    Public Function getIx()
        Dim Ix = 0.0#
        For j = 0 To polygonals.Count - 1
            Ix = Ix + polygonals(j).CalculateInertiaX()
        Next
        getIx = Ix
    End Function

    Public Function getIz()
        Dim iz = 0.0#
        For j = 0 To polygonals.Count - 1
            iz = iz + polygonals(j).CalculateInertiaZ()
        Next
        getIz = iz
    End Function

    Public Function getJ()
        Dim polarJ = 0.0#
        For j = 0 To polygonals.Count - 1
            polarJ = polarJ + polygonals(j).CalculatePolarInertia()
        Next
        getJ = polarJ
    End Function

    Public Function getCtr() As point2d
        getCtr = polygonals(0).CalculateCentroid()
    End Function

    ''' <summary>
    ''' The running value starts at zero, so the result is never below zero even if every part lies
    ''' below the axis.
    ''' </summary>
    Public Function topY()

        Dim top = 0.0#

        For j = 0 To polygonals.Count - 1

            top = Math.Max(top, polygonals(j).getTopY())

        Next
        topY = top
    End Function

    ''' <summary>
    ''' The running value starts at zero, so the result is never above zero.
    ''' </summary>
    Public Function bottomY()

        Dim bottom = 0.0#

        For j = 0 To polygonals.Count - 1

            bottom = Math.Min(bottom, polygonals(j).getBottomY())

        Next
        bottomY = bottom
    End Function

    ''' <summary>
    ''' Stiffness values come from the first part's material alone.
    ''' </summary>
    Public Function getE()
        getE = polygonals(0).Material.YoungsModulus
    End Function

    Public Function getG()
        getG = polygonals(0).Material.ShearModulus
    End Function

    ''' <summary>
    ''' Mass per unit length is the sum of each part's density times its own area.
    ''' </summary>
    Public Function getmass()
        Dim mass = 0.0#
        For j = 0 To polygonals.Count - 1
            mass = mass + polygonals(j).Material.Density * polygonals(j).calcA()
        Next
        getmass = mass
    End Function


End Class
