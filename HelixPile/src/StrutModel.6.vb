Option Compare Text

Partial Module StrutModel
    Partial Public Class Strut
        ' Element name of each strut in a list, as WriteXMLlist writes it
        Private Const c2dTypeName As String = "strutSection"

        ''' <summary>
        ''' Rebuilds ResultList from the children of a list element. The list is cleared first, so
        ''' input with no matching children leaves it empty. Under Option Compare Text, the Select
        ''' Case name matching ignores case.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef N As System.Xml.XmlNodeList, ByRef ResultList As List(Of Strut))
            ResultList.Clear()
            For Each bNode As System.Xml.XmlNode In N
                Dim Lcase As String = bNode.LocalName
                Select Case Lcase
                    ' Reading a DataClassVersion element overwrites the shared FormatVersion,
                    ' which GetNextTag also uses as its counter, so tags generated later in the
                    ' loop continue from that number; CInt throws when the text is not numeric.
                    Case "DataClassVersion"
                        FormatVersion = CInt(bNode.InnerText)
                        Continue For
                    Case c2dTypeName
                        'exit to handle parse
                    Case Else
                        Continue For 'skip unknown title
                End Select

                ' Constructing with True already draws one tag from GetNextTag before ReadXML
                ' parses the element's children into the new strut.
                Dim tmpItem As New Strut(True)
                tmpItem.ReadXML(bNode.ChildNodes)

                ' A second GetNextTag call here advances the shared counter again, so tags drawn
                ' during one read need not be consecutive.
                If tmpItem.TAG = "" Then tmpItem.TAG = GetNextTag()
                ResultList.Add(tmpItem)
            Next
        End Sub
        ''' <summary>
        ''' Writes one strut as an element named by GENNAME with an ID attribute. The plate,
        ''' connector, list and profile helpers nest their own elements inside it, so all of them
        ''' must finish before the closing WriteEndElement. Boolean, Integer and Double fields reach
        ''' WriteElementString through implicit conversion to text.
        ''' </summary>
        Public Sub WriteToXML(ByRef wrtr As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            wrtr.WriteStartElement(GENNAME)
            wrtr.WriteAttributeString("ID", ID)

            wrtr.WriteElementString("Name", Name)
            wrtr.WriteElementString("Manufacturer", Manufacturer)
            wrtr.WriteElementString("TAG", TAG)

            WriteStrutToXML(wrtr, MainStrutSection)
            WriteStrutPlateStiffenerConnection(wrtr, "StartPlate", StartPlate)
            WriteStrutPlateStiffenerConnection(wrtr, "EndPlate", EndPlate)
            WriteStrutPlateStiffenerConnection(wrtr, "StartStrutPlate", StartStrutPlate)
            WriteStrutPlateStiffenerConnection(wrtr, "EndStrutPlate", EndStrutPlate)
            WriteStrutConnector(wrtr, "StartConnector", StartConnector)
            WriteStrutConnector(wrtr, "EndConnector", EndConnector)

            wrtr.WriteElementString("UseJack", UseJack)
            wrtr.WriteElementString("JackType", JackType)
            wrtr.WriteElementString("Lhydraulics", Lhydraulics)
            wrtr.WriteElementString("Ahydraulics", Ahydraulics)
            wrtr.WriteElementString("Efluid", Efluid)
            wrtr.WriteElementString("Dhydraulic", Dhydraulic)
            wrtr.WriteElementString("DhydInner", DhydInner)
            wrtr.WriteElementString("LHydraulicUnit", LHydraulicUnit)
            wrtr.WriteElementString("HYD_Lmax", HYD_Lmax)
            wrtr.WriteElementString("HYD_Lmin", HYD_Lmin)
            wrtr.WriteElementString("HYD_Lout", HYD_Lout)
            wrtr.WriteElementString("NumberOfHydraulicUnits", NumberOfHydraulicUnits)


            wrtr.WriteElementString("Lconnect", Lconnect)
            WriteDoubleListToXML(wrtr, "STDL", StandardLengths)
            wrtr.WriteElementString("TransitionsAreSymmetrical", Me.TransitionsAreSymmetrical)
            WriteStrutTransitionListToXML(wrtr, "LeftTransitions", Me.LeftTransitions)
            WriteStrutTransitionListToXML(wrtr, "RightTransitions", Me.RightTransitions)

            wrtr.WriteElementString("HasRatedStrength", Me.HasRatedStrength)
            wrtr.WriteElementString("Pall", Pall)
            wrtr.WriteElementString("Pyield", Pyield)
            wrtr.WriteElementString("FySteel", FySteel)
            WriteStrutCapacityEnvelopeProfilesToXML(wrtr, "CapProfiles", CapProfiles)

            wrtr.WriteEndElement() 'main element
        End Sub


    End Class

End Module
