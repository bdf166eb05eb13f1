Option Explicit On
Option Strict On
Imports HelixPile.MODpile

Imports System
Imports System.Xml


Partial Module MODsoils


    ''' <summary>
    ''' Type IDs run from 0 to 6 with no gaps. Several methods loop from Type_NotDefined To
    ''' Type_SBV, so a new type must take the next number and the loop bounds must follow.
    ''' </summary>
    Public Class ExplorationType
        ''' <summary>
        ''' The constants are also the Select Case keys in the code and description lookups below.
        ''' Any ID outside 0 to 6 falls to their Else branches and gives empty text there.
        ''' </summary>
        Public Const Type_NotDefined As Integer = 0
        Public Const Type_Boring As Integer = 1
        Public Const Type_CPT As Integer = 2
        Public Const Type_DMT As Integer = 3
        Public Const Type_FV As Integer = 4
        Public Const Type_PMT As Integer = 5
        Public Const Type_SBV As Integer = 6

        ''' <summary>
        ''' Each code returned here is one that GetExplorationTypeFromCode accepts, so a round trip
        ''' keeps the ID. For example, 2 gives "CPT", which maps back to 2. An unknown ID such as 7
        ''' gives "", which maps back to -1.
        ''' </summary>
        Public Shared Function GetExplorationTypeCode(typeID As Integer) As String
            Select Case typeID
                Case Type_NotDefined : Return "NONE"
                Case Type_Boring : Return "BOR"
                Case Type_CPT : Return "CPT"
                Case Type_DMT : Return "DMT"
                Case Type_FV : Return "FV"
                Case Type_PMT : Return "PMT"
                Case Type_SBV : Return "SBV"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>
        ''' Descriptions have no exact reverse lookup. FindExplorationTypesByDescription only
        ''' matches part of the text.
        ''' </summary>
        Public Shared Function GetExplorationTypeDescription(typeID As Integer) As String
            Select Case typeID
                Case Type_NotDefined : Return "Not Defined"
                Case Type_Boring : Return "Boring"
                Case Type_CPT : Return "Cone Penetrometer"
                Case Type_DMT : Return "Dilatometer"
                Case Type_FV : Return "Field Vane Shear"
                Case Type_PMT : Return "Pressuremeter"
                Case Type_SBV : Return "Step Blade Vane"
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>
        ''' Matching ignores case and outer spaces. An unknown code gives -1, while a Nothing
        ''' argument fails at Trim.
        ''' </summary>
        Public Shared Function GetExplorationTypeFromCode(code As String) As Integer
            ' Trim runs before ToUpper, so " cpt " becomes "CPT" and returns 2. Inner spaces are
            ' kept, so "C PT" matches no case.
            Select Case code.Trim().ToUpper()
                Case "NONE" : Return Type_NotDefined
                Case "BOR" : Return Type_Boring
                Case "CPT" : Return Type_CPT
                Case "DMT" : Return Type_DMT
                Case "FV" : Return Type_FV
                Case "PMT" : Return Type_PMT
                Case "SBV" : Return Type_SBV
                ' -1 lies outside the 0 to 6 range, so callers can tell a failed lookup apart from
                ' Type_NotDefined, which is 0.
                Case Else : Return -1
            End Select
        End Function

        ''' <summary>
        ''' "NONE" counts as valid because it maps to 0, not -1.
        ''' </summary>
        Public Shared Function IsValidExplorationTypeCode(code As String) As Boolean
            ' For example, "bor" maps to 1 and gives True, while "XYZ" maps to -1 and gives False.
            Return GetExplorationTypeFromCode(code) <> -1
        End Function

        ''' <summary>
        ''' The list index equals the type ID, so the order has to stay in step with the constants.
        ''' </summary>
        Public Shared Function GetAllExplorationTypeCodes() As List(Of String)
            ' A new list is built on every call, so a caller that edits the returned list does not
            ' change what later calls return.
            Return New List(Of String) From {
                "NONE", "BOR", "CPT", "DMT", "FV", "PMT", "SBV"
            }
        End Function

        ''' <summary>
        ''' The keys are the type IDs 0 to 6 in ascending order and the values are their
        ''' descriptions. A fresh dictionary is built each call.
        ''' </summary>
        Public Shared Function GetAllExplorationTypes() As Dictionary(Of Integer, String)
            Dim result As New Dictionary(Of Integer, String)
            ' Dictionary.Add throws on a repeated key, but the loop visits each ID once, so no key
            ' repeats.
            For i As Integer = Type_NotDefined To Type_SBV
                result.Add(i, GetExplorationTypeDescription(i))
            Next
            Return result
        End Function
        ''' <summary>
        ''' Builds one row per type with typed columns, so TypeID sorts and binds as an integer
        ''' rather than as text.
        ''' </summary>
        Public Shared Function GetExplorationTypesAsDataTable() As DataTable
            Dim dt As New DataTable()
            dt.Columns.Add("TypeID", GetType(Integer))
            dt.Columns.Add("Code", GetType(String))
            dt.Columns.Add("Description", GetType(String))

            For i As Integer = Type_NotDefined To Type_SBV
                ' Rows.Add matches values to columns by position, so the argument order must
                ' follow the Columns.Add order: ID, then code, then description.
                dt.Rows.Add(i,
                            GetExplorationTypeCode(i),
                            GetExplorationTypeDescription(i))
            Next

            Return dt
        End Function

        ''' <summary>
        ''' For example, 3 gives "DMT - Dilatometer". An unknown ID gives " - ", because both
        ''' lookups return "" for it.
        ''' </summary>
        Public Shared Function GetExplorationTypeInfo(typeID As Integer) As String
            Return String.Format("{0} - {1}", GetExplorationTypeCode(typeID), GetExplorationTypeDescription(typeID))
        End Function

        ''' <summary>
        ''' An empty or blank search matches every description.
        ''' </summary>
        Public Shared Function FindExplorationTypesByDescription(partialDesc As String) As List(Of KeyValuePair(Of Integer, String))
            Dim result As New List(Of KeyValuePair(Of Integer, String))
            ' A Nothing argument fails at Trim. Lowercasing both the search text and each
            ' description makes the match ignore case.
            Dim searchDesc As String = partialDesc.Trim().ToLower()

            For i As Integer = Type_NotDefined To Type_SBV
                Dim desc As String = GetExplorationTypeDescription(i)
                ' Results come back in ID order. For example, "vane" matches 4 ("Field Vane
                ' Shear") and 6 ("Step Blade Vane"), while "vane shear" matches only 4.
                If desc.ToLower().Contains(searchDesc) Then
                    result.Add(New KeyValuePair(Of Integer, String)(i, desc))
                End If
            Next
            Return result
        End Function
    End Class


    Partial Public Class USCSCodeUtility
        ''' <summary>
        ''' Values 1 to 32 number the codes in alphabetical order of their text, so sorting by value
        ''' also sorts by code. 0 is kept apart for NOT_DEFINED.
        ''' </summary>
        Public Const USCS_Code_CH As Integer = 1
        Public Const USCS_Code_CH_MH As Integer = 2
        Public Const USCS_Code_CL As Integer = 3
        Public Const USCS_Code_CL_CH As Integer = 4
        Public Const USCS_Code_CL_ML As Integer = 5
        Public Const USCS_Code_CL_OL As Integer = 6
        Public Const USCS_Code_GC As Integer = 7
        Public Const USCS_Code_GM As Integer = 8
        Public Const USCS_Code_GP As Integer = 9
        Public Const USCS_Code_GP_GC As Integer = 10
        Public Const USCS_Code_GP_GM As Integer = 11
        Public Const USCS_Code_GW As Integer = 12
        Public Const USCS_Code_GW_GC As Integer = 13
        Public Const USCS_Code_GW_GM As Integer = 14
        Public Const USCS_Code_MH As Integer = 15
        Public Const USCS_Code_ML As Integer = 16
        Public Const USCS_Code_NA As Integer = 17
        Public Const USCS_Code_OH As Integer = 18
        Public Const USCS_Code_OL As Integer = 19
        Public Const USCS_Code_OL_OH As Integer = 20
        Public Const USCS_Code_PT As Integer = 21
        Public Const USCS_Code_ROCK As Integer = 22
        Public Const USCS_Code_SC As Integer = 23
        Public Const USCS_Code_SM As Integer = 24
        Public Const USCS_Code_SM_ML As Integer = 25
        Public Const USCS_Code_SP As Integer = 26
        Public Const USCS_Code_SP_SC As Integer = 27
        Public Const USCS_Code_SP_SM As Integer = 28
        Public Const USCS_Code_SW As Integer = 29
        Public Const USCS_Code_SW_SC As Integer = 30
        Public Const USCS_Code_SW_SM As Integer = 31
        ''' <summary>
        ''' UNKNOWN (32) is a separate value from NOT_DEFINED (0). The text "UNKNOWN" is a
        ''' recognised code, while unrecognised text gives 0.
        ''' </summary>
        Public Const USCS_Code_UNKNOWN As Integer = 32
        Public Const USCS_Code_NOT_DEFINED As Integer = 0


        ''' <summary>
        ''' Blank and unrecognised text both give USCS_Code_NOT_DEFINED, so the result cannot tell
        ''' the two apart. The text must match a listed form exactly apart from case, and "OL/OH"
        ''' uses a slash where the others use a hyphen.
        ''' </summary>
        Public Shared Function GetUSCSCodeValue(uscsCodeStr As String) As Integer
            ' This test comes before Trim, so a Nothing argument returns 0 here instead of
            ' throwing, unlike GetExplorationTypeFromCode.
            If String.IsNullOrWhiteSpace(uscsCodeStr) Then
                Return USCS_Code_NOT_DEFINED
            End If

            ' For example, " sm-ml " trims and uppercases to "SM-ML" and returns 25. "SM ML" or
            ' "SM/ML" matches no case and gives 0.
            Select Case uscsCodeStr.Trim().ToUpper()
                Case "CH" : Return USCS_Code_CH
                Case "CH-MH" : Return USCS_Code_CH_MH
                Case "CL" : Return USCS_Code_CL
                Case "CL-CH" : Return USCS_Code_CL_CH
                Case "CL-ML" : Return USCS_Code_CL_ML
                Case "CL-OL" : Return USCS_Code_CL_OL
                Case "GC" : Return USCS_Code_GC
                Case "GM" : Return USCS_Code_GM
                Case "GP" : Return USCS_Code_GP
                Case "GP-GC" : Return USCS_Code_GP_GC
                Case "GP-GM" : Return USCS_Code_GP_GM
                Case "GW" : Return USCS_Code_GW
                Case "GW-GC" : Return USCS_Code_GW_GC
                Case "GW-GM" : Return USCS_Code_GW_GM
                Case "MH" : Return USCS_Code_MH
                Case "ML" : Return USCS_Code_ML
                Case "NA" : Return USCS_Code_NA
                Case "OH" : Return USCS_Code_OH
                Case "OL" : Return USCS_Code_OL
                ' Only the slash form matches here, so "ol-oh" gives 0, not 20.
                Case "OL/OH" : Return USCS_Code_OL_OH
                Case "PT" : Return USCS_Code_PT
                Case "ROCK" : Return USCS_Code_ROCK
                Case "SC" : Return USCS_Code_SC
                Case "SM" : Return USCS_Code_SM
                Case "SM-ML" : Return USCS_Code_SM_ML
                Case "SP" : Return USCS_Code_SP
                Case "SP-SC" : Return USCS_Code_SP_SC
                Case "SP-SM" : Return USCS_Code_SP_SM
                Case "SW" : Return USCS_Code_SW
                Case "SW-SC" : Return USCS_Code_SW_SC
                Case "SW-SM" : Return USCS_Code_SW_SM
                Case "UNKNOWN" : Return USCS_Code_UNKNOWN
                Case Else : Return USCS_Code_NOT_DEFINED
            End Select
        End Function

        ''' <summary>
        ''' Every defined value maps back through GetUSCSCodeValue to itself. "NOT DEFINED" is not
        ''' in that table, so it reads back as 0 through its Else branch.
        ''' </summary>
        Public Shared Function GetUSCSCodeString(uscsCodeValue As Integer) As String
            ' For values 1 to 32, each branch returns the exact text that the matching
            ' GetUSCSCodeValue case accepts. For example, 20 gives "OL/OH", which maps back to 20.
            Select Case uscsCodeValue
                Case USCS_Code_CH : Return "CH"
                Case USCS_Code_CH_MH : Return "CH-MH"
                Case USCS_Code_CL : Return "CL"
                Case USCS_Code_CL_CH : Return "CL-CH"
                Case USCS_Code_CL_ML : Return "CL-ML"
                Case USCS_Code_CL_OL : Return "CL-OL"
                Case USCS_Code_GC : Return "GC"
                Case USCS_Code_GM : Return "GM"
                Case USCS_Code_GP : Return "GP"
                Case USCS_Code_GP_GC : Return "GP-GC"
                Case USCS_Code_GP_GM : Return "GP-GM"
                Case USCS_Code_GW : Return "GW"
                Case USCS_Code_GW_GC : Return "GW-GC"
                Case USCS_Code_GW_GM : Return "GW-GM"
                Case USCS_Code_MH : Return "MH"
                Case USCS_Code_ML : Return "ML"
                Case USCS_Code_NA : Return "NA"
                Case USCS_Code_OH : Return "OH"
                Case USCS_Code_OL : Return "OL"
                Case USCS_Code_OL_OH : Return "OL/OH"
                Case USCS_Code_PT : Return "PT"
                Case USCS_Code_ROCK : Return "ROCK"
                Case USCS_Code_SC : Return "SC"
                Case USCS_Code_SM : Return "SM"
                Case USCS_Code_SM_ML : Return "SM-ML"
                Case USCS_Code_SP : Return "SP"
                Case USCS_Code_SP_SC : Return "SP-SC"
                Case USCS_Code_SP_SM : Return "SP-SM"
                Case USCS_Code_SW : Return "SW"
                Case USCS_Code_SW_SC : Return "SW-SC"
                Case USCS_Code_SW_SM : Return "SW-SM"
                Case USCS_Code_UNKNOWN : Return "UNKNOWN"
                ' 0 and every value outside 0 to 32, such as -1 or 33, all give "NOT DEFINED", so
                ' the text cannot tell these inputs apart.
                Case USCS_Code_NOT_DEFINED : Return "NOT DEFINED"
                Case Else : Return "NOT DEFINED"
            End Select
        End Function
    End Class


End Module
