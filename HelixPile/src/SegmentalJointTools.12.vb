' Reads shield machine profiles from XML, finds them in a list by tag, and saves, restores, copies
' and presets load combinations for the segmental lining. TbmProfile.ReadXML copies matching child
' elements into fields, and the two lookup functions scan a list for a tag. LoadCombination tags
' come from the shared SectionCount counter through GetNextTag. The constructor, and with it every
' preset factory, takes a new tag by default. WriteXMLlist saves the counter ahead of the items,
' and ReadXMLlist restores it and rebuilds items without taking new tags, so combinations created
' after a load continue numbering past the stored counter.
Imports System.ComponentModel

Partial Friend Module SegmentalJointTools


    ''' <summary>
    ''' Shield machine component
    ''' </summary>
    Partial Public Class TbmProfile

        ''' <summary>
        ''' Each child node is matched by LocalName, and unrecognised names are skipped, so fields
        ''' absent from the XML keep their current values. CInt, CDbl and CBool convert the inner
        ''' text and throw InvalidCastException on text they cannot parse, which stops the read
        ''' partway with earlier fields already assigned.
        ''' </summary>
        Public Sub ReadXML(ByRef nodelist As Xml.XmlNodeList)
            For Each node As Xml.XmlNode In nodelist

                Select Case node.LocalName
                    Case "Name"
                        Me.Name = node.InnerText
                    Case "TAG"
                        Me.TAG = node.InnerText

                    Case "Manufacturer"
                        Me.Manufacturer = node.InnerText
                    Case "NumberOfPads"
                        ' CInt rounds fractional text rather than rejecting it, so "2.5" becomes 2
                        ' under banker's rounding.
                        Me.NumberOfPads = CInt(node.InnerText)

                    Case "ForcePerPadShoe"
                        Me.ForcePerPadShoe = CDbl(node.InnerText)
                    Case "MaxPadThrust"
                        Me.MaxPadThrust = CDbl(node.InnerText)
                    Case "EffectiveRamShoeWidth"
                        Me.EffectiveRamShoeWidth = CDbl(node.InnerText)
                    Case "EffectiveRamShoeHeight"
                        Me.EffectiveRamShoeHeight = CDbl(node.InnerText)
                    Case "PadArea"
                        Me.PadArea = CDbl(node.InnerText)
                    Case "AppliedPressureUnderPadArea"
                        Me.AppliedPressureUnderPadArea = CDbl(node.InnerText)
                    Case "EccentricitySegmentToRamShoe"
                        Me.EccentricitySegmentToRamShoe = CDbl(node.InnerText)
                    Case "EccentricitySegmentToBearingArea"
                        Me.EccentricitySegmentToBearingArea = CDbl(node.InnerText)
                    Case "EccentricityMaxSegmentAndRamShoeContactArea"
                        Me.EccentricityMaxSegmentAndRamShoeContactArea = CDbl(node.InnerText)
                    Case "MyUnitSystem"
                        ' The unit system is stored as an integer code and read back with CInt.
                        Me.MyUnitSystem = CInt(node.InnerText)

                    Case "TBMdiameter"
                        Me.TBMdiameter = CDbl(node.InnerText)
                    Case "ExcavationDiameter"
                        Me.ExcavationDiameter = CDbl(node.InnerText)
                    Case "HasEPB"
                        ' CBool accepts "True" or "False", the form CStr produces, and numeric
                        ' text where zero is False.
                        Me.HasEPB = CBool(node.InnerText)
                    Case "EPBpressure"
                        Me.EPBpressure = CDbl(node.InnerText)
                    Case "NominalTorque"
                        Me.NominalTorque = CDbl(node.InnerText)
                    Case "BreaktrhoughTorque"
                        Me.BreaktrhoughTorque = CDbl(node.InnerText)
                    Case "TotalLength"
                        Me.TotalLength = CDbl(node.InnerText)
                    Case "ShieldLength"
                        Me.ShieldLength = CDbl(node.InnerText)

                    Case "RamShoeOutsideWidth"
                        Me.RamShoeOutsideWidth = CDbl(node.InnerText)
                    Case "RamShoeInnerWidth"
                        Me.RamShoeInnerWidth = CDbl(node.InnerText)
                    Case "RamShoeThickness"
                        Me.RamShoeThickness = CDbl(node.InnerText)
                    Case "mFriction"
                        Me.mFriction = CDbl(node.InnerText)
                End Select

            Next

        End Sub
        ''' <summary>
        ''' Returns the first item whose TAG equals the given string, so with duplicate tags later
        ''' items are never returned. Returns Nothing for a Nothing list, an empty list or no match,
        ''' so callers must check the result before use.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef Arp As List(Of TbmProfile), ByRef TAG As String) As TbmProfile

            ' Guarding Nothing here keeps the For Each from throwing on a missing list.
            If Arp Is Nothing Then Return Nothing
            If Arp.Count = 0 Then Return Nothing

            For Each item In Arp
                If item.TAG = TAG Then
                    Return item
                End If
            Next

            Return Nothing


        End Function

        ''' <summary>
        ''' Index counterpart of ReturnFromTag with the same first-match rule. For tags A, B, C and
        ''' a search for B, idx becomes 0 then 1, and 1 is returned. Every failure case returns -1
        ''' instead of Nothing.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef Arp As List(Of TbmProfile), ByRef TAG As String) As Integer

            If Arp Is Nothing Then Return -1
            If Arp.Count = 0 Then Return -1

            Dim idx As Integer = -1
            For Each item In Arp
                idx += 1
                If item.TAG = TAG Then
                    Return idx
                End If
            Next

            Return -1


        End Function

    End Class


    ''' <summary>
    ''' A combination of load cases applicable to the segmental lining
    ''' </summary>
    Partial Public Class LoadCombination

        ''' <summary>
        ''' IsSLS load combination : TRUE / FALSE
        ''' </summary>
        Public IsSLS As Boolean = False
        ''' <summary>
        ''' Marks the seismic presets. IsSLS marks the serviceability preset.
        ''' </summary>
        Public IsEQ As Boolean = False
        Public Name As String = "New combination"
        ''' <summary>
        ''' These defaults match the factors set by SetULS, so a plain New LoadCombination has the
        ''' same factors as the ultimate preset, with the name "New combination" and both flags
        ''' False.
        ''' </summary>
        Public DeadLoadFactor As Double = 1 + 0.83
        Public GroundPressure As Double = 1 + 0.83
        Public ImposedLoad As Double = 1 + 0.83
        Public DerailmentCollision As Double = 1 + 0.83
        Public HandlingLoad As Double = 0 + 0.6
        Public TBMramShoe As Double = 0 + 0.51
        Public EqLoad As Double = 0 + 0.8
        ''' <summary>
        ''' internally used combination id
        ''' </summary>
        Public TAG As String
        ''' <summary>
        ''' combination counter
        ''' </summary>
        Public Shared SectionCount As Integer = -1
        ''' <summary>
        ''' Writes a wrapper element carrying the id attribute, then the Counter, then one child per
        ''' item. Each child's id is its list position starting at 0, which is separate from its
        ''' TAG. An empty list still produces the wrapper and the Counter.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef mylist As List(Of LoadCombination), ByRef ID As String,
                                   Optional ByRef GENNAME As String = "SegmentalLiningLoadCombinationList")


            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("id", ID)
            ' Saving the shared counter lets ReadXMLlist restore it, so new tags made after
            ' loading do not repeat stored ones.
            w.WriteElementString("Counter", CStr(LoadCombination.SectionCount))

            Dim myIndex As Integer = -1
            For Each item In mylist
                myIndex += 1
                item.WriteToXML(w, CStr(myIndex))
            Next

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Appends to mylist without clearing it, so a caller reloading into an existing list must
        ''' empty it first. Nodes other than Counter and SegmentalLiningLoadCombination are ignored.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodelist As Xml.XmlNodeList, ByRef mylist As List(Of LoadCombination))
            For Each node As Xml.XmlNode In nodelist

                Dim mylocalname As String = node.LocalName
                Select Case mylocalname
                    Case "Counter"
                        ' Overwrites the shared counter for all LoadCombination instances, not
                        ' just this list.
                        LoadCombination.SectionCount = CInt(node.InnerText)
                    Case "SegmentalLiningLoadCombination"

                        ' Passing False keeps the counter unchanged, because the tag is expected
                        ' to come from the stored TAG element.
                        Dim singleCombo As New LoadCombination(False)
                        ' The item's own child elements are handed to its ReadXML before it is
                        ' added.
                        singleCombo.ReadXML(node.ChildNodes)
                        mylist.Add(singleCombo)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' With AssignID True the constructor calls GetNextTag, advancing the shared counter. With
        ''' False, TAG stays Nothing until assigned.
        ''' </summary>
        Public Sub New(Optional ByVal AssignID As Boolean = True)

            If AssignID = True Then
                Me.TAG = GetNextTag()
            End If

        End Sub
        ''' <summary>
        ''' Writes each field as a child element, using CStr for the Boolean and Double values, and
        ''' closes with TAG. An empty GENNAME or ID would be passed straight to the writer.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SegmentalLiningLoadCombination")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("id", ID)

            w.WriteElementString("IsSLS", CStr(IsSLS))
            w.WriteElementString("IsEQ", CStr(IsEQ))
            w.WriteElementString("Name", Name)
            w.WriteElementString("DeadLoadFactor", CStr(DeadLoadFactor))
            w.WriteElementString("GroundPressure", CStr(GroundPressure))
            w.WriteElementString("ImposedLoad", CStr(ImposedLoad))
            w.WriteElementString("DerailmentCollision", CStr(DerailmentCollision))
            w.WriteElementString("HandlingLoad", CStr(HandlingLoad))
            w.WriteElementString("TBMramShoe", CStr(TBMramShoe))
            ' The EqLoad field is written under the element name "EQ", so any reader must look for
            ' that name.
            w.WriteElementString("EQ", CStr(EqLoad))

            w.WriteElementString("TAG", TAG)
            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Copies the flags, the name and all factor fields into a fresh instance built with
        ''' AssignID False. The TAG is copied only when ReplicateId is True. Otherwise the clone's
        ''' TAG is Nothing and no tag number is used, so the caller must give it one, for example
        ''' from GetNextTag.
        ''' </summary>
        Public Function Clone(Optional ByVal ReplicateId As Boolean = False) As LoadCombination
            Dim result As New LoadCombination(False)
            result.IsSLS = Me.IsSLS
            result.IsEQ = Me.IsEQ
            result.Name = Me.Name
            result.DeadLoadFactor = Me.DeadLoadFactor
            result.GroundPressure = Me.GroundPressure
            result.ImposedLoad = Me.ImposedLoad
            result.DerailmentCollision = Me.DerailmentCollision
            result.HandlingLoad = Me.HandlingLoad
            result.TBMramShoe = Me.TBMramShoe
            result.EqLoad = Me.EqLoad
            If ReplicateId Then
                result.TAG = Me.TAG
            End If

            Return result
        End Function
        ''' <summary>
        ''' Increments before formatting. Starting from the initial -1, the first call returns
        ''' "loadg_0" and the second returns "loadg_1".
        ''' </summary>
        Public Shared Function GetNextTag() As String
            SectionCount += 1
            Return "loadg_" & CStr(SectionCount)
        End Function

        ''' <summary>
        ''' Each preset builds through New LoadCombination(True), so every call uses a new tag even
        ''' if the result is thrown away. The ultimate preset repeats the field defaults but sets
        ''' its own name.
        ''' </summary>
        Public Shared Function SetULS() As LoadCombination
            Return New LoadCombination(True) With {.IsSLS = False,
                                       .IsEQ = False,
                                       .Name = "Ultimate load comb.",
                                       .DeadLoadFactor = 1 + 0.83,
                                       .GroundPressure = 1 + 0.83,
                                       .ImposedLoad = 1 + 0.83,
                                       .DerailmentCollision = 1 + 0.83,
                                       .HandlingLoad = 0 + 0.6,
                                       .TBMramShoe = 0 + 0.51,
                                       .EqLoad = 0 + 0.8}
        End Function

        ''' <summary>
        ''' The only preset that sets IsSLS True. Most of its factors are 1, and the imposed-load
        ''' and earthquake factors are set separately.
        ''' </summary>
        Public Shared Function SetSLS() As LoadCombination
            Return New LoadCombination(True) With {.IsSLS = True,
                                       .IsEQ = False,
                                       .Name = "Serviceability load comb.",
                                       .DeadLoadFactor = 1,
                                       .GroundPressure = 1,
                                       .ImposedLoad = 0 + 0.51,
                                       .DerailmentCollision = 1,
                                       .HandlingLoad = 1,
                                       .TBMramShoe = 1,
                                       .EqLoad = 0 + 0.8}
        End Function
        ''' <summary>
        ''' Seismic presets set IsEQ True and EqLoad to 1. This one keeps the dead, ground, imposed
        ''' and handling factors at 1.
        ''' </summary>
        Public Shared Function SetFactorsSeismicMaxDesignEQ() As LoadCombination
            Return New LoadCombination(True) With {.IsSLS = False,
                                       .IsEQ = True,
                                       .Name = "Max. design seismic effect",
                                       .DeadLoadFactor = 1,
                                       .GroundPressure = 1,
                                       .ImposedLoad = 1,
                                       .DerailmentCollision = 0 + 0.8,
                                       .HandlingLoad = 1,
                                       .TBMramShoe = 0 + 0.8,
                                       .EqLoad = 1}
        End Function


        ''' <summary>
        ''' Same flags and EqLoad as the maximum seismic preset, but with lower dead, ground,
        ''' imposed and handling factors and its own name.
        ''' </summary>
        Public Shared Function SetFactorsSeismicOperatingDesignEQ() As LoadCombination
            Return New LoadCombination(True) With {.IsSLS = False,
                                       .IsEQ = True,
                                       .Name = "Oper. design seismic effect",
                                       .DeadLoadFactor = 0 + 0.51,
                                       .GroundPressure = 0 + 0.51,
                                       .ImposedLoad = 0 + 0.51,
                                       .DerailmentCollision = 0 + 0.8,
                                       .HandlingLoad = 0 + 0.8,
                                       .TBMramShoe = 0 + 0.8,
                                       .EqLoad = 1}
        End Function

    End Class

End Module
