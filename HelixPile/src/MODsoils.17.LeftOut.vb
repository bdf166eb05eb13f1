' Holds one angular band of soil strength properties for anisotropic soils: the band's angle
' limits, c, FR, Su and a +180 flag. Lists of bands are written to XML as a wrapper element
' holding numbered children, and read back by rebuilding the list from those children. Clones give
' callers independent copies for editing. ModifyUnits rescales the strength values in place.
' GenerateAnisotropyTable turns a list into a string grid for display.
Partial Module MODsoils
    Partial Public Class StrengthAnisotropyLayer

        ''' <summary>
        ''' New instances start with the +180 flag on, so XML that lacks that element still reads
        ''' back as True.
        ''' </summary>
        Public Sub New()
            AppliesToPlus180 = True 'true by default
        End Sub
        Public Sub New(minAngle As Double, maxAngle As Double, undrainedStrength As Double, cohesion As Double, friction As Double)
            AppliesToPlus180 = True 'true by default
            AngleMin = minAngle
            AngleMax = maxAngle
            Su = undrainedStrength
            c = cohesion
            FR = friction
        End Sub

        ''' <summary>
        ''' Children get IDs "0", "1", "2"… in list order and always use the element name that
        ''' REadXMLlist looks for, whatever GENNAME is.
        ''' </summary>
        Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef GENNAME As String, ByRef S As List(Of StrengthAnisotropyLayer))
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", "List")
            Dim CNT As Integer = -1
            For Each a In S
                CNT += 1
                a.WriteToXML(w, CStr(CNT), "StrengthAnisotropyLayer")
            Next a
            w.WriteEndElement()
        End Sub
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional GENNAME As String = "StrengthAnisotropyLayer")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("AngleMin", CStr(AngleMin))
            w.WriteElementString("AngleMax", CStr(AngleMax))
            w.WriteElementString("c", CStr(c))
            w.WriteElementString("FR", CStr(FR))
            w.WriteElementString("Su", CStr(Su))
            w.WriteElementString("AppliesToPlus180", CStr(AppliesToPlus180))
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Expects the child nodes of the wrapper element. S is replaced rather than appended to,
        ''' and nodes with any other name are skipped.
        ''' </summary>
        Shared Sub REadXMLlist(ByRef w As XmlNodeList, ByRef S As List(Of StrengthAnisotropyLayer))
            S = New List(Of StrengthAnisotropyLayer)
            For Each xNC As XmlNode In w
                Select Case xNC.LocalName
                    Case "StrengthAnisotropyLayer"
                        Dim s1 As New StrengthAnisotropyLayer
                        s1.ReadXML(xNC.ChildNodes)
                        S.Add(s1)
                End Select
            Next xNC
        End Sub
        ''' <summary>
        ''' Elements that are missing leave the current values unchanged, and unknown elements are
        ''' ignored.
        ''' </summary>
        Public Sub ReadXML(ByRef x As XmlNodeList)


            For Each xNC As XmlNode In x
                Select Case xNC.LocalName
                    Case "AngleMin"
                        AngleMin = CDbl(xNC.InnerText)
                    Case "AngleMax"
                        AngleMax = CDbl(xNC.InnerText)
                    Case "c"
                        c = CDbl(xNC.InnerText)
                    Case "FR"
                        FR = CDbl(xNC.InnerText)
                    Case "Su"
                        Su = CDbl(xNC.InnerText)
                    Case "AppliesToPlus180"
                        AppliesToPlus180 = CBool(xNC.InnerText)  ' Set the value for AppliesToPlus180
                End Select
            Next xNC
        End Sub

        Public Function Clone() As StrengthAnisotropyLayer
            ' MemberwiseClone makes a shallow field copy.
            Return CType(Me.MemberwiseClone, StrengthAnisotropyLayer)
        End Function

        Public Shared Function CloneList(ByRef L As List(Of StrengthAnisotropyLayer)) As List(Of StrengthAnisotropyLayer)
            ' A Nothing list gives Nothing and an empty list gives an empty list, so callers can
            ' tell the two cases apart.
            If L Is Nothing Then Return Nothing

            Dim M As New List(Of StrengthAnisotropyLayer)
            For Each a In L
                M.Add(a.Clone)
            Next
            Return M
        End Function



        ''' <summary>
        ''' Only c and Su carry stress units; the angles and FR are in degrees and are left
        ''' unchanged. For example, c = 10 with a coefficient of 0.5 gives 5, rounded to u.p
        ''' decimals when DoRound is set.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            c *= u.CohesionCoefficient
            Su *= u.CohesionCoefficient
            If DoRound = True Then
                c = System.Math.Round(c, u.p)
                Su = System.Math.Round(Su, u.p)
            End If
        End Sub
        Public Shared Function GenerateAnisotropyTable(ByRef L As List(Of StrengthAnisotropyLayer), ByRef SOIL_TYPE As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String(,)
            ' VB array bounds are inclusive, so rows 0..4 hold five fields. SOIL_TYPE 1 adds a
            ' sixth row, 5, for Su.
            Dim jMax As Integer = 4
            If SOIL_TYPE = 1 Then
                jMax = 5
            End If
            Dim c As Integer = -1
            Dim s As String(,) = New String(jMax, L.Count + 1) {}

            ' Column 0 holds the headers, and layer k goes in column k. For example, three layers
            ' fill columns 1 to 3.
            c += 1
            s(0, c) = GREEK_ALPHA & ".min (deg)"
            s(1, c) = GREEK_ALPHA & ".max (deg)"
            s(2, c) = "+180deg"
            s(3, c) = "c (" & MyI.UnitC & ")"
            s(4, c) = GREEK_PHI & " (deg)"
            If SOIL_TYPE = 1 Then
                s(5, c) = "Su (" & MyI.UnitC & ")"
            End If

            For Each L1 In L
                c += 1
                s(0, c) = CStr(Math.Round(L1.AngleMin, 3))
                s(1, c) = CStr(Math.Round(L1.AngleMax, 3))
                ' c and Su use the project's rounding digits; the angles are always rounded to 3
                ' decimals.
                s(3, c) = CStr(Math.Round(L1.c, MyI.RoundF))
                s(4, c) = CStr(Math.Round(L1.FR, 3))
                If SOIL_TYPE = 1 Then
                    s(5, c) = CStr(Math.Round(L1.Su, MyI.RoundF))
                End If
            Next L1
            Return s
        End Function
    End Class
End Module
