Partial Class FeModelImporter

    'these are links within 3D


    Friend Sub importSoilYielded(ByRef filec As String)
        ' When soil is ignored or the stage is not calculated, nothing is read, and every
        ' element's state array keeps the values it already had.
        If Not IgnoreSoil Then
            If IsCalculated(filec) Then

                ' The name is the ColumnHeaderText prefix, the result kind, DSindex, the prefix
                ' again, then the stage number plus one and ".gid". For example, stage 0 reads the
                ' file ending in "1.gid".
                Dim Namef As String = UnitConversions.ColumnHeaderText + "soilYielded" + DSindex + UnitConversions.ColumnHeaderText + CStr(filec + 1) + ".gid"
                ' There is no existence check here, so a missing file throws from the StreamReader
                ' constructor, which is outside the per-line Try.
                Dim readFile As New System.IO.StreamReader(Namef)

                ' Lines match elements by position: line i belongs to TetraElements(i), so the
                ' file must list elements in collection order.
                For i = 0 To TetraElements.Count - 1
                    Try

                        ' At end of file ReadLine returns Nothing and Split throws. The empty
                        ' Catch absorbs that, so any elements left over keep their old state.
                        Dim line As String = readFile.ReadLine()
                        ' Both separators are a single space, so only spaces split the line.
                        ' RemoveEmptyEntries merges runs of spaces. Field 0 is not used, and
                        ' fields 1 to 4 fill the four state slots.
                        Dim subs As String() = line.Split(New String() {" ", " "}, StringSplitOptions.RemoveEmptyEntries)
                        TetraElements(i).state(0) = CDbl(subs(1))
                        TetraElements(i).state(1) = CDbl(subs(2))
                        TetraElements(i).state(2) = CDbl(subs(3))
                        TetraElements(i).state(3) = CDbl(subs(4))
                    Catch ex As Exception
                    End Try
                Next

                readFile.Close()
            End If
        End If
    End Sub
