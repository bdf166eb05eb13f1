' Loads soil-nail settings from XML and saves or reloads lists of bearing plates as XML.
' SoilNail.ReadFromXML walks the direct children of a node and copies each recognised element into
' a field. An "I3DB" count sizes the per-index arrays, and "Facing" elements then fill them by
' their Index attribute. BearingPlate.WriteXMLlist wraps each plate's WriteToXML output in one
' parent element with a running index. ReadXMLlist clears the target list and refills it in
' document order, building each plate with a freshly assigned tag before calling ReadXML on that
' element's children.
Imports System.Xml

Partial Friend Module SlopeStability2

    Partial Public Class SoilNail

        Public Name As String

        Public TiebackIndex As Integer

        Public Ltotal As Double
        Public Lfree As Double
        Public Lfix As Double
        Public Angle As Double
        Public AnglePlate As Double
        Public Spacing As Double
        Public Emat As Double


        Public IsPermanent As Boolean
        Public ExamineInternal As Boolean
        Public IncludeShear As Boolean

        'Integration Points
        Public AnchorX As Double
        Public AnchorZ As Double
        Public StartX As Double
        Public StartZ As Double
        Public EndX As Double
        Public EndZ As Double
        Public nDIV As Double


        '1D model loads and properties
        Public DesignLoad As Double

        ''' <summary>
        ''' Like the other per-index arrays below, this is filled through the "Index" attribute of
        ''' "Facing" elements after RedimInputParameters has been called with the "I3DB" count.
        ''' </summary>
        Public IsActive() As Boolean


        'Variable Capacity Loss Values
        Public UseCapacityLoss() As Boolean
        ''' <summary>
        ''' Unlike its neighbours, this is a single flag rather than a per-index array, read from
        ''' the "UsePercentageLoss" element.
        ''' </summary>
        Public UsePercentageLoss As Boolean
        Public CapLoss() As Double
        Public Tcorroded() As Double


        Public UseCustomCap() As Boolean
        Public CustomCap() As Double

        Public ElementCount As Integer

        Public ConnectToFacing As Boolean
        Public FacingIndex As Integer

        Public UsePlate As Boolean
        Public PlateIndex As Integer

        Public PlatePositionOption As Integer
        Public PlateConnectOffset As Double
        ''' <summary>
        ''' X and Y are set one at a time from the separate "be.X" and "be.Y" elements, so a file
        ''' with only one of them leaves the other coordinate unchanged.
        ''' </summary>
        Public PlateLocation As GraphDrawing2.DataPoint

        Public PlateUseUserStrength As Boolean

        ''' <summary>
        ''' Children are matched by LocalName alone. Unrecognised names are ignored, and any field
        ''' without a matching element keeps its current value. CInt, CDbl and CBool throw if the
        ''' text cannot be converted, and CInt rounds a fractional value, for example 2.5 to 2.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x As XmlNode)
            Dim cc As XmlNode
            For Each cc In x.ChildNodes
                Select Case cc.LocalName
                    Case "Name"
                        Name = cc.InnerText
                    Case "TiebackIndex"
                        TiebackIndex = CInt(cc.InnerText)
                    ' The element name is "Ltot", not the field name.
                    Case "Ltot"
                        Ltotal = CDbl(cc.InnerText)
                    Case "Lfree"
                        Lfree = CDbl(cc.InnerText)
                    Case "Lfix"
                        Lfix = CDbl(cc.InnerText)
                    Case "Angle"
                        Angle = CDbl(cc.InnerText)
                    Case "AnglePlate"
                        AnglePlate = CDbl(cc.InnerText)
                    ' The spacing is stored under the short element name "S".
                    Case "S"
                        Spacing = CDbl(cc.InnerText)
                    Case "Emat"
                        Emat = CDbl(cc.InnerText)
                    Case "IsPermanent"
                        IsPermanent = CBool(cc.InnerText)
                    Case "ExamineInternal"
                        ExamineInternal = CBool(cc.InnerText)
                    Case "IncludeShear"
                        IncludeShear = CBool(cc.InnerText)
                    Case "X"
                        AnchorX = CDbl(cc.InnerText)
                    Case "Z"
                        AnchorZ = CDbl(cc.InnerText)
                    Case "X1"
                        StartX = CDbl(cc.InnerText)
                    Case "Z1"
                        StartZ = CDbl(cc.InnerText)
                    Case "X2"
                        EndX = CDbl(cc.InnerText)
                    Case "Z2"
                        EndZ = CDbl(cc.InnerText)
                    Case "nDIV"
                        nDIV = CDbl(cc.InnerText)
                    Case "DL"
                        DesignLoad = CDbl(cc.InnerText)
                    Case "ConnectToFacing"
                        ConnectToFacing = CBool(cc.InnerText)
                    Case "FacingIndex"
                        FacingIndex = CInt(cc.InnerText)
                    Case "UsePlate"
                        UsePlate = CBool(cc.InnerText)
                    Case "PlateIndex"
                        PlateIndex = CInt(cc.InnerText)
                    Case "PlatePositionOption"
                        PlatePositionOption = CInt(cc.InnerText)
                    Case "PlateConnectOffset"
                        PlateConnectOffset = CDbl(cc.InnerText)
                    Case "be.X"
                        PlateLocation.X = CDbl(cc.InnerText)
                    Case "be.Y"
                        PlateLocation.Y = CDbl(cc.InnerText)
                    Case "PlateUseUserStrength"
                        PlateUseUserStrength = CBool(cc.InnerText)
                    Case "PlateUseUserStrength"
                        PlateUseUserStrength = CBool(cc.InnerText)
                    Case "UsePercentageLoss"
                        UsePercentageLoss = CBool(cc.InnerText)
                    ' The "Facing" elements index into the arrays sized by this count, so this
                    ' element has to be read before any of them.
                    Case "I3DB"
                        Dim numfact = CInt(cc.InnerText)
                        RedimInputParameters(numfact)

                    Case "Facing"

                        ' The attribute text becomes the array position: Index="2" writes element
                        ' 2 of every array named below. If the attribute is missing, Attributes
                        ' returns Nothing and reading Value throws.
                        Dim NumFact = CInt(cc.Attributes("Index").Value)
                        For Each ccc As XmlNode In cc.ChildNodes

                            ' Only the matching array entry is set. Unknown child names are
                            ' skipped, and the other arrays keep their existing values at this
                            ' index.
                            Select Case ccc.LocalName

                                Case "IsActive"
                                    IsActive(NumFact) = CBool(ccc.InnerText)
                                Case "UseCapacityLoss"
                                    UseCapacityLoss(NumFact) = CBool(ccc.InnerText)
                                Case "CapacityLoss"
                                    CapLoss(NumFact) = CDbl(ccc.InnerText)
                                Case "Tcorroded"
                                    Tcorroded(NumFact) = CDbl(ccc.InnerText)
                                Case "UseCustomCap"
                                    UseCustomCap(NumFact) = CBool(ccc.InnerText)
                                Case "CustomCap"
                                    CustomCap(NumFact) = CDbl(ccc.InnerText)
                            End Select
                        Next

                End Select
            Next
        End Sub


    End Class

    Partial Public Class BearingPlate
        Public Name As String = "BearingPlateName"

        Public IsConcrete As Boolean
        Public Thickness As Double
        Public Width As Double
        Public Const FirstIndex As Integer = 0
        Public Const IndexStep As Integer = 1

