''' <summary>
''' Being a Module, its members are promoted to the enclosing namespace, so code elsewhere can write
''' ParameterRow and ParameterRow.SetDefaultCEM() without qualifying them with ParameterTables.
''' </summary>
Module ParameterTables

    ''' <summary>
    ''' A plain mutable record with public fields and no validation. Any field a builder leaves
    ''' unset keeps its type default: Nothing for the strings and 0.0 for the Doubles. Nothing stops
    ''' Hmin from exceeding Hmax, or any other pairing, so consumers must not assume an ordering
    ''' between fields.
    ''' </summary>
    Public Class ParameterRow
        Public Description As String
        Public Code As String
        Public Key As String
        ''' <summary>
        ''' The field initializer gives every ParameterRow its own empty list, so Sources is never
        ''' Nothing unless someone assigns it. Every row built in SetDefaultCEM replaces this list
        ''' with its own inline list, holding between one and four entries depending on the row.
        ''' </summary>
        Public Sources As New List(Of String)
        ''' <summary>
        ''' No row in SetDefaultCEM sets Formula, so on every row that method returns, Formula stays
        ''' Nothing. Code reading it must handle that case.
        ''' </summary>
        Public Formula As String
        ''' <summary>
        ''' The six Double fields from Hmin to Limit are all assigned in every row that
        ''' SetDefaultCEM produces. Each value comes from BinaryResources.GetDouble with an integer
        ''' argument, so the numbers themselves live in that resource, not in this file.
        ''' </summary>
        Public Hmin As Double
        Public Hmax As Double
        Public Ratio As Double
        Public Tmin As Double
        Public Rate As Double
        Public Limit As Double

        ''' <summary>
        ''' Builds the default table as 17 rows in a fixed order. Callers that address rows by index
        ''' rely on that order, so inserting or removing a row shifts every later index. The 11th
        ''' and 12th rows receive identical arguments for every field, so any lookup that matches
        ''' rows by their values cannot tell those two apart. Selecting by position still separates
        ''' them.
        ''' </summary>
        Public Shared Function SetDefaultCEM() As List(Of ParameterRow)
            ' A new List and new ParameterRow objects are created on every call. A caller that
            ' edits the returned rows or their Sources lists therefore changes only its own copy,
            ' and the next call starts again from the resource values. Each call makes 102
            ' GetDouble lookups (six per row across 17 rows). Any exception GetDouble throws
            ' propagates out of this method, and no partial list is returned.
            Return New List(Of ParameterRow) From {
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(17), .Hmax = BinaryResources.GetDouble(83), .Ratio = BinaryResources.GetDouble(52), .Tmin = BinaryResources.GetDouble(83), .Rate = BinaryResources.GetDouble(43), .Limit = BinaryResources.GetDouble(100), .Sources = New List(Of String) From {"", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(11), .Hmax = BinaryResources.GetDouble(43), .Ratio = BinaryResources.GetDouble(3016), .Tmin = BinaryResources.GetDouble(43), .Rate = BinaryResources.GetDouble(92), .Limit = BinaryResources.GetDouble(60), .Sources = New List(Of String) From {"", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(17), .Hmax = BinaryResources.GetDouble(83), .Ratio = BinaryResources.GetDouble(52), .Tmin = BinaryResources.GetDouble(43), .Rate = BinaryResources.GetDouble(15), .Limit = BinaryResources.GetDouble(315), .Sources = New List(Of String) From {"", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(17), .Hmax = BinaryResources.GetDouble(83), .Ratio = BinaryResources.GetDouble(52), .Tmin = BinaryResources.GetDouble(11), .Rate = BinaryResources.GetDouble(60), .Limit = BinaryResources.GetDouble(503), .Sources = New List(Of String) From {"", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(9), .Hmax = BinaryResources.GetDouble(60), .Ratio = BinaryResources.GetDouble(503), .Tmin = BinaryResources.GetDouble(15), .Rate = BinaryResources.GetDouble(94), .Limit = BinaryResources.GetDouble(92), .Sources = New List(Of String) From {"", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(9), .Hmax = BinaryResources.GetDouble(15), .Ratio = BinaryResources.GetDouble(315), .Tmin = BinaryResources.GetDouble(15), .Rate = BinaryResources.GetDouble(93), .Limit = BinaryResources.GetDouble(94), .Sources = New List(Of String) From {""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(60), .Hmax = BinaryResources.GetDouble(93), .Ratio = BinaryResources.GetDouble(245), .Tmin = BinaryResources.GetDouble(60), .Rate = BinaryResources.GetDouble(690), .Limit = BinaryResources.GetDouble(93), .Sources = New List(Of String) From {"", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(15), .Hmax = BinaryResources.GetDouble(93), .Ratio = BinaryResources.GetDouble(245), .Tmin = BinaryResources.GetDouble(94), .Rate = BinaryResources.GetDouble(127), .Limit = BinaryResources.GetDouble(85), .Sources = New List(Of String) From {"", "", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(92), .Hmax = BinaryResources.GetDouble(85), .Ratio = BinaryResources.GetDouble(1658), .Tmin = BinaryResources.GetDouble(690), .Rate = BinaryResources.GetDouble(95), .Limit = BinaryResources.GetDouble(127), .Sources = New List(Of String) From {"", "", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(93), .Hmax = BinaryResources.GetDouble(95), .Ratio = BinaryResources.GetDouble(370), .Tmin = BinaryResources.GetDouble(127), .Rate = BinaryResources.GetDouble(1022), .Limit = BinaryResources.GetDouble(95), .Sources = New List(Of String) From {"", "", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(85), .Hmax = BinaryResources.GetDouble(368), .Ratio = BinaryResources.GetDouble(1038), .Tmin = BinaryResources.GetDouble(95), .Rate = BinaryResources.GetDouble(96), .Limit = BinaryResources.GetDouble(368), .Sources = New List(Of String) From {"", "", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(85), .Hmax = BinaryResources.GetDouble(368), .Ratio = BinaryResources.GetDouble(1038), .Tmin = BinaryResources.GetDouble(95), .Rate = BinaryResources.GetDouble(96), .Limit = BinaryResources.GetDouble(368), .Sources = New List(Of String) From {"", "", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(43), .Hmax = BinaryResources.GetDouble(60), .Ratio = BinaryResources.GetDouble(503), .Tmin = BinaryResources.GetDouble(60), .Rate = BinaryResources.GetDouble(85), .Limit = BinaryResources.GetDouble(93), .Sources = New List(Of String) From {"", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(60), .Hmax = BinaryResources.GetDouble(93), .Ratio = BinaryResources.GetDouble(245), .Tmin = BinaryResources.GetDouble(690), .Rate = BinaryResources.GetDouble(1022), .Limit = BinaryResources.GetDouble(127), .Sources = New List(Of String) From {"", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(93), .Hmax = BinaryResources.GetDouble(95), .Ratio = BinaryResources.GetDouble(370), .Tmin = BinaryResources.GetDouble(95), .Rate = BinaryResources.GetDouble(831), .Limit = BinaryResources.GetDouble(96), .Sources = New List(Of String) From {"", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(1022), .Hmax = BinaryResources.GetDouble(377), .Ratio = BinaryResources.GetDouble(831), .Tmin = BinaryResources.GetDouble(96), .Rate = BinaryResources.GetDouble(97), .Limit = BinaryResources.GetDouble(1875), .Sources = New List(Of String) From {"", "", ""}},
                New ParameterRow With {.Description = "", .Code = "", .Key = "", .Hmin = BinaryResources.GetDouble(15), .Hmax = BinaryResources.GetDouble(94), .Ratio = BinaryResources.GetDouble(668), .Tmin = BinaryResources.GetDouble(92), .Rate = BinaryResources.GetDouble(127), .Limit = BinaryResources.GetDouble(690), .Sources = New List(Of String) From {"", ""}}
            }
        End Function
    End Class
End Module
