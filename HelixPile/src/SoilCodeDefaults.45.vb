Option Strict Off
Option Explicit On

Imports System.Xml
Imports System.Math

Partial Module SoilCodeDefaults
    Partial Public Class PileResistanceFactors

        ''' <summary>
        ''' Reads from XML nodes saved by the WriteToXML routine
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As XmlNode)
            ' Clears Layers and rebuilds the object from XL's child nodes, matching on local name;
            ' unlisted names are ignored, and malformed text throws from CInt, CDbl or CBool
            ' because nothing here catches it.
            Layers.Clear()
            For Each L As XmlNode In XL.ChildNodes
                Select Case L.LocalName
                    Case "Name"
                        Name = L.InnerText
                    Case "ID"
                        Dim ID As Integer = CInt(L.InnerText)
                    Case "IsDefault"
                        ' An empty IsDefault element reads as False instead of reaching CBool.
                        If L.InnerText = "" Then
                            IsActive5 = False
                        Else
                            IsActive5 = CBool(L.InnerText)
                        End If
                    Case "PileType"
                        PileType = CInt(L.InnerText)
                    Case "R"
                        ' Each R element appends one layer, but its values go to the index in the
                        ' element's ID attribute, which must already be valid; R elements with IDs
                        ' 0, 1, 2 in that order each fill the layer they just added.
                        Layers.Add(New ModelCombination)
                        Dim TempID As Integer
                        For Each C As XmlNode In L.ChildNodes
                            ' The attribute is read for every child, so an R element without an ID
                            ' throws once it has any child node.
                            TempID = CInt(L.Attributes("ID").Value)
                            Select Case C.LocalName
                                Case "Name"
                                    Layers(TempID).Label = C.InnerText
                                Case "GammaB"
                                    Layers(TempID).BaseFactor = CDbl(C.InnerText)
                                Case "GammaS"
                                    Layers(TempID).SideFactor = CDbl(C.InnerText)
                                Case "GammaT"
                                    Layers(TempID).TipFactor = CDbl(C.InnerText)
                                Case "GammaST"
                                    Layers(TempID).SideTotalFactor = CDbl(C.InnerText)
                            End Select
                        Next
                End Select
            Next
        End Sub

        ' The resistance that SetDefaultServiceCSA_S16_19 sets up; no file numbers them, so they take the order of its cases
        Public Enum ServiceCSA_S6_19
            AxialDownward = 0
            AxialUplift = 1
            AxialCompressive = 2
            AxialTensile = 3
        End Enum
        ''' <summary>
        ''' Clears aList and adds four entries built with argument 2, then writes layers 0 to 2 of
        ''' each, so the constructor must leave at least three layers. All four entries get the same
        ''' values within a case; a Service outside 0 to 3 leaves them with constructor values only.
        ''' </summary>
        Public Sub SetDefaultServiceCSA_S16_19(ByRef aList As List(Of PileResistanceFactors), ByRef Service As Integer)
            aList.Clear()
            For i = 0 To 3
                aList.Add(New PileResistanceFactors(2))
            Next
            Dim j As Integer
            Select Case Service
                Case ServiceCSA_S6_19.AxialDownward
                    For i = 0 To 3
                        aList(i).Name = "Axial downward resistance"
                        ' PileType is -1 for the downward and uplift cases and 0 for the
                        ' compressive and tensile cases.
                        aList(i).PileType = -1
                        j = 0
                        aList(i).Layers(j).Label = "Pile Body"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(4201)
                        ' SideFactor copies the BaseFactor just set, and SideTotalFactor copies
                        ' the TipFactor, so each base must be written before its side and each tip
                        ' before its side total; every layer in every case follows this pairing.
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(FactorIndexBl)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                        j += 1
                        aList(i).Layers(j).Label = "Soil-Pile"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(101)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(4206)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                        j += 1
                        aList(i).Layers(j).Label = "Tip"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(4200)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(101)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)

                    Next
                Case ServiceCSA_S6_19.AxialUplift
                    For i = 0 To 3
                        aList(i).Name = "Axial uplift resistance"
                        aList(i).PileType = -1
                        j = 0
                        aList(i).Layers(j).Label = "Pile Body"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(BearingFactorCode)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(101)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                        j += 1
                        aList(i).Layers(j).Label = "Soil-Pile"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(101)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(BearingFactorCode)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                        j += 1
                        aList(i).Layers(j).Label = "Tip"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(4200)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(952)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                    Next
                Case ServiceCSA_S6_19.AxialCompressive
                    For i = 0 To 3
                        aList(i).Name = "Presumably Axial Compressive Resistance"
                        aList(i).PileType = 0
                        j = 0
                        aList(i).Layers(j).Label = "Pile Body"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(4201)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(101)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                        j += 1
                        aList(i).Layers(j).Label = "Soil-Pile"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(101)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(BearingFactorCode)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                        j += 1
                        aList(i).Layers(j).Label = "Tip"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(4200)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(4207)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                    Next
                Case ServiceCSA_S6_19.AxialTensile
                    For i = 0 To 3
                        aList(i).Name = "Presumably Axial Tensile Resistance"
                        aList(i).PileType = 0
                        j = 0
                        aList(i).Layers(j).Label = "Pile Body"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(4200)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(101)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                        j += 1
                        aList(i).Layers(j).Label = "Soil-Pile"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(BearingFactorCode)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(BearingFactorCode)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                        j += 1
                        aList(i).Layers(j).Label = "Tip"
                        aList(i).Layers(j).BaseFactor = BinaryResources.GetDouble(4207)
                        aList(i).Layers(j).SideFactor = aList(i).GammaB(j)
                        aList(i).Layers(j).TipFactor = BinaryResources.GetDouble(4207)
                        aList(i).Layers(j).SideTotalFactor = aList(i).GammaT(j)
                    Next
            End Select
        End Sub

        ''' <summary>
        ''' Scales all four factors of every layer by a: with a = 0.5, factors 1.0, 0.8, 0.9 and 0.7
        ''' become 0.5, 0.4, 0.45 and 0.35.
        ''' </summary>
        Sub MultiplyFactors(ByRef a As Double)
            For Each D In Layers
                D.MultiplyBy(a)
            Next
        End Sub

        ''' <summary>
        ''' A list that is Nothing is skipped and an empty list does nothing; otherwise each entry
        ''' is scaled in place by m.
        ''' </summary>
        Public Shared Sub MultiplyListByFactors(ByRef a As List(Of PileResistanceFactors), ByRef m As Double)
            If a Is Nothing = False Then
                For i = 0 To a.Count - 1
                    a(i).MultiplyFactors(m)
                Next
            End If
        End Sub

        ''' <summary>
        ''' This and the getters below read one field of the layer at ID and throw when ID is
        ''' outside Layers.
        ''' </summary>
        Function NameR(ByRef ID As Integer) As String
            Return Layers(ID).Label
        End Function

        Function GammaB(ByRef ID As Integer) As Double
            Return Layers(ID).BaseFactor
        End Function


        Function GammaS(ByRef ID As Integer) As Double
            Return Layers(ID).SideFactor
        End Function


        Function GammaT(ByRef ID As Integer) As Double
            Return Layers(ID).TipFactor
        End Function

        ''' <summary>
        ''' ID has no declared type, so under Option Strict Off it arrives as Object and is
        ''' converted when it indexes Layers.
        ''' </summary>
        Function GammaST(ByRef ID) As Double
            Return Layers(ID).SideTotalFactor

        End Function


    End Class

    ''' <summary>
    ''' One labelled row of four partial factors; the constructor gives all four the same stored
    ''' value and leaves Label as Nothing.
    ''' </summary>
    Public Class ModelCombination
        Public Label As String
        Public BaseFactor As Double
        Public SideFactor As Double
        Public TipFactor As Double
        Public SideTotalFactor As Double
        Sub New()
            BaseFactor = BinaryResources.GetDouble(9)
            SideFactor = BinaryResources.GetDouble(9)
            TipFactor = BinaryResources.GetDouble(9)
            SideTotalFactor = BinaryResources.GetDouble(9)
        End Sub
        ''' <summary>
        ''' The child element names match those read by ReadXML and
        ''' PileResistanceFactors.ReadFromXML. The doubles become text by implicit conversion, which
        ''' follows the current culture, as CDbl does on reading.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As Integer)
            x.WriteStartElement("R")
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("Name", Label)
            x.WriteElementString("GammaB", BaseFactor)
            x.WriteElementString("GammaS", SideFactor)
            x.WriteElementString("GammaT", TipFactor)
            x.WriteElementString("GammaST", SideTotalFactor)
            x.WriteEndElement()


        End Sub

        ''' <summary>
        ''' MemberwiseClone gives an independent copy because every field is a Double or a String.
        ''' </summary>
        Function Clone() As ModelCombination
            Dim A = New ModelCombination
            A = DirectCast(MemberwiseClone(), ModelCombination)
            Return A
        End Function


        Sub MultiplyBy(ByRef m As Double)
            BaseFactor *= m
            SideFactor *= m
            TipFactor *= m
            SideTotalFactor *= m
        End Sub

        ''' <summary>
        ''' Reads the children of one R element; fields whose elements are missing keep their
        ''' constructor values, and unknown names are ignored.
        ''' </summary>
        Sub ReadXML(ByRef XL As XmlNodeList)

            For Each C As XmlNode In XL
                Select Case C.LocalName
                    Case "Name"
                        Label = C.InnerText
                    Case "GammaB"
                        BaseFactor = CDbl(C.InnerText)
                    Case "GammaS"
                        SideFactor = CDbl(C.InnerText)
                    Case "GammaT"
                        TipFactor = CDbl(C.InnerText)
                    Case "GammaST"
                        SideTotalFactor = CDbl(C.InnerText)
                End Select
            Next
        End Sub




    End Class


    Partial Public Class PileResistanceFactor
        ''' <summary>
        ''' Each PileLayer carries side, tip, uplift and group-uplift values; the constants below
        ''' name the layer, zone, group and mode indexes used by the setters and the description
        ''' lookups.
        ''' </summary>
        Public name As String
        Public PileType As Integer
        Public Layers As List(Of PileLayer)
        Public Const LayerIndexZero As Integer = 0
        Public Const LayerIndexOne As Integer = 1
        Public Const LayerIndexTwo As Integer = 2

        Public Const ZoneIndexZero As Integer = 0
        Public Const ZoneIndexOne As Integer = 1
        Public Const ZoneIndexTwo As Integer = 2
        Public Const ZoneIndexThree As Integer = 3
        Public Const FourSlot As Integer = 4
        Public Const ZoneIndexFive As Integer = 5
        Public Const ZoneIndexSix As Integer = 6

        Public Const GroupIndexZero As Integer = 0

        Public Const GroupIndexZeroAlt As Integer = 0
        Public Const GroupIndexOne As Integer = 1
        Public Const GroupIndexTwo As Integer = 2
        Public Const GroupIndexThree As Integer = 3
        Public Const GroupIndexFour As Integer = 4
        Public Const GroupIndexFive As Integer = 5
        Public Const GroupIndexSix As Integer = 6

        Public Const ModeIndexZero As Integer = 0
        Public Const ModeIndexOne As Integer = 1
        Public Const ModeIndexTwo As Integer = 2
        Public Const ModeIndexThree As Integer = 3
        Public Const FourAlt As Integer = 4
        Public Const ModeIndexFive As Integer = 5

        Public Const ModeIndexZeroAlt As Integer = 0
        Public Const ModeIndexOneAlt As Integer = 1

        Sub New()
            PileType = 0
            Layers = New System.Collections.Generic.List(Of PileLayer)
        End Sub

        ''' <summary>
        ''' Creates p + 1 empty layers, so New(3) gives layers 0 to 3.
        ''' </summary>
        Sub New(ByVal p As Integer)
            PileType = 0
            Layers = New System.Collections.Generic.List(Of PileLayer)
            RedimensionAll(p)
        End Sub

        ''' <summary>
        ''' Discards all layers and adds a + 1 new ones; a negative a leaves Layers empty.
        ''' </summary>
        Public Sub RedimensionAll(ByRef a As Integer)
            Layers.Clear()
            For i = 0 To a

                Layers.Add(New PileLayer)
            Next
        End Sub

        ''' <summary>
        ''' P2 is ByRef, so the caller's variable is pointed at a new object instead of the old one
        ''' being filled.
        ''' </summary>
        Public Sub CopyTo(ByRef P2 As PileResistanceFactor)
            P2 = Clone()
        End Sub

        ''' <summary>
        ''' Built through the parameterless constructor plus a clone of each layer, so the copy's
        ''' name and PileType are those New sets, not the source's.
        ''' </summary>
        Public Function Clone() As PileResistanceFactor
            Clone = New PileResistanceFactor
            For Each A In Layers
                Clone.Layers.Add(A.Clone)

            Next
        End Function

        Public Shared Function ReturnDescriptionMicropile(ByVal ID As Integer) As String
            Select Case ID
                Case 0
                    Return "Use default settings"
                Case 1
                    Return ""

                Case Else
                    Return "Not set"

            End Select
        End Function

        ''' <summary>
        ''' Maps zone indexes 0 to 6 to resource strings and any other index to the not-set text;
        ''' the uplift lookup below returns the same strings for the same indexes.
        ''' </summary>
        Public Shared Function ReturnDescriptionDriven(ByRef ID As Integer) As String
            Select Case ID
                Case ZoneIndexZero
                    Return My.Resources.strRFU_DrivenAxialTip
                Case ZoneIndexOne
                    Return My.Resources.strRFU_DrivenSide
                Case ZoneIndexTwo
                    Return My.Resources.strRFU_DrivenSideDrivenTip
                Case ZoneIndexThree
                    Return My.Resources.strRFU_DrivenShaftDrivenTip
                Case FourSlot
                    Return My.Resources.strRFU_DrilledShaftsSide
                Case ZoneIndexFive
                    Return My.Resources.strRFU_CalAxialResistanceTip
                Case ZoneIndexSix
                    Return My.Resources.strRFU_DrilledShaftSideTip
                Case Else
                    Return My.Resources.strValueNotSet
            End Select
        End Function

        Public Shared Function ReturnDescriptionDrivenUplift(ByRef ID As Integer) As String
            Select Case ID
                Case ZoneIndexZero
                    Return My.Resources.strRFU_DrivenAxialTip
                Case ZoneIndexOne
                    Return My.Resources.strRFU_DrivenSide
                Case ZoneIndexTwo
                    Return My.Resources.strRFU_DrivenSideDrivenTip
                Case ZoneIndexThree
                    Return My.Resources.strRFU_DrivenShaftDrivenTip
                Case FourSlot
                    Return My.Resources.strRFU_DrilledShaftsSide
                Case ZoneIndexFive
                    Return My.Resources.strRFU_CalAxialResistanceTip
                Case ZoneIndexSix
                    Return My.Resources.strRFU_DrilledShaftSideTip
                Case Else
                    Return My.Resources.strValueNotSet
            End Select

        End Function

        ''' <summary>
        ''' Same mapping for zones 0 to 5 only; zone 6 falls through to the not-set text.
        ''' </summary>
        Public Shared Function ReturnDescriptionDrilledShafts(ByRef ID As Integer) As String
            Select Case ID
                Case ZoneIndexZero
                    Return My.Resources.strRFU_DrivenAxialTip
                Case ZoneIndexOne
                    Return My.Resources.strRFU_DrivenSide
                Case ZoneIndexTwo
                    Return My.Resources.strRFU_DrivenSideDrivenTip
                Case ZoneIndexThree
                    Return My.Resources.strRFU_DrivenShaftDrivenTip

                Case FourSlot
                    Return My.Resources.strRFU_DrilledShaftsSide
                Case ZoneIndexFive
                    Return My.Resources.strRFU_CalAxialResistanceTip
                Case Else
                    Return My.Resources.strValueNotSet
            End Select
        End Function

        ''' <summary>
        ''' Sizes Layers from a stored integer, then fills layers 0 to 3 and layers whose indexes
        ''' are themselves read from storage, so those stored indexes must lie within the size just
        ''' set. Side and tip are set together, tip equal to side except in the last layer; the
        ''' second block sets uplift values for the same indexes.
        ''' </summary>
        Sub SetAASHTO_DrivenPile()
            PileType = LayerIndexZero
            Dim i As Integer

            RedimensionAll(BinaryResources.GetInt(CodeSeventeen))
            i = 1
            Layers(i).SideValue = BinaryResources.GetDouble(103)
            Layers(i).TipValue = Layers(i).SideValue
            i = 0
            Layers(i).SideValue = BinaryResources.GetDouble(1)
            Layers(i).TipValue = Layers(i).SideValue
            i = 2
            Layers(i).SideValue = BinaryResources.GetDouble(CodeTwentyTwo)
            Layers(i).TipValue = Layers(i).SideValue
            i = 3
            Layers(i).SideValue = BinaryResources.GetDouble(FactorBr)
            Layers(i).TipValue = Layers(i).SideValue
            i = BinaryResources.GetInt(ExcavateCaseCode)
            Layers(i).SideValue = BinaryResources.GetDouble(5)
            Layers(i).TipValue = Layers(i).SideValue
            i = BinaryResources.GetInt(FactorDdrag)
            Layers(i).SideValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).TipValue = Layers(i).SideValue
            i = BinaryResources.GetInt(CodeSeventeen)
            Layers(i).SideValue = BinaryResources.GetDouble(8)
            Layers(i).TipValue = BinaryResources.GetDouble(CodeSeventeen)

            i = 1
            Layers(i).UpValue = BinaryResources.GetDouble(1)
            i = 0
            Layers(i).UpValue = BinaryResources.GetDouble(82)
            i = 2
            Layers(i).UpValue = BinaryResources.GetDouble(5)
            i = 3
            Layers(i).UpValue = BinaryResources.GetDouble(103)
            i = BinaryResources.GetInt(ExcavateCaseCode)
            Layers(i).UpValue = BinaryResources.GetDouble(1)
            i = BinaryResources.GetInt(FactorDdrag)
            Layers(i).UpValue = BinaryResources.GetDouble(CodeTwentyTwo)
            i = BinaryResources.GetInt(CodeSeventeen)
            Layers(i).UpValue = BinaryResources.GetDouble(111)

        End Sub

        ''' <summary>
        ''' Four layers, each given side, tip, uplift and group-uplift values; the group-uplift
        ''' value is one stored value shared by all four. PileType may follow the resize because
        ''' RedimensionAll touches only Layers.
        ''' </summary>
        Sub SetAASHTO_DrilledPile()
            Dim i As Integer
            RedimensionAll(3)
            PileType = LayerIndexOne
            i = 1
            Layers(i).SideValue = BinaryResources.GetDouble(FactorBr)
            Layers(i).TipValue = BinaryResources.GetDouble(CodeTwentyTwo)
            Layers(i).UpValue = BinaryResources.GetDouble(103)
            Layers(i).UpGroupValue = BinaryResources.GetDouble(FactorBr)

            i = 0
            Layers(i).SideValue = BinaryResources.GetDouble(177)
            Layers(i).TipValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).UpValue = BinaryResources.GetDouble(FactorBr)
            Layers(i).UpGroupValue = BinaryResources.GetDouble(FactorBr)

            i = 2
            Layers(i).SideValue = BinaryResources.GetDouble(111)
            Layers(i).TipValue = BinaryResources.GetDouble(177)
            Layers(i).UpValue = BinaryResources.GetDouble(CodeTwentyTwo)
            Layers(i).UpGroupValue = BinaryResources.GetDouble(FactorBr)

            i = 3
            Layers(i).SideValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).TipValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).UpValue = BinaryResources.GetDouble(CodeTwentyTwo)
            Layers(i).UpGroupValue = BinaryResources.GetDouble(FactorBr)
        End Sub

        ''' <summary>
        ''' Same four-layer layout and pile type as the drilled setter above, with different stored
        ''' values for each field.
        ''' </summary>
        Sub SetAASHTO_DrilledPile_CALTRANS_2019_AMENDMENTS()
            Dim i As Integer
            RedimensionAll(3)
            PileType = LayerIndexOne

            i = 1
            Layers(i).SideValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).TipValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).UpValue = BinaryResources.GetDouble(5)
            Layers(i).UpGroupValue = BinaryResources.GetDouble(FactorBr)

            i = 0
            Layers(i).SideValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).TipValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).UpValue = BinaryResources.GetDouble(FactorBr)
            Layers(i).UpGroupValue = BinaryResources.GetDouble(FactorBr)

            i = 2
            Layers(i).SideValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).TipValue = BinaryResources.GetDouble(177)
            Layers(i).UpValue = BinaryResources.GetDouble(CodeTwentyTwo)
            Layers(i).UpGroupValue = BinaryResources.GetDouble(FactorBr)

            i = 3
            Layers(i).SideValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).TipValue = BinaryResources.GetDouble(CodeSeventeen)
            Layers(i).UpValue = BinaryResources.GetDouble(CodeTwentyTwo)
            Layers(i).UpGroupValue = BinaryResources.GetDouble(FactorBr)
        End Sub


        ''' <summary>
        ''' Two layers, indexes 0 and 1, with the same four fields as the drilled setters.
        ''' </summary>
        Sub SetAASHTO_Micropile()
            PileType = LayerIndexTwo
            Dim i As Integer
            RedimensionAll(1)

            i = 1
            Layers(i).SideValue = BinaryResources.GetDouble(177)
            Layers(i).TipValue = BinaryResources.GetDouble(8)
            Layers(i).UpValue = BinaryResources.GetDouble(177)
            Layers(i).UpGroupValue = BinaryResources.GetDouble(CodeSeventeen)

            i = 0
            Layers(i).SideValue = BinaryResources.GetDouble(177)
            Layers(i).TipValue = BinaryResources.GetDouble(CodeSeventeen)

            Layers(i).UpValue = BinaryResources.GetDouble(177)
            Layers(i).UpGroupValue = BinaryResources.GetDouble(CodeSeventeen)

        End Sub

        ''' <summary>
        ''' Divides e by a stored denominator, switched to another stored value when the unit system
        ''' is 2 or higher. Up to a stored threshold the ratio gives a constant; above it the
        ''' constant falls by a stored slope times the excess over the threshold, so the result
        ''' drops linearly until the ratio reaches a stored cap.
        ''' </summary>
        Function AASHTO_Return_alpha_Su_Drilled(ByRef e As Double, ByRef f As ProjectInfoHelper.ProjectInfo2) As Double

            Dim Denm As Double = BinaryResources.GetDouble(AashtoCaseCode)
            If f.UnitSystem >= 2 Then Denm = BinaryResources.GetDouble(88)
            If e / Denm <= BinaryResources.GetDouble(83) Then
                Return BinaryResources.GetDouble(177)

            Else
                ' Capping the ratio with Min holds the result flat for every e beyond the cap.
                Return BinaryResources.GetDouble(177) - BinaryResources.GetDouble(FactorDdrag) * (Min(e / Denm, BinaryResources.GetDouble(101)) - BinaryResources.GetDouble(83))
            End If
        End Function

    End Class


End Module
