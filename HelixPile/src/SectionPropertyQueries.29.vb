' Two loaders each read one row of pile section properties, one for drilled shafts and one for
' auger cast piles, from that pile type's table into a dictionary keyed by column name. Both take
' a connection from the caller and select the row by drill section id and row index. Both build
' the command and its parameters through _database. Neither throws: a failure is stored as a
' message under the Error_Loading key, and a missing row gives an empty dictionary.
Imports System.Collections.Generic
Imports System.Data
Imports DeepEx2

Partial Module SectionPropertyQueries
    Partial Public Class ProjectRepository

#Region "Loaders Drilled Shaft"
        ''' <summary>
        ''' The result is empty when no row matches and holds the column values when one does. On an
        ''' exception it holds an Error_Loading message, plus any values read before the failure.
        ''' </summary>
        Private Function GetDrilledShaftSectionProperties(ByVal connection As IDbConnection, ByVal drillSectionId As Integer, ByVal rowIndex As Integer) As Dictionary(Of String, Object)
            Dim result As New Dictionary(Of String, Object)
            ' Row_Index is fixed by the WHERE clause, so the ORDER BY does not change which row
            ' comes back, and LIMIT 1 caps the result at one row even if duplicates exist.
            Dim sql As String =
"SELECT * FROM DrillSection_Properties_Drilled_Shaft 
WHERE DrillSection_ID=@drillSectionID AND Row_Index=@rowIndex
ORDER BY Row_Index
LIMIT 1"
            Try
                Using command As IDbCommand = _database.CreateCommand(sql, connection)
                    ' These parameter names must match the placeholders in the SQL text exactly,
                    ' or the query will not bind its values.
                    _database.CreateParameter("@drillSectionID", drillSectionId, command)
                    _database.CreateParameter("@rowIndex", rowIndex, command)
                    Using reader As IDataReader = command.ExecuteReader()
                        ' Only the first row is read, so the dictionary holds at most one set of
                        ' values.
                        If reader.Read() Then
                            ' Id and index columns are read through SafeGetDouble like the
                            ' measurements, so callers that need integers must convert them.
                            result("ID") = SafeGetDouble(reader, "ID", Nothing)
                            result("Layer_Index") = SafeGetDouble(reader, "Layer_Index", Nothing)
                            result("Material_Type_ID") = SafeGetDouble(reader, "Material_Type_ID", Nothing)
                            result("Layer_Thickness") = SafeGetDouble(reader, "Layer_Thickness", Nothing)
                            result("N_cor") = SafeGetDouble(reader, "N_cor", Nothing)
                            result("Spt_Qs_Ult") = SafeGetDouble(reader, "Spt_Qs_Ult", Nothing)
                            result("Spt_Qs_All") = SafeGetDouble(reader, "Spt_Qs_All", Nothing)
                            result("Spt_Q_Ult_Methods_N") = SafeGetDouble(reader, "Spt_Q_Ult_Methods_N", Nothing)
                            result("Spt_Q_Ult_Methods_C") = SafeGetDouble(reader, "Spt_Q_Ult_Methods_C", Nothing)
                            ' This is the only column in this loader read as text, using an empty
                            ' string as its fallback value.
                            result("Dinamic_Probing_Resault") = SafeGetString(reader, "Dinamic_Probing_Resault", "")
                            result("Rock_Qs_All") = SafeGetDouble(reader, "Rock_Qs_All", Nothing)
                            result("Rock_Q_All") = SafeGetDouble(reader, "Rock_Q_All", Nothing)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' Callers must check for the Error_Loading key, because a failed load still
                ' returns a dictionary.
                result("Error_Loading") = $" Loading Drilled Shaft Section properties: {ex.Message}"
            End Try
            Return result
        End Function
#End Region

#Region "Loaders Auger Cast"
        ''' <summary>
        ''' Follows the same flow as the drilled shaft loader but reads the auger cast table and its
        ''' own set of columns.
        ''' </summary>
        Private Function GetAugerCastSectionProperties(ByVal connection As IDbConnection, ByVal drillSectionId As Integer, ByVal rowIndex As Integer) As Dictionary(Of String, Object)
            Dim result As New Dictionary(Of String, Object)
            Dim sql As String =
"SELECT * FROM DrillSection_Properties_Auger_Cast
WHERE DrillSection_ID=@drillSectionID AND Row_Index=@rowIndex
ORDER BY Row_Index
LIMIT 1"
            Try
                Using command As IDbCommand = _database.CreateCommand(sql, connection)
                    _database.CreateParameter("@drillSectionID", drillSectionId, command)
                    _database.CreateParameter("@rowIndex", rowIndex, command)
                    Using reader As IDataReader = command.ExecuteReader()
                        If reader.Read() Then
                            result("ID") = SafeGetDouble(reader, "ID", Nothing)
                            result("Layer_Index") = SafeGetDouble(reader, "Layer_Index", Nothing)
                            result("Material_Type_ID") = SafeGetDouble(reader, "Material_Type_ID", Nothing)
                            result("Layer_Thickness") = SafeGetDouble(reader, "Layer_Thickness", Nothing)
                            result("qc_avg") = SafeGetDouble(reader, "qc_avg", Nothing)
                            result("N_avg") = SafeGetDouble(reader, "N_avg", Nothing)
                            ' CPT_q_ult is read as text, unlike the other result columns here, so
                            ' callers get a String from this key.
                            result("CPT_q_ult") = SafeGetString(reader, "CPT_q_ult", "")
                            result("Spt_Qs_Ult") = SafeGetDouble(reader, "Spt_Qs_Ult", Nothing)
                            result("Spt_Q_ult") = SafeGetDouble(reader, "Spt_Q_ult", Nothing)
                            result("Spt_Q_all") = SafeGetDouble(reader, "Spt_Q_all", Nothing)
                        End If
                    End Using
                End Using
            Catch ex As Exception
                ' This uses the same Error_Loading key as the drilled shaft loader, so one check
                ' covers both pile types.
                result("Error_Loading") = $" Loading Auger Cast Section properties: {ex.Message}"
            End Try
            Return result
        End Function
#End Region

    End Class

End Module
