''' <summary>
''' Holds named deformation cases, each with a code, a description, a free-text label and a list of
''' deformation modes that carry a critical strain value plus an exponent and a factor. SetDefaults
''' fills a list with ten preset cases built by the LoadPreset routines, which take their numbers
''' from BinaryResources. Cases can be copied, turned into comma- and newline-delimited text and
''' rebuilt from it, or written to and read from XML. The list-level routines hand off to the
''' per-case ones, and those hand off to the per-mode ones. Get_eCritical and ReturnMinEcrit reduce
''' a chosen case to the smallest critical strain among its modes.
''' </summary>
Module DeformationData
    ''' <summary>
    ''' Module-wide case list; none of the routines below refer to it, and each works on whatever
    ''' list it is handed.
    ''' </summary>
    Public Cases As New List(Of DeformationCase)

    ''' <summary>
    ''' One deformation mode. Mode is a slot number that also indexes ModeNames, and eCrit is the
    ''' value ReturnMinEcrit compares. Being a Structure, a mode is copied on assignment and when it
    ''' is added to a list.
    ''' </summary>
    Public Structure DeformationMode
        Public Mode As Integer
        Public Describe As String
        Public eCrit As Double
        Public StrainExponent As Double
        Public StrainFactor As Double
    End Structure

    ''' <summary>
    ''' New creates an empty Modes list. The LoadPreset routines append to it without clearing it,
    ''' so calling one on a case that already has modes adds more modes.
    ''' </summary>
    Public Class DeformationCase
        Public Code As Integer
        Public Describe As String
        Public Label As String

        Public Modes As List(Of DeformationMode)

        ''' <summary>
        ''' Slot values are stored in DeformationMode.Mode and used as indexes into ModeNames, whose
        ''' eight entries cover Slot0 through Slot7.
        ''' </summary>
        Public Const Slot0 As Integer = 0
        Public Const Slot1 As Integer = 1
        Public Const Slot2 As Integer = 2
        Public Const Slot3 As Integer = 3
        Public Const Slot4 As Integer = 4
        Public Const Slot5 As Integer = 5
        Public Const Slot6 As Integer = 6
        Public Const Slot7 As Integer = 7

        ''' <summary>
        ''' Level values become a case's Code. SetDefaults builds the presets in Level0 to Level9
        ''' order, so in a default list each case's index equals its Code.
        ''' </summary>
        Public Const Level0 As Integer = 0
        Public Const Level1 As Integer = 1
        Public Const Level2 As Integer = 2
        Public Const Level3 As Integer = 3
        Public Const Level4 As Integer = 4
        Public Const Level5 As Integer = 5
        Public Const Level6 As Integer = 6
        Public Const Level7 As Integer = 7
        Public Const Level8 As Integer = 8
        Public Const Level9 As Integer = 9

        ''' <summary>
        ''' A mode's Describe is looked up here by its Mode, so it follows the slot rather than the
        ''' case. For example, preset 5 uses Slot4, so its mode gets entry 4, not the case's own
        ''' name. The text and XML readers restore Describe from the stored text without using this
        ''' table.
        ''' </summary>
        Public Shared ModeNames As String() = New String() {
            "Personalizzato", 'Custom
            "Schema trilineare BOS",
            "Scatolare",
            "C_a_istantanei",
            "C_a_tempi_lunghi",
            "C_a_Triangolare_Invertito",
            "C_a_Trapezio",
            "Trilineare_C_a_parte_superiore"}

        Public Sub New()
            Modes = New List(Of DeformationMode)
        End Sub

        ''' <summary>
        ''' Rebuilds Li from scratch with ten presets, each in its own new instance so their Modes
        ''' lists stay separate. It neither reads nor changes the instance it is called on. Li is
        ''' cleared first, so anything already in it is lost.
        ''' </summary>
        Public Sub SetDefaults(ByRef Li As List(Of DeformationCase))
            Li.Clear()

            Dim gc As New DeformationCase
            gc.LoadPreset0()
            Li.Add(gc)
            gc = New DeformationCase
            gc.LoadPreset1()
            Li.Add(gc)
            gc = New DeformationCase
            gc.LoadPreset2()
            Li.Add(gc)
            gc = New DeformationCase
            gc.LoadPreset3()
            Li.Add(gc)

            gc = New DeformationCase
            gc.LoadPreset4()
            Li.Add(gc)
            gc = New DeformationCase
            gc.LoadPreset5()
            Li.Add(gc)
            gc = New DeformationCase
            gc.LoadPreset6()
            Li.Add(gc)
            gc = New DeformationCase
            gc.LoadPreset7()
            Li.Add(gc)

            gc = New DeformationCase
            gc.LoadPreset8()
            Li.Add(gc)
            gc = New DeformationCase
            gc.LoadPreset9()
            Li.Add(gc)
        End Sub

        ''' <summary>
        ''' Custom preset with an empty Label and one Slot0 mode whose eCrit, exponent and factor
        ''' are all the same resource value.
        ''' </summary>
        Public Sub LoadPreset0()
            Code = Level0
            Describe = "Personalizzato"
            Label = ""

            Dim ps As DeformationMode
            ps.Mode = Slot0
            ps.eCrit = BinaryResources.GetDouble(454)
            ps.StrainExponent = ps.eCrit
            ps.StrainFactor = ps.eCrit

            ps.Describe = ModeNames(ps.Mode)
            Modes.Add(ps)

        End Sub

        ''' <summary>
        ''' The only preset with two modes, Slot1 then Slot2; ReturnMinEcrit on this case returns
        ''' the smaller of their two eCrit values.
        ''' </summary>
        Public Sub LoadPreset1()
            Code = Level1
            Describe = "Schema Trilineare BOS"
            Label = "This schema models the BOS of buildings, trilinearly using only 2 parameters"

            Dim ps As DeformationMode
            ps.Mode = Slot1
            ps.eCrit = BinaryResources.GetDouble(240)
            ps.StrainExponent = BinaryResources.GetDouble(3209)

            ps.StrainFactor = BinaryResources.GetDouble(3210)

            ps.Describe = ModeNames(ps.Mode)
            Modes.Add(ps)


            Dim pl As DeformationMode
            pl.Mode = Slot2
            pl.eCrit = BinaryResources.GetDouble(3211)
            pl.StrainExponent = BinaryResources.GetDouble(3196)
            pl.StrainFactor = BinaryResources.GetDouble(3212)

            pl.Describe = ModeNames(pl.Mode)
            Modes.Add(pl)

        End Sub

        Public Sub LoadPreset2()
            Code = Level2
            Describe = "Scatolare"
            Label = "This building has a reinforced concrete boxed structural model globally."
            Dim ps As DeformationMode
            ps.Mode = Slot0
            ps.eCrit = BinaryResources.GetDouble(3213)
            ps.StrainExponent = BinaryResources.GetDouble(3214)
            ps.StrainFactor = BinaryResources.GetDouble(3215)

            ps.Describe = ModeNames(ps.Mode)
            Modes.Add(ps)
        End Sub

        ''' <summary>
        ''' Like preset 0, this has one Slot0 mode whose three numbers all equal one resource value.
        ''' </summary>
        Public Sub LoadPreset3()
            Code = Level3
            Describe = "C_a_istantanei"
            Label = "This building has a reinforced concrete boxed structural model globally."
            Dim ps As DeformationMode
            ps.Mode = Slot0
            ps.eCrit = BinaryResources.GetDouble(3216)
            ps.StrainExponent = ps.eCrit
            ps.StrainFactor = ps.eCrit

            ps.Describe = ModeNames(ps.Mode)
            Modes.Add(ps)

        End Sub
        ''' <summary>
        ''' Presets 4 to 8 all use Slot4, so their modes share ModeNames entry 4 as their
        ''' description while the case Describe values differ.
        ''' </summary>
        Public Sub LoadPreset4()
            Code = Level4
            Describe = "C_a_tempi_lunghi"
            Label = "This building has a reinforced concrete boxed structural model globally."
            Dim ps As DeformationMode
            ps.Mode = Slot4
            ps.eCrit = BinaryResources.GetDouble(241)
            ps.StrainExponent = BinaryResources.GetDouble(1853)
            ps.StrainFactor = BinaryResources.GetDouble(3217)

            ps.Describe = ModeNames(ps.Mode)
            Modes.Add(ps)

        End Sub

        Public Sub LoadPreset5()
            Code = Level5
            Describe = "C_a_Triangolare_Invertito"
            Label = "This building has a reinforced concrete boxed structural model globally."
            Dim ps As DeformationMode
            ps.Mode = Slot4
            ps.eCrit = BinaryResources.GetDouble(3218)
            ps.StrainExponent = BinaryResources.GetDouble(2914)
            ps.StrainFactor = BinaryResources.GetDouble(3219)

            ps.Describe = ModeNames(ps.Mode)
            Modes.Add(ps)

        End Sub

        ''' <summary>
        ''' All three numbers come from the same resource index, as in preset 8.
        ''' </summary>
        Public Sub LoadPreset6()
            Code = Level6
            Describe = "C_a_Trapezio"
            Label = "This building has a reinforced concrete boxed structural model globally."
            Dim ps As DeformationMode
            ps.Mode = Slot4
            ps.eCrit = BinaryResources.GetDouble(240)
            ps.StrainExponent = BinaryResources.GetDouble(240)
            ps.StrainFactor = BinaryResources.GetDouble(240)

            ps.Describe = ModeNames(ps.Mode)
            Modes.Add(ps)

        End Sub

        Public Sub LoadPreset7()
            Code = Level7
            Describe = "Trilineare_C_a_parte_superiore"
            Label = "This building has a reinforced concrete boxed structural model globally."
            Dim ps As DeformationMode
            ps.Mode = Slot4
            ps.eCrit = BinaryResources.GetDouble(1845)
            ps.StrainExponent = BinaryResources.GetDouble(240)
            ps.StrainFactor = BinaryResources.GetDouble(679)

            ps.Describe = ModeNames(ps.Mode)
            Modes.Add(ps)

        End Sub

        Public Sub LoadPreset8()
            Code = Level8
            Describe = "SDOF_BOS"
            Label = "This building has a reinforced concrete boxed structural model globally."
            Dim ps As DeformationMode
            ps.Mode = Slot4
            ps.eCrit = BinaryResources.GetDouble(240)
            ps.StrainExponent = BinaryResources.GetDouble(240)
            ps.StrainFactor = BinaryResources.GetDouble(240)

            ps.Describe = ModeNames(ps.Mode)
            Modes.Add(ps)

        End Sub


        ''' <summary>
        ''' The only preset that uses Slot6.
        ''' </summary>
        Public Sub LoadPreset9()
            Code = Level9
            Describe = "C_a_Paracadute"

            Label = "This building has a reinforced concrete boxed structural model globally."
            Dim ps As DeformationMode
            ps.Mode = Slot6
            ps.eCrit = BinaryResources.GetDouble(818)
            ps.StrainExponent = BinaryResources.GetDouble(1842)
            ps.StrainFactor = BinaryResources.GetDouble(3220)

            ps.Describe = ModeNames(ps.Mode)
            Modes.Add(ps)

        End Sub


        ''' <summary>
        ''' C is ByRef, so when the caller passes Nothing, a new case is created and handed back
        ''' through that variable. Modes is cleared and refilled from Me.Modes. Because
        ''' DeformationMode is a Structure, the target holds its own values, and later changes to
        ''' either list leave the other alone.
        ''' </summary>
        Public Sub CopyTo(ByRef C As DeformationCase)
            If C Is Nothing Then C = New DeformationCase

            C.Code = Me.Code
            C.Describe = Me.Describe

            C.Label = Me.Label

            C.Modes.Clear()
            C.Modes.AddRange(Me.Modes)

        End Sub

        ''' <summary>
        ''' Writes the count minus one, then each case's text in order, then a closing brace. For
        ''' three cases the text begins with "2"; an empty list gives "-1" followed only by the
        ''' brace.
        ''' </summary>
        Public Function ToString(ByRef newline As String, ByRef num_of_lines As Double, ByRef mdd As List(Of DeformationCase)) As String
            Dim s As String = ""
            Dim cou As Integer = mdd.Count - 1
            s = s + CStr(cou) + ""

            If cou >= 0 Then
                For i As Integer = 0 To cou
                    s = s + mdd(i).ToString(newline, num_of_lines)
                Next
            End If

            s = s + "         }"

            Return s
        End Function

        ''' <summary>
        ''' Writes Describe and a comma, Label and a newline, then Code and a comma, and Modes.Count
        ''' minus one and a comma. For each mode it then writes Describe, eCrit, StrainFactor and
        ''' StrainExponent, each followed by a newline, and Mode followed by a comma. The
        ''' single-case FromString reads these fields back in the same order with the same
        ''' delimiters.
        ''' </summary>
        Public Function ToString(ByRef newline As String, ByRef num_of_lines As Double) As String
            ' The empty Describe is replaced on the object itself, not only in the output, so
            ' calling ToString changes the case.
            If Describe = "" Then Describe = "Customized"

            Dim s As String = Describe + ","
            s = s + Label + newline
            s = s + CStr(Code) + ","

            ' Writing Count - 1 lets the reader loop 0 To ni: two modes give "1," and two reads,
            ' while no modes give "-1," and none.
            Dim cou As Integer = Modes.Count - 1
            s = s + CStr(cou) + ","
            If cou >= 0 Then
                For i As Integer = 0 To cou
                    s = s + Modes(i).Describe + newline _
                        + CStr(Modes(i).eCrit) + newline _
                        + CStr(Modes(i).StrainFactor) + newline _
                        + CStr(Modes(i).StrainExponent) + newline _
                        + CStr(Modes(i).Mode) + ","
                Next

            End If

            Return s
        End Function

        ''' <summary>
        ''' The first comma-delimited field is read and its result discarded, and the next field is
        ''' taken as the highest case index. Li is cleared, and ni + 1 cases are parsed one after
        ''' another using the shared position n. One more comma-delimited field is read at the end.
        ''' Because n is ByRef, the caller's position reflects everything consumed here.
        ''' </summary>
        Public Sub FromString(ByRef s As String, ByRef newline As String, ByRef num_of_lines As Double, ByRef n As Integer, ByRef Li As List(Of DeformationCase))
            Dim ni As Integer

            UnitConversions.GetTextToCharNew(s, n, ","c)
            ni = CInt(UnitConversions.GetTextToCharNew(s, n, ","c))
            Li.Clear()
            If ni >= 0 Then
                For i As Integer = 0 To ni
                    Dim iLast As New DeformationCase
                    iLast.FromString(s, newline, num_of_lines, n)
                    Li.Add(iLast)
                Next

            End If
            UnitConversions.GetTextToCharNew(s, n, ","c)
        End Sub
        ''' <summary>
        ''' iPos is shared by reference across every GetTextToCharNew call, and each call is given
        ''' the delimiter that ToString writes after that field. The fields must therefore appear in
        ''' exactly the order ToString produces.
        ''' </summary>
        Public Sub FromString(ByRef sa As String, ByRef newline As String, ByRef num_of_lines As Double, ByRef iPos As Integer)

            Describe = UnitConversions.GetTextToCharNew(sa, iPos, ","c)

            Label = UnitConversions.GetTextToCharNew(sa, iPos, newline)

            ' CInt and CDbl here follow the current culture, as CStr does in ToString, so numbers
            ' read back as written only under the same culture settings. Text that is not numeric
            ' makes these conversions throw.
            Code = CInt(UnitConversions.GetTextToCharNew(sa, iPos, ","c))

            Dim ni As Integer
            ni = CInt(UnitConversions.GetTextToCharNew(sa, iPos, ","c))
            ' Modes is cleared before reading, whereas Describe, Label and Code are simply
            ' overwritten.
            Modes.Clear()
            If ni >= 0 Then
                For i As Integer = 0 To ni
                    Dim iLast As DeformationMode
                    iLast.Describe = UnitConversions.GetTextToCharNew(sa, iPos, newline)
                    iLast.eCrit = CDbl(UnitConversions.GetTextToCharNew(sa, iPos, newline))
                    iLast.StrainFactor = CDbl(UnitConversions.GetTextToCharNew(sa, iPos, newline))
                    iLast.StrainExponent = CDbl(UnitConversions.GetTextToCharNew(sa, iPos, newline))

                    iLast.Mode = CInt(UnitConversions.GetTextToCharNew(sa, iPos, ","c))
                    Modes.Add(iLast)
                Next
            End If

        End Sub

#Region " Read_XML  "
        ''' <summary>
        ''' Starts from the first mode and keeps the smaller value at each step, so modes with eCrit
        ''' 3 and 2 give 2. An empty Modes list makes Modes(0) throw.
        ''' </summary>
        Public Function ReturnMinEcrit() As Double
            Dim eCrit As Double = Modes(0).eCrit
            For i As Integer = 0 To Modes.Count - 1
                eCrit = Math.Min(eCrit, Modes(i).eCrit)
            Next

            Return eCrit
        End Function

        ''' <summary>
        ''' Writes one GENNAME element with ID "DeformationCases", holding each case as an
        ''' "ArrayOf_DeformationModeBuilding" element whose ID is its zero-based position. The
        ''' Integer n is converted to String to fit WriteToXML's ID parameter.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef MyList As List(Of DeformationCase))
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", "DeformationCases")
            Dim n As Integer = -1
            For Each p As DeformationCase In MyList
                n += 1
                p.WriteToXML(wn, "ArrayOf_DeformationModeBuilding", n)
            Next
            wn.WriteEndElement()
        End Sub

        ''' <summary>
        ''' MyList is cleared, then only child elements named "ArrayOf_DeformationModeBuilding"
        ''' become cases; other nodes are skipped. Modes inside a case use the same element name,
        ''' and nesting keeps the two apart: this routine sees cases, and ReadXML sees modes.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef sr As Xml.XmlNodeList, ByRef MyList As List(Of DeformationCase))

            MyList.Clear()
            For Each x As Xml.XmlNode In sr
                Select Case x.LocalName
                    Case "ArrayOf_DeformationModeBuilding"
                        Dim NewP As New DeformationCase

                        NewP.ReadXML(x.ChildNodes)

                        MyList.Add(NewP)

                End Select
            Next
        End Sub
#End Region

        ''' <summary>
        ''' Code is written under "omt" and Label under "userNotes", the names ReadXML looks for.
        ''' The modes follow as numbered child elements.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("omt", CStr(Code))
            wn.WriteElementString("Describe", Describe)
            wn.WriteElementString("userNotes", Label)
            Dim n As Integer = -1
            For Each p As DeformationMode In Modes
                n += 1
                WriteDeformationModeBuildingToXML(wn, "ArrayOf_DeformationModeBuilding", n, p)
            Next
            wn.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Children may come in any order. Only Modes is cleared, so Code, Describe and Label keep
        ''' their earlier values if their elements are missing.
        ''' </summary>
        Public Sub ReadXML(ByRef sr As Xml.XmlNodeList)

            Modes.Clear()
            For Each x As Xml.XmlNode In sr
                Select Case x.LocalName
                    Case "omt"
                        Code = CInt(x.InnerText)

                    Case "Describe"
                        Describe = x.InnerText
                    Case "userNotes"
                        Label = x.InnerText

                    Case "ArrayOf_DeformationModeBuilding"
                        Dim NewP As New DeformationMode
                        ReadDeformationModeBuildingXML(x.ChildNodes, NewP)
                        Modes.Add(NewP)
                End Select
            Next


        End Sub

        ''' <summary>
        ''' StrainExponent is stored as "inp_topRCR" and StrainFactor as "inp_botRCR".
        ''' ReadDeformationModeBuildingXML uses the same pairing, so renaming a tag on only one side
        ''' would leave that field unread.
        ''' </summary>
        Public Shared Sub WriteDeformationModeBuildingToXML(ByRef wn As Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String, ByRef i As DeformationMode)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("Mode", CStr(i.Mode))
            wn.WriteElementString("Describe", i.Describe)
            wn.WriteElementString("eCrit", CStr(i.eCrit))

            wn.WriteElementString("inp_topRCR", CStr(i.StrainExponent))

            wn.WriteElementString("inp_botRCR", CStr(i.StrainFactor))


            wn.WriteEndElement()
        End Sub


        ''' <summary>
        ''' i is ByRef because DeformationMode is a Structure: the fields are set on the caller's
        ''' variable, whereas ByVal would fill a copy that is thrown away. Elements missing from sr
        ''' leave those fields at the values the caller passed in.
        ''' </summary>
        Public Shared Sub ReadDeformationModeBuildingXML(ByRef sr As Xml.XmlNodeList, ByRef i As DeformationMode)
            For Each x As Xml.XmlNode In sr
                Select Case x.LocalName
                    Case "Mode"
                        i.Mode = CInt(x.InnerText)
                    Case "Describe"
                        i.Describe = x.InnerText
                    Case "eCrit"
                        i.eCrit = CDbl(x.InnerText)


                    Case "inp_topRCR"
                        i.StrainExponent = CDbl(x.InnerText)
                    Case "inp_botRCR"
                        i.StrainFactor = CDbl(x.InnerText)
                End Select
            Next


        End Sub

        ''' <summary>
        ''' Returns 10000000 when caseIndex is negative, and otherwise the smallest eCrit of the
        ''' chosen case. An index past the end is clamped to the last case, and because caseIndex is
        ''' ByRef, the caller's variable changes too: with ten cases, 12 becomes 9. An empty list
        ''' with a non-negative index makes li(-1) throw.
        ''' </summary>
        Public Shared Function Get_eCritical(ByRef li As List(Of DeformationCase), ByRef caseIndex As Integer) As Double
            Dim r1 As Double = 10000000
            If caseIndex >= 0 Then
                caseIndex = Math.Min(caseIndex, li.Count - 1)
                r1 = li(caseIndex).ReturnMinEcrit
            End If

            Return r1

        End Function

    End Class
End Module
