' Turns a pile's stored sections, install method and stress-point results into report tables,
' design-setting recommendations and basic geometry. The three table builders share one layout: S
' is rebuilt as S(column, row), sized from the upper bound of SP.SL, and two optional header rows
' (names, then units from MyI) push the data down by two rows. RecommendedNHmethods is the one
' source of method recommendations, and both the compare routine and the apply routine seed it
' with the current settings before reading its outputs. The diameter and length helpers branch on
' GeneralType, reading helical anchor data for 1, non-helical sections for 0 and stone column
' sections for 2.
Imports System.Math

Partial Module MOD_Helical
    Partial Public Class Helical_Pile

        ''' <summary>
        ''' Maps the install method to a concrete type code. Methods 1, 3 and 4 share one rule: rock
        ''' confinement gives 7 whatever the casing, otherwise 8, raised to 6 when the section has
        ''' an external casing. Methods 5 and 6 give 8 and ignore both rock and casing. An unlisted
        ''' method, or a driven precast type other than 0 or 1, leaves the result at 0. CSEC is only
        ''' read in the unconfined branch.
        ''' </summary>
        Public Function ReturnPileConcreteType(ByRef IsConfinedByRock As Boolean, ByRef CSEC As ConcreteSection) As Integer
            Dim CT As Integer = 0
            Select Case Me.PileInstallMethod
                Case Is = 2 '---precast driven
                    Select Case Me.PrecastTypeDriven
                        Case Is = 0  'driven prestressed segments
                            CT = 4
                        Case Is = 1  'driven prestressed solid piles
                            CT = 5
                    End Select
                Case Is = 1 'cast in place
                    ' Rock confinement is tested before the casing flag, so a cased section in
                    ' rock still gets 7.
                    If IsConfinedByRock Then
                        CT = 7 'stiff with no external casing
                    Else
                        CT = 8     'soft
                        If CSEC.HasExternalCasing Then CT = 6
                    End If
                Case Is = 4 'precast jacked
                    If IsConfinedByRock Then
                        CT = 7 'stiff with no external casing
                    Else
                        CT = 8     'soft
                        If CSEC.HasExternalCasing Then CT = 6
                    End If

                Case Is = 3
                    If IsConfinedByRock Then
                        CT = 7 'stiff with no external casing
                    Else
                        CT = 8     'soft
                        If CSEC.HasExternalCasing Then CT = 6
                    End If
                Case Is = 5, 6
                    CT = 8
            End Select
            Return CT
        End Function


        ''' <summary>
        ''' Fills S with one row per stress point and one column per quantity. Example: SP.SL upper
        ''' bound 9 gives 10 points; with headers n = 11, so a helical pile gets S(13, 11), with
        ''' header rows 0 and 1 and data in rows 2 to 11. With no SP.SL and no headers, n is -1 and
        ''' S stays Nothing. With headers but no points, only the two header rows exist. SP.Z and
        ''' the other per-point arrays are read up to the bound of SP.SL, so they must be at least
        ''' that long.
        ''' </summary>
        Public Sub GenerateStressPointTable(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef S(,) As String, ByRef OptIncludeHeaders As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            S = Nothing
            Dim j As Integer
            Dim nSP As Integer
            If SP.SL Is Nothing Then nSP = -1 Else nSP = SP.SL.GetUpperBound(0)
            Dim n As Integer = nSP
            Dim nadd As Integer
            ' nadd stays 0 without headers, so data starts at row 0; with headers it shifts every
            ' data row down by 2.
            If OptIncludeHeaders Then nadd = 2
            n = n + nadd
            ' Helical piles get 14 columns (0 to 13) and others 16 (0 to 15). The same test
            ' chooses the header and data branches below, so the widths always match.
            If IsHelical() Then
                If n >= 0 Then ReDim S(13, n)
            Else
                If n >= 0 Then ReDim S(15, n)
            End If
            If OptIncludeHeaders Then
                If IsHelical() Then
                    j = 0
                    S(0, j) = "El."
                    S(1, j) = "X"
                    S(2, j) = GREEK_Sigma & "v.eff"
                    S(3, j) = GREEK_Sigma & "h.eff"
                    S(4, j) = GREEK_Sigma & "v.tot"
                    S(5, j) = "Water u"
                    S(6, j) = GREEK_PHI
                    S(7, j) = "Bond q"
                    S(8, j) = "c"
                    S(9, j) = "t.shaft"
                    S(10, j) = "t.shaftTorque"
                    S(11, j) = "D_Shaft"
                    S(12, j) = "t.cylinder"
                    S(13, j) = "D_Cylinder"

                    j = j + 1
                    S(0, j) = "(" & MyI.UnitL & ")"
                    S(1, j) = "(" & MyI.UnitL & ")"
                    S(2, j) = "(" & MyI.UnitS & ")"
                    S(3, j) = "(" & MyI.UnitS & ")"
                    S(4, j) = "(" & MyI.UnitS & ")"
                    S(5, j) = "(" & MyI.UnitS & ")"
                    S(6, j) = "(deg)"
                    S(7, j) = "(" & MyI.UnitQ & ")"
                    S(8, j) = "(" & MyI.UnitS & ")"
                    S(9, j) = "(" & MyI.UnitS & ")"
                    S(10, j) = "(" & MyI.UnitS & ")"
                    S(11, j) = "(" & MyI.UnitD & ")"
                    S(12, j) = "(" & MyI.UnitS & ")"
                    S(13, j) = "(" & MyI.UnitD & ")"
                Else
                    j = 0
                    S(0, j) = "El."
                    S(1, j) = "X"
                    S(2, j) = GREEK_Sigma & "v.eff"
                    S(3, j) = GREEK_Sigma & "h.eff"
                    S(4, j) = GREEK_Sigma & "v.tot"
                    S(5, j) = "Water u"
                    S(6, j) = GREEK_PHI
                    S(7, j) = "OCR"
                    S(8, j) = "Kh"
                    S(9, j) = "Bond q"
                    S(10, j) = "c"
                    S(11, j) = GREEK_omega & ".pile"
                    S(12, j) = "V.pile"
                    S(13, j) = "t.shaft"
                    S(14, j) = "D_Shaft"
                    S(15, j) = "Perimeter"
                    j = j + 1
                    S(0, j) = "(" & MyI.UnitL & ")"
                    S(1, j) = "(" & MyI.UnitL & ")"
                    S(2, j) = "(" & MyI.UnitS & ")"
                    S(3, j) = "(" & MyI.UnitS & ")"
                    S(4, j) = "(" & MyI.UnitS & ")"
                    S(5, j) = "(" & MyI.UnitS & ")"
                    S(6, j) = "(deg)"
                    S(7, j) = " "
                    S(8, j) = " "
                    S(9, j) = "(" & MyI.UnitQ & ")"
                    S(10, j) = "(" & MyI.UnitS & ")"
                    S(11, j) = "(deg)"
                    S(12, j) = "(" & MyI.UnitL & "3/" & MyI.UnitL & ")"
                    S(13, j) = "(" & MyI.UnitS & ")"
                    S(14, j) = "(" & MyI.UnitD & ")"
                    S(15, j) = "(" & MyI.UnitL & ")"
                End If
            End If
            Dim i As Integer
            If nSP >= 0 Then
                If IsHelical() Then
                    ' Math.Round returns a Double, which is converted to text on assignment. Most
                    ' values keep 3 decimals; diameters follow MyI.RoundDX.
                    For j = 0 To nSP
                        i = j + nadd
                        S(0, i) = Math.Round(SP.Z(j), 3)
                        S(1, i) = Math.Round(SP.X(j), 3)
                        S(2, i) = Math.Round(SP.SVeff(j), 3)
                        S(3, i) = Math.Round(SP.SHeff(j), 3)
                        S(4, i) = Math.Round(SP.SVtot(j), 3)
                        S(5, i) = Math.Round(SP.U(j), 3)
                        S(6, i) = Math.Round(SP.fr(j), 3)
                        S(7, i) = Math.Round(SP.q(j), 3)
                        S(8, i) = Math.Round(SP.c(j), 3)
                        S(9, i) = Math.Round(SP.tf_shaft(j), 3)
                        S(10, i) = Math.Round(SP.tf_shaftForTorque(j), 3)
                        S(11, i) = Math.Round(SP.D_Shaft(j), MyI.RoundDX)
                        S(12, i) = Math.Round(SP.tf_cylinder(j), 3)
                        S(13, i) = Math.Round(SP.D_Cylinder(j), MyI.RoundDX)
                    Next
                Else
                    For j = 0 To nSP
                        i = j + nadd
                        S(0, i) = Math.Round(SP.Z(j), 3)
                        S(1, i) = Math.Round(SP.X(j), 3)
                        S(2, i) = Math.Round(SP.SVeff(j), 3)
                        S(3, i) = Math.Round(SP.SHeff(j), 3)
                        S(4, i) = Math.Round(SP.SVtot(j), 3)
                        S(5, i) = Math.Round(SP.U(j), 3)
                        S(6, i) = Math.Round(SP.fr(j), 3)
                        S(7, i) = Math.Round(SP.OCR(j), 3)
                        S(8, i) = Math.Round(SP.KhLat(j), 3)
                        S(9, i) = Math.Round(SP.q(j), 3)
                        S(10, i) = Math.Round(SP.c(j), 3)
                        S(11, i) = Math.Round(SP.Omega(j), 3)
                        ' Vpile is a volume per length, so it keeps two more decimals than the
                        ' diameter rounding.
                        S(12, i) = Math.Round(SP.Vpile(j), MyI.RoundDX + 2)
                        S(13, i) = Math.Round(SP.tf_shaft(j), 3)
                        S(14, i) = Math.Round(SP.D_Shaft(j), MyI.RoundDX)
                        S(15, i) = Math.Round(SP.PER(j), 3)
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Builds a 10-column table of the lateral soil inputs at each stress point, using the same
        ''' row sizing and header offset as GenerateStressPointTable. Only the columns relevant to a
        ''' point's p-y model are filled; the rest hold a single space, so each cell is non-empty.
        ''' </summary>
        Public Sub GenerateStressPointTableLateral(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef S(,) As String, ByRef OptIncludeHeaders As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            S = Nothing
            Dim j As Integer
            Dim nSP As Integer
            If SP.SL Is Nothing Then nSP = -1 Else nSP = SP.SL.GetUpperBound(0)
            Dim n As Integer = nSP
            Dim nadd As Integer
            If OptIncludeHeaders Then nadd = 2
            n = n + nadd
            If n >= 0 Then ReDim S(9, n)
            If OptIncludeHeaders Then

                j = 0
                S(0, j) = "El."
                S(1, j) = "X"
                S(2, j) = "Model"
                S(3, j) = "Ka"
                S(4, j) = "Kp"
                S(5, j) = "Kreese"
                S(6, j) = "e50"
                S(7, j) = "Krm"
                S(8, j) = "RQD"
                S(9, j) = "Qu"
                j = j + 1
                S(0, j) = "(" & MyI.UnitL & ")"
                S(1, j) = "(" & MyI.UnitL & ")"
                S(2, j) = "Model"
                S(3, j) = " "
                S(4, j) = " "
                S(5, j) = " "
                S(6, j) = "(" & MyI.UnitFSUB & ")"
                S(7, j) = "Krm"
                S(8, j) = "(%)"
                S(9, j) = "(" & MyI.UnitS & ")"

            End If
            Dim i As Integer
            Dim s1 As String
            If nSP >= 0 Then
                Dim bs, bf, br As Boolean
                For j = 0 To nSP
                    i = j + nadd
                    S(0, i) = Math.Round(SP.Z(j), 3)
                    S(1, i) = Math.Round(SP.X(j), 3)
                    ' The flags are reset on every point so that one row's model group does not
                    ' carry into the next.
                    bs = False : bf = False : br = False
                    ' Models 0 to 2 are the sand group (Ka, Kp, kReese), models 3, 4 and 6 the
                    ' clay group (e50), and model 5 the rock group (Krm, RQD, Qu). Any other model
                    ' value leaves all three flag variables False, so every parameter column is
                    ' blank.
                    Select Case SP.SL(j).PYmodel
                        Case Is = 0
                            s1 = "Sand API"
                            bs = True
                        Case Is = 1
                            s1 = "Sand Reese"
                            bs = True
                        Case Is = 2
                            s1 = "Silt Reese"
                            bs = True

                        Case Is = 6
                            s1 = "Soft clay"
                            bf = True
                        Case Is = 3
                            s1 = "Stiff clay NW"
                            bf = True
                        Case Is = 4
                            s1 = "Stiff clay FW"
                            bf = True
                        Case Is = 5
                            s1 = "Weak rock"
                            br = True
                    End Select
                    S(2, i) = s1
                    If bs Then
                        S(3, i) = Math.Round(SP.KaLat(j), 3)  'KaLat
                        S(4, i) = Math.Round(SP.KpLat(j), 3) 'KpLat
                        S(5, i) = Math.Round(SP.SL(j).kReese, 3)
                    Else
                        S(3, i) = " "  'KaLat
                        S(4, i) = " " 'KpLat
                        S(5, i) = " "

                    End If
                    If bf Then
                        S(6, i) = Math.Round(SP.SL(j).e50, 3)
                    Else
                        S(6, i) = " "
                    End If
                    If br Then
                        ' Krm is kept to 6 decimals, RQD to 2 and the rest to 3.
                        S(7, i) = Math.Round(SP.SL(j).Krm, 6)
                        S(8, i) = Math.Round(SP.SL(j).RQD, 2)
                        S(9, i) = Math.Round(SP.SL(j).RockQu, 3)
                    Else
                        S(7, i) = " "
                        S(8, i) = " "
                        S(9, i) = " "

                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Writes the p-y analysis results per stress point into an 11-column table, with the same
        ''' row sizing and optional two header rows as the other builders. Most values come from
        ''' SP.PYpileRES(j), so that array must cover every index up to the bound of SP.SL.
        ''' </summary>
        Public Sub GenerateLateralAnalysisPointResultsTable(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef S(,) As String, ByRef OptIncludeHeaders As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyN As Integer)
            S = Nothing
            Dim j As Integer
            Dim nSP As Integer
            If SP.SL Is Nothing Then nSP = -1 Else nSP = SP.SL.GetUpperBound(0)
            Dim n As Integer = nSP
            Dim nadd As Integer
            If OptIncludeHeaders Then nadd = 2
            n = n + nadd
            If n >= 0 Then ReDim S(10, n)
            If OptIncludeHeaders Then
                j = 0
                S(0, j) = "El."
                S(1, j) = "X"
                S(2, j) = GREEK_DELTA & ".hor"
                S(3, j) = "Moment"
                S(4, j) = "Shear"
                S(5, j) = "Slope"
                S(6, j) = GREEK_Sigma & ".v"
                S(7, j) = "EI"
                S(8, j) = "Spring R"
                S(9, j) = "Spring Pres."
                S(10, j) = "Soil Dist. Load"

                j = j + 1
                S(0, j) = "(" & MyI.UnitL & ")"
                S(1, j) = "(" & MyI.UnitL & ")"
                S(2, j) = "(" & MyI.UnitD & ")"
                S(3, j) = "(" & MyI.UnitM & ")"
                S(4, j) = "(" & MyI.UnitF & ")"
                S(5, j) = "(rad)"
                S(6, j) = "(" & MyI.UnitS & ")"
                S(7, j) = "(" & MyI.UnitF & " " & MyI.UnitD & "^2)"
                S(8, j) = "(" & MyI.UnitF & ")"
                S(9, j) = "(" & MyI.UnitS & ")"
                S(10, j) = "(" & MyI.UnitF & "/" & MyI.UnitL & ")"

            End If
            Dim i As Integer
            If nSP >= 0 Then
                For j = 0 To nSP
                    i = j + nadd
                    S(0, i) = Math.Round(SP.Z(j), 3)
                    S(1, i) = Math.Round(SP.X(j), 3)
                    S(2, i) = Math.Round(SP.PYpileRES(j).DX, MyI.RoundM)
                    S(3, i) = Math.Round(SP.PYpileRES(j).MBOT_XX, MyI.RoundM)
                    S(4, i) = Math.Round(SP.PYpileRES(j).VBOT_XX, MyI.RoundF)
                    S(5, i) = Math.Round(SP.PYpileRES(j).THETA, 7)
                    S(6, i) = Math.Round(SP.SVtot(j), MyI.RoundF)
                    ' EI is scaled by the square of ConvLD so the value matches the force times
                    ' length-squared unit in the header.
                    S(7, i) = Math.Round(SP.PYpileRES(j).EI * (MyI.ConvLD) ^ 2, MyI.RoundDX)
                    S(8, i) = Math.Round(SP.PYpileRES(j).HReaction_XX, MyI.RoundF)
                    ' Spring pressure is the distributed soil load divided by the local shaft
                    ' diameter. For example, FReaction_XX of 10 with D_Shaft of 0.5 gives 20. It
                    ' keeps one more decimal than the force rounding.
                    S(9, i) = Math.Round(SP.PYpileRES(j).FReaction_XX / SP.D_Shaft(j), MyI.RoundF + 1)
                    S(10, i) = Math.Round(SP.PYpileRES(j).FReaction_XX, MyI.RoundF + 1)

                Next
            End If
        End Sub
        ''' <summary>
        ''' Gets the p-y multipliers for stress point iP from stage MyN's lateral assumptions, at
        ''' the point's distance from the pile start. P and Y are set to 1 first, so if the distance
        ''' or the lookup raises an error, On Error jumps to the end and those unit multipliers are
        ''' returned.
        ''' </summary>
        Public Function ReturnPYmultiliers(ByRef pst As MOD_HelicalPileResults.StressPoint, ByRef iP As Integer, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection) As LateralPYmult
            On Error GoTo Whoa
            ReturnPYmultiliers.P = 1 : ReturnPYmultiliers.Y = 1
            Dim zDist As Double
            zDist = PileAnalysisModule4.StressPointDistanceFromPileStart(Me, pst, iP)
            ReturnPYmultiliers = DS.Stages(MyN).GeneralInfo.LateralAssume.ReturnPYmultsAtDepth(zDist)
Whoa:
        End Function
        ''' <summary>
        ''' Returns a text table with three rows per pile segment and two columns: a label made of
        ''' the segment's start and end lengths with the unit plus the section's row label, and the
        ''' section's value. Example: two segments give T(5, 1), rows 0 to 2 for the first and 3 to
        ''' 5 for the second. Each section description must have at least three rows of two entries.
        ''' An empty segment list gives an array with no rows.
        ''' </summary>
        Public Function GetPileDescriptionTable()
            Dim T(3 * Me.Li.Count - 1, 1) As String
            Dim objS
            Dim i As Integer

            For i = 1 To Me.Li.Count
                objS = ModMain.NonHelicalSections(Me.Li(i - 1).NonHelicalIndex).getSectionDescription
                T(3 * (i - 1), 0) = Me.Li(i - 1).Li & MOD_3D_Project.GeneralInfo().UnitL & " - " & Me.Li(i - 1).Lf & MOD_3D_Project.GeneralInfo().UnitL & " " & objS(0, 0)
                T(3 * (i - 1), 1) = objS(0, 1)
                T(3 * (i - 1) + 1, 0) = Me.Li(i - 1).Li & MOD_3D_Project.GeneralInfo().UnitL & " - " & Me.Li(i - 1).Lf & MOD_3D_Project.GeneralInfo().UnitL & " " & objS(1, 0)
                T(3 * (i - 1) + 1, 1) = objS(1, 1)
                T(3 * (i - 1) + 2, 0) = Me.Li(i - 1).Li & MOD_3D_Project.GeneralInfo().UnitL & " - " & Me.Li(i - 1).Lf & MOD_3D_Project.GeneralInfo().UnitL & " " & objS(2, 0)
                T(3 * (i - 1) + 2, 1) = objS(2, 1)
            Next
            Return T
        End Function
        ''' <summary>
        ''' For helical piles, finds the first segment whose range contains the stress point's
        ''' distance from the start and returns that section's steel section (sectiontype 3) or
        ''' concrete section (any other type). When no segment contains the distance, ils stays 0
        ''' and the first segment is used. For non-helical piles nothing is assigned, so the result
        ''' is Nothing.
        ''' </summary>
        Public Function GetPropertiesForSP(ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef isp As Integer)
            Dim L As Double
            Dim i, ils As Integer

            If IsHelical() Then
                L = PileAnalysisModule4.StressPointDistanceFromStart(isp, SP)
                For i = 1 To Me.Li.Count
                    If Me.Li(i - 1).isWithIn(L) Then
                        ils = i - 1
                        Exit For
                    End If
                Next

                If ModMain.NonHelicalSections(Me.Li(ils).NonHelicalIndex).sectiontype = 3 Then
                    GetPropertiesForSP = ModMain.NonHelicalSections(Me.Li(ils).NonHelicalIndex).getSteelSection()
                Else
                    GetPropertiesForSP = ModMain.NonHelicalSections(Me.Li(ils).NonHelicalIndex).getConcreteSection
                End If
            End If
        End Function
        ''' <summary>
        ''' Reports whether the current settings already equal the recommendations. The locals are
        ''' seeded with the current values, so an install method with no recommendation compares as
        ''' equal. The OCR estimate only fails when it is recommended but switched off. The SPT
        ''' equation and DFRC only count when a recommendation exists (not -1).
        ''' </summary>
        Public Function RecommendedNHmethodsAreSame(ByRef H As Helical_Analysis_Settings) As Boolean
            RecommendedNHmethodsAreSame = True
            Dim BCform As Integer = H.BearingCapacityFormulation, Cmethod As Integer = H.MyTB.Adhesion_Mode, SHmethod As Integer = H.Shaft_Friction_Method, SPT_EQ As Integer
            Dim OptEstimateOCRKoSPT As Boolean
            Dim DFRconc As Double
            Me.RecommendedNHmethods(BCform, Cmethod, SHmethod, SPT_EQ, OptEstimateOCRKoSPT, DFRconc)
            If BCform <> H.BearingCapacityFormulation Then RecommendedNHmethodsAreSame = False
            If SHmethod <> H.Shaft_Friction_Method Then RecommendedNHmethodsAreSame = False
            If Cmethod <> H.MyTB.Adhesion_Mode Then RecommendedNHmethodsAreSame = False
            If OptEstimateOCRKoSPT Then
                If Not H.Soil_EstimateOCR_FromSPT Then RecommendedNHmethodsAreSame = False
            End If
            If SPT_EQ >= 0 Then
                If SPT_EQ <> H.SoilFrictionFromSPT Then RecommendedNHmethodsAreSame = False
            End If
            If DFRconc > 0 Then
                ' The comparison is exact, so a stored DFRC of 100.0001 against the recommended
                ' 100 counts as different.
                If H.DFRC <> DFRconc Then RecommendedNHmethodsAreSame = False
            End If
        End Function
        ''' <summary>
        ''' Bearing, shaft and adhesion methods are overwritten for the listed install methods. SPT
        ''' equation, OCR estimate and DFRC change only when a recommendation exists.
        ''' </summary>
        Public Sub ApplyRecommendedNHmethods(ByRef H As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            ' Seeding the locals with the current settings means unlisted install methods write
            ' their own values back unchanged.
            Dim BCform As Integer = H.BearingCapacityFormulation, Cmethod As Integer = H.MyTB.Adhesion_Mode, SHmethod As Integer = H.Shaft_Friction_Method, SPT_EQ As Integer
            Dim OptEstimateOCRKoSPT As Boolean
            Dim DFRconc As Double
            Me.RecommendedNHmethods(BCform, Cmethod, SHmethod, SPT_EQ, OptEstimateOCRKoSPT, DFRconc)
            H.BearingCapacityFormulation = BCform
            H.Shaft_Friction_Method = SHmethod
            H.MyTB.Adhesion_Mode = Cmethod
            If SPT_EQ >= 0 Then
                H.SoilFrictionFromSPT = SPT_EQ
            End If
            ' This only switches the OCR estimate on; a recommendation of False never clears an
            ' existing True.
            If OptEstimateOCRKoSPT Then
                H.Soil_EstimateOCR_FromSPT = True
            End If
            If DFRconc > 0 Then
                H.DFRC = DFRconc
            End If
        End Sub
        ''' <summary>
        ''' -1 in SPT_EQ and DFRconc means "no recommendation"; the compare and apply routines skip
        ''' those settings. OptEstimateOCRKoSPT is set only for cast in place, and BCform, Cmethod
        ''' and SHmethod stay untouched for unlisted install methods, so callers pass in the
        ''' settings' current values.
        ''' </summary>
        Public Sub RecommendedNHmethods(ByRef BCform As Integer, ByRef Cmethod As Integer, ByRef SHmethod As Integer, ByRef SPT_EQ As Integer, ByRef OptEstimateOCRKoSPT As Boolean, ByRef DFRconc As Double)
            SPT_EQ = -1
            DFRconc = -1
            ' Helical piles ignore the install method and always get bearing 0, adhesion 0 and
            ' shaft method 1.
            If Not Me.IsHelical Then
                Select Case Me.PileInstallMethod

                    Case Is = 2 '----------------------precast-driven
                        BCform = 5
                        Cmethod = 5
                        SHmethod = 4
                    ' Only cast-in-place method 1 also recommends an SPT equation and the OCR
                    ' estimate. Methods 5 and 6 share its DFRC of 100 but differ in their bearing,
                    ' adhesion and shaft codes.
                    Case Is = 1 '----------------------cast in place
                        BCform = 4
                        Cmethod = 4
                        SHmethod = 3
                        SPT_EQ = 3
                        OptEstimateOCRKoSPT = True
                        DFRconc = 100
                    Case Is = 5 '----------------------cast in place-enlarged
                        BCform = 3
                        Cmethod = 3
                        SHmethod = 2
                        DFRconc = 100
                    Case Is = 6 '----------------------cast in place-bored
                        BCform = 3
                        Cmethod = 3
                        SHmethod = 6
                        DFRconc = 100

                    ' Injected (3) and jacked (4) precast piles get the same codes as
                    ' cast-in-place method 1, but without the SPT, OCR or DFRC recommendations.
                    Case Is = 3 '----------------------precast injected
                        BCform = 4
                        Cmethod = 4
                        SHmethod = 3

                    Case Is = 4 '----------------------precast jacked
                        BCform = 4
                        Cmethod = 4
                        SHmethod = 3

                End Select
            Else
                BCform = 0
                Cmethod = 0
                SHmethod = 1
            End If
        End Sub
        ''' <summary>
        ''' Computes the axial structural ratio at every p-y result point, stores it in StressCheckP
        ''' and returns the largest. The ratio is the larger of |Paxial/Pcap| and |PaxialBot/Pcap|.
        ''' Example: Paxial -50, PaxialBot -80 and Pcap 200 give max(0.25, 0.4) = 0.4. A point with
        ''' Pcap of 0 or less gets 100. STRP.PYpileRES must not be Nothing.
        ''' </summary>
        Public Function PerformSTRcheckMOBILIZED(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef PcapCRIT As Double) As Double
            Dim j As Integer
            PcapCRIT = 0
            Dim PStrCheck As Double
            Dim StrCheck_T As Double
            Dim StrCheck_C As Double
            For j = 0 To STRP.PYpileRES.GetUpperBound(0)
                If STRP.PYpileRES(j).Pcap > 0 Then

                    StrCheck_T = Abs(STRP.PYpileRES(j).Paxial / STRP.PYpileRES(j).Pcap)
                    StrCheck_C = Abs(STRP.PYpileRES(j).PaxialBot / STRP.PYpileRES(j).Pcap)


                    STRP.PYpileRES(j).StressCheckP = Math.Max(StrCheck_T, StrCheck_C)
                Else
                    STRP.PYpileRES(j).StressCheckP = 100
                End If
                ' The test runs before the running maximum is updated, so PcapCRIT takes the Pcap
                ' of the first point to set a new strict maximum. With ratios 0.4, 0.7 and 0.7,
                ' the second point is chosen. If every ratio is 0, PcapCRIT stays 0.
                If STRP.PYpileRES(j).StressCheckP > PStrCheck Then
                    PcapCRIT = STRP.PYpileRES(j).Pcap
                End If
                PStrCheck = Math.Max(PStrCheck, STRP.PYpileRES(j).StressCheckP)
            Next

            Return PStrCheck
        End Function
        ''' <summary>
        ''' Returns the outer diameter used for type 1 (helical anchor), type 0 (non-helical section
        ''' iSec) and type 2 (stone column section iSec). For type 1, an external pipe replaces the
        ''' core Dp and an external RC height replaces both, since it is checked last. Types 0 and 1
        ''' are multiplied by MyI.ConvDX; the stone column diameter is returned as stored. Any other
        ''' GeneralType gives 0.
        ''' </summary>
        Public Function GetDiameterBasic(ByRef iSec As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim D As Double
            Select Case Me.GeneralType
                Case Is = 1
                    Dim DtempExternal As Double = ModMain.HelicalAnchors(Me.Index).Dp
                    If ModMain.HelicalAnchors(Me.Index).HasExternalPipe Then DtempExternal = ModMain.HelicalAnchors(Me.Index).ExternalPipe.Dp
                    If ModMain.HelicalAnchors(Me.Index).HasExternalRC Then DtempExternal = ModMain.HelicalAnchors(Me.Index).RC.Height
                    D = DtempExternal * MyI.ConvDX

                Case Is = 0
                    D = ModMain.NonHelicalSections(Me.Li(iSec).NonHelicalIndex).getDside * MyI.ConvDX

                Case Is = 2
                    D = MOD_3D_Project.Project3D.StoneColumnSections(Me.Li(iSec).NonHelicalIndex).Diameter

            End Select
            Return D
        End Function
        ''' <summary>
        ''' Same as GetDiameterBasic, but widened to the bearing size. For type 1 the result is the
        ''' largest of the outer diameter and every plate's Dh; for example, Dp 0.1 with plates of
        ''' 0.25 and 0.3 gives 0.3 before ConvDX. For type 0 a belled caisson raises the result to
        ''' BelledDiam when that is larger.
        ''' </summary>
        Public Function GetBearingDiameterBasic(ByRef iSec As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim D As Double
            Select Case Me.GeneralType
                Case Is = 1
                    Dim DtempExternal As Double = ModMain.HelicalAnchors(Me.Index).Dp
                    If ModMain.HelicalAnchors(Me.Index).HasExternalPipe Then DtempExternal = ModMain.HelicalAnchors(Me.Index).ExternalPipe.Dp
                    If ModMain.HelicalAnchors(Me.Index).HasExternalRC Then DtempExternal = ModMain.HelicalAnchors(Me.Index).RC.Height


                    ' MyPlates may be Nothing, in which case only the shaft or casing size is
                    ' used.
                    If ModMain.HelicalAnchors(Me.Index).MyPlates IsNot Nothing Then
                        For n = 0 To ModMain.HelicalAnchors(Me.Index).MyPlates.GetUpperBound(0)
                            DtempExternal = Math.Max(DtempExternal, ModMain.HelicalAnchors(Me.Index).MyPlates(n).Dh)
                        Next
                    End If
                    D = DtempExternal * MyI.ConvDX
                Case Is = 0
                    Dim Db As Double
                    Db = ModMain.NonHelicalSections(Me.Li(iSec).NonHelicalIndex).getDside * MyI.ConvDX
                    If Me.UseBelledCaisson Then
                        Db = Math.Max(Db, Me.BelledDiam)
                    End If
                    D = Db

                Case Is = 2
                    D = MOD_3D_Project.Project3D.StoneColumnSections(Me.Li(iSec).NonHelicalIndex).Diameter

            End Select
            Return D
        End Function
        ''' <summary>
        ''' Type 1 length is the free length plus the fixed length. Types 0 and 2 sum the segment
        ''' lengths dL, so an empty segment list gives 0. Any other GeneralType falls through to 0.
        ''' </summary>
        Public Function GetLength() As Double
            Dim L As Double
            Select Case Me.GeneralType
                Case Is = 1
                    Return Me.Lfree + Me.Lfix
                Case Is = 0
                    For i = 0 To Me.Li.Count - 1
                        L = L + Me.Li(i).dL
                    Next
                    Return L
                Case Is = 2
                    Dim Lstone As Double
                    For i = 0 To Me.Li.Count - 1
                        Lstone = Lstone + Me.Li(i).dL
                    Next
                    Return Lstone
            End Select
            Return 0 'errore
        End Function
    End Class
End Module
