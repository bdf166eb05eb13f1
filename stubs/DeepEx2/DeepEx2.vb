' Stand-in for the program family's companion library DeepEx2 (not the real library: no folder here
' holds it). Written from HelixPile's callers with only the members they name: the project's time
' line (held by the project model, no members called) and the test whether the tolerance cones of
' two tiebacks meet, and the kind of member a steel connection's STRUT_TAG names (DE20._Types).

Namespace Global.DeepEx2.TimeEvents

    ''' <summary>The project's time line of events; the program holds one and calls none of its members.</summary>
    <Serializable>
    Public Class TimeLine
    End Class

End Namespace

Namespace Global.DeepEx2

    Public Class TiebackIntersectionTest

        ''' <summary>
        ''' Whether the cones of two tiebacks meet. Each cone runs along its tieback from the start
        ''' (radius 0) to the end, where its radius is the tieback's tolerance. The cones meet where a
        ''' point of one axis at fraction s and a point of the other at fraction t lie within
        ''' s * tolerance1 + t * tolerance2 of each other. That distance less the radii is convex in
        ''' (s, t), so its least value on the unit square is found by nested golden-section searches.
        ''' </summary>
        Public Shared Function ConesIntersect(start1 As DeepExLink.Vertex, end1 As DeepExLink.Vertex, tolerance1 As Double,
                                              start2 As DeepExLink.Vertex, end2 As DeepExLink.Vertex, tolerance2 As Double) As Boolean
            Dim gap = Function(s As Double, t As Double) As Double
                          Dim dx = (start1.x + s * (end1.x - start1.x)) - (start2.x + t * (end2.x - start2.x))
                          Dim dy = (start1.y + s * (end1.y - start1.y)) - (start2.y + t * (end2.y - start2.y))
                          Dim dz = (start1.z + s * (end1.z - start1.z)) - (start2.z + t * (end2.z - start2.z))
                          Return Math.Sqrt(dx * dx + dy * dy + dz * dz) - s * tolerance1 - t * tolerance2
                      End Function
            Dim best = MinimumOnUnit(Function(s) MinimumOnUnit(Function(t) gap(s, t)))
            Return best <= 0
        End Function

        ''' <summary>The least value of a convex function on [0, 1].</summary>
        Private Shared Function MinimumOnUnit(f As Func(Of Double, Double)) As Double
            Dim r = (Math.Sqrt(5.0) - 1) / 2
            Dim a = 0.0, b = 1.0
            Dim c = b - r * (b - a), d = a + r * (b - a)
            Dim fc = f(c), fd = f(d)
            For i As Integer = 1 To 60
                If fc < fd Then
                    b = d : d = c : fd = fc
                    c = b - r * (b - a) : fc = f(c)
                Else
                    a = c : c = d : fc = fd
                    d = a + r * (b - a) : fd = f(d)
                End If
            Next
            Return Math.Min(Math.Min(fc, fd), Math.Min(f(0), f(1)))
        End Function
    End Class

End Namespace

Namespace Global.DeepEx2.DE20._Types

    ''' <summary>SteelConnection.STRUT_TAG_TYPE: 0 the tag is a strut's, 1 a waler's (as the program's waler-to-waler connections set it).</summary>
    Public Enum enMemberType
        STRUT = 0
        WALER = 1
    End Enum

End Namespace