#Region "Tapered Plate"
        Public Btop As Double

#End Region

#Region "HSS Beam Section or Tube"

        Public HasOpening As Boolean
        Public Dopen As Double


        Public SteelMatIndex As Integer
        Public ConcMatIndex As Integer
#End Region

#Region "Not Referenced unless TAG is not used in future"
        Public SectionModulus As Double
#End Region

        ''' <summary>
        ''' This default stays in place when the constructor is called with assignTag set to False.
        ''' </summary>
        Public TAG As String = "B3"
        Public ShapeType As Integer

        ''' <summary>
        ''' With assignTag True, the tag comes from GetBearingPlateTag, called with the next
        ''' available bearing-plate index from Project3D.
        ''' </summary>
        Public Sub New(assignTag As Boolean)

            If assignTag Then
                TAG = LegacyProjectImporter.ProjectHelpers.GetBearingPlateTag(CountryLookup.Project3D.GetNextAvailableBearingPlateIndex())
            End If

        End Sub

        ''' <summary>
        ''' Writes one parent element named by tn, stamped with a DataSource attribute, and each
        ''' plate inside it as a "bearingPlate" child. An empty list still produces the parent
        ''' element and its attribute.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef wn As XmlWriter, ByRef tn As String, ByRef BPList As List(Of BearingPlate))
            wn.WriteStartElement(tn)
            wn.WriteAttributeString("DataSource", "DeepEx 2.0")

            ' Starting at -1 and incrementing before each write numbers the plates 0, 1, 2, and so
            ' on. For example, three plates are written with Index 0, 1 and 2.
            Dim maxID As Integer = -1
            For Each BP In BPList
                maxID = maxID + 1
                BP.WriteToXML(wn, "bearingPlate", maxID)
            Next

            wn.WriteEndElement()
        End Sub

        Public Shared Sub ReadXMLlist(ByRef x As XmlNodeList, ByRef BPList As List(Of BearingPlate))

            ' The list is cleared before anything is checked, so its old contents are lost even
            ' when x holds no "bearingPlate" nodes.
            BPList.Clear()

            Dim NODE As XmlNode

            For Each NODE In x
                ' The Index attribute is not read here. Plates are appended in the order their
                ' nodes appear, and other node names are ignored.
                Select Case NODE.LocalName
                    Case "bearingPlate"
                        ' Passing True draws a new tag for every plate read, before ReadXML runs
                        ' on its children.
                        Dim BP As New BearingPlate(True)
                        BP.ReadXML(NODE.ChildNodes)
                        BPList.Add(BP)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Every field is written whatever the shape type or material. Several element names differ
        ''' from the fields: "t1" for Thickness, "B" for Width and "Sxx" for SectionModulus.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("Index", ID)
            wn.WriteElementString("Name", Name)
            ' The Boolean is turned into element text through implicit conversion, giving "True"
            ' or "False".
            wn.WriteElementString("IsConcrete", IsConcrete)
            wn.WriteElementString("t1", Thickness)
            wn.WriteElementString("B", Width)


            'start of tapered plate stuff
            wn.WriteElementString("Btop", Btop)

            'end of tapered plate stuff

            'start of HSS beam stuff
            wn.WriteElementString("HasOpening", HasOpening)
            ' Dopen is written even when HasOpening is False, so the stored diameter is kept
            ' across a save and reload.
            wn.WriteElementString("Dopen", Dopen)
            ' Both material indexes are always written, so a plate keeps its steel and concrete
            ' choices whichever IsConcrete is set.
            wn.WriteElementString("SteelMatIndex", SteelMatIndex)
            wn.WriteElementString("ConcMatIndex", ConcMatIndex)
            'end of HSS beam stuff

            wn.WriteElementString("Sxx", SectionModulus)


            ' TAG is saved alongside the numeric data, so a reader can recover the tag that was
            ' current at save time.
            wn.WriteElementString("TAG", TAG)

            ' ShapeType is written last, just before the element is closed.
            wn.WriteElementString("ShapeType", ShapeType)

            wn.WriteEndElement()
        End Sub


    End Class

End Module
