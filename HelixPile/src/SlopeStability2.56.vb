Partial Friend Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' بررسی وجود لایه‌های نرم در شعاع استوانه لغزش
        ''' </summary>
        Public Shared Function HasSoftLayers(ByRef f As SummaryTableBuilder.DesignSection, ByVal CurrentCenterIndex As Integer, ByRef j As CountryLookup.ProjectModel) As Boolean
            Try

                If f.BoringIndex < 0 OrElse f.BoringIndex >= j.Borings.Count Then
                    Return False
                End If

                Dim softCohesionThreshold As Double = 316
                Dim softRatioThreshold As Double = 0.95

                If f.ProjectInfo.UnitSystem <> eUnitSystem.SI Then
                    softCohesionThreshold *= UnitConversions.DetermineUnitConvertorStress(eUnitSystem.SI, f.ProjectInfo.UnitSystem)
                End If

                ' The search band extends 60 units past each side of the section. It reaches down
                ' to the section Bottom.
                Dim xMin As Double = f.ProjectInfo.Left - 60
                Dim xMax As Double = f.ProjectInfo.Right + 60
                Dim yMin As Double = f.ProjectInfo.Bottom

                ' محاسبه سطح زمین برای محدود کردن جستجو
                Dim u As Double = (xMin + xMax) / 2
                ' The ground level at the band centre sets the depth of the elevation list for
                ' every sample. The ground at each sample x is only used for the 2-unit cover
                ' test.
                Dim SurfaceElevation As Double = SurfaceCalculations.Y_SurfaceGeneral(CurrentCenterIndex, u, f, j)
                Dim TestDepth As Double = Math.Abs(SurfaceElevation - yMin)

                Dim focusAreaSampleCount As Integer = 16
                Dim focusXPointSpacing As Double = (xMax - xMin) / focusAreaSampleCount

                Dim SearchConfig As New SoilCodeDefaults.SoilCodeSet()


                If f.UseCustomLineMode = False Then

                    Dim CurrentBoring As BoringHelpers.Boring = j.Borings(f.BoringIndex)
                    If CurrentBoring Is Nothing Then Return False


                    ' برای سطوح لغزش منحصراً گردشی، تولید سطوح جستجو با لحاظ جستجوی لایه‌های نرم
                    Dim XTest_SearchElevations As List(Of Double) = CurrentBoring.GenerateLayerAwareSearchElevations(SurfaceElevation, TestDepth)

                    If XTest_SearchElevations.Count = 0 Then Return False

                    ' The loop is inclusive, giving 17 x positions with both ends included. For
                    ' example, Left 0 and Right 40 give xMin -60, xMax 100 and spacing 10, so
                    ' samples fall at -60, -50, ..., 100.
                    For SamplePointIndex As Integer = 0 To focusAreaSampleCount

                        Dim CurrentXPointXLeft As Double = xMin + CDbl(SamplePointIndex) * focusXPointSpacing


                        For curSearchIndex = 0 To XTest_SearchElevations.Count - 1
                            Try
                                Dim SearchElevation As Double = XTest_SearchElevations(curSearchIndex)
                                If SearchElevation < yMin Then Continue For

                                Dim SoilAtSearchElevationXLeft As Double = SurfaceCalculations.Y_SurfaceGeneral(CurrentCenterIndex, CurrentXPointXLeft, f, j)

                                ' Elevations within 2 units of the ground at this x, or above it,
                                ' are skipped. Only buried soil is tested.
                                If SearchElevation > SoilAtSearchElevationXLeft - 2 Then Continue For

                                Dim CurrentSoilG As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(CurrentCenterIndex, CurrentXPointXLeft, SearchElevation, f, CurrentBoring, j.Sleeves, SearchConfig, True, f.UseCustomLineMode, False, False, Nothing, j, 15)

                                If Not CurrentSoilG Is Nothing Then

                                    ' The cohesion of the returned layer is multiplied by w before
                                    ' the softness test. The thresholds are applied to the scaled
                                    ' value.
                                    CurrentSoilG.Cohesion = CurrentSoilG.Cohesion * f.ProjectInfo.w

                                    ' محاسبه فاکتور سخت‌شدگی
                                    Dim HardnessFactor As Double = CalculateSoftnessFactor(CurrentSoilG, softCohesionThreshold, softRatioThreshold)

                                    ' The first sample scoring 0.3 or more ends the whole search
                                    ' with True. Order only affects speed, not the result.
                                    If HardnessFactor >= 0.3 Then
                                        Return True
                                    End If

                                End If

                            Catch Exps As Exception
                                ' A failure at one elevation only skips that elevation.
                                Continue For
                            End Try
                        Next

                    Next


                Else
                    For SamplePointIndex As Integer = 0 To focusAreaSampleCount

                        Dim XTest As Double = xMin + CDbl(SamplePointIndex) * focusXPointSpacing

                        Dim CurrentBoring As BoringHelpers.Boring = f.BoringAtX(XTest, CurrentCenterIndex, j.Sleeves, j.Borings, j, False)

                        ' برای سطوح لغزش منحصراً گردشی، تولید سطوح جستجو با لحاظ جستجوی لایه‌های نرم
                        Dim XTest_SearchElevations As List(Of Double) = CurrentBoring.GenerateLayerAwareSearchElevations(SurfaceElevation, TestDepth)

                        ' An empty elevation list for any one sample ends the whole check with
                        ' False, not just that sample.
                        If XTest_SearchElevations.Count = 0 Then Return False

                        For curSearchIndex = 0 To XTest_SearchElevations.Count - 1
                            Try
                                Dim SearchElevation As Double = XTest_SearchElevations(curSearchIndex)
                                If SearchElevation < yMin Then Continue For

                                Dim SoilAtSearchElevationXLeft As Double = SurfaceCalculations.Y_SurfaceGeneral(CurrentCenterIndex, XTest, f, j)

                                If SearchElevation > SoilAtSearchElevationXLeft - 2 Then Continue For

                                Dim CurrentSoilG As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(CurrentCenterIndex, XTest, SearchElevation, f, CurrentBoring, j.Sleeves, SearchConfig, True, f.UseCustomLineMode, False, False, Nothing, j, 15)

                                If Not CurrentSoilG Is Nothing Then
                                    CurrentSoilG.Cohesion = CurrentSoilG.Cohesion * f.ProjectInfo.w
                                    ' محاسبه فاکتور سخت‌شدگی
                                    Dim HardnessFactor As Double = CalculateSoftnessFactor(CurrentSoilG, softCohesionThreshold, softRatioThreshold)

                                    If HardnessFactor >= 0.3 Then
                                        Return True
                                    End If
                                End If

                            Catch Exps As Exception
                                Continue For
                            End Try
                        Next

                    Next


                End If

                Return False
            Catch ex As Exception
                ' Any error outside the inner loops is reported as "no soft layer".
                Return False
            End Try
        End Function

        ''' <summary>
        ''' This function determines if the soil column of a boring between two elevations of a wall solution
        ''' is predominantly composed of soft soil material.
        ''' It samples soil properties at multiple vertical points within the range and returns True
        ''' if the proportion of soft samples (those meeting weighted softness criteria) reaches
        ''' an 80% threshold.
        ''' </summary>
        ''' <param name="Boring">The boring object containing the soil column data.</param>
        ''' <param name="XLeft">Wall solution whose result elevations define the range.</param>
        ''' <param name="ElevationTopIndex">Index of the top elevation of the range.</param>
        ''' <param name="ElevationBottomIndex">Index of the bottom elevation of the range.</param>
        ''' <param name="f">SlopeStabilityAnalysis parameters (for unit system checks).</param>
        ''' <param name="j">Project object containing soil layer data.</param>
        ''' <returns>True if the range is primarily soft (≥80% soft samples), False otherwise.</returns>
        ''' <remarks>The method uses a predefined cohesion threshold adjusted to the project's unit system.
        ''' It collects between 16 and 26 vertical samples across the range.</remarks>
        Public Shared Function HasSoftLayersAtBoring(ByRef Boring As BoringHelpers.Boring, ByRef XLeft As WallAnalysis.WallSolver, ByRef ElevationTopIndex As Integer, ByRef ElevationBottomIndex As Integer, ByRef f As SummaryTableBuilder.DesignSection, ByRef j As CountryLookup.ProjectModel) As Boolean
            Try

                If Boring Is Nothing Then Return False

                ' دامنه مورد بررسی (برای لایه‌های خاک)
                Dim softCohesionThreshold As Double = 316
                Dim softRatioThreshold As Double = 0.95

                If f.ProjectInfo.UnitSystem <> eUnitSystem.SI Then
                    softCohesionThreshold *= UnitConversions.DetermineUnitConvertorStress(eUnitSystem.SI, f.ProjectInfo.UnitSystem)
                End If

                ' محاسبه ارتفاع دامنه بررسی
                Dim ElevationTop As Double = XLeft.RES.EL(ElevationTopIndex)
                Dim ElevationBottom As Double = XLeft.RES.EL(ElevationBottomIndex)
                Dim SearchHeight As Double = ElevationTop - ElevationBottom
                ' The count is H/8 rounded, held between 16 and 26. For example, H = 100 gives 12
                ' and becomes 16, H = 160 gives 20, and H = 300 gives 37 and becomes 26.
                Dim SamplePointCount As Integer = Math.Min(26, Math.Max(16, CInt(SearchHeight / 8)))

                ' محاسبه فاصله نمونه‌ها
                Dim LSearchStep As Double = SearchHeight / SamplePointCount

                ' ایجاد مشخصات پیش‌فرض
                Dim SoftCount As Integer = 0
                Dim NormalCount As Integer = 0
                Dim SearchConfig As New SoilCodeDefaults.SoilCodeSet()
                ' The loop is inclusive, so SamplePointCount + 1 elevations are visited from
                ' ElevationBottom up to ElevationTop.
                For Y = 0 To SamplePointCount
                    Try

                        Dim SearchElevation As Double = ElevationBottom + Y * LSearchStep
                        ' If the top index lies below the bottom index, SearchHeight is negative
                        ' and every sample fails this test. NormalCount then stays 0 and the
                        ' result is False.
                        If SearchElevation < ElevationBottom Or SearchElevation > ElevationTop Then Continue For
                        Dim CurrentSoilG As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(
                                                                                        0,
                                                                                        Boring.X, SearchElevation, f, Boring, j.Sleeves, SearchConfig, True, f.UseCustomLineMode, False, False, Nothing, j, 15)



                        If Not CurrentSoilG Is Nothing Then
                            CurrentSoilG.Cohesion = CurrentSoilG.Cohesion * f.ProjectInfo.w
                            ' محاسبه فاکتور سخت‌شدگی
                            Dim HardnessFactor As Double = CalculateSoftnessFactor(CurrentSoilG, softCohesionThreshold, softRatioThreshold)


                            If HardnessFactor >= 0.3 Then
                                SoftCount += 1
                            End If

                            NormalCount += 1
                        End If


                    Catch Exps As Exception
                        Continue For
                    End Try


                Next

                If NormalCount > 0 Then
                    ' Only samples that returned a layer are counted. Failed or Nothing samples
                    ' are excluded from both the soft count and the total.
                    Return (SoftCount / NormalCount) >= 0.8

                End If


                Return False

            Catch ex As Exception
                ' An error outside the per-sample guard returns True here, whereas HasSoftLayers
                ' returns False on error.
                Return True
            End Try
        End Function


        ''' <summary>
        ''' Generates new block surfaces specifically to sample soft layers
        ''' </summary>
        Public Shared Sub GenerateSoftLayerBlockSurfaces(ByRef Generator As SlopeSearchSettings,
                                                        ByRef f As SummaryTableBuilder.DesignSection,
                                           ByVal BoringIndex As Integer,
                                           ByRef BoreBoxCount As Integer, ByRef XSearchConfig As SoilCodeDefaults.SoilCodeSet, ByRef Boring As BoringHelpers.Boring, ByRef BoringList As List(Of EarthPressure.SoilLayer2), ByRef j As CountryLookup.ProjectModel,
                                           ByRef SArray As List(Of SurfaceLineModule.SurfaceLine), ByRef PointsX() As Double, ByRef PointsY() As Double)

            Try

                ' لیست سطوح کمکی برای افزایش کیفیت شبکه جستجو
                Dim softLayerRanges As New List(Of Double())

                IdentifySoftDepthRangesDepthAware(Boring, j, f, BoringIndex, XSearchConfig, Generator, BoringList, softLayerRanges)
                ' With no soft ranges, nothing is added to SArray.
                If softLayerRanges.Count = 0 Then Return
                ' برای هر محدوده نرم، چند سطح تصادفی تولید کنیم
                For Each range In softLayerRanges
                    Try


                        ' تعیین حدود بحرانی سطح لغزه (سطوح حتما این ناحیه را قطع کنند)
                        Dim SoftZoneTop As Double = range(0)
                        Dim SoftZoneBottom As Double = range(1)
                        ' Index 3 of each range is used as the slip height. Index 2 is not read
                        ' here.
                        Dim SoftMidHeight As Double = range(3) ' نقطه میانی از محاسبات IdentifySoftDepthRangesDepthAware

                        ' x-کنترل وسطی برای اطمینان از عبور سطح از ناحیه نرم
                        Dim SoftZoneMidX As Double = (SoftZoneTop + SoftZoneBottom) / 2

                        ' تولید سطوح لغزه متنوع با الگوی بلوکی و عبور از ناحیه نرم
                        GenerateBlockSurfaceVariantsForLayer(SoftZoneTop, SoftZoneBottom, SoftZoneMidX,
                                                    SoftMidHeight, Generator, f, BoringIndex,
                                                    BoreBoxCount, XSearchConfig, Boring, BoringList, j, SArray, PointsX, PointsY)



                    Catch Exp As Exception
                        ' A failure on one range skips only that range. Surfaces already added to
                        ' SArray stay.
                        Continue For
                    End Try
                Next

            Catch ex As Exception
                ' در صورت بروز خطا، ادامه عملیات
            End Try
        End Sub

        ''' <summary>
        ''' Generates multiple block surface variants for a specific soft layer
        ''' </summary>
        Public Shared Sub GenerateBlockSurfaceVariantsForLayer(SoftZoneTop As Double, SoftZoneBottom As Double,
                                      SoftZoneMidX As Double, SoftMidHeight As Double,
                                      ByRef Generator As SlopeSearchSettings,
                                      ByRef f As SummaryTableBuilder.DesignSection,
                                      ByVal BoringIndex As Integer,
                                      ByRef BoreBoxCount As Integer, ByRef XSearchConfig As SoilCodeDefaults.SoilCodeSet, ByRef Boring As BoringHelpers.Boring, ByRef BoringList As List(Of EarthPressure.SoilLayer2), ByRef j As CountryLookup.ProjectModel,
                                      ByRef SArray As List(Of SurfaceLineModule.SurfaceLine), ByRef PointsX() As Double, ByRef PointsY() As Double)

            Try

                Dim VariantCount As Integer = 17
                For blockVariation = 0 To VariantCount - 1
                    Try
                        ' With 17 variants the ratio steps by 1/16 from 0 to 1. The left end
                        ' sweeps from AUTO_XLmin up to AUTO_XLmax while the right end sweeps the
                        ' other way, from AUTO_XRmax down to AUTO_XRmin.
                        Dim changeRatio As Double = blockVariation / (VariantCount - 1) ' از 0 تا 1
                        Dim reverseRatio As Double = 1 - changeRatio ' از 1 تا 0

                        ' موقعیت‌های جدید با حفظ امکان حرکت در هر دو جهت
                        Dim newSearchXL As Double = Generator.AUTO_XLmin + (changeRatio * (Generator.AUTO_XLmax - Generator.AUTO_XLmin))
                        Dim newSearchXR As Double = Generator.AUTO_XRmin + (reverseRatio * (Generator.AUTO_XRmax - Generator.AUTO_XRmin))

                        ' تغییرات بیشتر برای تنوع بیشتر
                        Dim variationL As Double = (Rnd() - 0.5) * (Generator.AUTO_XLmax - Generator.AUTO_XLmin) * 0.2
                        Dim variationR As Double = (Rnd() - 0.5) * (Generator.AUTO_XRmax - Generator.AUTO_XRmin) * 0.2

                        newSearchXL += variationL
                        newSearchXR += variationR

                        ' اطمینان از قرارگیری در محدوده مجاز
                        newSearchXL = Math.Max(Generator.AUTO_XLmin, Math.Min(Generator.AUTO_XLmax, newSearchXL))
                        ' The right side is clamped between the smaller and larger of AUTO_XRmin
                        ' and AUTO_XRmax, so it works whichever order they are given in. The left
                        ' clamp assumes AUTO_XLmin <= AUTO_XLmax.
                        newSearchXR = Math.Max(Math.Min(Generator.AUTO_XRmin, Generator.AUTO_XRmax),
                                          Math.Min(Math.Max(Generator.AUTO_XRmin, Generator.AUTO_XRmax), newSearchXR))

                        ' محاسبه ارتفاع سطح (با تغییرات محدود)
                        Dim heightVariation As Double = ((blockVariation Mod 2) - 1) * (SoftZoneTop - SoftZoneBottom) * 0.3
                        Dim newSoftMidHeight As Double = SoftMidHeight + heightVariation

                        ' ایجاد سطح لغزش

                        Dim BlockSurface As New SurfaceLineModule.SurfaceLine
                        Dim SurfaceCreated As Boolean = GenerateBlockSurfaceForSoftLayer(
                        newSearchXL, newSearchXR, newSoftMidHeight,
                        SoftZoneTop, SoftZoneBottom, BoringIndex,
                         f, Generator.AUTO_nP, BoreBoxCount, XSearchConfig, Boring, BoringList,
                         Generator, j, BlockSurface, PointsX, PointsY)

                        ' افزودن سطح اگر با شرایط حداکثر شیب مطابقت داشته باشد
                        If SurfaceCreated AndAlso
               SlopeSurfaceMeetsAngleLimitCriteria(BlockSurface, PointsX, PointsY, Generator) Then
                            ' A surface is added only when it was built and also passes the angle
                            ' limit check. Rejected variants add nothing, so SArray may grow by 0
                            ' to 17 per layer.
                            SArray.Add(BlockSurface)
                        End If
                    Catch Exp As Exception
                        Continue For
                    End Try
                Next


            Catch ex As Exception
                ' در صورت بروز خطا، ادامه عملیات
            End Try
        End Sub

        ''' <summary>
        ''' تولید یک سطح لغزش بلوکی (Block Surface) مخصوص لایه‌های نرم
        ''' </summary>
        ''' <remarks>
        ''' این تابع یک سطح لغزش بلوکی با الگوی پلکانی طراحی می‌کند که لایه‌های نرم را قطع می‌کند
        ''' این ساختار بلوکی باعث می‌شود لایه‌های نرم با زاویه‌های برخورد مختلف نمونه‌برداری شوند
        ''' و احتمال تشخیص لایه‌های سخت نرم افزایش یابد.
        ''' </remarks>
        Public Shared Function GenerateBlockSurfaceForSoftLayer(
SoftZoneLeft As Double, SoftZoneRight As Double, SoftMidHeight As Double,
SoftLayerTop As Double, SoftLayerBottom As Double,
ByVal BoringIndex As Integer,
ByRef f As SummaryTableBuilder.DesignSection,
ByVal nP As Integer,
ByRef BoreBoxCount As Integer, ByRef XSearchConfig As SoilCodeDefaults.SoilCodeSet, ByRef Boring As BoringHelpers.Boring, ByRef BoringList As List(Of EarthPressure.SoilLayer2),
ByRef Generator As SlopeSearchSettings,
ByRef j As CountryLookup.ProjectModel,
ByRef BlockSurface As SurfaceLineModule.SurfaceLine, ByRef PointsX() As Double, ByRef PointsY() As Double) As Boolean

            Dim IPX As Double
            Dim IPY As Double

            Try


                ' تعریف مختصات سطح بلوکی با تقسیم فضای افقی
                Dim XCoords(nP) As Double
                Dim YCoords(nP) As Double

                ' BlockSurface is replaced before any step can fail, so on False the caller holds
                ' a new SurfaceLine, not the one it passed in.
                BlockSurface = New SurfaceLineModule.SurfaceLine

                ' طراحی یک سطح تخت برای ایجاد درجه بالایی از برخورد با دامنه نرم
                ' که نرمی پایین بارزتر خواهد شد
                Dim YTop As Double = SurfaceCalculations.Y_SurfaceGeneral(BoringIndex, SoftZoneLeft, f, j)
                Dim YBottom As Double = SurfaceCalculations.Y_SurfaceGeneral(BoringIndex, SoftZoneRight, f, j)

                ' ایجاد 3 بخش کلی بلوک (بالای لایه نرم، لایه نرم، و زیر لایه نرم)
                XCoords(0) = SoftZoneLeft
                ' The interior points are evenly spaced. Index 0 and index nP are set exactly to
                ' the two ends, avoiding rounding at the ends.
                For iX As Integer = 1 To nP - 1
                    XCoords(iX) = SoftZoneLeft + (iX * (SoftZoneRight - SoftZoneLeft)) / nP
                Next
                XCoords(nP) = SoftZoneRight

                ' محاسبه مختصات Y برای هر نقطه با الگوی بلوکی و حفظ کنترل
                ' تعداد نقاط بخش بالایی، وسطی و پایینی را تنظیم میکنیم
                Dim UpperPointCount As Integer = Math.Max(1, CInt(nP * 0.2)) ' 20% نقاط بالای لایه نرم
                Dim LowerPointCount As Integer = Math.Max(1, CInt(nP * 0.2)) ' 20% نقاط پایین لایه نرم
                Dim MiddlePointCount As Integer = nP - UpperPointCount - LowerPointCount ' باقی نقاط در محدوده لایه نرم

                ' محدوده اشکال
                Dim upperEndIndex As Integer = UpperPointCount
                Dim middleEndIndex As Integer = UpperPointCount + MiddlePointCount

                ' ابتدا محاسبه نقاط در بخش بالایی - با تخت‌کردن
                For iX As Integer = 0 To nP
                    Dim XTEST As Double = XCoords(iX)
                    Dim SURF_XLEFT As Double = SurfaceCalculations.Y_SurfaceGeneral(BoringIndex, XTEST, f, j)

                    ' The upper part runs from the ground level at the left end down to
                    ' SoftMidHeight, with jitter of ±7.5% of that drop.
                    If iX <= upperEndIndex Then
                        ' بخش بالایی - میل به تخت بودن نسبت به لایه نرم
                        Dim heightRatio As Double = iX / upperEndIndex
                        YCoords(iX) = YTop + heightRatio * (SoftMidHeight - YTop)

                        ' اضافه کردن تغییرات تصادفی کوچک برای تنوع طبیعی
                        Dim variation As Double = Math.Abs(SoftMidHeight - YTop) * 0.15
                        Dim randomFactor As Double = (Rnd() - 0.5) * variation

                        ' اطمینان از حرکت بهتر در جهت واقعی لغزش
                        If iX > 0 AndAlso YCoords(iX) + randomFactor > YCoords(iX - 1) Then
                            ' تشویق به رفتار شبه تخت یا نزولی
                            randomFactor = Math.Min(randomFactor, YCoords(iX - 1) - YCoords(iX) - 0.5)
                        End If

                        ' مطمئن شوید که از مقدار معقول و مختص کننده کمتر نباشد
                        If iX < upperEndIndex AndAlso YCoords(iX) + randomFactor < SoftMidHeight Then
                            randomFactor = Math.Max(randomFactor, SoftMidHeight - YCoords(iX) + 0.5)
                        End If

                        ' The floor clamp runs after the descent clamp. Where they conflict, an
                        ' upper point before upperEndIndex ends at least 0.5 above SoftMidHeight
                        ' even if that rises above the previous point.
                        YCoords(iX) += randomFactor

                    ElseIf iX >= middleEndIndex Then
                        ' بخش پایینی - حرکت از سطح نرم به سمت پایین
                        Dim heightRatio As Double = (iX - middleEndIndex) / (nP - middleEndIndex)
                        ' The lower part runs from SoftMidHeight back up to the ground level at
                        ' the right end.
                        YCoords(iX) = SoftMidHeight + heightRatio * (YBottom - SoftMidHeight)

                        ' اضافه کردن تغییرات تصادفی کوچک
                        Dim variation As Double = Math.Abs(YBottom - SoftMidHeight) * 0.15
                        Dim randomFactor As Double = (Rnd() - 0.5) * variation

                        ' اطمینان از حرکت بهتر در جهت واقعی لغزش
                        Dim nextBaseY As Double = SoftMidHeight + ((iX + 1 - middleEndIndex) / (nP - middleEndIndex)) * (YBottom - SoftMidHeight)
                        If iX < nP AndAlso YCoords(iX) + randomFactor > nextBaseY Then
                            ' تشویق به رفتار شبه تخت یا نزولی
                            randomFactor = Math.Min(randomFactor, nextBaseY - YCoords(iX) - 0.5)
                        End If

                        ' مطمئن شوید که از مقدار معقول و مختص کننده کمتر نباشد
                        If iX > middleEndIndex AndAlso YCoords(iX) + randomFactor < YCoords(iX - 1) Then
                            ' Each lower point after middleEndIndex is kept at least 0.5 above the
                            ' one before it, so the exit keeps rising.
                            randomFactor = Math.Max(randomFactor, YCoords(iX - 1) - YCoords(iX) + 0.5)
                        End If

                        YCoords(iX) += randomFactor
                    Else
                        ' بخش وسطی - در محدوده لایه نرم با تنوع بیشتر
                        ' پیدا کردن نقاطی که در داخل لایه نرم هستند یا نزدیک به آن
                        Dim innerProgress As Double = (iX - upperEndIndex) / MiddlePointCount

                        ' برای تراکم بیشتر نقاط در محدوده نرم، از نمایشی تصادفی استفاده میکنیم
                        Dim RndDir As Double = If(Rnd() < 0.5, -1, 1)
                        ' The trend drifts up or down by up to 20% of the layer thickness toward
                        ' the end of the middle part. The random change below adds up to ±1
                        ' thickness. For example, a thickness of 5 gives a drift of up to ±1 and a
                        ' jump of up to ±5.
                        Dim deviation As Double = (SoftLayerTop - SoftLayerBottom) * 0.2 ' طیف جدی‌تری از تغییرات
                        Dim heightFactor As Double = RndDir * deviation * innerProgress
                        YCoords(iX) = SoftMidHeight + heightFactor

                        ' تغییر نقطه‌های تصادفی با دامنه بسیار برجسته‌تر
                        Dim RandomChange As Double = (Rnd() - 0.5) * (SoftLayerTop - SoftLayerBottom) * 2
                        YCoords(iX) = YCoords(iX) + RandomChange
                    End If
                Next

                ' بازنگری سازگاری با قوانین فیزیکی لغزش و گیر کردن در لایه نرم
                ' (اعمال نرم‌سازی مطلوبتر برای مسیر بهتر)
                EnforceMonotonicBehavior(XCoords, YCoords, nP, upperEndIndex, middleEndIndex)

                'تنظیم حداقل عمق بهینه
                Dim MinPointDepth As Double = 1.0
                For iX As Integer = 0 To nP
                    Dim SurfaceElevation As Double = SurfaceCalculations.Y_SurfaceGeneral(BoringIndex, XCoords(iX), f, j)
                    ' The base clamp runs after the ground clamp, so near the base it wins. For
                    ' example, with ground at Bottom + 1.5 the first clamp gives Bottom + 0.5,
                    ' then the second raises it to Bottom + 1, only 0.5 below ground.
                    If YCoords(iX) >= SurfaceElevation - MinPointDepth Then
                        YCoords(iX) = SurfaceElevation - MinPointDepth
                    End If
                    If YCoords(iX) < f.ProjectInfo.Bottom Then
                        YCoords(iX) = f.ProjectInfo.Bottom + 1.0
                    End If
                Next

                ' از اینجا به بعد کنترل اختلاف ارتفاع دامنه در بخش میانی و اطمینان از حرکتی یکنواخت
                EnforceMonotonicBehavior(XCoords, YCoords, nP, upperEndIndex, middleEndIndex)

                ' کنترل و جلوگیری از عدم پارالل شدن سطح با لایه در محدوده نرم
                For iX As Integer = 1 To nP
                    ' When a segment crosses the PointsX/PointsY polyline, both of its ends are
                    ' pushed down. Because YCoords(iX) changes, the next segment starts from the
                    ' lowered point.
                    If (GeometryHelpers.Path_Segment_Intersect_Array(PointsX, PointsY,
                      XCoords(iX - 1), YCoords(iX - 1),
                      XCoords(iX), YCoords(iX), IPX, IPY)) Then

                        ' کنترل اضافی برای تصحیح جهت حرکت در محدوده نرم
                        ' جلوگیری از تقعر شدید یا تغییرات تند
                        ' کنترل نامنظمی‌های شدید که خلاف جهت طبیعی لغزش هستند
                        YCoords(iX - 1) = YCoords(iX - 1) - 2
                        YCoords(iX) = Math.Min(YCoords(iX) - 1, YCoords(iX - 1) - 0.5)
                        ' The surface is dropped when pushing down goes below the section Bottom.
                        If (YCoords(iX - 1) < f.ProjectInfo.Bottom) Or (YCoords(iX) < f.ProjectInfo.Bottom) Then Return False
                    End If
                Next


                ' The rules checked are: upper part non-rising, middle steps at most 8, lower part
                ' non-falling. TensionCrack_AdjustSurface below runs after this check, so its
                ' changes are not checked again.
                If Not ValidateMonotonicBehavior(YCoords, nP, upperEndIndex, middleEndIndex) Then Return False

                ' - تنظیم و تصحیح خودکار لغزش برای امکان رخداد در شرایط خاص (از تنشی‌ها و گسیختگی‌ها)
                TensionCrack_AdjustSurface(XCoords, YCoords, f, XSearchConfig, Boring, BoringIndex, BoringList,
                                          Generator, BoreBoxCount, f.UseCustomLineMode, False, j)

                ' انتقال لغزش تعیین شده به شکل استاندارد انتقال سطح لغزش
                BlockSurface.GenerateFromXYvalues(XCoords, YCoords, False, 15, 15)

                Return True

            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' اعمال پیشخوان‌های یکنواخت بر روی سطوح لغزش
        ''' </summary>
        Public Shared Sub EnforceMonotonicBehavior(ByRef XCoords() As Double, ByRef YCoords() As Double,
                                ByVal BoreBoxCount As Integer, ByVal UpperEndIndex As Integer, ByVal MiddleEndIndex As Integer)
            ' BoreBoxCount is used as the last valid index, nP in the caller. An error leaves
            ' whatever adjustments were already made.
            Try
                ' گام اول: رفتار روند نزولی در بخش بالایی را راستی
                For iX As Integer = 1 To UpperEndIndex
                    If YCoords(iX) > YCoords(iX - 1) Then
                        ' Each upper point must sit at least 0.5 below the one before it.
                        YCoords(iX) = YCoords(iX - 1) - 0.5
                    End If
                Next

                ' گام دوم: هموارسازی راستی برای توضیح‌سازی حرکت در بخش میانی
                If MiddleEndIndex > UpperEndIndex Then
                    ' Middle points are held within ±1 of the straight line between the points at
                    ' UpperEndIndex and MiddleEndIndex. For example, endpoints 10 and 4 over 6
                    ' steps give a slope of -1, so point 2 is kept in 7..9.
                    Dim gradientStart As Double = (YCoords(MiddleEndIndex) - YCoords(UpperEndIndex)) / (MiddleEndIndex - UpperEndIndex)
                    For iX As Integer = UpperEndIndex + 1 To MiddleEndIndex - 1
                        Dim targetY As Double = YCoords(UpperEndIndex) + gradientStart * (iX - UpperEndIndex)
                        Dim changeScale As Double = 1.0  ' محدوده تغییرات مجاز

                        ' بدون تغییرات خیلی بزرگ که ناگهانی شوند
                        YCoords(iX) = Math.Max(targetY - changeScale, Math.Min(targetY + changeScale, YCoords(iX)))

                        ' یکنوختی بین نقاط مجاور
                        If iX > UpperEndIndex AndAlso Math.Abs(YCoords(iX) - YCoords(iX - 1)) > 2 Then
                            ' Adjacent interior middle points may differ by at most 2. The step
                            ' into MiddleEndIndex itself is not limited here.
                            YCoords(iX) = YCoords(iX - 1) + Math.Sign(YCoords(iX) - YCoords(iX - 1)) * 2
                        End If
                    Next
                End If


                ' گام سوم: اطمینان از یکنواختی در ابتدای قاعده مقعر
                For iX As Integer = MiddleEndIndex + 1 To BoreBoxCount
                    ' Each lower point must sit at least 0.5 above the one before it.
                    If YCoords(iX) < YCoords(iX - 1) Then
                        YCoords(iX) = YCoords(iX - 1) + 0.5
                    End If

                Next

            Catch ex As Exception
                ' در صورت بروز خطا، ادامه عملیات
            End Try
        End Sub

        ''' <summary>
        ''' بررسی شرایط یکنواختی حرکت لغزش
        ''' </summary>
        Public Shared Function ValidateMonotonicBehavior(ByRef YCoords() As Double, ByVal BoreBoxCount As Integer, ByVal UpperEndIndex As Integer, ByVal MiddleEndIndex As Integer) As Boolean
            Try

                For iX As Integer = 1 To UpperEndIndex
                    If YCoords(iX) > YCoords(iX - 1) Then Return False
                Next

                ' بررسی که بخش میانی مقعر باشد
                For iX As Integer = UpperEndIndex + 1 To MiddleEndIndex
                    ' This check allows up to 8 per middle step, including the step into
                    ' MiddleEndIndex, which the enforce pass does not limit.
                    If Math.Abs(YCoords(iX) - YCoords(iX - 1)) > 8 Then Return False
                Next

                ' بررسی که بخش پایینی حرکت نزولی داشته باشد
                For iX As Integer = MiddleEndIndex + 1 To BoreBoxCount
                    ' Equal neighbours pass here, though the enforce pass sets a 0.5 rise.
                    If YCoords(iX) < YCoords(iX - 1) Then Return False
                Next

                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' افزایش احتمال قطع لایه‌های نرم با تنظیم منظم سطوح
        ''' </summary>
        Private Sub SmoothBlockSurfaceTransitions(ByRef XCoords() As Double, ByRef YCoords() As Double, ByVal nX As Integer,
                                      ByVal XStart As Double, ByVal XLeft As Double, ByVal XRight As Double, ByVal XEnd As Double)

            Try
                ' ایجاد یک گذار منظم در مقدار Y بین بلوک‌های مجاور
                Dim dMaxDist As Double = (XEnd - XStart) * 0.15  ' 15% از کل عرض

                For iX As Integer = 0 To nX
                    ' بررسی نزدیکی به لبه چپ
                    Dim dToLeft As Double = Math.Abs(XCoords(iX) - XLeft)
                    If dToLeft <= dMaxDist Then
                        ' تأثیر نزول تدریجی برای گذار نرم
                        Dim influence As Double = 0.5 * (1.0 + Math.Cos(Math.PI * dToLeft / dMaxDist))

                        ' تعهد درصد گذار بین چپ و مرکز
                        Dim prevIndex As Integer = Math.Max(0, iX - 1)
                        Dim nextIndex As Integer = Math.Min(nX, iX + 1)

                        ' The indices are only equal when nX is 0. An end point averages itself
                        ' with its single neighbour.
                        If prevIndex <> nextIndex Then
                            ' تنظیم Y با گذار نرم
                            Dim avgY As Double = (YCoords(prevIndex) + YCoords(nextIndex)) / 2.0
                            ' The influence is 1 at the edge, 0.5 halfway and 0 at dMaxDist, and
                            ' at most 30% is blended toward the neighbour average. For example, a
                            ' width of 100 gives dMaxDist 15, and a point 7.5 from the edge blends
                            ' 15%. Points are updated in place from left to right, so each average
                            ' uses the already moved previous point.
                            YCoords(iX) = YCoords(iX) * (1.0 - influence * 0.3) + avgY * (influence * 0.3)
                        End If
                    End If
                Next

                ' همین کار برای سمت راست
                For iX As Integer = 0 To nX
                    ' بررسی نزدیکی به لبه راست
                    Dim dToRight As Double = Math.Abs(XCoords(iX) - XRight)
                    If dToRight <= dMaxDist Then
                        ' تأثیر نزول تدریجی برای گذار نرم
                        Dim influence As Double = 0.5 * (1.0 + Math.Cos(Math.PI * dToRight / dMaxDist))

                        ' تعهد درصد گذار بین وسط و لبه راست
                        Dim prevIndex As Integer = Math.Max(0, iX - 1)
                        Dim nextIndex As Integer = Math.Min(nX, iX + 1)

                        If prevIndex <> nextIndex Then
                            ' تنظیم Y با گذار نرم
                            Dim avgY As Double = (YCoords(prevIndex) + YCoords(nextIndex)) / 2.0
                            YCoords(iX) = YCoords(iX) * (1.0 - influence * 0.3) + avgY * (influence * 0.3)
                        End If
                    End If
                Next
            Catch ex As Exception
                ' در صورت بروز خطا، ادامه عملیات
            End Try
        End Sub

        ''' <summary>
        ''' ایجاد سطوح پیشرفته و اکتشافی برای لایه‌های نرم
        ''' </summary>
        Public Shared Sub GenerateEnhancedSoftLayerExplorationSurfaces(ByRef Generator As SlopeSearchSettings,
                                  ByRef f As SummaryTableBuilder.DesignSection,
                                  ByVal BoringIndex As Integer,
                                  ByRef BoreBoxCount As Integer, ByRef XSearchConfig As SoilCodeDefaults.SoilCodeSet, ByRef Boring As BoringHelpers.Boring, ByRef BoringList As List(Of EarthPressure.SoilLayer2), ByRef j As CountryLookup.ProjectModel,
                                  ByVal ContinuousSurfaceCount As Integer,
                                  ByRef SArray As List(Of SurfaceLineModule.SurfaceLine), ByRef PointsX() As Double, ByRef PointsY() As Double)

            ' Exploration surfaces are generated first, then block surfaces, both appended to
            ' SArray. An error in the first step skips the block step.
            Try


                ' تولید سطوح استاندارد
                Call GenerateSoftLayerExplorationSurfaces(Generator, f, BoringIndex, BoreBoxCount, XSearchConfig,
                                                         Boring, BoringList, j, ContinuousSurfaceCount, SArray, PointsX, PointsY)

                ' تولید سطوح بلوکی مخصوص لایه‌های نرم
                Call GenerateSoftLayerBlockSurfaces(Generator, f, BoringIndex, BoreBoxCount, XSearchConfig,
                                                   Boring, BoringList, j, SArray, PointsX, PointsY)

            Catch ex As Exception
                ' در صورت خطا، ادامه دهید
            End Try
        End Sub

        ''' <summary>
        ''' Checks if any slope surface has a nearly vertical or very steep section (surface-following indicator)
        ''' </summary>
        ''' <param name="fX">X points of the slope surface</param>
        ''' <param name="fY">Y points of the slope surface</param>
        ''' <param name="XLeft">Left X coordinate of the search segment</param>
        ''' <param name="XRight">Right X coordinate of the search segment</param>
        ''' <param name="VerticalAngleThreshold">Threshold in degrees for considering a slope "vertical/overhang" (default 75°)</param>
        ''' <returns>True if at least one slope surface in the range has near-vertical segments</returns>
        Public Function HasVerticalOrSteepSurface(ByRef fX As Double(), ByRef fY As Double(),
                                                 ByVal XLeft As Double, ByVal XRight As Double,
                                                 Optional ByVal VerticalAngleThreshold As Double = 75) As Boolean

            ' A threshold of 75 degrees gives a gradient limit of tan 75 ≈ 3.73, so a 1-wide
            ' segment must rise about 3.73 to count.
            Dim Status As Boolean = False
            ' Validate inputs
            If fX Is Nothing OrElse fY Is Nothing Then Return False
            If fX.Length <> fY.Length Then Return False
            ' At least three points are needed, so a two-point line always returns False.
            If fX.Length < 3 Then Return False
            If XRight <= XLeft Then Return False

            ' Convert threshold from degrees to radians for faster calculations
            Dim thresholdRad As Double = VerticalAngleThreshold * Math.PI / 180
            ' Convert to slope gradient threshold
            Dim gradientThreshold As Double = Math.Tan(thresholdRad)
            ' Gets a boolean indicator and process the loop till the first True Case Has been Detected
            For i As Integer = 1 To fX.GetUpperBound(0) Step 1
                ' Get previous and current point
                Dim prevX As Double = fX(i - 1)
                Dim prevY As Double = fY(i - 1)
                Dim currentX As Double = fX(i)
                Dim currentY As Double = fY(i)

                ' Determine X range of this segment
                Dim leftX As Double = Math.Min(prevX, currentX)

                ' Skip segments outside the X range of interest
                If Math.Max(prevX, currentX) < XLeft OrElse leftX > XRight Then
                    ' A segment counts when any part of it overlaps XLeft..XRight, not only when
                    ' it lies fully inside.
                    Continue For
                End If

                ' Calculate horizontal distance (absolute)
                Dim horizDist As Double = Math.Abs(currentX - prevX)

                ' Calculate vertical distance (absolute)
                Dim vertDist As Double = Math.Abs(currentY - prevY)

                ' Behavior for vertical or nearly vertical line (very small horizontal distance)
                If horizDist < 0.001 Then
                    ' For almost vertical lines with any vertical component, mark as steep
                    Status = True
                    ' Any segment narrower than 0.001 counts as steep, including two coincident
                    ' points where the rise is also zero.
                    Exit For
                End If

                ' Calculate slope gradient in absolute terms
                Dim gradient As Double = Math.Abs(vertDist / horizDist)

                ' If gradient exceeds threshold, we have a vertical/steep section
                If gradient >= gradientThreshold Then
                    ' The direction of the slope is ignored, because both distances are taken as
                    ' absolute values.
                    Status = True
                    Exit For
                End If
            Next i

            Return Status
        End Function

        ''' <summary>
        ''' Calculates the maximum slope angle within a specific horizontal range
        ''' This is used by the feature to determine the smallest angle that matters
        ''' </summary>
        ''' <param name="fX">X points of the slope surface</param>
        ''' <param name="fY">Y points of the slope surface</param>
        ''' <param name="XLeft">Left X coordinate of the search segment</param>
        ''' <param name="XRight">Right X coordinate of the search segment</param>
        ''' <returns>Maximum slope angle in degrees within the specified range</returns>
        Public Function GetMaxSlopeAngleInRange(ByRef fX As Double(), ByRef fY As Double(),
                                               ByVal XLeft As Double, ByVal XRight As Double) As Double

            ' Default to minimum angle if no valid segments found
            Dim maxAngleInRange As Double = 15

            ' Validate inputs
            If fX Is Nothing OrElse fY Is Nothing Then Return maxAngleInRange
            ' Invalid input and the case where no segment lies in range both return the 15 degree
            ' floor, so the result is never below 15.
            If fX.Length <> fY.Length Then Return maxAngleInRange
            If fX.Length < 3 Then Return maxAngleInRange
            If XRight <= XLeft Then Return maxAngleInRange

            ' Get points in our X range and calculate slopes
            For i As Integer = 1 To fX.GetUpperBound(0) Step 1
                ' Get previous and current point
                Dim prevX As Double = fX(i - 1)
                Dim prevY As Double = fY(i - 1)
                Dim currentX As Double = fX(i)
                Dim currentY As Double = fY(i)

                ' Determine X range of this segment
                Dim leftX As Double = Math.Min(prevX, currentX)

                ' Skip segments outside the X range of interest
                If Math.Max(prevX, currentX) < XLeft OrElse leftX > XRight Then
                    Continue For
                End If

                ' Calculate horizontal distance (absolute)
                Dim horizDist As Double = Math.Abs(currentX - prevX)

                ' Calculate vertical distance (absolute)
                Dim vertDist As Double = Math.Abs(currentY - prevY)
                ' A near-vertical segment is counted as 75 degrees, while a measurable steep
                ' segment can give up to just under 90.
                Dim angle As Double

                ' Calculate angle
                If horizDist < 0.001 Then
                    ' Almost vertical line
                    angle = 75.0
                Else
                    ' Calculate angle in degrees
                    angle = Math.Atan(vertDist / horizDist) * 180.0 / Math.PI
                End If

                ' Track maximum angle
                maxAngleInRange = Math.Max(maxAngleInRange, angle)
            Next i

            Return maxAngleInRange

        End Function

        ''' <summary>
        ''' Determines whether to use surface-following mode for exploring according to vertical/steep segments
        ''' </summary>
        ''' <param name="fX">X points of the slope surface</param>
        ''' <param name="fY">Y points of the slope surface</param>
        ''' <param name="Generator">The generator containing search boundaries (AUTO_XLmin, AUTO_XLmax, AUTO_XRmin, AUTO_XRmax)</param>
        ''' <returns>True if surface-following mode should be enabled, False for circular rotation expansion mode</returns>

        Public Function ShouldUseSurfaceFollowingMethod(ByRef fX As Double(), ByRef fY As Double(),
                                                       ByRef Generator As SlopeSearchSettings,
                                                       Optional ByVal VerticalAngleThreshold As Double = 75) As Boolean

            ' A side is only tested when its min is below its max. A collapsed side adds nothing.
            Dim shouldEnable As Boolean = False

            ' Check left slope if present
            If Generator.AUTO_XLmin < Generator.AUTO_XLmax Then
                shouldEnable = HasVerticalOrSteepSurface(fX, fY, Generator.AUTO_XLmin,
                                                         Generator.AUTO_XLmax, VerticalAngleThreshold)
            End If

            Dim HasVerticalRightSurface As Boolean = False
            ' Check right slope if present
            If Generator.AUTO_XRmin < Generator.AUTO_XRmax Then
                ' The right side is tested even when the left already returned True. The result is
                ' True if either side has a steep segment.
                HasVerticalRightSurface = HasVerticalOrSteepSurface(fX, fY, Generator.AUTO_XRmin,
                                                                  Generator.AUTO_XRmax, VerticalAngleThreshold)

            End If

            ' If either side has a vertical surface, enable surface-following mode
            Return shouldEnable OrElse HasVerticalRightSurface
        End Function

    End Class

End Module
