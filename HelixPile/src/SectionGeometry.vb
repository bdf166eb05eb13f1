''' <summary>
''' A line of points through the soil (a Rankine/trial line behind or below a wall) with the soil
''' values at each point and the stresses at each point per stage. The program's files use it as
''' SectionGeometry.RtLine (older ones as MOD_RT_Line.RT_Line); no file held the type, so it is
''' written from its callers: WallStressCalculator.Redim_RT_Line sizes every array, the XML writer
''' and the copy routine name them all.
''' </summary>
Module SectionGeometry

    Public Structure RtLine
        ''' <summary>Index of the last point: point arrays run 0 To np.</summary>
        Public np As Integer
        Public xp() As Double
        Public yp() As Double
        Public an() As Double
        Public xDir() As Integer
        Public yDir() As Integer
        Public IsAtBot() As Boolean
        Public IsKey() As Boolean
        Public EurI() As Double
        Public EurJ() As Double
        Public ci() As Double
        Public cj() As Double
        Public fri() As Double
        Public frj() As Double
        Public SoilType() As Integer
        Public gd() As Double
        Public gt() As Double
        Public Kx() As Double
        Public v() As Double
        ''' <summary>One value per stage.</summary>
        Public ecc() As Double
        ' Per point and stage: (point, stage).
        Public sy(,) As Double
        Public sxi(,) As Double
        Public sxj(,) As Double
        Public st(,) As Double
        Public sve(,) As Double
        Public svt(,) As Double
        Public sveb(,) As Double
        Public up(,) As Double
        Public uWave(,) As Double
        Public uFlow(,) As Double
        Public EQx(,) As Double
        Public EQy(,) As Double
        Public QLx(,) As Double
        Public QLy(,) As Double
        Public qx(,) As Double
        Public qy(,) As Double
    End Structure

End Module
