Partial Module SummaryTableBuilder


    ''' <summary>
    ''' Builds the assumptions paragraph for one stage setting. It writes a Phase 1 line with the
    ''' soil model and the driving earth pressure method, then a Phase 2 line with the resisting
    ''' pressure, each ended by NL, and then an optional seismic sentence. The text is assembled by
    ''' assigning to the function name and then appending to it, so the seismic sentence always
    ''' comes after the Phase 2 line break.
    ''' </summary>
    Function GET_ClassicalAssumptions(ByRef iFND As StageListHelpers.StageSettings, ByRef NL As String) As String

        Dim SoilCodeIndex = iFND.SoilCode_Index
        Dim SoilCodeCase = iFND.SoilCode_Case

        ' Driving
        Dim DrivePhrase As String = "Phase 1: "
        ' Resisting pressure text for Phase 2. Like SLoad, it is set by a chain of independent
        ' flags, and a later True flag replaces the text set by an earlier one.
        Dim ResistPhrase As String

        ' Driving pressure text. After the flag chain it is prefixed with DrivePhrase and ends up
        ' holding the whole Phase 1 line.
        Dim SLoad As String


        'CONSIDERANDO COLUMNA DE SUELO INTACTA (COHESIÓN + ANGULO DE FRICCION)
        Select Case iFND.UndrainedAnalysis
            ' An UndrainedAnalysis value outside 0 to 2 matches no case, so DrivePhrase keeps only
            ' the phase label before the Rankine sentence is added.
            Case 0
                DrivePhrase &= "Considering full soil cross-section (cohesive and frictional soils). "
            Case 1
                DrivePhrase &= "Considering only frictional soils acting on retaining wall (strength on cohesive soils are neglected). "
            Case 2
                DrivePhrase &= "Considering frictional and cohesive soil components acting of the retaining wall. "

        End Select
        ' This is appended whatever UndrainedAnalysis was, so every Phase 1 line names the Rankine
        ' assumption.
        DrivePhrase &= "Rankine assumption for earth pressure. "

        ' The driving-method flags are not exclusive in code. Each True flag overwrites SLoad, so
        ' the last one tested wins. With Drive_Ka and Drive_Ko both True, the text is only the
        ' at-rest sentence.
        If iFND.Drive_Ka = True Then
            SLoad = "Rankine Active Earth Pressure. "
        End If

        If iFND.Drive_KaTrapezoid = True Then
            SLoad = "Rankine Active Earth Pressure projected into trapezoidal soil reaction diagram. "
            ' The multiplier is shown to three decimals, so 0.83333 prints as 0.833.
            SLoad = SLoad & "(Only frictional soil component acting on retaining walls, NAVFAC DM-7.02). << Multiplier </kah>: " & Math.Round(iFND.Drive_Ka_Mult, 3)
            ' Both heights are rounded to whole units with Math.Round's default
            ' round-half-to-even, so 2.5 prints as 2 and 3.5 prints as 4.
            SLoad = SLoad & "Height of soil reaction : " & Math.Round(iFND.Drive_Ka_Htri, 0) & " m (top)... Height of soil reaction : " & Math.Round(iFND.Drive_Ka_HtriBot, 0)
        End If

        If iFND.Drive_FHWA = True Then
            SLoad = "Rankine with multiplier (K > Ka) for estimating maximum loads on tied back wall. "
            SLoad = SLoad & "(FHWA Framework). << Multiplier </kah>: " & Math.Round(iFND.Drive_Ka_Mult, 3)
            ' mClay is rounded to three decimals and follows the multiplier in the same sentence.
            SLoad = SLoad & " for " & Math.Round(iFND.mClay, 3) & " clay (From I-MCM Jackup Framework)"
        End If

        If iFND.Drive_Ko = True Then
            SLoad = "At Rest Earth Pressure. "
        End If

        If iFND.Drive_Peck = True Then
            SLoad = "Peck's Empirical envelope. "
            SLoad = SLoad & " for " & Math.Round(iFND.mClay, 3) & " clay (From I-MCM Jackup Framework)"
        End If

        If iFND.Drive_TwoStep_Rect = True Then
            SLoad = "Two Step Rectangular Loading Method. "
            ' RM1 and RM2 are written one after the other, each closed by a semicolon.
            SLoad = SLoad & "(Ref: NAVFAC DM-7.02). << Multiplier </Rm>: " & Math.Round(iFND.Drive_TwoStep_RM1, 3) & "; "
            SLoad = SLoad & " << Multiplier </Rm>: " & Math.Round(iFND.Drive_TwoStep_RM2, 3) & "; "
        End If

        If iFND.Drive_Custom = True Then
            SLoad = "Customized Earth Pressure. "
        End If

        ' UseWallFRA is the only driving flag that appends instead of replacing. It must stay
        ' after the exclusive choices, or its sentence would be overwritten.
        If iFND.UseWallFRA = True Then
            SLoad = SLoad & "Depth of Maximum Bending defined by Strength Limit State. "
        End If

        ' The final Phase 1 order is: phase label, soil model sentence, Rankine sentence, then the
        ' chosen driving method text.
        SLoad = DrivePhrase & " Driving Earth pressure: " & SLoad

        ' The caller-supplied NL separates the Phase 1 line from the Phase 2 line.
        SLoad &= NL

        ' The resisting flags follow the same rule, where the last True flag wins. With Resist_Kp
        ' and Resist_KpMult both set, only the divided-Kp text remains.
        If iFND.Resist_Ko = True Then
            ResistPhrase = "At Rest Earth Pressure. "
        End If

        If iFND.Resist_Ko_Custom = True Then
            ' Resist_Ko_M is rounded to three decimals, so 0.66666 prints as 0.667.
            ResistPhrase = "Multiplied At-rest resistance. Muliplier (m) = " & Math.Round(iFND.Resist_Ko_M, 3)
        End If

        If iFND.Resist_Kp = True Then
            ResistPhrase = "Rankine Passive Earth Pressure. "
        End If

        If iFND.Resist_KpMult = True Then
            ' Resist_KpDIV is printed as the 1/m value, rounded to three decimals.
            ResistPhrase = "Divided by </Kp> ... << 1/m = " & Math.Round(iFND.Resist_KpDIV, 3)
        End If

        ' UseWallFRP appends to the chosen resisting text: first the strength-limit sentence, then
        ' exactly one table sentence. Caquot is checked before Lancellotta, so when both flags are
        ' set only Caquot is named. When neither is set, Rankine is named.
        If iFND.UseWallFRP = True Then
            ResistPhrase = ResistPhrase & "Dmax coefficient (FRmax) defined by Strength Limit State. "
            If iFND.Resist_UseCaquot = True Then
                ResistPhrase = ResistPhrase & "Dmax coefficient (FRmax) considering Caquot & Kerisel Tables. "
            ElseIf iFND.Resist_UseLancellotta = True Then
                ResistPhrase = ResistPhrase & "Dmax coefficient (FRmax) considering Lancellotta Tables. "
            Else
                ResistPhrase = ResistPhrase & "Dmax coefficient (FRmax) considering Rankine assumption. "
            End If
        End If

        '----------------------------------------------------------------------------------------------------'

        GET_ClassicalAssumptions = SLoad & "Phase 2: " & ResistPhrase & NL


        '----------------------------------------------------------------------------------------------------'

        If iFND.EQ_Use = True Then
            ' The seismic sentence is appended after the Phase 2 line break and gets no trailing
            ' NL. Both accelerations are rounded to two decimals, so 0.156 becomes 0.16.
            GET_ClassicalAssumptions +=
                                    "Simplified Seismic Earth Pressure Considered (DNV-RP-C204-2010). " &
                                   "<< a_x = " & Math.Round(iFND.EQ_ax, 2) &
                                   ", a_z = " & Math.Round(iFND.EQ_az, 2) & "; "

        End If

        '----------------------------------------------------------------------------------------------------'

    End Function



    ''' <summary>
    ''' Fills Table with a fixed 18-row layout. Column 0 holds the row labels and column i+1 holds
    ''' design section DS(i). Rows 0 to 2 describe the section, and rows 3 to 17 hold results only
    ''' when the section is calculated. IncludeFooting lets the active footing's summary replace the
    ''' capacity, load, moment and displacement rows.
    ''' </summary>
    Public Sub GenerateSummaryTableAllDS(ByRef DS() As DesignSection, ByRef Table(,) As String, ByVal IncludeFooting As Boolean)

        ' Count is the upper bound, not the length. Three sections give Count = 2, and the ReDim
        ' then makes columns 0 to 3.
        Dim Count As Integer = DS.GetUpperBound(0)
        ' ReDim without Preserve drops whatever the caller's array held, so any cell not written
        ' below stays Nothing.
        ReDim Table(17, Count + 1)


        'Table Header Description Processing......................................................:

        Table(0, 0) = "Foundation"
        ' These are the row labels. The unit text is read from CountryLookup.GeneralInfo at call
        ' time, so the labels follow the current unit settings.
        Table(1, 0) = "Type"
        Table(2, 0) = "Parameter / Modd?"
        Table(3, 0) = "Capacity (" & CountryLookup.GeneralInfo.ForceUnit & ")"
        Table(4, 0) = "Load (" & CountryLookup.GeneralInfo.ForceUnit & ")"
        Table(5, 0) = "Moment (" & CountryLookup.GeneralInfo.ForceUnit & ")"
        Table(6, 0) = "Hor. Disp (" & CountryLookup.GeneralInfo.ForceUnit & ")"
        Table(7, 0) = "FS (-)"
        Table(8, 0) = "Anchor Length (" & CountryLookup.GeneralInfo.LengthUnit & ")"
        Table(9, 0) = "Anchor Diameter (" & CountryLookup.GeneralInfo.Panel & ")"
        Table(10, 0) = "Anchor Information"
        Table(11, 0) = "Max. Shear (" & CountryLookup.GeneralInfo.ForceUnit & ")"
        Table(12, 0) = "Depth Max. Shear (" & CountryLookup.GeneralInfo.Panel & ")"
        Table(13, 0) = "Max. Bending Moment (" & CountryLookup.GeneralInfo.ForceUnit & ")"
        Table(14, 0) = "Depth Max. Bending Moment (" & CountryLookup.GeneralInfo.Panel & ")"
        Table(15, 0) = "DX soil reaction (" & CountryLookup.GeneralInfo.Panel & ")"
        Table(16, 0) = "Fx soil reaction (" & CountryLookup.GeneralInfo.ForceUnit & ")"
        Table(17, 0) = "M soil reaction (" & CountryLookup.GeneralInfo.Material & ")"

        Dim st1 As String

        For i = 0 To DS.GetUpperBound(0)

            ' Section i goes to column i+1 because column 0 is reserved for the labels.
            Dim j As Integer = i + 1

            ' Fallback type text, kept when StageCount is not 0 to 3.
            st1 = "Not Analyzed"

            ' Each StageCount case has two labels. Which one is used depends only on whether
            ' UnitConversions.StageCount equals 1.
            Select Case DS(i).StageCount
                Case 0
                    If UnitConversions.StageCount = 1 Then st1 = "Absolute Fix" Else st1 = "L-Fix" 'For Start
                Case 1
                    If UnitConversions.StageCount = 1 Then st1 = "Absolute Pin" Else st1 = "L-Pin"
                Case 2
                    If UnitConversions.StageCount = 1 Then st1 = "Retaining/Abs. Fix" Else st1 = "L-Embedded Wall"
                Case 3
                    If UnitConversions.StageCount = 1 Then st1 = "Retaining/Abs.Pin" Else st1 = "L-Embedded Pin"

            End Select

            Table(0, j) = DS(i).Name    'Names
            Table(1, j) = st1           'Type

            ' st1 is reused for the Parameter row. This default survives when no install method
            ' code below matches.
            st1 = "Not Defined"         'Parameter


            Dim iFND As MOD_PileClass.Pile

            ' Mode 0 reads the first Anchors3 pile. Other modes take the pile at the active
            ' footing and pile indices when both are non-negative, and otherwise the first pile of
            ' the first footing. With no footings or no piles, iFND stays Nothing.
            If DS(i).DeepFNDanalysisMode = 0 Then  'Conventional Single Pile Analysis
                iFND = DS(i).Anchors3(0)
            Else
                If DS(i).ActiveStage >= 0 And DS(i).ActiveStage2 >= 0 Then
                    iFND = DS(i).Footings(DS(i).ActiveStage).Piles(DS(i).ActiveStage2).Element
                Else
                    If DS(i).Footings.Count > 0 Then
                        If DS(i).Footings(0).Piles.Count > 0 Then
                            iFND = DS(i).Footings(0).Piles(0).Element
                        End If
                    End If
                End If
            End If

            ' The helical flag on Anchors3(0) is tested in every mode, even when iFND came from a
            ' footing. Install method -1 also reads as helical, and unlisted codes keep the
            ' default text.
            If DS(i).Anchors3(0).IsHelical = True Then
                st1 = "Helical Anchors"
            Else
                Select Case iFND.MyPile.PileInstallMethod
                    Case -1 : st1 = "Helical Anchors"
                    Case 3 : st1 = "Jacked"
                    Case 5 : st1 = "Quasi-Static"
                    Case 1 : st1 = "Drilled"
                    Case 2 : st1 = "Driven"
                    Case 4 : st1 = "Vibrated"
                    Case 6 : st1 = "Prebored"
                End Select
            End If

            ' Only footing mode with an active pair gets the pile name prefixed. For example, a
            ' driven pile named P1 gives "Normal w/ Footing: P1, Driven".
            If DS(i).DeepFNDanalysisMode > 0 Then If DS(i).ActiveStage >= 0 And DS(i).ActiveStage2 >= 0 Then st1 = "Normal w/ Footing: " & iFND.MyPile.Name & ", " & st1

            Table(2, j) = st1           'Parameters/Mod

            ' Numeric results go into the String array through Visual Basic's implicit conversion,
            ' so the decimal separator follows the current culture.
            If DS(i).IsCalculated = True Then

                ' Rows 3 to 6 keep one decimal and row 7 keeps three. For example, 12.345 gives
                ' 12.3 and 0.98765 gives 0.988.
                Table(3, j) = Math.Round(DS(i).BaseLevel, 1)     'Capacity
                Table(4, j) = Math.Round(DS(i).CriticalPullGeo, 1)     'DRLv
                Table(5, j) = Math.Round(DS(i).CriticalOverhang, 1)
                Table(6, j) = Math.Round(DS(i).CriticalUplift, 1)
                Table(7, j) = Math.Round(DS(i).MaxDemand, 3)

                'FS and Service:
                If IncludeFooting = True Then
                    ' With IncludeFooting set, a footing-mode section with an active pair replaces
                    ' rows 3 to 6 with the active footing's summary, while row 7 keeps the section
                    ' value. In every other case the section values written above stay.
                    If DS(i).DeepFNDanalysisMode > 0 Then
                        If DS(i).ActiveStage >= 0 And DS(i).ActiveStage2 >= 0 Then
                            Table(3, j) = Math.Round(DS(i).Footings(DS(i).ActiveStage).RES.Summary.Hu, 1)
                            Table(4, j) = Math.Round(DS(i).Footings(DS(i).ActiveStage).RES.Summary.Hd, 1)
                            Table(5, j) = Math.Round(DS(i).Footings(DS(i).ActiveStage).RES.Summary.Md, 1)
                            Table(6, j) = Math.Round(DS(i).Footings(DS(i).ActiveStage).RES.Summary.uG, 1)

                        End If
                    End If
                End If

                ' Row 8 is the sum of the fixed and free lengths, so 4.5 + 1.25 gives 5.75.
                Table(8, j) = Math.Round(iFND.Lfix + iFND.Lfree, 3)


                ' When no pile was resolved, rows 9 and 10 get fixed text instead of values.
                If iFND IsNot Nothing Then
                    If DS(i).Anchors3(0).IsHelical = True Then     'HELICALs ONES
                        ' Helical data is looked up in CountryLookup.HelicalAnchors by the pile's
                        ' own Index and rounded with the section's LengthDigits.
                        Table(9, j) = Math.Round(CountryLookup.HelicalAnchors(iFND.MyPile.Index).Dp, DS(i).ProjectInfo.LengthDigits)
                        Table(10, j) = CountryLookup.HelicalAnchors(iFND.MyPile.Index).Return_HelixStringSummary
                    Else
                        ' Non-helical piles take the row 9 value from the result object. The row
                        ' 10 text is built from the tip plate diameter, rounded with
                        ' DiameterDigits.
                        Table(9, j) = Math.Round(iFND.MyRes.GetNHpileDmax, DS(i).ProjectInfo.LengthDigits)
                        Table(10, j) = "PIPE, Dia: " & Math.Round(iFND.MyPile.MyTipPlate.D, DS(i).ProjectInfo.DiameterDigits) & " mm , t: " & DS(i).ProjectInfo.LengthUnit
                    End If
                Else
                    Table(9, j) = " mm , t: "
                    Table(10, j) = " mm , t: "
                End If

                'E.M
                If DS(i).DisplacementX < 8 Then
                    ' A DisplacementX below 8 marks rows 11 to 14 as not analyzed. So 7.9 shows
                    ' the text, while 8 shows the rounded values.
                    Table(11, j) = "Not Analyzed"
                    Table(12, j) = "Not Analyzed"
                    Table(13, j) = "Not Analyzed"
                    Table(14, j) = "Not Analyzed"
                Else
                    ' These rows round with the Project3D digit settings, not the section's
                    ' ProjectInfo settings used for rows 9 and 10.
                    Table(11, j) = Math.Round(DS(i).DisplacementX, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    Table(12, j) = Math.Round(DS(i).CutLevel, CountryLookup.Project3D.GeneralInfo.LengthDigits)
                    Table(13, j) = Math.Round(DS(i).MinDepth, CountryLookup.Project3D.GeneralInfo.RoundingDigits)
                    Table(14, j) = Math.Round(DS(i).GlobalScale, CountryLookup.Project3D.GeneralInfo.LengthDigits)
                End If

                'Soil Reaction at Top DX:
                If DS(i).DeepFNDanalysisMode = 0 Then
                    ' Mode 0 reads the static load solution summary of the pile. Footing modes
                    ' read the foundation analysis result of the same pile.
                    Table(15, j) = Math.Round(iFND.MyRes.staticLoadSolSummary.DX, CountryLookup.Project3D.GeneralInfo.LengthDigits) 'DX
                    Table(16, j) = Math.Round(iFND.MyRes.staticLoadSolSummary.Fx, CountryLookup.Project3D.GeneralInfo.RoundingDigits)    'FX
                    Table(17, j) = Math.Round(iFND.MyRes.staticLoadSolSummary.M, CountryLookup.Project3D.GeneralInfo.MomentDigits)  'MX
                Else
                    Table(15, j) = Math.Round(iFND.MyRes.FoundationAnalysis.DX, CountryLookup.Project3D.GeneralInfo.LengthDigits) 'DX
                    Table(16, j) = Math.Round(iFND.MyRes.FoundationAnalysis.Fx, CountryLookup.Project3D.GeneralInfo.RoundingDigits)    'FX
                    Table(17, j) = Math.Round(iFND.MyRes.FoundationAnalysis.M, CountryLookup.Project3D.GeneralInfo.MomentDigits)  'MX

                End If

            Else

                ' An uncalculated section gets the same text in every result row from 3 to 17, so
                ' its column has no empty cells.
                st1 = "Not Analyzed"
                Table(3, j) = st1  'Capacity
                Table(4, j) = st1
                Table(5, j) = st1
                Table(6, j) = st1
                Table(7, j) = st1
                Table(8, j) = st1
                Table(9, j) = st1
                Table(10, j) = st1
                Table(11, j) = st1
                Table(12, j) = st1
                Table(13, j) = st1
                Table(14, j) = st1
                Table(15, j) = st1
                Table(16, j) = st1
                Table(17, j) = st1

            End If

        Next


    End Sub

End Module
