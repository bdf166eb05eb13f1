Namespace HelixPile.Tests
    ' The soil area of a tapered steel pipe section, the default bearing plate list, and a bent's
    ' displacement recorder as it is written to file number 1 and read back.
    Public Class BearingAndBentTests
        Private Shared Function Pipe(d As Double, t As Double, depth As Single) As Global.HelixPile.BeamElement
            ' A section's concrete part reads the project's rebar and material lists.
            With Global.HelixPile.CountryLookup.Project3D
                If .Rebars Is Nothing Then .Rebars = New Global.HelixPile.SlabDesign.Rebar(29) {}
                If .Concrete Is Nothing Then .Concrete = New Global.HelixPile.MaterialRoutines.Material(0) {}
                If .RebarSteel Is Nothing Then .RebarSteel = New Global.HelixPile.MaterialRoutines.Material(0) {} : .RebarSteel(0).Ft = New Double(0) {}
            End With
            Dim b As Global.HelixPile.SteelBeamXml.SteelBeamSection
            b.Type = 1 : b.D = d : b.tP = t
            Dim s As New Global.HelixPile.BeamElement("pipe")
            s.Beam = b : s.Depth = depth : s.HasConcreteSection = False
            Return s
        End Function

        Private Shared Function TaperedVolume(previousDepth As Single, depth As Single) As Double
            Dim sections = Global.HelixPile.CountryLookup.Project3D.NonHelicalSections
            sections.Clear()
            sections.Add(Pipe(400, 10, previousDepth))
            Try
                Return CDbl(Pipe(300, 10, depth).getVolume(False, 0.5, 0, True))
            Finally
                sections.Clear()
            End Try
        End Function

        <Fact>
        Public Sub TaperedVolumeInterpolatesThePipeDiameters()
            ' Pipe 400 x 10 before a pipe 300 x 10, halfway along, no concrete and no depth: a ring
            ' of outer diameter 350 and wall 10, pi / 4 * (350^2 - 330^2).
            Assert.Equal(Math.PI / 4 * (350 ^ 2 - 330 ^ 2), TaperedVolume(0, 0), 0)
        End Sub

        <Fact>
        Public Sub TaperedVolumeWithoutConcreteCountsNoConcrete()
            ' The same pipes with depths 380 and 280 but no concrete section: still only the ring.
            Assert.Equal(Math.PI / 4 * (350 ^ 2 - 330 ^ 2), TaperedVolume(380, 280), 0)
        End Sub

        <Fact>
        Public Sub DefaultBearingPlatesAreSquare()
            ' The default plate list (plate type 1): each plate's top width is its own width.
            Dim plates As New List(Of Global.HelixPile.SlopeStability2.BearingPlate)
            Dim plateType As Integer = 1
            Call New Global.HelixPile.SlopeStability2.BearingPlate(False).SetDefault(plates, plateType, False)
            Assert.NotEmpty(plates)
            Assert.All(plates, Sub(p) Assert.Equal(p.Width, p.Btop))
        End Sub

        Private Shared Function Bent() As Global.HelixPile.Bent
            ' A bent of 5 elements whose nodes are numbered 11 to 16.
            Dim b As New Global.HelixPile.Bent(New Global.HelixPile.pointLornetia(0, 0, 10), 10, 0)
            Dim nodeid As Integer = 11
            b.generateNodes(0, 0, 0, nodeid)
            Return b
        End Function

        <Fact>
        Public Sub DisplacementRecorderRecordsEveryNodeOfTheBent()
            ' Nodes 11 to 16, analysis 3: a node recorder of the displacements of nodes 11 to 16.
            Dim path = System.IO.Path.GetTempFileName()
            Dim file As New Global.HelixPile.FileUtilities.LogFile(1) With {.FilePath = path}
            file.StartFile()
            Try
                Bent().exportDisplacementRecorders(3)
            Finally
                file.CloseFile()
            End Try
            Dim text = System.IO.File.ReadAllText(path)
            System.IO.File.Delete(path)
            Assert.StartsWith("recorder Node ", text)
            Assert.Contains(" -nodeRange 11 16 -dof 1 2 3 4 5 6 disp", text)
        End Sub

        <Fact>
        Public Sub DisplacementsAreReadFromASpaceSeparatedRecorderFile()
            ' Analysis 3, step 0: time 0.01, then six values per node, 1 to 36; the last node
            ' reads translations 31, 32, 33 and rotations 34, -35, 36.
            Dim dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName())
            System.IO.Directory.CreateDirectory(dir)
            Dim values = String.Join(" ", Enumerable.Range(1, 36))
            System.IO.File.WriteAllText(System.IO.Path.Combine(dir, "Bent_3_DispsFor_0.txt"), "0.01 " & values & vbLf)
            Dim b = Bent()
            Try
                b.ImportDisplacementRecorders(dir, 3, 0)
            Finally
                System.IO.Directory.Delete(dir, True)
            End Try
            Dim d = b.Disps(5)
            Assert.Equal({31.0, 32.0, 33.0, 34.0, -35.0, 36.0}, {d.TranslationX, d.TranslationY, d.TranslationZ, d.RotationX, d.RotationY, d.RotationZ})
        End Sub
    End Class
End Namespace
