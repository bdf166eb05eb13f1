Imports System.Numerics
Imports DeepEx
Partial Public Class StoneColumnCirc
    Inherits InelasticSection
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The section is a circle of diameter D. The patch is centred at the origin with radius D over
    ''' the resource divisor.
    ''' </summary>
    Public Overrides Sub inputStoneCircular(ByVal stoneMatID As Integer, ByVal D As Double, ByVal Es As Double)

        DiameterValue = CSng(D)
        Width = CSng(D)
        Height = CSng(D)
        InputCirPatch(stoneMatID, NumericConstants.GetInt(21), NumericConstants.GetInt(21), 0, 0, 0, D / NumericConstants.GetDouble(11))
        ' Both stiffness fields accumulate by adding rather than assigning, so calling this
        ' routine twice counts the stone column twice.
        _momentOfInertia = _momentOfInertia + Es / NumericConstants.GetDouble(52) * (NumericConstants.GetDouble(10) * (D ^ NumericConstants.GetDouble(15)) / NumericConstants.GetDouble(244))
        FlexuralRigidity = FlexuralRigidity + Es * (NumericConstants.GetDouble(10) * (D ^ NumericConstants.GetDouble(15)) / NumericConstants.GetDouble(135))
    End Sub
    Public Overrides Sub SectionRecorder(ByVal id)
        PrintSection(id, _momentOfInertia)
    End Sub
    Public Overrides Sub elementRecorder3D(ByVal id, ByVal nodei, ByVal nodej, ByVal geotrid)
        ' Fields are tab-separated. The 2D recorder below leaves the geometry transform field
        ' empty and writes "5" after it.
        PrintLine(1, "Element" & vbTab & id & vbTab & nodei & vbTab & nodej & vbTab & NumericConstants.GetInt(3) & vbTab & sectionid & vbTab & geotrid)
    End Sub
    Public Overrides Sub elementRecorder(ByVal id, ByVal nodei, ByVal nodej)
        PrintLine(1, "Element" & vbTab & id & vbTab & nodei & vbTab & nodej & vbTab & NumericConstants.GetInt(3) & vbTab & sectionid & vbTab & vbTab & "5")
    End Sub
End Class
