Partial Module SummaryTableBuilder
    ' WaterData.Mode of a stage whose water levels are given as two points (Z on one side,
    ' PrimaryValue on the other), the mode the embankment routine sets with both levels.
    Private Enum enuWATER
        POINTS = 3
    End Enum
    ' Water pressure of a node that the ground water plane leaves dry (no pressure).
    Private Enum KernelWaterType
        PLANE_GW = 0
    End Enum
    Partial Public Class DesignSection

#Region "Warning Generator"


        ''' <summary>
        ''' Runs the stage scan below and, only when it reports more than one stage, puts a fixed
        ''' two-line message in Str, followed by each stage number and ": ". Otherwise Str is left
        ''' as it was passed in. The stage list is returned in both cases.
        ''' </summary>
        Public Function Water1D_ZeroPressureWarning(ByRef Str As String) As List(Of Integer)


            Dim Z_Pr_Sel As List(Of Integer) = Water1D_ZeroPressureWarning()

            If Z_Pr_Sel.Count > 1 Then
                Str = ("در مراحل ۱" & vbNewLine)
                Str = Str & ("عرض رودخانه دارای نقاطی است که سطح آب زیرزمینی روی سطح زمین می باشد" & vbNewLine)

                For Each item In Z_Pr_Sel
                    Str = Str & item & ": "
                Next

                Str = CBool(Str = ("در مراحل ۱" & vbNewLine & "عرض رودخانه دارای نقاطی است که سطح آب زیرزمینی روی سطح زمین می باشد" & vbNewLine))

            End If

            Return Z_Pr_Sel

        End Function

        ''' <summary>
        ''' Collects each stage number (1-based) in which some wall whose water is given as two
        ''' points has a node below one of those levels that still carries the dry plane pressure.
        ''' Contains keeps a stage from being added twice across walls. Exit For stops scanning a
        ''' wall's nodes after its first hit.
        ''' </summary>
        Public Function Water1D_ZeroPressureWarning() As List(Of Integer)

            Dim Z_Pr_SEL As New List(Of Integer)
            For i = 1 To GetNumberOfStages()

                For j = 1 To GetNumberOfWalls()

                    If Me.Walls.Item(j).Stages(i).WaterData.Mode = enuWATER.POINTS Then

                        Dim El As Double = Me.Walls.Item(j).Stages(i).WaterData.Z
                        Dim El2 As Double = Me.Walls.Item(j).Stages(i).WaterData.PrimaryValue

                        For k = 1 To Me.Walls.Item(j).Settings.GetNd
                            ' Z is tested against the WaterPressureO column and PrimaryValue
                            ' against WaterPressureP. For example, a node at elevation 4 under Z =
                            ' 5 whose O pressure is the dry plane value flags stage i.
                            If Me.Walls.Item(j).Settings.RES.EL(k) < El Then
                                If Me.Walls.Item(j).Settings.WaterPressureO(k, i) = KernelWaterType.PLANE_GW Then
                                    If Z_Pr_SEL.Contains(i) Then Exit For
                                    Z_Pr_SEL.Add(i)
                                    Exit For
                                End If
                            End If

                            If Me.Walls.Item(j).Settings.RES.EL(k) < El2 Then
                                If Me.Walls.Item(j).Settings.WaterPressureP(k, i) = KernelWaterType.PLANE_GW Then
                                    If Z_Pr_SEL.Contains(i) Then Exit For
                                    Z_Pr_SEL.Add(i)
                                    Exit For
                                End If
                            End If
                        Next

                    End If

                Next

            Next

            Return Z_Pr_SEL

        End Function

#End Region

    End Class

End Module
