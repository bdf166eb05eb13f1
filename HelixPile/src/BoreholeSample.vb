' Holds one borehole sample: its depth interval, sampler type code, blow counts and core quality
' values. Shared lookups turn an integer sampler type into a short code or a full description,
' turn a code back into a type, and build a list, dictionary or DataTable covering all 23 types.
' The bulk builders loop from 0 to Type_Unknown, so they depend on the type constants staying
' contiguous with Type_Unknown as the highest. Instance methods format the blow counts for
' display, copy a sample, write it to XML and read it back under the same element names, and
' rescale its lengths.
Imports System.Xml
Imports System.Data

Module MOD_BoreholeSample

    Public Class BoreHoleSample
        Public Name As String
        ''' <summary>
        ''' Starts at -1, and neither Clone nor WriteToXML carries it, so a clone or a sample read
        ''' from XML keeps -1 unless the caller sets it.
        ''' </summary>
        Public DataBaseID As Integer = -1
        Public StartDepth As Double
        Public EndDepth As Double
        Public Type As Integer
        ''' <summary>
        ''' These two no-data distances are lengths, so ModifyUnits scales and rounds them together
        ''' with StartDepth and EndDepth.
        ''' </summary>
        Public StartDistanceNoData As Double = 0
        Public EndDistanceNoData As Double
        ''' <summary>
        ''' Standard Penetration Sampler
        ''' </summary>
        Public Const Type_DriveBarrel = 0
        ''' <summary>
        ''' Core Sampler
        ''' </summary>
        Public Const Type_CoreSample = 1
        ''' <summary>
        ''' Auger Sampler
        ''' </summary>
        Public Const Type_Auger = 2
        ''' <summary>
        ''' Percusion Sampler
        ''' </summary>
        Public Const Type_Percussion = 3
        ''' <summary>
        ''' Standard Penetration Test: 2 OD sampler w/ 140 lb @ 30 in
        ''' </summary>
        Public Const Type_SPT = 4
        ''' <summary>
        ''' Shelby Tube
        ''' </summary>
        Public Const Type_ShelbyTube = 5
        ''' <summary>
        ''' Pitcher Barrel
        ''' </summary>
        Public Const Type_PT = 6
        ''' <summary>
        ''' Sprague & Henwood
        ''' </summary>
        Public Const Type_SH = 7
        ''' <summary>
        ''' Core Barrel
        ''' </summary>
        Public Const Type_C = 8
        ''' <summary>
        ''' California: 2.5 OD sampler w/ 140 lb @ 30 in
        ''' </summary>
        Public Const Type_CA = 9
        ''' <summary>
        ''' Dames Moore Sampler
        ''' </summary>
        Public Const Type_DamesMoore = 10
        ''' <summary>
        ''' Osterberg
        ''' </summary>
        Public Const Type_Osterberg = 11
        ''' <summary>
        ''' Alaska: 3 OD sampler w/ 340 lb @ 30 in
        ''' </summary>
        Public Const Type_Alaska = 12
        ''' <summary>
        ''' Becker Penetration Test (Closed-End)
        ''' </summary>
        Public Const Type_BeckerClosed = 13
        ''' <summary>
        ''' Becker Penetration Test (Open-End)
        ''' </summary>
        Public Const Type_BeckerOpen = 14
        ''' <summary>
        ''' Burmeister: 3.625 OD sampler w/ 250 lb @ 20 in
        ''' </summary>
        Public Const Type_Burmeister = 15
        ''' <summary>
        ''' Dames & Moore (3 or 3.25 OD) w/ 140 lb @ 30 in
        ''' </summary>
        Public Const Type_DamesMoore140 = 16
        ''' <summary>
        ''' Dames & Moore (3 or 3.25 OD) w/ 300 lb @ 20 in
        ''' </summary>
        Public Const Type_DamesMoore300 = 17
        ''' <summary>
        ''' Dames & Moore (3 or 3.25 OD) w/ other
        ''' </summary>
        Public Const Type_DamesMooreOther = 18
        ''' <summary>
        ''' Piston
        ''' </summary>
        Public Const Type_Piston = 19
        ''' <summary>
        ''' Sonic Core
        ''' </summary>
        Public Const Type_Sonic = 20
        ''' <summary>
        ''' Texas Cone Penetrometer
        ''' </summary>
        Public Const Type_TexasCone = 21
        ''' <summary>
        ''' Unknown Sampler
        ''' </summary>
        Public Const Type_Unknown = 22

        ''' <summary>
        ''' Blow counts start at -1, which ReturnN1N2N3 reads as "no value". N1 below zero means no
        ''' blow counts are shown at all.
        ''' </summary>
        Public N1 As Integer = -1
        Public N2 As Integer = -1
        Public N3 As Integer = -1
        Public N4 As Integer = -1
        Public NSPT As Integer = -1
        ''' <summary>
        ''' A value of 0 means no limit distance; any positive value is appended to the last blow
        ''' count that ReturnN1N2N3 shows.
        ''' </summary>
        Public LimitDistanceSPT As Double = 0
        ''' <summary>
        ''' These core values also start at -1, but they are only copied, written and read here and
        ''' are never scaled by ModifyUnits.
        ''' </summary>
        Public TCR As Double = -1
        Public SCR As Double = -1
        Public RQD As Double = -1
        Public FI As Double = -1

        ''' <summary>
        ''' Maps a type constant to its short code, for example 4 gives "SPT". Any value outside 0
        ''' to 22 gives an empty string. TYP is passed ByRef but never changed. Some codes are mixed
        ''' case, such as "Bpclo" and "Dmoth", and GetTypeFromSamplerCode upper-cases its input, so
        ''' each code still maps back to its type.
        ''' </summary>
        Public Shared Function ReturnSamplerQuickDescribe(ByRef TYP As Integer) As String
            Select Case TYP
                Case BoreHoleSample.Type_DriveBarrel
                    Return "DB"
                Case BoreHoleSample.Type_CoreSample
                    Return "CS"
                Case BoreHoleSample.Type_Auger
                    Return "HA"
                Case BoreHoleSample.Type_Percussion
                    Return "PR"
                Case BoreHoleSample.Type_SPT
                    Return "SPT"
                Case BoreHoleSample.Type_ShelbyTube
                    Return "SHELB"
                Case BoreHoleSample.Type_PT
                    Return "PITCH"
                Case BoreHoleSample.Type_SH
                    Return "S&H"
                Case BoreHoleSample.Type_C
                    Return "CO"
                Case BoreHoleSample.Type_CA
                    Return "CA"
                Case BoreHoleSample.Type_DamesMoore
                    Return "DM"
                Case BoreHoleSample.Type_Osterberg
                    Return "OST"
                Case BoreHoleSample.Type_Alaska
                    Return "AK"
                Case BoreHoleSample.Type_BeckerClosed
                    Return "Bpclo"
                Case BoreHoleSample.Type_BeckerOpen
                    Return "Bpopn"
                Case BoreHoleSample.Type_Burmeister
                    Return "BUR"
                Case BoreHoleSample.Type_DamesMoore140
                    Return "DM140"
                Case BoreHoleSample.Type_DamesMoore300
                    Return "DM300"
                Case BoreHoleSample.Type_DamesMooreOther
                    Return "Dmoth"
                Case BoreHoleSample.Type_Piston
                    Return "PIST"
                Case BoreHoleSample.Type_Sonic
                    Return "SONIC"
                Case BoreHoleSample.Type_TexasCone
                    Return "TEX"
                Case BoreHoleSample.Type_Unknown
                    Return "UNK"
                Case Else
                    Return ""
            End Select
        End Function


        ''' <summary>
        ''' Gives the long description for a type constant, or an empty string for any other value.
        ''' GetAllSamplerTypes and GetSamplerTypesAsDataTable take their descriptions from here.
        ''' </summary>
        Public Shared Function ReturnSamplerFull(ByRef TYP As Integer) As String
            Select Case TYP
                Case BoreHoleSample.Type_DriveBarrel
                    Return "Drive barrel"
                Case BoreHoleSample.Type_CoreSample
                    Return "Core sample"
                Case BoreHoleSample.Type_Auger
                    Return "Auger"
                Case BoreHoleSample.Type_Percussion
                    Return "Percusion"
                Case BoreHoleSample.Type_SPT
                    Return "Standard Penetration Test: 2 OD sampler w/ 140 lb @ 30"
                Case BoreHoleSample.Type_ShelbyTube
                    Return "Shelby Tube"
                Case BoreHoleSample.Type_PT
                    Return "Pitcher Barrel"
                Case BoreHoleSample.Type_SH
                    Return "Sprague & Henwood"
                Case BoreHoleSample.Type_C
                    Return "Core barrel"
                Case BoreHoleSample.Type_CA
                    Return "California: 2.5 OD sampler w/140 lb @ 30 "
                Case BoreHoleSample.Type_DamesMoore
                    Return "Dames Moore sampler"
                Case BoreHoleSample.Type_Osterberg
                    Return "Osterberg sampler"
                Case BoreHoleSample.Type_Alaska
                    Return "Alaska: 3 OD sampler w/ 340 lb @ 30"
                Case BoreHoleSample.Type_BeckerClosed
                    Return "Becker Penetration Test (Closed-End)"
                Case BoreHoleSample.Type_BeckerOpen
                    Return "Becker Penetration Test (Open-End)"
                Case BoreHoleSample.Type_Burmeister
                    Return "Burmeister: 3.625 OD sampler w/ 250 lb @ 20"
                Case BoreHoleSample.Type_DamesMoore140
                    Return "Dames & Moore (3 or 3.25 OD) w/ 140 lb @ 30 inch"
                Case BoreHoleSample.Type_DamesMoore300
                    Return "Dames & Moore (3 or 3.25 OD) w/ 300 lb @ 20 inch"
                Case BoreHoleSample.Type_DamesMooreOther
                    Return "Dames & Moore (3 or 3.25 OD) w/ other"
                Case BoreHoleSample.Type_Piston
                    Return "Piston"
                Case BoreHoleSample.Type_Sonic
                    Return "Sonic Core"
                Case BoreHoleSample.Type_TexasCone
                    Return "Texas Cone Penetrometer"
                Case BoreHoleSample.Type_Unknown
                    Return "Unknown"
                Case Else
                    Return ""
            End Select
        End Function
        ''' <summary>
        ''' Maps a sampler code (e.g., "DB", "SPT") to its corresponding integer Type constant.
        ''' Returns -1 if the code is not found.
        ''' </summary>
        Public Shared Function GetTypeFromSamplerCode(samplerCode As String) As Integer
            ' Normaliza o código (remove espaços e ignora maiúsculas/minúsculas)
            Dim code As String = samplerCode.Trim().ToUpper()

            ' The input is trimmed and upper-cased before matching, so " spt " gives 4 and "Bpclo"
            ' from ReturnSamplerQuickDescribe gives 13. samplerCode must not be Nothing, because
            ' Trim is called on it directly.
            Select Case code
                Case "DB" : Return BoreHoleSample.Type_DriveBarrel
                Case "CS" : Return BoreHoleSample.Type_CoreSample
                Case "HA" : Return BoreHoleSample.Type_Auger
                Case "PR" : Return BoreHoleSample.Type_Percussion
                Case "SPT" : Return BoreHoleSample.Type_SPT
                Case "SHELB" : Return BoreHoleSample.Type_ShelbyTube
                Case "PITCH" : Return BoreHoleSample.Type_PT
                Case "S&H" : Return BoreHoleSample.Type_SH
                Case "CO" : Return BoreHoleSample.Type_C
                Case "CA" : Return BoreHoleSample.Type_CA
                Case "DM" : Return BoreHoleSample.Type_DamesMoore
                Case "OST" : Return BoreHoleSample.Type_Osterberg
                Case "AK" : Return BoreHoleSample.Type_Alaska
                Case "BPCLO" : Return BoreHoleSample.Type_BeckerClosed
                Case "BPOPN" : Return BoreHoleSample.Type_BeckerOpen
                Case "BUR" : Return BoreHoleSample.Type_Burmeister
                Case "DM140" : Return BoreHoleSample.Type_DamesMoore140
                Case "DM300" : Return BoreHoleSample.Type_DamesMoore300
                Case "DMOTH" : Return BoreHoleSample.Type_DamesMooreOther
                Case "PIST" : Return BoreHoleSample.Type_Piston
                Case "SONIC" : Return BoreHoleSample.Type_Sonic
                Case "TEX" : Return BoreHoleSample.Type_TexasCone
                Case "UNK" : Return BoreHoleSample.Type_Unknown
                Case Else : Return -1 ' Código não reconhecido
            End Select
        End Function
        ''' <summary>
        ''' Returns a list of all standard sampler codes (e.g., "DB", "SPT", etc.).
        ''' </summary>
        Public Shared Function GetAllSamplerCodes() As List(Of String)
            ' The codes are in type order, so a code's index in the list equals its type value:
            ' index 0 is "DB" and index 22 is "UNK". They use the same mixed case as
            ' ReturnSamplerQuickDescribe.
            Return New List(Of String) From {"DB", "CS", "HA", "PR", "SPT", "SHELB", "PITCH", "S&H", "CO", "CA",
                                             "DM", "OST", "AK", "Bpclo", "Bpopn", "BUR", "DM140", "DM300", "Dmoth",
                                             "PIST", "SONIC", "TEX", "UNK"}
        End Function
        ''' <summary>
        ''' Returns a dictionary mapping all Type constants to their full descriptions.
        ''' Useful for populating ComboBoxes or dropdown lists.
        ''' </summary>
        Public Shared Function GetAllSamplerTypes() As Dictionary(Of Integer, String)
            Dim types As New Dictionary(Of Integer, String)

            ' Produces 23 entries, keys 0 through 22. A constant given a value above Type_Unknown
            ' would be left out, and a gap in the numbering would add an entry with an empty
            ' description.
            For t As Integer = 0 To BoreHoleSample.Type_Unknown
                types.Add(t, ReturnSamplerFull(t))
            Next

            Return types
        End Function
        ''' <summary>
        ''' Returns a DataTable with columns: Type (int), Code (string), Description (string).
        ''' Useful for GridView or database operations.
        ''' </summary>
        Public Shared Function GetSamplerTypesAsDataTable() As DataTable
            ' Each row holds the type value, its short code and its description, taken from the
            ' same two lookups, so the grid matches what the lookups return.
            Dim dt As New DataTable()
            dt.Columns.Add("Type", GetType(Integer))
            dt.Columns.Add("Code", GetType(String))
            dt.Columns.Add("Description", GetType(String))

            ' Adds one row for each type from 0 to Type_Unknown, which gives 23 rows.
            For t As Integer = 0 To BoreHoleSample.Type_Unknown
                dt.Rows.Add(t, ReturnSamplerQuickDescribe(t), ReturnSamplerFull(t))
            Next

            Return dt
        End Function
        ''' <summary>
        ''' Builds a multi-line blow-count label. It returns Nothing when N1 is negative. Otherwise
        ''' it starts with N1 and adds N2 and N3 only when each is zero or more, checked separately.
        ''' N4 is never shown. The integers are converted to text as they are added to the string
        ''' list.
        ''' </summary>
        Function ReturnN1N2N3() As String
            Dim vv As List(Of String) = New List(Of String)
            If N1 < 0 Then Return Nothing
            vv.Add(N1)
            If N2 >= 0 Then vv.Add(N2)
            If N3 >= 0 Then vv.Add(N3)
            ' The limit is attached to whichever entry ended up last. With N1=12, N2=25, N3=50,
            ' LimitDistanceSPT=4 and a unit system of 1 or less, the last line becomes 50/4
            ' followed by a double-quote inch mark.
            If LimitDistanceSPT > 0 Then
                Dim s As String = """"
                ' The inch mark is the default; it changes to "cm" only when
                ' Project3D.GeneralInfo.UnitSystem is greater than 1.
                If MOD_3D_Project.Project3D.GeneralInfo.UnitSystem > 1 Then s = "cm"
                vv(vv.Count - 1) = vv(vv.Count - 1) & "/" & LimitDistanceSPT & s
            End If
            ' The entries are joined with CRLF, so the example above gives "12", "25" and "50/4"
            ' plus the unit on three lines. A single entry is returned on its own.
            Dim v As String = vv(0)
            If vv.Count > 1 Then
                For k As Integer = 1 To vv.Count - 1
                    v = v & vbCrLf & vv(k)
                Next
            End If

            Return v
        End Function
        ''' <summary>
        ''' Copies every field except DataBaseID, which stays at -1 in the copy. All copied fields
        ''' are numbers or strings, so changing the copy does not change the original.
        ''' </summary>
        Function Clone() As BoreHoleSample
            Dim b As BoreHoleSample = New BoreHoleSample
            b.Name = Me.Name
            b.StartDepth = Me.StartDepth
            b.EndDepth = Me.EndDepth
            b.Type = Me.Type
            b.StartDistanceNoData = Me.StartDistanceNoData
            b.EndDistanceNoData = Me.EndDistanceNoData
            b.N1 = Me.N1
            b.N2 = Me.N2
            b.N3 = Me.N3
            b.N4 = Me.N4
            b.NSPT = Me.NSPT
            b.LimitDistanceSPT = Me.LimitDistanceSPT
            b.TCR = Me.TCR
            b.SCR = Me.SCR
            b.RQD = Me.RQD
            b.FI = Me.FI
            Return b
        End Function

        ''' <summary>
        ''' Writes a BoreholeSample element with one child element per field, using the same names
        ''' that ReadFromXML matches. The numeric fields are converted to strings implicitly when
        ''' passed to WriteElementString. DataBaseID is not written.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter, ByRef id As String)
            w.WriteStartElement("BoreholeSample")
            w.WriteStartAttribute("ID", id)
            ' The order of the child elements does not matter for reading, because ReadFromXML
            ' matches each node by name.
            w.WriteElementString("Name", Name)
            w.WriteElementString("StartDepth", StartDepth)
            w.WriteElementString("EndDepth", EndDepth)
            w.WriteElementString("Type", Type)
            w.WriteElementString("N1", N1)
            w.WriteElementString("N2", N2)
            w.WriteElementString("N3", N3)
            w.WriteElementString("N4", N4)
            w.WriteElementString("NSPT", NSPT)

            w.WriteElementString("LimitDistanceSPT", LimitDistanceSPT)
            w.WriteElementString("StartDistanceNoData", StartDistanceNoData)
            w.WriteElementString("EndDistanceNoData", EndDistanceNoData)
            w.WriteElementString("TCR", TCR)
            w.WriteElementString("SCR", SCR)
            w.WriteElementString("RQD", RQD)
            w.WriteElementString("FI", FI)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Expects the child nodes of a BoreholeSample element. Each node is matched by LocalName,
        ''' and unrecognised names are skipped. A field with no matching node keeps its current
        ''' value, such as -1 for blow counts on a new sample.
        ''' </summary>
        Sub ReadFromXML(ByRef w As XmlNodeList)
            For Each cp As XmlNode In w
                Select Case cp.LocalName
                    Case "Name"
                        Me.Name = cp.InnerText
                    Case "StartDepth"
                        ' InnerText is converted implicitly to the field's numeric type. Text that
                        ' does not parse as a number makes the conversion throw, and fields read
                        ' before that point have already been set.
                        Me.StartDepth = cp.InnerText
                    Case "EndDepth"
                        Me.EndDepth = cp.InnerText
                    Case "Type"
                        Me.Type = cp.InnerText
                    Case "N1"
                        N1 = cp.InnerText
                    Case "N2"
                        N2 = cp.InnerText
                    Case "N3"
                        N3 = cp.InnerText
                    Case "N4"
                        N4 = cp.InnerText
                    Case "NSPT"
                        NSPT = cp.InnerText
                    Case "LimitDistanceSPT"
                        LimitDistanceSPT = cp.InnerText
                    Case "StartDistanceNoData"
                        StartDistanceNoData = cp.InnerText
                    Case "EndDistanceNoData"
                        EndDistanceNoData = cp.InnerText
                    Case "TCR"
                        TCR = cp.InnerText
                    Case "SCR"
                        SCR = cp.InnerText
                    Case "RQD"
                        RQD = cp.InnerText
                    Case "FI"
                        FI = cp.InnerText
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Rescales all five length fields in place. Depths and no-data distances are multiplied by
        ''' u.L, and the SPT limit by u.Dx. Each call multiplies again, so calling it twice
        ''' compounds the factor. Blow counts, TCR, SCR, RQD and FI stay unchanged.
        ''' </summary>
        Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            StartDepth *= u.L
            EndDepth *= u.L
            EndDistanceNoData *= u.L
            StartDistanceNoData *= u.L
            LimitDistanceSPT *= u.Dx 'spt limit is distance, not coordinate!
            ' Rounding happens after scaling. For example, StartDepth 10 with u.L 0.3048 becomes
            ' 3.048, and with u.h equal to 2 it rounds to 3.05. The SPT limit is rounded to u.j
            ' decimal places instead.
            If DoRound Then
                StartDepth = Math.Round(StartDepth, u.h)
                EndDepth = Math.Round(EndDepth, u.h)
                EndDistanceNoData = Math.Round(EndDistanceNoData, u.h)
                StartDistanceNoData = Math.Round(StartDistanceNoData, u.h)
                LimitDistanceSPT = Math.Round(LimitDistanceSPT, u.j) 'spt limit is distance, not coordinate!
            End If
        End Sub

    End Class

End Module
