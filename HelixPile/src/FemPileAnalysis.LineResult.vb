Partial Module FemPileAnalysis

    Partial Public Class LineResult

        ''' <summary>
        ''' Builds a grid with the column first and the row second: a header row, then a unit row,
        ''' then one row per StageResult in RES order. Column numbers and row steps come from
        ''' GetInt, and header texts come from Decode, so the layout follows those lookups. Each
        ''' data row holds MyN and the stage maxima Pmax, Depth, MaxStressB, Height, MaxStressD,
        ''' MaxStressInst and Length. That order is the one SetMaxValues fills, so each stage must
        ''' have had SetMaxValues run first.
        ''' </summary>
        Public Function GenerateAllRes(ByRef info As ProjectInfoHelper.ProjectInfo2) As String(,)
            ' The row count is derived from RES.Count, and the row dimension must leave room for
            ' the header, unit and data rows.
            Dim u As Integer = RES.Count - GetInt(0)
            Dim table(GetInt(19) - 1, u + GetInt(3) + GetInt(0) - 1) As String
            ' i marks the current row. It starts at the header row and is advanced by the same
            ' GetInt step before the unit row and before each stage row.
            Dim i As Integer = GetInt(1)
            table(GetInt(1), i) = Decode("", 59616)
            table(GetInt(0), i) = Decode("", 58485)
            table(GetInt(3), i) = Decode("", 63696)
            table(GetInt(2), i) = Decode("", 60946)
            table(GetInt(15), i) = Decode("", 62159)
            table(GetInt(16), i) = Decode("", 63736)
            table(GetInt(17), i) = Decode("", 61633)
            table(GetInt(18), i) = Decode("", 61633)

            i += GetInt(0)

            table(GetInt(1), i) = Decode("", 58388)
            ' Each unit cell wraps an info field between two decoded pieces. Five columns use
            ' info.Grade and one uses info.Material.
            table(GetInt(0), i) = Decode("", 58925) + info.Grade + Decode("", 60627)
            table(GetInt(3), i) = Decode("", 58925) + info.Grade + Decode("", 60627)
            table(GetInt(2), i) = Decode("", 58925) + info.Grade + Decode("", 60627)
            table(GetInt(15), i) = Decode("", 58925) + info.Grade + Decode("", 60627)
            table(GetInt(16), i) = Decode("", 58925) + info.Material + Decode("", 60627)
            table(GetInt(17), i) = Decode("", 62122)
            table(GetInt(18), i) = Decode("", 63642)
            For Each x In RES
                i += GetInt(0)
                table(GetInt(1), i) = x.MyN
                ' Most maxima are rounded to info.Style plus an offset. MaxStressD uses info.Style
                ' alone, and the last two columns use a fixed GetInt digit count.
                table(GetInt(0), i) = Math.Round(x.Pmax, info.Style + GetInt(0))
                table(GetInt(3), i) = Math.Round(x.Depth, info.Style + GetInt(0))
                table(GetInt(2), i) = Math.Round(x.MaxStressB, info.Style + GetInt(0))
                table(GetInt(15), i) = Math.Round(x.Height, info.Style + GetInt(0))
                table(GetInt(16), i) = Math.Round(x.MaxStressD, info.Style)
                table(GetInt(17), i) = Math.Round(x.MaxStressInst, GetInt(2))
                table(GetInt(18), i) = Math.Round(x.Length, GetInt(2))
            Next
            Return table
        End Function


        ''' <summary>
        ''' Largest stage Pmax in RES. x starts at the Double default of 0, so an empty RES or
        ''' all-negative values give 0.
        ''' </summary>
        Public Function ReturnPmax() As Double
            Dim x As Double
            For Each r In RES
                x = Math.Max(x, r.Pmax)
            Next
            Return x
        End Function
        ''' <summary>
        ''' Reads each stage's Depth field, which SetMaxValues fills from point Moment values.
        ''' </summary>
        Public Function ReturnUfluidmax() As Double
            Dim x As Double
            For Each r In RES
                x = Math.Max(x, r.Depth)
            Next
            Return x
        End Function
        ''' <summary>
        ''' Reads MaxStressB, which SetMaxValues fills from point Radius values; it uses the same
        ''' zero floor as the other scans.
        ''' </summary>
        Public Function ReturnSvmax() As Double
            Dim x As Double
            For Each r In RES
                x = Math.Max(x, r.MaxStressB)
            Next
            Return x
        End Function
        ''' <summary>
        ''' Reads Height, the largest point Utilization per stage.
        ''' </summary>
        Public Function ReturnUmax() As Double
            Dim x As Double
            For Each r In RES
                x = Math.Max(x, r.Height)
            Next
            Return x
        End Function
        ''' <summary>
        ''' Reads MaxStressD, the largest INST.Diameter per stage.
        ''' </summary>
        Public Function ReturnPullmax() As Double
            Dim x As Double
            For Each r In RES
                x = Math.Max(x, r.MaxStressD)
            Next
            Return x
        End Function
        ''' <summary>
        ''' Reads MaxStressInst, the largest INST.Utilization per stage.
        ''' </summary>
        Public Function ReturnStressMaxInst() As Double
            Dim x As Double
            For Each r In RES
                x = Math.Max(x, r.MaxStressInst)
            Next
            Return x
        End Function
        ''' <summary>
        ''' Reads Length, the largest INST.Velocity per stage.
        ''' </summary>
        Public Function ReturnStressMaxOP() As Double
            Dim x As Double
            For Each r In RES
                x = Math.Max(x, r.Length)
            Next
            Return x
        End Function


        ''' <summary>
        ''' Gathers from every line the stages whose MyN equals stage, in line order and then RES
        ''' order. The list holds the same StageResult objects, so changes made through it show in
        ''' the lines.
        ''' </summary>
        Public Shared Function ReturnListOnStage(ByRef stage As Integer, ByRef lines As List(Of LineResult)) As List(Of StageResult)
            Dim x As New List(Of StageResult)
            For Each xx In lines
                For Each xxx In xx.RES
                    If xxx.MyN = stage Then x.Add(xxx)
                Next
            Next
            Return x
        End Function
        ''' <summary>
        ''' kinds 0 to 3 pick Pmax, Depth, MaxStressB or Height, and any other kind is ignored. All
        ''' chosen kinds feed one running maximum starting at 0. For example, kinds {0, 3}, with a
        ''' Pmax peak of 12 and a Height peak of 15, returns 15. Repeated kinds do not change the
        ''' result.
        ''' </summary>
        Public Shared Function ReturnMaxVal(ByRef kinds As List(Of Integer), ByRef lines As List(Of LineResult)) As Double
            Dim x As Double
            For Each kind In kinds
                Select Case kind
                    Case 0
                        For Each line In lines
                            x = Math.Max(x, line.ReturnPmax)
                        Next
                    Case 1
                        For Each line In lines
                            x = Math.Max(x, line.ReturnUfluidmax)
                        Next
                    Case 2
                        For Each line In lines
                            x = Math.Max(x, line.ReturnSvmax)
                        Next
                    Case 3
                        For Each line In lines
                            x = Math.Max(x, line.ReturnUmax)
                        Next
                End Select
            Next
            Return x
        End Function
        ''' <summary>
        ''' Largest stage Capacity, which SetMaxValues sets to the greatest point
        ''' Displacement.Length.
        ''' </summary>
        Public Function ReturnDisplacementMaxDX()
            Dim x As Double
            For Each ax In RES
                x = Math.Max(x, ax.Capacity)
            Next
            Return x
        End Function
        ''' <summary>
        ''' Starts from GetDouble(8) rather than 0 and takes the maximum over each line's
        ''' displacement peak.
        ''' </summary>
        Public Shared Function ReturnDisplacementMax(ByRef lines As List(Of LineResult)) As Double
            Dim x As Double = GetDouble(8)
            For Each line In lines
                x = Math.Max(x, line.ReturnDisplacementMaxDX)
            Next
            Return x

        End Function


        ''' <summary>
        ''' Largest MaxMoment in RES. This holds the combined Velocity and Tilt magnitude set by
        ''' SetMaxValues.
        ''' </summary>
        Public Function ReturnMaxMoment() As Double
            Dim x As Double
            For Each r In RES
                x = Math.Max(x, r.MaxMoment)
            Next
            Return x
        End Function
        ''' <summary>
        ''' The same maximum over all lines, seeded with GetDouble(8).
        ''' </summary>
        Public Shared Function ReturnMaxMoment(ByRef lines As List(Of LineResult)) As Double
            Dim x As Double = GetDouble(8)
            For Each line In lines
                x = Math.Max(x, line.ReturnMaxMoment)
            Next
            Return x
        End Function

        ''' <summary>
        ''' Largest stage Load, which is the axial peak stored by SetMaxValues.
        ''' </summary>
        Public Function ReturnMaxAxialOper() As Double
            Dim x As Double
            For Each r In RES
                x = Math.Max(x, r.Load)
            Next
            Return x
        End Function
        ''' <summary>
        ''' The line-level axial peak across all lines, seeded with GetDouble(8).
        ''' </summary>
        Public Shared Function ReturnMaxAxialOper(ByRef lines As List(Of LineResult)) As Double
            Dim x As Double = GetDouble(8)
            For Each line In lines
                x = Math.Max(x, line.ReturnMaxAxialOper)
            Next
            Return x
        End Function
    End Class

    Partial Public Class StageResult
        ''' <summary>
        ''' Stage number, matched by ReturnListOnStage and written to the first table column.
        ''' </summary>
        Public MyN As Integer
        ''' <summary>
        ''' Every maximum starts at GetDouble(8), and SetMaxValues recomputes them from Points.
        ''' </summary>
        Public Pmax As Double = GetDouble(8)
        Public Depth As Double = GetDouble(8) ' fluid Pressure
        Public MaxStressB As Double = GetDouble(8) ' sv Ver Stress
        Public Height As Double = GetDouble(8) ' u
        Public MaxStressD As Double = GetDouble(8) ' Pullout
        Public MaxStressInst As Double = GetDouble(8) 'Stress Instant
        Public Length As Double = GetDouble(8) 'Stress OP
        Public StressCheckMax As Double = GetDouble(8)
        Public MaxStressG As Double = GetDouble(8)
        Public MaxStressH As Double = GetDouble(8)
        Public MaxMoment As Double = GetDouble(8) ' Moment
        Public Load As Double = GetDouble(8) ' AxialForce
        Public Points As New List(Of AlignmentPoint)

        ''' <summary>
        ''' Recomputes the stage maxima from Points. Pmax comes from Pressure, Depth from Moment,
        ''' MaxStressB from Radius, Height from Utilization, MaxStressD from INST.Diameter, Length
        ''' from INST.Velocity, MaxStressInst from INST.Utilization, MaxStressG from Normal,
        ''' MaxStressH from point Capacity and Capacity from Displacement.Length. The reset block
        ''' before the loop does not include Height.
        ''' </summary>
        Public Sub SetMaxValues()
            Pmax = GetDouble(8)
            Depth = GetDouble(8)
            MaxStressB = GetDouble(8)
            MaxStressD = GetDouble(8)
            Length = GetDouble(8)
            MaxStressInst = GetDouble(8)
            MaxStressG = GetDouble(8)
            Capacity = GetDouble(8)
            MaxStressH = GetDouble(8)


            For Each xPT In Points

                Pmax = Math.Max(Pmax, xPT.Pressure)
                MaxStressB = Math.Max(MaxStressB, xPT.Radius)
                Depth = Math.Max(Depth, xPT.Moment)
                Height = Math.Max(Height, xPT.Utilization)
                MaxStressD = Math.Max(MaxStressD, xPT.INST.Diameter)
                Length = Math.Max(Length, xPT.INST.Velocity)
                MaxStressInst = Math.Max(MaxStressInst, xPT.INST.Utilization)
                MaxStressG = Math.Max(MaxStressG, xPT.Normal)
                MaxStressH = Math.Max(MaxStressH, xPT.Capacity)
                Capacity = Math.Max(xPT.Displacement.Length, Capacity)
            Next
            ' This must follow the loop, since it combines the finished instant and operational
            ' peaks into StressCheckMax.
            StressCheckMax = Math.Max(MaxStressInst, Length)
            ' MaxMoment and Load come from helper scans over Points rather than from the loop
            ' above.
            MaxMoment = ReturnMaxMoment()
            Load = ReturnMaxAxialOperational()
        End Sub
        ''' <summary>
        ''' Returns the higher Position.Z of the two points indexed by GetInt(1) and Points.Count -
        ''' GetInt(0). A missing or empty list returns GetDouble(8) before any index is touched.
        ''' </summary>
        Public Function ELmaxStartEnd() As Double
            If Points Is Nothing Then Return GetDouble(8)
            If Points.Count = 0 Then Return GetDouble(8)
            Return Math.Max(Points(GetInt(1)).Position.Z, Points(Points.Count - GetInt(0)).Position.Z)
        End Function

        ''' <summary>
        ''' Builds the shorter point table: a header row, a unit row, then one row per point with
        ''' geometry, soil inputs, soil name, Elevation, Pressure, Moment and Capacity. The grid has
        ''' the column first and the row second, and its layout again depends on GetInt and Decode.
        ''' </summary>
        Public Function GenerateAllPointTable(ByRef info As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim u As Integer = Points.Count - GetInt(0)
            Dim table(GetInt(25) - 1, u + GetInt(3) + GetInt(0) - 1) As String
            Dim i As Integer = GetInt(1)
            table(GetInt(1), i) = Decode("", 60493)
            table(GetInt(0), i) = Decode("", 59651)

            table(GetInt(3), i) = Decode("", 62062)
            table(GetInt(2), i) = Decode("", 59466)
            table(GetInt(15), i) = Decode("", 62700)
            table(GetInt(16), i) = Decode("", 59008)
            table(GetInt(17), i) = Decode("", 58334)

            table(GetInt(18), i) = ConfigTextTwo
            table(GetInt(19), i) = Decode("", 60359)
            table(GetInt(20), i) = Decode("", 61288)
            table(GetInt(21), i) = Decode("", 59076)
            table(GetInt(22), i) = Decode("", 63325)
            table(GetInt(23), i) = Decode("", 58715)
            table(GetInt(24), i) = Decode("", 57750)

            i += GetInt(0)
            table(GetInt(1), i) = Decode("", 60687)
            table(GetInt(0), i) = Decode("", 63037) + info.Panel + Decode("", 59364)
            table(GetInt(3), i) = Decode("", 63037) + info.Panel + Decode("", 59364)
            table(GetInt(2), i) = Decode("", 63037) + info.Panel + Decode("", 59364)
            table(GetInt(15), i) = Decode("", 63037) + info.Panel + Decode("", 59364)
            table(GetInt(16), i) = Decode("", 63037) + info.Panel + Decode("", 59364)
            table(GetInt(17), i) = Decode("", 63037) + info.Thickness + Decode("", 59364)
            table(GetInt(18), i) = Decode("", 58557)
            table(GetInt(19), i) = Decode("", 63037) + info.Grade + Decode("", 59364)

            table(GetInt(20), i) = Decode("", 57661)
            table(GetInt(21), i) = Decode("", 63037) + info.Panel + Decode("", 59364)
            table(GetInt(22), i) = Decode("", 63037) + info.Grade + Decode("", 59364)
            table(GetInt(23), i) = Decode("", 63037) + info.Grade + Decode("", 59364)
            table(GetInt(24), i) = Decode("", 63037) + info.Grade + Decode("", 59364)
            ' When u falls below the start index there are no points to list, so only the header
            ' and unit rows are filled.
            If u < GetInt(1) Then Return table
            For ix = GetInt(1) To u
                i += GetInt(0)
                table(GetInt(1), i) = ix
                table(GetInt(0), i) = Math.Round(Points(ix).Depth, GetInt(2))
                table(GetInt(3), i) = Math.Round(Points(ix).Position.X, GetInt(2))
                table(GetInt(2), i) = Math.Round(Points(ix).Position.Y, GetInt(2))
                table(GetInt(15), i) = Math.Round(Points(ix).Position.Z, GetInt(2))
                table(GetInt(16), i) = Math.Round(Points(ix).Radius, info.Style + GetInt(0))
                table(GetInt(17), i) = Math.Round(Points(ix).Shear, info.Style + GetInt(0))
                table(GetInt(18), i) = Math.Round(Points(ix).FrictionRatio, GetInt(0))
                table(GetInt(19), i) = Math.Round(Points(ix).Gravity, info.Style)
                table(GetInt(20), i) = Decode("", 60566)
                ' The cell keeps the decoded default text unless SoilIndex exceeds GetInt(1). In
                ' that case the name comes from CountryLookup.Project3D.Sleeves, and the index
                ' must exist there.
                If Points(ix).SoilIndex > GetInt(1) Then table(GetInt(20), i) = CountryLookup.Project3D.Sleeves(Points(ix).SoilIndex).Name
                table(GetInt(21), i) = Math.Round(Points(ix).Elevation, GetInt(0))
                table(GetInt(22), i) = Math.Round(Points(ix).Pressure, info.Style + GetInt(0))
                table(GetInt(23), i) = Math.Round(Points(ix).Moment, info.Style + GetInt(0))
                table(GetInt(24), i) = Math.Round(Points(ix).Capacity, info.Style + GetInt(0))
            Next
            Return table
        End Function
        ''' <summary>
        ''' Same idea as the LineResult version, but it reads stage fields directly. kinds 0, 1, 2,
        ''' 3, 4 and 6 pick Pmax, Depth, MaxStressB, Height, MaxStressD and MaxStressH. Any other
        ''' kind, including 5, adds nothing, and with no matching kind the result is 0.
        ''' </summary>
        Public Shared Function ReturnMaxVal(ByRef kinds As List(Of Integer), ByRef results As List(Of StageResult)) As Double
            Dim x As Double
            For Each kind In kinds
                Select Case kind
                    Case 0
                        For Each r In results
                            x = Math.Max(x, r.Pmax)
                        Next
                    Case 1
                        For Each r In results
                            x = Math.Max(x, r.Depth)
                        Next
                    Case 2
                        For Each r In results
                            x = Math.Max(x, r.MaxStressB)
                        Next
                    Case 3
                        For Each r In results
                            x = Math.Max(x, r.Height)
                        Next
                    Case 4
                        For Each r In results
                            x = Math.Max(x, r.MaxStressD)
                        Next
                    Case 6
                        For Each r In results
                            x = Math.Max(x, r.MaxStressH)
                        Next
                End Select
            Next
            Return x
        End Function
        ''' <summary>
        ''' For each point, raises Velocity and Tilt to the power GetDouble(11), adds them and takes
        ''' the square root. It returns the largest result, starting from GetDouble(8). SetMaxValues
        ''' stores it in MaxMoment.
        ''' </summary>
        Public Function ReturnMaxMoment() As Double
            Dim x As Double = GetDouble(8)
            For Each xPT In Points

                x = Math.Max(x, Math.Sqrt(Math.Pow(xPT.Velocity, GetDouble(11)) + Math.Pow(xPT.Tilt, GetDouble(11))))
            Next
            Return x
        End Function
        ''' <summary>
        ''' Returns the index of the point with the highest INST.Utilization, INST.Velocity or both,
        ''' depending on the flags. The Velocity pass continues from the Utilization maximum. If one
        ''' point has Utilization 0.7 and another has Velocity 0.9, the second point wins. A strict
        ''' comparison keeps the earlier point on ties. The result is -1 when both flags are false
        ''' or no value beats the start value.
        ''' </summary>
        Public Function ReturnMaxStressCheckPoint(ByVal AllowInstant As Boolean, ByVal AllowOP As Boolean) As Integer
            Dim x As Double = GetDouble(8)
            Dim n As Integer = -1
            If AllowInstant Then
                For i = GetInt(1) To Points.Count - GetInt(0)
                    If Points(i).INST.Utilization > x Then
                        n = i
                        x = Points(i).INST.Utilization
                    End If
                Next
            End If
            If AllowOP Then
                For i = GetInt(1) To Points.Count - GetInt(0)
                    If Points(i).INST.Velocity > x Then
                        n = i
                        x = Points(i).INST.Velocity
                    End If
                Next
            End If

            Return n
        End Function
    End Class

End Module
