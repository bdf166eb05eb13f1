Option Explicit On
Imports System.Xml

Module MOD_SPT
    Public SPT_Analysis_Settings As SPT_Bearing_Analysis


    Public Class SPT_Bearing_Analysis
        Public Lamda As Double = 0.13
        'CLEVELAND_BOUNDS
        Public Lamda_Ave(5) As Double
        Public Lamda_Low(5) As Double

        Public Lamda_High(5) As Double

        Public UseQmax(5) As Boolean 'use Qmax?
        Public Qmax(5) As Double 'Qmax ksf
        ' Hammer type constants
        Public Const HAMMER_TYPE_AUTOMATIC As String = "AH"
        Public Const HAMMER_TYPE_DONUT As String = "DH"
        Public Const HAMMER_TYPE_NONE As String = "NONE"
        Public Const HAMMER_TYPE_SAFETY As String = "SH"
        Public Const HAMMER_TYPE_UNKNOWN As String = "UNK"


        ''' <summary>
        ''' Lamda is 0.13 in unit system 1 and 6.2 in unit system 2. Higher systems scale the SI
        ''' value by the UnitConvert stress ratio. Entries 0 to 5 of each array are per soil type;
        ''' Qmax starts at 0 and UseQmax at False.
        ''' </summary>
        Public Sub New(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Lamda = 0.13
            If MyI.UnitSystem = 2 Then
                Lamda = 6.2 'SI units
            End If

            If MyI.UnitSystem > 2 Then Lamda = 6.2 * UnitConvert(1).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus

            Dim i As Integer = 0
            Lamda_Ave(i) = 12
            Lamda_Low(i) = 9
            Lamda_High(i) = 14

            i = 1
            Lamda_Ave(i) = 10
            Lamda_Low(i) = 8
            Lamda_High(i) = 13

            i = 2
            Lamda_Ave(i) = 12
            Lamda_Low(i) = 9
            Lamda_High(i) = 14

            i = 3
            Lamda_Ave(i) = 12
            Lamda_Low(i) = 9
            Lamda_High(i) = 14

            i = 4
            Lamda_Ave(i) = 13
            Lamda_Low(i) = 10
            Lamda_High(i) = 15

            i = 5
            Lamda_Ave(i) = 13
            Lamda_Low(i) = 10
            Lamda_High(i) = 15
        End Sub


        ''' <summary>
        ''' Only the stress-bearing values are scaled; the Lamda_Ave, Lamda_Low and Lamda_High
        ''' factors are unitless.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion)
            Lamda *= U.SectionModulus
            If Qmax IsNot Nothing Then
                If Qmax.Count > 0 Then
                    For i = 0 To Qmax.GetUpperBound(0)
                        Qmax(i) *= U.SectionModulus
                    Next
                End If
            End If
        End Sub

        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("SPT_Bearing_Analysis")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Lamda", CStr(Lamda))
            ' Each element name carries its soil-type index as a suffix, which ReadFromXML strips
            ' to find the slot.
            Dim n As Integer = Lamda_Ave.GetUpperBound(0)
            For i = 0 To n
                w.WriteElementString("Lamda_Ave" & CStr(i), CStr(Lamda_Ave(i)))
                w.WriteElementString("Lamda_Low" & CStr(i), CStr(Lamda_Low(i)))
                w.WriteElementString("Lamda_High" & CStr(i), CStr(Lamda_High(i)))
                w.WriteElementString("UseQmax" & CStr(i), CStr(UseQmax(i)))
                w.WriteElementString("Qmax" & CStr(i), CStr(Qmax(i)))
            Next
            w.WriteEndElement()
        End Sub

        Public Sub ReadFromXML(ByRef XL As XmlNode)
            Dim i As Integer
            For Each x As XmlNode In XL.ChildNodes
                If x.LocalName = "Lamda" Then Lamda = x.InnerText
                If x.LocalName.StartsWith("Lamda_Ave") Then
                    ' The suffix after the prefix is the array index and must be 0 to 5. Values
                    ' are converted back with the culture-dependent conversion that CStr used when
                    ' writing.
                    i = x.LocalName.Remove(0, 9)
                    Lamda_Ave(i) = x.InnerText
                End If
                If x.LocalName.StartsWith("Lamda_Low") Then
                    i = x.LocalName.Remove(0, 9)
                    Lamda_Low(i) = x.InnerText
                End If
                If x.LocalName.StartsWith("Lamda_High") Then
                    i = x.LocalName.Remove(0, 10)
                    Lamda_High(i) = x.InnerText
                End If
                If x.LocalName.StartsWith("UseQmax") Then
                    i = x.LocalName.Remove(0, 7)
                    UseQmax(i) = x.InnerText
                End If
                ' The StartsWith test cannot match UseQmax entries, because those begin with
                ' "Use".
                If x.LocalName.StartsWith("Qmax") Then
                    i = x.LocalName.Remove(0, 4)
                    Qmax(i) = x.InnerText
                End If

            Next

        End Sub

