' Holds pile resistance-factor tables and the design-code defaults that fill them.
' PileResistanceFactor keeps Layers, a list of PileLayer rows that each carry tip, side, uplift
' and group-uplift factors. Its Set methods size that list with RedimensionAll and then write
' fixed BinaryResources values into chosen rows. Its Return_ methods pick a row from a soil type
' and pile type code and read one factor back. The same rows are written to and read from XML and
' can be scaled in place, while GammaFactors and CodeItem hold separate model factors chosen by
' pile type or ground model.
Partial Module SoilCodeDefaults

    Partial Public Class PileResistanceFactor

        ''' <summary>
        ''' Picks the side-resistance factor for a soil type and pile type code by choosing a Layers
        ''' row and returning SideResist of it. Soil types 0 and 2 compare PileType against values
        ''' from BinaryResources, while soil type 1 switches on the offset PileType minus GetInt(0).
        ''' For example, soil type 1 with that offset equal to 3 reads the row at GetInt(3). The
        ''' ByRef arguments are not changed.
        ''' </summary>
        Public Function Return_SideResist(ByRef PileType As Integer, ByRef SoilType As Integer, ByRef ConstraintType As Integer) As Double
            Select Case SoilType
                Case 0
                    Select Case PileType
                        Case BinaryResources.GetInt(0)
                            Return SideResist(BinaryResources.GetInt(1))
                        Case BinaryResources.GetInt(SoilCodeDefaults.FactorDdrag)
                            Return SideResist(BinaryResources.GetInt(SoilCodeDefaults.CodeSeventeen))
                        Case Else
                            Return_SideResist = SideResist(BinaryResources.GetInt(2))
                            ' ConstraintType matters only in this branch: matching the
                            ' ExcavateCaseCode value picks the row at GetInt(2), and any other
                            ' value picks the row at GetInt(0).
                            If ConstraintType = BinaryResources.GetInt(SoilCodeDefaults.ExcavateCaseCode) Then
                                Return SideResist(BinaryResources.GetInt(2))
                            Else
                                Return SideResist(BinaryResources.GetInt(0))
                            End If
                    End Select
                Case 1
                    ' The offset cases are literals, so any PileType whose offset is not 0, 3 or 4
                    ' falls to the row at GetInt(1).
                    Select Case PileType - BinaryResources.GetInt(0)
                        Case 4
                            Return SideResist(BinaryResources.GetInt(2))
                        Case 0
                            Return SideResist(BinaryResources.GetInt(0))
                        Case 3
                            Return SideResist(BinaryResources.GetInt(3))
                        Case Else
                            Return SideResist(BinaryResources.GetInt(1))
                    End Select
                Case 2
                    Select Case PileType
                        Case BinaryResources.GetInt(SoilCodeDefaults.FactorDdrag)
                            Return SideResist(BinaryResources.GetInt(0))
                        Case Else
                            Return SideResist(BinaryResources.GetInt(1))
                    End Select
                ' A soil type other than 0, 1 or 2 sets no result, so the function returns the
                ' Double default, 0.
                Case Else
            End Select
        End Function
        ''' <summary>
        ''' Uplift counterpart of Return_SideResist with the same branches, reading UpResist rows
        ''' instead. The exception is soil type 0 with the FactorDdrag pile code, which returns the
        ''' fixed GetDouble(8) value rather than any row. Edits to Layers, including AdjustFactors
        ''' scaling, therefore never reach that case.
        ''' </summary>
        Public Function Return_SideResistUplift(ByRef PileType As Integer, ByRef SoilType As Integer, ByRef ConstraintType As Integer) As Double
            Select Case SoilType
                Case 0
                    Select Case PileType
                        Case BinaryResources.GetInt(0)
                            Return UpResist(BinaryResources.GetInt(1))
                        Case BinaryResources.GetInt(SoilCodeDefaults.FactorDdrag)
                            Return BinaryResources.GetDouble(8)
                        Case Else
                            If ConstraintType = BinaryResources.GetInt(SoilCodeDefaults.ExcavateCaseCode) Then
                                Return UpResist(BinaryResources.GetInt(2))
                            Else
                                Return UpResist(BinaryResources.GetInt(0))
                            End If
                    End Select
                Case 1
                    Select Case PileType - BinaryResources.GetInt(0)
                        Case 4
                            Return UpResist(BinaryResources.GetInt(2))
                        Case 0
                            Return UpResist(BinaryResources.GetInt(0))
                        Case 3
                            Return UpResist(BinaryResources.GetInt(3))
                        Case Else
                            Return UpResist(BinaryResources.GetInt(1))
                    End Select
                Case 2
                    Select Case PileType
                        Case BinaryResources.GetInt(SoilCodeDefaults.FactorDdrag)
                            Return UpResist(BinaryResources.GetInt(0))
                        Case Else
                            Return UpResist(BinaryResources.GetInt(1))
                    End Select
                ' As in Return_SideResist, an unmatched soil type returns 0.
                Case Else
            End Select
        End Function

        ''' <summary>
        ''' Tip counterpart with no ConstraintType. For soil type 0, any pile code other than the
        ''' GetInt(0) and FactorDdrag values reads the row at GetInt(2) unconditionally.
        ''' </summary>
        Public Function Return_TipResist(ByRef PileType As Integer, ByRef SoilType As Integer) As Double
            Select Case SoilType
                Case 0
                    Select Case PileType
                        Case BinaryResources.GetInt(0)
                            Return TipResist(BinaryResources.GetInt(1))
                        Case BinaryResources.GetInt(SoilCodeDefaults.FactorDdrag)
                            Return TipResist(BinaryResources.GetInt(SoilCodeDefaults.CodeSeventeen))
                        Case Else
                            Return TipResist(BinaryResources.GetInt(2))
                    End Select
                Case 1
                    Select Case PileType - BinaryResources.GetInt(0)
                        Case 4
                            Return TipResist(BinaryResources.GetInt(2))
                        Case 0
                            Return TipResist(BinaryResources.GetInt(0))
                        Case 3
                            Return TipResist(BinaryResources.GetInt(3))
                        Case Else
                            Return TipResist(BinaryResources.GetInt(1))
                    End Select
                Case 2
                    Select Case PileType
                        Case BinaryResources.GetInt(SoilCodeDefaults.FactorDdrag)
                            Return TipResist(BinaryResources.GetInt(0))
                        Case Else
                            Return TipResist(BinaryResources.GetInt(1))
                    End Select
                Case Else
            End Select
        End Function

        ''' <summary>
        ''' RedimensionAll is called with the CodeSeventeen count before any Layers index is
        ''' written. The first block sets side factors, and for every row except the one at
        ''' GetInt(CodeSeventeen) it copies that side value into the tip, so tip equals side there.
        ''' The second block sets uplift only, and UpGroupValue is not set by this method.
        ''' </summary>
        Public Sub SetAASHTO_DrivenPile_2012()
            RedimensionAll(BinaryResources.GetInt(SoilCodeDefaults.CodeSeventeen))

            Dim idx As Integer

            idx = BinaryResources.GetInt(1)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(103)
            ' SideResist reads the value stored on the line above, so the SideValue assignment
            ' must stay first or the tip would get the row's previous side value.
            Me.Layers(idx).TipValue = SideResist(idx)

            idx = BinaryResources.GetInt(0)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(1)
            Me.Layers(idx).TipValue = SideResist(idx)


            idx = BinaryResources.GetInt(3)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = SideResist(idx)

            idx = BinaryResources.GetInt(2)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.FactorBr)
            Me.Layers(idx).TipValue = SideResist(idx)

            idx = BinaryResources.GetInt(SoilCodeDefaults.ExcavateCaseCode)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(5)
            Me.Layers(idx).TipValue = SideResist(idx)


            idx = BinaryResources.GetInt(SoilCodeDefaults.FactorDdrag)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeSeventeen)
            Me.Layers(idx).TipValue = SideResist(idx)

            idx = BinaryResources.GetInt(SoilCodeDefaults.CodeSeventeen)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(8)
            ' This row gets its own tip value instead of a copy of its side value.
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeSeventeen)

            ' Second pass over the same rows, writing uplift only; side and tip keep the values
            ' set above.
            idx = BinaryResources.GetInt(1)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(1)

            idx = BinaryResources.GetInt(0)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(82)

            idx = BinaryResources.GetInt(3)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)

            idx = BinaryResources.GetInt(2)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(103)

            idx = BinaryResources.GetInt(SoilCodeDefaults.ExcavateCaseCode)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(1)

            idx = BinaryResources.GetInt(SoilCodeDefaults.FactorDdrag)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)

            idx = BinaryResources.GetInt(SoilCodeDefaults.CodeSeventeen)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(111)

        End Sub
        ''' <summary>
        ''' Drilled-pile defaults: each row written gets explicit side, tip and uplift values. Only
        ''' the rows at GetInt(0) and GetInt(1) also get an UpGroupValue; the rows at GetInt(3) and
        ''' GetInt(2) are given none here.
        ''' </summary>
        Public Sub SetAASHTO_DrilledPile_2012()
            RedimensionAll(BinaryResources.GetInt(2))

            Dim idx As Integer

            idx = BinaryResources.GetInt(0)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.FactorBr)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(103)
            Me.Layers(idx).UpGroupValue = BinaryResources.GetDouble(SoilCodeDefaults.FactorBr)

            idx = BinaryResources.GetInt(1)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(177)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeSeventeen)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(SoilCodeDefaults.FactorBr)
            Me.Layers(idx).UpGroupValue = BinaryResources.GetDouble(SoilCodeDefaults.FactorBr)

            idx = BinaryResources.GetInt(3)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(111)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(177)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)

            idx = BinaryResources.GetInt(2)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(177)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeSeventeen)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)

        End Sub
        ''' <summary>
        ''' Micropile defaults on two rows, each with all four factors. The two rows differ only in
        ''' tip value, GetDouble(8) against GetDouble(CodeSeventeen).
        ''' </summary>
        Public Sub SetAASHTO_Micropile_2012()
            RedimensionAll(BinaryResources.GetInt(0))

            Dim idx As Integer

            idx = BinaryResources.GetInt(1)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(177)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(8)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(177)
            Me.Layers(idx).UpGroupValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeSeventeen)

            idx = BinaryResources.GetInt(0)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(177)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeSeventeen)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(177)
            Me.Layers(idx).UpGroupValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeSeventeen)

        End Sub
        ''' <summary>
        ''' Laid out like SetAASHTO_DrivenPile_2012, but every row except the GetInt(CodeSeventeen)
        ''' one gets the same side value, GetDouble(CodeTwentyTwo), copied into its tip. That last
        ''' row has side GetDouble(8) and tip GetDouble(CodeTwentyTwo). Uplift is GetDouble(5) on
        ''' all rows but that last one.
        ''' </summary>
        Public Sub SetCanadian_Driven_NBCC2005()
            RedimensionAll(BinaryResources.GetInt(SoilCodeDefaults.CodeSeventeen))

            Dim idx As Integer

            idx = BinaryResources.GetInt(1)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = SideResist(idx)

            idx = BinaryResources.GetInt(0)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = SideResist(idx)

            idx = BinaryResources.GetInt(3)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = SideResist(idx)

            idx = BinaryResources.GetInt(2)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = SideResist(idx)

            idx = BinaryResources.GetInt(SoilCodeDefaults.ExcavateCaseCode)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = SideResist(idx)

            idx = BinaryResources.GetInt(SoilCodeDefaults.FactorDdrag)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = SideResist(idx)

            idx = BinaryResources.GetInt(SoilCodeDefaults.CodeSeventeen)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(8)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)

            idx = BinaryResources.GetInt(1)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)

            idx = BinaryResources.GetInt(0)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)

            idx = BinaryResources.GetInt(3)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)

            idx = BinaryResources.GetInt(2)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)

            idx = BinaryResources.GetInt(SoilCodeDefaults.ExcavateCaseCode)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)

            idx = BinaryResources.GetInt(SoilCodeDefaults.FactorDdrag)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)

            idx = BinaryResources.GetInt(SoilCodeDefaults.CodeSeventeen)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)

        End Sub
        ''' <summary>
        ''' Side and tip are GetDouble(CodeTwentyTwo) and uplift is GetDouble(5) on all four rows
        ''' written. UpGroupValue is set only for the rows at GetInt(0) and GetInt(1), and those two
        ''' rows differ in it.
        ''' </summary>
        Public Sub SetCanadian_DrilledPile_NBCC2005()
            RedimensionAll(BinaryResources.GetInt(2))

            Dim idx As Integer

            idx = BinaryResources.GetInt(0)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)
            Me.Layers(idx).UpGroupValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)

            idx = BinaryResources.GetInt(1)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)
            Me.Layers(idx).UpGroupValue = BinaryResources.GetDouble(5)

            idx = BinaryResources.GetInt(3)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)

            idx = BinaryResources.GetInt(2)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)

        End Sub
        ''' <summary>
        ''' Two rows with equal side, uplift and group-uplift values; they differ only in tip,
        ''' GetDouble(8) against GetDouble(CodeTwentyTwo).
        ''' </summary>
        Public Sub SetCANADIAN_Micropile_NBCC2005()
            RedimensionAll(BinaryResources.GetInt(0))

            Dim idx As Integer

            idx = BinaryResources.GetInt(1)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(8)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)
            Me.Layers(idx).UpGroupValue = BinaryResources.GetDouble(5)

            idx = BinaryResources.GetInt(0)
            Me.Layers(idx).SideValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).TipValue = BinaryResources.GetDouble(SoilCodeDefaults.CodeTwentyTwo)
            Me.Layers(idx).UpValue = BinaryResources.GetDouble(5)
            Me.Layers(idx).UpGroupValue = BinaryResources.GetDouble(5)

        End Sub


        ''' <summary>
        ''' Writes one element named RESISTANCE plus FACTOR and tagged with ID. It holds the name, a
        ''' row count and one ROW element per index in the loop range, each with tip, side, uplift
        ''' and group-uplift values. Values pass through CStr in the current culture's number
        ''' format, which the CDbl calls in ReadFromXML parse back under the same culture.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, Optional ByRef ID As String = "ALL")
            'Write the blockname
            x.WriteStartElement(XML_KEYS.RESISTANCE _
                                & XML_KEYS.FACTOR)

            x.WriteAttributeString(XML_KEYS.NODE_NUMBER, ID)

            ' When Layers is Nothing, -1 is what gets written as the row count.
            Dim Limit As Integer = -1
            If Me.Layers IsNot Nothing Then
                Limit = Me.Layers.Count - BinaryResources.GetInt(0)
            End If

            'Write the Name
            x.WriteElementString(XML_KEYS.NAME, name)

            x.WriteElementString(XML_KEYS.ROW _
                                 & XML_KEYS.COUNT, CStr(Limit))

            ' The loop index is also written as the NODE_NUMBER attribute, which ReadFromXML uses
            ' to decide which layer receives the row's values.
            If Limit >= BinaryResources.GetInt(1) Then
                For i As Integer = BinaryResources.GetInt(1) To Limit Step BinaryResources.GetInt(0)


                    x.WriteStartElement(XML_KEYS.ROW)
                    x.WriteAttributeString(XML_KEYS.NODE_NUMBER, CStr(i))

                    x.WriteElementString(XML_KEYS.RESISTANCE _
                                         & XML_KEYS.FACTOR & XML_KEYS.TIP, CStr(TipResist(i)))
                    x.WriteElementString(XML_KEYS.RESISTANCE _
                                         & XML_KEYS.FACTOR & XML_KEYS.SIDE, CStr(SideResist(i)))
                    x.WriteElementString(XML_KEYS.RESISTANCE _
                                         & XML_KEYS.FACTOR & XML_KEYS.UP, CStr(UpResist(i)))
                    x.WriteElementString(XML_KEYS.RESISTANCE _
                                         & XML_KEYS.FACTOR & XML_KEYS.UPGROUP, CStr(UpGroupResist(i)))


                    ' Closes the ROW element; the final WriteEndElement closes the outer block, so
                    ' each start call must keep its matching end.
                    x.WriteEndElement()
                Next
            End If

            'Write the end of the block
            x.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Rebuilds Layers from an element written by WriteToXML: it clears the list, reads the
        ''' name, sizes the list from the row count and fills values for each ROW element. Children
        ''' are handled in document order, so where the row count sits among them decides whether
        ''' RedimensionAll runs before or after rows are appended.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As Xml.XmlNode)
            Dim rowIndex As Integer

            'Clear the list
            Me.Layers.Clear()

            Dim i As Integer

            For Each N As Xml.XmlNode In XL.ChildNodes
                Select Case N.LocalName
                    Case XML_KEYS.NAME
                        name = N.InnerText
                    Case XML_KEYS.ROW _
                                & XML_KEYS.COUNT
                        ' CInt throws on text that is not a number. A count below GetInt(1) skips
                        ' RedimensionAll, leaving the list as cleared.
                        i = CInt(N.InnerText)
                        If i >= BinaryResources.GetInt(1) Then
                            RedimensionAll(i)
                        End If

                    Case XML_KEYS.ROW

                        ' Each ROW appends a new empty PileLayer, but the values below go to the
                        ' layer at the row's NODE_NUMBER, which need not be the one just added.
                        Me.Layers.Add(New PileLayer)
                        For Each NN As Xml.XmlNode In N.ChildNodes
                            ' The attribute is parsed again for every child node, so a ROW with no
                            ' children never reads it.
                            rowIndex = CInt(N.Attributes(XML_KEYS.NODE_NUMBER).Value)

                            Select Case NN.LocalName
                                Case XML_KEYS.RESISTANCE _
                                & XML_KEYS.FACTOR & XML_KEYS.TIP
                                    Me.Layers(rowIndex).TipValue = CDbl(NN.InnerText)
                                Case XML_KEYS.RESISTANCE _
                                & XML_KEYS.FACTOR & XML_KEYS.SIDE
                                    Me.Layers(rowIndex).SideValue = CDbl(NN.InnerText)
                                Case XML_KEYS.RESISTANCE _
                                & XML_KEYS.FACTOR & XML_KEYS.UP
                                    Me.Layers(rowIndex).UpValue = CDbl(NN.InnerText)
                                Case XML_KEYS.RESISTANCE _
                                & XML_KEYS.FACTOR & XML_KEYS.UPGROUP
                                    Me.Layers(rowIndex).UpGroupValue = CDbl(NN.InnerText)
                            End Select
                        Next
                    ' Child elements with any other name are ignored.
                    Case Else
                End Select

            Next

        End Sub


        ''' <summary>
        ''' Scales each PileResistanceFactor in the list in place through AdjustFactors, from the
        ''' index GetInt(1) gives up to Count minus GetInt(0); a Nothing list is left alone. Calls
        ''' compound: applying 0.5 twice leaves 0.25 of the loaded values.
        ''' </summary>
        Public Shared Sub AdjustListFactors(ByRef Lst As List(Of PileResistanceFactor), ByRef MultiplyBy As Double)
            If Lst IsNot Nothing Then
                For i As Integer = BinaryResources.GetInt(1) To Lst.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    Lst(i).AdjustFactors(MultiplyBy)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Multiplies all four values of every row in place; for example, a row with tip 0.4 and
        ''' MultiplyBy 0.5 ends with tip 0.2. The unscaled values come back only by running a Set
        ''' method again or rereading XML.
        ''' </summary>
        Public Sub AdjustFactors(ByRef MultiplyBy As Double)
            For Each ROW As PileLayer In Me.Layers
                ROW.MultiplyBy(MultiplyBy)
            Next
        End Sub

        ''' <summary>
        ''' The four accessors index Layers directly with the same row scheme used by the Return_
        ''' methods, the Set methods and the XML NODE_NUMBER attribute.
        ''' </summary>
        Public Function TipResist(ByVal Boringtype As Integer) As Double
            Return Me.Layers(Boringtype).TipValue
        End Function
        Public Function SideResist(ByVal Boringtype As Integer) As Double
            Return Me.Layers(Boringtype).SideValue
        End Function
        Public Function UpResist(ByVal Boringtype As Integer) As Double
            Return Me.Layers(Boringtype).UpValue
        End Function
        Public Function UpGroupResist(ByVal Boringtype As Integer) As Double
            Return Me.Layers(Boringtype).UpGroupValue
        End Function
    End Class

    ''' <summary>
    ''' One row of resistance factors: four Doubles that the Set methods, ReadFromXML and MultiplyBy
    ''' change in place.
    ''' </summary>
    Public Class PileLayer

        ''' <summary>
        ''' Tip, side, uplift and group-uplift factors; on a new PileLayer any field not assigned
        ''' keeps the Double default 0.
        ''' </summary>
        Public TipValue, SideValue, UpValue, UpGroupValue As Double

        Sub New()

        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the four Double fields, so the returned copy changes
        ''' independently of the original.
        ''' </summary>
        Public Function Clone() As PileLayer
            Dim vb As New PileLayer

            vb = DirectCast(MemberwiseClone(), PileLayer)
            Return vb
        End Function
        ''' <summary>
        ''' Applies one factor to all four values; the ByRef argument is not changed.
        ''' </summary>
        Public Sub MultiplyBy(ByRef MultiplyBy As Double)
            TipValue *= MultiplyBy
            SideValue *= MultiplyBy
            UpValue *= MultiplyBy
            UpGroupValue *= MultiplyBy
        End Sub

    End Class

    ''' <summary>
    ''' Partial factors chosen either by ground model and boring type or by pile type and shaft
    ''' versus tip. The fields are per instance, start from BinaryResources values and are public,
    ''' so callers may replace them.
    ''' </summary>
    Public Class GammaFactors

        ''' <summary>
        ''' Ground-model factors returned by ReturnGroundModelTypeFactor.
        ''' </summary>
        Public GroundFactorA As Double = BinaryResources.GetDouble(502)
        Public GroundFactorB As Double = BinaryResources.GetDouble(4)
        Public GroundFactorC As Double = BinaryResources.GetDouble(897)
        Public GroundFactorD As Double = BinaryResources.GetDouble(1854)

        Public Const ZeroKind As Integer = 0
        Public Const OneKind As Integer = 1
        Public Const OneKindAlt As Integer = 1
        Public Const TwoKind As Integer = 2

        ''' <summary>
        ''' Model factors per pile kind for side and tip; ReturnModelPileTypeFactor multiplies
        ''' whichever one it picks by a reduction value.
        ''' </summary>
        Public ModelFactorTwoSide As Double = BinaryResources.GetDouble(502)
        Public ModelFactorOneSide As Double = BinaryResources.GetDouble(502)
        Public ModelFactorZeroSide As Double = BinaryResources.GetDouble(SoilCodeDefaults.ExcavateSlopeCode)
        Public ModelFactorTwoTip As Double = BinaryResources.GetDouble(SoilCodeDefaults.CodeFiftyTwo)
        Public ModelFactorOneTip As Double = BinaryResources.GetDouble(102)
        Public ModelFactorZeroTip As Double = BinaryResources.GetDouble(SoilCodeDefaults.ExcavateSlopeCode)

        ''' <summary>
        ''' Starts from the same resource value that ReturnModelPileTypeFactor uses as its micropile
        ''' reduction. That method reads the resource, not this field, so changing AuxiliaryFactor
        ''' does not alter its result.
        ''' </summary>
        Public AuxiliaryFactor As Double = BinaryResources.GetDouble(247)

        Public Const ZeroPileCode As Integer = 0
        Public Const TwoPileCode As Integer = 2
        Public Const OnePileCode As Integer = 1

        Sub New()

        End Sub

        ''' <summary>
        ''' Chooses between the two schemes: a True GroundModelType uses only Boring_Type. Otherwise
        ''' only PileType, IsShaftResist and MicroPile count, with MicroPile passed on as the
        ''' UseReductionValue flag.
        ''' </summary>
        Public Function ReturnGammaRD(ByRef GroundModelType As Boolean, ByRef Boring_Type As Integer, ByRef PileType As Integer, _
                                      ByVal MicroPile As Boolean, ByRef IsShaftResist As Boolean) As Double
            If GroundModelType Then
                Return ReturnGroundModelTypeFactor(Boring_Type)
            Else
                Return ReturnModelPileTypeFactor(PileType, IsShaftResist, MicroPile)
            End If
        End Function

        ''' <summary>
        ''' Select Case takes the first matching branch, so the literal 0 is tested before the
        ''' GetInt(0) value, and every other boring type gets GroundFactorD.
        ''' </summary>
        Public Function ReturnGroundModelTypeFactor(ByRef TypeOfBoring As Integer) As Double
            Select Case TypeOfBoring
                Case 0
                    Return GroundFactorA
                Case BinaryResources.GetInt(0)
                    Return GroundFactorB
                Case Else
                    Return GroundFactorD
            End Select

        End Function
        ''' <summary>
        ''' Returns a pile kind's model factor times a reduction value, which is GetDouble(9) by
        ''' default or GetDouble(247) when UseReductionValue is True. A True ShaftResist selects the
        ''' Tip fields and False the Side fields; for example, pile type 1 with ShaftResist True
        ''' returns ModelFactorOneTip times the reduction. Pile types other than 0, 1 and 2 use the
        ''' type 0 factors.
        ''' </summary>
        Public Function ReturnModelPileTypeFactor(ByRef TypeOfPile As Integer, ByVal ShaftResist As Boolean, Optional ByVal UseReductionValue As Boolean = False) As Double
            Dim ReductionValue As Double = BinaryResources.GetDouble(9)
            If UseReductionValue = True Then
                ReductionValue = BinaryResources.GetDouble(247)
            End If

            Select Case TypeOfPile
                Case 2

                    If ShaftResist = True Then

                        Return ModelFactorTwoTip * ReductionValue
                    Else
                        Return ModelFactorTwoSide * ReductionValue
                    End If

                Case 1

                    If ShaftResist = True Then
                        Return ModelFactorOneTip * ReductionValue
                    Else
                        Return ModelFactorOneSide * ReductionValue
                    End If

                Case 0

                    If ShaftResist = True Then
                        Return ModelFactorZeroTip * ReductionValue

                    Else
                        Return ModelFactorZeroSide * ReductionValue

                    End If

                Case Else

                    If ShaftResist = True Then
                        Return ModelFactorZeroTip * ReductionValue

                    Else
                        Return ModelFactorZeroSide * ReductionValue

                    End If

            End Select

        End Function

        ''' <summary>
        ''' MemberwiseClone copies every Double field, so the returned copy can be edited without
        ''' touching the original; the constants belong to the type and are not per-instance data.
        ''' </summary>
        Public Function Clone() As GammaFactors
            Dim r As New GammaFactors

            r = DirectCast(MemberwiseClone(), GammaFactors)
            Return r
        End Function


    End Class

    ''' <summary>
    ''' Four ModelCombination sets, one per pile type slot, plus a Type code that the two EC7
    ''' default methods set.
    ''' </summary>
    Public Class CodeItem
        Public ComboZero As ModelCombination
        Public ComboOne As ModelCombination
        Public ComboTwo As ModelCombination
        Public ComboThree As ModelCombination
        ''' <summary>
        ''' Set to GetInt(1) by the constructor and SetDefaultEC7_2023_GroundModel, and to GetInt(0)
        ''' by SetDefaultEC7_2023_ModelPile.
        ''' </summary>
        Public Type As Integer

        Public Const DefaultTypeCode As Integer = 0
        Public Const ModelType As Integer = 1

        Public Const ZeroTypeSlot As Integer = 0
        Public Const OneTypeSlot As Integer = 1
        Public Const TwoTypeSlot As Integer = 2
        Public Const ThreeTypeSlot As Integer = 3

        ''' <summary>
        ''' Creates all four combinations, so the default methods and ReturnCombBasedOnPileType find
        ''' them set unless a caller later assigns Nothing to a field.
        ''' </summary>
        Sub New()
            ComboZero = New ModelCombination
            ComboOne = New ModelCombination
            ComboTwo = New ModelCombination
            ComboThree = New ModelCombination
            Type = BinaryResources.GetInt(1)
        End Sub

        ''' <summary>
        ''' Writes all four factors of all four combinations, so no value from the constructor or an
        ''' earlier default call survives.
        ''' </summary>
        Public Sub SetDefaultEC7_2023_GroundModel()
            Me.Type = BinaryResources.GetInt(1)


            ComboZero.BaseFactor = BinaryResources.GetDouble(SoilCodeDefaults.ExcavateSlopeCode)
            ComboZero.SideFactor = BinaryResources.GetDouble(681)
            ComboZero.TipFactor = BinaryResources.GetDouble(102)
            ComboZero.SideTotalFactor = BinaryResources.GetDouble(SoilCodeDefaults.ExcavateSlopeCode)
            ComboOne.BaseFactor = BinaryResources.GetDouble(4)
            ComboOne.SideFactor = BinaryResources.GetDouble(102)
            ComboOne.TipFactor = BinaryResources.GetDouble(SoilCodeDefaults.ExcavateSlopeCode)
            ComboOne.SideTotalFactor = BinaryResources.GetDouble(SoilCodeDefaults.CodeFifty)
            ComboTwo.BaseFactor = BinaryResources.GetDouble(SoilCodeDefaults.CodeFiftyTwo)
            ComboTwo.SideFactor = BinaryResources.GetDouble(502)
            ComboTwo.TipFactor = BinaryResources.GetDouble(4)
            ComboTwo.SideTotalFactor = BinaryResources.GetDouble(4)
            ComboThree.BaseFactor = BinaryResources.GetDouble(83)
            ComboThree.SideFactor = BinaryResources.GetDouble(SoilCodeDefaults.CodeFifty)
            ComboThree.TipFactor = BinaryResources.GetDouble(SoilCodeDefaults.CodeFiftyTwo)
            ComboThree.SideTotalFactor = BinaryResources.GetDouble(83)
        End Sub
        ''' <summary>
        ''' Same layout as the ground-model defaults. Here ComboZero and ComboTwo receive identical
        ''' values, and ComboOne differs from them in SideFactor and TipFactor.
        ''' </summary>
        Public Sub SetDefaultEC7_2023_ModelPile()
            Me.Type = BinaryResources.GetInt(0)


            ComboZero.BaseFactor = BinaryResources.GetDouble(SoilCodeDefaults.ExcavateSlopeCode)
            ComboZero.SideFactor = BinaryResources.GetDouble(9)
            ComboZero.TipFactor = BinaryResources.GetDouble(102)
            ComboZero.SideTotalFactor = BinaryResources.GetDouble(502)
            ComboOne.BaseFactor = BinaryResources.GetDouble(SoilCodeDefaults.ExcavateSlopeCode)
            ComboOne.SideFactor = BinaryResources.GetDouble(102)
            ComboOne.TipFactor = BinaryResources.GetDouble(SoilCodeDefaults.ExcavateSlopeCode)
            ComboOne.SideTotalFactor = BinaryResources.GetDouble(502)
            ComboTwo.BaseFactor = BinaryResources.GetDouble(SoilCodeDefaults.ExcavateSlopeCode)
            ComboTwo.SideFactor = BinaryResources.GetDouble(9)
            ComboTwo.TipFactor = BinaryResources.GetDouble(102)
            ComboTwo.SideTotalFactor = BinaryResources.GetDouble(502)
            ComboThree.BaseFactor = BinaryResources.GetDouble(897)
            ComboThree.SideFactor = BinaryResources.GetDouble(SoilCodeDefaults.CodeFifty)
            ComboThree.TipFactor = BinaryResources.GetDouble(4)
            ComboThree.SideTotalFactor = BinaryResources.GetDouble(SoilCodeDefaults.CodeFiftyTwo)
        End Sub

        ''' <summary>
        ''' MemberwiseClone copies the four ModelCombination references, so the clone and the
        ''' original share the same combination objects. A factor changed through one is therefore
        ''' seen through the other; only Type is copied by value.
        ''' </summary>
        Public Function Clone() As CodeItem
            Dim ab As New CodeItem

            ab = DirectCast(MemberwiseClone(), CodeItem)
            Return ab
        End Function


        ''' <summary>
        ''' Maps pile types 0, 1 and 2 to ComboZero, ComboOne and ComboTwo, and any other value,
        ''' including negatives, to ComboThree. It returns ModelCombination.Clone of that field
        ''' rather than the stored object itself.
        ''' </summary>
        Public Function ReturnCombBasedOnPileType(ByRef PileType As Integer) As ModelCombination
            Select Case PileType
                Case 0
                    Return ComboZero.Clone
                Case 1
                    Return ComboOne.Clone
                Case 2
                    Return ComboTwo.Clone
                Case Else
                    Return ComboThree.Clone
            End Select

        End Function
    End Class


End Module
