' Computes horizontal soil stresses caused by surface line and strip loads and passes each
' surcharge of a design section to Calculate_StripSurcharge. SH_LineLoad_ChinaDB33_T1008_2014,
' SZ_LineLoad and Melan_LineLoadS are standalone closed-form expressions evaluated at one point.
' The two Calculate_ subs loop over Statum.Surcharges for stage i. The first forwards every
' surcharge as it is. The second works on a copy with the vertical intensities for stage i set to
' zero, and forwards the copy only when it still has an X component.
Partial Module SoilSpringSetup

    '***ΔΙΑΓΡΑΜΜΑ ΦΟΡΤΙΟΥ ΤΑΙΝΙΑΣ***
    Public Function SH_LineLoad_ChinaDB33_T1008_2014(ByVal Q As Double, ByVal B As Double, ByVal X As Double, ByVal Z As Double, ByVal IfUseLS As Boolean, ByRef qi As Double, ByVal H As Double, ByRef qim As Double) As Double 'Αναθεωρημένη 23072022
        'ΣΤΟΙΧΕΙΩΔΗΣ ΠΕΔΙΚΗ ΕΝΤΑΣΗ : CHINA DB33 T1008-2014
        If H <> 0 Then
            ' Depth and offset are divided by H and made positive, so a point on either side of
            ' the load gives the same value.
            Dim z_h As Double = Math.Abs(Z / H)
            Dim x_h As Double = Math.Abs(X / H)
            ' Example: Q=10, qim=1, H=2, Z=2, X=2 gives z_h=1 and x_h=1, so the result is
            ' 2·10/(π·2·4) ≈ 0.796.
            Return 2 * qim * Q * z_h ^ 2 * x_h / (Math.PI * H * (z_h ^ 2 + x_h ^ 2) ^ 2)
        Else
            ' Returns zero when H is zero, which avoids dividing by zero.
            Return 0
        End If
    End Function
    '***ΟΡΙΖΟΝΤΙΕΣ ΔΙΑΜΕΣΕΣ ΤΑΙΝΙΑΣ ΕΠΙ ΓΡΑΜΜΙΚΟΥΜΕΝΟΥ ΕΔΑΦΩΝ***: Έλεγχος Boussinesq και Armand ΑΝΑΘΕΩΡΗΜΕΝΗ
    Public Function SZ_LineLoad(ByVal qi As Double, ByVal B As Double, ByVal e As Double, ByVal Y As Double, ByVal Z As Double, ByVal IfUseLS As Boolean) As Double
        ' QS adds two terms: one scaled by B and one scaled by qi. B3 holds the shared denominator
        ' of each term.
        Dim QS As Double, B3 As Double
        If IfUseLS = True Then
            B3 = (Z ^ 2 + Y ^ 2) ^ 2
            ' With IfUseLS and B=1, Y=1, Z=0, B3 is 1 and this term is 2/π ≈ 0.637.
            QS = 2 * B * Y ^ 3 / (Math.PI * B3)
        Else
            B3 = Z ^ 2 + Y ^ 2
            ' Math.Max turns a negative value of this term into zero, so the B part never lowers
            ' QS.
            QS = B * Math.Max(Y / (BinaryResources.GetDouble(397) * (1 - e) * B3) * (-(1 - 2 * e) / 2 + Z ^ 2 / B3), 0)
        End If

        If IfUseLS = True Then
            B3 = (Z ^ 2 + Y ^ 2) ^ 2
            ' This term is zero when Z or Y is zero.
            QS += 2 * qi * Z * Y ^ 2 / (Math.PI * B3)
        Else
            B3 = Z ^ 2 + Y ^ 2
            ' This qi term is also clamped at zero, using (3−2e)/2 where the B term uses
            ' −(1−2e)/2.
            QS += qi * Math.Max(Y / (BinaryResources.GetDouble(397) * (1 - e) * B3) * ((3 - 2 * e) / 2 - Z ^ 2 / B3), 0)
        End If

        Return QS
    End Function

    'Συνολική Οριζόντια Τάση από διαφόρους τύπους φορτίσεων βάσει μεθόδου Melan (Hoek and Brown)
    Public Function Melan_LineLoadS(ByRef Pz As Double, ByRef Pxx As Double, ByRef xa As Double, ByRef zf As Double, ByRef Ns As Double, ByVal index As Integer) As Double
        Dim Nq As Double, Rb0 As Double, Rb As Double, Rn As Double
        Try
            ' Ns must not be zero. For example, Ns=0.25 gives Nq=3.
            Nq = (1.0# - Ns) / Ns
            ' Rb0 uses the difference xa−zf and Rb uses the sum xa+zf, each with Pz as the other
            ' leg. With xa=3, zf=1, Pz=0 this gives Rb0=2, Rb=4 and Rn=2·1/4·4=2.
            Rb0 = Math.Sqrt((xa - zf) ^ 2 + Pz ^ 2)
            Rb = Math.Sqrt((xa + zf) ^ 2 + Pz ^ 2)
            Rn = 2 * zf / (zf + xa) * Rb
            Select Case index
                Case 0 'σιγμα Χ για φορτίο ζώνη κατεύθυνση συγκεντρωμένου φορτίου στον z χωρίς συντελεστή πίεσης ηρεμίας
                    ' The result is Pxx/π times two groups weighted by (Nq+1)/2·Nq and
                    ' (Nq−1)/(4Nq). When Nq=1 the second group drops out.
                    Return Pxx / Math.PI * ((Nq + 1) / 2 * Nq * ((xa - zf) ^ 3 / Rb0 ^ 4 + (xa + zf) * ((xa + zf) ^ 2 + 2 * zf * xa) / Rn ^ 4 - BinaryResources.GetDouble(93) * zf * xa * (zf + xa) * Pz ^ 2 / Rn ^ 6) + (Nq - 1) / (4 * Nq) * ((xa - zf) / Rb0 ^ 2 + (3 * xa + zf) / Rn ^ 2 - 4 * xa * Pz ^ 2 / Rn ^ 4))

                Case 1

            End Select
        Catch ex As Exception

        End Try
    End Function

    '***Υπολογισμός των Τάσεων (Οριζοντίων) από Διαφόρους Τύπους Φορτίων (Λωρίδες, γραμμικά, Σημείο κλπ) στα διάφορα Σημεία Υπολογισμού***
    Public Sub Calculate_StripSurcharges(ByVal i As Integer, ByRef GSFs As WallAnalysis.WallSolver, ByRef Soils As StageListHelpers.StageSettings, ByVal StratCell As Integer,
                                                         ByRef Statum As SummaryTableBuilder.DesignSection,
                                                          ByRef Limits As SoilCodeDefaults.SoilCodeSet, ByRef NPoints As Integer, ByRef AtStratum As String, ByRef SublayerIndex As Integer, ByRef IfBackCalc As Boolean,
                                                         ByRef BackCalcCorFactor As Double, ByVal DoTwoWalls As Boolean, ByVal IfUseLS As Boolean, ByRef IsCalculationSuccessful As Boolean, ByRef SuccessMessage As Boolean, ByRef Consts As FormulaFormatting.FractionBuilder, ByRef CalcSectionNum As Integer, ByRef CheckArea As BoringHelpers.Boring, ByRef CheckForDiaf As List(Of EarthPressure.SoilLayer2), ByRef aGSF As WallAnalysis.RetainingWall, ByRef DeepMethod As FileUtilities.LogFile, ByRef Project As CountryLookup.ProjectModel)

        If Statum.Surcharges.Count <> 0 Then
            ' Each call gets the local copy IsSuccessful by reference, so the caller's
            ' IsCalculationSuccessful is not changed here.
            Dim IsSuccessful As Boolean = IsCalculationSuccessful
            For j As Integer = 0 To Statum.Surcharges.Count - 1
                ' Each surcharge is passed together with its index j and the stage's
                ' Soils.mElasticLoads.
                Calculate_StripSurcharge(i, GSFs, Soils, StratCell, Statum, Limits, NPoints, AtStratum, SublayerIndex, IfBackCalc, BackCalcCorFactor, DoTwoWalls, IfUseLS, IsSuccessful, SuccessMessage, Consts, CalcSectionNum, CheckArea, CheckForDiaf, aGSF, Statum.Surcharges(j), j, Soils.mElasticLoads, DeepMethod, Project)
            Next
        End If

    End Sub
    '***Υπολογισμός των Τάσεων (ΜΟΝΟ ΟΡΙΖΟΝΤΙΕΣ) από Διαφόρους Τύπους Φορτίων (Λωρίδες, γραμμικά, Σημείο κλπ) στα διάφορα Σημεία Υπολογισμού***
    Public Sub Calculate_StripSurchargesOnlyHorizontal(ByVal i As Integer, ByRef GSFs As WallAnalysis.WallSolver, ByRef Soils As StageListHelpers.StageSettings, ByVal StratCell As Integer,
                                                        ByRef Statum As SummaryTableBuilder.DesignSection,
                                                         ByRef Limits As SoilCodeDefaults.SoilCodeSet, ByRef NPoints As Integer, ByRef AtStratum As String, ByRef SublayerIndex As Integer, ByRef IfBackCalc As Boolean,
                                                        ByRef BackCalcCorFactor As Double, ByVal DoTwoWalls As Boolean, ByVal IfUseLS As Boolean, ByRef IsCalculationSuccessful As Boolean, ByRef SuccessMessage As Boolean, ByRef Consts As FormulaFormatting.FractionBuilder, ByRef CalcSectionNum As Integer, ByRef CheckArea As BoringHelpers.Boring, ByRef CheckForDiaf As List(Of EarthPressure.SoilLayer2), ByRef aGSF As WallAnalysis.RetainingWall, ByRef DeepMethod As FileUtilities.LogFile, ByRef Project As CountryLookup.ProjectModel)

        If Statum.Surcharges.Count <> 0 Then
            ' As in Calculate_StripSurcharges, the calls write only to the local success flag.
            Dim IsSuccessful As Boolean = IsCalculationSuccessful
            For j As Integer = 0 To Statum.Surcharges.Count - 1
                Dim temp As New SurchargeCalculations.Surcharge
                Statum.Surcharges(j).Copy(temp)
                ' Clearing qZ1 and qZ2 for stage i on temp leaves only the horizontal intensities
                ' of the load.
                temp.Stages(i).qZ1 = 0
                temp.Stages(i).qZ2 = 0
                ' Or evaluates both GetStageX calls. The copy is forwarded when either value for
                ' stage i is nonzero.
                If temp.GetStageX(0, i) <> 0 Or temp.GetStageX(1, i) <> 0 Then
                    Calculate_StripSurcharge(i, GSFs, Soils, StratCell, Statum, Limits, NPoints, AtStratum, SublayerIndex, IfBackCalc, BackCalcCorFactor, DoTwoWalls, IfUseLS, IsSuccessful, SuccessMessage, Consts, CalcSectionNum, CheckArea, CheckForDiaf, aGSF, temp, j, Soils.mElasticLoads, DeepMethod, Project)
                End If
            Next
        End If

    End Sub

End Module
