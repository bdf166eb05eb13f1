''' <summary>
''' Estimates strength parameters for a project from its triaxial test records, once for each
''' strength-estimate setting. SetShearStrengthsTriaxial rebuilds dpx.AdditionalSettings by calling
''' ReturnShearStrength for each setting. ReturnShearStrength gathers the first raw result of each
''' test and passes it to EstimateCohesionFriction, which branches on CF_Type to one of the fitting
''' routines. Each fitting routine averages per-pair or per-test results, weighted by the gap in
''' Constants, and reports success as a Boolean. Only tests flagged Include_InStats take part in the
''' fits and the summary statistics. No state is kept between calls: all results travel through
''' ByRef arguments and the StrengthRecord.
''' </summary>
Module StrengthEstimationModule

    Public Class TriaxialStrengthEstimator
        ''' <summary>
        ''' Builds one StrengthRecord for each entry of dpx.TriaxialSettings and names it after that
        ''' entry. Entries that yield Nothing, because the project has no triaxial tests, are left
        ''' out, so the list can end up shorter than TriaxialSettings.
        ''' </summary>
        Public Sub SetShearStrengthsTriaxial(ByRef dpx As TestDataHolder.ProjectTests)

            ' Clearing first keeps repeated calls from piling up duplicate records.
            dpx.AdditionalSettings.Clear()

            For Each StrengthEstimate As GeotacImporter.TriaxialStrengthEstimateSettings In dpx.TriaxialSettings
                Dim SS As New GeotacImporter.StrengthRecord

                SS = ReturnShearStrength(StrengthEstimate, dpx)
                If SS IsNot Nothing Then
                    SS.Name = StrengthEstimate.Name
                    dpx.AdditionalSettings.Add(SS)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Returns Nothing only when the project has no triaxial tests. Otherwise a record is
        ''' returned even when the fit failed, so callers must check SS.IsCalculated to tell the two
        ''' cases apart.
        ''' </summary>
        Public Function ReturnShearStrength(ByRef StrengthEstimate As GeotacImporter.TriaxialStrengthEstimateSettings, ByRef dpx As TestDataHolder.ProjectTests) As GeotacImporter.StrengthRecord
            Dim SS As New GeotacImporter.StrengthRecord
            Dim IndexList As New List(Of Integer)

            ' The index list holds one entry per test regardless of StrengthEstimate, so this
            ' check only tests whether dpx.TriaxialTests is empty.
            IndexList = ReturnTriaxialTestIndexListBasedOnCriteria(StrengthEstimate, dpx)
            If IndexList.Count = 0 Then
                Return Nothing
            End If


            Dim TXList As New List(Of GeotacImporter.TriaxialTest)


            ' TXList and SS.Samples are built with the same RawDataList filter, so position k in
            ' one matches position k in the other.
            TXList = ReturnTriaxialTestListBasedOnCriteria(StrengthEstimate, dpx)
            SS.Samples.AddRange(ReturnTriaxialGeoTestListBasedOnCriteria(StrengthEstimate, dpx))


            ' PopMessage is False here, so a failed fit shows no message, and the Boolean result
            ' is not examined.
            EstimateCohesionFriction(TXList, StrengthEstimate, SS, False)


            Return SS
        End Function


        ''' <summary>
        ''' Yields the indexes 0 through Count-1 of dpx.TriaxialTests. StrengthEstimate is accepted
        ''' but does not filter anything; for example, three tests give {0, 1, 2}.
        ''' </summary>
        Public Function ReturnTriaxialTestIndexListBasedOnCriteria(ByRef StrengthEstimate As GeotacImporter.TriaxialStrengthEstimateSettings, ByRef dpx As TestDataHolder.ProjectTests) As List(Of Integer)
            Dim IndexList As New List(Of Integer)
            Dim Idx As Integer = -1

            For Each TXSoil As TestDataModule.TestRecord2 In dpx.TriaxialTests
                Idx += 1

                IndexList.Add(Idx)
            Next

            Return IndexList
        End Function
        ''' <summary>
        ''' Takes only the first raw result of each test and skips tests whose RawDataList is
        ''' Nothing. StrengthEstimate is not consulted.
        ''' </summary>
        Public Function ReturnTriaxialTestListBasedOnCriteria(ByRef StrengthEstimate As GeotacImporter.TriaxialStrengthEstimateSettings, ByRef dp As TestDataHolder.ProjectTests) As List(Of GeotacImporter.TriaxialTest)
            Dim TXList As New List(Of GeotacImporter.TriaxialTest)

            For Each TXSoil As TestDataModule.TestRecord2 In dp.TriaxialTests
                If TXSoil.RawDataList IsNot Nothing Then TXList.Add(TXSoil.RawDataList(0))
            Next

            Return TXList
        End Function
        ''' <summary>
        ''' Uses the same filter as ReturnTriaxialTestListBasedOnCriteria but keeps the whole test
        ''' record instead of its first raw result.
        ''' </summary>
        Public Function ReturnTriaxialGeoTestListBasedOnCriteria(ByRef StrengthEstimate As GeotacImporter.TriaxialStrengthEstimateSettings, ByRef dpx As TestDataHolder.ProjectTests) As List(Of TestDataModule.TestRecord2)
            Dim TXList As New List(Of TestDataModule.TestRecord2)

            For Each TXSoil As TestDataModule.TestRecord2 In dpx.TriaxialTests
                If TXSoil.RawDataList IsNot Nothing Then TXList.Add(TXSoil)
            Next

            Return TXList
        End Function
        ''' <summary>
        ''' Fills SS according to StrengthEstimate.CF_Type: 0 fits cohesion and friction from Mohr
        ''' circles, 1 fits a logarithmic relation, and 2 keeps the values already on SS. Any other
        ''' type leaves IsCalculated False. Whatever branch runs, the summary statistics are then
        ''' refreshed from the included tests. PopMessage only decides whether a failure shows a
        ''' message box.
        ''' </summary>
        Public Function EstimateCohesionFriction(ByRef TXList As List(Of GeotacImporter.TriaxialTest), ByRef StrengthEstimate As GeotacImporter.TriaxialStrengthEstimateSettings, ByRef SS As GeotacImporter.StrengthRecord, ByRef PopMessage As Boolean) As Boolean
            Dim C As Double
            Dim FR As Double
            Dim Qo As Double
            SS.IsCalculated = False

            Dim QO_Array() As Double
            Dim Nam As Integer


            Select Case StrengthEstimate.CF_Type
                Case 0
                    ' In cohesion-only mode the mean deviator stress of the included tests becomes
                    ' both Cohesion and Strength; for example, 80, 100 and 120 give 100. With no
                    ' included test, Nam stays -1 and IsCalculated stays False.
                    If StrengthEstimate.CF_UseConly Then
                        SS.FR = 0
                        Nam = -1
                        For t = 0 To TXList.Count - 1
                            If TXList(t).Include_InStats Then
                                Nam = Nam + 1
                                ReDim Preserve QO_Array(Nam)
                                QO_Array(Nam) = TXList(t).DeviatorStress
                            End If
                        Next
                        If Nam >= 0 Then
                            SS.Cohesion = StatisticsHelper.GetAverage(QO_Array)
                            SS.Strength = SS.Cohesion
                            SS.FR = 0
                            SS.IsCalculated = True
                        End If
                    Else
                        If StrengthEstimate.CF_ForceZero = False Then
                            ' EstimateC_FR returns the averaged Phi through its second parameter
                            ' and the arc tangent of the averaged TH through its third. Here C
                            ' therefore receives Phi and FR receives the angle, and Strength
                            ' treats FR as radians in Math.Cos.
                            If EstimateC_FR(TXList, C, FR) Then
                                SS.FR = FR
                                SS.Cohesion = C
                                SS.Strength = C * Math.Cos(FR)
                                SS.IsCalculated = True
                            Else
                                SS.IsCalculated = False
                                Dim msg = ""
                                If PopMessage Then MsgBox(msg, MsgBoxStyle.OkOnly, "Error")
                            End If
                        Else
                            ' With the intercept forced, the cohesion already on SS is held fixed
                            ' and only the friction is fitted through that point.
                            C = SS.Cohesion
                            If EstimateFR(TXList, C, FR) Then
                                SS.FR = FR
                                SS.Cohesion = SS.Cohesion
                                SS.Strength = C * Math.Cos(FR)
                                SS.IsCalculated = True
                            Else
                                SS.IsCalculated = False
                                Dim msg = ""
                                If PopMessage Then MsgBox(msg, MsgBoxStyle.OkOnly, "Error")
                            End If
                        End If
                    End If


                Case 1
                    If StrengthEstimate.CF_ForceZero = False Then
                        ' EstimateC_qp_Log returns the averaged InQo through its second parameter
                        ' and the averaged ExQo through its third. OverburdenPressure therefore
                        ' gets the ExQo average, and Depth4 gets the InQo average.
                        If EstimateC_qp_Log(TXList, C, Qo) Then
                            SS.OverburdenPressure = Qo
                            SS.Depth4 = C
                            SS.IsCalculated = True
                        Else
                            SS.IsCalculated = False
                            Dim msg = ""
                            If PopMessage Then MsgBox(msg, MsgBoxStyle.OkOnly, "Error")
                        End If
                    Else
                        ' SS.Strength is seeded from Cohesion and passed in as the fixed first
                        ' point. EstimateFR_qp_Log does not change that argument and returns its
                        ' fitted value in Qo.
                        SS.Strength = SS.Cohesion
                        If EstimateFR_qp_Log(TXList, SS.Strength, C, Qo) Then
                            SS.OverburdenPressure = Qo
                            SS.Depth4 = SS.Strength
                            SS.IsCalculated = True
                        Else
                            SS.IsCalculated = False
                            Dim msg = ""
                            If PopMessage Then MsgBox(msg, MsgBoxStyle.OkOnly, "Error")
                        End If
                    End If

                ' Manual mode: nothing is fitted, and the existing Cohesion and FR are accepted as
                ' calculated.
                Case 2
                    C = SS.Cohesion
                    FR = SS.FR
                    SS.IsCalculated = True

            End Select

            ' These arrays are collected whatever branch ran, including a failed fit, and they use
            ' included tests only.
            Dim N As Integer = -1
            Dim QF_Array() As Double
            Dim PF_Array() As Double
            Dim E1_Array() As Double

            For t = 0 To TXList.Count - 1
                If TXList(t).Include_InStats Then
                    N = N + 1
                    ReDim Preserve QF_Array(N)
                    ReDim Preserve PF_Array(N)
                    ReDim Preserve E1_Array(N)
                    QF_Array(N) = TXList(t).DeviatorStress
                    PF_Array(N) = TXList(t).Constants
                    E1_Array(N) = TXList(t).AxialStrain
                End If
            Next

            ' The averages and standard deviations of axial strain, Constants and deviator stress
            ' go into VoidRatio/Saturation, UnitWeight/Permeability and WaterContent/Porosity
            ' respectively. With no included test, these fields keep their previous values.
            If N >= 0 Then
                SS.VoidRatio = StatisticsHelper.GetAverage(E1_Array)
                SS.UnitWeight = StatisticsHelper.GetAverage(PF_Array)
                SS.WaterContent = StatisticsHelper.GetAverage(QF_Array)

                SS.Saturation = StatisticsHelper.GetStandardDeviation(E1_Array)
                SS.Permeability = StatisticsHelper.GetStandardDeviation(PF_Array)
                SS.Porosity = StatisticsHelper.GetStandardDeviation(QF_Array)

            End If
        End Function
        ''' <summary>
        ''' Returns True as soon as either flag is satisfied. With InStatsMustEqualTrue, any
        ''' non-empty array qualifies at its first element. IncludeChoiceMustBeTrue alone needs one
        ''' element with Include_InStats. An empty array (upper bound -1), or both flags False,
        ''' gives False.
        ''' </summary>
        Public Function CheckedTests(ByRef TXList() As GeotacImporter.TriaxialTest, InStatsMustEqualTrue As Boolean, IncludeChoiceMustBeTrue As Boolean) As Boolean
            Dim upper As Integer = TXList.GetUpperBound(0)
            Dim idx As Integer
            CheckedTests = False

            For idx = 0 To upper
                If (IncludeChoiceMustBeTrue) Then
                    If TXList(idx).Include_InStats Then
                        CheckedTests = True
                        Exit For
                    End If
                End If

                If InStatsMustEqualTrue Then
                    CheckedTests = True
                    Exit For
                End If

            Next

        End Function
        ''' <summary>
        ''' Averages the TH and Phi that GeometryHelpers.TangentOfTwoCircles returns for every pair
        ''' of included tests, each circle given by a test's Constants and DeviatorStress. At least
        ''' two included tests with a valid tangent are needed. Otherwise, or on any exception, the
        ''' result stays False.
        ''' </summary>
        Public Function EstimateC_FR(ByRef TXList As List(Of GeotacImporter.TriaxialTest), ByRef PMean_FR As Double, ByRef C As Double) As Boolean

            Dim m As Integer = -1
            Dim idx As Integer
            Dim Idx2 As Integer
            Dim validIdx As Boolean

            EstimateC_FR = False
            Dim iUpp As Integer = TXList.Count - 1

            Dim tanTH() As Double
            Dim tanPhi() As Double
            Dim Wt() As Double
            Dim WT_Tot As Double
            Dim tanTH_WT As Double
            Dim tanPhi_WT As Double


            Dim TH As Double
            Dim Phi As Double

            Try
                For idx = 0 To iUpp - 1
                    If TXList(idx).Include_InStats Then
                        For Idx2 = idx + 1 To iUpp
                            If TXList(Idx2).Include_InStats Then
                                validIdx = GeometryHelpers.TangentOfTwoCircles(TXList(idx).Constants, TXList(idx).DeviatorStress, TXList(Idx2).Constants, TXList(Idx2).DeviatorStress, TH, Phi)

                                If validIdx Then
                                    m = m + 1
                                    ReDim Preserve tanTH(m)
                                    ReDim Preserve tanPhi(m)
                                    ReDim Preserve Wt(m)
                                    tanTH(m) = TH
                                    tanPhi(m) = Phi
                                    ' Each pair is weighted by the gap in Constants, so widely
                                    ' separated circles count more. For example, weights 100 and
                                    ' 300 with TH values 0.5 and 0.7 average to (50+210)/400 =
                                    ' 0.65.
                                    Wt(m) = Math.Abs(TXList(idx).Constants - TXList(Idx2).Constants)
                                    WT_Tot = WT_Tot + Wt(m)
                                End If
                            End If
                        Next
                    End If
                Next


                If m >= 0 Then
                    For idx = 0 To m
                        tanTH_WT = tanTH_WT + tanTH(idx) * Wt(idx)
                        tanPhi_WT = tanPhi_WT + tanPhi(idx) * Wt(idx)
                    Next
                    ' Floating-point division does not throw, so a zero total weight (every valid
                    ' pair sharing the same Constants) reaches these lines without entering the
                    ' Catch.
                    TH = tanTH_WT / WT_Tot
                    Phi = tanPhi_WT / WT_Tot

                    ' Only TH passes through Math.Atan; Phi is returned as the weighted average
                    ' itself.
                    C = Math.Atan(TH)
                    PMean_FR = Phi
                    EstimateC_FR = True
                End If
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Fits one tangent per included test, from the fixed point (0, C) to that test's circle,
        ''' and weights it by |Constants - C|. The arc tangent of the weighted Phi is returned
        ''' through PMean_FR, and C itself is not changed. At least one included test must give a
        ''' valid tangent for the result to be True.
        ''' </summary>
        Public Function EstimateFR(ByRef TXList As List(Of GeotacImporter.TriaxialTest), ByRef C As Double, ByRef PMean_FR As Double) As Boolean
            Dim m As Integer = -1
            Dim idx As Integer

            EstimateFR = False
            Dim iUpp As Integer = TXList.Count - 1
            Dim Wt() As Double
            Dim WT_Tot As Double
            Dim tanTH_WT As Double
            Dim tanPhi_WT As Double
            Dim tanTH() As Double
            Dim tanPhi() As Double
            Dim TH As Double
            Dim Phi As Double

            Try
                For idx = 0 To iUpp

                    If TXList(idx).Include_InStats Then

                        If GeometryHelpers.TangentOfPointToCircle(0, C, TXList(idx).Constants, 0, TXList(idx).DeviatorStress, Phi) Then
                            m = m + 1
                            ReDim Preserve tanPhi(m)
                            ReDim Preserve tanTH(m)
                            ReDim Preserve Wt(m)
                            tanPhi(m) = Phi
                            ' tanTH holds C in every entry, so its weighted mean TH is just C and
                            ' is not used afterwards.
                            tanTH(m) = C
                            Wt(m) = Math.Abs(TXList(idx).Constants - C)
                            WT_Tot = WT_Tot + Wt(m)
                        End If
                    End If
                Next

                If m >= 0 Then
                    For idx = 0 To m
                        tanPhi_WT = tanPhi_WT + tanPhi(idx) * Wt(idx)
                        tanTH_WT = tanTH_WT + tanTH(idx) * Wt(idx)
                    Next
                    Phi = tanPhi_WT / WT_Tot
                    TH = tanTH_WT / WT_Tot


                    PMean_FR = Math.Atan(Phi)

                    EstimateFR = True
                End If
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Pairwise logarithmic counterpart of EstimateC_FR. GeometryHelpers.LN1_FIT receives the
        ''' deviator stress and Constants of both tests plus the value of e. Its two outputs are
        ''' averaged with the same Constants-gap weights. The averaged InQo is returned through the
        ''' second parameter and the averaged ExQo through C.
        ''' </summary>
        Public Function EstimateC_qp_Log(ByRef TXList As List(Of GeotacImporter.TriaxialTest), ByRef PMean_Manzari_Dafalias_a As Double, ByRef C As Double) As Boolean
            Dim m As Integer = -1
            Dim idx As Integer
            Dim Idx2 As Integer
            Dim validIdx As Boolean

            EstimateC_qp_Log = False
            Dim iUpp As Integer = TXList.Count - 1

            Dim InQo_Array() As Double
            Dim Qo_Array() As Double
            Dim W_Array() As Double
            Dim W_Tot As Double
            Dim W_InQo As Double

            Dim ExQo As Double
            Dim InQo As Double

            Dim tanPhi_WT As Double

            Try
                For idx = 0 To iUpp - 1
                    If TXList(idx).Include_InStats Then
                        For Idx2 = idx + 1 To iUpp
                            If TXList(Idx2).Include_InStats Then
                                validIdx = GeometryHelpers.LN1_FIT(TXList(idx).DeviatorStress, TXList(idx).Constants, TXList(Idx2).DeviatorStress, TXList(Idx2).Constants, ExQo, InQo, 2.71828182845905)

                                If validIdx Then
                                    m = m + 1
                                    ReDim Preserve Qo_Array(m)
                                    ReDim Preserve InQo_Array(m)
                                    ReDim Preserve W_Array(m)
                                    Qo_Array(m) = ExQo
                                    InQo_Array(m) = InQo
                                    W_Array(m) = Math.Abs(TXList(idx).Constants - TXList(Idx2).Constants)
                                    W_Tot = W_Tot + W_Array(m)
                                End If
                            End If
                        Next
                    End If
                Next

                If m >= 0 Then

                    For idx = 0 To m
                        W_InQo = W_InQo + Qo_Array(idx) * W_Array(idx)
                        tanPhi_WT = tanPhi_WT + InQo_Array(idx) * W_Array(idx)
                    Next
                    ExQo = W_InQo / W_Tot
                    InQo = tanPhi_WT / W_Tot

                    C = ExQo
                    PMean_Manzari_Dafalias_a = InQo
                    EstimateC_qp_Log = True
                End If
            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' Fits each included test against the fixed point (a, 0), where a is the value passed in,
        ''' and averages the ExQo outputs into PMean_Manzari_Dafalias_g. InQo_Array stores a itself,
        ''' so the second weighted mean is just a, and C is set to a on success. Any exception
        ''' leaves the result False.
        ''' </summary>
        Public Function EstimateFR_qp_Log(ByRef TXList As List(Of GeotacImporter.TriaxialTest), ByRef PMean_Manzari_Dafalias_a As Double, ByRef C As Double, ByRef PMean_Manzari_Dafalias_g As Double) As Boolean
            Dim m As Integer = -1

            Dim idx As Integer
            Dim Idx2 As Integer
            Dim validIdx As Boolean

            EstimateFR_qp_Log = False
            Dim iUpp As Integer = TXList.Count - 1

            Dim InQo_Array() As Double
            Dim Qo_Array() As Double
            Dim W_Array() As Double
            Dim W_Tot As Double
            Dim W_InQo As Double
            Dim W_ExQo As Double
            Dim ExQo As Double
            Dim InQo As Double


            Try
                For idx = 0 To iUpp
                    If TXList(idx).Include_InStats Then
                        validIdx = GeometryHelpers.LN1_FIT(PMean_Manzari_Dafalias_a, 0, TXList(idx).DeviatorStress, TXList(idx).Constants, ExQo, InQo, 2.71828182845905)

                        If validIdx Then
                            m = m + 1
                            ReDim Preserve Qo_Array(m)
                            ReDim Preserve InQo_Array(m)
                            ReDim Preserve W_Array(m)
                            Qo_Array(m) = ExQo
                            InQo_Array(m) = PMean_Manzari_Dafalias_a
                            W_Array(m) = Math.Abs(TXList(Idx2).Constants - TXList(idx).Constants)
                            W_Tot = W_Tot + W_Array(m)
                        End If
                    End If
                Next


                If m >= 0 Then

                    For idx = 0 To m
                        W_InQo = W_InQo + Qo_Array(idx) * W_Array(idx)
                        W_ExQo = W_ExQo + InQo_Array(idx) * W_Array(idx)
                    Next
                    ExQo = W_InQo / W_Tot
                    InQo = W_ExQo / W_Tot

                    PMean_Manzari_Dafalias_g = ExQo
                    C = PMean_Manzari_Dafalias_a
                    EstimateFR_qp_Log = True
                End If
            Catch ex As Exception

            End Try
        End Function
    End Class

End Module
