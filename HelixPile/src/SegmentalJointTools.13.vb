' Saves design load combinations and tunnel gasket and bursting results to XML and loads them
' back, taking every element name from resource strings. LoadCombination fills its factors from
' child nodes and offers lookups by TAG within a list. GasketResult writes its bolt, relaxation
' and pressure values, then its FractionBuilder and any BurstResult entries as nested elements,
' and reads them back by matching the same names. The list writer gives each item its zero-based
' position as TAG, and the list reader creates a new GasketResult for each matching child and
' appends it.
Partial Module SegmentalJointTools
    Partial Public Class LoadCombination


        ''' <summary>
        ''' Each child node whose LocalName matches a resource name sets that field. Unknown nodes
        ''' are ignored, and an absent node leaves its field unchanged. InnerText is converted
        ''' implicitly to the field's type, so text that is not a number throws when it is assigned
        ''' to a numeric field.
        ''' </summary>
        Sub ReadXML(ByRef nodes As System.Xml.XmlNodeList)


            For Each x As System.Xml.XmlNode In nodes
                Select Case x.LocalName
                    Case My.Resources.IsSLS : IsSLS = x.InnerText
                    Case My.Resources.IsEQ : IsEQ = x.InnerText
                    Case My.Resources.Name : Name = x.InnerText
                    Case My.Resources.DeadLoadFactor : DeadLoadFactor = x.InnerText
                    Case My.Resources.GroundPressure : GroundPressure = x.InnerText
                    Case My.Resources.ImposedLoad : ImposedLoad = x.InnerText
                    Case My.Resources.DerailmentCollision : DerailmentCollision = x.InnerText
                    Case My.Resources.HandlingLoad : HandlingLoad = x.InnerText
                    Case My.Resources.TBMramShoe : TBMramShoe = x.InnerText
                    Case My.Resources.EQ : EqLoad = x.InnerText
                    Case My.Resources.TAG : TAG = x.InnerText
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Linear search that returns the first item whose TAG equals tag, so the earliest of any
        ''' duplicates wins. A Nothing list, an empty list and no match all return Nothing.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef list As List(Of LoadCombination), ByRef tag As String) As LoadCombination
            If list Is Nothing Then Return Nothing
            If list.Count = 0 Then Return Nothing


            For Each x As LoadCombination In list
                If x.TAG = tag Then Return x
            Next
            Return Nothing
        End Function


        ''' <summary>
        ''' Return -1 If Fail
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef list As List(Of LoadCombination), ByRef tag As String) As Integer
            If list Is Nothing Then Return -1
            If list.Count = 0 Then Return -1

            ' Starting at -1 makes the first increment give 0, which matches List indexing. For
            ' example, a match on the third item returns 2.
            Dim ii As Integer = -1
            For Each x As LoadCombination In list
                ii += 1
                If x.TAG = tag Then Return ii
            Next
            Return -1
        End Function


    End Class
    Public Class GasketResult
        Public BoltTension As Double
        Public BoltShear As Double
        Public BoltTallow As Double
        Public BoltStressCheck As Double
        Public InitialForce As Double
        Public dxRelax As Double
        Public Frelax As Double
        Public gap As Double
        Public offset As Double
        Public relaxPercent As Double
        Public MaxPressure As Double
        Public LoadFactor As Double
        ''' <summary>
        ''' Created with the object, so the Count check in WriteToXML and the appends in ReadXML
        ''' need no Nothing check.
        ''' </summary>
        Public BurstRes As New List(Of BurstResult)
        Public MyXML As New FormulaFormatting.FractionBuilder

        ''' <summary>
        ''' Writes one element named GENNAME with ID as its TAG attribute. InitialForce is stored
        ''' under the F0 name and LoadFactor under the LF name, so ReadXML has to use the same
        ''' resource keys for the values to load.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TunnelGasketResults")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(My.Resources.TAG, ID)
            w.WriteElementString(My.Resources.BoltTension, BoltTension)
            w.WriteElementString(My.Resources.BoltShear, BoltShear)
            w.WriteElementString(My.Resources.BoltTallow, BoltTallow)
            w.WriteElementString(My.Resources.BoltStressCheck, BoltStressCheck)
            w.WriteElementString(My.Resources.F0, InitialForce)
            w.WriteElementString(My.Resources.dxRelax, dxRelax)
            w.WriteElementString(My.Resources.Frelax, Frelax)
            w.WriteElementString(My.Resources.gap, gap)
            w.WriteElementString(My.Resources.offset, offset)
            w.WriteElementString(My.Resources.relaxPercent, relaxPercent)
            w.WriteElementString(My.Resources.MaxPressure, MaxPressure)
            w.WriteElementString(My.Resources.LF, LoadFactor)

            If MyXML IsNot Nothing Then
                ' Saved as a child element under the MyXML name, which ReadXML passes back to
                ' MyXML.ReadXML.
                MyXML.SaveToXML(w, My.Resources.MyXML, My.Resources.k39)
            End If
            ' An empty list writes no list element, so reading that data leaves BurstRes as it
            ' was.
            If BurstRes.Count > 0 Then
                BurstResult.WriteXMLlist(w, BurstRes, My.Resources.BurstingResultsList, My.Resources.BurstingJaja)
            End If

            w.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Scalar fields are assigned directly. MyXML and the bursting list are read from the
        ''' matching node's children. Bursting results are appended to the existing BurstRes, so
        ''' reading into the same object twice duplicates them.
        ''' </summary>
        Sub ReadXML(ByRef nodes As System.Xml.XmlNodeList)


            For Each x As System.Xml.XmlNode In nodes
                Select Case x.LocalName
                    Case My.Resources.BoltTension : BoltTension = x.InnerText
                    Case My.Resources.BoltShear : BoltShear = x.InnerText
                    Case My.Resources.BoltTallow : BoltTallow = x.InnerText
                    Case My.Resources.BoltStressCheck : BoltStressCheck = x.InnerText
                    Case My.Resources.F0 : InitialForce = x.InnerText
                    Case My.Resources.dxRelax : dxRelax = x.InnerText
                    Case My.Resources.Frelax : Frelax = x.InnerText
                    Case My.Resources.gap : gap = x.InnerText
                    Case My.Resources.offset : offset = x.InnerText
                    Case My.Resources.relaxPercent : relaxPercent = x.InnerText
                    Case My.Resources.MaxPressure : MaxPressure = x.InnerText
                    Case My.Resources.LF : LoadFactor = x.InnerText
                    Case My.Resources.MyXML : MyXML.ReadXML(x.ChildNodes)
                    Case My.Resources.BurstingResultsList : BurstResult.ReadXMLlist(x.ChildNodes, BurstRes)
                End Select
            Next

        End Sub

        Public Shared Sub WriteXMLlist(ByRef writer As Xml.XmlWriter, ByRef list As List(Of GasketResult), ByRef id As String, Optional ByRef elementName As String = "TunnelGasketResultsList")
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(My.Resources.ID, id)


            ' The position becomes each item's ID, starting at 0. The Integer is converted to
            ' String for the ByRef ID parameter.
            Dim i As Integer = -1
            For Each x As GasketResult In list
                i += 1
                x.WriteToXML(writer, i)
            Next


            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' New results are appended to list, which must not be Nothing, and nodes with any other
        ''' name are skipped. The TAG attribute written for each item is not read back, so order
        ''' alone carries the position.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef list As List(Of GasketResult))
            For Each x As Xml.XmlNode In nodes
                Select Case x.LocalName
                    Case My.Resources.TunnelGasketResults
                        Dim d As New GasketResult
                        d.ReadXML(x.ChildNodes)
                        list.Add(d)
                End Select
            Next
        End Sub

    End Class

    Partial Public Class BurstResult
        ''' <summary>
        ''' Holds one bursting check's inputs and outputs, written as a nested element of
        ''' GasketResult.
        ''' </summary>
        Public Describe As String

        Public LeverArm As Double
        Public LeverArmUltimate As Double
        Public GroovePressure As Double
        Public GrooveForce As Double
        Public shearLength As Double
        Public shearStressSLS As Double
        Public shearStressULS As Double
        Public vcShearStrength As Double
        Public ShearRatio As Double
        Public AsReq As Double

        Public MyXML As New FormulaFormatting.FractionBuilder

        ''' <summary>
        ''' Same layout as GasketResult.WriteToXML, with no nested list. Describe is written as text
        ''' and the numeric fields are converted to strings.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "TunnelGasketBurstingResults")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(My.Resources.TAG, ID)

            w.WriteElementString(My.Resources.Describe, Describe)
            ' LeverArm is stored under the zB name, LeverArmUltimate under zBU and, further down,
            ' ShearRatio under RAT_vc, so a reader has to match those keys and not the field
            ' names.
            w.WriteElementString(My.Resources.zB, LeverArm)
            w.WriteElementString(My.Resources.zBU, LeverArmUltimate)
            w.WriteElementString(My.Resources.GroovePressure, GroovePressure)
            w.WriteElementString(My.Resources.GrooveForce, GrooveForce)
            w.WriteElementString(My.Resources.shearLength, shearLength)
            w.WriteElementString(My.Resources.shearStressSLS, shearStressSLS)
            w.WriteElementString(My.Resources.shearStressULS, shearStressULS)
            w.WriteElementString(My.Resources.vcShearStrength, vcShearStrength)
            w.WriteElementString(My.Resources.RAT_vc, ShearRatio)
            w.WriteElementString(My.Resources.AsReq, AsReq)

            ' Skipped when MyXML has been set to Nothing, and the element is still closed
            ' correctly.
            If MyXML IsNot Nothing Then
                MyXML.SaveToXML(w, My.Resources.MyXML, My.Resources.k39)
            End If

            w.WriteEndElement()
        End Sub


    End Class


End Module
