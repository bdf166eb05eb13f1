Imports System.Xml
Imports GMap.NET

Partial Module CodeTables
    Partial Public Class FactorTable
        ''' <summary>
        ''' Holds four parallel per-layer tables of Double factors, fills them with built-in
        ''' defaults from BinaryResources, looks up one layer's value with the layer clamped into
        ''' range, and writes the tables out as XML. The constructor calls SetDefault, so a new
        ''' instance starts with all four arrays allocated and sized alike. ReadFromXML in the other
        ''' part of this class also resizes or clears the four arrays together from a saved count.
        ''' The lookup functions and WriteToXML index the arrays by the same layer number, so they
        ''' rely on the four arrays sharing one upper bound.
        ''' </summary>
        Public Disturbance() As Double
        Public ElasticDisturbance() As Double 'elastic untloading
        ''' <summary>
        ''' Read by Return_Installation_Distrurbance_Tension and written as the third per-layer
        ''' value in WriteToXML.
        ''' </summary>
        Public Diameters() As Double 'distrubance
        Public ElasticTensionDisturbance() As Double 'distrubance

        ''' <summary>
        ''' A new instance therefore starts with populated tables; only ReadFromXML can later set
        ''' them to Nothing.
        ''' </summary>
        Public Sub New()
            SetDefault()
        End Sub

        ''' <summary>
        ''' Resizes all four tables to one less than BinaryResources.GetInt(15) and fills four slots
        ''' in each. ReDim drops any earlier contents, so slots not assigned here read as zero.
        ''' Disturbance and ElasticDisturbance get the same four values. Diameters and
        ''' ElasticTensionDisturbance share a second set, drawn from the same resource doubles in a
        ''' shifted order plus one more.
        ''' </summary>
        Public Sub SetDefault()
            ReDim Me.Disturbance(BinaryResources.GetInt(15) - 1)
            Me.Disturbance(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(9)
            Me.Disturbance(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(155)
            Me.Disturbance(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2)
            Me.Disturbance(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(111)

            ReDim Me.ElasticDisturbance(BinaryResources.GetInt(15) - 1)
            ElasticDisturbance(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(9)
            ElasticDisturbance(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(155)
            ElasticDisturbance(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(2)
            ElasticDisturbance(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(111)


            ' Diameters gets the same length as Disturbance, so the per-layer loop in WriteToXML
            ' can read all four tables at one index.
            ReDim Me.Diameters(BinaryResources.GetInt(15) - 1)
            Me.Diameters(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(155)
            Me.Diameters(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(2)
            Me.Diameters(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(111)
            Me.Diameters(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(17)

            ReDim Me.ElasticTensionDisturbance(BinaryResources.GetInt(15) - 1)
            Me.ElasticTensionDisturbance(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(155)
            Me.ElasticTensionDisturbance(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(2)
            Me.ElasticTensionDisturbance(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(111)
            Me.ElasticTensionDisturbance(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(17)
        End Sub

        ''' <summary>
        ''' Returns the Disturbance entry for a layer, or the BinaryResources.GetDouble(9) default
        ''' when the table is Nothing. The layer is clamped rather than checked: with upper bound U,
        ''' a layer of U+5 reads Disturbance(U), and a layer below BinaryResources.GetInt(1) reads
        ''' that lowest slot, so out-of-range layers never throw. With no As clause the function
        ''' returns Object holding a Double. The layer is passed ByRef but is never changed.
        ''' </summary>
        Public Function Return_Installation_Distrurbance(ByRef layer As Integer)

            Dim output As Double = BinaryResources.GetDouble(9)
            If Me.Disturbance Is Nothing = False Then
                ' Math.Min caps the layer at the last valid index.
                Dim uppera As Integer = CInt(System.Math.Min(Me.Disturbance.GetUpperBound(BinaryResources.GetInt(1)), (layer)))
                ' Math.Max then lifts it to at least the lowest index used by SetDefault.
                uppera = System.Math.Max(uppera, BinaryResources.GetInt(1))
                output = Me.Disturbance(uppera)
            End If
            Return output

        End Function

        ''' <summary>
        ''' The same clamped lookup as Return_Installation_Distrurbance, reading ElasticDisturbance.
        ''' </summary>
        Public Function Return_Installation_Distrurbance_EL(ByRef layer As Integer)
            Dim output As Double = BinaryResources.GetDouble(9)
            If ElasticDisturbance Is Nothing = False Then
                Dim uppera As Integer = CInt(System.Math.Min(ElasticDisturbance.GetUpperBound(BinaryResources.GetInt(1)), (layer)))
                uppera = System.Math.Max(uppera, BinaryResources.GetInt(1))
                output = ElasticDisturbance(uppera)
            End If
            Return output
        End Function

        ''' <summary>
        ''' A clamped lookup into Diameters. The Nothing check is on Disturbance, so it relies on
        ''' Diameters being allocated whenever Disturbance is, as both SetDefault and ReadFromXML
        ''' arrange.
        ''' </summary>
        Public Function Return_Installation_Distrurbance_Tension(ByRef layer As Integer)

            Dim output As Double = BinaryResources.GetDouble(9)
            If Me.Disturbance Is Nothing = False Then
                Dim uppera As Integer = CInt(System.Math.Min(Me.Diameters.GetUpperBound(BinaryResources.GetInt(1)), (layer)))
                uppera = System.Math.Max(uppera, BinaryResources.GetInt(1))
                output = Me.Diameters(uppera)
            End If
            Return output

        End Function

        ''' <summary>
        ''' A clamped lookup into ElasticTensionDisturbance, guarded by the check on
        ''' ElasticDisturbance, which is always allocated or cleared together with it.
        ''' </summary>
        Public Function Return_Installation_Distrurbance_EL_Tension(ByRef layer As Integer)
            Dim output As Double = BinaryResources.GetDouble(9)
            If ElasticDisturbance Is Nothing = False Then
                Dim uppera As Integer = CInt(System.Math.Min(Me.ElasticTensionDisturbance.GetUpperBound(BinaryResources.GetInt(1)), (layer)))
                uppera = System.Math.Max(uppera, BinaryResources.GetInt(1))
                output = Me.ElasticTensionDisturbance(uppera)
            End If
            Return output
        End Function

        ''' <summary>
        ''' Builds text from the Disturbance values: the entry at BinaryResources.GetInt(1), then
        ''' the later entries, each preceded by a decoded separator. The loop runs up to the upper
        ''' bound in steps of BinaryResources.GetInt(0). Doubles become text through implicit
        ''' conversion, so the number format follows the current culture. A Nothing table returns
        ''' decoded fixed text instead.
        ''' </summary>
        Public Function Return_String_Bearing() As String
            If Me.Disturbance Is Nothing Then Return TextDecoder.Decode("", 59374)
            Dim output As String = Me.Disturbance(BinaryResources.GetInt(1))
            If Me.Disturbance.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                For layer As Integer = BinaryResources.GetInt(0) To Me.Disturbance.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    output = output & TextDecoder.Decode("", 57670) & Me.Disturbance(layer)
                Next

            End If
            Return output
        End Function

        ''' <summary>
        ''' The same text build for ElasticDisturbance, with its own decoded separator and its own
        ''' text for a Nothing table.
        ''' </summary>
        Public Function Return_String_Elastic() As String
            If ElasticDisturbance Is Nothing Then Return TextDecoder.Decode("", 62127)
            Dim output As String = ElasticDisturbance(BinaryResources.GetInt(1))
            If Me.Disturbance.GetUpperBound(BinaryResources.GetInt(1)) > BinaryResources.GetInt(1) Then
                For layer As Integer = BinaryResources.GetInt(0) To ElasticDisturbance.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    output = output & TextDecoder.Decode("", 59820) & ElasticDisturbance(layer)
                Next

            End If
            Return output
        End Function

        ''' <summary>
        ''' Writes one element tagged with ID. It contains a count element holding the upper bound
        ''' of Disturbance, or -1 when that table is Nothing. When the count is at least
        ''' BinaryResources.GetInt(1), a nested group follows with one child per layer carrying the
        ''' four table values.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As XmlWriter, ByRef ID As String)
            x.WriteStartElement(TextDecoder.Decode("", 59517))

            x.WriteAttributeString(TextDecoder.Decode("", 61683), ID)

            Dim u As Integer
            Dim maxlayer = -1
            If Me.Disturbance Is Nothing = False Then maxlayer = Me.Disturbance.GetUpperBound(BinaryResources.GetInt(1))
            x.WriteElementString(TextDecoder.Decode("", 61858), maxlayer)
            ' With no usable layers, only the outer element is closed, so no empty per-layer group
            ' is written.
            If maxlayer < BinaryResources.GetInt(1) Then
                x.WriteEndElement()
                Exit Sub
            End If
            x.WriteStartElement(TextDecoder.Decode("", 61052))
            x.WriteAttributeString(TextDecoder.Decode("", 61683), maxlayer)

            ' Each layer index is used on all four arrays, so any array shorter than Disturbance
            ' would throw here.
            For u = BinaryResources.GetInt(1) To maxlayer Step BinaryResources.GetInt(0)
                x.WriteStartElement(TextDecoder.Decode("", 62752))
                x.WriteAttributeString(TextDecoder.Decode("", 61683), CStr(u))
                x.WriteElementString(TextDecoder.Decode("", 61582), Me.Disturbance(u))
                x.WriteElementString(TextDecoder.Decode("", 61001), ElasticDisturbance(u))
                x.WriteElementString(TextDecoder.Decode("", 62904), Me.Diameters(u))
                x.WriteElementString(TextDecoder.Decode("", 63478), Me.ElasticTensionDisturbance(u))
                x.WriteEndElement()
            Next

            ' The first call closes the per-layer group; the second closes the outer element
            ' opened at the start.
            x.WriteEndElement()
            x.WriteEndElement()
        End Sub
    End Class
End Module
