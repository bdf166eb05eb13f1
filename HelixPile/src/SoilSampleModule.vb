' Holds one test or sampling interval of a borehole log and turns it into display text and XML,
' and rescales it to another unit system. SoilSample keeps depths, sampler kind and blow counts in
' public fields whose defaults mark them as unset: -1 for counts and core percentages, 0 for
' distances. The shared helpers translate between short text codes, integer kinds and
' descriptions. An interval is saved with WriteToXML and restored by calling ReadFromXML on a
' fresh instance. ModifyUnits rescales distances in place, so calling it twice scales twice.
Imports System.Xml
Module SoilSampleModule
    ' Unset values as BoreholeSample keeps them: 0 for the distances, -1 for the core percentages.
    Private Const DefaultNoData_Double As Double = 0
    Private Const DefaultNoData_Integer As Integer = -1
    Public Class SoilSample
        Public Name As String
        Public DataBaseID As Integer = -1
        Public StartDepth As Double
        Public EndDepth As Double
        Public Type As Integer
        Public StartDistanceNoData As Double = DefaultNoData_Double
        Public EndDistanceNoData As Double
        ''' <summary>
        ''' Integer kinds stored in Type. Kinds 0 and 5 share the same descriptions, and both
        ''' describe functions return an empty string for any value outside 0 to 22.
        ''' </summary>
        Public Const SamplerKind0 As Integer = 0
        Public Const SamplerKind1 As Integer = 1
        Public Const SamplerKind2 As Integer = 2
        Public Const SamplerKind3 As Integer = 3
        Public Const SamplerKind4 As Integer = 4
        Public Const SamplerKind5 As Integer = 5
        Public Const SamplerKind6 As Integer = 6
        Public Const SamplerKind7 As Integer = 7
        Public Const SamplerKind8 As Integer = 8
        Public Const SamplerKind9 As Integer = 9
        Public Const SamplerKind10 As Integer = 10
        Public Const SamplerKind11 As Integer = 11
        Public Const SamplerKind12 As Integer = 12
        Public Const SamplerKind13 As Integer = 13
        Public Const SamplerKind14 As Integer = 14
        Public Const SamplerKind15 As Integer = 15
        Public Const SamplerKind16 As Integer = 16
        Public Const SamplerKind17 As Integer = 17
        Public Const SamplerKind18 As Integer = 18
        Public Const SamplerKind19 As Integer = 19
        Public Const SamplerKind20 As Integer = 20
        Public Const SamplerKind21 As Integer = 21
        Public Const SamplerKind22 As Integer = 22

        ''' <summary>
        ''' N1, N2 and N3 each stay at -1 until set. ReturnN1N2N3 treats any negative value as
        ''' absent and shows nothing at all when N1 is negative.
        ''' </summary>
        Public N1 As Integer = -1
        Public N2 As Integer = -1
        Public N3 As Integer = -1
        Public Sequence As Integer = -1
        Public NSPT As Integer = -1
        ''' <summary>
        ''' ReturnN1N2N3 treats any value not above 0 as unset, so a limit of exactly 0 is never
        ''' shown.
        ''' </summary>
        Public LimitDistanceSPT As Double = DefaultNoData_Double
        ''' <summary>
        ''' These are Doubles initialised from the integer -1 constant, so an unset value reads as
        ''' -1.0.
        ''' </summary>
        Public TCR As Double = DefaultNoData_Integer
        Public SCR As Double = DefaultNoData_Integer
        Public RQD As Double = DefaultNoData_Integer
        Public FI As Double = DefaultNoData_Integer
        ''' <summary>
        ''' Maps a kind to its short label, which ends in a period. tt is passed ByRef but never
        ''' assigned, so callers can pass their loop counters.
        ''' </summary>
        Public Shared Function ReturnSamplerQuickDescribe(ByRef tt As Integer) As String
            Select Case tt
                Case SamplerKind0
                    Return "—."
                Case SamplerKind1
                    Return "SPT."
                Case SamplerKind2
                    Return "CPT."
                Case SamplerKind3
                    Return "DCPT."
                Case SamplerKind4
                    Return "IDC."
                Case SamplerKind5
                    Return "—."
                Case SamplerKind6
                    Return "♦."
                Case SamplerKind7
                    Return "↑↓."
                Case SamplerKind8
                    Return "TAC."
                Case SamplerKind9
                    Return "DMT."
                Case SamplerKind10
                    Return "PMT."
                Case SamplerKind11
                    Return "UC."
                Case SamplerKind12
                    Return "UU."
                Case SamplerKind13
                    Return "CD."
                Case SamplerKind14
                    Return "CU."
                Case SamplerKind15
                    Return "DS."
                Case SamplerKind16
                    Return "Gđ."
                Case SamplerKind17
                    Return "Độ dốc."
                Case SamplerKind18
                    Return "TĐK."
                Case SamplerKind19
                    Return "Nước."
                Case SamplerKind20
                    Return "CB."
                Case SamplerKind21
                    Return "Đá."
                Case SamplerKind22
                    Return "Một số."
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Gives the long description for the same kinds as ReturnSamplerQuickDescribe. The table
        ''' builders pair the two by the same integer, so a new kind needs a case in both.
        ''' </summary>
        Public Shared Function ReturnSamplerFull(ByRef tt As Integer) As String
            Select Case tt
                Case SamplerKind0
                    Return "Không lấy mẫu"
                Case SamplerKind1
                    Return "Thí nghiệm SPT"
                Case SamplerKind2
                    Return "Thí nghiệm CPT"
                Case SamplerKind3
                    Return "Thí nghiệm DCPT"
                Case SamplerKind4
                    Return "Thí nghiệm IDC"
                Case SamplerKind5
                    Return "Không lấy mẫu"
                Case SamplerKind6
                    Return "Thí nghiệm nén ép KX"
                Case SamplerKind7
                    Return "Thí nghiệm nén dọc trục"
                Case SamplerKind8
                    Return "Thí nghiệm Gđ"
                Case SamplerKind9
                    Return "Thí nghiệm DMT"
                Case SamplerKind10
                    Return "Thí nghiệm PMT"
                Case SamplerKind11
                    Return "Nén chưa thoát nước"
                Case SamplerKind12
                    Return "Nén ba trục không cố kết - không thoát nước"
                Case SamplerKind13
                    Return "Nén ba trục cố kết - thoát nước"
                Case SamplerKind14
                    Return "Nén ba trục cố kết - không thoát nước"
                Case SamplerKind15
                    Return "Cắt phẳng"
                Case SamplerKind16
                    Return "Thí nghiệm góc dốc"
                Case SamplerKind17
                    Return "Thí nghiệm độ dốc"
                Case SamplerKind18
                    Return "Thí nghiệm tốc độ khoan"
                Case SamplerKind19
                    Return "Thí nghiệm nước"
                Case SamplerKind20
                    Return "Thí nghiệm camera"
                Case SamplerKind21
                    Return "Thí nghiệm đá"
                Case SamplerKind22
                    Return "Thí nghiệm một số chỉ tiêu"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' The code is trimmed and upper-cased before matching, so " spt " yields 1, while a
        ''' Nothing code throws on Trim. Unknown codes give -1. The codes "&gt;", "ĐĐ" and "ĐGK"
        ''' give 34, 32 and 33, which have no SamplerKind constant, so both describe functions
        ''' return an empty string for them.
        ''' </summary>
        Public Shared Function GetTypeFromSamplerCode(ByVal code As String) As Integer
            Dim s As String = code.Trim.ToUpper
            Select Case s
                Case "KM"
                    Return SamplerKind0
                Case "SPT"
                    Return SamplerKind1
                Case "CPT"
                    Return SamplerKind2
                Case "DCPT"
                    Return SamplerKind3
                Case "IDC"
                    Return SamplerKind4
                Case "—"
                    Return SamplerKind5
                Case "♦"
                    Return SamplerKind6
                Case "↑↓"
                    Return SamplerKind7
                Case "Gđ"
                    Return SamplerKind8
                Case "DMT"
                    Return SamplerKind9
                Case "PMT"
                    Return SamplerKind10
                Case "UC"
                    Return SamplerKind11
                Case "UU"
                    Return SamplerKind12
                Case "CD"
                    Return SamplerKind13
                Case "CU"
                    Return SamplerKind14
                Case "DS"
                    Return SamplerKind15
                Case ">"
                    Return 34
                Case "Nước"
                    Return SamplerKind19
                Case "CH"
                    Return SamplerKind21
                Case "ĐK"
                    Return SamplerKind18
                Case "PTC"
                    Return SamplerKind22
                Case "ĐĐ"
                    Return 32
                Case "ĐGK"
                    Return 33
                Case Else
                    Return -1
            End Select
        End Function
        ''' <summary>
        ''' Lists the 23 codes in the same order as the cases of GetTypeFromSamplerCode. A list
        ''' index is not the kind: "&gt;" sits at index 16 but maps to 34.
        ''' </summary>
        Public Shared Function GetAllSamplerCodes() As List(Of String)
            Return New List(Of String) From {"KM", "SPT", "CPT", "DCPT", "IDC", "—", "♦", "↑↓", "Gđ", "DMT", "PMT", "UC", "UU", "CD", "CU", "DS", ">", "Nước", "CH", "ĐK", "PTC", "ĐĐ", "ĐGK"}
        End Function
        ''' <summary>
        ''' Builds 69 entries for keys 0 to 68 inclusive. Keys 23 to 68 map to empty strings because
        ''' ReturnSamplerFull has no case for them, but the range still covers the kinds 32 to 34
        ''' that GetTypeFromSamplerCode can return.
        ''' </summary>
        Public Shared Function GetAllSamplerTypes() As Dictionary(Of Integer, String)
            Dim r As New Dictionary(Of Integer, String)
            Dim i As Integer = 0
            Do While i <= 68
                r.Add(i, ReturnSamplerFull(i))
                i += 1
            Loop
            Return r
        End Function
        ''' <summary>
        ''' Covers the same 0 to 68 range as GetAllSamplerTypes, with one row per integer.
        ''' </summary>
        Public Shared Function GetSamplerTypesAsDataTable() As DataTable
            Dim r As New DataTable
            r.Columns.Add("ID", GetType(Integer))
            r.Columns.Add("Мã lÊy mẫu", GetType(String))
            r.Columns.Add("Mô tả lấy mẫu", GetType(String))
            Dim i As Integer = 0
            Do While i <= 68
                ' The three array items fill the columns in the order they were added: ID, short
                ' label, full description.
                r.Rows.Add({i, ReturnSamplerQuickDescribe(i), ReturnSamplerFull(i)})
                i += 1
            Loop
            Return r
        End Function
        ''' <summary>
        ''' Joins the counts with hyphens and appends the limit distance to the last one. For N1=12,
        ''' N2=15, N3 unset and a limit of 10 with UnitSystem 1, r becomes {"12", "15;S=10(cm)"} and
        ''' the result is "12-15;S=10(cm)".
        ''' </summary>
        Public Function ReturnN1N2N3() As String
            Dim r As List(Of String) = New List(Of String)
            ' Without a first count the method returns Nothing even if N2 or N3 are set, so
            ' callers must handle a Nothing result.
            If N1 < 0 Then Return Nothing
            ' The Integer is converted to String implicitly when it is added to the list.
            r.Add(N1)
            If N2 >= 0 Then r.Add(N2)
            If N3 >= 0 Then r.Add(N3)
            ' The suffix attaches to whichever count is last, so with N2 and N3 unset it follows
            ' N1, as in "8;S=5(cm)".
            If LimitDistanceSPT > DefaultNoData_Double Then
                Dim un As String = "(cm)"
                ' A UnitSystem above 1 switches the suffix from "(cm)" to "\inch". The number
                ' itself is not converted here.
                If CountryLookup.Project3D.GeneralInfo.UnitSystem > 1 Then
                    un = "\inch"
                End If
                r(r.Count - 1) += ";S=" & LimitDistanceSPT & un
            End If
            ' r always holds at least N1 at this point, because the early return has already
            ' handled a negative N1.
            Dim out As String = r(0)
            If r.Count > 1 Then
                For i = 1 To r.Count - 1
                    out &= "-" & r(i)
                Next
            End If
            Return out
        End Function
        ''' <summary>
        ''' Copies field by field into a new instance, so a field added to the class needs a line
        ''' here as well as in both XML methods.
        ''' </summary>
        Public Function Clone() As SoilSample
            Dim y As New SoilSample
            y.Name = Name
            y.StartDepth = StartDepth
            y.EndDepth = EndDepth
            y.Type = Type
            y.StartDistanceNoData = StartDistanceNoData
            y.EndDistanceNoData = EndDistanceNoData
            y.N1 = N1
            y.N2 = N2
            y.N3 = N3
            y.Sequence = Sequence
            y.NSPT = NSPT
            y.LimitDistanceSPT = LimitDistanceSPT
            y.TCR = TCR
            y.SCR = SCR
            y.RQD = RQD
            y.FI = FI
            Return y
        End Function
        ''' <summary>
        ''' Writes one TestInterval element with one child per field, converting each numeric value
        ''' to text implicitly.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef id As String)
            w.WriteStartElement("TestInterval")
            w.WriteStartAttribute("id", id)
            w.WriteElementString("Name", Name)
            w.WriteElementString("StartDepth", StartDepth)
            w.WriteElementString("EndDepth", EndDepth)
            w.WriteElementString("Type", Type)
            w.WriteElementString("N1", N1)
            w.WriteElementString("N2", N2)
            w.WriteElementString("N3", N3)
            ' Sequence is stored under the element name VP, and ReadFromXML maps VP back to
            ' Sequence, so the two names must change together.
            w.WriteElementString("VP", Sequence)
            w.WriteElementString("NSPT", NSPT)
            w.WriteElementString("LimitDistanceSPT", LimitDistanceSPT)
            w.WriteElementString("StartDistanceNoData", StartDistanceNoData)
            w.WriteElementString("EndDistanceNoData", EndDistanceNoData)
            w.WriteElementString("TCR", TCR)
            w.WriteElementString("SCR", SCR)
            w.WriteElementString("RQD", RQD)
            w.WriteElementString("FI", FI)
            w.WriteEndElement() '—"TestInterval"
        End Sub
        ''' <summary>
        ''' Expects the child nodes of a TestInterval element, not the element itself. Names are
        ''' matched exactly and in any order, and unknown names are skipped. A missing element
        ''' leaves the field at its current value, which is the default on a fresh instance.
        ''' </summary>
        Public Sub ReadFromXML(ByRef w As XmlNodeList)
            For Each n As XmlNode In w
                Select Case n.LocalName
                    Case "Name"
                        Name = n.InnerText
                    Case "StartDepth"
                        ' InnerText is converted implicitly to the field's numeric type, so text
                        ' that is not a number throws an InvalidCastException partway through the
                        ' loop. Fields read before the failure keep their new values.
                        StartDepth = n.InnerText
                    Case "EndDepth"
                        EndDepth = n.InnerText
                    Case "Type"
                        Type = n.InnerText
                    Case "N1"
                        N1 = n.InnerText
                    Case "N2"
                        N2 = n.InnerText
                    Case "N3"
                        N3 = n.InnerText
                    Case "VP"
                        Sequence = n.InnerText
                    Case "NSPT"
                        NSPT = n.InnerText
                    Case "LimitDistanceSPT"
                        LimitDistanceSPT = n.InnerText
                    Case "StartDistanceNoData"
                        StartDistanceNoData = n.InnerText
                    Case "EndDistanceNoData"
                        EndDistanceNoData = n.InnerText
                    Case "TCR"
                        TCR = n.InnerText
                    Case "SCR"
                        SCR = n.InnerText
                    Case "RQD"
                        RQD = n.InnerText
                    Case "FI"
                        FI = n.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Multiplies the four depth and distance fields by u.L and LimitDistanceSPT by u.Dx.
        ''' Counts and core percentages are left as they are. Unset distances of 0 stay 0, but the
        ''' scaling is in place, so a second call scales again.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            StartDepth *= u.L
            EndDepth *= u.L
            EndDistanceNoData *= u.L
            StartDistanceNoData *= u.L
            LimitDistanceSPT *= u.Dx
            ' Rounding comes after scaling, so u.h and u.j set the number of decimal digits of the
            ' converted values. LimitDistanceSPT uses u.j while the other distances use u.h.
            If DoRound Then
                StartDepth = Math.Round(StartDepth, u.h)
                EndDepth = Math.Round(EndDepth, u.h)
                EndDistanceNoData = Math.Round(EndDistanceNoData, u.h)
                StartDistanceNoData = Math.Round(StartDistanceNoData, u.h)
                LimitDistanceSPT = Math.Round(LimitDistanceSPT, u.j)
            End If
        End Sub
    End Class
End Module
