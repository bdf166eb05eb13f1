Partial Module CodeTables
    ''' <summary>
    ''' Attachment keeps a named list of helical plates, tagged with the unit system their values
    ''' are in, and moves it between XML, other Attachment objects and a pile definition.
    ''' ReadFromXML converts each loaded plate from the saved unit system into the caller's.
    ''' ModifyUnits converts every plate and retags the unit index. CopyTo and the two Pass methods
    ''' copy plates one by one through Helical_Plate.CopyTo into new or target plate objects, not by
    ''' sharing the list.
    ''' </summary>
    Public Class Attachment
        Public Name As String
        Public Plates As New List(Of MOD_Helical.Helical_Plate)
        Public UnitIndex As Integer
        ''' <summary>
        ''' Name starts as "Default1", and U becomes the unit index the plate values are expressed
        ''' in.
        ''' </summary>
        Public Sub New(ByRef U As Integer)
            Name = "Default1"
            UnitIndex = U
        End Sub
        ''' <summary>
        ''' Writes the name, the unit index and the plates, passing each plate's list position as
        ''' its ID. Plates are written only when Count exceeds BinaryResources.GetInt(1), over the
        ''' positions from that index to Count minus BinaryResources.GetInt(0).
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("DefinedPileConfiguration")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("MyUnits", UnitIndex)

            If Plates.Count > BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To Plates.Count - BinaryResources.GetInt(0)
                    Plates(i).WriteToXML(w, i)
                Next
            End If

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Rebuilds the plate list from the child nodes in document order. A plate is converted
        ''' only when UnitIndex differs from MyUnits at the moment that plate is read. The MyUnits
        ''' element must therefore come before the PipeLayer elements; plates read earlier are
        ''' compared against whatever UnitIndex held before.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As System.Xml.XmlNode, ByRef MyUnits As Integer)

            Plates.Clear()
            For Each Xls As System.Xml.XmlNode In XL.ChildNodes
                Select Case Xls.LocalName

                    Case "Name"
                        Name = Xls.InnerText

                    Case "MyUnits"
                        ' InnerText is converted to Integer implicitly, so non-numeric text
                        ' throws.
                        UnitIndex = Xls.InnerText

                    Case "PipeLayer"
                        Dim LL As New MOD_Helical.Helical_Plate
                        LL.ReadFromXML(Xls)
                        If UnitIndex <> MyUnits Then
                            ' The converter maps from the saved unit entry to the caller's. Both
                            ' unit indexes are offset by BinaryResources.GetInt(0) before indexing
                            ' MaterialTable, and passing True asks ModifyUnits to round.
                            Dim U As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(UnitIndex - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(MyUnits - BinaryResources.GetInt(0)))
                            LL.ModifyUnits(U, True)
                        End If
                        Plates.Add(LL)

                End Select
            Next


        End Sub
        ''' <summary>
        ''' Converts the plates with a converter built by the caller and records MyUnits as the new
        ''' unit index. Utemp must already map from the current unit system to MyUnits, because this
        ''' method builds no converter of its own.
        ''' </summary>
        Public Sub ModifyUnits(ByRef Utemp As UnitConversions.UnitConversion, ByVal DoRound As Boolean, ByRef MyUnits As Integer)
            UnitIndex = MyUnits
            If Plates.Count > BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To Plates.Count - BinaryResources.GetInt(0)
                    Plates(i).ModifyUnits(Utemp, DoRound)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Replaces the pile's plates with copies of this configuration's plates and sets
        ''' UseDifferentPlates. When Count is not above BinaryResources.GetInt(1), the pile is left
        ''' untouched.
        ''' </summary>
        Public Sub PassConfigurationToPile(ByRef PDefinition As MOD_Helical.Helical_Anchor)
            If Plates.Count > BinaryResources.GetInt(1) Then
                ' Clearing MyPlates first makes ReDim Preserve create a fresh array of N+1 slots,
                ' so none of the old plates are kept.
                PDefinition.MyPlates = Nothing
                Dim N As Integer = Plates.Count - BinaryResources.GetInt(0)
                ReDim Preserve PDefinition.MyPlates(N)
                PDefinition.UseDifferentPlates = True
                For i = BinaryResources.GetInt(1) To N
                    Plates(i).CopyTo(PDefinition.MyPlates(i))
                Next
            End If
        End Sub
        ''' <summary>
        ''' Replaces this configuration with copies of the pile's plates and clears the name. With
        ''' AutoName, each plate the loop visits adds an underscore and its Dh, rounded to the
        ''' project's RoundingDigits. For example, plates with Dh 8 and 10 give the name "_8_10".
        ''' When the pile has too few plates, the list and the name are both left empty.
        ''' </summary>
        Public Sub PassPileSectionPlatesToConfig(ByRef PDefinition As MOD_Helical.Helical_Anchor, Optional ByVal AutoName As Boolean = True)
            Plates.Clear()
            Name = ""

            If PDefinition.MyPlates.Count > BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To PDefinition.MyPlates.Count - BinaryResources.GetInt(0)
                    Dim tempLayer As New MOD_Helical.Helical_Plate()
                    PDefinition.MyPlates(i).CopyTo(tempLayer)
                    Plates.Add(tempLayer)
                Next

                If AutoName Then
                    For i = BinaryResources.GetInt(1) To Plates.Count - BinaryResources.GetInt(0)
                        Name += "_" & Math.Round(Plates(i).Dh, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Overwrites H2's name, units and plates with copies of this configuration's values. H2
        ''' must already exist, because the method fills it and never creates one.
        ''' </summary>
        Public Sub CopyTo(ByRef H2 As Attachment)
            H2.Name = Name
            H2.UnitIndex = UnitIndex
            H2.Plates.Clear()
            If Plates.Count > BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To Plates.Count - BinaryResources.GetInt(0)
                    Dim L As New MOD_Helical.Helical_Plate
                    Plates(i).CopyTo(L)
                    H2.Plates.Add(L)
                Next
            End If
        End Sub
    End Class
    Public Structure SectionProperties
        Public OuterDiameter, WallThickness, Area, MomentOfInertia, SectionModulusXX, PlasticModulusXX, SectionModulusXY, RadiusOfGyration, TorsionalConstant As Double
    End Structure
End Module