#Region "Import From Results - soilstress"
    ''' <summary>
    ''' Reads per-element stresses from file, then derives the rest in a fixed order: water
    ''' (non-transient runs only), failure ratio, Lode angle, nodal smoothing, min/max, and Darcy
    ''' discharge (non-transient runs only). clearStress runs before the IsCalculated test, so it
    ''' also runs for stages that were not calculated.
    ''' </summary>
    Friend Sub importsoilStress(ByRef filec As String)
        'initialize stresses
        SoilResults.clearStress(Nodes2.Count)

        If IsCalculated(filec) Then

            Dim Namef As String = UnitConversions.ColumnHeaderText + "soilStress" + DSindex + UnitConversions.ColumnHeaderText + CStr(filec + 1) + ".gid"
            Dim readFile As New System.IO.StreamReader(Namef)

            For i = 0 To TetraElements.Count - 1
                Try

                    Dim line As String = readFile.ReadLine()
                    ' One line holds a leading field, six stress components for each of four
                    ' points (fields 1 to 24), and Pexc further along.
                    Dim substrings As String() = line.Split(New String() {" ", " "}, StringSplitOptions.RemoveEmptyEntries)

                    For ii = 0 To 3
                        ' For point ii = 2, the six components are fields 13 to 18: 6*2+1 = 13 for
                        ' XX up to 6*2+6 = 18 for YZ. The order is XX, YY, ZZ, XY, ZX, YZ.
                        TetraElements(i).StressXX(ii) = CDbl(substrings(6 * ii + 1))
                        TetraElements(i).StressYY(ii) = CDbl(substrings(6 * ii + 2))
                        TetraElements(i).StressZZ(ii) = CDbl(substrings(6 * ii + 3))
                        TetraElements(i).StressXY(ii) = CDbl(substrings(6 * ii + 4))
                        TetraElements(i).StressZX(ii) = CDbl(substrings(6 * ii + 5))
                        TetraElements(i).StressYZ(ii) = CDbl(substrings(6 * ii + 6))
                    Next

                    For ii = 0 To 3
                        ' Pexc for point ii is field 71 + ii, so fields 71 to 74 are read. A line
                        ' with fewer than 75 fields throws here; the stresses already set from
                        ' that line stay, but Pexc is not updated.
                        TetraElements(i).Pexc(ii) = CDbl(substrings(2 * 35 + ii + 1))
                    Next
                Catch ex As Exception
                End Try
            Next

            readFile.Close()
            ' Transient runs skip importWater here, and they also skip calculateSpecificDischarge
            ' below.
            If _isTransient Then
            Else
                importWater(filec)

            End If
            ' Each of these opens its own .gid file using the same naming scheme and checks
            ' IsCalculated itself.
            importisoilFailureRatio(filec)
            importsoilLodeAngle(filec)
            ''smooth stresses
            'calculate total stresses
            SoilResults.SmoothingStresses(Nodes2, TetraElements, filec, Project.StageProperties(filec).WaterAnalysis = 0)
            'calculate min max of stresses of element nodes
            SoilResults.getStressMinMax()
            ' CALCULATE soilwater

            If _isTransient Then
            Else
                ' This reads nodal heads from SoilResults.Head. In this document only
                ' importWater_SteadyStateConfined writes SoilResults.Head; the hydrostatic branch
                ' writes element Head instead.
                calculateSpecificDischarge(filec)

            End If


        End If
    End Sub

    ''' <summary>
    ''' Same flow as the file overload, but takes values from a table with one row per element and
    ''' the same column layout (1 to 24 for stresses, 71 to 74 for Pexc). It exits at once when soil
    ''' is ignored and never computes specific discharge.
    ''' </summary>
    Friend Sub importsoilStress(ByRef output As Double(,), ByRef filec As String)
        If IgnoreSoil Then Exit Sub
        'initialize stresses
        SoilResults.clearStress(Nodes2.Count)

        If IsCalculated(filec) Then

            For i = 0 To TetraElements.Count - 1
                For ii = 0 To 3
                    ' Worked case: element 3, point 1 takes XX from output(3, 7) and YZ from
                    ' output(3, 12).
                    TetraElements(i).StressXX(ii) = output(i, 6 * ii + 1)
                    TetraElements(i).StressYY(ii) = output(i, 6 * ii + 2)
                    TetraElements(i).StressZZ(ii) = output(i, 6 * ii + 3)
                    TetraElements(i).StressXY(ii) = output(i, 6 * ii + 4)
                    TetraElements(i).StressZX(ii) = output(i, 6 * ii + 5)
                    TetraElements(i).StressYZ(ii) = output(i, 6 * ii + 6)
                Next
                For ii = 0 To 3
                    TetraElements(i).Pexc(ii) = output(i, 2 * 35 + ii + 1)
                Next
            Next

            ' As in the file overload, importWater runs only for non-transient runs.
            If _isTransient Then
            Else
                importWater(filec)
            End If
            importisoilFailureRatio(filec)
            importsoilLodeAngle(filec)
            ''smooth stresses
            'calculate total stresses
            SoilResults.SmoothingStresses(Nodes2, TetraElements, filec, Project.StageProperties(filec).WaterAnalysis = 0)
            'calculate min max of stresses of element nodes
            SoilResults.getStressMinMax()

        End If
    End Sub

#End Region


#Region "Import From Results - soilfailure & lode angle"
    ''' <summary>
    ''' A line whose field 1 is not numeric is skipped whole, leaving that element's previous
    ''' ratios. Only field 1 is tested, so a bad value in fields 2 to 4 throws after the earlier
    ''' slots have been written.
    ''' </summary>
    Friend Sub importisoilFailureRatio(ByRef filec As String)
        If IsCalculated(filec) Then

            Dim Namef As String = UnitConversions.ColumnHeaderText + "soilFailureRatio" + DSindex + UnitConversions.ColumnHeaderText + CStr(filec + 1) + ".gid"
            Dim readFile As New System.IO.StreamReader(Namef)

            For i = 0 To TetraElements.Count - 1
                Try

                    Dim line As String = readFile.ReadLine()
                    Dim substrings As String() = line.Split(New String() {" ", " "}, StringSplitOptions.RemoveEmptyEntries)
                    If IsNumeric(substrings(1)) Then
                        TetraElements(i).FailureRatio(0) = CDbl(substrings(1))
                        TetraElements(i).FailureRatio(1) = CDbl(substrings(2))
                        TetraElements(i).FailureRatio(2) = CDbl(substrings(3))
                        TetraElements(i).FailureRatio(3) = CDbl(substrings(4))
                    End If

                Catch ex As Exception
                End Try
            Next

            readFile.Close()
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the failure-ratio reader: the "soilLodeAngle" file, one line per element,
    ''' fields 1 to 4, and an IsNumeric guard on field 1 only.
    ''' </summary>
    Friend Sub importsoilLodeAngle(ByRef filec As String)
        If IsCalculated(filec) Then

            Dim Namef As String = UnitConversions.ColumnHeaderText + "soilLodeAngle" + DSindex + UnitConversions.ColumnHeaderText + CStr(filec + 1) + ".gid"
            Dim readFile As New System.IO.StreamReader(Namef)

            For i = 0 To TetraElements.Count - 1
                Try

                    Dim line As String = readFile.ReadLine()
                    Dim substrings As String() = line.Split(New String() {" ", " "}, StringSplitOptions.RemoveEmptyEntries)
                    If IsNumeric(substrings(1)) Then

                        TetraElements(i).lodeAngle(0) = CDbl(substrings(1))
                        TetraElements(i).lodeAngle(1) = CDbl(substrings(2))
                        TetraElements(i).lodeAngle(2) = CDbl(substrings(3))
                        TetraElements(i).lodeAngle(3) = CDbl(substrings(4))
                    End If

                Catch ex As Exception
                End Try
            Next

            readFile.Close()
        End If
    End Sub


    ''' <summary>
    ''' The stage's WaterAnalysis picks the pore-pressure source: 0 computes hydrostatic values per
    ''' Gauss point and 1 reads nodal heads from file. Any other value leaves the water results
    ''' untouched.
    ''' </summary>
    Friend Sub importWater(ByRef filec As String)
        If Project.StageProperties(filec).WaterAnalysis = 0 Then
            importWater_hydrostatic(filec)
        ElseIf Project.StageProperties(filec).WaterAnalysis = 1 Then
            importWater_SteadyStateConfined(filec)
        End If
    End Sub

    ''' <summary>
    ''' Only elements active in stage filec are filled; inactive ones keep their earlier Psteady and
    ''' Head.
    ''' </summary>
    Public Sub importWater_hydrostatic(ByRef filec As Integer)
        Dim x, y, z As Double
        For i = 0 To TetraElements.Count - 1

            If TetraElements(i).Active(filec) Then
                Dim pw(3) As Double

                For ii = 0 To 3
                    'note: this works only if there is only one station
                    TetraElements(i).GetGaussPointCoordinates(ii, x, y, z)
                    ' Head is the water surface elevation at the Gauss point's plan position,
                    ' taken from this stage's surface.
                    Dim head As Double = WaterSurfaces(filec).SurfaceElevationAtHorPoint(x, y, z)
                    ' With head 10, z 7 and a factor product of 10, pw = 30. A point above the
                    ' surface (z > head) gives a negative value, which the Max raises to 0.1.
                    pw(ii) = Math.Max(0.1, (head - z) * Project.DesignSections(0).Walls(0).GroundWater.Height * Project.GeneralInfo.v) 'Math.max is to taper to 0.1kPa...positive pressure
                    TetraElements(i).Psteady(ii) = pw(ii)

                    ' Head = pw / _pendingValue + z. A floored point therefore gets z +
                    ' 0.1/_pendingValue rather than the surface elevation.
                    TetraElements(i).Head(ii) = pw(ii) / _pendingValue + z
                Next
            End If
        Next
    End Sub

    Public Sub importWater_SteadyStateConfined(ByRef filec As Integer)

        Dim Namef As String = UnitConversions.ColumnHeaderText + "steadyStateConfinedWater" + DSindex + UnitConversions.ColumnHeaderText + CStr(filec + 1) + ".gid"
        ' If the file is missing, SoilResults.Head and Psteadystate keep their previous values.
        If My.Computer.FileSystem.FileExists(Namef) Then

            Dim readFile As New System.IO.StreamReader(Namef)

            ' Line i is node i of Nodes2. With head 12 and node z 9, Psteadystate = 3 *
            ' _pendingValue; a node above its head gets a negative value.
            For i = 0 To Nodes2.Count - 1
                Try

                    Dim line As String = readFile.ReadLine()
                    Dim substrings As String() = line.Split(New String() {" ", " "}, StringSplitOptions.RemoveEmptyEntries)

                    SoilResults.Head(i) = CDbl(substrings(0))
                    SoilResults.Psteadystate(i) = (SoilResults.Head(i) - Nodes2(i).z) * _pendingValue


                Catch ex As Exception
                End Try
            Next

            readFile.Close()
        End If
    End Sub

#End Region
#Region "Darcy specific discharge"
    ''' <summary>
    ''' For each active element this gathers its ten nodal heads (node ids are one-based, hence the
    ''' -1). Then, at each of four Gauss points below the water surface, it builds the Darcy flux q
    ''' = -k * grad h. The gradient comes from the sum of head times shape-function derivative.
    ''' </summary>
    Friend Sub calculateSpecificDischarge(ByRef filec As String)
        Dim x, y, z As Double

        For Each element In TetraElements
            If element.Active(filec) Then

                'get elemental heads
                Dim el(9) As Double
                el(0) = SoilResults.Head(element.Node1.id - 1)
                el(1) = SoilResults.Head(element.Node2.id - 1)
                el(2) = SoilResults.Head(element.Node3.id - 1)
                el(3) = SoilResults.Head(element.Node4.id - 1)

                el(4) = SoilResults.Head(element.Node5.id - 1)
                el(5) = SoilResults.Head(element.Node6.id - 1)
                el(6) = SoilResults.Head(element.Node7.id - 1)
                el(7) = SoilResults.Head(element.Node8.id - 1)

                el(8) = SoilResults.Head(element.Node9.id - 1)
                el(9) = SoilResults.Head(element.Node10.id - 1)


                For iii = 0 To 3

                    element.GetGaussPointCoordinates(iii, x, y, z)

                    ' Gauss points above the water surface are skipped, so their FlowX, FlowY and
                    ' Qabs keep earlier values.
                    If WaterSurfaces(filec).pointaboveSurface(x, y, z) = False Then
                        Dim qx As Double = 0, qy As Double = 0, qz As Double = 0
                        For ii = 0 To 9
                            ' Each direction uses its own permeability. The minus sign makes flow
                            ' run from high to low head.
                            qx -= element.PermeabilityX * el(ii) * element.getNx(ii, iii)
                            qy -= element.PermeabilityY * el(ii) * element.getNy(ii, iii)
                            qz -= element.PermeabilityZ * el(ii) * element.getNz(ii, iii)
                        Next

                        ' qz is not stored on its own; it only enters Qabs. For example qx = 3, qy
                        ' = 0, qz = 4 gives Qabs = 5.
                        element.FlowX(iii) = qx
                        element.FlowY(iii) = qy
                        element.Qabs(iii) = Math.Sqrt(qx ^ 2 + qy ^ 2 + qz ^ 2)
                    End If
                Next

            End If
        Next
    End Sub

