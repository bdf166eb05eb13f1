' Reads and writes waler load records and waler support sections as XML, fills section defaults,
' and copies sections singly or as whole lists. LoadRecord.ReadXML walks a flat list of child
' elements, assigns each recognised element's text to its field, and descends into one nested
' block that sizes and fills two parallel per-waler arrays. WalerSupport pairs WriteToXML with
' ReadXML on the same element names, and its Shared list methods wrap them so that a list
' round-trips as an ordered run of item elements. Text becomes each field's type through Visual
' Basic's implicit conversion, so text that cannot be converted throws while reading.
Partial Module BeamDesignHelpers

#Region "Walers"
    Partial Public Class LoadRecord

        ''' <summary>
        ''' Fields whose elements are absent keep their current values, and elements with
        ''' unrecognised names are skipped, so reading into a used record only overwrites what the
        ''' XML carries.
        ''' </summary>
        Public Sub ReadXML(ByRef Node As Xml.XmlNodeList)
            For Each MyNode As Xml.XmlNode In Node
                Select Case MyNode.LocalName
                    Case gs_Const.gcX
                        Me.PositionX = MyNode.InnerText
                    Case gs_Const.gcName
                        Me.Name = MyNode.InnerText
                    Case gs_Const.gcZ
                        Me.PositionZ = MyNode.InnerText
                    Case gs_Const.gcBaseType
                        Me.BaseType = MyNode.InnerText
                    Case gs_Const.gcIsPointLoad
                        Me.IsPointLoad = MyNode.InnerText
                    Case gs_Const.gcIndex
                        Me.Index = MyNode.InnerText
                    Case gs_Const.gcAngle
                        Me.Angle = MyNode.InnerText
                    Case gs_Const.gcWallindex
                        Me.Wallindex = MyNode.InnerText
                    Case gs_Const.gcSupportindex
                        Me.Supportindex = MyNode.InnerText
                    Case gs_Const.gcNtype
                        Me.Ntype = MyNode.InnerText
                    Case gs_Const.gcNuser
                        Me.Nuser = MyNode.InnerText
                    Case gs_Const.gcNpercent
                        Me.Npercent = MyNode.InnerText
                    Case gs_Const.gcLunbracedY
                        Me.LunbracedY = MyNode.InnerText
                    Case gs_Const.gcLtotal
                        Me.Ltotal = MyNode.InnerText
                    Case gs_Const.gcLx
                        Me.LoadX = MyNode.InnerText
                    Case gs_Const.gcLuserY
                        Me.LuserY = MyNode.InnerText
                    Case gs_Const.gcTempXface
                        Me.tempXface = MyNode.InnerText
                    Case gs_Const.gcWalerSectionType
                        Me.WalerSectionType = MyNode.InnerText
                    Case gs_Const.gcTypeUnbracedY
                        Me.TypeUnbracedY = MyNode.InnerText
                    Case gs_Const.gcSupportOffset
                        Me.SupportOffset = MyNode.InnerText
                    Case gs_Const.gcIsActivePick
                        ' Starts at -1 so the first waler element lands at index 0.
                        Dim WalerPickCount As Integer = -1
                        For Each BH As Xml.XmlNode In MyNode.ChildNodes
                            Select Case BH.LocalName
                                Case gs_Const.gcSourceCount
                                    ' ReDim to NB gives NB + 1 slots, indices 0 through NB, and
                                    ' discards earlier contents. This element must come before the
                                    ' waler elements, because they index into the arrays it sizes.
                                    ' With a count of 2, up to three waler entries fit, and a
                                    ' fourth would go out of range.
                                    Dim NB As Integer = BH.InnerText
                                    ReDim Me.IsActive(NB)
                                    ReDim Me.AxialForce(NB)
                                Case gs_Const.gcWaler
                                    ' Each waler element takes the next index, so array positions
                                    ' follow document order and not any name or attribute.
                                    WalerPickCount += 1
                                    For Each BT As Xml.XmlNode In BH.ChildNodes
                                        Select Case BT.LocalName
                                            Case gs_Const.gcIsActive
                                                ' IsActive and P of one waler share an index; if
                                                ' either is missing, that slot keeps the default
                                                ' value left by the ReDim.
                                                Me.IsActive(WalerPickCount) = BT.InnerText
                                            Case gs_Const.gcP
                                                Me.AxialForce(WalerPickCount) = BT.InnerText
                                        End Select
                                    Next
                            End Select
                        Next
                End Select
            Next

        End Sub


    End Class

#End Region

#Region "Sections"
    Partial Public Class WalerSupport
        ''' <summary>
        ''' Every field here is written by WriteToXML, read by ReadXML and copied by Copy, so a new
        ''' field must be added to all three to survive saving and copying.
        ''' </summary>
        Public Name As String, Type As Integer, Length As Double, Width As Double, VerticalLength As Double, BendingType As Integer, RadiusType As Integer, Radius As Double, StiffModifySteel As Double, StiffModifyConc As Double, eccPercent As Double, eccMin As Double, SectionIndex As Integer, UseHydraulicWalers As Boolean
        Public Const ModeNone As Integer = 0, ModeSecond As Integer = 1, ModeBoth As Integer = 2
        Public Const LoadNone As Integer = 0, LoadFull As Integer = 1
        Public Const NoEccentricityType As Integer = 0, FixedBendingType As Integer = 1

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The count attribute is written with gs_Const.gcEmpty, not with the list size; readers
        ''' rely on the number of item elements instead.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef MyXmlDoc As System.Xml.XmlWriter, ByRef ListName As String, ByRef List As List(Of WalerSupport))
            MyXmlDoc.WriteStartElement(ListName)
            MyXmlDoc.WriteAttributeString(gs_Const.gcCount, gs_Const.gcEmpty)
            Dim Count As Integer = -1
            For Each Item As WalerSupport In List
                ' The zero-based position becomes the item's name attribute, so the first item is
                ' written with ID 0.
                Count += 1
                Item.WriteToXML(MyXmlDoc, gs_Const.gcItem, Count)
            Next
            MyXmlDoc.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Clears the target first, so the list ends up holding only the items in the XML, in
        ''' document order. The name attribute written by WriteXMLlist is not read back, and
        ''' non-item elements are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef MyXmlDoc As System.Xml.XmlNodeList, ByRef List As List(Of WalerSupport))
            List.Clear()
            For Each MyNode As Xml.XmlNode In MyXmlDoc
                Select Case MyNode.LocalName
                    Case gs_Const.gcItem
                        Dim TempItem As New WalerSupport
                        TempItem.ReadXML(MyNode.ChildNodes)
                        List.Add(TempItem)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' ID is passed in as the item's position by WriteXMLlist. Numbers and the Boolean are
        ''' turned into text implicitly, and ReadXML turns them back the same way.
        ''' </summary>
        Public Sub WriteToXML(ByRef MyXmlDoc As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            MyXmlDoc.WriteStartElement(GENNAME)
            MyXmlDoc.WriteAttributeString(gs_Const.gcName, ID)
            MyXmlDoc.WriteElementString(gs_Const.gcName, Name)
            MyXmlDoc.WriteElementString(gs_Const.gcType, Type)
            MyXmlDoc.WriteElementString(gs_Const.gcL, Length)
            MyXmlDoc.WriteElementString(gs_Const.gcB, Width)
            MyXmlDoc.WriteElementString(gs_Const.gcLv, VerticalLength)
            MyXmlDoc.WriteElementString(gs_Const.gcsbp_BendingType, BendingType)
            MyXmlDoc.WriteElementString(gs_Const.gcsbp_RadiusType, RadiusType)
            MyXmlDoc.WriteElementString(gs_Const.gcR, Radius)
            MyXmlDoc.WriteElementString(gs_Const.gcsbp_StiffModifySteel, StiffModifySteel)
            MyXmlDoc.WriteElementString(gs_Const.gcsbp_StiffModifyConc, StiffModifyConc)
            MyXmlDoc.WriteElementString(gs_Const.gcsbp_EccPercent, eccPercent)
            MyXmlDoc.WriteElementString(gs_Const.gcsbp_EccMin, eccMin)
            ' The element names for SectionIndex and UseHydraulicWalers differ from the field
            ' names, so ReadXML has to keep the same pairing.
            MyXmlDoc.WriteElementString(gs_Const.gcsbp_UseSectionType, SectionIndex)
            MyXmlDoc.WriteElementString(gs_Const.gcsbp_UseBarsInFem, UseHydraulicWalers)
            MyXmlDoc.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Mirror of WriteToXML: each Case must use the same gs_Const name as the matching write,
        ''' or that field silently keeps its old value after a round trip.
        ''' </summary>
        Public Sub ReadXML(ByRef MyXmlDoc As Xml.XmlNodeList)
            For Each MyNode As Xml.XmlNode In MyXmlDoc
                Select Case MyNode.LocalName
                    Case gs_Const.gcName
                        Me.Name = MyNode.InnerText
                    Case gs_Const.gcType
                        Me.Type = MyNode.InnerText
                    Case gs_Const.gcL
                        Me.Length = MyNode.InnerText
                    Case gs_Const.gcB
                        Me.Width = MyNode.InnerText
                    Case gs_Const.gcLv
                        Me.VerticalLength = MyNode.InnerText
                    Case gs_Const.gcsbp_BendingType
                        Me.BendingType = MyNode.InnerText
                    Case gs_Const.gcsbp_RadiusType
                        Me.RadiusType = MyNode.InnerText
                    Case gs_Const.gcR
                        Me.Radius = MyNode.InnerText
                    Case gs_Const.gcsbp_StiffModifySteel
                        Me.StiffModifySteel = MyNode.InnerText
                    Case gs_Const.gcsbp_StiffModifyConc
                        Me.StiffModifyConc = MyNode.InnerText
                    Case gs_Const.gcsbp_EccPercent
                        Me.eccPercent = MyNode.InnerText
                    Case gs_Const.gcsbp_EccMin
                        Me.eccMin = MyNode.InnerText
                    Case gs_Const.gcsbp_UseSectionType
                        Me.SectionIndex = MyNode.InnerText
                    Case gs_Const.gcsbp_UseBarsInFem
                        Me.UseHydraulicWalers = MyNode.InnerText
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Fills defaults from BinaryResources lookups but leaves Name, Radius and
        ''' UseHydraulicWalers untouched, so those keep whatever the instance already held.
        ''' </summary>
        Public Sub SetDefault(ByRef W1 As ProjectInfoHelper.ProjectInfo2)
            Me.Type = BinaryResources.GetInt(1)
            Me.BendingType = BinaryResources.GetInt(1)
            Me.RadiusType = BinaryResources.GetInt(1)
            Me.Length = BinaryResources.GetDouble(60)
            ' Width copies Length, so a defaulted section starts with equal length and width.
            Me.Width = Me.Length
            Me.VerticalLength = BinaryResources.GetDouble(9)
            Me.StiffModifyConc = BinaryResources.GetDouble(87)
            Me.StiffModifySteel = BinaryResources.GetDouble(373)
            Me.eccPercent = BinaryResources.GetDouble(43)
            ' Only unit system 1 and systems at or above the looked-up threshold set eccMin; any
            ' other value leaves it as it was.
            Select Case W1.UnitSystem
                Case 1
                    Me.eccMin = BinaryResources.GetDouble(43)
                Case Is >= BinaryResources.GetInt(3)
                    ' Scales the looked-up value by the ratio of table entry 1's Dx to the entry
                    ' at UnitSystem - 1. For example, with Dx values of 2 and 4 the value is
                    ' halved.
                    Me.eccMin = BinaryResources.GetDouble(85) * UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(W1.UnitSystem - 1).Dx
            End Select
            Me.SectionIndex = BinaryResources.GetInt(1)
        End Sub

        ''' <summary>
        ''' W2 is ByRef, so passing Nothing creates a new instance and hands it back to the caller's
        ''' variable.
        ''' </summary>
        Public Sub Copy(ByRef W2 As WalerSupport)
            If W2 Is Nothing Then W2 = New WalerSupport
            W2.Name = Me.Name
            W2.Type = Me.Type
            W2.Length = Me.Length
            W2.VerticalLength = Me.VerticalLength
            W2.Width = Me.Width
            W2.BendingType = Me.BendingType
            W2.RadiusType = Me.RadiusType
            W2.Radius = Me.Radius
            W2.StiffModifySteel = Me.StiffModifySteel
            W2.StiffModifyConc = Me.StiffModifyConc
            W2.eccPercent = Me.eccPercent
            W2.eccMin = Me.eccMin
            W2.SectionIndex = Me.SectionIndex
            W2.UseHydraulicWalers = Me.UseHydraulicWalers

        End Sub

        ''' <summary>
        ''' Uses neither Me nor its fields; it fills W2 with fresh instances, so later edits to W2
        ''' do not reach the sections in W1. If W1 and W2 are the same list, the Clear empties both
        ''' and the result is empty.
        ''' </summary>
        Public Sub Copy(ByRef W1 As List(Of WalerSupport), ByRef W2 As List(Of WalerSupport))
            W2.Clear()
            Dim Count As Integer = -1
            For Each Item As WalerSupport In W1

                Count += 1
                W2.Add(New WalerSupport)
                ' Count matches the index of the item just added, so each source item is copied
                ' into its own new slot.
                Item.Copy(W2(Count))
            Next
        End Sub


    End Class

#End Region


End Module
