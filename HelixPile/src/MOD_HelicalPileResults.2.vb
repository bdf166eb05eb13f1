Partial Module MOD_HelicalPileResults
    Partial Public Class HelicalPileResults
        Public PYCurves2() As MOD_HelicalPileResults.PYresponse
        ''' <summary>
        ''' Reset to zero and then filled by SetMaxMinValuesFromAllStages. The per-stage maxima
        ''' start at zero, so this and MaxMomentYY, MaxMomentComb and MaxDxy are never negative.
        ''' </summary>
        Public MaxMomentXX As Double
        Public MaxMomentYY As Double
        Public MaxMomentComb As Double
        Public MaxDxy As Double
        ''' <summary>
        ''' Set by SetMaxMinValuesFromAllStages from GetMaxDz, which starts at zero, so it stays 0
        ''' when every DZ is negative. GetReportDZ reads it together with MinDz.
        ''' </summary>
        Public MaxDz As Double
        ''' <summary>
        ''' The counterpart of MaxDz, filled from GetMinDz. It is never positive, because the
        ''' running minimum starts at zero.
        ''' </summary>
        Public MinDz As Double
        Public StageRatioA() As Double
        Public StageRatioB() As Double
        Public EnvelopeRatioA As Double
        Public EnvelopeRatioB As Double
        Public StageInclination() As Double
        Public ShowTorqueGraph As Boolean
        Public frcCOMPARISON() As Double
        Public m_FX_mainPile() As Double
        Public m_FXcomp() As Double
        Public QuCompression() As Double
        Public QuTension() As Double
        Public QStatic() As Double
        Public QLimit() As Double
        Public SecondaryStressCheck() As Double
        Public TopCalculation() As String
        Public BottomCalculation() As String
        Public Ztot() As Double
        Public ImpactEnergy As Double
        Public ToePenetration() As Double
        Public HasFEM As Boolean
        Public Fy() As Double
        Public Fy_Grouted() As Double
        Public DurationFactors() As Double
        Public Beta() As Double
        Public UNFACTOREDCRACKINGCapacity() As Double
        Public InstallationStressCheck() As Double
        Public InstallationStressCheckPlastic() As Double
        Public HasCapacityRatio As Boolean
        Public CapacityRatio As Double
        Public SelectedStageIndex As Integer
        Public OverloadValues() As Double
        Public staticLoadSolSummary As LoadSolutionSummary
        Public FoundationAnalysis As LoadSolutionSummary
        Public AnalysisResults() As LateralStiffnessResult
        ''' <summary>
        ''' Resizes every point through RedimStressPoint. pointCount is an upper bound, so each
        ''' per-point array ends with pointCount + 1 slots. A Nothing array is left untouched.
        ''' </summary>
        Public Sub RedimStressPoints(ByRef points() As StressPoint, ByRef pointCount As Integer)
            If points IsNot Nothing Then
                For i As Integer = 0 To points.GetUpperBound(0)
                    RedimStressPoint(points(i), pointCount)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Envelope over every stage index of StressPoints, which must already be allocated. The
        ''' running maximum starts at 0, so the result is never negative.
        ''' </summary>
        Public Function GetMaxAbsShearXX() As Double
            Dim maxValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                maxValue = Math.Max(maxValue, GetMaxAbsShearXX(stage))
            Next
            Return maxValue
        End Function
        ''' <summary>
        ''' A stage whose PYpileRES is Nothing counts as 0. Other stages are handed on to
        ''' GetMaxAbsShear.
        ''' </summary>
        Public Function GetMaxAbsShearXX(ByRef stage As Integer) As Double
            If StressPoints(stage).PYpileRES Is Nothing Then Return 0
            Return GetMaxAbsShear(stage)
        End Function
        Public Function GetMaxAbsShearXY() As Double
            Dim maxValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                maxValue = Math.Max(maxValue, GetMaxAbsShearXY(stage))
            Next
            Return maxValue
        End Function
        ''' <summary>
        ''' Takes the resultant of the XX and YY shears at both the top and the bottom of each
        ''' result. For example, VTOP_XX = 3 and VTOP_YY = 4 give 5. Because the components are
        ''' squared, their signs do not matter.
        ''' </summary>
        Public Function GetMaxAbsShearXY(ByRef stage As Integer) As Double
            Dim result As Double, maxValue As Double = 0
            If StressPoints(stage).PYpileRES Is Nothing Then
                result = 0
            Else
                For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                    maxValue = Math.Max(maxValue, Math.Sqrt(StressPoints(stage).PYpileRES(i).VTOP_XX ^ 2 + StressPoints(stage).PYpileRES(i).VTOP_YY ^ 2))
                    maxValue = Math.Max(maxValue, Math.Sqrt(StressPoints(stage).PYpileRES(i).VBOT_XX ^ 2 + StressPoints(stage).PYpileRES(i).VBOT_YY ^ 2))
                Next
                result = maxValue
            End If
            Return result
        End Function
        Public Function GetMaxAbsDxy() As Double
            Dim maxValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                maxValue = Math.Max(maxValue, GetMaxAbsDxy(stage))
            Next
            Return maxValue
        End Function
        ''' <summary>
        ''' Resultant lateral displacement per result. For example, DX = 0.6 and DY = 0.8 give 1.0.
        ''' A stage with no PY results gives 0.
        ''' </summary>
        Public Function GetMaxAbsDxy(ByRef stage As Integer) As Double
            Dim result As Double, maxValue As Double = 0
            If StressPoints(stage).PYpileRES Is Nothing Then
                result = 0
            Else
                For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                    maxValue = Math.Max(maxValue, Math.Sqrt(StressPoints(stage).PYpileRES(i).DX ^ 2 + StressPoints(stage).PYpileRES(i).DY ^ 2))
                Next
                result = maxValue
            End If
            Return result
        End Function
        ''' <summary>
        ''' Returns whichever stored extreme has the larger magnitude, keeping its sign. With MinDz
        ''' = -0.02 and MaxDz = 0.015, |-0.02| is not below 0.015, so -0.02 is returned. Equal
        ''' magnitudes also return MinDz. The result is only current after
        ''' SetMaxMinValuesFromAllStages.
        ''' </summary>
        Public Function GetReportDZ() As Double
            Dim result As Double
            Dim minValue As Double = MinDz
            Dim maxValue As Double = MaxDz
            If Math.Abs(minValue) < maxValue Then
                result = maxValue
            Else
                result = minValue
            End If
            Return result
        End Function
        ''' <summary>
        ''' The same choice as the stored version, but it recomputes the extremes of one stage from
        ''' its PY results instead of reading MinDz and MaxDz.
        ''' </summary>
        Public Function GetReportDZ(ByRef stage As Integer) As Double
            Dim result As Double
            Dim minValue As Double = GetMinDz(stage)
            Dim maxValue As Double = GetMaxDz(stage)
            If Math.Abs(minValue) < maxValue Then
                result = maxValue
            Else
                result = minValue
            End If
            Return result
        End Function
        Public Function GetMaxDz() As Double
            Dim maxValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                maxValue = Math.Max(maxValue, GetMaxDz(stage))
            Next
            Return maxValue
        End Function
        ''' <summary>
        ''' A signed maximum, not an absolute one. Because it starts at 0, a stage whose DZ values
        ''' are all negative reports 0 here, and its extreme shows up only through GetMinDz.
        ''' </summary>
        Public Function GetMaxDz(ByRef stage As Integer) As Double
            Dim result As Double, maxValue As Double = 0
            If StressPoints(stage).PYpileRES Is Nothing Then
                result = 0
            Else
                For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                    maxValue = Math.Max(maxValue, StressPoints(stage).PYpileRES(i).DZ)
                Next
                result = maxValue
            End If
            Return result
        End Function
        Public Function GetMinDz() As Double
            Dim minValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                minValue = Math.Min(minValue, GetMinDz(stage))
            Next
            Return minValue
        End Function
        ''' <summary>
        ''' A signed minimum starting at 0. A stage whose DZ values are all positive therefore
        ''' reports 0.
        ''' </summary>
        Public Function GetMinDz(ByRef stage As Integer) As Double
            Dim result As Double, minValue As Double = 0
            If StressPoints(stage).PYpileRES Is Nothing Then
                result = 0
            Else
                For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                    minValue = Math.Min(minValue, StressPoints(stage).PYpileRES(i).DZ)
                Next
                result = minValue
            End If
            Return result
        End Function
        ''' <summary>
        ''' Walks the points in order and measures the straight-line distance in the X-Z plane from
        ''' point 0 to point i, ignoring Y. It returns the capacity of the first point at or beyond
        ''' depth. With X all 0, Z = 0, 1, 2 and depth = 1.5, i = 2 is chosen. A direction of zero
        ''' or less selects McapXX, and anything else selects McapYY. A depth past the last point
        ''' gives 0. X, Z and PYpileRES are indexed together, and PYpileRES must not be Nothing.
        ''' </summary>
        Public Function GetMcapAtDepth(ByRef depth As Double, ByRef stage As Integer, ByRef direction As Integer) As Double
            Dim capacity As Double
            For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                If Math.Sqrt((StressPoints(stage).X(0) - StressPoints(stage).X(i)) ^ 2 + (StressPoints(stage).Z(0) - StressPoints(stage).Z(i)) ^ 2) >= depth Then
                    If direction <= 0 Then
                        capacity = StressPoints(stage).PYpileRES(i).McapXX
                    Else
                        capacity = StressPoints(stage).PYpileRES(i).McapYY
                    End If
                    Return capacity
                End If
            Next
            Return 0
        End Function
        ''' <summary>
        ''' Uses the same first-point-at-or-beyond-depth search as GetMcapAtDepth. It has no
        ''' direction argument and always returns VcapXX. A depth past the last point gives 0.
        ''' </summary>
        Public Function GetVcapAtDepth(ByRef depth As Double, ByRef stage As Integer) As Double
            For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                If Math.Sqrt((StressPoints(stage).X(0) - StressPoints(stage).X(i)) ^ 2 + (StressPoints(stage).Z(0) - StressPoints(stage).Z(i)) ^ 2) >= depth Then
                    Return StressPoints(stage).PYpileRES(i).VcapXX
                End If
            Next
            Return 0
        End Function
        ''' <summary>
        ''' Treats PY as ordered by ascending M. A target above the last moment is clamped to the
        ''' last Fx. Otherwise the first pair of points that brackets the target is passed to
        ''' GeometryHelpers.Find_VALinBetweenX. With M = 0, 10, 20, a target of 25 returns PY(2).Fx,
        ''' and a target of 10 matches the pair (0, 10) first. A target below the first moment
        ''' returns 0.
        ''' </summary>
        Public Function ReturnLateralFxAtMoment(ByRef results As MOD_HelicalPileResults.LateralPileStagePYresults, ByRef targetMoment As Double) As Double
            Dim result As Double
            Dim lastPoint As Integer = results.PY.GetUpperBound(0)
            Dim lastMoment As Double = results.PY(lastPoint).M
            If targetMoment > lastMoment Then
                result = results.PY(lastPoint).Fx
            Else
                For i As Integer = 0 To lastPoint - 1
                    If targetMoment >= results.PY(i).M And targetMoment <= results.PY(i + 1).M Then
                        Return GeometryHelpers.Find_VALinBetweenX(targetMoment, results.PY(i).M, results.PY(i).Fx, results.PY(i + 1).M, results.PY(i + 1).Fx)
                    End If
                Next
                result = 0
            End If
            Return result
        End Function
        ''' <summary>
        ''' Builds a string grid indexed (column, row) with four columns. Row 0 holds the headers,
        ''' row 1 holds the labels built from info, and rows 2 onwards hold one point each: depth,
        ''' minimum moment, maximum moment and shear. The point count is the largest PYpileRES upper
        ''' bound over the requested stages. For example, an upper bound of 9 gives lastRow = 11,
        ''' that is 12 rows.
        ''' </summary>
        Public Function GenerateEnvelopeCustomTable(ByRef firstStage As Integer, ByRef lastStage As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2, applyFactor As Boolean, ByRef section As SummaryTableBuilder.DesignSection, Optional ByRef title As String = "") As String(,)
            Dim lastPoint As Integer = -1
            Dim lastRow As Integer
            Dim table(,) As String
            For stage As Integer = firstStage To lastStage
                If StressPoints(stage).PYpileRES IsNot Nothing Then
                    lastPoint = Math.Max(lastPoint, StressPoints(stage).PYpileRES.GetUpperBound(0))
                End If
            Next
            ' When no stage has PY results, lastPoint stays -1. The table then has only the two
            ' heading rows and the data block below is skipped.
            lastRow = 2 + lastPoint
            ReDim table(3, lastRow)
            table(0, 0) = title & TextDecoder.Decode("", 62354) & info.Panel & TextDecoder.Decode("", 61153)
            table(1, 0) = TextDecoder.Decode("", 60147)
            table(2, 0) = TextDecoder.Decode("", 57840)
            table(3, 0) = TextDecoder.Decode("", 59731)
            table(0, 1) = TextDecoder.Decode("", 58738) & info.Panel & TextDecoder.Decode("", 61153)
            table(1, 1) = TextDecoder.Decode("", 58738) & info.Packaging & TextDecoder.Decode("", 61153)
            table(2, 1) = TextDecoder.Decode("", 58738) & info.Packaging & TextDecoder.Decode("", 61153)
            table(3, 1) = TextDecoder.Decode("", 58738) & info.Material & TextDecoder.Decode("", 61153)
            If lastPoint >= 0 Then
                Dim maxMoments(lastPoint) As Double
                Dim minMoments(lastPoint) As Double
                Dim shears(lastPoint) As Double
                ' These arrays are passed ByRef and are re-dimensioned and zeroed inside the
                ' envelope subs, which size them from firstStage's point count. The sizes given
                ' here are therefore replaced.
                SetEnvelopeMoments(firstStage, lastStage, minMoments, maxMoments, applyFactor, section)
                SetEnvelopeShears(firstStage, lastStage, shears, applyFactor, section)
                Dim row As Integer
                For i As Integer = 0 To lastPoint
                    row = i + 2
                    ' The depth column always comes from firstStage and is rounded to 3 decimals.
                    ' Moments are rounded to info.Flags decimals and shears to info.Style
                    ' decimals.
                    table(0, row) = CStr(Math.Round(StressPoints(firstStage).Z(i), 3))
                    table(1, row) = CStr(Math.Round(minMoments(i), info.Flags))
                    table(2, row) = CStr(Math.Round(maxMoments(i), info.Flags))
                    table(3, row) = CStr(Math.Round(shears(i), info.Style))
                Next
            End If
            Return table
        End Function
        ''' <summary>
        ''' Recomputes all summary extremes from every stage. The fields are zeroed first so that
        ''' values from a previous run cannot survive. STRmax is the exception: it is combined with
        ''' its own previous value, so it can only grow across calls.
        ''' </summary>
        Public Sub SetMaxMinValuesFromAllStages()
            MaxShearXX = 0
            MaxShearYY = 0
            MaxShearXY = 0
            MaxMomentXX = 0
            MaxMomentYY = 0
            MaxMomentComb = 0
            Dxmax = 0
            Dymax = 0
            MaxDxy = 0
            MaxDz = 0
            MinDz = 0
            STRmax = Math.Max(STRmax, GeometryHelpers.Array_FindMax(StressCheck))
            ' Rmax comes from Fx and Rmin from FxTension, each as a whole-array extreme.
            Rmax = GeometryHelpers.Array_FindMax(Fx)
            Rmin = GeometryHelpers.Array_FindMin(FxTension)
            MaxMomentComb = GetMaxAbsMomentComb()
            MaxMomentXX = GetMaxAbsMomentXX()
            MaxMomentYY = GetMaxAbsMomentYY()
            MaxShearXX = GetMaxAbsShearXX()
            MaxShearYY = GetMaxAbsShearYY()
            MaxShearXY = GetMaxAbsShearXY()
            MaxDxy = GetMaxAbsDxy()
            Dxmax = GetMaxDx()
            Dymax = GetMaxDy()
            MaxDz = GetMaxDz()
            MinDz = GetMinDz()
        End Sub
        ''' <summary>
        ''' Multiplies the stage's Fx, M and FxTension entries and all of its element results by
        ''' factor. Each part sits in its own Try, so a failure in the first does not stop the
        ''' second, and any exception is discarded. The scaling is cumulative: applying 1.5 twice
        ''' gives 2.25.
        ''' </summary>
        Public Sub AmplifyResults(ByRef stage As Integer, ByRef factor As Double)
            Try
                Fx(stage) *= factor
                M(stage) *= factor
                FxTension(stage) *= factor
            Catch ex As Exception
            End Try
            Try
                If StressPoints IsNot Nothing Then
                    AmplifyStressPointResults(StressPoints(stage), factor)
                End If
            Catch ex As Exception
            End Try
        End Sub
        Public UltimateSTR() As Double
        Public FactoredLoad() As Double
        Public DesignLoad() As Double
        Public GeoCapacity() As Double
        Public StrCapacity() As Double
        Public StabilityRatio() As Double
        Public LengthRatio() As Double
        Public CriticalLength() As Double
        Public CorrosionRate() As Double
        Public HeadResponse() As PileEndResponse
        Public TipResponse() As PileEndResponse
        ''' <summary>
        ''' Like the maxima above, these are zeroed and refilled by SetMaxMinValuesFromAllStages.
        ''' </summary>
        Public MaxShearXX As Double
        Public MaxShearYY As Double
        Public MaxShearXY As Double
        Public Dxmax As Double
        Public Dymax As Double
        Public CumulativeLossFactored() As Double
        ''' <summary>
        ''' Builds a per-point envelope of the largest absolute XX shear, top or bottom, across the
        ''' stage range. A negative firstStage means stage 0, and a negative lastStage means the
        ''' last index of IsActive. With applyFactor set, each stage is scaled by its FS_STR_Wall.
        ''' For example, VTOP_XX = -12 with a factor of 1.5 gives 18.
        ''' </summary>
        Public Sub SetEnvelopeShears(ByRef firstStage As Integer, ByRef lastStage As Integer, ByRef shears() As Double, ByRef applyFactor As Boolean, ByRef section As SummaryTableBuilder.DesignSection)
            Dim startStage As Integer = 0
            Dim endStage As Integer = IsActive.GetUpperBound(0)
            If lastStage >= 0 Then
                endStage = lastStage
            End If
            If firstStage >= 0 Then
                startStage = firstStage
            End If
            ' The point count is taken from firstStage, and every stage in the range is read with
            ' that same count. The ReDim below zeroes the envelope, so it is never negative.
            Dim lastPoint As Integer = StressPoints(firstStage).PYpileRES.GetUpperBound(0)
            ReDim shears(lastPoint)
            Dim factor As Double
            For stage As Integer = startStage To endStage
                factor = 1
                If applyFactor Then
                    factor = section.Stages(stage).FS_STR_Wall
                End If
                For i As Integer = 0 To lastPoint
                    shears(i) = Math.Max(shears(i), Math.Abs(StressPoints(stage).PYpileRES(i).VTOP_XX * factor))
                    shears(i) = Math.Max(shears(i), Math.Abs(StressPoints(stage).PYpileRES(i).VBOT_XX * factor))
                Next
            Next
        End Sub
        ''' <summary>
        ''' Sizes every per-point array to pointCount + 1 slots. Plain ReDim discards existing
        ''' contents, so the point's data must be refilled afterwards. The point is passed ByRef, so
        ''' the caller's structure or array element is the one changed.
        ''' </summary>
        Public Sub RedimStressPoint(ByRef point As StressPoint, ByRef pointCount As Integer)
            ReDim point.c(pointCount)
            ReDim point.X(pointCount)
            ReDim point.Y(pointCount)
            ReDim point.Z(pointCount)
            ReDim point.Omega(pointCount)
            ReDim point.NHsectionID(pointCount)
            ReDim point.percentageL(pointCount)
            ReDim point.Lid(pointCount)
            ReDim point.PER(pointCount)
            ReDim point.SHeff(pointCount)
            ReDim point.SVeff(pointCount)
            ReDim point.SVtot(pointCount)
            ReDim point.fr(pointCount)
            ReDim point.tf_shaft(pointCount)
            ReDim point.tf_shaftForTorque(pointCount)
            ReDim point.tf_cylinder(pointCount)
            ReDim point.q(pointCount)
            ReDim point.U(pointCount)
            ReDim point.SL(pointCount)
            ReDim point.OCR(pointCount)
            ' Only the two diameter arrays use Preserve. They keep their existing values up to the
            ' new size, and any added slots are zero.
            ReDim Preserve point.D_Shaft(pointCount)
            ReDim Preserve point.D_Cylinder(pointCount)
            ReDim point.MyXML(pointCount)
            ReDim point.PYpileRES(pointCount)
            ReDim point.AxialSpring(pointCount)
            ReDim point.AxialSpringTension(pointCount)
            ReDim point.MySurfaceAng(pointCount)
            ReDim point.KaLat(pointCount)
            ReDim point.KhLat(pointCount)
            ReDim point.KpLat(pointCount)
            ReDim point.N60(pointCount)
            ReDim point.N60_NotDepthCorrected(pointCount)
            ReDim point.Nspt(pointCount)
        End Sub
        Public Function GetMaxAbsShearYY() As Double
            Dim maxValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                maxValue = Math.Max(maxValue, GetMaxAbsShearYY(stage))
            Next
            Return maxValue
        End Function
        ''' <summary>
        ''' Unlike GetMaxAbsShearXY, this takes the absolute value of the YY component alone, at the
        ''' top and the bottom of each result.
        ''' </summary>
        Public Function GetMaxAbsShearYY(ByRef stage As Integer) As Double
            Dim result As Double, maxValue As Double = 0
            If StressPoints(stage).PYpileRES Is Nothing Then
                result = 0
            Else
                For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                    maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).VTOP_YY))
                    maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).VBOT_YY))
                Next
                result = maxValue
            End If
            Return result
        End Function
        Public Function GetMaxDx() As Double
            Dim maxValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                maxValue = Math.Max(maxValue, GetMaxDx(stage))
            Next
            Return maxValue
        End Function
        ''' <summary>
        ''' The maximum absolute DX per stage, ignoring DY. A stage with no PY results gives 0.
        ''' </summary>
        Public Function GetMaxDx(ByRef stage As Integer) As Double
            Dim result As Double, maxValue As Double = 0
            If StressPoints(stage).PYpileRES Is Nothing Then
                result = 0
            Else
                For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                    maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).DX))
                Next
                result = maxValue
            End If
            Return result
        End Function
        Public Function GetMaxDy() As Double
            Dim maxValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                maxValue = Math.Max(maxValue, GetMaxDy(stage))
            Next
            Return maxValue
        End Function
        ''' <summary>
        ''' The maximum absolute DY per stage, ignoring DX. A stage with no PY results gives 0.
        ''' </summary>
        Public Function GetMaxDy(ByRef stage As Integer) As Double
            Dim result As Double, maxValue As Double = 0
            If StressPoints(stage).PYpileRES Is Nothing Then
                result = 0
            Else
                For i As Integer = 0 To StressPoints(stage).PYpileRES.GetUpperBound(0)
                    maxValue = Math.Max(maxValue, Math.Abs(StressPoints(stage).PYpileRES(i).DY))
                Next
                result = maxValue
            End If
            Return result
        End Function
        ''' <summary>
        ''' A signed moment envelope: for each point it keeps the most positive and the most
        ''' negative XX moment, top or bottom, across the stage range. The arrays are re-dimensioned
        ''' to zeros, so maxima never fall below 0 and minima never rise above 0. MTOP_XX = -30 and
        ''' MBOT_XX = 20 with a factor of 1.2 give max 24 and min -36. The stage-range defaults
        ''' match SetEnvelopeShears.
        ''' </summary>
        Public Sub SetEnvelopeMoments(ByRef firstStage As Integer, ByRef lastStage As Integer, ByRef minMoments() As Double, ByRef maxMoments() As Double, ByRef applyFactor As Boolean, ByRef section As SummaryTableBuilder.DesignSection)
            Dim startStage As Integer = 0
            Dim endStage As Integer = IsActive.GetUpperBound(0)
            If lastStage >= 0 Then
                endStage = lastStage
            End If
            If firstStage >= 0 Then
                startStage = firstStage
            End If
            Dim lastPoint As Integer = StressPoints(firstStage).PYpileRES.GetUpperBound(0)
            ReDim minMoments(lastPoint)
            ReDim maxMoments(lastPoint)
            Dim factor As Double
            For stage As Integer = startStage To endStage
                factor = 1
                If applyFactor Then
                    factor = section.Stages(stage).FS_STR_Wall
                End If
                For i As Integer = 0 To lastPoint
                    maxMoments(i) = Math.Max(maxMoments(i), StressPoints(stage).PYpileRES(i).MTOP_XX * factor)
                    maxMoments(i) = Math.Max(maxMoments(i), StressPoints(stage).PYpileRES(i).MBOT_XX * factor)
                    minMoments(i) = Math.Min(minMoments(i), StressPoints(stage).PYpileRES(i).MTOP_XX * factor)
                    minMoments(i) = Math.Min(minMoments(i), StressPoints(stage).PYpileRES(i).MBOT_XX * factor)
                Next
            Next
        End Sub
        ''' <summary>
        ''' Shared, so it can scale any StressPoint. A point without PY results is left unchanged.
        ''' </summary>
        Public Shared Sub AmplifyStressPointResults(ByRef point As StressPoint, ByRef factor As Double)
            If point.PYpileRES IsNot Nothing Then
                For i As Integer = 0 To point.PYpileRES.GetUpperBound(0)
                    AmplifyPYStressResult(point.PYpileRES(i), factor)
                Next
            End If
        End Sub
        ''' <summary>
        ''' Scales moments, shears and both axial forces in place through ByRef. The displacements
        ''' and capacities are not touched.
        ''' </summary>
        Public Shared Sub AmplifyPYStressResult(ByRef result As PYpileResult, ByRef factor As Double)
            result.MTOP_XX *= factor
            result.MTOP_YY *= factor
            result.MBOT_XX *= factor
            result.MBOT_YY *= factor
            result.VTOP_XX *= factor
            result.VTOP_YY *= factor
            result.VBOT_XX *= factor
            result.VBOT_YY *= factor
            result.Paxial *= factor
            result.PaxialBot *= factor
        End Sub
        ''' <summary>
        ''' Per-stage values come from ReturnMaxLatMoment. As in the other envelopes, the running
        ''' maximum starts at 0.
        ''' </summary>
        Public Function GetMaxAbsMomentXX() As Double
            Dim maxValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                maxValue = Math.Max(maxValue, ReturnMaxLatMoment(stage))
            Next
            Return maxValue
        End Function
        Public Function GetMaxAbsMomentYY() As Double
            Dim maxValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                maxValue = Math.Max(maxValue, ReturnMaxLatMomentYY(stage))
            Next
            Return maxValue
        End Function
        Public Function GetMaxAbsMomentComb() As Double
            Dim maxValue As Double = 0
            For stage As Integer = 0 To StressPoints.GetUpperBound(0)
                maxValue = Math.Max(maxValue, ReturnMaxLatMomentComb(stage))
            Next
            Return maxValue
        End Function
    End Class
    Partial Public Structure StressPoint
        ''' <summary>
        ''' STATIC is written in brackets because Static is a Visual Basic keyword. The members take
        ''' the implicit values 0 to 4 in the order listed.
        ''' </summary>
        Public Enum Analysistype
            [STATIC]
            STATICImposedDisp
            DYNAMIC
            DYNAMICwithEarthquake
            DYNAMICImposedDisp
        End Enum
    End Structure
End Module
