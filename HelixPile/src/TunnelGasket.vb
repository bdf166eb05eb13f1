''' <summary>
''' Models a tunnel gasket as a width plus two sets of curves, gap diagrams and water-tightness
''' diagrams, and moves it to and from XML. Each curve is a GasketDiagram holding a Position and a
''' list of points. Cloning, writing and reading a gasket hand each list to the matching
''' GasketDiagram members. A shared counter hands out tags; its value is saved with gasket lists and
''' restored on reading, so tags issued after a load continue from the saved count. Loaded or
''' default values in another unit system are rescaled through ModifyUnits, and
''' FindYvalueAtX/FindXvalueAtY interpolate between the two diagrams whose Positions bracket a gap.
''' </summary>
Module GasketModule
    Public Class TunnelGasket
        ''' <summary>
        ''' Shared by every instance: GetNextTag increments it and ReadXMLlist overwrites it from
        ''' the file, so it counts process-wide rather than per list.
        ''' </summary>
        Public Shared TagCounter As Integer = 0
        Public Name As String
        Public Manufacturer As String
        Public Model As String
        ''' <summary>
        ''' Lookup key for ReturnFromTag and ReturnIndexFromTag; it stays Nothing unless the
        ''' constructor is asked for one, Clone assigns one or ReadXML reads one.
        ''' </summary>
        Public TAG As String
        Public describe As String
        Public WidthMM As Double
        ''' <summary>
        ''' ReadXML replaces these lists rather than appending to them, because
        ''' GasketDiagram.ReadXMLlist assigns a new list to its ByRef argument.
        ''' </summary>
        Public GapDiagrams As List(Of GasketDiagram) = New List(Of GasketDiagram)
        Public WaterTightnessDiagrams As List(Of GasketDiagram) = New List(Of GasketDiagram)

        ''' <summary>
        ''' With ND False no tag is drawn, so the shared counter only advances when a new identity
        ''' is wanted; Clone and the readers pass False and fill TAG themselves.
        ''' </summary>
        Public Sub New(Optional ND As Boolean = False)
            If ND = True Then
                TAG = GetNextTag()
            End If
        End Sub

        Public Shared Function GetNextTag() As String
            ' The increment comes before the read, so with the counter at 4 the tag returned is
            ' "NNN5" and the counter is left at 5.
            TagCounter += 1
            Return "NNN" & CStr(TagCounter)
        End Function

        ''' <summary>
        ''' Scalar fields are copied and each diagram is cloned into the copy's own lists, so adding
        ''' or removing diagrams on the copy leaves the source's lists alone. With KeepTAG False the
        ''' copy gets a fresh tag, which advances the shared counter and keeps tag lookups from
        ''' confusing the copy with the original.
        ''' </summary>
        Public Function Clone(Optional ByVal KeepTAG As Boolean = True) As TunnelGasket
            ' False stops the constructor from drawing a tag that would be overwritten just below
            ' and so used up for nothing.
            Dim RF As New TunnelGasket(False)
            RF.Name = Name
            RF.Manufacturer = Manufacturer
            RF.Model = Model
            RF.describe = describe
            RF.WidthMM = WidthMM


            If KeepTAG = True Then
                RF.TAG = TAG
            Else
                RF.TAG = GetNextTag()
            End If

            ' GasketDiagram.Clone gives each copied diagram its own Points list, so adding,
            ' removing or replacing points on the copy does not change the source's list.
            For Each GD In GapDiagrams
                RF.GapDiagrams.Add(GD.Clone)
            Next
            For Each GD In WaterTightnessDiagrams
                RF.WaterTightnessDiagrams.Add(GD.Clone)
            Next
            Return RF
        End Function

        Public Sub SaveToFile(ByVal FilePath As String)
            ' Any existing file is removed first; a missing file or a failed delete is swallowed
            ' so the write is still attempted.
            Try
                My.Computer.FileSystem.DeleteFile(FilePath)
            Catch ex As Exception
            End Try
            ' The root element is written as TunnelGaskets with an empty ID, which is the name
            ' GetFromXMLfile passes to XmlStore when reading back.
            Dim XMLw As New Xml.XmlTextWriter(FilePath, System.Text.Encoding.UTF8)
            XMLw.WriteStartDocument(True)
            WriteToXML(XMLw, "", "TunnelGaskets")
            ' Close flushes the writer's buffered output; until it runs, the file on disk may be
            ' incomplete.
            XMLw.WriteEndDocument()
            XMLw.Close()
        End Sub

        ''' <summary>
        ''' Builds a gasket from each child named TunnelGasketsLibrary in the node list XmlStore
        ''' returns for TunnelGaskets. If several match, only the last is returned; if none match,
        ''' the result is Nothing.
        ''' </summary>
        Public Shared Function GetFromXMLfile(ByRef FilePath As String) As TunnelGasket

            IsCalculated = False
            Dim XMLn As String = FilePath.Substring(0, FilePath.Length - BinaryResources.GetInt(16))
            Dim NL As Xml.XmlNodeList = XmlStore.ReturnXmlNodeList(FilePath, "TunnelGaskets")
            Dim TG As TunnelGasket = Nothing
            Dim U As Integer
            For Each xn As Xml.XmlNode In NL
                Dim LN As String = xn.LocalName
                If LN = "TunnelGasketsLibrary" Then
                    TG = New TunnelGasket(False)
                    ' U comes back ByRef with the file's UnitSystem; it starts at 0 and, because
                    ' it is declared outside the loop, a later node without a UnitSystem element
                    ' keeps the previous node's value.
                    TG.ReadXML(xn.ChildNodes, U)

                    ' Conversion runs only when the file's unit system differs from the current
                    ' project's, so the returned gasket is expressed in project units; ModifyUnits
                    ' takes the target system first and the source second.
                    If U <> CountryLookup.Project3D.GeneralInfo.UnitSystem Then
                        Dim Ux = UnitConversions.DetermineUnitConvertor(U, CountryLookup.Project3D.GeneralInfo.UnitSystem)
                        TG.ModifyUnits(Ux, True, CountryLookup.Project3D.GeneralInfo.UnitSystem, U)
                    End If

                End If
            Next
            Return TG
        End Function

        ''' <summary>
        ''' Element names here must match the cases in ReadXML; Model goes out under "okx", so
        ''' renaming either side stops already written files from reading back. UnitSystem records
        ''' the project's current system rather than a field of the gasket, marking which units the
        ''' saved numbers are in.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "TunnelGasket")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("UnitSystem", CountryLookup.Project3D.GeneralInfo.UnitSystem)
            w.WriteElementString("Manufacturer", Manufacturer)
            w.WriteElementString("okx", Model)
            w.WriteElementString("describe", describe)
            w.WriteElementString("TAG", TAG)
            ' WidthMM is turned into text by implicit conversion, and ReadXML parses it back the
            ' same way.
            w.WriteElementString("WidthMM", WidthMM)
            GasketDiagram.WriteXMLlist(w, GapDiagrams, "", "GapDiagramList")
            GasketDiagram.WriteXMLlist(w, WaterTightnessDiagrams, "", "WaterTightnessList")
            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Unknown elements are ignored and absent ones leave their field untouched, so on a fresh
        ''' instance missing strings stay Nothing and WidthMM stays 0. ReadXMLlist does not pass U,
        ''' so gaskets read through a list get no unit conversion here.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList, Optional ByRef U As Integer = 0)
            For Each xn As Xml.XmlNode In nodes
                Select Case xn.LocalName

                    Case Is = "Name" : Name = xn.InnerText
                    ' The text is converted implicitly to Integer; non-numeric content throws.
                    Case Is = "UnitSystem" : U = xn.InnerText
                    Case Is = "Manufacturer" : Manufacturer = xn.InnerText
                    Case Is = "okx" : Model = xn.InnerText
                    Case Is = "describe" : describe = xn.InnerText
                    Case Is = "TAG" : TAG = xn.InnerText
                    Case Is = "WidthMM" : WidthMM = xn.InnerText
                    Case Is = "GapDiagramList" : GasketDiagram.ReadXMLlist(xn.ChildNodes, GapDiagrams)
                    Case Is = "WaterTightnessList" : GasketDiagram.ReadXMLlist(xn.ChildNodes, WaterTightnessDiagrams)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The shared tag counter is written before the gaskets so ReadXMLlist can restore it, and
        ''' each gasket gets its zero-based position in the list as its ID.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef TunnelGaskets As List(Of TunnelGasket), ByRef ID As String, Optional LISTNAME As String = "TunnelGasketGapDiagramList")
            w.WriteStartElement(LISTNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("TunnelGasketsLibraryCounter", TagCounter)
            Dim i As Integer = -1
            For Each FM In TunnelGaskets
                i += 1
                ' The Integer index is converted to the ByRef String parameter, so the IDs written
                ' are "0", "1", "2" and so on.
                FM.WriteToXML(w, i, "TunnelGasket")
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' A new list is assigned to the caller's variable instead of clearing the old one, so
        ''' other references to the old list keep their contents. TagCounter is overwritten from the
        ''' file, replacing any count reached earlier in this session.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef w As Xml.XmlNodeList, ByRef TunnelGaskets As List(Of TunnelGasket))
            TunnelGaskets = New List(Of TunnelGasket)
            For Each xn As Xml.XmlNode In w
                Select Case xn.LocalName
                    Case Is = "TunnelGasketsLibraryCounter" : TagCounter = xn.InnerText
                    Case Is = "TunnelGasket"
                        Dim Gasket As New TunnelGasket(False)
                        Gasket.ReadXML(xn.ChildNodes)
                        TunnelGaskets.Add(Gasket)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Resets name, manufacturer, width and both diagram lists to a built-in set; Model,
        ''' describe and TAG are left as they were. The built-in values are given in unit system
        ''' BinaryResources.GetInt(3) and converted to U.UnitSystem at the end when that differs.
        ''' </summary>
        Public Sub SetDefault(ByRef U As ProjectInfoHelper.ProjectInfo2)
            Name = "Default"
            Manufacturer = "Dorka International"
            WidthMM = BinaryResources.GetDouble(450)
            WaterTightnessDiagrams.Clear()
            GapDiagrams.Clear()

            ' Each water-tightness diagram gets five points at the same five X keys, and each gap
            ' diagram below gets fourteen. FindYvalueAtX and FindXvalueAtY look for consecutive
            ' diagrams whose Positions bracket a gap, so each list must be built in increasing
            ' Position order.
            Dim GDiagr As New GasketDiagram()
            GDiagr.Position = BinaryResources.GetDouble(8)
            GDiagr.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(87)})
            GDiagr.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(11), .Y = BinaryResources.GetDouble(372)})
            GDiagr.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(15), .Y = BinaryResources.GetDouble(1048)})
            GDiagr.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(92), .Y = BinaryResources.GetDouble(96)})
            GDiagr.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(690)})
            ' Diagrams are added in this order, and the interpolation routines read list order as
            ' Position order.
            WaterTightnessDiagrams.Add(GDiagr)

            Dim GDiagr2 As New GasketDiagram()
            GDiagr2.Position = BinaryResources.GetDouble(60)
            GDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(117)})
            GDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(11), .Y = BinaryResources.GetDouble(115)})
            GDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(15), .Y = BinaryResources.GetDouble(1034)})
            GDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(92), .Y = BinaryResources.GetDouble(370)})
            GDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(245)})
            WaterTightnessDiagrams.Add(GDiagr2)

            Dim GDiagr3 As New GasketDiagram()
            GDiagr3.Position = BinaryResources.GetDouble(85)
            GDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(458)})
            GDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(11), .Y = BinaryResources.GetDouble(3147)})
            GDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(15), .Y = BinaryResources.GetDouble(97)})
            GDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(92), .Y = BinaryResources.GetDouble(3148)})
            GDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(60)})
            WaterTightnessDiagrams.Add(GDiagr3)

            Dim GDiagr4 As New GasketDiagram()
            GDiagr4.Position = BinaryResources.GetDouble(96)
            GDiagr4.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(309)})
            GDiagr4.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(11), .Y = BinaryResources.GetDouble(2875)})
            GDiagr4.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(15), .Y = BinaryResources.GetDouble(368)})
            GDiagr4.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(92), .Y = BinaryResources.GetDouble(245)})
            GDiagr4.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(15)})
            WaterTightnessDiagrams.Add(GDiagr4)

            ' Gap diagrams are filled the same way as the water-tightness ones, with Position set
            ' first and then points added in X-key order.
            Dim GapDiagr1 As New GasketDiagram()
            GapDiagr1.Position = BinaryResources.GetDouble(8)
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(8)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(9), .Y = BinaryResources.GetDouble(239)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(11), .Y = BinaryResources.GetDouble(43)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(43), .Y = BinaryResources.GetDouble(358)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(15), .Y = BinaryResources.GetDouble(245)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(60), .Y = BinaryResources.GetDouble(690)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(92), .Y = BinaryResources.GetDouble(3149)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(94), .Y = BinaryResources.GetDouble(370)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(93), .Y = BinaryResources.GetDouble(3150)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(690), .Y = BinaryResources.GetDouble(3151)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(831)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(127), .Y = BinaryResources.GetDouble(326)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(95), .Y = BinaryResources.GetDouble(2875)})
            GapDiagr1.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(1022), .Y = BinaryResources.GetDouble(371)})
            GapDiagrams.Add(GapDiagr1)

            Dim GapDiagr2 As New GasketDiagram()
            GapDiagr2.Position = BinaryResources.GetDouble(60)
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(8)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(9), .Y = BinaryResources.GetDouble(83)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(11), .Y = BinaryResources.GetDouble(890)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(43), .Y = BinaryResources.GetDouble(643)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(15), .Y = BinaryResources.GetDouble(3152)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(60), .Y = BinaryResources.GetDouble(94)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(92), .Y = BinaryResources.GetDouble(3153)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(94), .Y = BinaryResources.GetDouble(864)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(93), .Y = BinaryResources.GetDouble(85)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(690), .Y = BinaryResources.GetDouble(3154)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(126)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(127), .Y = BinaryResources.GetDouble(3155)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(95), .Y = BinaryResources.GetDouble(3156)})
            GapDiagr2.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(1022), .Y = BinaryResources.GetDouble(3157)})
            GapDiagrams.Add(GapDiagr2)

            Dim GapDiagr3 As New GasketDiagram()
            GapDiagr3.Position = BinaryResources.GetDouble(85)
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(8), .Y = BinaryResources.GetDouble(8)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(9), .Y = BinaryResources.GetDouble(102)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(11), .Y = BinaryResources.GetDouble(239)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(43), .Y = BinaryResources.GetDouble(890)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(15), .Y = BinaryResources.GetDouble(100)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(60), .Y = BinaryResources.GetDouble(3130)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(92), .Y = BinaryResources.GetDouble(503)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(94), .Y = BinaryResources.GetDouble(60)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(93), .Y = BinaryResources.GetDouble(3158)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(690), .Y = BinaryResources.GetDouble(245)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(1658)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(127), .Y = BinaryResources.GetDouble(1022)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(95), .Y = BinaryResources.GetDouble(377)})
            GapDiagr3.Points.Add(New GraphDrawing2.DataPoint() With {.X = BinaryResources.GetDouble(1022), .Y = BinaryResources.GetDouble(422)})
            GapDiagrams.Add(GapDiagr3)

            ' Conversion runs only when the project's unit system differs from the one the
            ' defaults are written in; the target is passed first and the source second, as in
            ' GetFromXMLfile.
            If U.UnitSystem <> BinaryResources.GetInt(3) Then
                Dim Ux As New UnitConversions.UnitConversion
                Ux = UnitConversions.DetermineUnitConvertor(BinaryResources.GetInt(3), U.UnitSystem)
                ModifyUnits(Ux, True, U.UnitSystem, BinaryResources.GetInt(3))
            End If
        End Sub

        ''' <summary>
        ''' Linear search that returns the first gasket whose TAG matches, so with duplicate tags
        ''' the earlier one wins; a Nothing list, an empty list or no match all give Nothing.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef ListName As List(Of TunnelGasket), ByRef TAG As String) As TunnelGasket
            If ListName Is Nothing Then Return Nothing
            If ListName.Count = 0 Then Return Nothing

            For Each m In ListName
                If m.TAG = TAG Then Return m
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Same scan as ReturnFromTag, but it returns the zero-based position of the first match
        ''' and -1 for a Nothing list, an empty list or no match.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef ListName As List(Of TunnelGasket), ByRef TAG As String) As Integer
            If ListName Is Nothing Then Return -1
            If ListName.Count = 0 Then Return -1

            Dim icount As Integer = -1
            For Each m In ListName
                icount += 1
                If m.TAG = TAG Then Return icount
            Next
            Return -1
        End Function

        ''' <summary>
        ''' MyU is the target unit system and MyU1 the source. The width factor Cwdth is U.Dx scaled
        ''' by a constant when the target is 1, a fixed constant when the source is 1, and another
        ''' fixed constant otherwise, so U.Dx only matters for target 1. Gap diagrams scale X and
        ''' Position by Cwdth and Y by U.PoissonRatio / U.L; water-tightness diagrams scale Y by a
        ''' fixed factor.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean, ByRef MyU As Integer, ByRef MyU1 As Integer)
            Dim Crad = U.PoissonRatio / U.L
            Dim Cwdth = U.Dx
            If MyU = 1 Then
                Cwdth = Cwdth * BinaryResources.GetDouble(16)
            ElseIf MyU1 = 1 Then
                Cwdth = BinaryResources.GetDouble(744)
            Else
                Cwdth = BinaryResources.GetDouble(9)
            End If

            ' Values are multiplied in place, so calling this twice applies the conversion twice;
            ' each caller converts once, right after loading or defaulting.
            WidthMM *= Cwdth

            For Each Diagr In GapDiagrams
                Diagr.ModifyUnits(Cwdth, Crad)
            Next
            For Each Diagr In WaterTightnessDiagrams
                Diagr.ModifyUnits(Cwdth, BinaryResources.GetDouble(9))
            Next

        End Sub

    End Class

    ''' <summary>
    ''' A single curve: points tied to one Position value, which is written to XML under the name
    ''' "Gap".
    ''' </summary>
    Public Class GasketDiagram
        Public Position As Double
        Public Points As List(Of GraphDrawing2.DataPoint)
        Public Sub New()
            Points = New List(Of GraphDrawing2.DataPoint)
        End Sub

        Public Function Clone() As GasketDiagram
            ' MemberwiseClone copies Position; Points is then swapped for a new list holding the
            ' same elements, so list edits on either side are not shared.
            Dim M As GasketDiagram = MemberwiseClone()
            M.Points = New List(Of GraphDrawing2.DataPoint)(Points)
            Return M
        End Function

        ''' <summary>
        ''' Every item is written under the fixed name TunnelGasketGapDiagram, for gap and
        ''' water-tightness lists alike, and that is the only name ReadXMLlist accepts.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef GasketDiagrams As List(Of GasketDiagram), ByRef ID As String, Optional LISTNAME As String = "TunnelGasketGapDiagramList")
            w.WriteStartElement(LISTNAME)
            w.WriteAttributeString("ID", ID)
            Dim i As Integer = -1
            For Each M In GasketDiagrams
                i += 1
                M.WriteToXML(w, i, "TunnelGasketGapDiagram")
            Next
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Assigns a new list to the caller's variable and skips any child not named
        ''' TunnelGasketGapDiagram.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef w As Xml.XmlNodeList, ByRef GasketDiagrams As List(Of GasketDiagram))
            GasketDiagrams = New List(Of GasketDiagram)
            For Each xn As Xml.XmlNode In w
                Select Case xn.LocalName
                    Case Is = "TunnelGasketGapDiagram"
                        Dim Diagram As New GasketDiagram()
                        Diagram.ReadXML(xn.ChildNodes)
                        GasketDiagrams.Add(Diagram)
                End Select
            Next
        End Sub

        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional GENNAME As String = "TunnelGasketGapDiagram")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Gap", Position)
            ' The points go through XmlStore as "PT" elements, which ReadXML hands back to
            ' XmlStore.ReadDpointListFromXML.
            XmlStore.WriteDpointListToXML(w, Points, "PT", "Gap")
            w.WriteEndElement()

        End Sub

        Public Sub ReadXML(ByRef w As Xml.XmlNodeList)
            For Each xn As Xml.XmlNode In w
                Select Case xn.LocalName
                    ' The text is converted implicitly to Double.
                    Case Is = "Gap" : Position = xn.InnerText
                    Case Is = "PT" : XmlStore.ReadDpointListFromXML(xn, Points)
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Uses the first consecutive pair i, i+1 whose Positions satisfy Position(i) &lt;= GapMM
        ''' &lt;= Position(i+1). It reads Y at X on both curves with Find_VALatX, then blends the
        ''' two Ys by GapMM with Find_VALinBetweenX. With Positions 2, 5, 9 and GapMM 5, the pair
        ''' chosen is 0 and 1, since 2 &lt;= 5 &lt;= 5 matches first. A gap outside all Positions,
        ''' or a failed lookup on either curve, returns the fallback BinaryResources.GetDouble(3).
        ''' </summary>
        Public Shared Function FindYvalueAtX(ByRef GapDiagrams As List(Of GasketDiagram), ByRef X As Double, ByRef GapMM As Double) As Double
            Dim ix1 As Integer = -1, ix2 As Integer = -1
            For i As Integer = 0 To GapDiagrams.Count - BinaryResources.GetInt(3)
                If GapDiagrams(i).Position <= GapMM = True And GapDiagrams(i + 1).Position >= GapMM = True Then
                    ix1 = i : ix2 = i + 1 : Exit For
                End If
            Next
            ' Both indices are set together, so this only catches the case where no pair brackets
            ' GapMM.
            If ix1 < 0 And ix2 < 0 Then Return BinaryResources.GetDouble(3)
            Dim Y1, Y2 As Double
            If Find_VALatX(GapDiagrams(ix1).Points, X, Y1, 0) = True Then
                If Find_VALatX(GapDiagrams(ix2).Points, X, Y2, 0) = True Then
                    Return Find_VALinBetweenX(GapMM, GapDiagrams(ix1).Position, Y1, GapDiagrams(ix2).Position, Y2)
                Else
                    Return BinaryResources.GetDouble(3)
                End If
            Else
                Return BinaryResources.GetDouble(3)
            End If
        End Function

        ''' <summary>
        ''' The inverse of FindYvalueAtX. It picks the same bracketing pair and finds, on each
        ''' curve, where a horizontal segment at height Y crosses the point path, using
        ''' Path_Segment_Intersect. It then blends the two crossing Xs by GapMM. It returns the
        ''' fallback BinaryResources.GetDouble(3) if no pair brackets GapMM or either crossing is
        ''' not found.
        ''' </summary>
        Public Shared Function FindXvalueAtY(ByRef GapDiagrams As List(Of GasketDiagram), ByRef Y As Double, ByRef GapMM As Double) As Double
            Dim ix1 As Integer = -1, ix2 As Integer = -1
            For i As Integer = 0 To GapDiagrams.Count - BinaryResources.GetInt(3)
                If GapDiagrams(i).Position <= GapMM = True And GapDiagrams(i + 1).Position >= GapMM = True Then
                    ix1 = i : ix2 = i + 1 : Exit For
                End If
            Next
            If ix1 < 0 And ix2 < 0 Then Return BinaryResources.GetDouble(3)
            Dim X1, X2 As Double, maxX As Double, Yinter1 As Double, Yinter2 As Double
            ' The segment's right end is the X of the lower diagram's last point plus an offset,
            ' and the same end is reused when searching the upper diagram.
            maxX = GapDiagrams(ix1).Points(GapDiagrams(ix1).Points.Count - 1).X + BinaryResources.GetDouble(11)

            If Path_Segment_Intersect(GapDiagrams(ix1).Points, BinaryResources.GetDouble(3), Y, maxX, Y, X1, Yinter1) = True Then
                If Path_Segment_Intersect(GapDiagrams(ix2).Points, BinaryResources.GetDouble(3), Y, maxX, Y, X2, Yinter2) = True Then
                    Return Find_VALinBetweenX(GapMM, GapDiagrams(ix1).Position, X1, GapDiagrams(ix2).Position, X2)
                Else
                    Return BinaryResources.GetDouble(3)
                End If
            Else
                Return BinaryResources.GetDouble(3)
            End If
        End Function

        ''' <summary>
        ''' Position is scaled by convX like the X values. The scaled points are built into a new
        ''' list and then copied into the existing Points list, so code holding a reference to that
        ''' list sees the converted values.
        ''' </summary>
        Public Sub ModifyUnits(ByRef convX As Double, ByRef ConvY As Double)
            Position *= convX
            Dim MPT As New List(Of GraphDrawing2.DataPoint)
            For Each MyP In Points
                MPT.Add(New GraphDrawing2.DataPoint With {.X = MyP.X * convX, .Y = MyP.Y * ConvY})
            Next
            Points.Clear()
            Points.AddRange(MPT)

        End Sub
    End Class
End Module
