''' <summary>
''' Keeps one retaining-wall model together: its wall, tie-rod data, ordered list of construction
''' stages, solver settings and groundwater. The methods edit stages by their index in Stages,
''' deep-copy the model, and write or read it as XML. Clone builds a new model and copies the wall,
''' tie rods, each stage and the groundwater into it. Each model is written as an RTM_WATT element,
''' and reading sends each child element to the matching part by its local name.
''' </summary>
Module StageHelpers
Public Class WallModel
    Public MyWall As New WallAnalysis.RetainingWall
    Public TieRods As New WallStressCalculator.WallData
    Public Stages As New List(Of StageListHelpers.StageSettings)
    Public Settings As New WallAnalysis.WallSolver
    Public GroundWater As FlowBoundaryHelpers.FlowSettings
    Public LoadTestIndex As Integer = -1
    ' Wall parameters the voice commands scale their default surcharges by (CalculationModule.6).
    ' No file sets ReferenceValue: it stays 0 until a caller gives it.
    Public Parameters As New WallParameters
    Public Class WallParameters
        Public ReferenceValue As Double
    End Class
    ' The wall's anchorage (tolerance) record, held by its retaining wall.
    Public ReadOnly Property Anchorage As UnitConversions.ProfilePoint
        Get
            Return MyWall.Anchorage
        End Get
    End Property
    ' The wall's own fill (the slurry of the trench check reads its unit weight). No file sets
    ' it: Gamma keeps the type's default until one does.
    Public Soil As New WallSoil
    Public Class WallSoil
        Public Gamma As Double
    End Class
    Sub AddStage()
        ' n is the index of the last stage, so with three stages the new one is named "Giai doan:
        ' 2".
        Dim n As Integer
        n = Stages.Count - 1
        Dim s0 As New StageListHelpers.StageSettings
        s0.Name = "Giai doan: " & n
        ' With no stages the method exits before adding anything, so it never creates the first
        ' stage.
        If n < 0 Then Exit Sub
        ' The new stage starts as a copy of the final stage's settings.
        Stages(n).Copy(s0, True, True, True, True)
        Stages.Add(s0)
    End Sub
    Sub DeleteStage(ByRef index As Integer)
        ' Refuses to delete when exactly one stage remains, so Stages keeps at least one stage; an
        ' index out of range makes RemoveAt throw.
        If Stages.Count - 1 = 0 Then Exit Sub
        Stages.RemoveAt(index)
    End Sub
    Sub CopyStage(ByRef source As Integer, ByRef target As Integer)
        ' Overwrites the target stage with the source stage's settings; both arguments are
        ' positions in Stages.
        Stages(source).Copy(Stages(target), True, True, True, True)
    End Sub

    Function Clone() As WallModel
        Dim result As New WallModel
        MyWall.Copy(result.MyWall, True)
        WallStressCalculator.Copy_RT_Wall(TieRods, result.TieRods)
        For Each i In Stages
            Dim n As New StageListHelpers.StageSettings
            i.Copy(n, True, True, True, True)
            result.Stages.Add(n)
        Next
        FlowBoundaryHelpers.CopyWater(GroundWater, result.GroundWater, True, False)
        Return result
    End Function

    Shared Sub WriteXMLlist(ByRef writer As Xml.XmlWriter, ByRef elementName As String, ByRef models As List(Of WallModel))
        writer.WriteStartElement(elementName)
        writer.WriteAttributeString("version", "2020.01.20")
        ' Starts at -1 so the first model written gets ID 0, the second ID 1, and so on.
        Dim i As Integer = -1
        For Each RTM As WallModel In models
            i += 1
            RTM.WriteToXML(writer, i)
        Next
        writer.WriteEndElement()
    End Sub

    Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
        w.WriteStartElement("RTM_WATT")
        w.WriteAttributeString("ID", ID)
        MyWall.WriteToXML(w, "MyWall")
        WriteGroundWaterToXML(w, GroundWater, "WaterData")
        ' The tie-rod element is written only when TieRods is set.
        If TieRods IsNot Nothing Then TieRods.WriteToXML(w, "RT_Wall")
        StageListHelpers.StageSettings.WriteXMLlist(w, "Stage_Props", Stages)
        w.WriteEndElement()
    End Sub
    Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef models As List(Of WallModel))
        ' Clearing first makes the list hold only what the XML contains; sibling elements other
        ' than RTM_WATT are skipped.
        models.Clear()
        For Each xn As Xml.XmlNode In nodes
            Select Case xn.LocalName
                Case "RTM_WATT"
                    Dim m As New WallModel
                    m.ReadXML(xn)
                    models.Add(m)
            End Select
        Next
    End Sub
    Sub ReadXML(ByRef node As Xml.XmlNode)
        ' Child elements may come in any order, and unknown names are ignored. A part with no
        ' element keeps the value the new model gave it.
        For Each xn As Xml.XmlNode In node
            Select Case xn.LocalName
                Case "MyWall"
                    MyWall.ReadXML(xn.ChildNodes)
                Case "WaterData"
                    ReadGroundWaterXML(xn.ChildNodes, GroundWater)
                Case "RT_Wall"
                    TieRods.ReadXML(xn)
                Case "Stage_Props"
                    StageListHelpers.StageSettings.ReadXMLlist(xn.ChildNodes, Stages)
            End Select
        Next
    End Sub
    ''' <summary>
    ''' Sets the same active and passive wall-friction flags on every stage.
    ''' </summary>
    Sub ApplyWallFrictionUse(ByRef useActive As Boolean, ByRef usePassive As Boolean)
        If Stages.Count = 0 Then Exit Sub
        For i As Integer = 0 To Stages.Count - 1
            Stages(i).UseWallFRA = useActive
            Stages(i).UseWallFRP = usePassive
        Next
    End Sub
    Function GetMaxExcavationHeight() As Double
        ' The result starts at 8, so it is never below 8. For example, flagged stages 5 and 12
        ' deep give 12, but a single flagged stage of 5 gives 8.
        GetMaxExcavationHeight = 8
        For Each stage As StageListHelpers.StageSettings In Stages
            ' Only stages with fa or fb set count toward the maximum.
            If stage.fa = True Or stage.fb = True Then GetMaxExcavationHeight = Math.Max(GetMaxExcavationHeight, stage.GetExcavationHeight)
        Next
    End Function
End Class

End Module
