''' <summary>
''' Holds polyethylene material definitions. Each Material keeps strength and modulus values at
''' several temperatures plus an elasticity-versus-time curve, and can fill itself with built-in
''' MDPE or HDPE tables in the project's unit system. Lookups by temperature or time clamp to the
''' end points and otherwise blend the two neighbouring points through Find_VALinBetweenX. They
''' return new objects, so callers never edit the stored lists. Materials are identified by tags
''' from a shared counter and found again by tag. Material, MaterialPoint and TimePoint each write
''' themselves to XML and read themselves back from child nodes, and the list writers number items
''' from 0 in their NAME attributes.
''' </summary>
Module MaterialData
''' <summary>
''' TemperaturePoints must be in ascending Temperature and TimePoints in ascending Timestamp,
''' because both lookups bracket a query by scanning for the first point at or above it.
''' </summary>
Public Class Material
    Public [Type] As Integer
    Public NAME As String
    Public TAG As String

    Public ReferenceValue As Double
    Public E24HOURS As Double
    Public Const HdpeType As Integer = 0
    Public Const MdpeType As Integer = 1
    Public TemperaturePoints As List(Of MaterialPoint)
    ''' <summary>
    ''' Shared by every Material in the process; starting at -1 makes the first generated tag "mt0".
    ''' </summary>
    Public Shared TagCounter As Integer = -1
    Public ReferenceModulus As Double
    Public vLongTerm As Double
    Public TimePoints As List(Of TimePoint)
    ''' <summary>
    ''' Sets the non-zero default vLongTerm of 0.1 and empty point lists. Only when CreateTag is
    ''' True does the instance take the next shared tag, so Clone and ReadXMLlist pass False and
    ''' leave the counter unchanged.
    ''' </summary>
    Sub New(Optional ByVal CreateTag As Boolean = False)
        E24HOURS = 0
        TemperaturePoints = New List(Of MaterialPoint)
        ReferenceModulus = 0
        vLongTerm = 0.1
        TimePoints = New List(Of TimePoint)

        If CreateTag = True Then
            TAG = GetNextTag()
        End If

    End Sub
    ''' <summary>
    ''' Increments first and then formats, so a counter at -1 gives "mt0" and the next call gives
    ''' "mt1".
    ''' </summary>
    Public Shared Function GetNextTag() As String
        TagCounter = TagCounter + 1
        Return "mt" & TagCounter

    End Function
    ''' <summary>
    ''' Linear scan that returns the first index whose TAG equals tag, or -1 when the list is
    ''' Nothing or nothing matches. A clone keeps its source's TAG, so if both are in one list the
    ''' earlier one wins.
    ''' </summary>
    Public Shared Function ReturnIndexFromTag(ByRef Mlist As List(Of Material), ByRef tag As String) As Integer
        If Mlist Is Nothing Then

            Return -1
        Else

            For i As Integer = 0 To Mlist.Count - 1 Step 1
                If Mlist(i).TAG = tag Then


                    Return i
                End If
            Next

            Return -1
        End If

    End Function
    ''' <summary>
    ''' Deep copy: scalar fields are copied and each temperature and time point is cloned into new
    ''' lists, so editing the copy's points leaves this material untouched. The TAG is copied, not
    ''' regenerated.
    ''' </summary>
    Public Function Clone() As Material
        Dim m As New Material(False)
        m.Type = [Type]
        m.NAME = NAME
        m.TAG = TAG
        m.ReferenceValue = ReferenceValue
        m.E24HOURS = E24HOURS
        m.vLongTerm = vLongTerm

        m.ReferenceModulus = ReferenceModulus


        m.TemperaturePoints = New List(Of MaterialPoint)
        For Each p In TemperaturePoints
            m.TemperaturePoints.Add(p.Clone)

        Next

        m.TimePoints = New List(Of TimePoint)
        For Each p In Me.TimePoints
            m.TimePoints.Add(p.Clone)
        Next


        Return m


    End Function
    ''' <summary>
    ''' Appends four temperature points rather than replacing the list, so it expects an empty
    ''' TemperaturePoints. Bending strength equals tensile and shear is 0.6 of bending; for example,
    ''' 237 gives a shear of 142.2.
    ''' </summary>
    Public Sub SetMDPE(ByRef Project As ProjectInfoHelper.ProjectInfo2)
        [Type] = 0
        NAME = "MDPE"
        ' Unit system 1 has its own table. Every other system starts from the system 3 table and
        ' converts it below.
        If Project.UnitSystem = 1 Then
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 237, .Temperature = 100})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 390, .Temperature = 0})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 610, .Temperature = -22})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 763, .Temperature = -50})

            For Each p In TemperaturePoints
                p.Modulus = 145000
                p.BendingStrength = p.TensileStrength
                p.ShearStrength = p.BendingStrength * 0.6
            Next


        Else

            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 1634, .Temperature = 38})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 2689, .Temperature = -18})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 4206, .Temperature = -30})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 5261, .Temperature = -46})

            For Each p In TemperaturePoints
                p.Modulus = 1000000
                p.BendingStrength = p.TensileStrength
                p.ShearStrength = p.BendingStrength * 0.6
            Next


            ' Converts from system 3 to the project's system, scaling strengths and modulus
            ' through MaterialPoint.ModifyUnits.
            If Project.UnitSystem <> 3 Then
                Dim uc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(3, Project.UnitSystem)
                For Each p In TemperaturePoints
                    p.ModifyUnits(uc)
                Next
            End If
        End If



        ' The time curve starts from 40% of the first point's modulus, rounded to one decimal; for
        ' example, 145000 gives E0 = 58000. In the converted branch the modulus used is the
        ' already converted one.
        TimePoints = TimePoint.GenereteTypicalTimeFrame(Math.Round(TemperaturePoints(0).Modulus * 0.4, 1))
    End Sub
    ''' <summary>
    ''' Same steps as SetMDPE, using the HDPE tensile tables and Type 1.
    ''' </summary>
    Public Sub SetHDPE(ByRef Project As ProjectInfoHelper.ProjectInfo2)
        [Type] = 1
        NAME = "HDPE"
        If Project.UnitSystem = 1 Then
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 330, .Temperature = 100})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 537, .Temperature = 0})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 390, .Temperature = -22})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 1025, .Temperature = -50})
            For Each p In TemperaturePoints
                p.Modulus = 145000
                p.BendingStrength = p.TensileStrength
                p.ShearStrength = p.BendingStrength * 0.6
            Next


        Else

            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 2275, .Temperature = 38})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 3699, .Temperature = -18})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 5082, .Temperature = -30})
            TemperaturePoints.Add(New MaterialPoint With {.TensileStrength = 7068, .Temperature = -46})

            For Each p In TemperaturePoints
                p.Modulus = 1000000
                p.BendingStrength = p.TensileStrength
                p.ShearStrength = p.BendingStrength * 0.6
            Next


            If Project.UnitSystem <> 3 Then
                Dim uc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(3, Project.UnitSystem)

                For Each p In TemperaturePoints
                    p.ModifyUnits(uc)
                Next

            End If
        End If

        TimePoints = TimePoint.GenereteTypicalTimeFrame(Math.Round(TemperaturePoints(0).Modulus * 0.4, 1))
    End Sub
    ''' <summary>
    ''' Returns a new list holding an MDPE material and then an HDPE material, each taking a new tag
    ''' from the shared counter, so on a first call they are "mt0" and "mt1".
    ''' </summary>
    Public Shared Function SetDefaultMaterials(ByRef Project As ProjectInfoHelper.ProjectInfo2) As List(Of Material)
        Dim l As New List(Of Material)
        Dim m1 As New Material(True)
        m1.SetMDPE(Project)

        l.Add(m1)

        Dim m2 As New Material(True)
        m2.SetHDPE(Project)
        l.Add(m2)
        Return l


    End Function
    ''' <summary>
    ''' Writes one GENNAME element whose NAME attribute is ID, with each material inside it numbered
    ''' 0, 1, 2 in list order.
    ''' </summary>
    Public Shared Sub WriteXMLlist(ByRef writer As System.Xml.XmlWriter, ByRef ID As String, ByRef ml As List(Of Material), Optional ByRef GENNAME As String = "HDPE_MaterialList")
        writer.WriteStartElement(GENNAME)
        writer.WriteAttributeString("NAME", ID)
        Dim k As Integer = -1
        For Each m In ml
            k = k + 1
            ' k is an Integer passed where the ByRef parameter is a String, so it is converted to
            ' text such as "0" for the NAME attribute.
            m.WriteXML(writer, k, "HDPE_Material")
        Next


        writer.WriteEndElement()

    End Sub
    ''' <summary>
    ''' ReadXML matches children by name, so the element order here does not matter to it.
    ''' ReferenceValue is stored under the element "g". Doubles are turned into text by implicit
    ''' conversion, so reading back needs the same number format.
    ''' </summary>
    Public Sub WriteXML(ByRef writer As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "HDPE_Material")
        writer.WriteStartElement("HDPE_Material")
        writer.WriteAttributeString("NAME", ID)
        writer.WriteElementString("Type", CStr([Type]))
        writer.WriteElementString("NAME", NAME)
        writer.WriteElementString("TAG", TAG)

        writer.WriteElementString("g", ReferenceValue)
        writer.WriteElementString("E24HOURS", E24HOURS)
        writer.WriteElementString("vLongTerm", vLongTerm)
        MaterialPoint.WriteXMLlist(writer, "HDPE_MaterialPointList", TemperaturePoints, "HDPE_MaterialPointList")
        TimePoint.WriteXMLlist(writer, "ElasticityVsTimeList", TimePoints, "ElasticityVsTimeList")
        writer.WriteEndElement()


    End Sub
    ''' <summary>
    ''' Replaces the caller's list through ByRef with materials built from each HDPE_Material child
    ''' and ignores other node names. Tags are restored from the XML rather than generated.
    ''' </summary>
    Public Shared Sub ReadXMLlist(ByRef Nodes As System.Xml.XmlNodeList, ByRef ml As List(Of Material))
        ml = New List(Of Material)
        For Each Node As Xml.XmlNode In Nodes
            Select Case Node.LocalName
                Case "HDPE_Material"
                    Dim m As New Material(False)
                    m.ReadXML(Node.ChildNodes)
                    ml.Add(m)
            End Select
        Next


    End Sub
    ''' <summary>
    ''' Children are matched by name in any order. Missing ones keep the constructor defaults, so
    ''' vLongTerm stays 0.1, and Integer.Parse or Double.Parse throws on text that is not a number.
    ''' </summary>
    Public Sub ReadXML(ByRef Nodes As System.Xml.XmlNodeList)
        For Each Node As Xml.XmlNode In Nodes
            Select Case Node.LocalName
                Case "Type"
                    [Type] = Integer.Parse(Node.InnerText)
                Case "NAME"
                    NAME = Node.InnerText
                Case "TAG"
                    TAG = Node.InnerText
                Case "g"
                    ReferenceValue = Double.Parse(Node.InnerText)
                Case "E24HOURS"
                    E24HOURS = Double.Parse(Node.InnerText)
                Case "vLongTerm"
                    vLongTerm = Double.Parse(Node.InnerText)
                Case "HDPE_MaterialPointList"
                    ' The parsed list replaces whatever points were there rather than adding to
                    ' them.
                    TemperaturePoints = MaterialPoint.ReadXMLlist(Node.ChildNodes)
                Case "ElasticityVsTimeList"
                    TimePoints = TimePoint.ReadXMLlist(Node.ChildNodes)
            End Select
        Next


    End Sub
    ''' <summary>
    ''' Returns Nothing for a missing or empty list and a copy of the only point when there is one.
    ''' At or beyond either end it returns a copy of that end point.
    ''' </summary>
    Public Function ReturnMaterialPointAtTemperature(ByRef tempdegre As Double) As MaterialPoint
        If TemperaturePoints Is Nothing Then
            Return Nothing
        ElseIf TemperaturePoints.Count = 0 Then
            Return Nothing
        ElseIf TemperaturePoints.Count = 1 Then
            Return TemperaturePoints(0).Clone
        ElseIf tempdegre <= TemperaturePoints(0).Temperature Then

            Return TemperaturePoints(0).Clone()

        End If

        Dim last As Integer = TemperaturePoints.Count - 1
        If tempdegre >= TemperaturePoints(last).Temperature Then
            Return TemperaturePoints(last).Clone()
        End If

        ' Takes the first point at or above the temperature and blends each property between it
        ' and the previous point. For example, with points at 0 and 100, a query of 40 uses
        ' indexes 0 and 1.
        For i = 1 To last
            If tempdegre <= TemperaturePoints(i).Temperature Then


                ' The result is a new point at the queried temperature, never one of the stored
                ' points.
                Dim M As New MaterialPoint With {.Temperature = tempdegre}
                M.BendingStrength = Find_VALinBetweenX(tempdegre, TemperaturePoints(i - 1).Temperature, TemperaturePoints(i).Temperature, TemperaturePoints(i - 1).BendingStrength, TemperaturePoints(i).BendingStrength)
                M.TensileStrength = Find_VALinBetweenX(tempdegre, TemperaturePoints(i - 1).Temperature, TemperaturePoints(i).Temperature, TemperaturePoints(i - 1).TensileStrength, TemperaturePoints(i).TensileStrength)
                M.ShearStrength = Find_VALinBetweenX(tempdegre, TemperaturePoints(i - 1).Temperature, TemperaturePoints(i).Temperature, TemperaturePoints(i - 1).ShearStrength, TemperaturePoints(i).ShearStrength)
                M.Modulus = Find_VALinBetweenX(tempdegre, TemperaturePoints(i - 1).Temperature, TemperaturePoints(i).Temperature, TemperaturePoints(i - 1).Modulus, TemperaturePoints(i).Modulus)

                Return M
            End If
        Next



        ' Reached only when no point from index 1 on is at or above the temperature, which the end
        ' check above rules out for an ascending list.
        Return Nothing

    End Function
    ''' <summary>
    ''' Divides the elasticity at nowTime by the elasticity at pastTime, for example 29000 / 58000 =
    ''' 0.5. Returns 0 when either lookup returns Nothing. A past elasticity of zero yields Infinity
    ''' or NaN by Double division.
    ''' </summary>
    Public Function GetChangeRatioFromEref(ByRef pastTime As Double, ByRef nowTime As Double) As Double
        Dim P1 As TimePoint = GetPointFromTime(pastTime)

        Dim P2 As TimePoint = GetPointFromTime(nowTime)


        If P1 Is Nothing Then
            Return 0
        ElseIf P2 Is Nothing Then
            Return 0
        Else
            Return P2.Elasticity / P1.Elasticity
        End If

    End Function
    ''' <summary>
    ''' Uses the same clamp-and-blend scheme as the temperature lookup, but the axis is each
    ''' Timestamp converted with ToOADate, so tint must be given in OLE Automation date days.
    ''' </summary>
    Public Function GetPointFromTime(ByRef tint As Double) As TimePoint
        If TimePoints Is Nothing Then
            Return Nothing
        ElseIf TimePoints.Count = 0 Then
            Return Nothing
        ElseIf TimePoints.Count = 1 Then
            Return TimePoints(0).Clone
        ElseIf tint <= TimePoints(0).Timestamp.ToOADate Then

            Return TimePoints(0).Clone()

        End If

        Dim last As Integer = TimePoints.Count - 1
        If tint >= TimePoints(last).Timestamp.ToOADate Then
            Return TimePoints(last).Clone()
        End If

        For i = 1 To last
            If tint <= TimePoints(i).Timestamp.ToOADate Then
                ' The blended point's Timestamp is rebuilt from tint with FromOADate.
                Dim P As New TimePoint With {.Timestamp = System.DateTime.FromOADate(tint)}
                P.Elasticity = Find_VALinBetweenX(tint, TimePoints(i - 1).Timestamp.ToOADate, TimePoints(i).Timestamp.ToOADate, TimePoints(i - 1).Elasticity, TimePoints(i).Elasticity)
                Return P
            End If
        Next

        Return Nothing


    End Function
