''' <summary>
''' Holds a list of material records, each with a table of points, and moves that list between code,
''' unit systems and XML. SetStandardMaterials fills a list with one built-in record whose points
''' pair a bar diameter (kept in Thickness) with a strength (kept in Angle) in SI, converted to
''' another system when asked. Whenever the points change, ResetDfys must run to rebuild the
''' parallel Thicknesses and Angles arrays that GetFy searches; SetStandardASTM_D7957, ReadFromXML
''' and Clone each call it as their last step. Each record writes to a Material element with its
''' points as Point children, and reading reverses that mapping.
''' </summary>
Module MaterialLibrary
    Public Class Laminate
        Public Name As String
        Public ElasticModulus As Double
        Public Plies As New List(Of Ply)
        Public ShearModulus As Double
        Public Type As Integer
        Public Const TypeStandard As Integer = 0
        Public Const TypeCustom As Integer = 1
        Public Thicknesses() As Double
        Public Angles() As Double
        ''' <summary>
        ''' Converts every record in place; the list object itself is never replaced.
        ''' </summary>
        Public Shared Sub ModifyUnitsList(ByRef L As List(Of Laminate), ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            For Each M As Laminate In L
                M.ModifyUnits(U, DoRound)
            Next
        End Sub
        ''' <summary>
        ''' Scales the modulus by U.E and ShearModulus by U.Gravity, then each point; the cached
        ''' arrays are not touched, so callers must run ResetDfys afterwards for GetFy to see the
        ''' new values.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ElasticModulus *= U.E
            ShearModulus *= U.Gravity
            For Each P As Ply In Plies
                P.ModifyUnits(U, DoRound)
            Next
        End Sub
        Public Sub ResetDfys()
            Me.Thicknesses = Nothing
            Me.Angles = Nothing
            ' NP is the last index, so the arrays are built only when there are at least two
            ' points; with zero or one point they stay Nothing. The standard record has nine
            ' points, giving NP = 8 and arrays of nine elements.
            Dim NP As Integer = Plies.Count - 1
            If NP > 0 Then
                ReDim Thicknesses(NP), Angles(NP)
                For i As Integer = 0 To NP
                    Me.Thicknesses(i) = Plies(i).Thickness
                    Me.Angles(i) = Plies(i).Angle
                Next
            End If
        End Sub
        ''' <summary>
        ''' A standard GFRP bar of ASTM D7957: E 44,800 MPa and, for each bar diameter (mm), the
        ''' guaranteed tensile strength (MPa) that the standard's minimum tensile load gives over the
        ''' bar's nominal area, from No. 2 to No. 10; in the unit system given.
        ''' </summary>
        Public Sub SetStandardASTM_D7957(ByVal i_Units As Integer)
            Dim Diameters() As Double = {6.35, 9.53, 12.7, 15.9, 19.1, 22.2, 25.4, 28.7, 32.3}
            Dim Strengths() As Double = {841, 827, 745, 648, 641, 600, 586, 565, 531}
            Name = "ASTM D7957"
            Type = TypeStandard
            ElasticModulus = 44800
            ' Clearing first keeps a second call from appending another nine points to the table.
            Plies.Clear()
            For i = 0 To Diameters.GetUpperBound(0)
                Plies.Add(New Ply With {.Thickness = Diameters(i), .Angle = Strengths(i)})
            Next
            Dim SI As Integer = UnitConversions.UnitConversion.enumUnitSystem.SI
            ' The tables above are in SI; a unit code of zero or below, or SI itself, leaves them
            ' as written, otherwise they are scaled without rounding. ResetDfys runs after this so
            ' the arrays hold the converted values.
            If i_Units > 0 AndAlso i_Units <> SI Then ModifyUnits(UnitConversions.DetermineUnitConvertor(i_Units, SI), False)
            ResetDfys()
        End Sub
        ''' <summary>
        ''' Replaces the contents of the caller's list with a single standard record in the given
        ''' unit system.
        ''' </summary>
        Public Shared Sub SetStandardMaterials(ByRef L As List(Of Laminate), ByRef i_Units As Integer)
            L.Clear()
            Dim M As New Laminate
            Call M.SetStandardASTM_D7957(i_Units)
            L.Add(M)
        End Sub
        Public Shared Sub WriteMaterialsToXML(ByRef x As Xml.XmlWriter, ByRef L As List(Of Laminate))
            ' Write the materials list to xml.
            x.WriteStartElement("Materials")
            x.WriteAttributeString("Type", "List")
            For Each M As Laminate In L
                ' Each record's name is reused as its ID attribute.
                M.WriteToXML(x, M.Name)
            Next
            x.WriteEndElement()
        End Sub
        Public Shared Sub ReadMaterialsFromXML(ByRef x As Xml.XmlNodeList, ByRef L As List(Of Laminate))
            ' Read the materials list from xml
            L.Clear()
            ' For each material read from xml
            For Each xn As Xml.XmlNode In x
                ' Only Material children are read and anything else is skipped. The list was
                ' cleared first, so a throw partway through leaves it holding the records read so
                ' far.
                Select Case xn.LocalName
                    Case "Material"
                        Dim M As New Laminate
                        ' Read the material
                        M.ReadFromXML(xn.ChildNodes)
                        ' Insert to list
                        L.Add(M)
                End Select
            Next
        End Sub
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("Material")
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("Name", Name)
            x.WriteElementString("E", ElasticModulus)
            ' ShearModulus is stored under the element name Density, and ReadFromXML maps it back
            ' from the same name, so both sides must change together.
            x.WriteElementString("Density", ShearModulus)
            x.WriteElementString("Type", Type)
            ' Point IDs are the zero-based position in Plies, converted to text on the call.
            Dim i As Integer = -1
            For Each P As Ply In Plies
                i += 1
                P.WriteToXML(x, i)
            Next
            x.WriteEndElement()
        End Sub
        Public Sub ReadFromXML(ByRef x1 As Xml.XmlNodeList)
            ' Points are cleared first so reading into an existing record replaces its table;
            ' Name, E, Density and Type keep their old values when their elements are absent.
            Plies.Clear()
            For Each xn As Xml.XmlNode In x1
                Select Case xn.LocalName
                    Case "Name"
                        Name = xn.InnerText
                    Case "E"
                        ' Text is turned into a number by Visual Basic's implicit conversion, so
                        ' non-numeric text throws out of this method.
                        ElasticModulus = xn.InnerText
                    Case "Density"
                        ShearModulus = xn.InnerText
                    Case "Type"
                        Type = xn.InnerText
                    Case "Point"
                        Dim P As New Ply
                        P.ReadFromXML(xn.ChildNodes)
                        Plies.Add(P)
                End Select
            Next
            ResetDfys()
        End Sub
        Public Shared Function writeToXMLString(ByRef L As List(Of Laminate)) As String
            Dim sb As New System.Text.StringBuilder
            Try
                ' Make a new XmlWriter that writes to the string builder.
                Dim xmlSettings As New System.Xml.XmlWriterSettings()
                xmlSettings.Indent = True
                xmlSettings.IndentChars = " "
                xmlSettings.Encoding = New System.Text.UTF8Encoding
                ' Any failure while building or writing returns an empty string rather than
                ' partial XML.
                Dim x As Xml.XmlWriter = Xml.XmlWriter.Create(sb, xmlSettings)
                ' Write to XML.
                Call WriteMaterialsToXML(x, L)
                ' Flush and close the text writer.
                x.Flush()
                x.Close()
            Catch ex As Exception
                Return ""
            End Try
            Return sb.ToString
        End Function
        Public Shared Function readXMLString(ByRef S As String, ByRef L As List(Of Laminate)) As Boolean
            ' Make a new XMLTextReader that reads from the stream.
            Try
                ' Any parse or read failure is reported as False; by then L may already have been
                ' cleared and partly filled.
                Dim x As Xml.XmlReader = Xml.XmlReader.Create(New System.IO.StringReader(S))
                Dim xd As New Xml.XmlDocument
                Call xd.Load(x)
                Dim xnList As Xml.XmlNodeList
                xnList = xd.SelectNodes("/XML_Data")
                For Each xn As Xml.XmlNode In xnList
                    Select Case xn.LocalName
                        Case "Materials"
                            ' Read the materials from xml.
                            Call ReadMaterialsFromXML(xn.ChildNodes, L)
                    End Select
                Next
                x.Close()
            Catch ex As Exception
                Return False
            End Try
            Return True
        End Function
        Public Function GetFy(ByRef DP As Double) As Double
            ' Passes the cached arrays and DP to Find_VALatX, which writes its result into this
            ' function's own return variable; when it reports True that value is returned,
            ' otherwise a fallback value from BinaryResources is returned.
            If GeometryHelpers.Find_VALatX(Thicknesses, Angles, DP, GetFy, 0) Then
                Return GetFy
            End If
            Return BinaryResources.GetDouble(8)
        End Function
        Public Function Clone() As Laminate
            Dim M As New Laminate
            M.Name = Name
            M.ElasticModulus = ElasticModulus
            M.Type = Type
            M.ShearModulus = ShearModulus
            ' Points are copied into new Ply objects, so the clone's table can be changed or
            ' converted without touching this record; the clone's arrays are then rebuilt from
            ' those copies.
            For Each itm As Ply In Plies
                Dim plyCopy As New Ply
                itm.CopyTo(plyCopy)
                M.Plies.Add(plyCopy)
            Next
            Call M.ResetDfys()
            Return M
        End Function
        Public Shared Sub CopyList(ByRef L1 As List(Of Laminate), ByRef L2 As List(Of Laminate))
            ' L2 is emptied and refilled with clones, so the two lists share no records
            ' afterwards.
            L2.Clear()
            For Each itm As Laminate In L1
                L2.Add(itm.Clone)
            Next
        End Sub
    End Class

    Public Class Ply
        Public Thickness As Double
        Public Angle As Double
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Thickness *= U.Dx
            Angle *= U.DensityFactor
            ' Rounding uses U.j digits for Thickness and U.n digits for Angle;
            ' Laminate.ModifyUnits forwards DoRound unchanged.
            If DoRound Then
                Thickness = Math.Round(Thickness, U.j)
                Angle = Math.Round(Angle, U.n)
            End If
        End Sub
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            x.WriteStartElement("Point")
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("f", Thickness)
            x.WriteElementString("D", Angle)
            x.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Unrecognised children are ignored, and a missing f or D leaves the current value in
        ''' place, which is 0 for a new Ply.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x1 As Xml.XmlNodeList)
            For Each xn As Xml.XmlNode In x1
                Select Case xn.LocalName
                    Case "f"
                        Thickness = xn.InnerText
                    Case "D"
                        Angle = xn.InnerText
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Copies both values into an existing Ply supplied by the caller, so d2 must not be
        ''' Nothing.
        ''' </summary>
        Public Sub CopyTo(ByRef d2 As Ply)
            d2.Thickness = Thickness
            d2.Angle = Angle
        End Sub
    End Class
End Module
