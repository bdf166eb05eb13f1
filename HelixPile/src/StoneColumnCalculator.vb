''' <summary>
''' Holds one stone column's geometry, strength settings and its own soil zone, and gives shared
''' helpers that apply stage edits, cloning, XML reading and writing, and unit conversion to a whole
''' list of columns. ReturnEffectRatio turns either the geometry (calculated mode) or a user
''' percentage into a ratio, and ReturnHatchStyle buckets that ratio into a fill style.
''' ResetZonePoints rebuilds the zone outline from CenterX, CenterY, Diameter and Length, so it must
''' be rerun after any of those change. Each column owns its Zone, and clone copies that Zone
''' through Zone.Clone, so edits to a copy do not reach the source.
''' </summary>
Module StoneColumnCalculator
    ''' <summary>
    ''' Each instance is one column. Its fields are read and written by ReturnEffectRatio, the XML
    ''' routines and ModifyUnits.
    ''' </summary>
    Public Class StoneColumn


        Public Name As String
        Public Diameter As Double = BinaryResources.GetDouble(43)
        Public Spacing As Double = BinaryResources.GetDouble(85)
        Public CenterX As Double
        Public CenterY As Double
        Public Length As Double
        ''' <summary>
        ''' StrengthMode is matched against CalculatedMode and UserMode in ReturnEffectRatio. Any
        ''' other value makes that method return zero.
        ''' </summary>
        Public StrengthMode As Integer = BinaryResources.GetInt(1)
        Public Const CalculatedMode As Integer = 0
        Public Const UserMode As Integer = 1
        Public UserPercentStrength As Double = BinaryResources.GetDouble(288)
        Public Zone As SoilModel.SoilZone = New SoilModel.SoilZone
        Public Area As Double = BinaryResources.GetDouble(8)
        Public J_MODE As Integer = BinaryResources.GetInt(1)
        Public GeosyntheticTag As String
        ''' <summary>
        ''' J, TopElevation and ZoneMode are not copied by clone or written to XML, so copies and
        ''' reloaded columns keep their defaults.
        ''' </summary>
        Public J As Double
        Public TopElevation As Double
        Public ZoneMode As Integer = BinaryResources.GetInt(1)
        Public Const GeosyntheticDefaultMode As Integer = 1
        Public GeosyntheticStrengthMode As Integer = BinaryResources.GetInt(1)
        ''' <summary>
        ''' Applying the stage change to every column's zone keeps the stage counts of all columns
        ''' in step.
        ''' </summary>
        Public Shared Sub AddStage(ByRef L As List(Of StoneColumn))
            For Each col In L
                col.Zone.AddStage()
            Next

        End Sub
        ''' <summary>
        ''' The same stage index i is removed from every column's zone.
        ''' </summary>
        Public Shared Sub DeleteStage(ByRef i As Integer, ByRef L As List(Of StoneColumn))
            For Each col In L
                col.Zone.DeleteStage(i)
            Next

        End Sub
        Public Shared Sub InsertStage(ByRef i As Integer, ByRef L As List(Of StoneColumn))
            For Each col In L
                col.Zone.InsertStage(i)
            Next

        End Sub
        ''' <summary>
        ''' The defaults change only when i exceeds the resource integer GetInt(0). Otherwise
        ''' Diameter and Spacing keep their current values.
        ''' </summary>
        Public Sub SetDefault(ByVal i As Integer)
            If i > BinaryResources.GetInt(0) Then
                Diameter = BinaryResources.GetDouble(9)
                Spacing = BinaryResources.GetDouble(43)

            End If

        End Sub
        ''' <summary>
        ''' Zone is deep-copied through Zone.Clone, so stage edits on the copy do not reach the
        ''' source column.
        ''' </summary>
        Public Function clone() As StoneColumn

            Dim s = New StoneColumn
            s.Name = Name
            s.Diameter = Diameter
            s.Spacing = Spacing
            s.CenterX = CenterX
            s.CenterY = CenterY
            s.Length = Length
            s.Zone = Me.Zone.Clone
            s.StrengthMode = StrengthMode
            s.UserPercentStrength = UserPercentStrength
            s.GeosyntheticTag = GeosyntheticTag
            s.J_MODE = J_MODE
            s.Area = Area
            s.GeosyntheticStrengthMode = GeosyntheticStrengthMode

            Return s
        End Function
        ''' <summary>
        ''' Each element is cloned into a new list, so the result shares no columns with L.
        ''' </summary>
        Public Shared Function CloneList(ByRef L As List(Of StoneColumn)) As List(Of StoneColumn)
            Dim ls = New List(Of StoneColumn)
            For Each pp In L
                ls.Add(pp.clone)
            Next
            Return ls
        End Function

        Public Shared Sub WriteXMLlist(ByRef w As System.Xml.XmlWriter, ByRef SCL As List(Of StoneColumn), ByRef ID As String, Optional ByRef Name As String = "StoneColumnList")
            w.WriteStartElement(Name)
            w.WriteAttributeString(TextDecoder.Decode("", 61151), ID)
            ' The counter starts at -1 and is advanced before each write. Each column's ID is its
            ' position counted by the resource step.
            Dim i As Integer = -1
            For Each pp In SCL
                i += BinaryResources.GetInt(0)
                pp.WriteToXML(w, i)
            Next
            w.WriteEndElement()

        End Sub

        Public Shared Sub ReadXMLlist(ByRef xnl As System.Xml.XmlNodeList, ByRef SCL As List(Of StoneColumn))
            ' SCL is replaced rather than appended to, so any columns it held before are dropped.
            ' Child nodes with other names are skipped.
            SCL = New List(Of StoneColumn)
            For Each xn As System.Xml.XmlNode In xnl

                Select Case xn.LocalName
                    Case TextDecoder.Decode("", 62645)

                        Dim nec As New StoneColumn
                        nec.ReadXML(xn.ChildNodes)
                        SCL.Add(nec)

                End Select
            Next
        End Sub
        ''' <summary>
        ''' Each field is written as its own child element, and the zone is written as a nested
        ''' element through its own writer.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 60367))
            w.WriteAttributeString(TextDecoder.Decode("", 58462), ID)
            w.WriteElementString(TextDecoder.Decode("", 60952), Name)
            w.WriteElementString(TextDecoder.Decode("", 63275), CStr(Diameter))
            w.WriteElementString(TextDecoder.Decode("", 63172), CStr(Spacing))
            w.WriteElementString(TextDecoder.Decode("", 60179), CStr(CenterX))
            w.WriteElementString(TextDecoder.Decode("", 61688), CStr(CenterY))
            w.WriteElementString(TextDecoder.Decode("", 59344), CStr(Length))
            w.WriteElementString(TextDecoder.Decode("", 60989), CStr(StrengthMode))
            w.WriteElementString(TextDecoder.Decode("", 62419), CStr(UserPercentStrength))
            Zone.WriteToXML(w, TextDecoder.Decode("", 60981))
            w.WriteElementString(TextDecoder.Decode("", 61954), CStr(Area))
            w.WriteElementString(TextDecoder.Decode("", 57404), GeosyntheticTag)
            w.WriteElementString(TextDecoder.Decode("", 60048), CStr(J_MODE))
            w.WriteElementString(TextDecoder.Decode("", 61284), CStr(GeosyntheticStrengthMode))
            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Matching is done by element name, so child order does not matter. Absent elements leave
        ''' the current or default values in place. CDbl and CInt throw on text they cannot parse.
        ''' </summary>
        Public Sub ReadXML(ByRef xnl As System.Xml.XmlNodeList)


            For Each xn As System.Xml.XmlNode In xnl
                Select Case xn.LocalName
                    Case TextDecoder.Decode("", 58417)
                        Name = xn.InnerText
                    Case TextDecoder.Decode("", 59517)
                        Diameter = CDbl(xn.InnerText)
                    Case TextDecoder.Decode("", 62062)
                        Spacing = CDbl(xn.InnerText)
                    Case TextDecoder.Decode("", 58350)
                        CenterX = CDbl(xn.InnerText)
                    Case TextDecoder.Decode("", 62911)
                        CenterY = CDbl(xn.InnerText)
                    Case TextDecoder.Decode("", 60820)
                        Length = CDbl(xn.InnerText)
                    Case TextDecoder.Decode("", 62777)
                        StrengthMode = CInt(xn.InnerText)
                    Case TextDecoder.Decode("", 57729)
                        UserPercentStrength = CDbl(xn.InnerText)
                    Case TextDecoder.Decode("", 63685)
                        Zone.ReadXML(xn.ChildNodes)
                    Case TextDecoder.Decode("", 61548)
                        Area = CDbl(xn.InnerText)
                    Case TextDecoder.Decode("", 63713)
                        GeosyntheticTag = xn.InnerText
                    Case TextDecoder.Decode("", 59636)
                        J_MODE = CInt(xn.InnerText)
                    Case TextDecoder.Decode("", 59838)
                        GeosyntheticStrengthMode = CInt(xn.InnerText)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' The outline is a rectangle whose top edge lies at CenterY and which extends Length
        ''' downward. Its half-width is Diameter over the resource divisor. SetMinMaxXY must follow
        ''' so the zone's bounds match the new points.
        ''' </summary>
        Public Sub ResetZonePoints()
            Zone.Points.Clear()
            Zone.Points.Add(New GraphDrawing2.DataPoint With {.X = CenterX - Diameter / BinaryResources.GetDouble(11), .Y = CenterY})
            Zone.Points.Add(New GraphDrawing2.DataPoint With {.X = CenterX + Diameter / BinaryResources.GetDouble(11), .Y = CenterY})
            Zone.Points.Add(New GraphDrawing2.DataPoint With {.X = CenterX + Diameter / BinaryResources.GetDouble(11), .Y = CenterY - Length})
            Zone.Points.Add(New GraphDrawing2.DataPoint With {.X = CenterX - Diameter / BinaryResources.GetDouble(11), .Y = CenterY - Length})
            Zone.SetMinMaxXY()
        End Sub

        Public Function ReturnEffectRatio() As Double
            Dim out As Double

            Select Case StrengthMode
                Case CalculatedMode
                    ' muse grows with Diameter raised to a resource exponent, and the ratio
                    ' divides it by the tributary Diameter * Spacing.
                    Dim muse = BinaryResources.GetDouble(10) * Diameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
                    ' A zero spacing is replaced by the diameter, and this writes back to the
                    ' Spacing field itself and not just a local value.
                    If Spacing = BinaryResources.GetDouble(8) Then
                        Spacing = Diameter

                    End If
                    out = muse / (Diameter * Spacing)
                Case UserMode
                    out = UserPercentStrength / BinaryResources.GetDouble(88)
            End Select
            Return out

        End Function
        ''' <summary>
        ''' The result holds positions in sC whose zone mesh reports cell (Ix, Iy). Nothing is
        ''' returned for an empty list or when too few columns are detected.
        ''' </summary>
        Public Shared Function ReturnDetectedList(ByRef Ix As Integer, ByRef Iy As Integer, ByRef sC As List(Of StoneColumn)) As List(Of Integer)
            If sC.Count = 0 Then
                Return Nothing
            End If
            Dim DE = New List(Of Integer)

            Dim i As Integer = -1
            For Each col In sC
                i += BinaryResources.GetInt(0)
                If col.Zone.Mesh.IsDetected(Ix, Iy) Then
                    DE.Add(i)
                End If
            Next

            If DE.Count > BinaryResources.GetInt(1) Then
                Return DE
            Else
                Return Nothing
            End If

        End Function

        Public Function ReturnHatchStyle() As Integer
            ' The thresholds are tested from highest to lowest, so the first one the percentage
            ' reaches picks the style.
            Dim pct = ReturnEffectRatio() * BinaryResources.GetDouble(88)
            If pct >= BinaryResources.GetDouble(198) Then
                Return BinaryResources.GetInt(28)
            ElseIf pct >= BinaryResources.GetDouble(324) Then
                Return BinaryResources.GetInt(27)
            ElseIf pct >= BinaryResources.GetDouble(89) Then
                Return BinaryResources.GetInt(25)
            ElseIf pct >= BinaryResources.GetDouble(98) Then
                Return BinaryResources.GetInt(24)
            ElseIf pct >= BinaryResources.GetDouble(87) Then
                Return BinaryResources.GetInt(23)
            ElseIf pct >= BinaryResources.GetDouble(359) Then
                Return BinaryResources.GetInt(22)
            ElseIf pct >= BinaryResources.GetDouble(195) Then
                Return BinaryResources.GetInt(21)
            ElseIf pct >= BinaryResources.GetDouble(97) Then
                Return BinaryResources.GetInt(19)
            Else
                Return BinaryResources.GetInt(18)
            End If
        End Function

        Public Shared Sub ModifyUnits(ByRef L As List(Of StoneColumn), ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            For Each W In L
                W.ModifyUnits(U, DoRound)

            Next

        End Sub
        ''' <summary>
        ''' Length fields scale by U.L and are rounded to U.h digits. Area scales by U.PoissonRatio
        ''' / U.L. Spacing is not converted. Zone conversion errors are swallowed, so the column
        ''' fields stay converted even if Zone.ModifyUnits fails.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)

            CenterX = CenterX * U.L
            Length = Length * U.L
            CenterY = CenterY * U.L
            Diameter = Diameter * U.L
            Area = Area * (U.PoissonRatio / U.L)
            If DoRound Then
                CenterX = Math.Round(CenterX, U.h)
                Length = Math.Round(Length, U.h)
                CenterY = Math.Round(CenterY, U.h)
                Diameter = Math.Round(Diameter, U.h)
                Area = Math.Round(Area, U.rF + BinaryResources.GetInt(0))
            End If


            Try
                Zone.ModifyUnits(U)
            Catch ex As Exception

            End Try

        End Sub
        ''' <summary>
        ''' When uVal is set, the result interpolates from sC(i).Diameter toward this Diameter. For
        ''' example, 0.6 and 0.8 with factor 0.5 give 0.7. No return type is declared, so the result
        ''' is an Object holding a Single or a Double.
        ''' </summary>
        Function getDsideWiz(ByRef sC As List(Of StoneColumn), Optional factor As Single = 1.0F, Optional i As Integer = 0, Optional uVal As Boolean = False)

            If uVal Then
                Return CSng(factor * (Diameter - sC(i).Diameter) + sC(i).Diameter)
            Else
                Return Diameter
            End If
        End Function
        ''' <summary>
        ''' This works the same as getDsideWiz, but the reference diameter comes from
        ''' CountryLookup.Project3D.StoneColumnSections(i).
        ''' </summary>
        Function getDside(Optional factor As Single = 1.0F, Optional i As Integer = 0, Optional uVal As Boolean = False)

            If uVal Then
                Return CSng(factor * (Diameter - CountryLookup.Project3D.StoneColumnSections(i).Diameter) + CountryLookup.Project3D.StoneColumnSections(i).Diameter)
            Else
                Return Diameter
            End If
        End Function


    End Class

End Module