End Class

''' <summary>
''' Assigning Nothing gives a value type its default, so Timestamp starts at DateTime.MinValue.
''' </summary>
Public Class TimePoint
    Public Timestamp As DateTime = Nothing
    Public Elasticity As Double
    Public Function Clone() As TimePoint
        Return New TimePoint With {.Timestamp = Timestamp, .Elasticity = Elasticity}
    End Function


    ''' <summary>
    ''' Builds 17 points that all start at DateTime.MinValue with zero elasticity, then sets only
    ''' indexes 0 to 3, 15 and 16; the others keep those defaults. Index 16 is offset from index 15,
    ''' which puts it 99 years past the base.
    ''' </summary>
    Public Shared Function GenereteTypicalTimeFrame(ByRef E0 As Double) As List(Of TimePoint)
        Dim ts As New List(Of TimePoint)
        For i = 0 To 16 Step 1
            ts.Add(New TimePoint)

        Next
        ts(1).Timestamp = ts(1).Timestamp.AddHours(90)
        ts(3).Timestamp = ts(3).Timestamp.AddHours(0)
        ts(2).Timestamp = ts(2).Timestamp.AddHours(80)
        ts(15).Timestamp = ts(15).Timestamp.AddYears(54)
        ts(16).Timestamp = ts(15).Timestamp.AddYears(45)

        ' Factors of E0: with E0 = 58000, index 1 gets 23200, index 2 gets 46400, index 3 gets
        ' 29000, index 15 gets 34800 and index 16 gets 29000.
        ts(0).Elasticity = E0
        ts(1).Elasticity = E0 * 0.4
        ts(3).Elasticity = E0 * 0.5
        ts(2).Elasticity = E0 * 0.8
        ts(15).Elasticity = E0 * 0.6
        ts(16).Elasticity = E0 * 0.5
        Return ts


    End Function

    ''' <summary>
    ''' Writes the GENNAME element with one ElasticityVsTime child per point, numbered from 0.
    ''' </summary>
    Public Shared Sub WriteXMLlist(ByRef writer As System.Xml.XmlWriter, ByRef ID As String, ByRef ml As List(Of TimePoint), Optional ByRef GENNAME As String = "ElasticityVsTimeList")
        writer.WriteStartElement(GENNAME)
        writer.WriteAttributeString("NAME", ID)
        Dim k As Integer = -1
        For Each m In ml
            k = k + 1
            m.WriteToXML(writer, k, "ElasticityVsTime")
        Next


        writer.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Writes the time under "T" as an OLE Automation date double and the elasticity under "E". If
    ''' converting the time throws, "T" is written as 0 so the element is still complete.
    ''' </summary>
    Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "ElasticityVsTime")
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString("NAME", ID)
        Try
            If IsNothing(Timestamp) Then
                Timestamp = Nothing
            End If
            Dim d As Double = Timestamp.ToOADate
            w.WriteElementString("T", d)
        Catch ex As Exception
            Dim d As Double = 0
            w.WriteElementString("T", d)
        End Try

        w.WriteElementString("E", Elasticity)
        w.WriteEndElement()

    End Sub
    Public Sub ReadXML(ByRef Nodes As System.Xml.XmlNodeList)

        For Each Node As Xml.XmlNode In Nodes
            Select Case Node.LocalName
                Case "T"
                    ' Implicit String-to-Double conversion under the current culture, so the text
                    ' must match how WriteToXML wrote it.
                    Dim d As Double = Node.InnerText
                    Timestamp = DateTime.FromOADate(d)

                Case "E"
                    Elasticity = Double.Parse(Node.InnerText)

            End Select
        Next


    End Sub
    ''' <summary>
    ''' Only ElasticityVsTime children become points, kept in document order.
    ''' </summary>
    Public Shared Function ReadXMLlist(ByRef Nodes As System.Xml.XmlNodeList) As List(Of TimePoint)
        Dim ml As New List(Of TimePoint)
        For Each Node As Xml.XmlNode In Nodes
            If Node.LocalName = "ElasticityVsTime" Then
                Dim m As New TimePoint
                m.ReadXML(Node.ChildNodes)
                ml.Add(m)
            End If
        Next

        Return ml

    End Function
