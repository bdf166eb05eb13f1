Partial Module SlopeStability2


    Partial Public Class SlopeAnalysis
        ''' <summary>
        ''' Chooses the factor for a uniform area surcharge from the variable or permanent code
        ''' values. A combination setting can override the choice; otherwise the surcharge's first X
        ''' is compared with AbscissaSoilSurcharge. The result is optionally divided by
        ''' MaterialFactor, and the trace is appended to Zq.
        ''' </summary>
        Public Function LoadFactorSlope_UniformAreaSurcharge(ByRef CorrelationParam As Integer, ByRef DesignParameter As UniformSurchargeTools.UniformSurcharge, ByRef LoadParameterIndex As Integer,
                                                             ByRef SF As SummaryTableBuilder.DesignSection, ByRef UseCorrelation As Boolean, ByRef ZSoil As SoilCodeDefaults.SoilCodeSet,
                                                             ByRef ZSoilIndex As Integer, ByRef Zq As String, ByRef SideIndex As Integer, ByRef UseMaterialFactor As Boolean,
                                                             ByRef MaterialFactor As Double, ByRef AbscissaSoilSurcharge As Double) As Double

            Dim SolText As String = ""
            Dim LoadFactorIndex As Double = 1.0
            Dim k As Integer = -1
            Dim fav As Double = 1.0
            Dim Zp As Double = 1.0
            Dim ub As Double
            Dim Surcharge As String
            ' Clamps the stage index to the last index of IsActive before Z and LoadValues are
            ' read, so a parameter past the stored stages reuses the last one.
            Dim K2 As Integer = Math.Min(CorrelationParam, DesignParameter.IsActive.GetUpperBound(0))
            If DesignParameter.IsPerm = True Then
                Surcharge = ""
            Else
                Surcharge = ""
            End If

            SolText += ".  " & vbNewLine

            SolText += "" & CorrelationParam &
                       "" & LoadParameterIndex &
                       "" & Math.Round(DesignParameter.Z(K2), 2) &
                       "" & Math.Round(DesignParameter.LoadValues(K2), 2) & ".  " & vbNewLine

            ' Non-permanent surcharges use F_LV and F_LVfavor, and permanent ones use F_LP and
            ' F_LPfavor. Without correlation both candidates stay 1.0.
            If UseCorrelation = True Then
                If DesignParameter.IsPerm = False Then
                    LoadFactorIndex = ZSoil.Cases(ZSoilIndex).F_LV
                    fav = ZSoil.Cases(ZSoilIndex).F_LVfavor
                Else
                    LoadFactorIndex = ZSoil.Cases(ZSoilIndex).F_LP
                    fav = ZSoil.Cases(ZSoilIndex).F_LPfavor
                End If
            Else
                LoadFactorIndex = 1.0
            End If

            Zp = LoadFactorIndex
            Dim gF As Double
            If SF.UseLoadCombination = True _
            And SF.LoadCombinationIndex >= 0 Then
                Try
                    Dim NLimiteSupLoadCombinations As Integer = FootingLoadFactors.LoadCombinations.GetUpperBound(0)
                    k = SF.LoadCombinationIndex
                    ' An index past the last combination jumps to the side test, which is the same
                    ' place the Select's fall-through reaches.
                    If k > NLimiteSupLoadCombinations Then
                        SolText += "" & SF.LoadCombinationIndex & "" & NLimiteSupLoadCombinations & ".  " & vbNewLine
                        SolText += "<br>"
                        GoTo LoadSettingComplete
                    Else
                        ' A value of -1 gives GetDouble(8), 0 gives the main factor and 1 gives
                        ' fav, and each of these skips the side test. A value of 2, or any other
                        ' value, continues to the side test.
                        Select Case FootingLoadFactors.LoadCombinations(k).AreaLoads(LoadParameterIndex).Factor
                            Case -1
                                Zp = BinaryResources.GetDouble(8)
                                SolText += "" & "Load Combination set to " & k & " : automatic exclusion from design for this load!<br>"
                                GoTo LoadFactorSelected
                            Case 0
                                Zp = LoadFactorIndex
                                SolText += "The value of the " & Surcharge & " parameter is taken for this load by the Load Combination (" & k & ")    Zp = " & Zp & ".  " & vbNewLine
                                GoTo LoadFactorSelected
                            Case 1
                                Zp = fav
                                SolText += "The lower bound value of the " & Surcharge & " parameter is taken for this load by the Load Combination (" & k & ")    Zp = " & Zp & ".  " & vbNewLine
                                GoTo LoadFactorSelected
                            Case 2
                                SolText += "" & "The Load Combination (" & k & ") is defined as mean value by user<br>"
                        End Select
                    End If
                Catch ex As Exception
                    SolText += "" & SF.LoadCombinationIndex & "" & " was not implemented yet in this software!" & vbNewLine
                    SolText += "<br>"
                End Try
            End If
LoadSettingComplete: 'INIZIO FLUSSO DECISIONALE SI NO
            ub = AbscissaSoilSurcharge
            ' Only X(0) is compared. With SideIndex ≤ 0, X(0) at or below the abscissa gives the
            ' main factor and anything else gives fav; SideIndex > 0 reverses this. For example,
            ' X(0) 2 with abscissa 4 and SideIndex 1 gives fav.
            If SideIndex <= 0 Then
                If DesignParameter.X(0) <= ub Then
                    Zp = LoadFactorIndex
                    SolText += "" &
                               "" & Surcharge &
                               "" & Zp & ".  " & vbNewLine
                Else
                    Zp = fav
                    SolText += "" &
                               "" & Surcharge &
                               "" & Zp & ".  " & vbNewLine
                End If
            Else
                If DesignParameter.X(0) <= ub Then
                    Zp = fav
                    SolText += "" &
                               "" & Surcharge &
                               "" & Zp & ".  " & vbNewLine
                Else
                    Zp = LoadFactorIndex
                    SolText += "" &
                               "" & Surcharge &
                               "" & Zp & ".  " & vbNewLine
                End If
            End If

LoadFactorSelected:
            ' gF keeps the factor before division for the log; an excluded load passes through
            ' this division as well.
            If UseMaterialFactor = True Then
                gF = Zp
                Zp = Zp / MaterialFactor
                SolText += "" &
                        "" & Math.Round(gF, 2) &
                        "" & Math.Round(MaterialFactor, 2) &
                        "" & Math.Round(Zp, 2) & ".  " & vbNewLine
            End If
            SolText += "" & LoadParameterIndex & "." & vbNewLine
            ' Zq is passed ByRef and accumulates one block per surcharge call.
            Zq += SolText
            Return Zp
        End Function


    End Class
End Module
