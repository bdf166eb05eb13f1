Imports System.Xml

Partial Friend Module SlabReinforcement

    ''' <summary>
    ''' Mutable 3-D point with a Name and TAG. The operators and the helper functions that return a
    ''' SlabPoint build new instances. Move, ModifyUnits, Rotate, RotatePlan and SetZ change
    ''' existing points in place, so points that are shared between lists are affected everywhere
    ''' they appear.
    ''' </summary>
    Public Class SlabPoint
        Public Name As String
        Public TAG As String


        ''' <summary>
        ''' Points made with the parameterless constructor start every coordinate at the value
        ''' returned by BinaryResources.GetDouble(8). The three-argument constructor overwrites
        ''' these values.
        ''' </summary>
        Public X As Double = BinaryResources.GetDouble(8)
        Public Y As Double = BinaryResources.GetDouble(8)
        Public Z As Double = BinaryResources.GetDouble(8)

        Public Sub New()
        End Sub

        Public Sub New(ByVal xValue As Double, ByVal yValue As Double, ByVal zValue As Double)
            X = xValue
            Y = yValue
            Z = zValue
        End Sub


        ''' <summary>
        ''' Works component by component through the three-argument constructor, so Name and TAG of
        ''' either operand are not carried into the result.
        ''' </summary>
        Public Shared Operator -(ByVal node1 As SlabPoint, ByVal node2 As SlabPoint) As SlabPoint
            Return New SlabPoint(node1.X - node2.X, node1.Y - node2.Y, node1.Z - node2.Z)
        End Operator

        Public Shared Operator +(ByVal node1 As SlabPoint, ByVal node2 As SlabPoint) As SlabPoint
            Return New SlabPoint(node1.X + node2.X, node1.Y + node2.Y, node1.Z + node2.Z)
        End Operator


        ''' <summary>
        ''' Only point-times-scalar is defined, so scalar-times-point does not compile. Each
        ''' coordinate is multiplied by m, for example (1,2,3) * 2 gives (2,4,6).
        ''' </summary>
        Public Shared Operator *(ByVal node1 As SlabPoint, ByVal m As Double) As SlabPoint
            Return New SlabPoint(node1.X * m, node1.Y * m, node1.Z * m)
        End Operator

        ''' <summary>
        ''' Sum of the component products, for example (1,2,3) with (4,5,6) gives 4 + 10 + 18 = 32.
        ''' </summary>
        Shared Function DotProduct(first As SlabPoint, second As SlabPoint) As Double
            Return first.X * second.X + first.Y * second.Y + first.Z * second.Z
        End Function

        ''' <summary>
        ''' Copies the three coordinates only, so the node's name is not taken over, although ToNode
        ''' does write Name back.
        ''' </summary>
        Shared Function FromNode(ByRef node As NodeTools.Node) As SlabPoint
            Return New SlabPoint() With {.X = node.X, .Y = node.Y, .Z = node.Z}
        End Function

        Function ToNode() As NodeTools.Node
            ' The node is built with BinaryResources.GetInt(1) as its constructor argument. X, Y,
            ' Z and Name are copied, and TAG is dropped.
            Return New NodeTools.Node(BinaryResources.GetInt(1)) With {.X = X, .Y = Y, .Z = Z, .Name = Name}
        End Function

        ''' <summary>
        ''' A Nothing list does nothing, and Nothing entries are skipped. Each remaining point is
        ''' converted in place.
        ''' </summary>
        Shared Sub ModifyUnitsList(ByRef nodes As List(Of SlabPoint), ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If Not nodes Is Nothing Then
                For Each node In nodes
                    If Not node Is Nothing Then
                        node.ModifyUnits(U, DoRound)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Scales by the length factor U.L first and rounds afterwards, so U.h decimal places apply
        ''' to the new units. For example, 2.5 with U.L = 100 becomes 250. Math.Round defaults to
        ''' round-half-to-even, so 0.125 at 2 places gives 0.12.
        ''' </summary>
        Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            X *= U.L
            Y *= U.L
            Z *= U.L

            If DoRound Then
                X = Math.Round(X, U.h)
                Y = Math.Round(Y, U.h)
                Z = Math.Round(Z, U.h)
            End If

        End Sub
        ''' <summary>
        ''' In Visual Basic, Nothing = "" is True, so an empty or Nothing TAG or Name leaves the
        ''' clone's field Nothing. Coordinates are always copied.
        ''' </summary>
        Function Clone() As SlabPoint
            Clone = New SlabPoint
            If Not TAG = "" Then Clone.TAG = TAG
            If Not Name = "" Then Clone.Name = Name

            Clone.X = X
            Clone.Y = Y
            Clone.Z = Z
        End Function

        ''' <summary>
        ''' Each element is cloned, so moving or converting the copy leaves the source untouched. A
        ''' Nothing list or a Nothing element throws NullReferenceException.
        ''' </summary>
        Shared Function CloneList(ByRef nodes As List(Of SlabPoint)) As List(Of SlabPoint)
            CloneList = New List(Of SlabPoint)
            For Each node In nodes
                CloneList.Add(node.Clone)

            Next
        End Function


        Sub Move(ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
            X += dx
            Y += dy
            Z += dz
        End Sub

        ''' <summary>
        ''' Shifts each listed point in place by the same offset. If the same object appears twice
        ''' in the list, it is shifted twice.
        ''' </summary>
        Shared Sub MoveList(ByRef nodes As List(Of SlabPoint), ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
            For Each n In nodes
                n.Move(dx, dy, dz)
            Next
        End Sub


        ''' <summary>
        ''' Each coordinate is the sum of the two inputs multiplied by
        ''' BinaryResources.GetDouble(17). The result has no Name or TAG. ReturnMidNode computes the
        ''' same values.
        ''' </summary>
        Public Shared Function NodeMiddle(ByRef first As SlabPoint, ByRef second As SlabPoint) As SlabPoint
            Return New SlabPoint() With {.X = BinaryResources.GetDouble(17) * (first.X + second.X),
                                 .Y = BinaryResources.GetDouble(17) * (first.Y + second.Y),
                                 .Z = BinaryResources.GetDouble(17) * (first.Z + second.Z)}
        End Function

        ''' <summary>
        ''' Puts every point on one Z level in place and leaves X and Y unchanged. A Nothing list
        ''' throws.
        ''' </summary>
        Shared Sub SetZ(ByRef nodes As List(Of SlabPoint), ByRef newZ As Double)
            For Each node In nodes
                node.Z = newZ
            Next
        End Sub

        ''' <summary>
        ''' The wrapper element is always written, even for a Nothing list, carrying one attribute
        ''' set to attributeValue. The counter starts at -1 and grows by BinaryResources.GetInt(0)
        ''' before each point, and it is passed as that point's index string.
        ''' </summary>
        Shared Sub WriteListToXML(ByRef writer As XmlWriter, ByRef nodes As List(Of SlabPoint), ByRef Name As String, Optional attributeValue As String = "0")
            writer.WriteStartElement(Name)
            writer.WriteAttributeString(TextDecoder.Decode("", 62923), attributeValue)
            If Not nodes Is Nothing Then
                Dim i As Integer = -1
                For Each node In nodes
                    i += BinaryResources.GetInt(0)
                    node.WriteXML(writer, TextDecoder.Decode("", 60955), i)
                Next
            End If
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Writes one element made of an index attribute and five children: Name, TAG, X, Y and Z.
        ''' The Double values become text through implicit conversion with the current culture.
        ''' ReadFromXML converts back the same way, so writing and reading need matching culture
        ''' settings.
        ''' </summary>
        Sub WriteXML(ByRef writer As XmlWriter, ByRef elementName As String, Optional ByRef index As String = "0")
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 58720), index)
            writer.WriteElementString(TextDecoder.Decode("", 62059), Name)
            writer.WriteElementString(TextDecoder.Decode("", 58071), TAG)
            writer.WriteElementString(TextDecoder.Decode("", 59017), X)
            writer.WriteElementString(TextDecoder.Decode("", 61860), Y)
            writer.WriteElementString(TextDecoder.Decode("", 61051), Z)

            writer.WriteEndElement()
        End Sub


        ''' <summary>
        ''' The list is ByRef, so a list created here for a Nothing argument reaches the caller.
        ''' Existing entries are kept and new points are appended. Only nodes whose LocalName
        ''' matches the decoded name become points, and all other nodes are ignored.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef xn As XmlNodeList, ByRef nodes As List(Of SlabPoint))
            If nodes Is Nothing Then
                nodes = New List(Of SlabPoint)
            End If
            For Each x As XmlNode In xn
                Select Case x.LocalName
                    Case TextDecoder.Decode("", 57678)
                        Dim r As New SlabPoint
                        r.ReadFromXML(x)
                        nodes.Add(r)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Children are matched by LocalName. Unknown children are ignored, and a missing child
        ''' leaves its field at its current value. A repeated child overwrites the earlier one. Two
        ''' different names both feed Z. Non-numeric text for X, Y or Z throws InvalidCastException.
        ''' </summary>
        Sub ReadFromXML(ByRef xl As XmlNode)
            For Each r1 As XmlNode In xl.ChildNodes
                Select Case r1.LocalName
                    Case TextDecoder.Decode("", 60944)
                        Name = r1.InnerText
                    Case TextDecoder.Decode("", 62491)
                        TAG = r1.InnerText
                    Case TextDecoder.Decode("", 58701)
                        X = r1.InnerText
                    Case TextDecoder.Decode("", 62389)
                        Y = r1.InnerText
                    Case TextDecoder.Decode("", 58613), TextDecoder.Decode("", 61753)
                        Z = r1.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Compares plan position only: X and Y are rounded to roundDigits and Z is ignored. For
        ''' example, with 2 digits, 1.004 and 1.001 both round to 1.00 and count as matching. Each
        ''' branch returns an Integer from BinaryResources converted to Boolean, where a nonzero
        ''' value becomes True.
        ''' </summary>
        Function NodeMatchesToPlan(ByRef other As SlabPoint, ByRef roundDigits As Integer) As Boolean
            If Math.Round(other.X, roundDigits) = Math.Round(X, roundDigits) AndAlso Math.Round(other.Y, roundDigits) = Math.Round(Y, roundDigits) Then
                Return BinaryResources.GetInt(0)
            End If

            Return BinaryResources.GetInt(1)
        End Function

        ''' <summary>
        ''' Returns -1 for a Nothing or empty list. Otherwise it scans with
        ''' GeometryHelpers.Node_DistancePlan, seeded from the element at index
        ''' BinaryResources.GetInt(1). The strict less-than keeps the earliest index among equal
        ''' distances.
        ''' </summary>
        Function FindClosestPlanNodeIndex(ByRef pathNodes As List(Of SlabPoint)) As Integer
            If pathNodes Is Nothing Then Return -1
            If pathNodes.Count = 0 Then Return -1


            ' A list whose Count equals BinaryResources.GetInt(0) returns
            ' BinaryResources.GetInt(1) at once, without measuring any distance.
            If pathNodes.Count = BinaryResources.GetInt(0) Then Return BinaryResources.GetInt(1)
            Dim index As Integer = BinaryResources.GetInt(1)
            Dim shortestDistance As Double = GeometryHelpers.Node_DistancePlan(pathNodes(BinaryResources.GetInt(1)), Me)
            Dim newLength As Double

            For i As Integer = BinaryResources.GetInt(0) To pathNodes.Count - BinaryResources.GetInt(0)
                newLength = GeometryHelpers.Node_DistancePlan(pathNodes(i), Me)
                If newLength < shortestDistance Then
                    shortestDistance = newLength
                    index = i
                End If
            Next
            Return index

        End Function

        ''' <summary>
        ''' Same coordinates as ToNode, but Name is copied only when it is non-empty, so an empty
        ''' Name leaves the node's own default in place.
        ''' </summary>
        Function ToSimpleNode() As NodeTools.Node

            Dim r As New NodeTools.Node(BinaryResources.GetInt(1))
            If Not Name = "" Then r.Name = Name
            r.X = X
            r.Y = Y
            r.Z = Z
            Return r

        End Function

        ''' <summary>
        ''' Angles are in radians. The horizontal share is distance * |cos(angleVertical)|, which
        ''' AngleHorizontal splits between X and Y. The vertical share is distance *
        ''' sin(angleVertical). For example, distance 2 with both angles 0 moves X by +2. With
        ''' angleVertical = pi/2 the point moves only in Z, by +2.
        ''' </summary>
        Function OffsetNode(ByRef distance As Double, ByRef AngleHorizontal As Double, ByRef angleVertical As Double) As SlabPoint
            Dim tH As Double = distance * Math.Abs(Math.Cos(angleVertical))
            Return New SlabPoint With {.X = X + tH * Math.Cos(AngleHorizontal),
                .Y = Y + tH * Math.Sin(AngleHorizontal),
                .Z = Z + distance * Math.Sin(angleVertical)}
        End Function

        Shared Function ReturnMidNode(ByRef first As SlabPoint, ByRef second As SlabPoint) As SlabPoint
            Return New SlabPoint() With {.X = BinaryResources.GetDouble(17) * (first.X + second.X),
                                  .Y = BinaryResources.GetDouble(17) * (first.Y + second.Y),
                                  .Z = BinaryResources.GetDouble(17) * (first.Z + second.Z)}
        End Function

        ''' <summary>
        ''' The first index that GeometryHelpers.NodesMatchPlan accepts wins, so duplicates resolve
        ''' to the earliest one. Returns -1 when nothing matches or the list is Nothing or empty.
        ''' </summary>
        Shared Function FindNodeIndexInPathPlan(ByRef pathNodes As List(Of SlabPoint), ByRef node As SlabPoint, ByVal ConsiderVerticalDifference As Boolean) As Integer
            If pathNodes Is Nothing Then Return -1
            If pathNodes.Count = 0 Then Return -1


            For i As Integer = 0 To pathNodes.Count - 1
                If GeometryHelpers.NodesMatchPlan(pathNodes(i), node, BinaryResources.GetInt(0)) Then
                    Return i
                End If
            Next


            Return -1
        End Function


        ''' <summary>
        ''' Sums plan distances between consecutive points. The implicit result starts at 0, so an
        ''' empty range returns 0. An index outside the list ends the loop inside the Try, and the
        ''' partial sum is returned.
        ''' </summary>
        Shared Function PathLengthPlan(ByRef pathNodes As List(Of SlabPoint), ByRef startIndex As Integer, ByRef endIndex As Integer) As Double
            Try
                For i As Integer = startIndex To endIndex - BinaryResources.GetInt(0)
                    PathLengthPlan += GeometryHelpers.Node_DistancePlan(pathNodes(i), pathNodes(i + BinaryResources.GetInt(0)))
                Next
            Catch ex As Exception
            End Try
        End Function

        ''' <summary>
        ''' All three new values are computed from the old coordinates before any is assigned, so
        ''' the update never mixes old and new values. The matrix must cover the BinaryResources
        ''' indexes it uses.
        ''' </summary>
        Sub Rotate(matrix(,) As Double)
            Dim xn As Double = matrix(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) * X + matrix(BinaryResources.GetInt(1), BinaryResources.GetInt(0)) * Y + matrix(BinaryResources.GetInt(1), BinaryResources.GetInt(3)) * Z
            Dim yn As Double = matrix(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) * X + matrix(BinaryResources.GetInt(0), BinaryResources.GetInt(0)) * Y + matrix(BinaryResources.GetInt(0), BinaryResources.GetInt(3)) * Z

            Dim zn As Double = matrix(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) * X + matrix(BinaryResources.GetInt(3), BinaryResources.GetInt(0)) * Y + matrix(BinaryResources.GetInt(3), BinaryResources.GetInt(3)) * Z

            X = xn
            Y = yn
            Z = zn
        End Sub
        ''' <summary>
        ''' Rotates in plan through GeometryHelpers.Rotate_Coordinates, passing two values from
        ''' BinaryResources.GetDouble(8) and theta. The point is changed in place.
        ''' </summary>
        Sub RotatePlan(ByRef theta As Double)
            GeometryHelpers.Rotate_Coordinates(Me, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), theta)
        End Sub

        ''' <summary>
        ''' Square root of the sum of each coordinate raised to the power
        ''' BinaryResources.GetDouble(11).
        ''' </summary>
        Function Length() As Double
            Return Math.Sqrt(X ^ BinaryResources.GetDouble(11) + Y ^ BinaryResources.GetDouble(11) + Z ^ BinaryResources.GetDouble(11))
        End Function
    End Class
End Module
