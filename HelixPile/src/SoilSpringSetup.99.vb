Partial Module SoilSpringSetup
    ''' <summary>
    ''' Fills a 5 x 13 string grid and draws it as one table. First index 0 holds the labels, 2 the
    ''' design-layer extremes from each zone's StrutData, 3 the averages over StrutArray entries,
    ''' and 4 the entry counts. A note about excluded spring connections is drawn below the grid.
    ''' </summary>
    Public Sub DRAW_StatisticalSummaryTable(ByRef DXFGraphics As Graphics,
                                            ByRef Zones As List(Of StageListHelpers.StageSettings),
                                            ByVal IncludeSecante As Boolean,
                                            ByVal Font_Size_MAX As Integer,
                                            ByVal printX As Integer, ByVal printY As Integer,
                                            ByVal ANALYSIS_TITLE As String,
                                            ByRef Input As SummaryTableBuilder.DesignSection,
                                            ByVal Basefont_tb As Font, ByVal Headerfont_tb As Font)

        Dim Font_Num As New System.Drawing.Font("", 14, FontStyle.Regular)

        Dim TitleBrush As System.Drawing.SolidBrush = New SolidBrush(System.Drawing.Color.Black)

        Dim CountVal As Integer = 0
        Dim CountSpring As Integer = 0

        Dim k, j As Integer

        ' Both the spring count and the inner loop take their range from Zones(0). Zones must be
        ' non-empty, and every zone's StrutArray must reach at least this upper bound.
        Dim Total_Springs As Integer = Zones(0).StrutArray.GetUpperBound(0)

        ' Counts defined entries in zone 0 only. That count feeds only the closing note.
        If Input.UseSprings Then
            For k = 0 To Total_Springs
                If Zones(0).StrutArray(k).defined Then CountSpring += 1
            Next
        End If

        ' Start of the smallest-factor searches below (as the anchor tables start theirs).
        Dim maxVal As Double = 999999
        Dim FS_PAS_Tb As Double = maxVal
        Dim FS_Rot_Tb As Double = maxVal
        Dim FS_Embed_Tb As Double = maxVal
        Dim FR_tb As Double = maxVal
        Dim Fb_tb As Double = maxVal

        Dim FS_PAS_Design As Double = maxVal
        Dim FS_Rot_Design As Double = maxVal
        Dim Fs_Embed_Design As Double = maxVal
        Dim Fb_Design As Double = maxVal
        Dim FR_Design As Double = maxVal

        ' The max/min searches start at 0, not at the first value. For example, Mmin values of 2
        ' and 5 leave MaxMmin_tb at 0, and Mmax values that are all negative leave a max of 0.
        Dim MaxMmax_tb As Double = 0.0
        Dim MaxMmin_tb As Double = 0.0
        Dim MaxDis_tb As Double = 0.0
        Dim MinDis_tb As Double = 0.0
        Dim MaxSec_tb As Double = 0.0
        Dim MaxShear_tb As Double = 0.0

        Dim MaxMmax As Double = 0.0
        Dim MaxMmin As Double = 0.0
        Dim MaxDis As Double = 0.0
        Dim MinDis As Double = 0.0
        Dim MaxShear As Double = 0.0
        Dim SecForce As Double = 0.0
        Dim FSEmbed As Double = 0.0
        Dim FS As Double = 0.0
        Dim Fmin As Double = 0.0
        Dim FBasal As Double = 0.0
        Dim FR As Double = 0.0

        Dim Mmax_tb As Double = 0.0
        Dim Mmin_tb As Double = 0.0
        Dim Dis_Design As Double = 0.0
        Dim MinDis_Design As Double = 0.0
        Dim Sec_Design As Double = 0.0
        Dim Shear_Design As Double = 0.0

        Dim Number As Integer = 0

        Dim Count_Sec As Integer = 0
        Dim Count_Ff As Integer = 0
        Dim Count_Fmin As Integer = 0
        Dim Count_FR As Integer = 0
        Dim Count_Fb As Integer = 0
        Dim CountDesign As Integer = 0

        Dim Count_Sec_B As Integer = 0
        Dim CountDesign_B As Integer = 0
        Dim Count_Ff_B As Integer = 0
        Dim Count_Fmin_B As Integer = 0
        Dim Count_FR_B As Integer = 0
        Dim Count_Fb_B As Integer = 0

        Dim FS_Column_Names(4, 12) As String
        '--------------------------------------------------------------------------------

        For j = 0 To (Zones.Count - 1)
            For k = 0 To Total_Springs
                ' With springs enabled, defined entries (spring connections) are skipped. With
                ' springs disabled, every entry counts. Number is the divisor for the force and
                ' displacement averages.
                If Not Input.UseSprings OrElse Not Zones(j).StrutArray(k).defined Then

                    Number = Number + 1

                    MaxMmax_tb = Math.Max(Zones(j).StrutArray(k).Mmax, MaxMmax_tb)
                    MaxMmin_tb = Math.Min(Zones(j).StrutArray(k).Mmin, MaxMmin_tb)
                    MaxDis_tb = Math.Max(Zones(j).StrutArray(k).Dmax, MaxDis_tb)
                    MinDis_tb = Math.Min(Zones(j).StrutArray(k).MinDisplacement, MinDis_tb)
                    If Zones(j).Use_SecantForce Then MaxSec_tb = Math.Max(Zones(j).StrutArray(k).SecantForce, MaxSec_tb)
                    MaxShear_tb = Math.Max(MaxShear_tb, Zones(j).StrutArray(k).Vmax)
                    If Zones(j).Use_FS_Embed Then FS_Embed_Tb = Math.Min(FS_Embed_Tb, Zones(j).StrutArray(k).EmbedFS)
                    If Zones(j).Use_FS_PAS Then FS_PAS_Tb = Math.Min(FS_PAS_Tb, Zones(j).StrutArray(k).PassiveFS)
                    If Zones(j).Use_FS_ROT Then FS_Rot_Tb = Math.Min(FS_Rot_Tb, Zones(j).StrutArray(k).RotationFS)
                    If Zones(j).Calculate_BasalFS And Zones(j).IsDefined_Fs_PAS Then Fb_tb = Math.Min(Fb_tb, Zones(j).StrutArray(k).FBasal)
                    If Zones(j).IsDefined_Fs_ROT And Zones(j).IsDefined_FS_R Then FR_tb = Math.Min(FR_tb, Zones(j).StrutArray(k).FR)

                    ' Running sums that become the averages in the third grid group.
                    MaxDis += Zones(j).StrutArray(k).Dmax
                    MinDis += Zones(j).StrutArray(k).MinDisplacement
                    MaxMmax += Zones(j).StrutArray(k).Mmax
                    MaxMmin += Zones(j).StrutArray(k).Mmin
                    MaxShear += Zones(j).StrutArray(k).Vmax

                    ' Each safety factor has its own counter, because only zones with that factor
                    ' enabled contribute to its sum.
                    If Zones(j).Use_SecantForce Then
                        SecForce += Zones(j).StrutArray(k).SecantForce
                        Count_Sec += 1
                    End If

                    If Zones(j).Use_FS_Embed Then
                        FSEmbed += Zones(j).StrutArray(k).EmbedFS
                        CountDesign += 1
                    End If

                    If Zones(j).Use_FS_PAS Then
                        FS += Zones(j).StrutArray(k).PassiveFS
                        Count_Ff += 1
                    End If

                    If Zones(j).Use_FS_ROT Then
                        Fmin += Zones(j).StrutArray(k).RotationFS
                        Count_Fmin += 1
                    End If

                    ' Basal needs Calculate_BasalFS and IsDefined_Fs_PAS. F_R needs
                    ' IsDefined_Fs_ROT and IsDefined_FS_R. The design-layer block applies the same
                    ' pairs.
                    If Zones(j).Calculate_BasalFS And Zones(j).IsDefined_Fs_PAS Then
                        FBasal += Zones(j).StrutArray(k).FBasal
                        Count_Fb += 1
                    End If

                    If Zones(j).IsDefined_Fs_ROT And Zones(j).IsDefined_FS_R Then
                        FR += Zones(j).StrutArray(k).FR
                        Count_FR += 1
                    End If

                End If
            Next
            '-----------for Design Layer------------------------//
            If Not Zones(j).StrutData.defined Then

                CountVal += 1

                Mmax_tb = Math.Max(Zones(j).StrutData.Mmax, Mmax_tb)
                Mmin_tb = Math.Min(Zones(j).StrutData.Mmin, Mmin_tb)

                Dis_Design = Math.Max(Zones(j).StrutData.Dmax, Dis_Design)
                MinDis_Design = Math.Min(Zones(j).StrutData.MinDisplacement, MinDis_Design)

                If Zones(j).Use_SecantForce Then
                    Count_Sec_B += 1
                    Sec_Design = Math.Max(Zones(j).StrutData.SecantForce, Sec_Design)
                End If

                Shear_Design = Math.Max(Shear_Design, Zones(j).StrutData.Vmax)

                If Zones(j).Use_FS_Embed Then
                    CountDesign_B += 1
                    Fs_Embed_Design = Math.Min(Fs_Embed_Design, Zones(j).StrutData.EmbedFS)
                End If

                If Zones(j).Use_FS_PAS Then
                    Count_Ff_B += 1
                    FS_PAS_Design = Math.Min(FS_PAS_Design, Zones(j).StrutData.PassiveFS)
                End If

                If Zones(j).Use_FS_ROT Then
                    Count_Fmin_B += 1
                    FS_Rot_Design = Math.Min(FS_Rot_Design, Zones(j).StrutData.RotationFS)
                End If

                If Zones(j).Calculate_BasalFS And Zones(j).IsDefined_Fs_PAS Then
                    Fb_Design = Math.Min(Fb_Design, Zones(j).StrutData.FBasal)

                    Count_Fb_B += 1
                End If

                If Zones(j).IsDefined_Fs_ROT And Zones(j).IsDefined_FS_R Then
                    FR_Design = Math.Min(FR_Design, Zones(j).StrutData.FR)
                    Count_FR_B += 1
                End If

            End If

        Next
        '--------------------------------------------------------------------------------
        If Number > 0 Then
            ' Averages are taken only over contributing entries, and each division is skipped on a
            ' zero count. For example, Mmax values 2, 4 and 6 give Number = 3 and an average of 4.
            MaxMmax = MaxMmax / Number : MaxMmin = MaxMmin / Number
            MaxDis = MaxDis / Number : MinDis = MinDis / Number
            MaxShear = MaxShear / Number
        End If
        If Count_Sec > 0 Then SecForce /= Count_Sec
        If CountDesign > 0 Then FSEmbed /= CountDesign
        If Count_Ff > 0 Then FS /= Count_Ff
        If Count_Fmin > 0 Then Fmin /= Count_Fmin
        If Count_Fb > 0 Then FBasal /= Count_Fb
        If Count_FR > 0 Then FR /= Count_FR

        FS_Column_Names(0, 0) = "Layer"
        FS_Column_Names(1, 0) = ""
        FS_Column_Names(3, 0) = ""
        FS_Column_Names(2, 0) = ""
        FS_Column_Names(4, 0) = "Number"
        FS_Column_Names(0, 1) = "Soil"
        FS_Column_Names(1, 1) = ""
        FS_Column_Names(3, 1) = ""
        ' The confidence value is rounded to one decimal, so 95.04 becomes "95".
        FS_Column_Names(2, 1) = "" & CStr(Math.Round(Input.STAT_Confidence, 1)) & ""
        FS_Column_Names(4, 1) = ""
        FS_Column_Names(0, 3) = "s+"
        FS_Column_Names(0, 2) = "S-"
        FS_Column_Names(0, 4) = "V Max"
        FS_Column_Names(0, 5) = "Max Disp"
        FS_Column_Names(0, 6) = ""
        FS_Column_Names(0, 7) = "Sec Force"
        FS_Column_Names(0, 8) = "FS Embe"
        FS_Column_Names(0, 9) = "FS On φ"
        FS_Column_Names(0, 10) = "FS_Rot"
        FS_Column_Names(0, 11) = "FS Bas"
        FS_Column_Names(0, 12) = "F_R"

        '----------------------------------------------------------------------

        Select Case Font_Size_MAX
            ' Both recognised font sizes blank the same cells. Any other size leaves them Nothing.
            Case 0
                FS_Column_Names(1, 3) = ""
                FS_Column_Names(1, 2) = ""
                FS_Column_Names(1, 4) = ""
                FS_Column_Names(1, 5) = ""
                FS_Column_Names(1, 6) = ""
                FS_Column_Names(1, 7) = ""
                FS_Column_Names(1, 8) = ""
                FS_Column_Names(1, 9) = ""
                FS_Column_Names(1, 10) = ""
            Case 3
                FS_Column_Names(1, 3) = ""
                FS_Column_Names(1, 2) = ""
                FS_Column_Names(1, 4) = ""
                FS_Column_Names(1, 5) = ""
                FS_Column_Names(1, 6) = ""
                FS_Column_Names(1, 7) = ""
                FS_Column_Names(1, 8) = ""
                FS_Column_Names(1, 9) = ""
                FS_Column_Names(1, 10) = ""
        End Select
        FS_Column_Names(1, 11) = ""
        FS_Column_Names(1, 12) = ""

        ' Empty groups show "---" instead of a number. Forces, shears and displacements are
        ' rounded to 3 decimals, safety factors to 2.
        If Number > 0 Then
            FS_Column_Names(3, 3) = CStr(Math.Round(MaxMmax, 3))
            FS_Column_Names(3, 2) = CStr(Math.Round(MaxMmin, 3))
            FS_Column_Names(3, 4) = CStr(Math.Round(MaxShear, 3))
            FS_Column_Names(3, 5) = CStr(Math.Round(MaxDis, 3))
            FS_Column_Names(3, 6) = CStr(Math.Round(MinDis, 3))
        Else
            FS_Column_Names(3, 3) = "---"
            FS_Column_Names(3, 2) = "---"
            FS_Column_Names(3, 4) = "---"
            FS_Column_Names(3, 5) = "---"
            FS_Column_Names(3, 6) = "---"
        End If
        If Count_Sec > 0 Then
            FS_Column_Names(3, 7) = CStr(Math.Round(SecForce, 3))
        Else
            FS_Column_Names(3, 7) = "---"
        End If
        If CountDesign > 0 Then
            FS_Column_Names(3, 8) = CStr(Math.Round(FSEmbed, 2))
        Else
            FS_Column_Names(3, 8) = "---"
        End If
        If Count_Ff > 0 Then
            FS_Column_Names(3, 9) = CStr(Math.Round(FS, 2))
        Else
            FS_Column_Names(3, 9) = "---"
        End If
        If Count_Fmin > 0 Then
            FS_Column_Names(3, 10) = CStr(Math.Round(Fmin, 2))
        Else
            FS_Column_Names(3, 10) = "---"
        End If
        If Count_Fb > 0 Then
            FS_Column_Names(3, 11) = CStr(Math.Round(FBasal, 2))
        Else
            FS_Column_Names(3, 11) = "---"
        End If
        If Count_FR > 0 Then
            FS_Column_Names(3, 12) = CStr(Math.Round(FR, 2))
        Else
            FS_Column_Names(3, 12) = "---"
        End If

        ' The first five design cells depend on CountVal. Each safety-factor cell checks its own
        ' _B counter, because a zone may be counted without that factor enabled.
        If CountVal > 0 Then
            FS_Column_Names(2, 3) = CStr(Math.Round(Mmax_tb, 3))
            FS_Column_Names(2, 2) = CStr(Math.Round(Mmin_tb, 3))
            FS_Column_Names(2, 4) = CStr(Math.Round(Shear_Design, 3))
            FS_Column_Names(2, 5) = CStr(Math.Round(Dis_Design, 3))
            FS_Column_Names(2, 6) = CStr(Math.Round(MinDis_Design, 3))
        Else
            FS_Column_Names(2, 3) = "---"
            FS_Column_Names(2, 2) = "---"
            FS_Column_Names(2, 4) = "---"
            FS_Column_Names(2, 5) = "---"
            FS_Column_Names(2, 6) = "---"
        End If
        If Count_Sec_B > 0 Then
            FS_Column_Names(2, 7) = CStr(Math.Round(Sec_Design, 3))
        Else
            FS_Column_Names(2, 7) = "---"
        End If
        If CountDesign_B > 0 Then
            FS_Column_Names(2, 8) = CStr(Math.Round(Fs_Embed_Design, 2))
        Else
            FS_Column_Names(2, 8) = "---"
        End If
        If Count_Ff_B > 0 Then
            FS_Column_Names(2, 9) = CStr(Math.Round(FS_PAS_Design, 2))
        Else
            FS_Column_Names(2, 9) = "---"
        End If
        If Count_Fmin_B > 0 Then
            FS_Column_Names(2, 10) = CStr(Math.Round(FS_Rot_Design, 2))
        Else
            FS_Column_Names(2, 10) = "---"
        End If
        If Count_Fb_B > 0 Then
            FS_Column_Names(2, 11) = CStr(Math.Round(Fb_Design, 2))
        Else
            FS_Column_Names(2, 11) = "---"
        End If
        If Count_FR_B > 0 Then
            FS_Column_Names(2, 12) = CStr(Math.Round(FR_Design, 2))
        Else
            FS_Column_Names(2, 12) = "---"
        End If

        ' The force and displacement cells all report Number. Each safety factor reports its own
        ' counter, so counts can differ across the table.
        FS_Column_Names(4, 3) = CStr(Number)
        FS_Column_Names(4, 2) = CStr(Number)
        FS_Column_Names(4, 4) = CStr(Number)
        FS_Column_Names(4, 5) = CStr(Number)
        FS_Column_Names(4, 6) = CStr(Number)
        FS_Column_Names(4, 7) = CStr(Count_Sec)
        FS_Column_Names(4, 8) = CStr(CountDesign)
        FS_Column_Names(4, 9) = CStr(Count_Ff)
        FS_Column_Names(4, 10) = CStr(Count_Fmin)
        FS_Column_Names(4, 11) = CStr(Count_Fb)
        FS_Column_Names(4, 12) = CStr(Count_FR)

        '----------------------------------------------------------------------

        Dim HeaderTB As String = "Summary of sectional analysis for " & ANALYSIS_TITLE

        '------------------------------

        GraphDrawing2.DrawTableGR(DXFGraphics, True, 3, 10, 1, printX,
                    printY, FS_Column_Names, True, HeaderTB, 10, 1000, Basefont_tb, Headerfont_tb, False)

        '---------------------------------------------------

        Dim Note As String = ""
        ' The note appears only when spring connections were excluded. The figure is CountSpring
        ' scaled by BinaryResources.GetInt(45) over Total_Springs, rounded to one decimal.
        If CountSpring > 0 Then
            Note = Note & "Note:"
            Note = Note & "Statistical Summary excluding the total results for " & CStr(Math.Round(CountSpring * BinaryResources.GetInt(45) / Total_Springs, 1)) & "(*)"
            Note = Note & " spring-connection(s)."
        End If

        ' The note is drawn even when empty. Its y offset is (4 + 1) * 40 + 76 = 276 below printY.
        DXFGraphics.DrawString(Note, Font_Num, TitleBrush, printX, printY + (FS_Column_Names.GetUpperBound(0) + 1) * 40 + 76)

    End Sub
End Module