End Class

''' <summary>
''' Strengths and modulus at one temperature, in whatever unit system the owning material was built
''' or converted in.
''' </summary>
Public Class MaterialPoint
    Public TensileStrength As Double
    Public BendingStrength As Double
    Public ShearStrength As Double
    Public Temperature As Double
    Public Modulus As Double

    Sub New()

    End Sub
    Public Function Clone() As MaterialPoint
        Return New MaterialPoint With {.TensileStrength = TensileStrength, .BendingStrength = BendingStrength, .ShearStrength = ShearStrength, .Temperature = Temperature, .Modulus = Modulus}

    End Function
    ''' <summary>
    ''' Scales in place, strengths by u.DensityFactor and modulus by u.E. Calling it twice applies
    ''' the factors twice.
    ''' </summary>
    Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion)
        TensileStrength *= u.DensityFactor
        BendingStrength *= u.DensityFactor
        ShearStrength *= u.DensityFactor
        Modulus *= u.E
    End Sub
    ''' <summary>
    ''' Writes the GENNAME element with one HDPE_MaterialPoint child per point, numbered from 0.
    ''' </summary>
    Public Shared Sub WriteXMLlist(ByRef writer As System.Xml.XmlWriter, ByRef ID As String, ByRef ml As List(Of MaterialPoint), Optional ByRef GENNAME As String = "HDPE_MaterialPointList")
        writer.WriteStartElement(GENNAME)
        writer.WriteAttributeString("NAME", ID)
        Dim k As Integer = -1
        For Each m In ml
            k = k + 1
            m.WriteXML(writer, k, "HDPE_MaterialPoint")
        Next


        writer.WriteEndElement()

    End Sub
    ''' <summary>
    ''' Ft is tensile, Fb bending, Fv shear and E modulus; ReadXML expects the same element names.
    ''' </summary>
    Public Sub WriteXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "HDPE_MaterialPoint")
        w.WriteStartElement(GENNAME)
        w.WriteAttributeString("NAME", ID)
        w.WriteElementString("Ft", TensileStrength)
        w.WriteElementString("Fb", BendingStrength)
        w.WriteElementString("Fv", ShearStrength)
        w.WriteElementString("Temperature", Temperature)
        w.WriteElementString("E", Modulus)

        w.WriteEndElement()

    End Sub
    Public Sub ReadXML(ByRef Nodes As System.Xml.XmlNodeList)

        For Each Node As Xml.XmlNode In Nodes
            Select Case Node.LocalName
                Case "Ft"
                    TensileStrength = Double.Parse(Node.InnerText)
                Case "Fb"
                    BendingStrength = Double.Parse(Node.InnerText)
                Case "Fv"
                    ShearStrength = Double.Parse(Node.InnerText)
                Case "Temperature"
                    Temperature = Double.Parse(Node.InnerText)
                Case "E"
                    Modulus = Double.Parse(Node.InnerText)
            End Select
        Next


    End Sub
    ''' <summary>
    ''' Keeps only HDPE_MaterialPoint children, in document order, which must be ascending
    ''' temperature for the temperature lookup to work.
    ''' </summary>
    Public Shared Function ReadXMLlist(ByRef Nodes As System.Xml.XmlNodeList) As List(Of MaterialPoint)
        Dim ml As New List(Of MaterialPoint)
        For Each Node As Xml.XmlNode In Nodes
            If Node.LocalName = "HDPE_MaterialPoint" Then
                Dim m As New MaterialPoint
                m.ReadXML(Node.ChildNodes)
                ml.Add(m)
            End If
        Next

        Return ml

    End Function


End Class
End Module
