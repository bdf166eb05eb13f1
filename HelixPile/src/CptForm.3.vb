Partial Public Class CptForm
    Inherits Form

    ''' <summary>
    ''' Runs after ResultsGrid accepts an edit and copies the edited cell back into the selected
    ''' boring's data. The column index picks one field of
    ''' _cptRecords(boringIndex).LogPoints(rowIndex): columns 0 to 16 and 18 to 31 are numbers, and
    ''' column 17 is text. Each numeric case saves the field's current value as text, reads the cell
    ''' through late binding, converts it with CDbl, tests it against two bounds from
    ''' NumericConstants, and then writes both the record and the cell. Any exception inside a Try
    ''' puts the saved text back into the cell.
    ''' </summary>
    Private Sub DGR_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles ResultsGrid.CellValidated
        Dim colIndex As Integer = e.ColumnIndex
        ' rowIndex is used unchanged as the LogPoints index, so grid row n must correspond to
        ' LogPoints(n) of the selected boring.
        Dim rowIndex As Integer = e.RowIndex
        ' The boring being edited is whichever one BoringList has selected when the event fires.
        ' Nothing stored with the grid is consulted, so the edit goes into the record that is
        ' selected at that moment.
        Dim boringIndex As Integer = BoringList.SelectedIndex
        ' Filled only by the text column 17. The numeric columns go through newValue instead.
        Dim newText As String
        ' These three are shared by every numeric case, and each case sets minValue and maxValue
        ' again before it tests newValue.
        Dim newValue, minValue, maxValue As Double
        ' Holds the field's value from before the edit, converted to text, so that each Catch can
        ' put it back when the entry cannot be read or stored.
        Dim oldText As String
        ' Each case handles one grid column. The cases differ only in the field they touch, the
        ' NumericConstants indexes used for the bounds, and the conversion used for columns 2, 17
        ' and 18.
        Select Case colIndex
            ' Column 0 maps to StartDepth.
            Case 0
                ' The lower bound is looked up by index each time the handler runs. Column 8 is
                ' the only column that uses a different index for it.
                minValue = NumericConstants.GetDouble(8)
                ' Columns 0 and 1 take their upper bound from GetDouble(236), while every other
                ' numeric column uses GetDouble(246).
                maxValue = NumericConstants.GetDouble(236)
                ' This read sits outside the Try, so it requires a selected boring and an existing
                ' LogPoints entry at rowIndex. An exception here leaves the handler instead of
                ' reaching the Catch.
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StartDepth)
                ' Everything from reading the cell to writing it back is inside the Try. A failed
                ' read, conversion or assignment therefore falls through to the Catch below.
                Try
                    ' Argument array for the late-bound Item call. It is sized by GetInt(3), and
                    ' the column and row indexes go into the positions GetInt(1) and GetInt(0).
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    ' The slot each index occupies decides the argument order that Item receives,
                    ' so the column and row assignments must stay in these positions.
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    ' sender is ResultsGrid, the only control this handler is bound to, so this
                    ' line reads the cell that was just validated. Item gets cellIndex and Value
                    ' gets an empty argument array, both through CallByName. The Value object is
                    ' turned into text and then into a Double. A cell holding Nothing makes
                    ' ToString throw, and text such as "abc" makes CDbl throw
                    ' InvalidCastException; both cases go to the Catch. An entry of "12.50" gives
                    ' 12.5.
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    ' Each inline If turns one comparison into 0 or 1, and each result is compared
                    ' with GetInt(1). The record and cell are written only when both tests match.
                    ' Otherwise nothing is assigned, and the cell keeps exactly what the user
                    ' typed.
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        ' The record is written before the cell. If setting the cell then throws,
                        ' the record already holds the new value while the Catch resets the cell
                        ' to the old text.
                        _cptRecords(boringIndex).LogPoints(rowIndex).StartDepth = newValue
                        ' Writing the Double back replaces the typed string with a number. An
                        ' entry of "12.50" is then shown through the cell's own formatting of
                        ' 12.5.
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ' The cell receives the saved String, not a Double. A later edit of this cell
                    ' still works, because the read goes through ToString either way.
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 1 maps to EndDepth and shares the bounds of column 0. The row's StartDepth is
            ' not consulted, so each depth is checked only against the constants.
            Case 1
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(236)
                ' CStr formats the stored Double with the current culture, so the restored text
                ' follows the same decimal mark that CDbl expects when the cell is read again.
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).EndDepth)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    ' CDbl parses with the current culture. Where the comma is the decimal mark,
                    ' "3,25" reads as 3.25; where it groups thousands, the same entry reads as
                    ' 325.
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).EndDepth = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 2 maps to Color, which is stored as an integer. From this column on, the
            ' upper bound comes from GetDouble(246).
            Case 2
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                ' oldText comes from the integer field, so a restore writes whole-number text back
                ' into the cell.
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).Color)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    ' The cell is read as a Double, like every other numeric column. A fractional
                    ' entry such as 3.7 is therefore accepted here and only rounded when it is
                    ' stored.
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        ' CInt rounds to the nearest integer and sends halves to the even
                        ' neighbour: 2.5 stores 2, 3.5 stores 4, and 3.7 stores 4. A value outside
                        ' the Int32 range throws OverflowException, which goes to the Catch.
                        _cptRecords(boringIndex).LogPoints(rowIndex).Color = CInt(newValue)
                        ' The cell receives newValue rather than the rounded integer. After an
                        ' entry of 3.7, the grid shows 3.7 while Color holds 4.
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 3 maps to MeanQt. The Mean fields run through columns 3 to 16 in this order,
            ' and each is stored as a Double with no rounding.
            Case 3
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                ' Saved before the cell is read, so a later failure anywhere in the Try still has
                ' the pre-edit MeanQt text to restore.
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanQt)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    ' An entry with surrounding text, such as "5 MPa", is not a number to CDbl. It
                    ' throws InvalidCastException, and the Catch restores the saved MeanQt text.
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanQt = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ' This Catch takes any Exception type. A failure from the MeanQt setter or the
                    ' grid indexer is handled the same way as a parse failure.
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 4 maps to MeanFriction and uses the same two bound indexes as column 3.
            Case 4
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanFriction)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    ' An empty cell gives "" from ToString. CDbl("") throws InvalidCastException,
                    ' so clearing this cell brings back the stored MeanFriction value instead of
                    ' storing zero.
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanFriction = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 5 maps to MeanPhi.
            Case 5
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanPhi)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    ' When the cell already holds a Double from an earlier write, ToString turns
                    ' it into text and CDbl parses it back. Both steps use the current culture, so
                    ' the number survives the round trip.
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanPhi = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 6 maps to MeanSu.
            Case 6
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanSu)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    ' A leading minus sign is accepted by CDbl. For example, "-5" becomes -5.0 and
                    ' is tested against the bounds like any other value.
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanSu = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 7 maps to MeanGamma.
            Case 7
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanGamma)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    ' CDbl also accepts exponent notation, so "1E3" becomes 1000 before the bound
                    ' test.
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanGamma = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 8 maps to MeanOCR. It is the only numeric column whose lower bound comes from
            ' GetDouble(9) instead of GetDouble(8).
            Case 8
                ' Changing this index alters the accepted range for column 8 alone. The other
                ' columns keep GetDouble(8).
                minValue = NumericConstants.GetDouble(9)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanOCR)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanOCR = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 9 maps to MeanEs.
            Case 9
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanEs)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        ' Only MeanEs is touched. The other fields of the same LogPoints entry
                        ' keep their values, even if they were computed from this one.
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanEs = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 10 maps to MeanDr.
            Case 10
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanDr)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    ' The minValue and maxValue set just above are the only inputs to this test.
                    ' Values from other rows or other columns play no part.
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanDr = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 11 maps to MeanN60. The value is stored as a Double, unlike Color and SBTn,
            ' so a fractional entry is kept as typed.
            Case 11
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanN60)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanN60 = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 12 maps to MeanIc.
            Case 12
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                ' If MeanIc holds a value that CStr cannot convert, the exception is raised here,
                ' outside the Try.
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanIc)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanIc = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 13 maps to MeanG0.
            Case 13
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanG0)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanG0 = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 14 maps to MeanKsbt.
            Case 14
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanKsbt)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanKsbt = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 15 maps to MeanSuRatio.
            Case 15
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanSuRatio)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanSuRatio = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 16 maps to MeanM, the last Mean field before the text column.
            Case 16
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).MeanM)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).MeanM = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 17 maps to SBTnDescription and is the only text column. It sets no bounds and
            ' does no conversion, so any text is stored as entered.
            Case 17
                ' No CStr is needed here because the field is already text. This is the string the
                ' Catch restores.
                oldText = _cptRecords(boringIndex).LogPoints(rowIndex).SBTnDescription
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    ' Whatever the cell's Value object is, ToString turns it into the stored
                    ' description. A Value of Nothing throws instead and goes to the Catch.
                    newText = CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString()
                    ' There is no range check, so an empty string or very long text is stored as
                    ' it is.
                    _cptRecords(boringIndex).LogPoints(rowIndex).SBTnDescription = newText
                    ResultsGrid(colIndex, rowIndex).Value = newText
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 18 maps to SBTn, which is stored as an integer like Color and uses the common
            ' bounds.
            Case 18
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                ' CStr of the integer field, so the restored text has no fractional part.
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).SBTn)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        ' As with Color, CInt rounds halves to even: 6.5 stores 6 and 7.5 stores
                        ' 8. An entry of 3E9 exceeds Int32, throws OverflowException, and goes to
                        ' the Catch.
                        _cptRecords(boringIndex).LogPoints(rowIndex).SBTn = CInt(newValue)
                        ' The grid keeps the unrounded Double, so an entry of 6.5 shows 6.5 while
                        ' SBTn holds 6.
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 19 maps to StdDevSu. Columns 19 to 31 hold the StdDev fields with the same
            ' bounds as the Mean columns, but in a different order: Su, Phi, Dr, Qt, OCR, N60, M,
            ' Ksbt, Gamma, Friction, G0, SuRatio, Es.
            Case 19
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevSu)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    ' Same late-bound read as the other numeric columns, so a non-numeric entry
                    ' here also restores the saved StdDevSu text.
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevSu = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 20 maps to StdDevPhi.
            Case 20
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevPhi)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevPhi = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 21 maps to StdDevDr.
            Case 21
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevDr)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevDr = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 22 maps to StdDevQt. Its position differs from MeanQt's column 3, so moving
            ' grid columns means updating both case numbers.
            Case 22
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevQt)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevQt = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 23 maps to StdDevOCR. Unlike MeanOCR, it uses the common lower bound
            ' GetDouble(8).
            Case 23
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevOCR)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevOCR = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 24 maps to StdDevN60.
            Case 24
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevN60)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevN60 = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 25 maps to StdDevM.
            Case 25
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevM)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevM = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 26 maps to StdDevKsbt.
            Case 26
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevKsbt)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevKsbt = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 27 maps to StdDevGamma.
            Case 27
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevGamma)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevGamma = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 28 maps to StdDevFriction.
            Case 28
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevFriction)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevFriction = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 29 maps to StdDevG0.
            Case 29
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevG0)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevG0 = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 30 maps to StdDevSuRatio.
            Case 30
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevSuRatio)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevSuRatio = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Column 31 maps to StdDevEs, the last column handled. Adding a grid column after it
            ' needs a new case here.
            Case 31
                minValue = NumericConstants.GetDouble(8)
                maxValue = NumericConstants.GetDouble(246)
                oldText = CStr(_cptRecords(boringIndex).LogPoints(rowIndex).StdDevEs)
                Try
                    Dim cellIndex As Object() = New Object(NumericConstants.GetInt(3) - 1) {}
                    cellIndex(NumericConstants.GetInt(1)) = colIndex
                    cellIndex(NumericConstants.GetInt(0)) = rowIndex
                    newValue = CDbl(CallByName(CallByName(sender, "Item", CallType.Get, cellIndex), "Value", CallType.Get, New Object(NumericConstants.GetInt(1) - 1) {}).ToString())
                    If (If(newValue >= minValue, 0, 1) = NumericConstants.GetInt(1)) And (If(newValue <= maxValue, 0, 1) = NumericConstants.GetInt(1)) Then
                        ' As in every numeric case, the record is written first and the cell
                        ' second, inside the same Try.
                        _cptRecords(boringIndex).LogPoints(rowIndex).StdDevEs = newValue
                        ResultsGrid(colIndex, rowIndex).Value = newValue
                    End If
                Catch ex As Exception
                    ResultsGrid(colIndex, rowIndex).Value = oldText
                End Try
            ' Any column index outside 0 to 31 leaves both the record and the cell untouched.
            Case Else
                Exit Sub
        End Select
    End Sub

End Class
