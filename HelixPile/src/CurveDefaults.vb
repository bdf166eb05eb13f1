''' <summary>
''' Holds PiecewiseCurve, a factor defined by points over X that falls back to a default value when
''' unused, along with its preset curves. ReturnValue holds the end values beyond the first and last
''' points and hands values between two neighbours to Find_VALinBetweenX. The SetDefault methods
''' refill Points from BinaryResources values, WriteToXML and ReadXML save and restore Use,
''' DefaultValue and Points under matching element names, and ModifyUnits rescales only the X
''' values. ReturnValue expects Points ordered by rising X.
''' </summary>
Module CurveDefaults
    Public Class PiecewiseCurve
        Public Use As Boolean
        Public Points As New List(Of GraphDrawing2.DataPoint)
        ''' <summary>
        ''' Uses the same resource as the Y of the first point in both preset curves.
        ''' </summary>
        Public DefaultValue As Double = BinaryResources.GetDouble(9)
        ''' <summary>
        ''' Example with points (0, 1) and (10, 3): x = -2 gives 1, x = 15 gives 3, and x = 4 goes
        ''' to Find_VALinBetweenX with both points.
        ''' </summary>
        Public Function ReturnValue(ByRef x As Double) As Double
            If Use = False Then
                Return Me.DefaultValue
            Else

                If Points.Count < 1 Then
                    Return Me.DefaultValue
                End If

                ' A single point makes the curve constant at its Y.
                If Points.Count = 1 Then
                    Return Points(0).Y
                End If

                If x <= Points(0).X Then
                    Return Points(0).Y
                End If

                Dim i As Integer = Points.Count - 1
                If x >= Points(i).X Then
                    Return Points(i).Y
                End If

                ' Takes the first pair that brackets x, so an x equal to a shared X matches the
                ' left pair.
                For i2 As Integer = 0 To i - 1 Step 1
                    If (x >= Points(i2).X) = True And (x <= Points(i2 + 1).X) = True Then
                        Return Find_VALinBetweenX(x, Points(i2), Points(i2 + 1))
                    End If
                Next

                ' Reached only when no pair brackets x, which happens when Points are not in
                ' rising X order.
                Return Me.DefaultValue
            End If
        End Function
        ''' <summary>
        ''' A mode greater than 1 and any other mode give two six-point curves that use the same Y
        ''' resources in the same order but different X resources. Points is cleared first, so each
        ''' call replaces the curve rather than extending it.
        ''' </summary>
        Public Sub SetDefaultForSlabInstallation(ByRef mode As Integer)
            Points.Clear()
            If mode > 1 Then
                Points.Add(New GraphDrawing2.DataPoint With {.X = 0, .Y = BinaryResources.GetDouble(9)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(43), .Y = BinaryResources.GetDouble(102)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(668), .Y = BinaryResources.GetDouble(52)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(11)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(377), .Y = BinaryResources.GetDouble(15)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(195), .Y = BinaryResources.GetDouble(85)})
            Else

                Points.Add(New GraphDrawing2.DataPoint With {.X = 0, .Y = BinaryResources.GetDouble(9)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(102)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(97), .Y = BinaryResources.GetDouble(52)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(195), .Y = BinaryResources.GetDouble(11)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(87), .Y = BinaryResources.GetDouble(15)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(88), .Y = BinaryResources.GetDouble(85)})
            End If
        End Sub
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SizeFactor")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Use", Me.Use)

            w.WriteElementString("DefValue", Me.DefaultValue)
            ' Points go into a BasicValFactors element, which is the name ReadXML looks for.
            XmlStore.WriteDpointListToXML(w, Me.Points, "BasicValFactors", "BasicForces")
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Takes the child nodes of a curve element. Missing names keep their current values, and
        ''' Use and DefValue rely on implicit String conversion.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each o As Xml.XmlNode In nodes
                Select Case o.LocalName
                    Case "Use"
                        Use = o.InnerText
                    Case "DefValue"
                        Me.DefaultValue = o.InnerText
                    Case "BasicValFactors"
                        XmlStore.ReadDpointListFromXML(o, Me.Points)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Follows the same layout as the slab preset: the mode test picks the X resources, and the
        ''' Y resources are the same in both branches.
        ''' </summary>
        Public Sub SetDefaultForStrutInstallation(ByRef mode As Integer)
            Points.Clear()
            If mode > 1 Then
                Points.Add(New GraphDrawing2.DataPoint With {.X = 0, .Y = BinaryResources.GetDouble(9)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(43), .Y = BinaryResources.GetDouble(9)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(668), .Y = BinaryResources.GetDouble(51)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(52)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(377), .Y = BinaryResources.GetDouble(629)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(195), .Y = BinaryResources.GetDouble(43)})
            Else

                Points.Add(New GraphDrawing2.DataPoint With {.X = 0, .Y = BinaryResources.GetDouble(9)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(85), .Y = BinaryResources.GetDouble(9)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(97), .Y = BinaryResources.GetDouble(51)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(195), .Y = BinaryResources.GetDouble(52)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(87), .Y = BinaryResources.GetDouble(629)})
                Points.Add(New GraphDrawing2.DataPoint With {.X = BinaryResources.GetDouble(88), .Y = BinaryResources.GetDouble(43)})
            End If
        End Sub
        ''' <summary>
        ''' Multiplies every X by U.L, rounding to U.h decimals when DoRound is True, and leaves Y
        ''' values unchanged. Example: X 2 with U.L 0.5 becomes 1. An empty list returns at once.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            If Points.Count = 0 Then Exit Sub
            If DoRound = True Then
                For i = 0 To Points.Count - 1
                    ' Each point is replaced by a new DataPoint rather than edited in place.
                    Points(i) = New GraphDrawing2.DataPoint With {.X = Math.Round(Points(i).X * U.L, U.h), .Y = Points(i).Y}
                Next
            Else
                For i = 0 To Points.Count - 1
                    Points(i) = New GraphDrawing2.DataPoint With {.X = Points(i).X * U.L, .Y = Points(i).Y}
                Next
            End If
        End Sub
    End Class
End Module
