' Replacement for ObbeNiaMark2, the program family's terrain-model library (not the real library):
' vectors, topographic points and their collection, with the members HelixPile calls. The classes
' serialize to XML with the element names of the program's earlier ObbeNia classes (X, Y, Z, id,
' name, Vertex0..2), so the XML copies the program makes between the two families carry the data.
Namespace Global.ObbeNiaMark2

    Public Class sVector2
        Public Property X As Double
        Public Property Y As Double
    End Class

    Public Class sVector3
        Inherits sVector2
        Public Property Z As Double
        Public Sub New()
        End Sub
        Public Sub New(x As Double, y As Double, z As Double)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub
    End Class

    ''' <summary>Base of the classes that hand points out by index to the family's search tools.</summary>
    Public MustInherit Class VertexProvider
    End Class

    Public Class TopoPointCollection
        Public Property Points As New List(Of Entities.sTopoPoint)

        Public Sub AddTopoPoint(point As Entities.sTopoPoint)
            Points.Add(point)
        End Sub

        Public Sub AddTopoPoints(points As IEnumerable(Of Entities.sTopoPoint))
            If points IsNot Nothing Then Me.Points.AddRange(points)
        End Sub
    End Class

End Namespace

Namespace Global.ObbeNiaMark2.Entities

    ''' <summary>A surveyed point: position and name.</summary>
    Public Class sTopoPoint
        Inherits sVector3
        Public Property Name As String
    End Class

End Namespace

Namespace Global.ObbeNiaMark2.FileIO

    Public Class Import
        ''' <summary>
        ''' Reads a coordinate text file: one point a line, fields split by commas, semicolons, tabs
        ''' or spaces, as "x y z" or "name x y z". Lines that do not parse are skipped.
        ''' </summary>
        Public Shared Function ImportCoordFile(fileName As String) As List(Of Entities.sTopoPoint)
            Dim result As New List(Of Entities.sTopoPoint)
            For Each line In File.ReadAllLines(fileName)
                Dim f = line.Split({","c, ";"c, ControlChars.Tab, " "c}, StringSplitOptions.RemoveEmptyEntries)
                If f.Length < 3 Then Continue For
                Dim n(f.Length - 1) As Double
                Dim ok(f.Length - 1) As Boolean
                For i As Integer = 0 To f.Length - 1
                    ok(i) = Double.TryParse(f(i), NumberStyles.Float, CultureInfo.InvariantCulture, n(i))
                Next
                Dim p As Entities.sTopoPoint = Nothing
                If f.Length >= 4 AndAlso ok(1) AndAlso ok(2) AndAlso ok(3) Then
                    p = New Entities.sTopoPoint With {.Name = f(0), .X = n(1), .Y = n(2), .Z = n(3)}
                ElseIf ok(0) AndAlso ok(1) AndAlso ok(2) Then
                    p = New Entities.sTopoPoint With {.Name = CStr(result.Count + 1), .X = n(0), .Y = n(1), .Z = n(2)}
                End If
                If p IsNot Nothing Then result.Add(p)
            Next
            Return result
        End Function
    End Class

End Namespace
