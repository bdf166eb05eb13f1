' Holds the raw data of one consolidation test (specimen measurements, soil properties and a list
' of per-load readings) and moves it to and from XML. ConsolidationRawData owns a list of
' ConsolidationReadingPT objects, and its Clone, WriteToXML and ReadXML each hand every reading to
' the matching method on that reading, so one dataset element nests one reading element per list
' entry. ReadXML rebuilds the reading list from scratch, but a scalar field keeps its prior value
' unless an element overrides it. The Return helpers scan the reading list to give void ratio and
' stress arrays or void ratio extremes.
Imports RenveVo
''' <summary>
''' Class store 2D Consolidation variables
''' </summary>
''' <remarks></remarks>
Module ConsolidationData

    ''' <summary>
    ''' Fields typed Object are optional: WriteToXML skips them when Nothing, and ReadXML always
    ''' stores them as strings, so after a load they hold text, not numbers.
    ''' </summary>
    Public Class ConsolidationRawData
        ''' <summary>
        ''' Nothing in this class checks that the value is one of the two constants below; ReadXML
        ''' accepts any integer text.
        ''' </summary>
        Public DeflectionUnits As Integer                       'CV/CS
        Public Const DefaultMode As Integer = 0                 'Reduced
        Public Const AlternateMode As Integer = 1               'Cumulative

        Public Height_mm As Double                              'Height of soil sample(mm)
        Public Diameter_mm As Double                            'Diameter of soil sample(mm)
        Public Wet_Density As Double                            'Wet Density (kN/m3)

        Public Dry_Density As Double                            'Dry Density (kN/m3)
        Public Water_Content As Double                          'Water content (%)
        Public Wt_Spec_tare As Double                           'Sp.Gr (Spec. + Tare) (g)
        Public Wt_Tare As Double                                'Wt. Tare (g)

        Public WC_Wt_Wet As Object                              'Wt.(SOIL+TARE) WET(g) - optional
        Public WC_Wt_Dry As Object                              'Wt.(Soil+Tare)DRIED(g) -optional
        Public Wc_Wt_Tare As Object                             'Wt.Tare (g) - optional

        Public Dry_Density_After As Double                      'Dry Density (kN/m3) after consolidation
        Public Water_Content_After As Double                    'Water content (%) after consolidation

        Public SaturationInitial As Double
        Public SaturationFinal As Double

        ''' <summary>
        ''' The starting value is read from BinaryResources each time an instance is built, and
        ''' ReadXML replaces it whenever the file has a Gs element.
        ''' </summary>
        Public Gs As Double = BinaryResources.GetDouble(2869)
        Public Po As Object     'Pre-Consolidation Pressure (kPa)
        Public Pmax As Object
        Public Cr As Object
        Public Cc As Object
        Public Cv50_Typical As Object  'Coefficient of Consolidation, T50 (m2/yr)
        Public Cv90_Typical As Object  'Coefficient of Consolidation, T90 (m2/yr)
        Public Note_Init As Object
        Public Note_Final As Object

        Public VoidRatioInitial As Object
        Public VoidRatioFinal As Object

        ''' <summary>
        ''' Starts empty and is never set to Nothing within this class; Clone and ReadXML fill it
        ''' one reading at a time.
        ''' </summary>
        Public Readings As New List(Of ConsolidationReadingPT)

        ''' <summary>
        ''' For cloning purpose
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function Clone() As ConsolidationRawData
            ' Value fields are copied and Object fields are assigned the same references. Readings
            ' are cloned one by one, so the copy's list is separate and holds its own reading
            ' objects.
            Dim result = New ConsolidationRawData
            result.DeflectionUnits = Me.DeflectionUnits
            result.Height_mm = Me.Height_mm
            result.Diameter_mm = Me.Diameter_mm
            result.Wet_Density = Me.Wet_Density
            result.Dry_Density = Me.Dry_Density
            result.Water_Content = Me.Water_Content
            result.Wt_Spec_tare = Me.Wt_Spec_tare
            result.Wt_Tare = Me.Wt_Tare
            result.WC_Wt_Wet = Me.WC_Wt_Wet
            result.WC_Wt_Dry = Me.WC_Wt_Dry
            result.Wc_Wt_Tare = Me.Wc_Wt_Tare
            result.Dry_Density_After = Me.Dry_Density_After
            result.Water_Content_After = Me.Water_Content_After
            result.SaturationFinal = Me.SaturationFinal
            result.SaturationInitial = Me.SaturationInitial
            result.Gs = Me.Gs
            result.Po = Me.Po
            result.Pmax = Me.Pmax
            result.Cr = Me.Cr
            result.Cc = Me.Cc
            result.Cv50_Typical = Me.Cv50_Typical
            result.Cv90_Typical = Me.Cv90_Typical
            result.Note_Init = Me.Note_Init
            result.Note_Final = Me.Note_Final
            result.VoidRatioInitial = Me.VoidRatioInitial
            result.VoidRatioFinal = Me.VoidRatioFinal
            For Each P As ConsolidationReadingPT In Me.Readings
                result.Readings.Add(P.Clone)
            Next
            Return result
        End Function
        ''' <summary>
        ''' Double and Object values go through implicit conversion to String, so numbers are
        ''' formatted with the current culture's rules.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("_2D_Consolidation_Dataset")
            w.WriteStartAttribute("id", ID)
            w.WriteElementString("D_Units", Me.DeflectionUnits)
            w.WriteElementString("Height_mm", Me.Height_mm)
            w.WriteElementString("Diameter_mm", Me.Diameter_mm)
            w.WriteElementString("Wet_Density", Me.Wet_Density)
            w.WriteElementString("Initial_Sat", Me.SaturationInitial)
            w.WriteElementString("Final_Sat", Me.SaturationFinal)
            w.WriteElementString("Dry_Density", Me.Dry_Density)
            w.WriteElementString("Water_Content", Me.Water_Content)
            w.WriteElementString("Wt_Spec_tare", Me.Wt_Spec_tare)
            w.WriteElementString("Wt_Tare", Me.Wt_Tare)
            ' Optional elements are omitted when Nothing, which leaves the matching field
            ' untouched when the file is read back.
            If Me.WC_Wt_Wet IsNot Nothing Then w.WriteElementString("WC_Wt_Wet", Me.WC_Wt_Wet)
            If Me.WC_Wt_Dry IsNot Nothing Then w.WriteElementString("WC_Wt_Dry", Me.WC_Wt_Dry)
            If Me.Wc_Wt_Tare IsNot Nothing Then w.WriteElementString("Wc_Wt_Tare", Me.Wc_Wt_Tare)
            w.WriteElementString("Dry_Density_After", Me.Dry_Density_After)
            w.WriteElementString("Water_Content_After", Me.Water_Content_After)
            w.WriteElementString("Gs", Me.Gs)
            If Me.Po IsNot Nothing Then w.WriteElementString("Po", Me.Po)
            If Me.Pmax IsNot Nothing Then w.WriteElementString("Pmax", Me.Pmax)
            If Me.Cr IsNot Nothing Then w.WriteElementString("Cr", Me.Cr)
            If Me.Cc IsNot Nothing Then w.WriteElementString("Cc", Me.Cc)
            If Me.Cv50_Typical IsNot Nothing Then w.WriteElementString("Cv50_Typical", Me.Cv50_Typical)
            If Me.Cv90_Typical IsNot Nothing Then w.WriteElementString("Cv90_Typical", Me.Cv90_Typical)
            If Me.Note_Init IsNot Nothing Then w.WriteElementString("Note_Init", Me.Note_Init)
            If Me.Note_Final IsNot Nothing Then w.WriteElementString("Note_Final", Me.Note_Final)
            If Me.VoidRatioInitial IsNot Nothing Then w.WriteElementString("eo", Me.VoidRatioInitial)
            If Me.VoidRatioFinal IsNot Nothing Then w.WriteElementString("ef", Me.VoidRatioFinal)

            ' Starts at -1 so the first reading gets index 0; for three readings the indices
            ' passed are 0, 1 and 2.
            Dim cnt As Integer = -1
            For Each v As ConsolidationReadingPT In Me.Readings
                cnt += 1
                v.WriteToXML(w, cnt)
            Next
            ' Closes the dataset element only after every reading element, so the readings nest
            ' inside it.
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Expects the child nodes of a dataset element. Names are matched case-sensitively,
        ''' unknown names are ignored and element order does not matter. Text for a Double or
        ''' Integer field is converted implicitly, so non-numeric text raises InvalidCastException.
        ''' </summary>
        Public Sub ReadXML(ByRef a As Xml.XmlNodeList)
            ' Cleared first so that loading into an existing object replaces the readings instead
            ' of appending duplicates.
            Me.Readings.Clear()
            For Each m As Xml.XmlNode In a
                Select Case m.LocalName
                    Case "D_Units"
                        Me.DeflectionUnits = m.InnerText
                    Case "Height_mm"
                        Me.Height_mm = m.InnerText
                    Case "Diameter_mm"
                        Me.Diameter_mm = m.InnerText
                    Case "Wet_Density"
                        Me.Wet_Density = m.InnerText
                    Case "Dry_Density"
                        Me.Dry_Density = m.InnerText
                    Case "Water_Content"
                        Me.Water_Content = m.InnerText
                    Case "Wt_Spec_tare"
                        Me.Wt_Spec_tare = m.InnerText
                    Case "Wt_Tare"
                        Me.Wt_Tare = m.InnerText
                    Case "WC_Wt_Wet"
                        Me.WC_Wt_Wet = m.InnerText
                    Case "WC_Wt_Dry"
                        Me.WC_Wt_Dry = m.InnerText
                    Case "Wc_Wt_Tare"
                        Me.Wc_Wt_Tare = m.InnerText
                    Case "Dry_Density_After"
                        Me.Dry_Density_After = m.InnerText
                    Case "Water_Content_After"
                        Me.Water_Content_After = m.InnerText
                    Case "Initial_Sat"
                        Me.SaturationInitial = m.InnerText
                    Case "Final_Sat"
                        Me.SaturationFinal = m.InnerText
                    Case "Gs"
                        Me.Gs = m.InnerText
                    Case "Po"
                        Me.Po = m.InnerText
                    Case "Pmax"
                        Me.Pmax = m.InnerText
                    Case "Cr"
                        Me.Cr = m.InnerText
                    Case "Cc"
                        Me.Cc = m.InnerText
                    Case "Cv50_Typical"
                        Me.Cv50_Typical = m.InnerText
                    Case "Cv90_Typical"
                        Me.Cv90_Typical = m.InnerText
                    Case "Note_Init"
                        Me.Note_Init = m.InnerText
                    Case "Note_Final"
                        Me.Note_Final = m.InnerText
                    Case "eo"
                        Me.VoidRatioInitial = m.InnerText
                    Case "ef"
                        Me.VoidRatioFinal = m.InnerText
                    ' Each reading element becomes a new object parsed from its own children and
                    ' appended, so list order follows document order.
                    Case "_2D_Consolidation_Reading"
                        Dim P As New ConsolidationReadingPT
                        P.ReadXML(m.ChildNodes)
                        Me.Readings.Add(P)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' The caller's variable ends up pointing at a fresh clone; any object passed in is
        ''' replaced, not changed.
        ''' </summary>
        Public Sub CopyTo(ByRef c As ConsolidationRawData)
            c = New ConsolidationRawData
            c = Me.Clone
        End Sub

        ''' <summary>
        ''' Returns one void ratio per reading, in list order, index-matched with ReturnStressPTS.
        ''' With an empty list, uB is -1 and the array has zero elements.
        ''' </summary>
        Public Function ReturnVoidRatioPTS() As Double()
            If Me.Readings Is Nothing Then Return Nothing
            Dim uB As Integer = Me.Readings.Count - 1
            Dim res(uB) As Double
            For i As Integer = 0 To uB
                res(i) = Me.Readings(i).VoidRatio
            Next
            Return res
        End Function
        ''' <summary>
        ''' Gives stresses with the same indexing as ReturnVoidRatioPTS, so the two arrays can be
        ''' paired point by point.
        ''' </summary>
        Public Function ReturnStressPTS() As Double()
            If Me.Readings Is Nothing Then Return Nothing
            Dim uB As Integer = Me.Readings.Count - 1
            Dim res(uB) As Double
            For i As Integer = 0 To uB
                res(i) = Me.Readings(i).Stress
            Next
            Return res
        End Function
        ''' <summary>
        ''' Has no declared return type, so it returns Object: Nothing when there are no readings,
        ''' otherwise a boxed Double.
        ''' </summary>
        Public Function ReturnMaxVoidRatio()
            If Me.Readings.Count = 0 Then Return Nothing
            ' The seed takes part in the comparison, so the result is never below the value
            ' GetDouble(8) returns, even when every reading is lower.
            Dim Vmax As Double = BinaryResources.GetDouble(8)
            For i As Integer = 0 To Me.Readings.Count - 1
                Vmax = Math.Max(Me.Readings(i).VoidRatio, Vmax)
            Next
            Return Vmax
        End Function
        Public Function ReturnMinVoidRatio()
            If Me.Readings.Count = 0 Then Return Nothing
            ' Seeded from GetDouble(9), so the result is never above that value, whatever the
            ' readings hold.
            Dim Vmin As Double = BinaryResources.GetDouble(9)
            For i As Integer = 0 To Me.Readings.Count - 1
                Vmin = Math.Min(Me.Readings(i).VoidRatio, Vmin)
            Next
            ' The minimum is clamped to be no lower than the value GetDouble(8) returns, the same
            ' seed that ReturnMaxVoidRatio starts from.
            Return Math.Max(Vmin, BinaryResources.GetDouble(8))
        End Function
    End Class
    ''' <summary>
    ''' One reading of the test at a single stress level. Its XML element names differ from some
    ''' field names: Deflection_mm holds Cumulative_Deflection and e holds VoidRatio.
    ''' </summary>
    Public Class ConsolidationReadingPT
        Public Stress As Double                     'Stress (kPa)
        Public Cumulative_Deflection As Double      'Cumulative Deflection (mm)
        Public Strain As Double                     'Strain (%)

        ''' <summary>
        ''' T50 and T90 are Object, unlike the other reading fields, and after ReadXML they hold
        ''' strings.
        ''' </summary>
        Public T50 As Object
        Public T90 As Object
        Public Cv50 As Double               'Coefficient of Consolidation, T50 (m2/yr)
        Public Cv90 As Double               'Coefficient of Consolidation, T90 (m2/yr)
        Public VoidRatio As Double                  'Void ratio

        Public Function Clone() As ConsolidationReadingPT
            Dim result = New ConsolidationReadingPT
            result.Stress = Me.Stress
            result.Cumulative_Deflection = Me.Cumulative_Deflection
            result.Strain = Me.Strain
            result.T50 = Me.T50
            result.T90 = Me.T90
            result.Cv50 = Me.Cv50
            result.Cv90 = Me.Cv90
            result.VoidRatio = Me.VoidRatio
            Return result
        End Function
        ''' <summary>
        ''' T50 and T90 are written even when Nothing; a Nothing value converts to a Nothing string
        ''' and produces an empty element, which ReadXML reads back as an empty string.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("_2D_Consolidation_Reading")
            w.WriteStartAttribute("id", ID)
            w.WriteElementString("Stress", Me.Stress)
            w.WriteElementString("Deflection_mm", Me.Cumulative_Deflection)
            w.WriteElementString("Strain", Me.Strain)
            w.WriteElementString("T50", Me.T50)
            w.WriteElementString("T90", Me.T90)
            w.WriteElementString("Cv50", Me.Cv50)
            w.WriteElementString("Cv90", Me.Cv90)
            w.WriteElementString("e", Me.VoidRatio)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Takes the child nodes of one reading element and sets only the fields whose elements are
        ''' present; fields without an element keep their constructor defaults.
        ''' </summary>
        Public Sub ReadXML(ByRef a As Xml.XmlNodeList)
            For Each m As Xml.XmlNode In a
                Select Case m.LocalName
                    Case "Stress"
                        Me.Stress = m.InnerText
                    Case "Deflection_mm"
                        Me.Cumulative_Deflection = m.InnerText
                    Case "Strain"
                        Me.Strain = m.InnerText
                    Case "T50"
                        Me.T50 = m.InnerText
                    Case "T90"
                        Me.T90 = m.InnerText
                    Case "Cv50"
                        Me.Cv50 = m.InnerText
                    Case "Cv90"
                        Me.Cv90 = m.InnerText
                    Case "e"
                        Me.VoidRatio = m.InnerText
                End Select
            Next
        End Sub

    End Class
End Module
