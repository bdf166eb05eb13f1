''' <summary>
''' Holds one lining element's name and Index plus per-stage arrays. Its equivalent section
''' properties are not stored: on every call they are read from
''' CountryLookup.Project3D.LiningSections, using Index. Copying and the XML round trip carry only
''' name and Index, so the stage arrays stay with the instance that sized them.
''' </summary>
Class ElementRecord2
    Public name As String
    Public Index As Integer


    Public stg_Activity() As Boolean

    Public stg_Contraction() As Double

    Public stg_hasContraction() As Double
    Public stg_HydrostaticPressure() As Double
    Public StageThickness() As Double
    Public StiffnessValues() As Double

    Public Sub New()

    End Sub
    Public Sub New(a As String, b As Integer)
        name = a
        Index = b
    End Sub
    Public Function EquivalentModulus()
        Return CountryLookup.Project3D.LiningSections(Index).ElasticModulusEq
    End Function
    Public Function EquivalentInertia()
        Return CountryLookup.Project3D.LiningSections(Index).InertiaEq
    End Function
    Public Function EquivalentArea()
        Return CountryLookup.Project3D.LiningSections(Index).AreaEq
    End Function
    Public Function thickness()
        Return CountryLookup.Project3D.LiningSections(Index).HeightEq
    End Function
    Public Function Weight()
        ' Weight returns the section's SectionModulusEq. Like the four functions above, it has no
        ' declared type, so callers receive an Object.
        Return CountryLookup.Project3D.LiningSections(Index).SectionModulusEq
    End Function


    Public Function copyme()
        Return New ElementRecord2(name, Index)
    End Function

    ''' <summary>
    ''' ReDim without Preserve discards all earlier stage data. Passing n gives indices 0 to n-1, so
    ''' n = 3 gives three slots in each of the six arrays and n = 0 gives empty arrays.
    ''' </summary>
    Public Sub redimStg(ByVal n As Integer)
        ReDim Me.stg_Activity(n - 1)
        ReDim Me.stg_Contraction(n - 1)
        ReDim Me.stg_hasContraction(n - 1)
        ReDim Me.stg_HydrostaticPressure(n - 1)
        ReDim Me.StageThickness(n - 1)
        ReDim Me.StiffnessValues(n - 1)
    End Sub
    Public Sub WriteToXML(ByRef v As Xml.XmlWriter, ByRef ID As String)
        v.WriteStartElement("MaterialInfo")
        v.WriteAttributeString("ID", ID)

        v.WriteElementString("Mat_name", name)
        v.WriteElementString("Mat_id", Index)

        v.WriteEndElement()
    End Sub
    Public Sub ReadFromXML(ByRef xl As Xml.XmlNodeList)

        For Each x As Xml.XmlNode In xl
            Select Case x.LocalName
                Case "Mat_name"
                    name = x.InnerText
                Case "Mat_id"
                    ' InnerText is converted to Integer implicitly, so non-numeric text throws.
                    ' Child elements with any other name are ignored.
                    Index = x.InnerText

            End Select
        Next

    End Sub

End Class