#Region "HAMMER_TYPE"
        Public Class HammerTypeParameters
            Public Shared ReadOnly Property HammerTypes As Dictionary(Of String, String)
                ' Map of Hammer Types (code to description)
                'Automatic Hammer (Rope And Cathead)
                'Donut Hammer (Rope And Cathead)
                'No Hammer
                'Safety Hammer (Rope And Cathead)
                'Unknown
                Get
                    ' A new dictionary is built on every access. Insertion order sets the order of
                    ' the code, description and table lists.
                    Return New Dictionary(Of String, String) From {
                {HAMMER_TYPE_AUTOMATIC, "Automatic Hammer"},
                {HAMMER_TYPE_DONUT, "Donut Hammer (Rope And Cathead)"},
                {HAMMER_TYPE_NONE, "No Hammer"},
                {HAMMER_TYPE_SAFETY, "Safety Hammer (Rope And Cathead)"},
                {HAMMER_TYPE_UNKNOWN, "Unknown"}
            }
                End Get
            End Property
        End Class
        ''' <summary>
        ''' Returns a description for the given hammer type code.
        ''' </summary>
        ''' <param name="hammerTypeCode">The hammer type code (e.g., "DH")</param>
        ''' <returns>The corresponding hammer type description (e.g., "Donut Hammer (Rope And Cathead)")</returns>
        Public Function GetHammerTypeDescription(hammerTypeCode As String) As String
            If HammerTypeParameters.HammerTypes.ContainsKey(hammerTypeCode) Then
                Return HammerTypeParameters.HammerTypes(hammerTypeCode)
            Else
                Return String.Empty ' Return empty string if key not found
            End If
        End Function

        ''' <summary>
        ''' Gets all available hammer type codes as a list.
        ''' </summary>
        ''' <returns>List of hammer type codes</returns>
        Public Function GetHammerTypeCodes() As List(Of String)
            Return New List(Of String)(HammerTypeParameters.HammerTypes.Keys)
        End Function

        ''' <summary>
        ''' Gets all available hammer type descriptions as a list.
        ''' </summary>
        ''' <returns>List of hammer type descriptions</returns>
        Public Function GetHammerTypeDescriptions() As List(Of String)
            Return New List(Of String)(HammerTypeParameters.HammerTypes.Values)
        End Function

        ''' <summary>
        ''' Validates if a hammer type code exists in the dictionary.
        ''' </summary>
        ''' <param name="hammerTypeCode">The hammer type code to validate</param>
        ''' <returns>True if the code exists, False otherwise</returns>
        Public Function IsValidHammerTypeCode(hammerTypeCode As String) As Boolean
            Return HammerTypeParameters.HammerTypes.ContainsKey(hammerTypeCode)
        End Function

        ''' <summary>
        ''' Creates a DataTable from the hammer types for easier UI binding.
        ''' </summary>
        ''' <returns>DataTable with Code and Description columns</returns>
        Public Function GetHammerTypesAsDataTable() As DataTable
            Dim dt As New DataTable()
            dt.Columns.Add("Code", GetType(String))
            dt.Columns.Add("Description", GetType(String))

            For Each kvp As KeyValuePair(Of String, String) In HammerTypeParameters.HammerTypes
                dt.Rows.Add(kvp.Key, kvp.Value)
            Next

            Return dt
        End Function

        ''' <summary>
        ''' Finds hammer types whose description contains the given text (case-insensitive).
        ''' </summary>
        ''' <param name="partialDescription">Text to search for in descriptions</param>
        ''' <returns>List of key-value pairs matching the criteria</returns>
        Public Function FindHammerTypeByDescription(partialDescription As String) As List(Of KeyValuePair(Of String, String))
            Dim results As New List(Of KeyValuePair(Of String, String))()

            For Each kvp As KeyValuePair(Of String, String) In HammerTypeParameters.HammerTypes
                ' The match ignores case, and an empty search text matches every hammer type.
                If kvp.Value.ToLower().Contains(partialDescription.ToLower()) Then
                    results.Add(kvp)
                End If
            Next

            Return results
        End Function
#End Region

    End Class




End Module
