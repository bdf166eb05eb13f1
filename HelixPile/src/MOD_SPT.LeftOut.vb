' Holds standard penetration test data and the SPT-based bearing and soil-property estimates built
' on it. SPT_Bearing_Analysis keeps per-soil-type bearing factors and optional caps, sets its base
' factor from the project unit system, round-trips them through XML and offers a hammer-type code
' lookup. SPT_Record stores one boring's blow counts as an array of SPT_Point values, and every
' depth query goes through a nearest-point lookup that assumes the points ascend in Z. The
' property estimators for friction, elasticity, undrained strength and OCR turn the looked-up N
' into layer values. GetLowBearingPressure walks sublayers below a tip elevation and combines the
' record's N with a bearing settings object.
Option Explicit On
Imports System.Xml

Module MOD_SPT
    Public SPT_Analysis_Settings As SPT_Bearing_Analysis


    ''' <summary>
    ''' Per-soil-type SPT bearing factors. Lamda is a base factor set by unit system, and the
    ''' six-entry arrays (indexes 0..5) are indexed by a layer's SoilType, so a soil type above 5
    ''' falls outside them. Lamda_Ave and the Qmax cap feed GetLowBearingPressure; the low and high
    ''' bounds are stored and serialized alongside them.
    ''' </summary>
    Public Class SPT_Bearing_Analysis
        Public Lamda As Double = 0.13
        'CLEVELAND_BOUNDS
        Public Lamda_Ave(5) As Double
        Public Lamda_Low(5) As Double

        Public Lamda_High(5) As Double

        ''' <summary>
        ''' UseQmax(t) switches on the Qmax(t) cap for soil type t. With it on, a computed bearing
        ''' pressure above Qmax(t) is replaced by Qmax(t).
        ''' </summary>
        Public UseQmax(5) As Boolean 'use Qmax?
        Public Qmax(5) As Double 'Qmax ksf
        ' Hammer type constants
        Public Const HAMMER_TYPE_AUTOMATIC As String = "AH"
        Public Const HAMMER_TYPE_DONUT As String = "DH"
        Public Const HAMMER_TYPE_NONE As String = "NONE"
        Public Const HAMMER_TYPE_SAFETY As String = "SH"
        Public Const HAMMER_TYPE_UNKNOWN As String = "UNK"


        ''' <summary>
        ''' Sets Lamda by unit system: 0.13 at or below system 1, and 6.2 for system 2. For higher
        ''' systems it is 6.2 rescaled by the ratio of the UnitConvert(1) and UnitConvert(UnitSystem
        ''' - 1) section modulus factors. It then fills the average, low and high factors for soil
        ''' types 0..5. UseQmax stays all False, as Boolean arrays start, so no cap applies until
        ''' one is set.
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
        ''' Rescales Lamda and every Qmax entry by the same SectionModulus factor of U. A pressure
        ''' built from Lamda and the cap it is compared with therefore stay in the same proportion.
        ''' Lamda_Ave, Lamda_Low and Lamda_High are left unscaled.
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

        ''' <summary>
        ''' Writes one element per field, with the soil-type index appended to the name (for example
        ''' Lamda_Ave3 or Qmax3), for every index up to Lamda_Ave's upper bound. ReadFromXML
        ''' recovers the index from that suffix.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("SPT_Bearing_Analysis")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Lamda", CStr(Lamda))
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

        ''' <summary>
        ''' Matches Lamda by exact name and the indexed fields by prefix. The prefix length is
        ''' stripped (9 for Lamda_Ave and Lamda_Low, 10 for Lamda_High, 7 for UseQmax, 4 for Qmax)
        ''' and the rest is converted to the index, so Qmax2 sets Qmax(2). UseQmax names do not
        ''' start with Qmax, so the two prefixes never claim the same element. Both indexes and
        ''' values are converted implicitly from text.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As XmlNode)
            Dim i As Integer
            For Each x As XmlNode In XL.ChildNodes
                If x.LocalName = "Lamda" Then Lamda = x.InnerText
                If x.LocalName.StartsWith("Lamda_Ave") Then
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
                If x.LocalName.StartsWith("Qmax") Then
                    i = x.LocalName.Remove(0, 4)
                    Qmax(i) = x.InnerText
                End If

            Next

        End Sub

#Region "HAMMER_TYPE"
        ''' <summary>
        ''' Builds and returns a new code-to-description dictionary on every read. Each of the
        ''' helpers that follow therefore works on its own fresh copy, and changes made to a
        ''' returned dictionary never reach the next caller.
        ''' </summary>
        Public Class HammerTypeParameters
            Public Shared ReadOnly Property HammerTypes As Dictionary(Of String, String)
                ' Map of Hammer Types (code to description)
                'Automatic Hammer (Rope And Cathead)
                'Donut Hammer (Rope And Cathead)
                'No Hammer
                'Safety Hammer (Rope And Cathead)
                'Unknown
                Get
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
            ' Each HammerTypes read builds a new dictionary, so the key check and the lookup below
            ' use two separate copies.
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
                ' Both texts are lowered with the current culture before the substring test.
                If kvp.Value.ToLower().Contains(partialDescription.ToLower()) Then
                    results.Add(kvp)
                End If
            Next

            Return results
        End Function
