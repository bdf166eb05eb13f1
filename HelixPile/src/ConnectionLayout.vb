Partial Module ConnectionLayout

    Public IsPrecheckPassed As Boolean = True

    Partial Public Class SteelConnection

        'Counter for default connection tags
        Public Shared TagCounter As Integer = -1

        Public NAME As String   'the name of the connection
        Public TAG As String

        'Get a default connection tag (iterative, not linked to the currently loaded connections)
        Public Shared Function GetNextTag() As String
            ' Shared across every instance and starts at -1, so the first call after a reset
            ' returns "CONN0", the next "CONN1", and so on; readXMLString resets it and then
            ' restores it from NextTagNumber.
            TagCounter = TagCounter + 1
            Return "CONN" & TagCounter
        End Function

        Public SECTION_TAG As String 'the tag of the steel section used for the connection
        Public WeldDesignation As Integer

        Public STRUT_TAG As String
        Public STRUT_TAG_TYPE As Integer
        Public Const SideNormal As Integer = 0
        Public Const DefaultCount As Integer = 1
        Public WALER_TAG As String
        Public SectionModulus As Double
        Public WebsAreNormal As Boolean
        ''' <summary>
        ''' StiffenerWeld, BaseWeld, BasePlateWeld and ConnectorWeld all start from the same
        ''' resource value; the constructor taking projectInfo may override all of these except
        ''' StiffenerWeld.
        ''' </summary>
        Public StiffenerWeld As Double = BinaryResources.GetDouble(491)
        Public BaseWeld As Double = BinaryResources.GetDouble(491)

        Public AngHOR As Double
        Public AngVER As Double
        Public Label As String = ""

        Public BasePlateWeld As Double = BinaryResources.GetDouble(491)
        ''' <summary>
        ''' Base plate welds are matched to a side through their SideIndex by
        ''' ReturnMatchingBasePlateWeld; ModifyUnits converts them along with the connection.
        ''' </summary>
        Public BasePlateWelds As New List(Of Global.HelixPile.SteelConnection.Weld)

        Public StrutWeld As Double
        ''' <summary>
        ''' Strut welds, one expected per side index: ReturnMatchingWeld returns the first weld with
        ''' that side, AddOrAdjustMatchingWeld adds or updates them, and ReturnWeldLength sums their
        ''' lengths.
        ''' </summary>
        Public StrutWelds As New List(Of Global.HelixPile.SteelConnection.Weld)
        Public Stiffeners As New List(Of Global.HelixPile.SteelConnection.StiffenerPlate)

        Public Catalog As New PathDetection.PathShape

        ''THE COMPONENT CONNECTING THE STRUT TO THE WALER
        Public ConnectionBeamType As Integer
        Public Const StageZeroIndex As Integer = 0
        Public Const TypeStubbed As Integer = 1
        Public Const StageTwoIndex As Integer = 2
        Public Const MaxCount As Integer = 3
        ''' <summary>
        ''' Read by ReturnStubConnectorDescription when ConnectionBeamType is 1, 2 or 3, and
        ''' converted through SteelBeamXml.ModifyUnits_SteelBeam.
        ''' </summary>
        Public Beam As SteelBeamXml.SteelBeamSection

        ''' <summary>
        ''' Stub_L and Stub_C are scaled by U.D in ModifyUnits and rounded there to U.i decimals
        ''' when rounding is requested.
        ''' </summary>
        Public Stub_L As Double
        Public Stub_C As Double
        Public ConnectorWeld As Double = BinaryResources.GetDouble(491)
        Public ConnectorWelds As New List(Of Global.HelixPile.SteelConnection.Weld)

        'the results for each side of the section
        Public RES As New List(Of SteelConnectionModule.SteelConnectionDeepResults)

        ''Detailing - result values

        Public StiffenersRequired As Boolean
        Public WeldStressMax As Double
        Public WeldStressRatioMax As Double
        Public StiffenerCheckMax As Double
        Public StiffenersOK As Boolean
        Public ConnectorWeldStressCheckMax As Double
        Public ConnectorAxialShearStressCheckMax As Double
        Public ConnectorAxialMemberStressCheckMax As Double

        Public CoverPlateTag As String
        Public ConsiderMoment As Boolean = False

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Only when projectInfo.UnitSystem is above 1 is one weld size, projectInfo.Scale times a
        ''' resource value, written into StiffenerCheckMax, BaseWeld, ConnectorWeld and
        ''' BasePlateWeld; otherwise the field defaults stay. A tag is drawn from the shared counter
        ''' only when CreateTag is set, so the plain call leaves TAG as Nothing.
        ''' </summary>
        Public Sub New(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, Optional CreateTag As Boolean = False)
            If projectInfo.UnitSystem > 1 Then
                Dim WeldSize As Double = projectInfo.Scale * BinaryResources.GetDouble(241)
                StiffenerCheckMax = WeldSize
                BaseWeld = WeldSize
                ConnectorWeld = WeldSize
                BasePlateWeld = WeldSize
            End If
            If CreateTag Then
                TAG = GetNextTag()
            End If
        End Sub

        ''' <summary>
        ''' Builds a new connection field by field; the weld and stiffener lists are filled through
        ''' their own CloneList helpers, not by assigning the source lists. TAG is carried over only
        ''' when ReassigTag is True, otherwise the copy has no tag. Fields not assigned here, such
        ''' as Label, StrutWeld, RES and the connector check maxima, keep the defaults of a new
        ''' instance.
        ''' </summary>
        Public Function Clone(Optional ByVal ReassigTag As Boolean = True) As SteelConnection
            Dim C As New SteelConnection
            C.NAME = Me.NAME
            If ReassigTag Then C.TAG = Me.TAG
            C.SECTION_TAG = Me.SECTION_TAG
            C.WeldDesignation = Me.WeldDesignation
            C.STRUT_TAG = Me.STRUT_TAG
            C.WALER_TAG = Me.WALER_TAG
            C.STRUT_TAG_TYPE = Me.STRUT_TAG_TYPE
            C.WebsAreNormal = Me.WebsAreNormal
            C.StiffenerWeld = Me.StiffenerWeld
            C.BaseWeld = Me.BaseWeld
            C.SectionModulus = Me.SectionModulus
            C.AngHOR = Me.AngHOR
            C.AngVER = Me.AngVER
            C.BasePlateWeld = Me.BasePlateWeld
            C.BasePlateWelds.AddRange(Global.HelixPile.SteelConnection.Weld.CloneList(Me.BasePlateWelds))
            C.StrutWelds.AddRange(Global.HelixPile.SteelConnection.Weld.CloneList(Me.StrutWelds))
            C.ConnectorWelds.AddRange(Global.HelixPile.SteelConnection.Weld.CloneList(Me.ConnectorWelds))
            C.Stiffeners.AddRange(Global.HelixPile.SteelConnection.StiffenerPlate.CloneList(Me.Stiffeners))
            C.ConnectionBeamType = Me.ConnectionBeamType
            C.Beam = Me.Beam
            C.Stub_C = Me.Stub_C
            C.Stub_L = Me.Stub_L
            C.StiffenersRequired = Me.StiffenersRequired
            C.WeldStressMax = Me.WeldStressMax
            C.WeldStressRatioMax = Me.WeldStressRatioMax
            C.StiffenersOK = Me.StiffenersOK
            C.CoverPlateTag = Me.CoverPlateTag
            C.ConnectorWeld = Me.ConnectorWeld
            C.ConsiderMoment = Me.ConsiderMoment
            Return C

        End Function

        ''' <summary>
        ''' Returns a new list in the same order, each element produced by Clone(True) so tags are
        ''' kept; an empty input gives an empty list.
        ''' </summary>
        Public Shared Function CloneList(ByRef list As List(Of SteelConnection)) As List(Of SteelConnection)
            Dim ClonedList As New List(Of SteelConnection)
            For Each Item In list
                ClonedList.Add(Item.Clone(True))
            Next
            Return ClonedList
        End Function

        ''' <summary>
        ''' Copies weld, stiffener and stub connector properties to another connection of the same topology and weld length settings.
        ''' </summary>
        Public Sub CopyProperties(ByRef destConnection As SteelConnection)
            destConnection.WeldDesignation = Me.WeldDesignation
            destConnection.WebsAreNormal = Me.WebsAreNormal
            destConnection.StiffenerWeld = Me.StiffenerWeld
            destConnection.BaseWeld = Me.BaseWeld
            destConnection.CoverPlateTag = Me.CoverPlateTag
            destConnection.BasePlateWeld = Me.BasePlateWeld
            ' Each destination weld list is cleared before refilling, so destination welds are
            ' replaced rather than merged with the source's.
            destConnection.BasePlateWelds.Clear()
            destConnection.BasePlateWelds.AddRange(Global.HelixPile.SteelConnection.Weld.CloneList(Me.BasePlateWelds))
            destConnection.StrutWelds.Clear()
            destConnection.StrutWelds.AddRange(Global.HelixPile.SteelConnection.Weld.CloneList(Me.StrutWelds))
            destConnection.ConnectorWelds.Clear()
            destConnection.ConnectorWelds.AddRange(Global.HelixPile.SteelConnection.Weld.CloneList(Me.ConnectorWelds))
            destConnection.ConnectorWeld = Me.ConnectorWeld
            ' Only the thickness of the source's first stiffener is pushed onto every existing
            ' destination stiffener; the number of destination stiffeners never changes, and
            ' nothing happens when the source has none.
            If Me.Stiffeners.Count > 0 Then
                For Each St In destConnection.Stiffeners
                    St.T = Me.Stiffeners(0).T
                Next
            End If
            destConnection.ConnectionBeamType = Me.ConnectionBeamType
            destConnection.Beam = Me.Beam
            destConnection.Stub_C = Me.Stub_C
            destConnection.Stub_L = Me.Stub_L
            destConnection.ConsiderMoment = Me.ConsiderMoment
        End Sub

        ''' <summary>
        ''' Scales stored quantities in place: SectionModulus by U.L and the weld and stub
        ''' dimensions by U.D. Calling it twice applies the factor twice. DoRound controls rounding
        ''' only of the stubs and the beam; base plate welds, strut welds and stiffeners are always
        ''' passed True.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            SectionModulus = SectionModulus * U.L
            StiffenerWeld = StiffenerWeld * U.D
            BaseWeld = BaseWeld * U.D
            BasePlateWeld = BasePlateWeld * U.D
            ConnectorWeld = ConnectorWeld * U.D
            Stub_C = Stub_C * U.D
            Stub_L = Stub_L * U.D

            If DoRound Then
                Stub_C = Math.Round(Stub_C, U.i)
                Stub_L = Math.Round(Stub_L, U.i)
            End If


            For Each b In BasePlateWelds
                b.ModifyUnits(U, True)
            Next
            For Each s In StrutWelds
                s.ModifyUnits(U, True)
            Next

            For Each st In Stiffeners
                st.ModifyUnits(U, True)
            Next

            SteelBeamXml.ModifyUnits_SteelBeam(Beam, U, DoRound)

        End Sub

        Public Function ReturnMatchingWeld(ByRef Side As Integer) As Global.HelixPile.SteelConnection.Weld
            'Returns the strut weld on the given side, if the connection includes one
            For Each w In StrutWelds
                If w.SideIndex = Side Then
                    Return w
                End If
            Next
            Return Nothing
        End Function

        Public Function IncludesWeldOnSide(ByRef Side As Integer) As Boolean
            'If the connection already includes a weld on the given side
            If ReturnMatchingWeld(Side) IsNot Nothing Then Return True Else Return False
        End Function

        Public Function IncludesBasePlateWeldOnSide(ByRef Side As Integer) As Boolean
            ' Same test as IncludesWeldOnSide, but over BasePlateWelds.
            If ReturnMatchingBasePlateWeld(Side) IsNot Nothing Then Return True Else Return False
        End Function

        Public Function ReturnMatchingBasePlateWeld(ByRef Side As Integer) As Global.HelixPile.SteelConnection.Weld
            'Returns the base plate weld on the given side, if the connection includes one
            For Each w In BasePlateWelds
                If w.SideIndex = Side Then
                    Return w
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' When no strut weld exists on Side, a new used weld is added with throat BaseWeld and the
        ''' given length; DeleteExisting first drops every other strut weld. When one exists, only
        ''' its Use flag and length are updated, its throat is kept, and DeleteExisting has no
        ''' effect.
        ''' </summary>
        Public Sub AddOrAdjustMatchingWeld(ByRef Length As Double, ByRef Side As Integer, ByVal DeleteExisting As Boolean)
            If IncludesWeldOnSide(Side) = False Then
                If DeleteExisting Then StrutWelds.Clear()
                Dim N As New Global.HelixPile.SteelConnection.Weld
                N.Use = True
                N.Throat = Me.BaseWeld
                N.L = Length
                N.SideIndex = Side
                StrutWelds.Add(N)
            Else
                Dim W As Global.HelixPile.SteelConnection.Weld = ReturnMatchingWeld(Side)
                W.Use = True
                W.L = Length
                W.SideIndex = Side
            End If
        End Sub

        ''' <summary>
        ''' Linear search returning the first connection whose TAG equals tag; a null or empty list
        ''' returns Nothing immediately.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef list As List(Of SteelConnection), ByRef tag As String) As SteelConnection
            If list Is Nothing Then Return Nothing
            If list.Count = 0 Then Return Nothing
            For A = 0 To list.Count - 1
                If list(A).TAG = tag Then
                    Return list(A)
                End If
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Matches only the ordered pair: str1 must be the strut tag and str2 the waler tag. The
        ''' first match in list order wins.
        ''' </summary>
        Public Shared Function ReturnMatch(ByRef list As List(Of SteelConnection), ByRef str1 As String, ByRef str2 As String) As SteelConnection
            For Each C In list
                If C.STRUT_TAG = str1 And C.WALER_TAG = str2 Then Return C

            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Accepts the pair in either order. With str1 = "S1" and str2 = "W1", a connection with
        ''' strut "W1" and waler "S1" also matches; the first connection in list order that fits
        ''' either way is returned.
        ''' </summary>
        Public Shared Function ReturnAnyMatch(ByRef list As List(Of SteelConnection), ByRef str1 As String, ByRef str2 As String) As SteelConnection
            For Each C In list
                If C.STRUT_TAG = str1 And C.WALER_TAG = str2 Then Return C
                If C.STRUT_TAG = str2 And C.WALER_TAG = str1 Then Return C
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Collects every connection whose strut tag equals str1, in list order; returns an empty
        ''' list when none match.
        ''' </summary>
        Public Shared Function ReturnListForStrutTag(ByRef list As List(Of SteelConnection), ByRef str1 As String) As List(Of SteelConnection)
            Dim r As New List(Of SteelConnection)
            For Each C In list
                If C.STRUT_TAG = str1 Then
                    r.Add(C)
                End If
            Next
            Return r
        End Function

        ''' <summary>
        ''' Same as ReturnListForStrutTag, but filters on WALER_TAG.
        ''' </summary>
        Public Shared Function ReturnListForWaleTag(ByRef list As List(Of SteelConnection), ByRef str1 As String) As List(Of SteelConnection)
            Dim r As New List(Of SteelConnection)
            For Each C In list
                If C.WALER_TAG = str1 Then
                    r.Add(C)
                End If
            Next
            Return r
        End Function

        ''' <summary>
        ''' Sums L over the strut welds; an empty list gives 0. Welds of 100 and 150 give 250. Base
        ''' plate and connector welds are not included.
        ''' </summary>
        Public Function ReturnWeldLength() As Double
            Dim L As Double
            For Each W In StrutWelds
                L += W.L
            Next
            Return L
        End Function

        ''' <summary>
        ''' Returns False only when the strut has GENERALTYPE 0, UseWaleN2 is set and the waler at
        ''' WL2_Index carries this connection's waler tag; every other case counts as the start.
        ''' WL2_Index must be a valid index into waleList whenever that branch is reached.
        ''' </summary>
        Public Function IsAtStartOfStrut(ByRef s As StrutHelpers.Strut, ByRef waleList As List(Of WalerAnalysis.Waler)) As Boolean
            If s.GENERALTYPE = 0 Then
                If s.UseWaleN2 = False Then Return True
                If waleList(s.WL2_Index).Tag = Me.WALER_TAG Then Return False
            End If
            Return True
        End Function

        Public Function ReturnStubConnectorDescription(ByRef projectInfo As ProjectInfoHelper.ProjectInfo2) As String
            ' Type 1 joins Beam.D and Beam.tw, each rounded to projectInfo.Alignment decimals, and
            ' then projectInfo.Finish. Types 2 and 3 use the section's DES text. Type 0 and any
            ' other value give an empty string.
            Select Case ConnectionBeamType
                Case 0
                    Return ""
                Case 1
                    Return "" & Math.Round(Beam.D, projectInfo.Alignment) & "" & Math.Round(Beam.tw, projectInfo.Alignment) & "" & projectInfo.Finish & ""
                Case 2, 3
                    Return Beam.DES
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' The document holds the connection list, the current counter value as NextTagNumber and
        ''' the optimizer settings, all under a root element with version "1.0". The writer must be
        ''' closed before the builder is read so that buffered output is included. Any exception
        ''' returns an empty string, so callers cannot tell a failure from an empty result.
        ''' </summary>
        Public Shared Function writeSectionsToXMLString(ByRef lst As List(Of SteelConnection)) As String
            Dim xmlSB = New System.Text.StringBuilder()

            Try
                Dim writer As Xml.XmlWriter
                Dim settings As New Xml.XmlWriterSettings
                settings.Indent = True
                settings.IndentChars = vbTab
                settings.Encoding = New System.Text.UTF8Encoding()
                writer = Xml.XmlWriter.Create(xmlSB, settings)

                With writer
                    .WriteStartElement("SteelConnectionLibrary")
                    .WriteAttributeString("Version", "1.0")

                    WriteList(lst, writer, "SteelConnections")
                    .WriteElementString("NextTagNumber", CStr(TagCounter))
                    SteelConnectionModule.ConnectionOptimizer.SaveToXML(writer, "1.0")

                    .WriteEndElement()
                    .Flush()
                    .Close()
                End With

            Catch ex As Exception

                Return ""
            End Try

            Return xmlSB.ToString
        End Function

        ''' <summary>
        ''' The list is cleared and TagCounter is reset to -1 before parsing; if the input has no
        ''' NextTagNumber, numbering starts again from CONN0. Any parse or conversion error returns
        ''' False, and the list may be partly filled.
        ''' </summary>
        Public Shared Function readXMLString(ByRef x As String, ByRef lst As List(Of SteelConnection)) As Boolean
            lst.Clear()
            TagCounter = -1
            Try
                Dim xmlReader As Xml.XmlReader = Xml.XmlReader.Create(New System.IO.StringReader(x))

                Dim xmlDoc As New Xml.XmlDocument
                xmlDoc.Load(xmlReader)

                Dim Nodes As Xml.XmlNodeList = xmlDoc.SelectNodes("/SteelConnectionLibrary")
                Dim CN As Xml.XmlNodeList

                For Each node As Xml.XmlNode In Nodes
                    Dim nodeName As String = node.LocalName

                    Select Case nodeName
                        Case "SteelConnectionLibrary"
                            For Each n As Xml.XmlNode In node.ChildNodes
                                Select Case n.LocalName
                                    Case "SteelConnections"
                                        ReadList(lst, n.ChildNodes)
                                    Case "NextTagNumber"
                                        TagCounter = CInt(n.InnerText)
                                    Case "Settings"
                                        CN = n.ChildNodes
                                        SteelConnectionModule.ConnectionOptimizer.ReadXML(CN)
                                End Select
                            Next

                    End Select
                Next

                ' This runs after NextTagNumber has been read, so connections saved without a tag
                ' (empty or Nothing) get numbers that follow the stored counter rather than
                ' restarting at CONN0.
                For Each C In lst
                    If C.TAG = "" Then
                        C.TAG = GetNextTag()
                    End If
                Next

                xmlReader.Close()

            Catch ex As Exception
                Return False
            End Try

            Return True
        End Function

        Public Shared Sub WriteList(ByRef lst As List(Of SteelConnection), ByRef writer As System.Xml.XmlWriter, ByRef title As String)

            writer.WriteStartElement(title)
            ' The Count attribute holds the literal type name, not the number of items written.
            writer.WriteAttributeString("Count", "System.Int32")

            Dim Count As Integer
            ' Each connection gets its 1-based position, so the first one is written with index 1.
            For Each C In lst
                Count += 1
                C.WriteToXML(writer, Count)
            Next
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Clears the target list and then adds one connection per SteelConnection child, in
        ''' document order; any other child element is ignored.
        ''' </summary>
        Public Shared Sub ReadList(ByRef lst As List(Of SteelConnection), ByRef nodes As Xml.XmlNodeList)
            lst.Clear()

            For Each nd As Xml.XmlNode In nodes
                Select Case nd.LocalName
                    Case "SteelConnection"
                        Dim N As New SteelConnection
                        N.ReadXML(nd.ChildNodes)
                        lst.Add(N)
                End Select
            Next
        End Sub
    End Class

End Module
