Imports DeepEx
Imports ChartFunctions

Public Class concreteCirc
    Inherits InelasticSection

    ''' <summary>
    ''' The ConfinedConcreteID patch and the UnconfinedConcreteID patch meet at (D - hc) / 3, and
    ''' the unconfined patch runs out to D / 3.
    ''' </summary>
    Public Overrides Sub inputConcreteCircular(ConfinedConcreteID, UnconfinedConcreteID, steelId, D, hc, numbars, bararea, Ec)
        Me.DiameterValue = D
        Me.Width = D
        Me.Height = D
        InputCirPatch(ConfinedConcreteID, 21, 21, 1, 1, 1, (D - hc) / 3)
        InputCirPatch(UnconfinedConcreteID, 21, 15, 1, 1, (D - hc) / 3, D / 3)
        ' With numbars 0, all the bar area goes into one fiber. With numbars 1, no steel is added.
        ' Any other count lays the bars in a circular layer at (D - hc) / 3.
        If numbars = 0 Then
            InputFiber(20, 20, bararea, steelId)
        ElseIf numbars <> 1 Then
            InputCirLayer(steelId, numbars, bararea, 1, 1, (D - hc) / 3, 0, 0)
        End If


        ' Both terms add to running totals, so a second call stacks on the first. Example: D = 12
        ' and Ec = 29000 add π·144/4 ≈ 113.1 to the value GJ returns and SectionRecorder prints.
        _momentOfInertia += Ec / 29000 * Math.PI * D ^ 2 / 4
        FlexuralRigidity += Ec * Math.PI * D ^ 4 / 64
    End Sub
    ''' <summary>
    ''' The torsional term that SectionRecorder writes as the section's -GJ.
    ''' </summary>
    Public Property GJ As Double
        Get
            Return _momentOfInertia
        End Get
        Set(value As Double)
            _momentOfInertia = value
        End Set
    End Property
    Public Overrides Sub SectionRecorder(id As Object)
        PrintSection(id, _momentOfInertia)
    End Sub
    Public Overrides Sub elementRecorder3D(id, nodei, nodej, geotrid)
        ' The fields are the element id, nodes i and j, the fixed integer 2, sectionid, and
        ' geotrid, which only the 3D form writes.
        PrintLine(1, "ele BeamColumnRC_3D " & id & " " & nodei & " " & nodej & " " & 2 & " " & sectionid & " " & geotrid)
    End Sub
    Public Overrides Sub elementRecorder(id, nodei, nodej)
        PrintLine(1, "ele BeamColumnRC2D " & id & " " & nodei & " " & nodej & " " & 2 & " " & sectionid)
    End Sub
End Class