#End Region

    End Class


    ''' <summary>
    ''' One SPT boring log: header data plus DP, an array of SPT_Point structures. The depth lookups
    ''' below index DP(0) and DP's upper bound directly, so they treat DP as holding at least one
    ''' point ordered by rising Z.
    ''' </summary>
    Public Class SPT_Record
        Public Name As String
        Public MyDate As Date
        Public MyOperator As String
        Public MyCompany As String
        Public WaterEL As Double
        ''' <summary>
        ''' Efficiency value handed to SetFrictionAtElevationSPT; New sets it to 70.
        ''' </summary>
        Public nEfficiency As Double
        Public TopEL As Double
        Public DP() As SPT_Point
        Public IsTexasCone As Boolean

        ''' <summary>
        ''' Starts with a single point at Z = 1 with zero blow count and recovery, so a new record
        ''' already satisfies the lookups that read DP(0).
        ''' </summary>
        Public Sub New()
            MyDate = Today
            MyOperator = ""
            ReDim DP(0)
            DP(0).Z = 1
            DP(0).SPT = 0
            DP(0).REC = 0 'v.20
            nEfficiency = 70
            TopEL = 0
        End Sub

        ''' <summary>
        ''' Copies every header field and each point into S2, creating S2 when it is Nothing; the
        ''' ByRef parameter lets the caller see the new record. DP is rebuilt at the source's size,
        ''' so S2's old points are discarded, and a source without points leaves S2.DP as Nothing.
        ''' On Error Resume Next makes any failing assignment move on to the next one.
        ''' </summary>
        Public Sub CopyTo(ByRef S2 As SPT_Record)
            On Error Resume Next
            If S2 Is Nothing Then
                S2 = New SPT_Record
            End If

            S2.Name = Name
            S2.MyDate = MyDate
            S2.MyOperator = MyOperator
            S2.MyCompany = MyCompany
            S2.WaterEL = WaterEL
            S2.nEfficiency = nEfficiency
            S2.TopEL = TopEL
            S2.IsTexasCone = IsTexasCone
            S2.HammerType = HammerType
            S2.DP = Nothing

            Dim n As Integer = -1
            If Me.DP IsNot Nothing Then
                n = Me.DP.GetUpperBound(0)
                ReDim S2.DP(n)
                For i = 0 To n
                    S2.DP(i).Z = Me.DP(i).Z
                    S2.DP(i).SPT = Me.DP(i).SPT
                    S2.DP(i).SPT1 = Me.DP(i).SPT1
                    S2.DP(i).SPT2 = Me.DP(i).SPT2
                    S2.DP(i).SPT3 = Me.DP(i).SPT3
                    S2.DP(i).RQD = Me.DP(i).RQD
                    S2.DP(i).REC = Me.DP(i).REC
                Next
            End If

        End Sub

        ''' <summary>
        ''' Writes the header, then Points as DP's upper bound (-1 when there are none). Only when
        ''' that bound is at least 0 does it write a PointData element holding one SPT_Point per
        ''' index, each tagged with its ID. MyDate is stored as the OLE Automation number of its
        ''' date part, so the time of day is dropped.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement("SPT_Record")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("MyDate", CStr(MyDate.Date.ToOADate))
            w.WriteElementString("MyOperator", MyOperator)
            w.WriteElementString("MyCompany", MyCompany)
            w.WriteElementString("nEfficiency", CStr(nEfficiency))
            w.WriteElementString("TopEL", CStr(TopEL))
            w.WriteElementString("IsTexasCone", CStr(IsTexasCone))

            Dim n As Integer
            If DP Is Nothing Then
                n = -1
            Else
                n = DP.GetUpperBound(0)
            End If
            w.WriteElementString("Points", CStr(n))
            Dim i As Integer
            If n >= 0 Then
                w.WriteStartElement("PointData")
                w.WriteAttributeString("ID", CStr(n))
                For i = 0 To n
                    w.WriteStartElement("SPT_Point")
                    w.WriteAttributeString("ID", CStr(i))
                    w.WriteElementString("Z", CStr(DP(i).Z))
                    w.WriteElementString("SPT", CStr(DP(i).SPT))
                    w.WriteElementString("SPT1", CStr(DP(i).SPT1))
                    w.WriteElementString("SPT2", CStr(DP(i).SPT2))
                    w.WriteElementString("SPT3", CStr(DP(i).SPT3))
                    w.WriteElementString("RQD", CStr(DP(i).RQD))
                    w.WriteElementString("REC", CStr(DP(i).REC))
                    w.WriteEndElement()
                Next
                w.WriteEndElement()
            End If
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Points reallocates DP to the written upper bound before PointData fills it, so Points
        ''' must come first in the element, as WriteToXML writes it. Each SPT_Point lands at the
        ''' index given by its ID attribute. A negative Points value leaves DP as it was.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As XmlNode)
            Dim i As Integer
            Dim j As Integer
            For Each x As XmlNode In XL.ChildNodes
                Select Case x.LocalName
                    Case "Name" : Name = x.InnerText
                    Case "MyDate" : Dim d As Double = x.InnerText : MyDate = Date.FromOADate(d)
                    Case "MyOperator" : MyOperator = x.InnerText
                    Case "MyCompany" : MyCompany = x.InnerText
                    Case "nEfficiency" : nEfficiency = x.InnerText
                    Case "TopEL" : TopEL = x.InnerText
                    Case "IsTexasCone" : IsTexasCone = x.InnerText
                    Case "Points" : i = x.InnerText
                        If i >= 0 Then ReDim DP(i)
                    Case "PointData"
                        For Each y As XmlNode In x
                            j = y.Attributes("ID").InnerText
                            Select Case y.LocalName
                                Case "SPT_Point"
                                    For Each z As XmlNode In y.ChildNodes
                                        Select Case z.LocalName
                                            Case "Z"
                                                ' REC is set to 100 whenever Z is read, and is
                                                ' replaced only if a REC element follows. Because
                                                ' WriteToXML emits Z before REC, points from files
                                                ' without REC end up with 100.
                                                DP(j).Z = z.InnerText
                                                DP(j).REC = 100
                                            Case "SPT" : DP(j).SPT = z.InnerText
                                            Case "SPT1" : DP(j).SPT1 = z.InnerText
                                            Case "SPT2" : DP(j).SPT2 = z.InnerText
                                            Case "SPT3" : DP(j).SPT3 = z.InnerText
                                            Case "RQD" : DP(j).RQD = z.InnerText
                                            Case "REC" : DP(j).REC = z.InnerText

                                        End Select
                                    Next
                            End Select
                        Next
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Grows DP by one, moves every point from iIns onward up one slot, then writes VALins as
        ''' the Z of slot iIns. Only Z is set there; the other fields keep the values of the point
        ''' that used to sit at iIns. With Z = {1, 3, 5}, iIns = 1 and VALins = 2 the result is {1,
        ''' 2, 3, 5}, and the new point carries the old Z = 3 point's SPT. An iIns equal to the old
        ''' point count appends. Errors are caught and ignored.
        ''' </summary>
        Public Sub InsertPoint(ByRef iIns As Integer, ByRef VALins As Double)
            Try
                Dim i As Integer
                Dim n As Integer = DP.GetUpperBound(0)
                If iIns < 0 Then Exit Sub
                n += 1
                ReDim Preserve DP(n)
                For i = n To iIns + 1 Step -1
                    DP(i).Z = DP(i - 1).Z
                    DP(i).SPT = DP(i - 1).SPT
                    DP(i).SPT1 = DP(i - 1).SPT1
                    DP(i).SPT2 = DP(i - 1).SPT2
                    DP(i).SPT3 = DP(i - 1).SPT3
                    DP(i).RQD = DP(i - 1).RQD
                    DP(i).REC = DP(i - 1).REC
                Next
                DP(iIns).Z = VALins
            Catch ex As Exception

            End Try
        End Sub

        ''' <summary>
        ''' Only length fields change; the SPT, RQD and REC values are left as they are.
        ''' </summary>
        Public Sub ConvertUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Dim i As Integer
            TopEL *= U.L
            WaterEL *= U.L
            If DP IsNot Nothing Then
                Dim n As Integer = DP.GetUpperBound(0)
                For i = 0 To n
                    DP(i).Z *= U.L
                Next
                If DoRound Then
                    For i = 0 To DP.GetUpperBound(0)
                        DP(i).Z = Math.Round(DP(i).Z, 3)
                    Next
                End If
            End If
            If DoRound Then
                TopEL = Math.Round(TopEL, U.h)
                WaterEL = Math.Round(WaterEL, U.h)
            End If
        End Sub

        ''' <summary>
        ''' Nearest-point lookup with no interpolation. Above the first point it returns the first
        ''' N, at or below the last point the last N, and in between the N of whichever bracketing
        ''' point is nearer, taking the smaller N at the exact midpoint. With points Z = 1 (N = 10)
        ''' and Z = 3 (N = 20): D = 1.5 gives 10, D = 2 gives min(10, 20) = 10, and D = 2.5 gives
        ''' 20.
        ''' </summary>
        Public Function GetSPTatDepth(ByRef D As Double) As Double
            Dim G As Double
            Dim n As Integer = DP.GetUpperBound(0)
            If D >= DP(n).Z Then
                G = DP(n).SPT
            ElseIf D < DP(0).Z Then
                G = DP(0).SPT
            ElseIf n = 0 Then
                G = DP(0).SPT
            Else
                Dim L As Double
                ' The first bracketing pair wins. A depth exactly on an inner point matches the
                ' pair below it and still returns that point's N, because it lies past that pair's
                ' midpoint.
                For i = 0 To DP.GetUpperBound(0) - 1
                    If D >= DP(i).Z And D <= DP(i + 1).Z Then
                        L = 0.5 * (DP(i).Z + DP(i + 1).Z) ' ELEVATION OF POINT HALF WAY BWETWEEN
                        If D < L Then
                            G = DP(i).SPT
                            Exit For
                        ElseIf D > L Then
                            G = DP(i + 1).SPT
                            Exit For
                        Else
                            G = Math.Min(DP(i + 1).SPT, DP(i).SPT)

                        End If
                        Exit For
                    End If
                Next
            End If
            Return G
        End Function

        ''' <summary>
        ''' Applies GetSPTatDepth's nearest-point rule to RQD, including the smaller value at an
        ''' exact midpoint.
        ''' </summary>
        Public Function GetRQDatDepth(ByRef D As Double) As Double
            Dim G As Double
            Dim n As Integer = DP.GetUpperBound(0)
            If D >= DP(n).Z Then
                G = DP(n).RQD
            ElseIf D < DP(0).Z Then
                G = DP(0).RQD
            ElseIf n = 0 Then
                G = DP(0).RQD
            Else
                Dim L As Double
                For i = 0 To DP.GetUpperBound(0) - 1
                    If D >= DP(i).Z And D <= DP(i + 1).Z Then
                        L = 0.5 * (DP(i).Z + DP(i + 1).Z) ' ELEVATION OF POINT HALF WAY BWETWEEN
                        If D < L Then
                            G = DP(i).RQD
                            Exit For
                        ElseIf D > L Then
                            G = DP(i + 1).RQD
                            Exit For
                        Else
                            G = Math.Min(DP(i + 1).RQD, DP(i).RQD)

                        End If
                        Exit For
                    End If
                Next
            End If
            Return G
        End Function

        ''' <summary>
        ''' Applies GetSPTatDepth's nearest-point rule to REC, including the smaller value at an
        ''' exact midpoint.
        ''' </summary>
        Public Function GetRECatDepth(ByRef D As Double) As Double
            Dim G As Double
            Dim n As Integer = DP.GetUpperBound(0)
            If D >= DP(n).Z Then
                G = DP(n).REC
            ElseIf D < DP(0).Z Then
                G = DP(0).REC
            ElseIf n = 0 Then
                G = DP(0).REC
            Else
                Dim L As Double
                For i = 0 To DP.GetUpperBound(0) - 1
                    If D >= DP(i).Z And D <= DP(i + 1).Z Then
                        L = 0.5 * (DP(i).Z + DP(i + 1).Z) ' ELEVATION OF POINT HALF WAY BWETWEEN
                        If D < L Then
                            G = DP(i).REC
                            Exit For
                        ElseIf D > L Then
                            G = DP(i + 1).REC
                            Exit For
                        Else
                            G = Math.Min(DP(i + 1).REC, DP(i).REC)

                        End If
                        Exit For
                    End If
                Next
            End If
            Return G
        End Function

        ''' <summary>
        ''' Samples Steps + 1 evenly spaced depths from D to D + Dplus and returns Array_FindMin
        ''' over the looked-up N values. With D = 10, Dplus = 2 and Steps = 4 it samples 10, 10.5,
        ''' 11, 11.5 and 12. Steps must be at least 1, since the spacing divides by it.
        ''' </summary>
        Public Function GetLowSPT(ByRef D As Double, ByRef Dplus As Double, ByRef Steps As Integer) As Double
            Dim Z(Steps) As Double
            Dim SPT(Steps) As Double
            Dim dD As Double = Dplus / Steps
            For i = 0 To Steps
                Z(i) = D + i * dD
                SPT(i) = GetSPTatDepth(Z(i))
            Next
            Return Array_FindMin(SPT)
        End Function

        ''' <summary>
        ''' RQD counterpart of GetLowSPT, using the same sampling.
        ''' </summary>
        Public Function GetLowRQD(ByRef D As Double, ByRef Dplus As Double, ByRef Steps As Integer) As Double
            Dim Z(Steps) As Double
            Dim SPT(Steps) As Double
            Dim dD As Double = Dplus / Steps
            For i = 0 To Steps
                Z(i) = D + i * dD
                SPT(i) = GetRQDatDepth(Z(i))
            Next
            Return Array_FindMin(SPT)
        End Function

        ''' <summary>
        ''' REC counterpart of GetLowSPT, using the same sampling.
        ''' </summary>
        Public Function GetLowREC(ByRef D As Double, ByRef Dplus As Double, ByRef Steps As Integer) As Double
            Dim Z(Steps) As Double
            Dim SPT(Steps) As Double
            Dim dD As Double = Dplus / Steps
            For i = 0 To Steps
                Z(i) = D + i * dD
                SPT(i) = GetRECatDepth(Z(i))
            Next
            Return Array_FindMin(SPT)
        End Function

        ''' <summary>
        ''' Estimates tip bearing pressure over a zone below elevation EL. For each of Steps + 1
        ''' sublayers it takes the record's N at the matching depth and the soil at that elevation,
        ''' and forms q = Lamda_Ave(soil type) x N x Lamda. That value is capped by Qmax when
        ''' enabled, or replaced by the FHWA drilled-displacement value for PILETYPE 6 granular
        ''' layers. The method returns Array_FindMin over all sublayers. Along the way it averages
        ''' soil E, G and EurRatio into the ByRef outputs and logs each step to MyXL.
        ''' </summary>
        Public Function GetLowBearingPressure(ByRef MyN As Integer, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef ST As StageListHelpers.StageSettings, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef SPA As SPT_Bearing_Analysis, ByRef EL As Double, ByRef X As Double, Steps As Double, Dplus As Double, ByRef UseCustomLineMode As Boolean, ByRef OptConsiderSressChanges As Boolean, ByRef EsoilAve As Double, ByRef GsoilAve As Double, ByRef MyNSPT As Double, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef PILETYPE As Integer, ByRef rEURave As Double, ByRef P3 As CountryLookup.ProjectModel) As Double

            Dim Depth() As Double
            Dim TZ() As Double
            Dim Fast() As Double
            Dim Apile() As Double
            Dim dZ As Double
            Dim i As Integer
            Dim DepthTemp As Double
            Dim MyTempSoil As New EarthPressure.SoilLayer2
            Dim nn1 As Integer

            ' Steps arrives as a Double and is rounded to a whole sample count here.
            nn1 = Steps 'define number of sublayers first

            ReDim Depth(nn1)
            ReDim TZ(nn1)
            ReDim Fast(nn1)
            ReDim Apile(nn1)

            dZ = Dplus / Steps

            ' Converts EL into a depth below the boring's first elevation entry, because
            ' GetSPTatDepth works in depth. Sublayer i then sits at depth DepthTemp + i x dZ and
            ' at elevation EL - i x dZ.
            DepthTemp = MyB.EL(1) - EL

            Dim WaterElevation As Double = MODwater.Water_EL(MyN, X, DS1, 0)

            Dim VoidLoad As Double
            'here ne need to look whether water elevation is above of below
            VoidLoad = MODwater.Water_U(MyN, DS1.Stages(MyN).WaterData, X, EL, DS1.ProjectInfo.UnitSystem, DS1.ProjectInfo, DS1)

            'here reference was initial effective stress
            Dim MySelectedSVE As Double = ModMain.SVE(MyN, X, EL, WaterElevation, VoidLoad, MyB, False, DS1.ProjectInfo.UnitSystem, MySoils, DS1, True, UseCustomLineMode, tempUserCode, False, P3)

            Dim MaxPressure As Double = 1000000000.0

            Dim FHWA_CFA_Methods As New FHWA_CFA_Methods

            Dim SumEsoil = 0.0
            Dim SumGsoil = 0.0

            Dim sumQtipBounds As Double = 0.0

            ' Starts at -1 and is overwritten by each sublayer whose pressure is below
            ' MaxPressure, so it ends as the N of the deepest such sublayer.
            MyNSPT = -1

            For i = 0 To nn1

                Depth(i) = DepthTemp + i * dZ
                Fast(i) = GetSPTatDepth(Depth(i))

                ' Soil properties come from the layer at the sublayer's elevation, so the soil
                ' type and its factors can change within the zone.
                MyTempSoil = ModMain.SoilAt_XYZ(MyN, X, EL - i * dZ, ST, MyB, MySoils, tempUserCode, False, DS1, UseCustomLineMode, False, False)
                sumQtipBounds += MyTempSoil.EurRatio
                ' With OptConsiderSressChanges on, pore pressure and effective vertical stress are
                ' recomputed at each deeper sublayer; otherwise every sublayer uses the values
                ' found at EL.
                If OptConsiderSressChanges And i > 0 Then
                    VoidLoad = MODwater.Water_U(MyN, DS1.Stages(MyN).WaterData, X, EL - i * dZ, DS1.ProjectInfo.UnitSystem, DS1.ProjectInfo, DS1)
                    'here reference to IINITIAL load for effective stress
                    MySelectedSVE = ModMain.SVE(MyN, X, EL - i * dZ, WaterElevation, VoidLoad, MyB, True, DS1.ProjectInfo.UnitSystem, MySoils, DS1, True, UseCustomLineMode, tempUserCode, False, P3)
                End If

                Dim soilE As Double = MODsoils.SoilModel_ReturnE(MyTempSoil, MySelectedSVE, False)
                ' When the stage settings ask for E from SPT, the modulus is replaced by the
                ' estimate from the project's selected SPT record. The depth used is that of EL
                ' below the ground surface at X, clamped at zero for points above ground.
                If ST.GeneralInfo.Soil_EstimateE_FromSPT Then
                    Dim elevSoil As Double = ModMain.Y_SurfaceGeneral(0, X, DS1)
                    Dim Zbelow As Double = Math.Max(elevSoil - EL, 0)
                    soilE = P3.SptRecords(DS1.SPTindex).SetElasticityAtElevation(Zbelow, MyTempSoil, MySelectedSVE, tempUserCode)
                End If

                'calculate Gsoil and Esoil as averages
                Dim Gsoil As Double = soilE / (2 * (1 + MyTempSoil.PoissonRatio))
                ' G = E / (2(1 + v)) is the isotropic elastic shear modulus; with E = 260 and v =
                ' 0.3, G = 100.
                SumEsoil += soilE
                SumGsoil += Gsoil

                ' q = Lamda_Ave(soil type) x N x Lamda. For example, a type 0 layer (Lamda_Ave 12)
                ' with the default Lamda 0.13 and N = 20 gives q = 12 x 20 x 0.13 = 31.2.
                TZ(i) = SPA.Lamda_Ave(MyTempSoil.SoilType)
                Apile(i) = TZ(i) * Fast(i) * SPA.Lamda  'assume N=SHear strength

                MyXL.Add_ThreeParameterMultiply("q", "depth." & CStr(Math.Round(Depth(i), 3)), GeometryHelpers.GREEK_Lamda, "soil", "N", "SPT", GeometryHelpers.GREEK_Lamda, "", Math.Round(TZ(i), 3), Math.Round(Fast(i), 3), Math.Round(SPA.Lamda, 4), Math.Round(Apile(i), 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)

                ' With the cap enabled for this soil type, a pressure above Qmax is lowered to
                ' Qmax and noted in MyXL; a lower pressure is kept.
                If SPA.UseQmax(MyTempSoil.SoilType) Then
                    If SPA.Qmax(MyTempSoil.SoilType) < Apile(i) Then
                        MyXL.Add_SimpleEqual("q", "depth.SOIL", Math.Round(SPA.Qmax(MyTempSoil.SoilType), 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " limited by user settings")
                        Apile(i) = SPA.Qmax(MyTempSoil.SoilType)
                    End If
                End If

                ' if type6 - customized for granular and highly weathered rock
                If PILETYPE = 6 Then
                    ' Only soil types 0 and 2 with both PercentFines and WellGradedPercent
                    ' non-negative take the FHWA value. Since this runs after the cap, it replaces
                    ' any Qmax-limited value.
                    If (MyTempSoil.SoilType = 0 Or MyTempSoil.SoilType = 2) AndAlso (MyTempSoil.PercentFines >= 0 And MyTempSoil.WellGradedPercent >= 0) Then
                        Apile(i) = FHWA_CFA_Methods.FHWA_DDpiles_Qbearing_N60_SandsSilts((Fast(i)), MOD_3D_Project.Project3D.GeneralInfo, MyTempSoil)
                        MyXL.Add_SimpleEqual("q", "depth", Math.Round(Apile(i), 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS & " set according to FHWA GEC8 - Drilled-in-disp. piles")
                    End If
                End If

                If Apile(i) < MaxPressure Then
                    MyNSPT = Fast(i)
                End If

            Next
            ' The averages divide by the sublayer count nn1 + 1; rEURave is the mean of the
            ' layers' EurRatio values.
            EsoilAve = SumEsoil / (1 + nn1)
            GsoilAve = SumGsoil / (1 + nn1)

            rEURave = sumQtipBounds / (1 + nn1)
            Return Array_FindMin(Apile)


        End Function

        ''' <summary>
        ''' Largest N in DP. G starts at 0, so a record whose values are all negative returns 0.
        ''' </summary>
        Public Function MaxSPT() As Double
            Dim G As Double
            For i = 0 To DP.GetUpperBound(0)
                G = Math.Max(G, DP(i).SPT)
            Next
            Return G
        End Function

        ''' <summary>
        ''' Largest RQD in DP, with the same zero floor as MaxSPT.
        ''' </summary>
        Public Function MaxRQD() As Double
            Dim G As Double
            For i = 0 To DP.GetUpperBound(0)
                G = Math.Max(G, DP(i).RQD)
            Next
            Return G
        End Function


        ''' <summary>
        ''' Removes entry iDEL by copying each later record one slot down with CopyTo, then
        ''' shrinking the array by one. In a three-record array, deleting index 1 copies S(2) into
        ''' S(1) and keeps S(0..1). A one-record array becomes Nothing whatever iDEL is.
        ''' </summary>
        Public Sub DeleteRecord(ByRef S() As SPT_Record, ByRef iDEL As Integer)
            If S Is Nothing Then Exit Sub
            Dim eee As Integer = S.GetUpperBound(0)
            If eee = 0 Then
                S = Nothing
                Exit Sub
            End If

            For n = iDEL To eee - 1
                S(n + 1).CopyTo(S(n))
            Next

            ReDim Preserve S(eee - 1)


        End Sub


        ''' <summary>
        ''' Returns the layer's friction angle unchanged when DP has no points. Otherwise it takes N
        ''' at the depth and floors it at 0.1, so N60 and NsptUsed both report that floored value.
        ''' It then hands that N, with the record's efficiency, to SetFrictionAtElevationSPT.
        ''' </summary>
        Public Function SetFrictionAtElevation(ByRef MyDepth1 As Double, ByRef MySL As EarthPressure.SoilLayer2, ByRef MySVE As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef EQ_TYPE1 As Integer, ByRef IsRad As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef N60 As Double, ByRef NsptUsed As Double, ByRef N60_NoDepthCorr As Double, ByRef AnalysisMethodTYP As Integer) As Double
            Dim FR As Double = MySL.FrictionAngle
            If DP.Count = 0 Then Return FR
            Dim nn1 As Double = GetSPTatDepth(MyDepth1)
            nn1 = Math.Max(nn1, 0.1)

            N60 = nn1
            NsptUsed = nn1
            FR = SetFrictionAtElevationSPT(MyDepth1, MySL, MySVE, tempUserCode, EQ_TYPE1, IsRad, MyI, MyXL, N60, nn1, N60_NoDepthCorr, AnalysisMethodTYP, Me.nEfficiency)
            Return FR
        End Function

        ''' <summary>
        ''' Applies only to soil types 4 and 5 whose name or description mentions mudstone in any
        ''' case. The strength becomes 6N/3 = 2N in unit system 2's cohesion units, is converted to
        ''' the project system otherwise, and is divided by the first case's F_C when that factor is
        ''' not 1. That value becomes cohesion and bond, twice it becomes RockQu, and c1 returns it.
        ''' With N = 30 and F_C = 1.5 in unit system 2, cohesion is 60 / 1.5 = 40 and RockQu is 80.
        ''' Other layers, and c1 for them, are left unchanged.
        ''' </summary>
        Public Shared Sub SetEffectiveCohesionMudstonesEtc(ByRef MySL As EarthPressure.SoilLayer2, ByRef nn1 As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef tempuserCode As SoilCodeDefaults.SoilCodeSet, ByRef c1 As Double)
            Dim SV As Double = c1
            If (MySL.SoilType = 4 Or MySL.SoilType = 5) AndAlso (MySL.Name.ToLower.Contains("mudstone") Or MySL.Description.ToLower.Contains("mudstone")) Then
                SV = (nn1 * 6) / 3
                If MyI.UnitSystem <> 2 Then
                    SV *= ModMain.DetermineUnitConvertorCohesion(2, MyI.UnitSystem)
                End If


                If tempuserCode.Cases(0).F_C <> 1 Then
                    SV *= 1 / tempuserCode.Cases(0).F_C
                End If


                MySL.Cohesion = SV
                MySL.RockQu = SV * 2
                MySL.Bond = SV
                If MyI.UnitSystem = 1 Then
                    MySL.Bond *= (1 / 0.144)

                End If
                c1 = MySL.Cohesion
            End If


        End Sub

        ''' <summary>
        ''' Estimates undrained shear strength from N only for soil type 1. Any other type exits
        ''' before logging and returns 0, the default for a Double function. The estimate is divided
        ''' by the first case's F_Su when that factor is not 1, and both values are logged.
        ''' </summary>
        Public Function SetUndrainedStrengthAtElevation(ByRef MyDepth1 As Double, ByRef MySL As EarthPressure.SoilLayer2, ByRef MySVE As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MyXL As FormulaFormatting.FractionBuilder) As Double
            Dim N60 As Double = GetSPTatDepth(MyDepth1)
            If MySL.SoilType <> 1 Then Exit Function

            MyXL.Add_SimpleEqual("Calculated N", "SPT", Math.Round(N60, 3), " at depth " & CStr(Math.Round(MyDepth1, 3)) & MOD_3D_Project.GeneralInfo.UnitL)

            Dim Sout As Double


            Sout = MODsoils.Soil_EST_Su_Nspt_KSF(N60, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem, MyXL)

            If tempUserCode.Cases(0).F_Su <> 1 Then
                Dim S4 As Double = Sout
                Sout = Sout / tempUserCode.Cases(0).F_Su

                MyXL.Add_TwoParameterFractionExtended("S", "u.des", "S", "u.Base", "", "FS", "SU", "", Math.Round(Sout, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS, Math.Round(S4, 3), 0, 0, Math.Round(tempUserCode.Cases(0).F_Su, 3))
            End If
            Return Sout
        End Function

        ''' <summary>
        ''' Looks up N at the depth and delegates to SetElasticityAtElevationSPTvalue.
        ''' </summary>
        Public Function SetElasticityAtElevation(ByRef MyDepth1 As Double, ByRef MySL As EarthPressure.SoilLayer2, ByRef MySVE As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet) As Double
            Dim nn1 As Double = GetSPTatDepth(MyDepth1)
            Return SetElasticityAtElevationSPTvalue(nn1, MySL, MySVE, tempUserCode)


        End Function
        ''' <summary>
        ''' Starts from the layer's own modulus and replaces it by an SPT-based estimate chosen by
        ''' soil type. A type with no rule keeps the layer's modulus; that covers type 5 when not
        ''' mudstone and any type outside 0..5. Type 0 takes the smaller of the
        ''' Soil_EST_E_RandolphNSPT and Soil_EST_E_DApollonia1970 estimates. Type 1 calls
        ''' Soil_EST_E_RandolphNSPT with variance 0.4 instead of 0.35.
        ''' </summary>
        Public Shared Function SetElasticityAtElevationSPTvalue(ByRef nn1 As Double, ByRef MySL As EarthPressure.SoilLayer2, ByRef MySVE As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet) As Double
            Dim S As Double = MySL.ElasticModulus
            Dim E1 As Double
            Dim Evariance As Double = 0.35

            Select Case MySL.SoilType
                Case 0 '1-sided friction

                    E1 = MODsoils.Soil_EST_E_RandolphNSPT(nn1, Evariance, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    Dim E2 As Double = MODsoils.Soil_EST_E_DApollonia1970(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    'calculate E based on average sands punch through depths (average)
                    S = Math.Min(E1, E2)
                Case 3 'Gravel 
                    S = MODsoils.Soil_EST_E_BowlesSandGravel2(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 2 'Sandy Silt
                    S = MODsoils.Soil_EST_E_BowlesSiltySand(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)


                    ' With fines strictly between 0 and 100 percent, the silty sand value is
                    ' blended with the Soil_EST_E_RandolphNSPT value by fines fraction. For
                    ' example, 200 and 300 with 40% fines give 200 x 0.4 + 300 x 0.6 = 260.
                    If MySL.PercentFines > 0 And MySL.PercentFines < 100 Then
                        Dim Epure As Double = MODsoils.Soil_EST_E_RandolphNSPT(nn1, Evariance, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                        Dim EpureG As Double = MODsoils.Soil_EST_E_DApollonia1970(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)

                        Dim Epure_peel As Double = Epure
                        Dim PercentSil As Double = MySL.PercentFines / 100
                        S = S * PercentSil + Epure_peel * (1 - PercentSil)
                    Else

                    End If

                Case 4
                    S = MODsoils.Soil_EST_E_BowlesSandGravel1(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    ' For type 4, a mudstone name or description overrides the sand-gravel value
                    ' with the mudstone estimate.
                    If MySL.Name.ToLower.Contains("mudstone") Or MySL.Description.ToLower.Contains("mudstone") Then
                        S = MODsoils.Soil_EST_E_Mudstone(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    Else
                    End If

                Case 1 '2-sided friction
                    S = MODsoils.Soil_EST_E_RandolphNSPT(nn1, 0.4, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 5
                    ' Type 5 changes only for mudstone in the name, RockExactType 3, or mudstone
                    ' in the description; otherwise the layer's own modulus is returned.
                    If MySL.Name.ToLower.Contains("mudstone") Or MySL.RockExactType = 3 Or MySL.Description.Contains("mudstone") Then
                        S = MODsoils.Soil_EST_E_Mudstone(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    End If

            End Select

            Return S
        End Function

        ''' <summary>
        ''' Uses the same soil-type choice as SetElasticityAtElevationSPTvalue but from a bare N,
        ''' without a layer. There is no fines blending and no mudstone override, and type 5 or an
        ''' unknown type returns 0.
        ''' </summary>
        Public Function SetElasticityFromSPT(ByRef MySoilType As Integer, ByRef Nvalue As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim S As Double
            Dim nn1 As Double = Nvalue
            Dim E1 As Double
            Select Case MySoilType
                Case 0 '1-sided friction
                    Dim Evariance = 0.35
                    E1 = MODsoils.Soil_EST_E_RandolphNSPT(nn1, Evariance, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    Dim E2 As Double = MODsoils.Soil_EST_E_DApollonia1970(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                    S = Math.Min(E1, E2)
                Case 3 'Gravel 
                    S = MODsoils.Soil_EST_E_BowlesSandGravel2(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 2 'Sandy Silt
                    S = MODsoils.Soil_EST_E_BowlesSiltySand(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 4
                    S = MODsoils.Soil_EST_E_BowlesSandGravel1(nn1, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 1 '2-sided friction
                    Dim Evariance = 0.4
                    S = MODsoils.Soil_EST_E_RandolphNSPT(nn1, Evariance, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Case 5
            End Select
            Return S
        End Function


        ''' <summary>
        ''' Fills the lateral input that a layer's soil type needs. Types 0, 2, 3 and 4 get kReese
        ''' from friction angle, type 1 gets e50 from undrained shear strength, and type 5 is left
        ''' as it is.
        ''' </summary>
        Public Sub SetLateralAnalysisParametersAtElevation(ByRef MySL As EarthPressure.SoilLayer2, ByRef MyU As Integer)
            Select Case MySL.SoilType

                Case 0 '1-sided friction

                    MySL.kReese = MODsoils.Estimate_KreeseFromFrictionAngle(MySL.FrictionAngle, 0, MyU)

                Case 3 'Gravel 

                    MySL.kReese = MODsoils.Estimate_KreeseFromFrictionAngle(MySL.FrictionAngle, 0, MyU)

                Case 2 'Sandy Silt
                    MySL.kReese = MODsoils.Estimate_KreeseFromFrictionAngle(MySL.FrictionAngle, 0, MyU)

                Case 4
                    MySL.kReese = MODsoils.Estimate_KreeseFromFrictionAngle(MySL.FrictionAngle, 0, MyU)

                Case 1 '2-sided friction
                    'in cohesive soils Reese eqn. has no effect (top 3 diameters)-so no need to estimate - all we need is e50
                    MySL.e50 = MODsoils.Estimate_e50_FromSu(MySL.UndrainedShearStrength, MyU)

                Case 5
            End Select

        End Sub

        ''' <summary>
        ''' Same shift-down removal as DeleteRecord, with the arguments in the opposite order.
        ''' </summary>
        Public Sub RemoveAt(ByRef iDEL As Integer, ByRef T() As SPT_Record)
            If T Is Nothing Then Exit Sub
            Dim i As Integer
            Dim count As Integer = T.GetUpperBound(0)
            If count = 0 Then
                T = Nothing
                Exit Sub
            End If
            For i = iDEL To count - 1
                T(i + 1).CopyTo(T(i))
            Next

            ReDim Preserve T(count - 1)

        End Sub

        ''' <summary>
        ''' Estimates OCR from N. The initial effective stress is floored at the dry-unit-weight
        ''' stress over MyMaxSVE (7.5, times 0.3048 above unit system 1) before
        ''' Estimate_OCR_FrictionalSoils_Mayne_SPT runs, and N60 returns the value from SPT_N1_60.
        ''' When the current stress differs from the initial one, OCR is scaled by initial over
        ''' current: OCR 3 with initial 2 and current 4 gives 1.5. The result never drops below 1,
        ''' so an OCR of 1.6 scaled by 0.5 returns 1.
        ''' </summary>
        Public Function SetOCRatElevation(ByRef MyDepth1 As Double, ByRef MySL As EarthPressure.SoilLayer2, ByVal MySVEinitial As Double, ByRef N60 As Double, ByRef MySVEcurrent As Double) As Double
            Dim OCR As Double
            Dim Temp As Double = GetSPTatDepth(MyDepth1)
            N60 = Temp
            Dim MyMaxSVE As Double = 7.5

            If MOD_3D_Project.GeneralInfo.UnitSystem > 1 Then
                MyMaxSVE *= 0.3048
            End If
            ' Keeps the unfloored initial stress, which the later current-stress scaling uses.
            Dim MysvE1 As Double = MySVEinitial

            MySVEinitial = Math.Max(MySVEinitial, MySL.UnitWeightDry * MOD_3D_Project.GeneralInfo.ConvG * MyMaxSVE)

            'here we use initial effective overburden stress for estimating OCR
            OCR = MODsoils.Estimate_OCR_FrictionalSoils_Mayne_SPT(N60, MySL, MySVEinitial, MOD_3D_Project.Project3D.GeneralInfo)

            N60 = MODsoils.SPT_N1_60(MySL, N60, MySVEinitial, MOD_3D_Project.Project3D.GeneralInfo)

            'here multiply by OCR * SVEcurrent/SVEinitial
            If MySVEcurrent <> MysvE1 Then
                If MySVEcurrent > 0 And MysvE1 > 0 Then
                    OCR *= MysvE1 / MySVEcurrent
                End If

            End If


            OCR = Math.Max(OCR, 1)
            Return OCR
        End Function


        ''' <summary>
        ''' Samples six evenly spaced elevations from EL1 to EL2 inclusive and turns each into a
        ''' depth below the boring's first layer elevation. It keeps the non-negative N values and
        ''' returns their mean, or -1 when none qualify. With N values 10, 10, 20, 20, 30 and 30 the
        ''' result is 20.
        ''' </summary>
        Public Function GetAverageSPTfrom_EL1_To_EL2(ByRef MyB As BoringHelpers.Boring, ByRef EL1 As Double, ByRef EL2 As Double) As Double
            Dim Eltop As Double = MyB.Layers(1).EL 'elevation of boring
            Dim SptAtDepth As Double
            Dim Npts As Integer = 5
            Dim Eli As Double
            Dim AddN As New List(Of Double)

            For i = 0 To Npts
                Eli = EL1 + (EL2 - EL1) * i / Npts

                SptAtDepth = GetSPTatDepth(Eltop - Eli)

                If SptAtDepth >= 0 Then
                    AddN.Add(SptAtDepth)
                End If

            Next

            If AddN.Count = 0 Then Return -1
            Dim NmeanAve As Double

            For i = 0 To AddN.Count - 1
                NmeanAve += AddN(i)
            Next
            NmeanAve /= AddN.Count

            Return NmeanAve


        End Function

        ''' <summary>
        ''' Matches names in any case. An exact match returns the first such index. Otherwise, with
        ''' broad matching on, names starting with the search text become candidates, and among
        ''' several the one with the most points wins, the earliest on a tie. Searching 10 with 10A
        ''' (5 points) and 10B (8 points) returns 10B. No match, or an empty list, returns -1.
        ''' </summary>
        Public Shared Function ReturnIndexFromName(ByRef B As List(Of SPT_Record), ByRef NameToMatch As String, Optional LookForBroadMatch As Boolean = True) As Integer

            If B.Count = 0 Then Return -1
            For i = 0 To B.Count - 1
                If B(i).Name.ToLower = NameToMatch.ToLower Then Return i
            Next


            'check for broad match (10A maybe )
            If LookForBroadMatch Then
                Dim AddList As New List(Of Integer)
                For i = 0 To B.Count - 1
                    If B(i).Name.ToLower.StartsWith(NameToMatch.ToLower) Then
                        AddList.Add(i)
                    End If
                Next

                If AddList.Count > 0 Then
                    If AddList.Count = 1 Then Return AddList(0)
                    Dim IndexMax As Integer = AddList(0)
                    For i = 1 To AddList.Count - 1
                        If B(AddList(i)).DP.Count > B(IndexMax).DP.Count Then
                            IndexMax = AddList(i)
                        End If

                    Next
                    Return IndexMax

                End If
            End If

            Return -1


        End Function

        ''' <summary>
        ''' Create JSON - ready dictionary
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function CreateJSONDictionary() As Dictionary(Of String, Object)
            ' Builds a name-keyed dictionary for JSON output, with the date as yyyy-MM-dd and each
            ' point as its own dictionary. Any exception returns a dictionary holding only an
            ' Error entry with the message instead of throwing.
            Try
                Dim jsonResults As New Dictionary(Of String, Object)()
                jsonResults.Add("Name", Name)
                jsonResults.Add("MyDate", MyDate.ToString("yyyy-MM-dd"))
                jsonResults.Add("MyOperator", MyOperator)
                jsonResults.Add("MyCompany", MyCompany)
                jsonResults.Add("WaterEL", WaterEL)

                jsonResults.Add("nEfficiency", nEfficiency)
                jsonResults.Add("TopEL", TopEL)
                jsonResults.Add("IsTexasCone", IsTexasCone)
                jsonResults.Add("HammerType", HammerType)

                ' SPT Points
                Dim spaList As New List(Of Dictionary(Of String, Object))
                If DP IsNot Nothing Then
                    For Each spt As SPT_Point In DP
                        Dim spaDict As New Dictionary(Of String, Object)
                        spaDict.Add("Z", spt.Z)
                        spaDict.Add("SPT", spt.SPT)
                        spaDict.Add("SPT1", spt.SPT1)
                        spaDict.Add("SPT2", spt.SPT2)
                        spaDict.Add("SPT3", spt.SPT3)
                        spaDict.Add("RQD", spt.RQD)
                        spaDict.Add("REC", spt.REC)
                        spaList.Add(spaDict)
                    Next
                End If
                jsonResults.Add("DP", spaList)

                Return jsonResults

            Catch ex As Exception
                Return New Dictionary(Of String, Object)() From {{"Error", "Error generating JSON dictionary: " & ex.Message}}
            End Try
        End Function

    End Class

    ''' <summary>
    ''' A value type, so an assignment such as DP(i).Z = ... writes straight into the array element,
    ''' and copying a point copies all seven fields. SPT1 to SPT3 hold whole numbers, while SPT, RQD
    ''' and REC are Doubles.
    ''' </summary>
    Public Structure SPT_Point
        Dim Z As Double
        Dim SPT As Double
        Dim SPT1 As Integer
        Dim SPT2 As Integer
        Dim SPT3 As Integer
        Dim RQD As Double
        Dim REC As Double
    End Structure

End Module