#End Region

#Region "import beam results"

    ''' <summary>
    ''' Resets the shared beam min/max and then lets each beam-type collection widen it.
    ''' readResultsDyna calls this after its Import loops, and the reset must come first or extremes
    ''' from an earlier call would carry over.
    ''' </summary>
    Friend Sub AggragateBeamResults()
        BeamResults.resetMinMax()
        For i = 0 To SecondaryBeams.Count - 1

            SecondaryBeams(i).adjustMinMax(BeamResults)

        Next
        For i = 0 To StrutBeams.Count - 1
            StrutBeams(i).adjustMinMax(BeamResults)
        Next
        For i = 0 To Anchors.Count - 1
            Anchors(i).adjustMinMax(BeamResults)
        Next
        For i = 0 To Tiebacks.Count - 1
            Tiebacks(i).adjustMinMax(BeamResults)
        Next
        For i = 0 To GenericBeams.Count - 1
            GenericBeams(i).adjustMinMax(BeamResults)
        Next


        ' Foundations and Buildings report beams through adjustMinMaxbeams; their shells go to
        ' AggragateShellResults.
        For i = 0 To Foundations.Count - 1
            'ends will include slab and wall
            Foundations(i).adjustMinMaxbeams(BeamResults)
        Next

        For i = 0 To Piles.Count - 1
            Piles(i).adjustMinMax(BeamResults)
        Next

        For i = 0 To SecondaryTiebacks.Count - 1
            SecondaryTiebacks(i).adjustMinMax(BeamResults)
        Next

        For i = 0 To Buildings.Count - 1
            Buildings(i).adjustMinMaxbeams(BeamResults)
        Next

    End Sub

#End Region

#Region "import walls"
    ''' <summary>
    ''' Same reset-then-widen pattern as AggragateBeamResults, applied to ShellResults for walls,
    ''' slabs, foundations and buildings.
    ''' </summary>
    Friend Sub AggragateShellResults()
        ShellResults.resetMinMax()
        For i = 0 To walls.Count - 1

            walls(i).adjustMinMax(ShellResults)

        Next
        For i = 0 To Slabs2.Count - 1

            Slabs2(i).adjustMinMax(ShellResults)

        Next

        For i = 0 To Foundations.Count - 1
            'ends will include slab and wall
            Foundations(i).adjustMinMaxShells(ShellResults)
        Next
        For i = 0 To Slabs3.Count - 1
            ' ends will not include any wall or beam
            Slabs3(i).adjustMinMax(ShellResults)
        Next


        For i = 0 To Buildings.Count - 1
            Buildings(i).adjustMinMaxShells(ShellResults)
        Next

    End Sub

#End Region

    Friend Sub AggragateVolumeResults()


    End Sub
    ''' <summary>
    ''' Updates every owner's displacement set for stage filec by interpolating in vl. A failure for
    ''' one owner is caught so the others still run, and the outer Try also catches failures while
    ''' enumerating OwnerResults.
    ''' </summary>
    Friend Sub ReadLineResults3D(ByRef filec As Integer, ByRef vl As List(Of FEquadTetrahedral3D))
        Try

            For Each a In CountryLookup.Project3D.OwnerResults

                Try

                    GetDisplacementAtSoil_NodeResult3Dset(a.RES(filec), vl)


                Catch ex As Exception
                End Try

            Next

        Catch ex As Exception
        End Try

    End Sub

End Class
