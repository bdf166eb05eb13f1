''' <summary>
''' Holds the inputs of a direct shear test together with its list of per-displacement readings, and
''' moves both to and from XML. A test's WriteToXML emits a DST_Input_Specs element containing its
''' scalar inputs followed by one DST_Measured_Data element per reading. ReadFromXML walks the child
''' nodes of such an element, assigning fields by element name and building a new reading for each
''' DST_Measured_Data node. AreaFactor uses SampleShape to choose how the sheared area is computed,
''' and Clone and CopyTo produce field-by-field copies.
''' </summary>
Module DirectShearModule
    ''' <summary>
    ''' The DirectShearTest class stores the input parameters that define a
    ''' direct shear test. The primary class uses these to perform
    ''' calculations.
    ''' </summary>
    Public Class DirectShearTest

        ''' <summary>
        ''' Holds one of the two UnitSystem constants below; nothing in this module converts values
        ''' according to it.
        ''' </summary>
        Public UnitSystem As Integer
        Public Const UnitSystemMetric As Integer = 0
        Public Const UnitSystemImperial As Integer = 1

        Public SampleType As Integer
        Public Const SampleTypeUndisturbed As Integer = 0
        Public Const SampleTypeRemolded As Integer = 1
        Public Const SampleTypeCompacted As Integer = 2

        ''' <summary>
        ''' Selects the branch in AreaFactor. A value matching neither constant makes AreaFactor
        ''' return 0.
        ''' </summary>
        Public SampleShape As Integer
        Public Const SampleShapeSquare As Integer = 0
        Public Const SampleShapeRound As Integer = 1

        Public Sample_Diam As Double = 0.07
        Public Sample_Width As Double = 0.07
        ''' <summary>
        ''' Evaluated once at construction from the default diameter, giving pi times 0.0049 over 4,
        ''' about 0.003848. It does not follow later changes to Sample_Diam; ReadFromXML overwrites
        ''' it with the stored value instead.
        ''' </summary>
        Public Sample_Area As Double = (Math.PI * Sample_Diam ^ 2) / 4
        Public IncludeAreaCorrections As Boolean = False

        Public RingFactor As Double = 0.12
        Public RingDeflectionFactor As Double = 0.12

        Public Gs As Double = 2.7

        ' These values will probably be optional and provided only in some cases --- also they 
        ' may be stored as variables with units = nothing provided by a data class later
        Public Height_Initial
        ''' <summary>
        ''' These untyped fields start as Nothing, and Nothing means "not provided". WriteToXML
        ''' skips the ones that are Nothing, and ReadFromXML fills them as Double.
        ''' </summary>
        Public Height_Preshear
        Public Height_Final
        ''' <summary>
        ''' WetWeight, Wt_Tare and DryWeight are carried by Clone but are never written to or read
        ''' from XML.
        ''' </summary>
        Public WetWeight
        Public Wt_Tare
        Public DryWeight
        Public Water_Content
        Public Dry_Density
        Public Wet_Density

        ''' <summary>
        ''' List of all readings taken by the test operator at discrete sets of displacements. 
        ''' </summary>
        Public Readings As New List(Of DirectShearReading)

#Region "Methods"

        ''' <summary>
        ''' ID becomes the seq attribute of the element. Reading elements are nested inside this
        ''' element because WriteEndElement comes after the loop.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("DST_Input_Specs")
            w.WriteAttributeString("seq", ID)
            w.WriteElementString("UnitSystem", UnitSystem)
            w.WriteElementString("SampleType", SampleType)
            w.WriteElementString("SampleShape", SampleShape)
            w.WriteElementString("Sample_Diam", Sample_Diam)
            w.WriteElementString("Sample_Width", Sample_Width)
            w.WriteElementString("Sample_Area", Sample_Area)
            w.WriteElementString("IncludeAreaCorrections", IncludeAreaCorrections)
            w.WriteElementString("RingFactor", RingFactor)
            ' RingDeflectionFactor is stored under the element name CuttingDepth, and ReadFromXML
            ' reads it back from that same name, so the two places must change together.
            w.WriteElementString("CuttingDepth", RingDeflectionFactor)
            w.WriteElementString("Gs", Gs)
            If Height_Initial IsNot Nothing Then w.WriteElementString("Height_Initial", Height_Initial)
            If Height_Preshear IsNot Nothing Then w.WriteElementString("Height_Preshear", Height_Preshear)
            If Height_Final IsNot Nothing Then w.WriteElementString("Height_Final", Height_Final)
            If Water_Content IsNot Nothing Then w.WriteElementString("Water_Content", Water_Content)
            If Dry_Density IsNot Nothing Then w.WriteElementString("Dry_Density", Dry_Density)
            If Wet_Density IsNot Nothing Then w.WriteElementString("Wet_Density", Wet_Density)

            ' Starting at -1 and incrementing before each write numbers the readings 0, 1, 2 and
            ' so on, which is passed as each reading's seq.
            Dim i As Integer = -1
            For Each R In Readings
                i += 1
                R.WriteToXML(w, i)
            Next

            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Expects the child nodes of a DST_Input_Specs element. Unknown names are ignored, and
        ''' fields with no matching node keep their current values. Typed fields take InnerText
        ''' through implicit conversion, which throws on text that cannot be converted.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)
            ' Clearing first means that loading into an existing test replaces its readings rather
            ' than appending duplicates.
            Readings.Clear()
            Dim localname As String
            For Each x As Xml.XmlNode In xl
                localname = x.LocalName
                Select Case localname
                    Case Is = "UnitSystem" : UnitSystem = x.InnerText
                    Case Is = "SampleType" : SampleType = x.InnerText
                    Case Is = "SampleShape" : SampleShape = x.InnerText
                    Case Is = "Sample_Diam" : Sample_Diam = x.InnerText
                    Case Is = "Sample_Width" : Sample_Width = x.InnerText
                    Case Is = "Sample_Area" : Sample_Area = x.InnerText
                    Case Is = "IncludeAreaCorrections" : IncludeAreaCorrections = x.InnerText
                    Case Is = "RingFactor" : RingFactor = x.InnerText
                    Case Is = "CuttingDepth" : RingDeflectionFactor = x.InnerText
                    Case Is = "Gs" : Gs = x.InnerText
                    ' CDbl makes the untyped fields hold Double rather than the raw string.
                    Case Is = "Height_Initial" : Height_Initial = CDbl(x.InnerText)
                    Case Is = "Height_Preshear" : Height_Preshear = CDbl(x.InnerText)
                    Case Is = "Height_Final" : Height_Final = CDbl(x.InnerText)
                    Case Is = "Water_Content" : Water_Content = CDbl(x.InnerText)
                    Case Is = "Dry_Density" : Dry_Density = CDbl(x.InnerText)
                    Case Is = "Wet_Density" : Wet_Density = CDbl(x.InnerText)

                    ' Readings are appended in document order; their seq attribute is not
                    ' consulted.
                    Case Is = "DST_Measured_Data"
                        Dim p As New DirectShearReading
                        p.ReadFromXML(x.ChildNodes)
                        Readings.Add(p)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Computes the sample's area as it shears
        ''' </summary>
        Public Function AreaFactor(ByRef d As Double) As Double

            ' Square samples subtract the displacement d from the value returned by
            ' BinaryResources.GetDouble(9) and divide by Sample_Diam. Round samples pass the
            ' diameter, plus the diameter offset by d, to
            ' GeometryHelpers.Area_InteresectingCircles. The function returns 0 for any other
            ' shape. The argument d is not modified, despite being ByRef.
            Select Case SampleShape
                Case Is = SampleShapeSquare
                    AreaFactor = (BinaryResources.GetDouble(9) - d) / Sample_Diam
                Case Is = SampleShapeRound
                    Return GeometryHelpers.Area_InteresectingCircles(Sample_Diam, d + Sample_Diam)
            End Select

        End Function

        ''' <summary>
        ''' Relies on ByRef: the caller's variable is replaced by a new clone, and the object it
        ''' previously referenced is left unchanged.
        ''' </summary>
        Public Sub CopyTo(ByRef t As DirectShearTest)
            t = Clone()
        End Sub
        Public Function Clone() As DirectShearTest

            ' Readings is not copied, so the clone starts with an empty list. The untyped fields
            ' share whatever object each one references.
            Return New DirectShearTest With {
                .UnitSystem = UnitSystem,
                .SampleType = SampleType,
                .SampleShape = SampleShape,
                .Sample_Diam = Sample_Diam,
                .Sample_Width = Sample_Width,
                .Sample_Area = Sample_Area,
                .IncludeAreaCorrections = IncludeAreaCorrections,
                .RingFactor = RingFactor,
                .RingDeflectionFactor = RingDeflectionFactor,
                .Gs = Gs,
                .Height_Initial = Height_Initial,
                .Height_Preshear = Height_Preshear,
                .Height_Final = Height_Final,
                .WetWeight = WetWeight,
                .Wt_Tare = Wt_Tare,
                .DryWeight = DryWeight,
                .Water_Content = Water_Content,
                .Dry_Density = Dry_Density,
                .Wet_Density = Wet_Density
            }
        End Function
#End Region

    End Class
    ''' <summary>
    ''' One operator reading taken at a given shear displacement, with the area, loads and stresses
    ''' belonging to that point.
    ''' </summary>
    Public Class DirectShearReading

        Public DX As Double ' correspond to an actual reading
        Public Relative_DX As Double ' Measured relative to last event when preshearing is performed

        ' These may not be used, depending on procedure, but exist in some readings
        Public DY
        ''' <summary>
        ''' DY and Relative_DY stay Nothing when the procedure does not record them, and they are
        ''' then left out of the XML.
        ''' </summary>
        Public Relative_DY

        ''' <summary>
        ''' Sample's effective area based on current displacement and sample geometry
        ''' </summary>
        Public Area As Double

        ''' <summary>
        ''' Untyped like DY. It is serialized only when it is not Nothing, and it is read back as
        ''' Double.
        ''' </summary>
        Public Load_Reading ' Units may be interpreted differently depending on device configuration

        Public ShearLoad As Double
        Public ShearStress As Double ' This value is related to the others
        Public NormalStress As Double ' This value is related to the others
        Public Strain As Double

        ''' <summary>
        ''' Copies every field into a new reading.
        ''' </summary>
        Public Function Clone() As DirectShearReading

            Return New DirectShearReading With {
                .DX = DX,
                .Relative_DX = Relative_DX,
                .DY = DY,
                .Relative_DY = Relative_DY,
                .Area = Area,
                .Load_Reading = Load_Reading,
                .ShearLoad = ShearLoad,
                .ShearStress = ShearStress,
                .NormalStress = NormalStress,
                .Strain = Strain
            }
        End Function

        ''' <summary>
        ''' Writes one DST_Measured_Data element. DY, Relative_DY and Load_Reading are omitted when
        ''' they are Nothing; all other fields are always written.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("DST_Measured_Data")
            w.WriteAttributeString("seq", ID)
            w.WriteElementString("DX", DX)
            w.WriteElementString("Relative_DX", Relative_DX)
            If DY IsNot Nothing Then w.WriteElementString("DY", DY)
            If Relative_DY IsNot Nothing Then w.WriteElementString("Relative_DY", Relative_DY)
            w.WriteElementString("Area", Area)
            If Load_Reading IsNot Nothing Then w.WriteElementString("Load_Reading", Load_Reading)
            w.WriteElementString("ShearLoad", ShearLoad)
            w.WriteElementString("ShearStress", ShearStress)
            w.WriteElementString("NormalStress", NormalStress)
            w.WriteElementString("Strain", Strain)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Fields without a matching node are left untouched. DirectShearTest.ReadFromXML calls
        ''' this on a freshly created reading, so those fields keep their defaults.
        ''' </summary>
        Public Sub ReadFromXML(ByRef wl As Xml.XmlNodeList)
            Dim localname As String
            For Each w As Xml.XmlNode In wl
                localname = w.LocalName
                Select Case localname
                    Case Is = "DX" : DX = w.InnerText
                    Case Is = "Relative_DX" : Relative_DX = w.InnerText
                    ' DY, Relative_DY and Load_Reading use CDbl so the untyped fields hold
                    ' numbers. The typed fields use implicit conversion, which throws on
                    ' non-numeric text.
                    Case Is = "DY" : DY = CDbl(w.InnerText)
                    Case Is = "Relative_DY" : Relative_DY = CDbl(w.InnerText)
                    Case Is = "Area" : Area = w.InnerText
                    Case Is = "Load_Reading" : Load_Reading = CDbl(w.InnerText)
                    Case Is = "ShearLoad" : ShearLoad = w.InnerText
                    Case Is = "ShearStress" : ShearStress = w.InnerText
                    Case Is = "NormalStress" : NormalStress = w.InnerText
                    Case Is = "Strain" : Strain = w.InnerText
                End Select
            Next
        End Sub
    End Class
End Module
