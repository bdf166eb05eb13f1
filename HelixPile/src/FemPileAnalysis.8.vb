Partial Friend Module FemPileAnalysis


    Partial Public Class StageResult
        Public Capacity As Double


        ''' <summary>
        ''' Builds a grid for export with the column as the first index and the row as the second.
        ''' It has 27 columns and Points.Count + 4 rows. Row 0 holds the headers, row 1 the unit
        ''' labels and rows 2 onward one row per point. For 5 points, cz = 4, so rows 0..7 exist,
        ''' data fill rows 2..6 and row 7 stays Nothing. Numbers become strings when assigned, so
        ''' they use current-culture formatting.
        ''' </summary>
        Public Function GenerateAllPointTableComplete(ByRef info As ProjectInfoHelper.ProjectInfo2) As String(,)

            ' cz is the last point index. It is -1 when Points is empty, and then only the two
            ' header rows get filled.
            Dim cz = Points.Count - 1
            Dim Table(26, cz + 3) As String
            Dim i = 0

            Table(0, i) = "Node Number"
            Table(1, i) = "Distance"
            ' Column 3 carries the "Northing" header and receives Position.X in the data rows.
            ' Column 2 carries "Easting" and receives Position.Y.
            Table(2 + 1, i) = "Northing"
            Table(2, i) = "Easting"
            Table(4, i) = "Elevation"

            Table(5, i) = "Cu input-base"
            Table(6, i) = "Fav input-base"
            Table(7, i) = "Factor of Reduction [A]"
            ' The column 8 header and the prefixes in columns 21 and 24 to 26 come from
            ' GeometryHelpers text, so their wording is set there.
            Table(8, i) = GeometryHelpers.ConfigTextTwo

            Table(9, i) = "Cu"
            Table(10, i) = "Cu Type"
            Table(11, i) = "Fss-Soil"
            Table(12, i) = "dis"
            Table(13, i) = "Unit Weight-Soil"

            Table(14, i) = "FoS (Factor Of Safety)"
            Table(15, i) = "Inst Number"
            Table(16, i) = "Inst Type"
            Table(17, i) = "Inst Diameter"
            Table(18, i) = "Inst Elastic Modulus"
            Table(19, i) = "Inst I - section"
            Table(20, i) = "Inst Elastic Modulus"
            Table(21, i) = GeometryHelpers.ConfigTextTen & "Inst Pipe Thickness"
            Table(22, i) = "Displacement"
            Table(23, i) = "Acceleration"
            Table(24, i) = GeometryHelpers.ConfigTextFour & "Velocity"
            Table(25, i) = GeometryHelpers.ConfigTextFour & "Axial Force [kN]"
            Table(26, i) = GeometryHelpers.ConfigTextFour & "Shear Force [kN]"

            '--------------------------


            i = i + 1
            ' Each unit cell wraps one info field in square brackets. Column 7 gets an empty pair,
            ' and columns 9, 18 and 20 get fixed unit text.
            Table(0, i) = ""
            Table(1, i) = "[" & info.Panel & "]"
            Table(2 + 1, i) = "[" & info.Panel & "]"
            Table(2, i) = "[" & info.Panel & "]"
            Table(4, i) = "[" & info.Panel & "]"

            Table(5, i) = "[" & info.Panel & "]"
            Table(6, i) = "[" & info.Thickness & "]"
            Table(7, i) = "[]"
            Table(8, i) = "[" & info.Grade & "]"

            Table(9, i) = "[kPa]"
            Table(10, i) = "[" & info.Panel & "]"
            Table(11, i) = "[" & info.Grade & "]"
            Table(12, i) = "[" & info.Grade & "]"
            Table(13, i) = "[" & info.Grade & "]"

            Table(14, i) = "[" & info.Material & "]"
            Table(15, i) = "[" & info.Panel & "]"
            Table(16, i) = "[" & info.Panel & "]"
            Table(17, i) = "[" & info.Grade & "]"
            Table(18, i) = "[kN/mm2]"
            Table(19, i) = "[" & info.Grade & "]"
            Table(20, i) = "[mm4]"
            Table(21, i) = "[" & info.Finish & "]"
            Table(22, i) = "[" & info.Material & "]"
            Table(23, i) = "[" & info.Packaging & "]"
            Table(24, i) = "[" & info.Solvent & "]"
            Table(25, i) = "[" & info.Solvent & "]"
            Table(26, i) = "[" & info.Solvent & "]"


            '------------------------------

            If cz >= 0 Then

                ' i is incremented before each write, so point j lands in row j + 2 and column 0
                ' records the zero-based index j.
                For j = 0 To cz

                    i = i + 1

                    Table(0, i) = j
                    ' Geometry columns use two decimals. Most other columns take their decimal
                    ' count from info.Style plus an offset. Math.Round accepts only 0 to 15
                    ' digits, so Style + 3 limits info.Style to at most 12.
                    Table(1, i) = Math.Round(Points(j).Depth, 2)
                    Table(2 + 1, i) = Math.Round(Points(j).Position.X, 2)
                    Table(2, i) = Math.Round(Points(j).Position.Y, 2)
                    Table(4, i) = Math.Round(Points(j).Position.Z, 2)

                    Table(5, i) = Math.Round(Points(j).Radius, info.Style + 1)
                    Table(6, i) = Math.Round(Points(j).Shear, info.Style + 1)
                    Table(7, i) = Math.Round(Points(j).FrictionRatio, 1)
                    Table(8, i) = Math.Round(Points(j).Gravity, info.Style)

                    Table(9, i) = "none"
                    ' A SoilIndex of 0 or less keeps "none". Any positive index must be valid in
                    ' CountryLookup.Project3D.Sleeves, or the lookup fails.
                    If Points(j).SoilIndex > 0 Then Table(9, i) = CountryLookup.Project3D.Sleeves(Points(j).SoilIndex).Name
                    Table(10, i) = Math.Round(Points(j).Elevation, 1)
                    Table(11, i) = Math.Round(Points(j).Pressure, info.Style + 1)
                    Table(12, i) = Math.Round(Points(j).Moment, info.Style + 1)
                    Table(13, i) = Math.Round(Points(j).Capacity, info.Style + 1)

                    ' Columns 14 to 20 come from the point's own INST record rather than from the
                    ' point fields.
                    Table(14, i) = Math.Round(Points(j).INST.Diameter, info.Style)
                    Table(15, i) = Math.Round(Points(j).INST.Length, 3)
                    Table(16, i) = Math.Round(Points(j).INST.Normal, 3)
                    Table(17, i) = Math.Round(Points(j).INST.Eccentricity, info.Style + 1)
                    Table(18, i) = Math.Round(Points(j).INST.Utilization, 2)
                    Table(19, i) = Math.Round(Points(j).INST.Flexure, info.Style + 1)
                    Table(20, i) = Math.Round(Points(j).INST.Velocity, 2)
                    ' info.Alignment and info.Flags serve as digit counts here and on the Tilt
                    ' column, so they need the same 0 to 15 range.
                    Table(21, i) = Math.Round(Points(j).Displacement.Z, info.Alignment)
                    Table(22, i) = Math.Round(Points(j).Axial, info.Style)
                    Table(23, i) = Math.Round(Points(j).Tilt, info.Flags)

                    ' The last three columns use info.Style + 3 digits, the finest precision in
                    ' the table.
                    Table(24, i) = Math.Round(Points(j).INST.Iota, info.Style + 3)
                    Table(25, i) = Math.Round(Points(j).INST.Kappa, info.Style + 3)
                    Table(26, i) = Math.Round(Points(j).INST.Lambda, info.Style + 3)


                Next

            End If

            Return (Table)
        End Function

        ''' <summary>
        ''' Fills X with each point's Depth and Y with the quantity chosen by Index: 0 Pressure, 1
        ''' Moment, 2 Radius, 3 Utilization, 4 INST.Diameter, 5 Normal, 6 Capacity. ReDim replaces
        ''' the caller's arrays because they are passed ByRef. An Index outside 0 to 6 leaves both
        ''' arrays zero-filled at Points.Count length. With no points, cz = -1 and both arrays come
        ''' back empty.
        ''' </summary>
        Public Sub ReturnResultXY(ByRef X() As Double, ByRef Y() As Double, ByVal Index As Integer)
            Dim cz = Points.Count - 1
            ReDim X(cz)
            ReDim Y(cz)
            Select Case Index
                Case 0
                    For j = 0 To cz
                        X(j) = Points(j).Depth
                        Y(j) = Points(j).Pressure
                    Next
                Case 1
                    For j = 0 To cz
                        X(j) = Points(j).Depth
                        Y(j) = Points(j).Moment
                    Next
                Case 2
                    For j = 0 To cz
                        X(j) = Points(j).Depth
                        Y(j) = Points(j).Radius
                    Next
                Case 3
                    For j = 0 To cz
                        X(j) = Points(j).Depth
                        Y(j) = Points(j).Utilization
                    Next
                Case 4
                    For j = 0 To cz
                        X(j) = Points(j).Depth
                        Y(j) = Points(j).INST.Diameter
                    Next
                Case 5
                    For j = 0 To cz
                        X(j) = Points(j).Depth
                        Y(j) = Points(j).Normal
                    Next
                Case 6
                    For j = 0 To cz
                        X(j) = Points(j).Depth
                        Y(j) = Points(j).Capacity
                    Next
            End Select


        End Sub

        ''' <summary>
        ''' Returns the largest Axial over Points. It starts at 0, so empty or all-negative input
        ''' gives 0. SetMaxValues stores this result in Load.
        ''' </summary>
        Public Function ReturnMaxAxialOperational() As Double
            Dim max = 0.0R
            For Each row In Points
                max = Math.Max(max, row.Axial)
            Next

            Return max
        End Function

    End Class


    ''' <summary>
    ''' Holds the results for one node along a stage, which the table builders and SetMaxValues
    ''' read. The trailing comments give the meaning of some fields; the table headers label the
    ''' columns differently.
    ''' </summary>
    Public Class AlignmentPoint
        ''' <summary>
        ''' Position, Displacement and Rotation are each a new SlabPoint per instance, so points
        ''' never share coordinate objects.
        ''' </summary>
        Public Position As New SlabReinforcement.SlabPoint
        Public Depth As Double 'distance
        Public Radius As Double 'cu-Base
        Public Diameter As Double 'DrftD
        Public Elevation As Double
        Public Utilization As Double
        Public Gravity As Double
        Public Energy As Double
        Public Eccentricity As Double
        Public SoilIndex As Integer
        Public Gain As Double
        Public FrictionRatio As Double
        Public Shear As Double
        Public Moment As Double
        Public Pressure As Double
        Public Joint As Double
        Public Capacity As Double
        Public Load As Double
        Public WaterElevation As Double
        Public Mass As Double
        ''' <summary>
        ''' Each point owns its own InstallationData. Changing one point's INST values leaves other
        ''' points untouched.
        ''' </summary>
        Public INST As New InstallationData
        Public Normal As Double
        Public Overload As Double
        Public Pull As Double
        ''' <summary>
        ''' SetMaxValues takes Displacement.Length for the stage Capacity, and the full table shows
        ''' Displacement.Z.
        ''' </summary>
        Public Displacement As New SlabReinforcement.SlabPoint
        Public Rotation As New SlabReinforcement.SlabPoint
        Public Reaction As Double = 0.0R
        Public Settlement As Double = 0.0R
        Public Tilt As Double = 0.0R
        ''' <summary>
        ''' StageResult.ReturnMaxMoment combines Velocity and Tilt of each point into one magnitude.
        ''' The full table prints Tilt on its own.
        ''' </summary>
        Public Velocity As Double = 0.0R
        Public Axial As Double = 0.0R

    End Class

    ''' <summary>
    ''' Per-point installation values. Of these, the stage code reads Diameter, Length, Normal,
    ''' Eccentricity, Utilization, Flexure, Velocity, Iota, Kappa and Lambda.
    ''' </summary>
    Public Class InstallationData

        ''' <summary>
        ''' Starts empty for each instance, so ReturnPe gives 0 until nodes are added.
        ''' </summary>
        Public Nodes As New List(Of PileNode)
        Public Area As Double
        Public Breadth As Double
        Public Cost As Double
        Public Diameter As Double
        Public Eccentricity As Double
        Public Flexure As Double
        Public OffsetY As Double

        Public Height As Double
        Public Inertia As Double
        Public Jacket As Double
        Public Compliance As Double
        Public Length As Double = 0.0R
        Public Mass As Double = 0.0R
        Public Normal As Double = 0.0R

        Public BendingStress As Double = 0.0R
        Public Ratio As Double = 0.0R
        Public Overload As Double = 0.0R
        Public Pressure As Double = 0.0R

        Public Radius As Double = 0.0R
        Public Span As Double = 0.0R
        Public Thickness As Double = 0.0R
        Public Utilization As Double = 0.0R
        Public Velocity As Double = 0.0R

        Public Width As Double = 0.0R
        Public Extent As Double = 0.0R
        Public StressCheckMax As Double = 0.0R

        Public Yield As Double
        Public Zone As Double = 0.0R
        Public Alpha As Double = 0.0R
        Public Beta As Double = 0.0R
        Public Gamma As Double = 0.0R
        Public Delta As Double = 0.0R
        Public Epsilon As Double = 0.0R
        Public Zeta As Double = 0.0R
        Public Eta As Double = 0.0R

        Public Theta As Double = 0.0R
        Public Iota As Double = 0.0R
        Public Kappa As Double = 0.0R
        Public Lambda As Double = 0.0R


        ''' <summary>
        ''' Returns the greatest Depth among Nodes, floored at 0, so an empty list or only negative
        ''' depths give 0.
        ''' </summary>
        Public Function ReturnPe() As Double
            Dim pe = 0.0R
            For Each pt In Nodes
                pe = Math.Max(pe, pt.Depth)
            Next

            Return pe
        End Function

    End Class


    Public Class PileNode
        ''' <summary>
        ''' Each node builds its own SoilLayer2, passing True to the constructor.
        ''' </summary>
        Public Limits As New EarthPressure.SoilLayer2(True)
        Public SafetyMargin As Double 'Vertical Stress 

        Public Location As Integer
        Public EarthCoefficient As Double
        Public Depth As Double
        Public Diameter As Double = 0.0R
        Public Thickness As Double = 0.0R

        Public Const Top As Integer = 0
        Public Const Middle As Integer = 1
        Public Const Bottom As Integer = 2
    End Class


End Module
