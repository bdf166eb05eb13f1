Imports System.Math

Partial Module SummaryTableBuilder

#Region "Preparation Functions"


#End Region

    'Wall---------------------------------------------------------------------------------------------------
#Region "Wall Related Functions"

    ''' <summary>
    ''' 生成墙的摩擦角
    ''' </summary>
    Public Sub GenerateWallStringWallFriction(ByRef SWall As WallAnalysis.RetainingWall, ByRef WallString As String, ByRef IsActive As Boolean,
                                              ByRef WallStringDelta As String)
        ' DFrictionType picks one of three text forms; any other value leaves WallString as the
        ' caller passed it, since it is ByRef and not reset here.
        Select Case SWall.DFrictionType
            Case 0
                WallString = TextDecoder.Decode("", 59606) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 60982)
            Case 1
                ' Type 1 embeds DFRP rounded to three decimals, e.g. 0.66667 becomes 0.667,
                ' followed by the ConfigTextTwo text.
                WallString = TextDecoder.Decode("", 59606) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59721) & Math.Round(SWall.DFRP, 3) & TextDecoder.Decode("", 63006) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59015)
            Case 2
                ' Type 2 embeds DFR instead, rounded the same way but without the ConfigTextTwo
                ' part.
                WallString = TextDecoder.Decode("", 59606) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59721) & Math.Round(SWall.DFR, 3) & TextDecoder.Decode("", 58353)
        End Select
        ' The separate delta text is built only when IsActive is set and the option is enabled;
        ' otherwise WallStringDelta keeps its incoming value.
        If SWall.OptUseDifferentActiveDelta = True And IsActive = True Then
            Select Case SWall.DFrictionType
                Case 0
                    WallStringDelta = TextDecoder.Decode("", 59606) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 58527)
                Case 1
                    ' Mirrors the type 1 branch above but uses DFR_AP in place of DFRP.
                    WallStringDelta = TextDecoder.Decode("", 59606) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59042) & Math.Round(SWall.DFR_AP, 3) & TextDecoder.Decode("", 63006) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59015)
                Case 2
                    ' Mirrors type 2 using DFR_A in place of DFR.
                    WallStringDelta = TextDecoder.Decode("", 59606) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 59042) & Math.Round(SWall.DFR_A, 3) & TextDecoder.Decode("", 57791)
            End Select
        End If
    End Sub

#End Region

End Module
