#Region "Imports"

Imports System.Math
Imports System.Drawing.Color

#End Region 'Imports


Partial Module SoilSpringSetup

#Region "FUNCIONES MASIVAS"


    ''' <summary>
    ''' Builds and draws the results summary table for one stage. It scans that stage's strut array
    ''' and keeps extremes, running sums and separate counts for each quantity, then does the same
    ''' for the single design-section strut record. A sum becomes an average only when its count is
    ''' above zero, and cells with nothing to show get "-". A 5-by-13 string grid is filled and
    ''' passed to GraphDrawing2.DrawTableGR at (x0, y0), and a spring-count note is drawn below it.
    ''' vStages must hold index 0 and index vCurStage, and stage vCurStage's strut array needs at
    ''' least as many entries as stage 0's.
    ''' </summary>
    Public Sub DRAW_StatisticalSummaryTableStage(ByVal vCurStage As Integer, ByRef g As Graphics, ByRef vStages As List(Of StageListHelpers.StageSettings), ByVal pExtensive As Boolean, ByVal vis As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByVal STAGE_LABEL As String, ByRef FE_DAM As SummaryTableBuilder.DesignSection, ByVal _Font As Drawing.Font, ByVal _fontBold As Drawing.Font)
        'Imprime la tabla resumen de envolventes máximas de resultados de KPIs, para una etapa en particular
        Dim Symbols_font As Font = New Font("Wingdings 3", 14, FontStyle.Regular)
        Dim Node_brush As SolidBrush = New SolidBrush(Black)
        ' NP is an upper bound, not a count: 10 struts give NP = 9, and every loop here runs 0 To
        ' NP.
        Dim NP As Integer = vStages(0).StrutArray.GetUpperBound(0)
        Dim Counter As Integer = 0
        Dim Nsprings As Integer = 0
        ' Springs are counted from stage 0's flags, not from vCurStage's, and only when the design
        ' section uses springs. Otherwise Nsprings stays 0 and no note text is built.
        If FE_DAM.UseSprings Then
            For i = 0 To NP
                If vStages(0).StrutArray(i).Id_Spring Then
                    Nsprings += 1
                End If
            Next i
        End If
        ' These minimums start at Double.MaxValue so that the first Min() simply takes the first
        ' value included. A factor that no strut feeds keeps that starting value.
        Dim FSslide_pas As Double = Double.MaxValue
        Dim FSslide_rot As Double = Double.MaxValue
        Dim FSslide_embed As Double = Double.MaxValue
        Dim FSsoil As Double = Double.MaxValue
        Dim FSslide_base As Double = Double.MaxValue
        Dim FSpas_dam As Double = Double.MaxValue
        Dim FSrot_dam As Double = Double.MaxValue
        Dim FSembed_dam As Double = Double.MaxValue
        Dim FSbase_dam As Double = Double.MaxValue
        Dim FSsoil_dam As Double = Double.MaxValue

        ' These extremes start at VB's default of 0. A running Max therefore never falls below 0
        ' and a running Min never rises above 0. For example, Mmax values 5 and 8 give Mden_max 8,
        ' but struts whose Mmin values are all positive leave Mden_min at 0.
        Dim Mden_max As Double
        Dim Mden_min As Double
        Dim u_e_max As Double
        Dim u_e As Double
        Dim u_nl As Double
        Dim V_max As Double

        ' Running sums for the averages column; each one is divided by its own count after the
        ' loop.
        Dim Mden_avg As Double
        Dim Mden_min_avg As Double
        Dim ue_max As Double
        Dim ue_min_avg As Double
        Dim V_avg As Double
        Dim u_nl_avg As Double
        Dim FSembed_avg As Double
        Dim FSpas_avg As Double
        Dim FSrot_avg As Double
        Dim FSbase_avg As Double
        Dim FSsoil_avg As Double

        Dim Mdam_max As Double
        Dim Mdam_min As Double
        Dim d As Double
        Dim u_e_base As Double
        Dim u_base As Double
        Dim V_dam As Double

        ' Each flag-gated quantity has its own counter because it is added only when the stage
        ' flag for it is on, so its count can differ from Counter. The ndam_ counters can reach at
        ' most 1 because they are fed only by the single StrutData record.
        Dim n_nl As Integer = 0
        Dim n_embed As Integer = 0
        Dim n_pas As Integer = 0
        Dim n_rot As Integer = 0
        Dim n_base As Integer = 0
        Dim n_soil As Integer = 0
        Dim Ndam As Integer = 0
        Dim ndam_nl As Integer = 0
        Dim ndam_embed As Integer = 0
        Dim ndam_pas As Integer = 0
        Dim ndam_rot As Integer = 0
        Dim ndam_base As Integer = 0
        Dim ndam_soil As Integer = 0


        'TABLA DE ENVOLVENTES
        Dim Data(4, 12) As String
        ' Gathers the extremes, sums and counts for the included struts of stage vCurStage.
        For i = 0 To NP
            ' When springs are in use, struts flagged as springs in this stage are left out of
            ' every extreme, sum and count. Without springs, every strut is included. Counter ends
            ' as the number of included struts.
            If Not FE_DAM.UseSprings OrElse Not vStages(vCurStage).StrutArray(i).Id_Spring Then
                Counter += 1
                Mden_max = Max(vStages(vCurStage).StrutArray(i).Mmax, Mden_max)
                Mden_min = Min(vStages(vCurStage).StrutArray(i).Mmin, Mden_min)
                u_e_max = Max(vStages(vCurStage).StrutArray(i).Dmax, u_e_max)
                u_e = Min(vStages(vCurStage).StrutArray(i).MinDisplacement, u_e)
                ' dmin_nl is read only when the stage plots u, so u_nl, u_nl_avg and n_nl stay 0
                ' otherwise.
                If vStages(vCurStage).Plot_u Then
                    u_nl = Max(vStages(vCurStage).StrutArray(i).dmin_nl, u_nl)
                End If
                V_max = Max(V_max, vStages(vCurStage).StrutArray(i).Vmax)
                If vStages(vCurStage).Use_FS_Embed Then
                    FSslide_embed = Min(FSslide_embed, vStages(vCurStage).StrutArray(i).EmbedFS)
                End If
                If vStages(vCurStage).Use_FS_PAS Then
                    FSslide_pas = Min(FSslide_pas, vStages(vCurStage).StrutArray(i).PassiveFS)
                End If
                If vStages(vCurStage).Use_FS_ROT Then
                    FSslide_rot = Min(FSslide_rot, vStages(vCurStage).StrutArray(i).RotationFS)
                End If
                ' Basal FS requires both Calculate_BasalFS and Include_BasalFS, and soil-nail FS
                ' requires both of its flags. The same flag pairs gate the sums and the
                ' design-section values, so the minimum, sum and count of each factor stay
                ' consistent.
                If vStages(vCurStage).Calculate_BasalFS And vStages(vCurStage).Include_BasalFS Then
                    FSslide_base = Min(FSslide_base, vStages(vCurStage).StrutArray(i).BasalFS)
                End If
                If vStages(vCurStage).Output_FS_SoilNail And vStages(vCurStage).Include_SoilNails Then
                    FSsoil = Min(FSsoil, vStages(vCurStage).StrutArray(i).FS_SoilNail)
                End If

                ' Despite its name, ue_max accumulates the sum of Dmax; it becomes the Dmax
                ' average once divided by Counter.
                ue_max += vStages(vCurStage).StrutArray(i).Dmax
                ue_min_avg += vStages(vCurStage).StrutArray(i).MinDisplacement
                Mden_avg += vStages(vCurStage).StrutArray(i).Mmax
                Mden_min_avg += vStages(vCurStage).StrutArray(i).Mmin
                V_avg += vStages(vCurStage).StrutArray(i).Vmax
                If vStages(vCurStage).Plot_u Then
                    u_nl_avg += vStages(vCurStage).StrutArray(i).dmin_nl
                    n_nl += 1
                End If
                If vStages(vCurStage).Use_FS_Embed Then
                    FSembed_avg += vStages(vCurStage).StrutArray(i).EmbedFS
                    n_embed += 1
                End If
                If vStages(vCurStage).Use_FS_PAS Then
                    FSpas_avg += vStages(vCurStage).StrutArray(i).PassiveFS
                    n_pas += 1
                End If
                If vStages(vCurStage).Use_FS_ROT Then
                    FSrot_avg += vStages(vCurStage).StrutArray(i).RotationFS
                    n_rot += 1
                End If
                If vStages(vCurStage).Calculate_BasalFS And vStages(vCurStage).Include_BasalFS Then
                    FSbase_avg += vStages(vCurStage).StrutArray(i).BasalFS
                    n_base += 1
                End If
                If vStages(vCurStage).Output_FS_SoilNail And vStages(vCurStage).Include_SoilNails Then
                    FSsoil_avg += vStages(vCurStage).StrutArray(i).FS_SoilNail
                    n_soil += 1
                End If
            End If
        Next
        ' The design-section record is handled once, not in a loop, so Ndam and every ndam_
        ' counter end at 0 or 1. Each max or min therefore compares one value against the starting
        ' 0 or Double.MaxValue. Unlike the strut loop, this check does not look at
        ' FE_DAM.UseSprings.
        If Not vStages(vCurStage).StrutData.Id_Spring Then
            Ndam += 1
            Mdam_max = Max(vStages(vCurStage).StrutData.Mmax, Mdam_max)
            Mdam_min = Min(vStages(vCurStage).StrutData.Mmin, Mdam_min)
            d = Max(vStages(vCurStage).StrutData.Dmax, d)
            u_e_base = Min(vStages(vCurStage).StrutData.MinDisplacement, u_e_base)
            If vStages(vCurStage).Plot_u Then
                ndam_nl += 1
                u_base = Max(vStages(vCurStage).StrutData.dmin_nl, u_base)
            End If
            V_dam = Max(V_dam, vStages(vCurStage).StrutData.Vmax)
            If vStages(vCurStage).Use_FS_Embed Then
                ndam_embed += 1
                FSembed_dam = Min(FSembed_dam, vStages(vCurStage).StrutData.EmbedFS)
            End If
            If vStages(vCurStage).Use_FS_PAS Then
                ndam_pas += 1
                FSpas_dam = Min(FSpas_dam, vStages(vCurStage).StrutData.PassiveFS)
            End If
            If vStages(vCurStage).Use_FS_ROT Then
                ndam_rot += 1
                FSrot_dam = Min(FSrot_dam, vStages(vCurStage).StrutData.RotationFS)
            End If
            If vStages(vCurStage).Calculate_BasalFS And vStages(vCurStage).Include_BasalFS Then
                FSbase_dam = Min(FSbase_dam, vStages(vCurStage).StrutData.BasalFS)
                ndam_base += 1
            End If
            If vStages(vCurStage).Output_FS_SoilNail And vStages(vCurStage).Include_SoilNails Then
                FSsoil_dam = Min(FSsoil_dam, vStages(vCurStage).StrutData.FS_SoilNail)
                ndam_soil += 1
            End If
        End If
        ' Averages are formed only when at least one strut was included, which avoids dividing by
        ' zero for a stage made entirely of springs. For example, Mmax values 10, 20 and 30 over
        ' three struts give Mden_avg = 60 / 3 = 20.
        If Counter > 0 Then
            Mden_avg /= Counter
            Mden_min_avg /= Counter
            ue_max /= Counter
            ue_min_avg /= Counter
            V_avg /= Counter
        End If
        ' Each flag-gated quantity is averaged over its own count. For example, EmbedFS values 1.2
        ' and 1.6 with n_embed = 2 give 1.4.
        If n_nl > 0 Then
            u_nl_avg /= n_nl
        End If
        If n_embed > 0 Then
            FSembed_avg /= n_embed
        End If
        If n_pas > 0 Then
            FSpas_avg /= n_pas
        End If
        If n_rot > 0 Then
            FSrot_avg /= n_rot
        End If
        If n_base > 0 Then
            FSbase_avg /= n_base
        End If
        If n_soil > 0 Then
            FSsoil_avg /= n_soil
        End If
        ' Data is indexed Data(column, row). Column 0 holds row labels, 1 a description, 2 the
        ' design-section values, 3 the strut averages and 4 the counts. Rows 0 and 1 are headers.
        Data(0, 0) = "m"
        Data(1, 0) = "Summary"
        Data(3, 0) = "u [m]"
        Data(2, 0) = "Mm [kN-m/m]"
        Data(4, 0) = "ϕ [°]"
        Data(0, 1) = "Envelope"
        Data(1, 1) = "min-max"
        Data(3, 1) = "max"
        ' The design-section heading shows the confidence level rounded to one decimal, so 95.04
        ' becomes "95% Conf".
        Data(2, 1) = "max" & vbCrLf & Round(FE_DAM.STAT_Confidence, 1) & "% Conf"
        Data(4, 1) = "max"
        Data(0, 3) = "Mas"
        Data(0, 2) = "Length"
        Data(0, 4) = "Vmax"
        Data(0, 5) = "Drucker-Prager"
        Data(0, 6) = "Impr-Criterion"
        Data(0, 7) = "Uncon-Criterion"
        Data(0, 8) = "FSHP"
        Data(0, 9) = "FSPAS"
        Data(0, 10) = "FSROT"
        Data(0, 11) = "FSbase"
        Data(0, 12) = "FSsoil"
        Data(1, 3) = FE_DAM.ProjectInfo.Name & "" & vbLf & FE_DAM.ProjectInfo.Author & FE_DAM.ProjectInfo.Author
        Data(1, 2) = FE_DAM.ProjectInfo.Name & "" & vbLf & FE_DAM.ProjectInfo.Author & FE_DAM.ProjectInfo.Author
        Data(1, 4) = FE_DAM.ProjectInfo.Name & vbLf & FE_DAM.ProjectInfo.Author
        Data(1, 5) = FE_DAM.ProjectInfo.Author
        Data(1, 6) = FE_DAM.ProjectInfo.Author
        Data(1, 7) = FE_DAM.ProjectInfo.Author
        Data(1, 8) = "min-max"
        Data(1, 9) = "min-max"
        Data(1, 10) = "min-max"
        Data(1, 11) = "min-max"
        Data(1, 12) = "min-max"
        ' Rounded Doubles are stored through implicit conversion to String, so the text follows
        ' the current culture's number format. Moments, shears and displacements keep three
        ' decimals; factors of safety keep two.
        If Counter > 0 Then
            Data(3, 3) = Round(Mden_avg, 3)
            Data(3, 2) = Round(Mden_min_avg, 3)
            Data(3, 4) = Round(V_avg, 3)
            Data(3, 5) = Round(ue_max, 3)
            Data(3, 6) = Round(ue_min_avg, 3)
        Else
            Data(3, 3) = "-"
            Data(3, 2) = "-"
            Data(3, 4) = "-"
            Data(3, 5) = "-"
            Data(3, 6) = "-"
        End If
        ' Any cell whose count is 0 shows "-" rather than a number left over from the starting
        ' value.
        If n_nl > 0 Then
            Data(3, 7) = Round(u_nl_avg, 3)
        Else
            Data(3, 7) = "-"
        End If

        If n_embed > 0 Then
            Data(3, 8) = Round(FSembed_avg, 2)
        Else
            Data(3, 8) = "-"
        End If
        If n_pas > 0 Then
            Data(3, 9) = Round(FSpas_avg, 2)
        Else
            Data(3, 9) = "-"
        End If
        If n_rot > 0 Then
            Data(3, 10) = Round(FSrot_avg, 2)
        Else
            Data(3, 10) = "-"
        End If
        If n_base > 0 Then
            Data(3, 11) = Round(FSbase_avg, 2)
        Else
            Data(3, 11) = "-"
        End If
        If n_soil > 0 Then
            Data(3, 12) = Round(FSsoil_avg, 2)
        Else
            Data(3, 12) = "-"
        End If
        ' Column 2 comes only from the design-section record. When Ndam = 0 because that record is
        ' flagged as a spring, rows 2 to 6 show "-".
        If Ndam > 0 Then
            Data(2, 3) = Round(Mdam_max, 3)
            Data(2, 2) = Round(Mdam_min, 3)
            Data(2, 4) = Round(V_dam, 3)
            Data(2, 5) = Round(d, 3)
            Data(2, 6) = Round(u_e_base, 3)
        Else
            Data(2, 3) = "-"
            Data(2, 2) = "-"
            Data(2, 4) = "-"
            Data(2, 5) = "-"
            Data(2, 6) = "-"
        End If
        If ndam_nl > 0 Then
            Data(2, 7) = Round(u_base, 3)
        Else
            Data(2, 7) = "-"
        End If

        If ndam_embed > 0 Then
            Data(2, 8) = Round(FSembed_dam, 2)
        Else
            Data(2, 8) = "-"
        End If
        If ndam_pas > 0 Then
            Data(2, 9) = Round(FSpas_dam, 2)
        Else
            Data(2, 9) = "-"
        End If
        If ndam_rot > 0 Then
            Data(2, 10) = Round(FSrot_dam, 2)
        Else
            Data(2, 10) = "-"
        End If
        If ndam_base > 0 Then
            Data(2, 11) = Round(FSbase_dam, 2)
        Else
            Data(2, 11) = "-"
        End If
        If ndam_soil > 0 Then
            Data(2, 12) = Round(FSsoil_dam, 2)
        Else
            Data(2, 12) = "-"
        End If
        ' Counts are stored as integers converted to text. Rows 2 to 6 share Counter because every
        ' included strut feeds them.
        Data(4, 3) = Counter
        Data(4, 2) = Counter
        Data(4, 4) = Counter
        Data(4, 5) = Counter
        Data(4, 6) = Counter
        Data(4, 7) = n_nl
        Data(4, 8) = n_embed
        Data(4, 9) = n_pas
        Data(4, 10) = n_rot
        Data(4, 11) = n_base
        Data(4, 12) = n_soil

        ' The stage index appears as given, so vCurStage 2 with the label "Dig" gives "ETAPA 2:
        ' Dig".
        Dim title As String = "ETAPA " & vCurStage & ": " & STAGE_LABEL
        GraphDrawing2.DrawTableGR(g, True, 3, 12, 1, x0, y0, Data, True, title, 10, 910, _Font, _fontBold, False)

        'Agrego cantidades muelles como anotación
        Dim txt_cantMuelles As String = ""
        ' The note is built only when springs exist. Nsprings is multiplied by 45 and divided by
        ' NP, so 4 springs with NP = 9 give Round(180 / 9, 1) = 20. With no springs, an empty
        ' string is drawn.
        If Nsprings > 0 Then
            txt_cantMuelles &= vbCrLf & vbCrLf
            txt_cantMuelles &= " (" & Round(Nsprings * 45 / NP, 1) & " % of the total)"
            txt_cantMuelles &= vbCrLf & vbCrLf
        End If

        ' The note is placed (4 + 1) * 42 + 76 = 286 pixels below y0, because
        ' Data.GetUpperBound(0) is the column bound 4.
        g.DrawString(txt_cantMuelles, Symbols_font, Node_brush, x0, y0 + (Data.GetUpperBound(0) + 1) * 42 + 76)

    End Sub


#End Region

End Module
