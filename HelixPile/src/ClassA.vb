' Builds tab-separated text for a design section's summary table: the excavation shape, whether
' the excavation is tiered, support descriptions and staging, wall labels, and the boundary
' conditions of surface points. Each method reads the section's Walls, Supports2 and ProjectInfo
' and returns a string or a list of strings for the caller to place in rows.
' GenerateCoordinateDescriptions picks a boundary-condition label and, unless it reports N/A,
' appends the point listing that GenerateCoordinateConditionsAllPoints builds for the same stage.
Partial Module SummaryTableBuilder
Partial Public Class DesignSection
    Public IsConstrained As Boolean
    Public HasWater As Boolean
    ''' <summary>
    ''' Picks the shape text in ReturnExcavationShapeDecribe: 0 rectangular, 1 circular, 2
    ''' excavation width, 3 tiered.
    ''' </summary>
    Public ShapeType As Integer
    Public Depth2 As Double
    Public CurrentStage As Integer
    ''' <summary>
    ''' Cases 1 and 2 give the same row in both forms; in the short form, shapes 0 and 3 give an
    ''' empty string, so only shapes with a measured value produce text. Any other ShapeType falls
    ''' out of both Select blocks, and the function returns Nothing.
    ''' </summary>
    Public Function ReturnExcavationShapeDecribe(ByVal shortForm As Boolean) As String
        If shortForm Then
            Select Case ShapeType
                Case 0
                    Return ""
                Case 1
                    ' Depth2 is printed first, then the distance from the first right-surface
                    ' point of wall 0, stage 0, to ProjectInfo.Right, rounded to 2 places; for
                    ' example, Right 20 and X 12.3 give 7.7.
                    Return vbTab & vbTab & "Radius of Circular Shape:" & vbTab & vbTab & Depth2 & ProjectInfo.Panel & "" & Math.Round((ProjectInfo.Right - Walls(0).Stages(0).RightSurface(0).X), 2) & ProjectInfo.Panel
                Case 2
                    ' The wall's offset from ProjectInfo.Left is scaled by the factor from
                    ' BinaryResources before rounding to 2 places.
                    Return vbTab & vbTab & "Excavation Width" & vbTab & vbTab & Math.Round((Walls(0).MyWall.X - ProjectInfo.Left) * BinaryResources.GetDouble(Code11), 2) & vbTab & ProjectInfo.Panel
                Case 3
                    Return ""
            End Select
        Else
            Select Case ShapeType
                Case 0
                    Return vbTab & "Excavation Shape" & vbTab & vbTab & "Rectangular" & vbTab & vbTab
                Case 1
                    Return vbTab & vbTab & "Radius of Circular Shape:" & vbTab & vbTab & Depth2 & ProjectInfo.Panel & "" & Math.Round((ProjectInfo.Right - Walls(0).Stages(0).RightSurface(0).X), 2) & ProjectInfo.Panel
                Case 2
                    Return vbTab & vbTab & "Excavation Width" & vbTab & vbTab & Math.Round((Walls(0).MyWall.X - ProjectInfo.Left) * BinaryResources.GetDouble(Code11), 2) & vbTab & ProjectInfo.Panel
                Case 3
                    Return vbTab & "Excavation Shape" & vbTab & vbTab & "Tiered Excavation" & vbTab & vbTab
            End Select
        End If
    End Function

    ''' <summary>
    ''' Wall 0's final-stage excavation level is the reference; the result is False if there are no
    ''' walls or if that level is not below the top of wall 0.
    ''' </summary>
    Public Function IsTieredExcavation() As Boolean
        Dim NumberOfWalls As Integer = GetNumberOfWalls()
        If NumberOfWalls = 0 Then
            Return False
        End If

        Dim TopElevation As Double = Walls(0).MyWall.Top
        Dim NumberOfStages As Integer = GetNumberOfStages()
        Dim LastExcavationLevel As Double = GetExcavationLevel(0, NumberOfStages)

        If LastExcavationLevel >= TopElevation Then
            Return False
        End If

        Dim i As Integer
        For i = 1 To NumberOfWalls
            Try
                Dim TempExcavationLevel As Double = GetExcavationLevel(i, NumberOfStages)
                ' Levels are compared at 3 decimals, so -5.0001 against -5.0004 counts as equal,
                ' while -6 against -5 returns True at once.
                If Math.Round(TempExcavationLevel, 3) < Math.Round(LastExcavationLevel, 3) Then
                    Return True
                End If
            Catch ex As Exception

            End Try
        Next
        Return False
    End Function

    Public Function GetSupportMethodDescription() As List(Of String)
        Dim alpha As String
        Dim row As String
        Dim returnValue As New List(Of String)
        If Supports2.Count = 0 Then
            returnValue.Add(vbTab & vbTab & "No Structure Supported in Model" & vbTab & vbTab & vbTab & vbTab & vbTab)
            Return returnValue
        End If

        alpha = ""
        ' Only a non-empty Supports2 reaches this line, so every row gets the suffix.
        If Supports2.Count > 0 Then alpha = "s"

        For Each item In Supports2
            row = vbTab & vbTab & item.GetDescription(False) & alpha
            ' Rows are compared as whole strings, so supports with the same short description
            ' collapse into one row.
            If Not returnValue.Contains(row) Then
                returnValue.Add(row)
            End If
        Next
        Return returnValue
    End Function

    ''' <summary>
    ''' Walls using UseRT_Wall are labelled from TieRods.GeneralType 0–4 plus the wall height, and
    ''' unknown types give an empty string; other walls are delegated to RETURN_WallString, using
    ''' the model wall chosen through MyWall(i).MyWallIndex.
    ''' </summary>
    Public Function GetWallString(ByRef i As Integer, ByRef Model As CountryLookup.ProjectModel) As String
        Dim returnValue As String
        If Me.Walls(i).MyWall.UseRT_Wall Then
            Select Case Me.Walls(i).TieRods.GeneralType
                Case 0
                    returnValue = "Sheet-Pile Wall - H = " & Me.Walls(i).TieRods.WallHeight
                Case 1
                    returnValue = "Drilled Shaft - H = " & Me.Walls(i).TieRods.WallHeight
                Case 2
                    returnValue = "Soil-Mixed Wall - H = " & Me.Walls(i).TieRods.WallHeight
                Case 3
                    returnValue = "Diaphragm Wall - H = " & Me.Walls(i).TieRods.WallHeight
                Case 4
                    returnValue = "AZ Sheet-Pile Wall - H = " & Me.Walls(i).TieRods.WallHeight
                Case Else
                    returnValue = ""
            End Select
        Else
            returnValue = RETURN_WallString(Model.Walls(MyWall(i).MyWallIndex), "Wall ", ProjectInfo.UnitSystem, ProjectInfo, False, Me, 0, i, False, Model, Nothing)
        End If
        Return returnValue
    End Function

    ''' <summary>
    ''' Point numbers run on across walls: with walls 0 and 1 each having 3 left points and wall 1
    ''' having 2 right points, the output is Points 1–8. Each wall's left points come before its
    ''' groundwater line, and only the last wall's right surface is listed.
    ''' </summary>
    Public Function GenerateCoordinateConditionsAllPoints(ByRef ElementNumber As Integer) As String
        Dim returnValue As String = ""
        Dim tempint As Integer = 0
        Dim lastwall As Integer = GetNumberOfWalls()
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        ' The upper bound is inclusive, so GetNumberOfWalls is used as the highest wall index.
        For i = 0 To lastwall
            For k = 0 To Me.Walls(i).Stages(ElementNumber).LeftSurface.GetUpperBound(0)
                tempint += 1
                returnValue &= vbTab & vbTab & vbTab & vbTab & "Point " & tempint & vbTab & vbTab & vbTab & vbTab & "Vertical Displacement" &
        vbTab & vbTab & vbTab & vbTab & Math.Round(Me.Walls(i).Stages(ElementNumber).LeftSurface(k).X, 3) & ", " & Math.Round(Me.Walls(i).Stages(ElementNumber).LeftSurface(k).Y, 3) & vbTab & vbTab & vbTab & vbTab & vbCrLf
            Next
            returnValue &= vbTab & vbTab & vbTab & vbTab & "Wall " & i + 1 & " Constant Groundwater Table" & vbTab & vbTab & vbTab
        Next

        For j = 0 To Me.Walls(lastwall).Stages(ElementNumber).RightSurface.GetUpperBound(0)
            tempint += 1
            returnValue &= vbTab & vbTab & vbTab & vbTab & "Point " & tempint & vbTab & vbTab & vbTab & vbTab & "Vertical Displacement" &
vbTab & vbTab & vbTab & vbTab & Math.Round(Me.Walls(lastwall).Stages(ElementNumber).RightSurface(j).X, 3) & ", " & Math.Round(Me.Walls(lastwall).Stages(ElementNumber).RightSurface(j).Y, 3) & vbTab & vbTab & vbTab & vbTab & vbCrLf
        Next

        Return returnValue
    End Function

    ''' <summary>
    ''' Element is used as a stage index, so it must convert to an integer.
    ''' </summary>
    Public Function GenerateCoordinateDescriptions(ByRef Element As String, ByVal ConditionText As String) As String
        Dim cny As Integer = GetNumberOfWalls()
        Dim HasDisplacement As New List(Of Boolean)
        Dim Alphas As New List(Of Double)
        Dim alpha As Double = 0
        Dim subtotal As Double = 0
        Dim i As Integer

        For i = 0 To cny
            ' SingleStageSurfaceAlpha writes alpha through ByRef; True selects a wall's left side,
            ' and the extra call below, with False, adds the last wall's right side.
            HasDisplacement.Add(SoilSpringSetup.SingleStageSurfaceAlpha(alpha, Me.Walls(i).Stages(Element), True))
            Alphas.Add(alpha)
            subtotal += Math.Abs(alpha)
        Next

        HasDisplacement.Add(SoilSpringSetup.SingleStageSurfaceAlpha(alpha, Me.Walls(cny).Stages(Element), False))
        Alphas.Add(alpha)
        subtotal += Math.Abs(alpha)

        ' When the absolute alphas sum, at 3 decimals, to the BinaryResources value, the result is
        ' N/A and no points are listed.
        If Math.Round(subtotal, 3) = BinaryResources.GetDouble(8) Then
            Return ConditionText & vbTab & vbTab & "N/A"
        ElseIf HasDisplacement.Contains(False) Then
            Return ConditionText & vbTab & vbTab & "Fixed" & GenerateCoordinateConditionsAllPoints(Element)
        Else

            Return ConditionText & vbTab & vbTab & "Vertical Displacement" & GenerateCoordinateConditionsAllPoints(Element)
        End If
    End Function

    ''' <summary>
    ''' With no supports this returns Nothing rather than an empty list; supports whose first active
    ''' stage is negative are left out.
    ''' </summary>
    Public Function GenerateSupportDetailedStagingDescription() As List(Of String)
        If Supports2.Count = 0 Then Return Nothing
        Dim returnValue As New List(Of String)
        For Each item In Supports2
            Dim Firstactivestage As Integer = item.ReturnFirstActiveStage()
            If Firstactivestage >= 0 Then
                Dim tempstr As String = item.GetDescription(True) & vbTab & vbTab & " activated in stage " & Firstactivestage & item.ReturnDeactivatedAfterInteger(Firstactivestage)
                returnValue.Add(tempstr)
            End If
        Next
        Return returnValue
    End Function
End Class
End Module
