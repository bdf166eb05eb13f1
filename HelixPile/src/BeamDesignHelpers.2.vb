' Parses one result block of a Walebeam text table into a LoadRecord. It reads the input one line
' at a time through UnitConversions.ReadFileLineAndResetN and takes delimited values off the
' current line with GetTextToCharNew. The line counter nline and character position i are shared
' ByRef with the caller, so the next reader continues from where this one stops. A block holds a
' point index, then a layout flag that picks a 13-column or a 21-column per-point table, then
' fixed summary lines read in a set order.
Partial Module BeamDesignHelpers
    '''<summary>Read real of the Walebeam result table</summary>
    Public Sub ReadWalebeamResultsTable(ByRef R As LoadRecord, ByRef i As Integer, ByRef S As String, ByRef X As Double, ByRef k As String, ByRef nline As Integer)
        Dim j As Integer
        Dim NoPointcc As Integer
        Dim nflag2 As Integer

        ' Reads the block's first line and takes its first space-delimited token, whose value is
        ' discarded.
        UnitConversions.ReadFileLineAndResetN(S, nline, i)

        UnitConversions.GetTextToCharNew(S, i, " "c)

        ' Any exception raised while parsing lands in the Catch, including the one forced for a
        ' negative point index, and R keeps whatever fields were already filled.
        Try

            UnitConversions.ReadFileLineAndResetN(S, nline, i)
            ' NoPointcc is the highest point index, not the count: both loops run j from 0 to
            ' NoPointcc inclusive, so a value of 3 reads four point rows.
            NoPointcc = UnitConversions.GetTextToCharNew(S, i, " "c)
            If NoPointcc < 0 Then Throw New Exception()

            UnitConversions.ReadFileLineAndResetN(S, nline, i)
            ' nflag2 selects the per-point row layout; a value other than 0 or 1 skips both tables
            ' and goes straight to the shared summary lines.
            nflag2 = UnitConversions.GetTextToCharNew(S, i, " "c)
            ' R is reset with NoPointcc before any per-point element is written, so this call must
            ' stay ahead of both loops.
            Call R.ResetResults(NoPointcc)

            If nflag2 = 0 Then

                ' Two header lines come before the rows; each one is read and its first token
                ' dropped.
                UnitConversions.ReadFileLineAndResetN(S, nline, i)
                UnitConversions.GetTextToCharNew(S, i, " "c)
                UnitConversions.ReadFileLineAndResetN(S, nline, i)
                UnitConversions.GetTextToCharNew(S, i, " "c)

                For j = 0 To NoPointcc

                    ' Each row starts with a point number that is read only to move past it. The
                    ' inner fields are split on the caller's delimiter k, and the last field ends
                    ' at a space.
                    UnitConversions.ReadFileLineAndResetN(S, nline, i)
                    UnitConversions.GetTextToCharNew(S, i, k) 'Point Number
                    R.AxialForce(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.MomentX(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.LeftWallLoad(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.MomentY(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Curvatures(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.NormalForces(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Bearings(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.AxialCapacity(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Curvature(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.BottomLoad(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.StressCheck(j) = UnitConversions.GetTextToCharNew(S, i, k)      'Stress Check
                    R.StressCheckM(j) = UnitConversions.GetTextToCharNew(S, i, k)      'Bending Stress Check
                    R.StressCheckV(j) = UnitConversions.GetTextToCharNew(S, i, " "c)      'Shear Stress Check

                Next j
            ElseIf nflag2 = 1 Then

                UnitConversions.ReadFileLineAndResetN(S, nline, i)
                UnitConversions.GetTextToCharNew(S, i, " "c)

                UnitConversions.ReadFileLineAndResetN(S, nline, i)
                UnitConversions.GetTextToCharNew(S, i, " "c)

                ' In this layout each row holds 21 values after the point number.
                For j = 0 To NoPointcc

                    UnitConversions.ReadFileLineAndResetN(S, nline, i)
                    UnitConversions.GetTextToCharNew(S, i, k) 'Point Number
                    R.AxialForce(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.MomentX(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.LeftWallLoad(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.MomentY(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Curvatures(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.NormalForces(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Bearings(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.AxialCapacity(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    ' Writing the same element more than once still consumes a column, which keeps
                    ' the later fields aligned. Only the last value read for AxialCapacity,
                    ' Moment, Load and AxialValues is kept.
                    R.AxialCapacity(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Moment(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Moment(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Moment(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Moment(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Load(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.Load(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.AxialValues(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.AxialValues(j) = UnitConversions.GetTextToCharNew(S, i, k)
                    R.StressCheck(j) = UnitConversions.GetTextToCharNew(S, i, k)      'Stress Check
                    R.StressCheckM(j) = UnitConversions.GetTextToCharNew(S, i, k)      'Bending Stress Check
                    R.StressCheckV(j) = UnitConversions.GetTextToCharNew(S, i, " "c)      'Shear Stress Check

                Next j

                ' This line's four values are read again from the shared summary below, so the
                ' later values are the ones left in R.
                UnitConversions.ReadFileLineAndResetN(S, nline, i)
                UnitConversions.GetTextToCharNew(S, i, " "c)
                UnitConversions.ReadFileLineAndResetN(S, nline, i)

                R.LunbracedY = UnitConversions.GetTextToCharNew(S, i, k)
                R.Bending = UnitConversions.GetTextToCharNew(S, i, k)
                R.MaxStressMoment = UnitConversions.GetTextToCharNew(S, i, k)
                R.AxialForce2 = UnitConversions.GetTextToCharNew(S, i, k)

            End If

            ' From here, both layouts and any other flag value read the same trailing lines.
            UnitConversions.ReadFileLineAndResetN(S, nline, i)
            UnitConversions.GetTextToCharNew(S, i, " "c)
            UnitConversions.ReadFileLineAndResetN(S, nline, i)
            UnitConversions.GetTextToCharNew(S, i, " "c)

            ' Setting i back to 0 after the token above parses this line again from its first
            ' character, so that first token becomes LunbracedY.
            i = 0
            R.LunbracedY = UnitConversions.GetTextToCharNew(S, i, k)
            R.Bending = UnitConversions.GetTextToCharNew(S, i, k)
            R.MaxStressMoment = UnitConversions.GetTextToCharNew(S, i, k)
            R.AxialForce2 = UnitConversions.GetTextToCharNew(S, i, " "c)

            ' Each of the next three lines follows the same pattern: read the line, take its first
            ' token, then restart at column 0 and fill six, five and three fields.
            UnitConversions.ReadFileLineAndResetN(S, nline, i)
            UnitConversions.GetTextToCharNew(S, i, " "c)

            i = 0
            R.MaxStageIndex = UnitConversions.GetTextToCharNew(S, i, k)
            R.MaxBending = UnitConversions.GetTextToCharNew(S, i, k)
            R.MaxMomentYEnvelope = UnitConversions.GetTextToCharNew(S, i, k)
            R.ColumnIndexAe = UnitConversions.GetTextToCharNew(S, i, k)
            R.Demand = UnitConversions.GetTextToCharNew(S, i, k)
            R.Pmax = UnitConversions.GetTextToCharNew(S, i, " "c)

            UnitConversions.ReadFileLineAndResetN(S, nline, i)
            UnitConversions.GetTextToCharNew(S, i, " "c)
            i = 0
            R.Capacity = UnitConversions.GetTextToCharNew(S, i, k)
            R.Allowable = UnitConversions.GetTextToCharNew(S, i, k)
            R.GlobalNormal = UnitConversions.GetTextToCharNew(S, i, k)
            R.Eccentricity = UnitConversions.GetTextToCharNew(S, i, k)
            R.GlobalPmax = UnitConversions.GetTextToCharNew(S, i, " "c)

            UnitConversions.ReadFileLineAndResetN(S, nline, i)
            UnitConversions.GetTextToCharNew(S, i, " "c)
            i = 0
            R.GlobalStressCheck = UnitConversions.GetTextToCharNew(S, i, k)
            R.GlobalStressMoment = UnitConversions.GetTextToCharNew(S, i, k)
            R.GlobalStressShear = UnitConversions.GetTextToCharNew(S, i, " "c)
        Catch ex As Exception

            ' On failure, one further line is read and its first token dropped, which moves nline
            ' past it before control returns to the caller.
            NoPointcc = -1
            UnitConversions.ReadFileLineAndResetN(S, nline, i)
            UnitConversions.GetTextToCharNew(S, i, " "c)

        End Try

    End Sub


End Module
