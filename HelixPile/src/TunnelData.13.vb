' Stores tunnel settings as XML and reads them back, converts their lengths between unit systems,
' and keeps per-stage records in step when construction stages are inserted or deleted. Each class
' writes its fields as child elements of one named element that carries an ID attribute. It reads
' them back by matching each child node's local name, so a field whose element is absent keeps its
' current value. FireOption entries live in a plain list handled by shared helpers, while LineLoad
' hands its per-stage data to a LineLoads.LineLoad object. Unit changes multiply lengths by the
' conversion's L factor and can then round them to u.h decimals.
Partial Module TunnelData
    #Region "TunnelFillerSettings"


    Partial Public Class FillerSettings
        Public Const FromCrownLevel As Integer = 0
        Public Const FromInvertLevel As Integer = 1


        ''' <summary>
        ''' Writes one GENNAME element with the ID attribute and closes it, so repeated calls
        ''' produce sibling elements. Values pass through CStr, which formats numbers with the
        ''' current culture, so the CDbl, CInt and CBool calls in ReadXML must run under the same
        ''' culture to parse them back.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TunnelFillerSettings")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 58400), ID)


            w.WriteElementString(TextDecoder.Decode("", 61494), CStr(IsTwoStage))
            w.WriteElementString(TextDecoder.Decode("", 57833), CStr(PositionDefinition))
            w.WriteElementString(TextDecoder.Decode("", 60769), CStr(HTOTAL))
            w.WriteElementString(TextDecoder.Decode("", 58335), CStr(H2))
            w.WriteElementString(TextDecoder.Decode("", 60220), CStr(RTOP))
            w.WriteElementString(TextDecoder.Decode("", 59553), CStr(Z))
            w.WriteElementString(TextDecoder.Decode("", 59849), CStr(ConcMatIndex1))
            w.WriteElementString(TextDecoder.Decode("", 60770), CStr(ConcMatIndex2))
            w.WriteElementString(TextDecoder.Decode("", 59421), CStr(BaseOpeningType))
            w.WriteElementString(TextDecoder.Decode("", 61131), CStr(BaseOpenH))
            w.WriteElementString(TextDecoder.Decode("", 63367), CStr(BaseOpenW))
            w.WriteElementString(TextDecoder.Decode("", 60719), CStr(RotationDEG))

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Expects the child nodes of a single written element. Names that match no case are
        ''' ignored, and a malformed value makes the conversion throw InvalidCastException, leaving
        ''' any fields read before it already changed.
        ''' </summary>
        Public Sub ReadXML(ByRef a As System.Xml.XmlNodeList)
            For Each x As Xml.XmlNode In a
                Dim xName As String = x.LocalName
                Select Case xName
                    Case TextDecoder.Decode("", 57347)
                        IsTwoStage = CBool(x.InnerText)
                    Case TextDecoder.Decode("", 62988)
                        PositionDefinition = CInt(x.InnerText)
                    Case TextDecoder.Decode("", 59579)
                        HTOTAL = CDbl(x.InnerText)
                    Case TextDecoder.Decode("", 61320)
                        H2 = CDbl(x.InnerText)
                    Case TextDecoder.Decode("", 62398)
                        RTOP = CDbl(x.InnerText)
                    Case TextDecoder.Decode("", 63157)
                        Z = CDbl(x.InnerText)
                    Case TextDecoder.Decode("", 58680)
                        ConcMatIndex1 = CInt(x.InnerText)
                    Case TextDecoder.Decode("", 61690)
                        ConcMatIndex2 = CInt(x.InnerText)
                    Case TextDecoder.Decode("", 62121)
                        BaseOpeningType = CInt(x.InnerText)
                    Case TextDecoder.Decode("", 63278)
                        BaseOpenH = CDbl(x.InnerText)
                    Case TextDecoder.Decode("", 61774)
                        BaseOpenW = CDbl(x.InnerText)
                    Case TextDecoder.Decode("", 62433)
                        RotationDEG = CDbl(x.InnerText)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Only the six length fields are scaled; the flags, the position code, the material and
        ''' opening-type indices and RotationDEG keep their values. For example, a length of 2.5
        ''' with u.L of 1000 becomes 2500.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)

            H2 *= u.L
            HTOTAL *= u.L
            RTOP *= u.L
            Z *= u.L
            BaseOpenH *= u.L
            BaseOpenW *= u.L
            ' Rounding runs only after every field has been scaled, so each value is rounded once,
            ' in the target units.
            If DoRound Then
                H2 = Math.Round(H2, u.h)
                HTOTAL = Math.Round(HTOTAL, u.h)

                RTOP = Math.Round(RTOP, u.h)
                Z = Math.Round(Z, u.h)
                BaseOpenH = Math.Round(BaseOpenH, u.h)
                BaseOpenW = Math.Round(BaseOpenW, u.h)
            End If
        End Sub

    End Class

    #End Region

    ''' <summary>
    ''' One per-stage entry holding an activity flag and a factor; Factor starts from a resource
    ''' value rather than zero, so a newly created or partly read entry still has that default.
    ''' </summary>
    Public Class FireOption
        Public StageNumber As Integer
        Public IsActive As Boolean
        Public Factor As Double = BinaryResources.GetDouble(802)
        ''' <summary>
        ''' Returns a new object with all three fields copied, so changing the copy leaves the
        ''' original list entry untouched.
        ''' </summary>
        Public Function Clone() As FireOption
            Dim a As New FireOption
            a.StageNumber = StageNumber
            a.IsActive = IsActive
            a.Factor = Factor
            Return a

        End Function
        ''' <summary>
        ''' The entries are written in list order inside element d, which carries attribute c. The
        ''' counter i starts at -1, grows by BinaryResources.GetInt(0) on each pass, and is passed
        ''' to a String parameter, so VB converts it to text in a temporary and the ByRef call
        ''' cannot change i.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef a As Xml.XmlWriter, ByRef b As List(Of FireOption), ByRef c As String, Optional ByVal d As String = "TunnelFireOptionsList")
            a.WriteStartElement(d)
            a.WriteAttributeString(TextDecoder.Decode("", 61335), c)
            Dim i As Integer = -1
            For Each B1 As FireOption In b
                i += BinaryResources.GetInt(0)
                B1.WriteToXML(a, i, TextDecoder.Decode("", 62109))
            Next
            a.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Clears b first, so afterwards the list holds only what the XML contains. Only children
        ''' with the entry name become entries, and each starts as a new FireOption, so any missing
        ''' field keeps the constructor default.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef a As Xml.XmlNodeList, ByRef b As List(Of FireOption))
            b.Clear()

            For Each x As Xml.XmlNode In a
                Dim xName As String = x.LocalName
                Select Case xName
                    Case TextDecoder.Decode("", 63509)
                        Dim ba As New FireOption
                        ba.ReadXML(x.ChildNodes)
                        b.Add(ba)
                End Select
            Next
        End Sub
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "TunnelFireOptions")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 59319), ID)
            w.WriteElementString(TextDecoder.Decode("", 61117), CStr(StageNumber))
            w.WriteElementString(TextDecoder.Decode("", 61874), CStr(IsActive))
            w.WriteElementString(TextDecoder.Decode("", 59251), CStr(Factor))


            w.WriteEndElement()
        End Sub

        Public Sub ReadXML(ByRef a As System.Xml.XmlNodeList)
            For Each x As Xml.XmlNode In a
                Dim xName As String = x.LocalName
                Select Case xName
                    Case TextDecoder.Decode("", 62763)
                        StageNumber = CInt(x.InnerText)
                    Case TextDecoder.Decode("", 63509)
                        IsActive = CBool(x.InnerText)
                    Case TextDecoder.Decode("", 62608)
                        Factor = CDbl(x.InnerText)
                End Select
            Next
        End Sub

        Public Shared Function ReturnLastPropertiesAtStage(ByRef a As Integer, ByRef b As List(Of FireOption)) As FireOption
            ' An empty list returns Nothing before any scan is done.
            If b.Count = 0 Then
                Return Nothing
            End If

            Dim i As Integer = -1
            Dim selid As Integer = -1 'index of b
            Dim selstage As Integer = -1
            For Each B1 As FireOption In b

                i += BinaryResources.GetInt(0)
                If If(B1.StageNumber > a, 1, 0) = BinaryResources.GetInt(1) And If(B1.StageNumber < selstage, 1, 0) = BinaryResources.GetInt(1) Then
                    selstage = B1.StageNumber
                    selid = i
                End If
            Next
            ' If the scan selected no index, the caller gets Nothing rather than an entry.
            If selid >= BinaryResources.GetInt(1) Then
                Return b(selid)
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Entries numbered above a are moved up by BinaryResources.GetInt(0), and those at or
        ''' below a keep their numbers. A list that is Nothing is skipped without error.
        ''' </summary>
        Public Shared Sub InsertStage(ByRef a As Integer, ByRef b As List(Of FireOption))
            If b IsNot Nothing Then
                For Each v As FireOption In b
                    If v.StageNumber > a Then
                        v.StageNumber += BinaryResources.GetInt(0)
                    End If
                Next
            End If
        End Sub


        ''' <summary>
        ''' Makes three backward passes. The first removes the entries for stage a, the second
        ''' lowers every higher stage number by one, and the third removes entries whose number
        ''' falls below BinaryResources.GetInt(1). Walking from the end keeps the remaining indexes
        ''' valid after RemoveAt. Unlike InsertStage, b must not be Nothing, because b.Count would
        ''' throw.
        ''' </summary>
        Public Shared Sub DeleteStage(ByRef a As Integer, ByRef b As List(Of FireOption))

            For i As Integer = b.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                If b(i).StageNumber = a Then b.RemoveAt(i)
            Next
            For i As Integer = b.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                If b(i).StageNumber > a Then
                    b(i).StageNumber -= 1
                End If
            Next

            For i As Integer = b.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                If b(i).StageNumber < BinaryResources.GetInt(1) Then
                    b.RemoveAt(i)
                End If
            Next
        End Sub
    End Class

    ''' <summary>
    ''' A load that can be switched on, with a magnitude, a weight and staged settings held in a
    ''' LineLoads.LineLoad object created with each instance.
    ''' </summary>
    Public Class LineLoad
        Public IsEnabled As Boolean
        Public Magnitude As Double = BinaryResources.GetDouble(8)
        Public Stages As LineLoads.LineLoad = New LineLoads.LineLoad()
        Public IsRounded As Boolean = BinaryResources.GetInt(0) <> 0
        Public Weight As Double = BinaryResources.GetDouble(9)
        Public Sub New()
        End Sub
        ''' <summary>
        ''' When a equals BinaryResources.GetInt(0), Weight takes a different resource default; any
        ''' other value gives the same state as the parameterless constructor.
        ''' </summary>
        Public Sub New(ByVal a As Integer)
            If a = BinaryResources.GetInt(0) Then
                Me.Weight = BinaryResources.GetDouble(43)
            End If
        End Sub


        ''' <summary>
        ''' Stage data is handled by calling Copy on this instance's Stages, with the clone's Stages
        ''' as the first argument. The scalar fields are assigned directly.
        ''' </summary>
        Public Function Clone() As LineLoad
            Dim a As New LineLoad
            a.IsEnabled = IsEnabled
            Stages.Copy(a.Stages, BinaryResources.GetInt(1) <> 0)
            a.Weight = Weight
            a.Magnitude = Magnitude
            Return a

        End Function
        ''' <summary>
        ''' The staged data is written as a nested child element before this element closes, and
        ''' ReadXML finds it by name and passes its children to Stages.ReadXML.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "TunnelInternalLoad")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 59949), ID)

            w.WriteElementString(TextDecoder.Decode("", 63468), CStr(IsEnabled))
            w.WriteElementString(TextDecoder.Decode("", 58468), CStr(Magnitude))
            w.WriteElementString(TextDecoder.Decode("", 57794), CStr(Weight))
            Stages.WriteToXML(w, TextDecoder.Decode("", 57700))

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Same matching as the other readers: absent elements leave fields unchanged and bad
        ''' values throw from the conversion.
        ''' </summary>
        Public Sub ReadXML(ByRef a As System.Xml.XmlNodeList)
            For Each x As Xml.XmlNode In a
                Dim xName As String = x.LocalName
                Select Case xName
                    Case TextDecoder.Decode("", 57868)
                        IsEnabled = CBool(x.InnerText)
                    Case TextDecoder.Decode("", 58374)
                        Weight = CDbl(x.InnerText)
                    Case TextDecoder.Decode("", 58137)
                        Magnitude = CDbl(x.InnerText)
                    Case TextDecoder.Decode("", 60093)
                        Stages.ReadXML(x.ChildNodes)
                End Select
            Next
        End Sub

#Region "actions at stages"
        Public Sub AddStage()
            Stages.AddStage()

        End Sub
        ''' <summary>
        ''' Resizes the staged arrays to a stages through SummaryTableBuilder.RedimLineLoad instead
        ''' of changing them here.
        ''' </summary>
        Public Sub ResetStages(ByRef a As Integer)
            SummaryTableBuilder.RedimLineLoad(Stages, a)
        End Sub
        Public Sub DeleteStage(ByRef a As Integer)
            ' The stage count given to Delete_Stage is the upper bound of dimension
            ' BinaryResources.GetInt(1) of Stages.IsActive, read before the deletion.
            Dim n_stages_after_add As Integer = Stages.IsActive.GetUpperBound(BinaryResources.GetInt(1))
            Stages.Delete_Stage(a, n_stages_after_add)
        End Sub
        Public Sub InsertStage(ByRef a As Integer)
            ' The arrays grow first, so the loop below has a free last slot to shift data into.
            Stages.AddStage()
            Dim n_stage_before_add As Integer = Stages.IsActive.GetUpperBound(BinaryResources.GetInt(1))
            ' Copies each stage from the one before it, working from the new last index down to
            ' just past a. The top-down order matters because each source slot is read before it
            ' is overwritten.
            For i As Integer = n_stage_before_add To a + BinaryResources.GetInt(0) Step -1
                Stages.CopyStage(i - BinaryResources.GetInt(0), i)
            Next
        End Sub

#End Region
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByVal DoRound As Boolean)


            ' Weight and Magnitude are scaled by u.L, and the staged values are converted by
            ' UnitConversions.ModifyUnits_LineLoads with the same rounding flag.
            Me.Weight *= u.L
            Me.Magnitude *= u.L

            UnitConversions.ModifyUnits_LineLoads(Me.Stages, u, DoRound, Nothing)


            ' The two scalars are rounded only after scaling, to u.h decimals, matching the
            ' rounding used in FillerSettings.
            If DoRound Then
                Me.Weight = System.Math.Round(Me.Weight, u.h)
                Me.Magnitude = System.Math.Round(Me.Magnitude, u.h)

            End If

        End Sub

    End Class

End Module
