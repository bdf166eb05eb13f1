Partial Module ArchingCalculator
    Partial Public Class ArchingSettings
        ''' <summary>
        ''' Holds the settings of the arching model and turns them into arching pressures on a
        ''' wall's soil springs for one construction stage, with every numeric coefficient read by
        ''' index from the BinaryResources table. GenerateArchingPressures is the entry point: it
        ''' finds the excavation levels and the active supports, sorts the supports by elevation and
        ''' fills Larch and Rarch below the lowest support through ReturnArchingReduction and
        ''' ReturnArchPressure. It then overwrites the spans between supports and the zone above the
        ''' top support, and finally CheckStiffClayArching replaces values at clay nodes through the
        ''' soft- and stiff-clay curve functions. Larch and Rarch are re-created by
        ''' GenerateArchingPressures and handed by reference to each later pass, so the order of
        ''' those passes decides which value a node keeps. WriteToXML/ReadXML and
        ''' ToString/FromString store the same fields, and CopyTo clones them.
        ''' </summary>
        Public ConsiderArching As Boolean = False
        ''' <summary>
        ''' Each numeric default comes from the BinaryResources table, so a new instance holds
        ''' whatever that table returns for these indices.
        ''' </summary>
        Public AFactor As Double = BinaryResources.GetDouble(0)
        Public yMaxReduce As Double = BinaryResources.GetDouble(1)
        Public XSecondLimit As Double = BinaryResources.GetDouble(2)
        Public YThirdLimit As Double = BinaryResources.GetDouble(3)

        Public Dfactor As Double = BinaryResources.GetDouble(4)
        Public ArchingRatioBetweenSupports As Double = BinaryResources.GetDouble(5)
        Public OptionUseStressesAtLowestSupport As Boolean = False
        Public OptionSetAutomaticMode As Boolean = True
        ''' <summary>
        ''' Has no initializer, so a new instance starts with False; FromString sets it to True when
        ''' it reads text older than the version threshold.
        ''' </summary>
        Public OptionUseEABforOneSupport As Boolean

        ''' <summary>
        ''' Writes one element named GENNAME, with ID as its attribute, and one child per field; the
        ''' Boolean and Double values are turned into text implicitly. The child names must match
        ''' the cases in ReadXML or the value is lost on reload.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef GENNAME As String, ByRef ID As String)
            w.WriteStartElement(GENNAME)
            'create atrribute where you store your ID
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("ConsiderArching", ConsiderArching)
            w.WriteElementString("ArchingFactorAlfa", AFactor)
            w.WriteElementString("ArchingReducingFactorYmax", yMaxReduce)
            w.WriteElementString("ArchingReducingFactorX2", XSecondLimit)
            w.WriteElementString("ArchingReducingFactorY3", YThirdLimit)
            w.WriteElementString("ArchingDFactor", Dfactor)
            w.WriteElementString("ArchingRatioBetweenSupports", ArchingRatioBetweenSupports)
            w.WriteElementString("ArchingUseStressesAtLowestSupport", OptionUseStressesAtLowestSupport)
            w.WriteElementString("ArchingOptionSetAutomaticMode", OptionSetAutomaticMode)
            w.WriteElementString("ArchingOptionUseEABForOneSupport", OptionUseEABforOneSupport)
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Child elements whose names are not listed are ignored, and fields whose element is
        ''' absent keep their current value, so older files load with the instance's defaults. CDbl
        ''' and CBool parse by the current culture.
        ''' </summary>
        Public Sub ReadXML(ByRef xNodes As System.Xml.XmlNodeList)
            'Gather data
            For Each xChild1 As System.Xml.XmlNode In xNodes
                Select Case xChild1.LocalName
                    Case "ConsiderArching" : ConsiderArching = CBool(xChild1.InnerText)
                    Case "ArchingFactorAlfa" : AFactor = CDbl(xChild1.InnerText)
                    Case "ArchingReducingFactorYmax" : yMaxReduce = CDbl(xChild1.InnerText)
                    Case "ArchingReducingFactorX2" : XSecondLimit = CDbl(xChild1.InnerText)
                    Case "ArchingReducingFactorY3" : YThirdLimit = CDbl(xChild1.InnerText)
                    Case "ArchingDFactor" : Dfactor = CDbl(xChild1.InnerText)
                    Case "ArchingRatioBetweenSupports" : ArchingRatioBetweenSupports = CDbl(xChild1.InnerText)
                    Case "ArchingUseStressesAtLowestSupport" : OptionUseStressesAtLowestSupport = CBool(xChild1.InnerText)
                    Case "ArchingOptionSetAutomaticMode" : OptionSetAutomaticMode = CBool(xChild1.InnerText)
                    Case "ArchingOptionUseEABForOneSupport" : OptionUseEABforOneSupport = CBool(xChild1.InnerText)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' A2 is ByRef, so when the caller passes Nothing, the new instance created here is
        ''' assigned back to the caller's variable before the fields are copied into it.
        ''' </summary>
        Public Sub CopyTo(ByRef A2 As ArchingSettings)
            If A2 Is Nothing Then A2 = New ArchingSettings
            A2.ConsiderArching = ConsiderArching
            A2.AFactor = AFactor
            A2.yMaxReduce = yMaxReduce
            A2.XSecondLimit = XSecondLimit
            A2.YThirdLimit = YThirdLimit
            A2.Dfactor = Dfactor
            A2.ArchingRatioBetweenSupports = ArchingRatioBetweenSupports
            A2.OptionUseStressesAtLowestSupport = OptionUseStressesAtLowestSupport
            A2.OptionSetAutomaticMode = OptionSetAutomaticMode
            A2.OptionUseEABforOneSupport = OptionUseEABforOneSupport
        End Sub
        ''' <summary>
        ''' Builds the text form as an array of alternating values and separators joined by
        ''' String.Concat; the array size and the slot of every element after the first two come
        ''' from BinaryResources.
        ''' </summary>
        Public Function ToString(ByRef version As Double, ByRef sep As String) As String
            Dim str As String = ""
            Dim A12 As String() = New String(BinaryResources.GetInt(14) - 1) {}
            A12(0) = CStr(ConsiderArching)
            A12(1) = sep
            A12(BinaryResources.GetInt(3)) = CStr(AFactor)
            A12(BinaryResources.GetInt(2)) = sep
            A12(BinaryResources.GetInt(15)) = CStr(yMaxReduce)
            A12(BinaryResources.GetInt(16)) = sep

            A12(BinaryResources.GetInt(17)) = CStr(XSecondLimit)
            A12(BinaryResources.GetInt(18)) = sep
            A12(BinaryResources.GetInt(19)) = CStr(YThirdLimit)
            A12(BinaryResources.GetInt(20)) = sep

            A12(BinaryResources.GetInt(21)) = CStr(ArchingRatioBetweenSupports)
            A12(BinaryResources.GetInt(22)) = sep
            A12(BinaryResources.GetInt(23)) = CStr(OptionUseStressesAtLowestSupport)
            A12(BinaryResources.GetInt(24)) = sep
            A12(BinaryResources.GetInt(25)) = CStr(OptionSetAutomaticMode)
            A12(BinaryResources.GetInt(26)) = sep
            ' Dfactor is written last in the array, closed by vbTab rather than sep, and
            ' FromString reads the fields back in this same order.
            A12(BinaryResources.GetInt(27)) = CStr(Dfactor)
            A12(BinaryResources.GetInt(28)) = vbTab
            str = String.Concat(A12)
            ' OptionUseEABforOneSupport is appended only for versions at or above the resource
            ' threshold, which FromString checks in the same way when reading.
            If version >= BinaryResources.GetDouble(6) Then
                str += CStr(OptionUseEABforOneSupport) + vbTab
            End If
            Return str
        End Function
        ''' <summary>
        ''' All reads share the cursor i by reference, so the fields must be read in exactly the
        ''' order ToString writes them; the results are converted implicitly to each field's type.
        ''' </summary>
        Public Sub FromString(ByRef i As Integer, ByRef ExportString As String, ByRef separator As String, ByRef version As Double)
            ConsiderArching = UnitConversions.GetTextToCharNew(ExportString, i, separator)
            AFactor = UnitConversions.GetTextToCharNew(ExportString, i, separator)
            yMaxReduce = UnitConversions.GetTextToCharNew(ExportString, i, separator)
            XSecondLimit = UnitConversions.GetTextToCharNew(ExportString, i, separator)
            YThirdLimit = UnitConversions.GetTextToCharNew(ExportString, i, separator)
            ArchingRatioBetweenSupports = UnitConversions.GetTextToCharNew(ExportString, i, separator)
            OptionUseStressesAtLowestSupport = UnitConversions.GetTextToCharNew(ExportString, i, separator)
            OptionSetAutomaticMode = UnitConversions.GetTextToCharNew(ExportString, i, separator)
            ' The last value of the group is read with a fixed terminator character from the
            ' resource table instead of separator, matching ToString closing this group with
            ' vbTab.
            Dfactor = UnitConversions.GetTextToCharNew(ExportString, i, ChrW(BinaryResources.GetInt(24))) 'read last value
            If version >= BinaryResources.GetDouble(6) Then
                OptionUseEABforOneSupport = UnitConversions.GetTextToCharNew(ExportString, i, ChrW(BinaryResources.GetInt(24))) 'read last value
            Else
                ' Text older than the version threshold carries no value for this option, so it is
                ' set to True.
                OptionUseEABforOneSupport = True
            End If
        End Sub
        ''' <summary>
        ''' Overwrites any stored AFactor with a value derived only from yMaxReduce times a resource
        ''' constant.
        ''' </summary>
        Public Sub ResetAlpha()
            AFactor = yMaxReduce * BinaryResources.GetDouble(7)
        End Sub
        ''' <summary>
        ''' Chooses one of three curves from where y, a height relative to the lowest support,
        ''' falls: from the lower bound to XSecondLimit, from XSecondLimit to a resource limit, or
        ''' above that limit. If y is below the lower bound, no branch runs and chi stays at its
        ''' default of 0.
        ''' </summary>
        Public Function ReturnArchingReduction(ByRef y As Double, ByRef y3 As Double) As Double
            Dim chi As Double
            If BinaryResources.GetDouble(8) <= y And y <= XSecondLimit Then
                chi = FactorLowerPart(y)
            ElseIf y > XSecondLimit And y <= BinaryResources.GetDouble(9) Then
                chi = CenterPart(y, y3)
            ElseIf y > BinaryResources.GetDouble(9) Then
                chi = UpperPart(y, y3)
            End If
            Return chi
        End Function
        ''' <summary>
        ''' Scales y by XSecondLimit, then multiplies a power of the scaled value by a second factor
        ''' whose exponent is divided by Dfactor; the leading minus sign makes the result negative
        ''' wherever both factors are positive, so it reduces pressure.
        ''' </summary>
        Private Function FactorLowerPart(ByRef y As Double) As Double
            Dim chi As Double
            Dim yFactor As Double = y * BinaryResources.GetDouble(10) / XSecondLimit
            chi = -AFactor * yFactor ^ BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(10) - yFactor) ^ (BinaryResources.GetDouble(9) / Dfactor)
            Return chi
        End Function
        ''' <summary>
        ''' Maps y linearly from XSecondLimit up to the resource limit onto an angle in radians and
        ''' scales its sine by y3.
        ''' </summary>
        Private Function CenterPart(ByRef y As Double, ByRef y3 As Double) As Double
            Dim chi As Double
            Dim Degres As Double = (y - XSecondLimit) * BinaryResources.GetDouble(12) / (BinaryResources.GetDouble(9) - XSecondLimit) + BinaryResources.GetDouble(10)
            chi = y3 * Math.Sin(Degres)
            Return chi
        End Function
        ''' <summary>
        ''' Same sine form as CenterPart, but the angle starts at the upper limit with its own fixed
        ''' slope and offset from the resource table.
        ''' </summary>
        Private Function UpperPart(ByRef y As Double, ByRef y3 As Double) As Double
            Dim chi As Double
            Dim DegFactorUpper As Double = (y - BinaryResources.GetDouble(9)) * BinaryResources.GetDouble(12) / BinaryResources.GetDouble(13) + BinaryResources.GetDouble(14)
            chi = y3 * Math.Sin(DegFactorUpper)
            Return chi
        End Function
        ''' <summary>
        ''' The parameter ChiLowerSup receives the normalized position between two levels (callers
        ''' pass ArchingReduceF). At position 0 the cosine is 1, so chi = DiffChi + arch3LowerSup =
        ''' ChiUpperSup whatever the constants are; the linear term then blends toward arch3UpperSup
        ''' as the position grows.
        ''' </summary>
        Public Function ReturnArchingFactorBetweenSupports(ByRef ChiLowerSup As Double, ByRef ChiUpperSup As Double, ByRef arch3UpperSup As Double, ByRef arch3LowerSup As Double) As Double
            Dim DiffChi As Double = ChiUpperSup - arch3LowerSup
            Dim chi As Double = ((arch3UpperSup - arch3LowerSup - DiffChi) * ChiLowerSup + DiffChi) _
                * Math.Cos(ChiLowerSup * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)) + arch3LowerSup
            Return chi
        End Function
        ''' <summary>
        ''' Returns a pressure for soil index i of the spring's soil data. Only clay (SoilType 1)
        ''' whose VoidRatio equals the resource value takes the Cu-based branch; every other soil
        ''' returns its Porosity value. In the clay branch, a Cu not above the threshold leaves
        ''' Tarch at 0.
        ''' </summary>
        Public Function ReturnArchPressure(ByRef k2 As SoilMath.SoilData2, ByRef i As Integer,
                                           ByVal Cu As Double, Optional FS_BasalStability As Double = -1) As Double
            Dim Tarch As Double
            If k2.SoilType(i) = 1 Then
                If k2.VoidRatio(i) = BinaryResources.GetDouble(8) Then
                    If Cu > BinaryResources.GetDouble(8) Then
                        ' The cohesion-to-Cu ratio acts as a stability factor; a caller's
                        ' FS_BasalStability above the threshold replaces it.
                        Dim FsLim2 As Double = BinaryResources.GetDouble(15) * k2.Cohesion(i) / Cu
                        If FS_BasalStability > BinaryResources.GetDouble(8) Then FsLim2 = FS_BasalStability
                        If FsLim2 >= BinaryResources.GetDouble(9) Then
                            Tarch = BinaryResources.GetDouble(16) * Cu
                        Else
                            Tarch = (BinaryResources.GetDouble(9) - FsLim2) * BinaryResources.GetDouble(17) * Cu
                        End If
                    End If
                Else
                    Tarch = k2.Porosity(i)
                End If
            Else
                Tarch = k2.Porosity(i)
            End If
            Return Tarch
        End Function

        ''' <summary>
        ''' TopArchingY and BottArchingY receive YMax and YMin from GenerateArchingPressures. Cu is
        ''' read at the node of BottArchingY, from AtRestV when NoArchOnLeft is not positive (active
        ''' stage) and from ResultsRa otherwise. Larch(j) and Rarch(j) are passed ByRef, so
        ''' ClayArchingPressure writes into the array elements directly.
        ''' </summary>
        Public Sub CheckStiffClayArching(ByRef r As WallAnalysis.WallSolver, ByRef i As Integer, ByRef TopArchingY As Double, ByRef BottArchingY As Double,
                                            ByRef x3 As Double(), ByRef Larch As Double(), ByRef Rarch As Double(), ByRef NoArchOnLeft As Integer, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2)
            Dim CuStiffClay As Double
            Dim iAtY As Integer = WallDesign.Find_iAtEL(r, BottArchingY)
            If NoArchOnLeft <= 0 Then
                CuStiffClay = r.AtRestV(iAtY, i)
            Else
                CuStiffClay = r.ResultsRa(iAtY, i)
            End If
            Dim j As Integer
            If NoArchOnLeft <= 0 Then
                For j = 0 To iAtY - 1
                    ' The active pass includes nodes level with TopArchingY (<=), while the
                    ' passive pass further down uses a strict < and skips them.
                    If r.RES.EL(j) <= TopArchingY Then
                        If r.ActiveSpringsA(j).IsActive(i) = True Then 'first stage
                            ClayArchingPressure(TopArchingY, BottArchingY, x3, r.RES.EL(j), r.ActiveSpringsA(j), i, CuStiffClay, Larch(j), NoArchOnLeft, ProjInfo)
                        End If
                        If r.ActiveSpringsB(j).IsActive(i) = True Then
                            ClayArchingPressure(TopArchingY, BottArchingY, x3, r.RES.EL(j), r.ActiveSpringsB(j), i, CuStiffClay, Rarch(j), NoArchOnLeft, ProjInfo)
                        End If
                    End If
                Next
                ' The node at BottArchingY itself is handled after the loop and only on the A
                ' side, so Rarch keeps its earlier value there.
                j = iAtY
                If r.ActiveSpringsA(j).IsActive(i) = True Then
                    ClayArchingPressure(TopArchingY, BottArchingY, x3, r.RES.EL(j), r.ActiveSpringsA(j), i, CuStiffClay, Larch(j), NoArchOnLeft, ProjInfo)
                End If
            Else
                For j = 0 To iAtY - 1
                    If r.RES.EL(j) < TopArchingY Then
                        If r.PassiveSpringsA(j).IsActive(i) = True Then 'first stage
                            ClayArchingPressure(TopArchingY, BottArchingY, x3, r.RES.EL(j), r.PassiveSpringsA(j), i, CuStiffClay, Larch(j), NoArchOnLeft, ProjInfo)
                        End If
                        If r.PassiveSpringsB(j).IsActive(i) = True Then
                            ClayArchingPressure(TopArchingY, BottArchingY, x3, r.RES.EL(j), r.PassiveSpringsB(j), i, CuStiffClay, Rarch(j), NoArchOnLeft, ProjInfo)
                        End If
                    End If
                Next
                j = iAtY
                If r.PassiveSpringsA(j).IsActive(i) = True Then
                    ClayArchingPressure(TopArchingY, BottArchingY, x3, r.RES.EL(j), r.PassiveSpringsA(j), i, CuStiffClay, Larch(j), NoArchOnLeft, ProjInfo)
                End If
            End If
        End Sub
        ''' <summary>
        ''' True only for clay with the matching VoidRatio, a Cu above the threshold and a cohesion
        ''' ratio at or above the limit: the same test as ReturnArchPressure's Cu branch, but
        ''' without the FS_BasalStability override.
        ''' </summary>
        Private Function UseStiffClay(ByRef k2 As SoilMath.SoilData2, ByRef i As Integer, ByRef Cu As Double) As Boolean
            Dim res As Boolean
            If k2.VoidRatio(i) = BinaryResources.GetDouble(8) And k2.SoilType(i) = 1 Then
                If Cu > BinaryResources.GetDouble(8) Then
                    Dim FsLim As Double = BinaryResources.GetDouble(15) * k2.Cohesion(i) / Cu
                    If FsLim >= BinaryResources.GetDouble(9) Then res = True
                End If
            End If
            Return res
        End Function

        ''' <summary>
        ''' The return value is True for every SoilType 1 node and False for all other soils,
        ''' including the early returns; arch1First is written only when control reaches the
        ''' normalization step, so an early return keeps the value already in the array.
        ''' </summary>
        Public Function ClayArchingPressure(ByRef TopArchingY As Double, ByRef BottArchingY As Double, ByRef x3 As Double(),
                                          ByRef y As Double, ByRef k2 As SoilMath.SoilData2, ByRef i As Integer, ByRef Cu As Double,
                                          ByRef arch1First As Double, ByRef NoArchOnLeft As Integer, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As Boolean
            Dim IsSoftClay As Boolean
            Dim KaLimDiss2 As Double
            If k2.SoilType(i) = 1 Then
                IsSoftClay = True
                Dim AddedLevelAboveDI As Double = BinaryResources.GetDouble(18)
                Dim AddedDissAr As Double = BinaryResources.GetDouble(9)
                Dim IsStiffClay As Boolean
                ' Soft-clay path: it needs the matching VoidRatio and a positive cohesion, derives
                ' KaLimDiss2 from the cohesion ratio and raises AddedLevelAboveDI from the curve
                ' of KaAdjustSoftClay; the stiff path keeps the initial resource values of both.
                If UseStiffClay(k2, i, Cu) = False Then
                    If k2.VoidRatio(i) = BinaryResources.GetDouble(8) And k2.Cohesion(i) > BinaryResources.GetDouble(8) Then
                        Dim FsLim2 As Double = k2.Cohesion(i) * BinaryResources.GetDouble(15) / Cu
                        KaLimDiss2 = BinaryResources.GetDouble(9) - FsLim2
                        Dim TopArchingY2 As Double = KaAdjustSoftClay(FsLim2)
                        If TopArchingY2 > BinaryResources.GetDouble(8) Then
                            Dim AddFactor As Double = AdjustAdditionalSoftClayPress(TopArchingY2)
                            AddedLevelAboveDI = TopArchingY2 * AddFactor
                            AddedDissAr = BinaryResources.GetDouble(9)
                        End If
                        IsStiffClay = False
                    Else
                        Return IsSoftClay
                    End If
                Else
                    If k2.VoidRatio(i) = BinaryResources.GetDouble(8) And k2.Cohesion(i) > BinaryResources.GetDouble(8) Then
                        IsStiffClay = True
                    Else
                        Return IsSoftClay
                    End If
                End If
                ' Normalizes elevations so TopArchingY maps to 0 and BottArchingY to 1. Example:
                ' Top 10, Bott 0, x3 = {8, 4} gives ValueX = {0.2, 0.6} plus a last slot set from
                ' the resource table, and y = 5 gives ValueY = 0.5.
                Dim n As Integer = x3.GetUpperBound(0)
                ' Sized n + 2 so that the extra slot n + 1 can hold the closing bound after the
                ' last support.
                Dim ValueX(n + 1 + 1 - 1) As Double
                For jx = 0 To n
                    ValueX(jx) = (TopArchingY - x3(jx)) / (TopArchingY - BottArchingY)
                Next
                Dim ValueY As Double = (TopArchingY - y) / (TopArchingY - BottArchingY)
                Dim ValueTop As Double = (TopArchingY - x3(0)) / (TopArchingY - BottArchingY)
                Dim ValueBott As Double = (TopArchingY - x3(n)) / (TopArchingY - BottArchingY)
                ValueX(n + 1) = BinaryResources.GetDouble(9)
                If ValueY <= BinaryResources.GetDouble(8) Then
                    arch1First = BinaryResources.GetDouble(8)
                Else
                    arch1First = BinaryResources.GetDouble(8)
                    If IsStiffClay Then
                        ' Positional arguments carry other quantities than the parameter names
                        ' suggest: AddedLevelAboveDI goes in as AlfaValue, AddedDissAr as
                        ' yMaxValue, n as LowerSpan, the elevation y as archPress and x3 as
                        ' xBottom.
                        arch1First = ClayArchingPressureStiffClay(ValueY, AddedLevelAboveDI, AddedDissAr, ValueTop, ValueBott, ValueX, n, y, Cu, NoArchOnLeft, x3, ProjInfo)
                    Else
                        ' The soft-clay variant receives KaLimDiss2 in the slot named ProjInfo,
                        ' which it then forwards as xs.
                        arch1First = ClayArchingPressureSoftClay(ValueY, AddedLevelAboveDI, AddedDissAr, ValueTop, ValueBott, ValueX, n, y, Cu, NoArchOnLeft, x3, KaLimDiss2)
                    End If
                End If
            End If
            Return IsSoftClay
        End Function
        ''' <summary>
        ''' Splits ValueY into three zones: above the first support, below the last one, or between
        ''' two supports found by searching the descending elevations xBottom for the pair that
        ''' brackets the raw elevation archPress. If no pair matches, jLower stays 0.
        ''' </summary>
        Public Function ClayArchingPressureStiffClay(ByRef ValueY As Double, ByRef AlfaValue As Double, ByRef yMaxValue As Double,
                                              ByRef ValueTop As Double, ByRef ValueBott As Double, ByRef ValueX As Double(), ByRef LowerSpan As Double,
                                              ByRef archPress As Double, ByRef Cu As Double, ByRef NoArchOnLeft As Integer, ByRef xBottom As Double(), ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim LowerArchPress As Double
            If ValueY < ValueTop Then
                LowerArchPress = ArchPressureStiffClay(ValueY, AlfaValue, yMaxValue, ValueTop, ValueBott, ValueX(0), ValueBott, Cu, ProjInfo)
                ' (0 - NoArchOnLeft) sets the sign and scale: NoArchOnLeft = -1 gives 1, 1 gives
                ' -1 and 0 gives 0.
                LowerArchPress = LowerArchPress * (0 - NoArchOnLeft) 'used if there is no arching on soil springs on left side of wall
            ElseIf ValueY >= ValueBott Then
                LowerArchPress = ArchPressureStiffClay(ValueY, AlfaValue, yMaxValue, ValueTop, ValueBott, ValueX(LowerSpan), BinaryResources.GetDouble(9), Cu, ProjInfo)
                LowerArchPress = LowerArchPress * (0 - NoArchOnLeft) 'used if there is no arching on soil springs on left side of wall
            Else
                Dim jLower As Integer
                For j As Integer = 0 To LowerSpan
                    If archPress <= xBottom(j) And archPress > xBottom(j + 1) Then
                        jLower = j
                        Exit For
                    End If
                Next
                LowerArchPress = ArchPressureStiffClay(ValueY, AlfaValue, yMaxValue, ValueTop, ValueBott, ValueX(jLower), ValueX(jLower + 1), Cu, ProjInfo)
                LowerArchPress = LowerArchPress * (0 - NoArchOnLeft) 'used if there is no arching on soil springs on left side of wall
            End If
            Return LowerArchPress
        End Function
        ''' <summary>
        ''' The peak factor at ValueY comes from MaxArchFactorClay, and the stiffness multiplier
        ''' from ReduceArchPerStiffClay applied to a multiple of ValueUpper + ValueLower; the sum of
        ''' peak and reduction is scaled by Cu.
        ''' </summary>
        Public Function ArchPressureStiffClay(ByRef ValueY As Double, ByRef AlfaValue As Double, ByRef yMaxValue As Double,
                                              ByRef ValueTop As Double, ByRef ValueBott As Double, ByRef ValueUpper As Double, ByRef ValueLower As Double,
                                              ByRef Cu As Double, ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim MaxArchFactorUpper As Double = MaxArchFactorClay(ValueY, AlfaValue, ValueTop, ValueBott)
            MaxArchFactorClay(ValueUpper, AlfaValue, ValueTop, ValueBott)
            Dim ReducedArch As Double

            Dim ArchMultByCu As Double = BinaryResources.GetDouble(17) * (ValueUpper + ValueLower)
            Dim KfactorReduce As Double
            KfactorReduce = ReduceArchPerStiffClay(ArchMultByCu)
            If ValueY <= ValueBott Then
                ReducedArch = ReduceArchFactorClay(ValueUpper, ValueLower, ValueY, KfactorReduce * yMaxValue * MaxArchFactorUpper)
            Else
                ' Outside the support range, the reduction depends on Cu divided by a reference
                ' stress pa, which is rescaled by the ratio of two MaterialTable SectionModulus
                ' entries when UnitSystem is above 1, so Cu / pa stays dimensionless across unit
                ' systems.
                Dim pa As Double = BinaryResources.GetDouble(19)
                If ProjInfo.UnitSystem > 1 Then pa = BinaryResources.GetDouble(20) * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(ProjInfo.UnitSystem - 1).SectionModulus
                ReducedArch = ReduceArchFactorClay(ValueUpper, ValueLower, ValueY, BinaryResources.GetDouble(21) * Cu / pa)
            End If
            Return ((MaxArchFactorUpper + ReducedArch) * Cu)
        End Function
        ''' <summary>
        ''' Unlike the stiff-clay version, the reduction is scaled by yMaxValue and the whole sum by
        ''' both Cu and AlfaValue; the Double ProjInfo is passed on as xs.
        ''' </summary>
        Public Function ArchPressureSoftClay(ByRef ValueY As Double, ByRef AlfaValue As Double, ByRef yMaxValue As Double,
                                              ByRef ValueTop As Double, ByRef ValueBott As Double, ByRef ValueUpper As Double, ByRef ValueLower As Double,
                                              ByRef Cu As Double, ByRef ProjInfo As Double) As Double
            Dim MaxArchFactorUpper As Double = MaxArchFactorSoftClay(ValueY, AlfaValue, ValueTop, ValueBott)
            Dim ReducedArch As Double = ReduceArchFactorSoftClay(ValueY, ValueTop, ValueBott, ValueUpper, ValueLower, ProjInfo)
            Return ((MaxArchFactorUpper + ReducedArch * yMaxValue) * Cu * AlfaValue)
        End Function
        ''' <summary>
        ''' Same three-zone split and sign rule as ClayArchingPressureStiffClay, but it evaluates
        ''' ArchPressureSoftClay.
        ''' </summary>
        Public Function ClayArchingPressureSoftClay(ByRef ValueY As Double, ByRef AlfaValue As Double, ByRef yMaxValue As Double,
                                              ByRef ValueTop As Double, ByRef ValueBott As Double, ByRef ValueX As Double(), ByRef LowerSpan As Double,
                                              ByRef archPress As Double, ByRef Cu As Double, ByRef NoArchOnLeft As Integer, ByRef xBottom As Double(), ByRef ProjInfo As Double) As Double
            Dim LowerArchPress As Double
            If ValueY < ValueTop Then
                LowerArchPress = ArchPressureSoftClay(ValueY, AlfaValue, yMaxValue, ValueTop, ValueBott, ValueX(0), ValueBott, Cu, ProjInfo)
                LowerArchPress = LowerArchPress * (0 - NoArchOnLeft) 'used if there is no arching on soil springs on left side of wall
            ElseIf ValueY >= ValueBott Then
                LowerArchPress = ArchPressureSoftClay(ValueY, AlfaValue, yMaxValue, ValueTop, ValueBott, ValueX(LowerSpan), BinaryResources.GetDouble(9), Cu, ProjInfo)
                LowerArchPress = LowerArchPress * (0 - NoArchOnLeft) 'used if there is no arching on soil springs on left side of wall
            Else
                Dim jLower As Integer
                For j As Integer = 0 To LowerSpan
                    If archPress <= xBottom(j) And archPress > xBottom(j + 1) Then
                        jLower = j
                        Exit For
                    End If
                Next
                LowerArchPress = ArchPressureSoftClay(ValueY, AlfaValue, yMaxValue, ValueTop, ValueBott, ValueX(jLower), ValueX(jLower + 1), Cu, ProjInfo)
                LowerArchPress = LowerArchPress * (0 - NoArchOnLeft)  'used if there is no arching on soil springs on left side of wall
            End If
            Return LowerArchPress
        End Function
        ''' <summary>
        ''' Piecewise quadratic in y, split at Ytop and at a fixed resource level, and then scaled
        ''' by AlfaValue. Every real y falls into one of the branches.
        ''' </summary>
        Private Function MaxArchFactorClay(ByRef y As Double, ByRef AlfaValue As Double, ByRef Ytop As Double, ByRef Ybott As Double) As Double
            Dim MaxArch As Double
            If y < Ytop Then
                MaxArch = BinaryResources.GetDouble(24) * y ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(25) * y
            ElseIf y >= Ytop And y <= BinaryResources.GetDouble(26) Then
                MaxArch = BinaryResources.GetDouble(27) * y ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(28) * y + BinaryResources.GetDouble(29)
            ElseIf y > BinaryResources.GetDouble(26) Then
                MaxArch = BinaryResources.GetDouble(30) * y ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(31) * y + BinaryResources.GetDouble(32)
            End If
            MaxArch = MaxArch * AlfaValue
            Return MaxArch
        End Function
        ''' <summary>
        ''' Red1 is ValueY's relative position between ValueUpper and ValueLower; for example Upper
        ''' 0.2, Lower 0.6, Y 0.3 gives Red1 = 0.25. The left and right parts use the same shape
        ''' c·R^p − c·R on separately rescaled coordinates, which join at X2new.
        ''' </summary>
        Private Function ReduceArchFactorClay(ByRef ValueUpper As Double, ByRef ValueLower As Double, ByRef ValueY As Double, ByRef yMaxReduction As Double) As Double
            Dim ReducedArch As Double
            Dim Red1 As Double = (ValueY - ValueUpper) / (ValueLower - ValueUpper)
            Dim X2new As Double = BinaryResources.GetDouble(23)
            If Red1 <= X2new Then
                Dim RedLeft As Double = (Red1 / (BinaryResources.GetDouble(11) * X2new))
                ReducedArch = BinaryResources.GetDouble(15) * RedLeft ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15) * RedLeft
            Else
                Dim Y2 As Double = ValueUpper + (X2new * (ValueLower - ValueUpper))
                Dim RedRight As Double = BinaryResources.GetDouble(17) + BinaryResources.GetDouble(17) * (ValueY - Y2) / (ValueLower - Y2)
                ReducedArch = BinaryResources.GetDouble(15) * RedRight ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(15) * RedRight
            End If
            ReducedArch = ReducedArch * yMaxReduction
            ' Math.Min caps the scaled reduction at the resource value, so this function can lower
            ' the pressure but never raise it above that cap.
            ReducedArch = Math.Min(ReducedArch, BinaryResources.GetDouble(8))
            Return ReducedArch
        End Function
        ''' <summary>
        ''' Two quadratics in the input, split at a resource threshold.
        ''' </summary>
        Private Function ReduceArchPerStiffClay(ByRef KfactorReduce As Double) As Double
            Dim K2Factor As Double
            If KfactorReduce <= BinaryResources.GetDouble(33) Then
                K2Factor = BinaryResources.GetDouble(34) * KfactorReduce ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(35) * KfactorReduce + BinaryResources.GetDouble(36)
            Else
                K2Factor = BinaryResources.GetDouble(37) * KfactorReduce ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(38) * KfactorReduce + BinaryResources.GetDouble(39)
            End If
            Return K2Factor
        End Function
        ''' <summary>
        ''' At or below the split level a quadratic is used; when y is also within Ytop it is raised
        ''' by a polynomial in y / Ytop, the same one AdjustAdditionalSoftClayPress uses. The Ytop
        ''' guard comes before that division.
        ''' </summary>
        Private Function MaxArchFactorSoftClay(ByRef y As Double, ByRef AlfaValue As Double, ByRef Ytop As Double, ByRef Ybott As Double) As Double
            Dim MaxArch As Double
            If y <= BinaryResources.GetDouble(26) Then
                MaxArch = BinaryResources.GetDouble(40) * y ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(41) * y

                If y <= Ytop And Ytop > BinaryResources.GetDouble(8) Then
                    Dim KbyKt As Double = y / Ytop
                    Dim Addfactor As Double = BinaryResources.GetDouble(42) * KbyKt ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(44) * KbyKt ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(45) * KbyKt - BinaryResources.GetDouble(46)
                    MaxArch = MaxArch * (BinaryResources.GetDouble(9) + Addfactor * BinaryResources.GetDouble(15))
                End If
            ElseIf y > BinaryResources.GetDouble(26) Then
                MaxArch = BinaryResources.GetDouble(47) * y ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(48) * y + BinaryResources.GetDouble(49)
            End If
            Return MaxArch
        End Function
        ''' <summary>
        ''' Returns 0 for y at or above the top support, because ReducedArch is only assigned when y
        ''' &gt; TopSupportY. Below the bottom support it uses the last-span curve times
        ''' ArchMultReduceLastSpan(xs).
        ''' </summary>
        Private Function ReduceArchFactorSoftClay(ByRef y As Double, ByRef TopSupportY As Double, ByRef BottSupportY As Double,
                                                  ByRef ValueUpper As Double, ByRef ValueLower As Double, ByRef xs As Double) As Double
            Dim ReducedArch As Double

            If y > TopSupportY Then
                If y >= BottSupportY Then
                    Dim AdjustFormXStrength As Double = ArchMultReduceLastSpan(xs)
                    ReducedArch = ReduceArchFactorSoftClay_LastSpan(y, BottSupportY, BinaryResources.GetDouble(9), xs) * AdjustFormXStrength
                ElseIf ValueUpper = TopSupportY And y <= ValueLower And Math.Round(ValueLower, BinaryResources.GetInt(16)) < BinaryResources.GetDouble(9) Then
                    ReducedArch = ReduceArchFactorSoftClay_1stSpan(y, ValueUpper, ValueLower) * BinaryResources.GetDouble(50)
                Else
                    ReducedArch = ReduceArchFactorSoftClay_LastSpan(y, ValueUpper, ValueLower, xs * BinaryResources.GetDouble(51)) * BinaryResources.GetDouble(52)
                End If
            End If

            Return ReducedArch
        End Function
        ''' <summary>
        ''' Polynomial in Y with resource coefficients and exponents, replaced by a constant once Y
        ''' reaches the resource threshold.
        ''' </summary>
        Private Function ReduceArchFactorSoftClayMax(ByRef Y As Double) As Double
            Dim MaxPress As Double
            Dim KbyAlfa As Double

            KbyAlfa = Y
            MaxPress = BinaryResources.GetDouble(53) * KbyAlfa ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(54) * KbyAlfa ^ BinaryResources.GetDouble(43) +
                BinaryResources.GetDouble(55) * KbyAlfa ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(56) * KbyAlfa
            If KbyAlfa >= BinaryResources.GetDouble(57) Then
                MaxPress = BinaryResources.GetDouble(58)
            End If
            Return MaxPress
        End Function
        ''' <summary>
        ''' Multiplies the envelope value at y, taken from GeometryHelpers.Find_VALinBetweenX
        ''' between (TopY, Max1) and (BottY, Max2), by the span shape from
        ''' ReduceArchPressSoftClay_MidSpanEquation.
        ''' </summary>
        Private Function ReduceArchFactorSoftClay_1stSpan(ByRef y As Double, ByRef TopY As Double, ByRef BottY As Double) As Double
            Dim Max1 As Double = ReduceArchFactorSoftClayMax(TopY)
            Dim Max2 As Double = ReduceArchFactorSoftClayMax(BottY)
            Dim m14 As Double = GeometryHelpers.Find_VALinBetweenX(y, TopY, Max1, BottY, Max2)
            Dim m9 As Double = ReduceArchPressSoftClay_MidSpanEquation(y, TopY, BottY)
            Return m14 * m9
        End Function
        Private Function ReduceArchFactorSoftClay_MidSpan(ByRef y As Double, ByRef TopY As Double, ByRef BottY As Double) As Double
            Dim Max1 As Double = ReduceArchFactorSoftClayMax(TopY)
            Dim Max2 As Double = ReduceArchFactorSoftClayMax(BottY)
            Dim m14 As Double = GeometryHelpers.Find_VALinBetweenX(y, TopY, Max1, BottY, Max2)
            Dim m9 As Double = ReduceArchPressSoftClay_MidSpanEquation(y, TopY, BottY)
            Return m14 * m9
        End Function
        Private Function ReduceArchPressSoftClay_MidSpanEquation(ByRef y As Double, ByRef TopY As Double, ByRef BottY As Double) As Double
            'between support 1 and 2
            Dim PressReduction As Double
            Dim KbyLAlfa As Double
            ' KbyLAlfa is y's relative position from TopY to BottY; the polynomial's coefficients
            ' and exponents all come from the resource table, and Math.Min caps the result.
            KbyLAlfa = (y - TopY) / (BottY - TopY)
            PressReduction = BinaryResources.GetDouble(59) * KbyLAlfa ^ BinaryResources.GetDouble(60) +
                    BinaryResources.GetDouble(61) * KbyLAlfa ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(62) * KbyLAlfa ^ BinaryResources.GetDouble(43) +
                    BinaryResources.GetDouble(63) * KbyLAlfa ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(64) * KbyLAlfa + BinaryResources.GetDouble(65)
            PressReduction = Math.Min(BinaryResources.GetDouble(8), PressReduction)
            Return PressReduction
        End Function
        ''' <summary>
        ''' ValueS, the width of the final band, is a power of xLowerSpan clamped between two
        ''' resource bounds (Math.Max sets the floor, Math.Min the ceiling) before the envelope is
        ''' scaled by the last-span shape.
        ''' </summary>
        Private Function ReduceArchFactorSoftClay_LastSpan(ByRef y As Double, ByRef TopY As Double, ByRef BottY As Double, ByRef xLowerSpan As Double) As Double
            Dim ValueS As Double = BinaryResources.GetDouble(5)
            ValueS = BinaryResources.GetDouble(66) * xLowerSpan ^ BinaryResources.GetDouble(67)
            ValueS = Math.Max(ValueS, BinaryResources.GetDouble(69))
            ValueS = Math.Min(ValueS, BinaryResources.GetDouble(23))

            Dim Max1 As Double = ReduceArchFactorSoftClayMax(TopY)
            Dim Max2 As Double = ReduceArchFactorSoftClayMax(BottY)
            Dim m14 As Double = GeometryHelpers.Find_VALinBetweenX(y, TopY, Max1, BottY, Max2)
            Dim m9 As Double = ReduceArchPressSoftClay_LastSpanEquation(y, TopY, BottY, ValueS)
            Return m14 * m9
        End Function
        Private Function ReduceArchPressSoftClay_LastSpanEquation(ByRef y As Double, ByRef TopY As Double, ByRef BottY As Double, ByRef ValueS As Double) As Double
            'between bott support and toe
            'dimensionless depth on last span (KbyLAlfa)
            Dim PressReduction As Double
            Dim KbyLAlfa As Double
            KbyLAlfa = (y - TopY) / (BottY - TopY)
            ' Near the upper end, or when ValueS equals the resource value, the mid-span
            ' polynomial applies unchanged; deeper positions first hold a constant and then,
            ' inside the last band, reuse the polynomial on a remapped coordinate.
            If KbyLAlfa <= BinaryResources.GetDouble(17) Or ValueS = BinaryResources.GetDouble(5) Then
                PressReduction = BinaryResources.GetDouble(59) * KbyLAlfa ^ BinaryResources.GetDouble(60) +
                        BinaryResources.GetDouble(61) * KbyLAlfa ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(62) * KbyLAlfa ^ BinaryResources.GetDouble(43) +
                        BinaryResources.GetDouble(63) * KbyLAlfa ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(64) * KbyLAlfa + BinaryResources.GetDouble(65)
            Else
                If KbyLAlfa <= BinaryResources.GetDouble(9) - ValueS Then
                    PressReduction = BinaryResources.GetDouble(3)
                Else
                    ' Lfactor measures how far KbyLAlfa has moved into the band that starts at
                    ' (bound − ValueS), relative to the band width ValueS, so it reaches 1 at the
                    ' bound itself.
                    Dim Lfactor As Double = (KbyLAlfa - (BinaryResources.GetDouble(9) - ValueS)) / ValueS
                    Dim KbyLAlfa0 As Double = BinaryResources.GetDouble(2) + Lfactor * BinaryResources.GetDouble(5)
                    PressReduction = BinaryResources.GetDouble(59) * KbyLAlfa0 ^ BinaryResources.GetDouble(60) +
                        BinaryResources.GetDouble(61) * KbyLAlfa0 ^ BinaryResources.GetDouble(15) - BinaryResources.GetDouble(62) * KbyLAlfa0 ^ BinaryResources.GetDouble(43) +
                        BinaryResources.GetDouble(63) * KbyLAlfa0 ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(64) * KbyLAlfa0 + BinaryResources.GetDouble(65)
                End If
            End If
            ' Capped by the same Math.Min limit as the mid-span equation.
            PressReduction = Math.Min(BinaryResources.GetDouble(8), PressReduction)
            Return PressReduction
        End Function
        Private Function MaxArchFactorSoftClay_OLD(ByRef y As Double, ByRef AlfaValue As Double, ByRef Ytop As Double, ByRef Ybott As Double) As Double
            Dim MaxArch As Double
            If y < Ytop Then
                MaxArch = BinaryResources.GetDouble(71) * y ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(72) * y
            ElseIf y >= Ytop And y <= BinaryResources.GetDouble(26) Then
                MaxArch = BinaryResources.GetDouble(73) * y ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(74) * y + BinaryResources.GetDouble(75)
            ElseIf y > BinaryResources.GetDouble(26) Then
                MaxArch = BinaryResources.GetDouble(76) * y ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(77) * y + BinaryResources.GetDouble(78)
            End If
            MaxArch = MaxArch * AlfaValue
            Return MaxArch
        End Function
        ''' <summary>
        ''' The same polynomial as the Addfactor term of MaxArchFactorSoftClay, but evaluated at
        ''' TopArchingY directly instead of at a ratio.
        ''' </summary>
        Private Function AdjustAdditionalSoftClayPress(ByRef TopArchingY As Double) As Double
            'added pressure factor of soft clay above the top arching level
            Dim KbyKt As Double = TopArchingY
            Dim AddFactor As Double = BinaryResources.GetDouble(42) * KbyKt ^ BinaryResources.GetDouble(43) + BinaryResources.GetDouble(44) * KbyKt ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(45) * KbyKt - BinaryResources.GetDouble(46)
            Return AddFactor
        End Function
        ''' <summary>
        ''' A power of xs capped by Math.Min; it scales the reduction below the bottom support.
        ''' </summary>
        Private Function ArchMultReduceLastSpan(ByRef xs As Double) As Double
            'multiplier of the last span's reduction from the lower span's x
            Dim ArchMult As Double = BinaryResources.GetDouble(66) * xs ^ BinaryResources.GetDouble(67)
            ArchMult = Math.Min(ArchMult, BinaryResources.GetDouble(9))
            Return ArchMult
        End Function
        ''' <summary>
        ''' A quadratic in FSlim floored by Math.Max, so the returned level never drops below the
        ''' resource minimum.
        ''' </summary>
        Private Function KaAdjustSoftClay(ByRef FSlim As Double) As Double
            Dim hc As Double = FSlim
            Dim TopArchingY As Double = Math.Max(BinaryResources.GetDouble(79) * hc ^ BinaryResources.GetDouble(11) - BinaryResources.GetDouble(80) * hc + BinaryResources.GetDouble(81), BinaryResources.GetDouble(82))
            Return TopArchingY
        End Function
        ''' <summary>
        ''' Computes the arching pressure for each spring or ground anchor stage.
        ''' </summary>
        ''' <remarks></remarks>
        Public Sub GenerateArchingPressures(ByRef r As WallAnalysis.WallSolver, ByRef i As Integer, ByRef y As SummaryTableBuilder.DesignSection, ByRef k As Integer, ByRef Larch As Double(), ByRef Rarch As Double(), ByRef jstage As Integer)
            ' Larch and Rarch are ByRef and are re-created below, so the caller receives new
            ' arrays; on every early Exit Sub it keeps the arrays it passed in.
            Dim ActiveSupports() As Integer
            Dim ActiveElev() As Double
            Dim TopSup As Integer
            Dim YMin As Double
            Dim YMax As Double
            Dim YTop As Double
            Dim iTopArchingY As Integer
            Dim iBottArchingY As Integer
            Dim YTopSupportFromWallBott As Double 'this is needed for KaArching at toe linear decline
            Dim AxyReduceF As Double
            Dim ArchingReduceF As Double
            Dim iArchDissAtY3 As Integer
            Dim YDissArchAtY3 As Double
            Dim S As Double
            Dim LArchPress As Double
            Dim RArchPress As Double
            Dim AxyReduce() As Double
            Dim AkReduce As Double
            ' YMin and YMax are the lower and higher of the last left-surface point and the first
            ' right-surface point; k of -1 and 0 both read wall 0. Equal levels, after rounding,
            ' mean there is no excavation step and the method stops.
            If k = -1 Or k = 0 Then
                YMin = Math.Min(y.Walls(0).Stages(i).LeftSurface(y.Walls(0).Stages(i).LeftSurface.GetUpperBound(0)).Y, y.Walls(0).Stages(i).RightSurface(0).Y)
                YMax = Math.Max(y.Walls(0).Stages(i).LeftSurface(y.Walls(0).Stages(i).LeftSurface.GetUpperBound(0)).Y, y.Walls(0).Stages(i).RightSurface(0).Y)
            Else
                YMin = Math.Min(y.Walls(k).Stages(i).LeftSurface(y.Walls(k).Stages(i).LeftSurface.GetUpperBound(0)).Y, y.Walls(k).Stages(i).RightSurface(0).Y)
                YMax = Math.Max(y.Walls(k).Stages(i).LeftSurface(y.Walls(k).Stages(i).LeftSurface.GetUpperBound(0)).Y, y.Walls(k).Stages(i).RightSurface(0).Y)
            End If
            If Math.Round(YMin, BinaryResources.GetInt(2)) = Math.Round(YMax, BinaryResources.GetInt(2)) Then Exit Sub
            ' TopSup is the last valid index of ActiveSupports and ActiveElev as filled by
            ' GetActiveSupportsOnWall; a Nothing array means no support is active.
            TopSup = SoilSpringSetup.GetActiveSupportsOnWall(k, i, y.Supports2, ActiveSupports, True, YMin, ActiveElev)
            If ActiveSupports Is Nothing Then Exit Sub
            If TopSup > 0 Then
                'sort descending
                For j = 0 To TopSup - 1
                    For jj = j + 1 To TopSup
                        If ActiveElev(jj) > ActiveElev(j) Then
                            GeometryHelpers.SwapValues(ActiveElev(jj), ActiveElev(j))
                            GeometryHelpers.SwapValues(ActiveSupports(jj), ActiveSupports(j))
                        End If
                    Next
                Next
            End If
            ' No arching when even the lowest support lies above YMax.
            If ActiveElev(TopSup) > YMax Then Exit Sub
            ' A lowest support that was not active in the previous stage is dropped for this
            ' stage, and the method stops if no support is left.
            If i > 0 Then
                If y.Supports2(ActiveSupports(TopSup)).IsActive(i - 1) = False Then
                    TopSup = TopSup - 1
                    If TopSup < 0 Then Exit Sub
                    ReDim Preserve ActiveElev(TopSup)
                    ReDim Preserve ActiveSupports(TopSup)
                End If
            End If
            YTop = Me.YThirdLimit
            If TopSup = 0 Then
                ' With one support, YTop comes from the depth of the support below YMax relative
                ' to the excavation height; for YMax 10, YMin 2 and a support at 6 the ratio is 4
                ' / 8 = 0.5.
                If Me.OptionUseEABforOneSupport Then
                    Dim ZDistfromMaxActiveEl As Double = YMax - y.Supports2(ActiveSupports(0)).Elevation
                    Dim ActiveZone As Double = YMax - YMin
                    Dim KaDissRatio As Double = BinaryResources.GetDouble(8)
                    If ActiveZone > BinaryResources.GetDouble(8) Then KaDissRatio = ZDistfromMaxActiveEl / ActiveZone
                    YTop = KaAdjustSoftClay(KaDissRatio)
                End If
            End If
            iTopArchingY = WallDesign.Find_iAtEL(r, YMin)
            iBottArchingY = WallDesign.Find_iAtEL(r, ActiveElev(TopSup))
            ' If YMin and the lowest support map to the same node there is no span to load, so the
            ' method stops.
            If iTopArchingY = iBottArchingY Then Exit Sub 'NO Arching
            YTopSupportFromWallBott = ActiveElev(TopSup) - YMin
            ReDim Larch(r.RES.EL.GetUpperBound(0))
            ReDim Rarch(r.RES.EL.GetUpperBound(0))
            iArchDissAtY3 = iBottArchingY
            ' Raises the level where the lower arching zone starts above the lowest support by a
            ' multiple of that support's height above YMin, with Dfactor setting the multiple; the
            ' node is moved only when that level stays below YMax.
            YDissArchAtY3 = (ActiveElev(TopSup) - YMin) * (Dfactor - BinaryResources.GetDouble(9)) + ActiveElev(TopSup)
            If YDissArchAtY3 < YMax Then
                If TopSup >= 0 Then iArchDissAtY3 = WallDesign.Find_iAtEL(r, YDissArchAtY3)
            End If
            ReDim AxyReduce(Larch.GetUpperBound(0))
            AkReduce = BinaryResources.GetDouble(3)
            ' When the stage's cx flag is set, its FS_BasalStability is passed on as the stability
            ' override in ReturnArchPressure.
            If y.Walls(Math.Max(k, 0)).Stages(i).cx = True Then AkReduce = y.Walls(Math.Max(k, 0)).Stages(i).FS_BasalStability
            ' A jstage of 0 or below selects the active springs and Cu from AtRestV; a positive
            ' one selects the passive springs and ResultsRa. S is the spring's Porosity value at
            ' the lowest support and feeds the later value-pressure passes.
            If jstage <= 0 Then
                Dim Cu As Double = r.AtRestV(iTopArchingY, i)
                S = r.ActiveSpringsA(iBottArchingY).Porosity(i)
                ' Each For loop in this class counts from the index found for the higher elevation
                ' to the one for the lower; if Find_iAtEL returned them the other way round, the
                ' body would not run. ArchingReduceF is the node's height above YMin relative to
                ' the lowest support, e.g. node 4, YMin 2, support 6 gives 0.5.
                For j = iArchDissAtY3 To iTopArchingY
                    ArchingReduceF = (r.RES.EL(j) - YMin) / YTopSupportFromWallBott
                    AxyReduceF = ReturnArchingReduction(ArchingReduceF, YTop)
                    AxyReduce(j) = AxyReduceF
                    LArchPress = ReturnArchPressure(r.ActiveSpringsA(j), i, Cu, AkReduce)
                    RArchPress = ReturnArchPressure(r.ActiveSpringsB(j), i, Cu, AkReduce)
                    ' (0 - jstage) scales the result: jstage -1 gives 1, 0 gives 0, and a positive
                    ' stage flips the sign.
                    Larch(j) = (0 - jstage) * LArchPress * AxyReduceF
                    Rarch(j) = (0 - jstage) * RArchPress * AxyReduceF
                Next
            Else
                Dim Cu As Double = r.ResultsRa(iTopArchingY, i)
                S = r.PassiveSpringsA(iBottArchingY).Porosity(i)
                For j = iArchDissAtY3 To iTopArchingY
                    ArchingReduceF = (r.RES.EL(j) - YMin) / YTopSupportFromWallBott
                    AxyReduceF = ReturnArchingReduction(ArchingReduceF, YTop)
                    LArchPress = ReturnArchPressure(r.PassiveSpringsA(j), i, Cu, AkReduce)
                    RArchPress = ReturnArchPressure(r.PassiveSpringsB(j), i, Cu, AkReduce)

                    Larch(j) = (0 - jstage) * LArchPress * AxyReduceF
                    Rarch(j) = (0 - jstage) * RArchPress * AxyReduceF
                Next
            End If
            ' The end nodes of the lower zone are reset after the loop: Larch at its upper node
            ' and Rarch at the node at YMin.
            Larch(iArchDissAtY3) = BinaryResources.GetDouble(8)
            Rarch(iTopArchingY) = BinaryResources.GetDouble(8)
            ' Pairs are processed from the lowest upward (j-1 above j). In manual mode one method,
            ' chosen by OptionUseStressesAtLowestSupport, serves all pairs; in automatic mode
            ' SupportArchingMethodKaLowest chooses per lower support. Later passes overwrite the
            ' earlier values in the same nodes.
            If TopSup > 0 Then
                If Me.OptionSetAutomaticMode = False Then
                    If Me.OptionUseStressesAtLowestSupport = False Then
                        For j = TopSup To 1 Step -1
                            Arching_SetBetweenSupports_FromActive(r, i, ActiveElev(j - 1), ActiveElev(j), YMax, jstage, Larch, Rarch)
                        Next
                    Else
                        For j = TopSup To 1 Step -1
                            Arching_SetBetweenSupports_FromValuePress(r, i, ActiveElev(j - 1), ActiveElev(j), YMax, jstage, Larch, Rarch, S, YTop, AkReduce)
                        Next
                    End If
                Else
                    For j = TopSup To 1 Step -1
                        If SupportArchingMethodKaLowest(r, i, y, ActiveSupports(j)) = True Then
                            Arching_SetBetweenSupports_FromValuePress(r, i, ActiveElev(j - 1), ActiveElev(j), YMax, jstage, Larch, Rarch, S, YTop, AkReduce)
                        Else
                            Arching_SetBetweenSupports_FromActive(r, i, ActiveElev(j - 1), ActiveElev(j), YMax, jstage, Larch, Rarch)
                        End If
                    Next
                End If
            End If
            ' The zone above the highest support is loaded only when that support is below YMax;
            ' in automatic mode it needs at least two supports, so one support gets no top-zone
            ' pass there.
            If ActiveElev(0) < YMax Then
                If Me.OptionSetAutomaticMode = False Then
                    Arching_SetTopSupport(r, i, ActiveElev(0), YMax, jstage, Larch, Rarch, S, Me.OptionUseStressesAtLowestSupport)
                Else

                    If ActiveElev.GetUpperBound(0) > 0 Then
                        Dim ArchingDfactorTopSup As Boolean = SupportArchingMethodKaLowest(r, i, y, ActiveSupports(0))
                        Arching_SetTopSupport(r, i, ActiveElev(0), YMax, jstage, Larch, Rarch, S, ArchingDfactorTopSup)
                    End If
                End If

            End If
            ' Runs last, so its clay values replace any earlier ones; YMax goes in as the top and
            ' YMin as the bottom level, ActiveElev as the support levels and jstage as the sign
            ' flag.
            CheckStiffClayArching(r, i, YMax, YMin, ActiveElev, Larch, Rarch, jstage, y.ProjectInfo)
        End Sub
        ''' <summary>
        ''' Between two supports ArchingReduceF is 0 at BottElev and 1 at TopElev; for Top 8, Bott 4
        ''' and a node at 5 it is 0.25. Nodes at or above YMax are skipped, and the rounded position
        ''' limits which side is written at the ends of the span.
        ''' </summary>
        Private Sub Arching_SetBetweenSupports_FromActive(ByRef r As WallAnalysis.WallSolver, ByRef i As Integer, ByRef TopElev As Double, ByRef BottElev As Double, ByRef YMax As Double, ByRef jstage As Integer, ByRef Larch As Double(), ByRef Rarch As Double())
            If TopElev <= BottElev Then Exit Sub
            Dim iTopArchingY As Integer = WallDesign.Find_iAtEL(r, TopElev)
            Dim iBottArchingY As Integer = WallDesign.Find_iAtEL(r, BottElev)
            Dim dY As Double = TopElev - BottElev
            Dim AxyReduce As Double
            Dim ArchingReduceF As Double
            If jstage <= 0 Then
                For j = iTopArchingY To iBottArchingY
                    ArchingReduceF = (r.RES.EL(j) - BottElev) / dY
                    If r.RES.EL(j) < YMax Then 'dissatisfied arching stops at Ymax
                        AxyReduce = ReturnArchingFactorBetweenSupports(ArchingReduceF, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), BinaryResources.GetDouble(5))
                        If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) < BinaryResources.GetDouble(9) Then
                            Larch(j) = (0 - jstage) * r.ActiveSpringsA(j).Porosity(i) * AxyReduce
                        End If
                        If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) > BinaryResources.GetDouble(8) Then Rarch(j) = (0 - jstage) * r.ActiveSpringsB(j).Porosity(i) * AxyReduce
                    End If
                Next
            Else
                For j = iTopArchingY To iBottArchingY
                    ArchingReduceF = (r.RES.EL(j) - BottElev) / dY
                    If r.RES.EL(j) < YMax Then 'dissatisfied arching stops at Ymax
                        AxyReduce = ReturnArchingFactorBetweenSupports(ArchingReduceF, BinaryResources.GetDouble(9), BinaryResources.GetDouble(9), BinaryResources.GetDouble(5))
                        If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) < BinaryResources.GetDouble(9) Then
                            Larch(j) = (0 - jstage) * r.PassiveSpringsA(j).Porosity(i) * AxyReduce
                        End If
                        If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) > BinaryResources.GetDouble(8) Then Rarch(j) = (0 - jstage) * r.PassiveSpringsB(j).Porosity(i) * AxyReduce
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Same span walk as the FromActive version, but the left and right values are max(S ·
        ''' factor, KaLim · Porosity): the pressure at the lowest support scaled by the curve, with
        ''' a floor of a fixed fraction of the node's own spring value.
        ''' </summary>
        Private Sub Arching_SetBetweenSupports_FromValuePress(ByRef r As WallAnalysis.WallSolver, ByRef i As Integer, ByRef TopElev As Double, ByRef BottElev As Double, ByRef YMax As Double,
                                                              ByRef jstage As Integer, ByRef Larch As Double(), ByRef Rarch As Double(),
                                                              ByRef S As Double, ByRef YTop As Double, Optional FS_BasalStability As Double = -1)
            Dim AxyReduce As Double
            Dim ArchingReduceF As Double
            Dim KaLim As Double = BinaryResources.GetDouble(22)
            Dim S2 As Double
            Dim YLim As Double
            ' yW, the negative of YTop, is passed as both curve parameters, so the curve starts at
            ' yW at the lower support.
            Dim yW As Double = -YTop
            If TopElev <= BottElev Then Exit Sub
            Dim iTopArchingY As Integer = WallDesign.Find_iAtEL(r, TopElev)
            Dim iBottArchingY As Integer = WallDesign.Find_iAtEL(r, BottElev)
            Dim dY As Double = TopElev - BottElev
            Dim Cu As Double
            If jstage <= 0 Then
                Cu = r.AtRestV(iBottArchingY, i)
            Else
                Cu = r.ResultsRa(iBottArchingY, i)
            End If
            For j = iTopArchingY To iBottArchingY
                ArchingReduceF = (r.RES.EL(j) - BottElev) / dY
                If r.RES.EL(j) < YMax Then 'dissatisfied arching stops at Ymax
                    YLim = S
                    AxyReduce = ReturnArchingFactorBetweenSupports(ArchingReduceF, yW, yW, BinaryResources.GetDouble(5))
                    If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) < BinaryResources.GetDouble(9) Then
                        If jstage <= 0 Then
                            S2 = KaLim * r.ActiveSpringsA(j).Porosity(i)
                            ReturnArchPressure(r.ActiveSpringsA(j), i, Cu, FS_BasalStability)
                        Else
                            S2 = KaLim * r.PassiveSpringsA(j).Porosity(i)
                            ReturnArchPressure(r.PassiveSpringsA(j), i, Cu, FS_BasalStability)
                        End If
                        Larch(j) = (0 - jstage) * Math.Max(YLim * AxyReduce, S2)
                    End If
                    If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) > BinaryResources.GetDouble(8) Then
                        If jstage <= 0 Then
                            S2 = KaLim * r.ActiveSpringsB(j).Porosity(i)
                            ReturnArchPressure(r.ActiveSpringsB(j), i, Cu, FS_BasalStability)
                        Else
                            S2 = KaLim * r.PassiveSpringsB(j).Porosity(i)
                            ReturnArchPressure(r.PassiveSpringsB(j), i, Cu, FS_BasalStability)
                        End If
                        Rarch(j) = (0 - jstage) * Math.Max(YLim * AxyReduce, S2)
                    End If
                End If
            Next

        End Sub
        ''' <summary>
        ''' Loads the zone above the highest support, from TopSupportY up to a fraction of the
        ''' distance to YMax set by the resource divisor; ArchingReduceF is the node's height above
        ''' the support relative to YMax - TopSupportY, e.g. support 6, YMax 10, node 7 gives 0.25.
        ''' </summary>
        Private Sub Arching_SetTopSupport(ByRef r As WallAnalysis.WallSolver, ByRef i As Integer, ByRef TopSupportY As Double,
                                                              ByRef YMax As Double, ByRef jstage As Integer, ByRef Larch As Double(), ByRef Rarch As Double(),
                                                              ByRef S As Double, ByRef ArchingDfactorTopSup As Boolean)
            Dim AxyReduce As Double
            Dim ArchingReduceF As Double
            Dim iTopArchingY As Integer = WallDesign.Find_iAtEL(r, TopSupportY)
            Dim dY As Double = YMax - TopSupportY
            Dim YMaxZeroArchingFirstiY As Double = TopSupportY + dY / BinaryResources.GetDouble(43)
            Dim iAtZeroArchingYMax As Integer = WallDesign.Find_iAtEL(r, YMaxZeroArchingFirstiY)
            Dim yW As Double = -YThirdLimit
            Dim HValue As Double = BinaryResources.GetDouble(8)
            ' Runs only when the limit level and the support map to different nodes with the
            ' limit's index lower. With ArchingDfactorTopSup False the springs' own values are
            ' used, and the passive branch skips the node at iAtZeroArchingYMax; with True the
            ' lowest-support value S is used for every node.
            If iAtZeroArchingYMax < iTopArchingY Then
                If ArchingDfactorTopSup = False Then
                    If jstage <= 0 Then
                        For j = iAtZeroArchingYMax To iTopArchingY
                            If j >= iAtZeroArchingYMax Then
                                ArchingReduceF = (r.RES.EL(j) - TopSupportY) / dY
                                If r.RES.EL(j) < YMax Then 'dissatisfied arching stops at Ymax
                                    AxyReduce = ReturnArchingFactorBetweenSupports(ArchingReduceF, yW, HValue, BinaryResources.GetDouble(5))
                                    If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) < BinaryResources.GetDouble(9) Then
                                        Larch(j) = (0 - jstage) * r.ActiveSpringsA(j).Porosity(i) * AxyReduce
                                    End If
                                    If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) > BinaryResources.GetDouble(8) Then
                                        Rarch(j) = (0 - jstage) * r.ActiveSpringsB(j).Porosity(i) * AxyReduce
                                    End If
                                End If
                            End If
                        Next
                    Else
                        For j = iAtZeroArchingYMax To iTopArchingY
                            If j > iAtZeroArchingYMax Then
                                ArchingReduceF = (r.RES.EL(j) - TopSupportY) / dY
                                If r.RES.EL(j) < YMax Then 'dissatisfied arching stops at Ymax
                                    AxyReduce = ReturnArchingFactorBetweenSupports(ArchingReduceF, yW, HValue, BinaryResources.GetDouble(5))
                                    If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) < BinaryResources.GetDouble(9) Then
                                        Larch(j) = (0 - jstage) * r.PassiveSpringsA(j).Porosity(i) * AxyReduce
                                    End If
                                    If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) > BinaryResources.GetDouble(8) Then
                                        Rarch(j) = (0 - jstage) * r.PassiveSpringsB(j).Porosity(i) * AxyReduce
                                    End If
                                End If
                            End If
                        Next
                    End If
                Else
                    For j = iAtZeroArchingYMax To iTopArchingY
                        If j >= iAtZeroArchingYMax Then
                            ArchingReduceF = (r.RES.EL(j) - TopSupportY) / dY
                            If r.RES.EL(j) < YMax Then 'dissatisfied arching stops at Ymax
                                AxyReduce = ReturnArchingFactorBetweenSupports(ArchingReduceF, yW, HValue, BinaryResources.GetDouble(5))
                                If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) < BinaryResources.GetDouble(9) Then
                                    Larch(j) = (0 - jstage) * S * AxyReduce
                                End If
                                If Math.Round(ArchingReduceF, BinaryResources.GetInt(15)) > BinaryResources.GetDouble(8) Then
                                    Rarch(j) = (0 - jstage) * S * AxyReduce
                                End If
                            End If
                        End If
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Decides, from the support's Type and its prestress at the first stage in which it is
        ''' active, whether the span above it uses the value-pressure method (True) or the
        ''' spring-based one (False). Types 0 and 5 return False only when prestressed above the
        ''' resource value, types 1 and 2 only when prestressed below it, types 3, 4 and 6 always
        ''' return True, and any other type keeps the initial False.
        ''' </summary>
        Private Function SupportArchingMethodKaLowest(ByRef r As WallAnalysis.WallSolver, ByRef i As Integer, ByRef y As SummaryTableBuilder.DesignSection, ByRef LowerSupIndex As Integer) As Boolean
            Dim GWL As Boolean = False
            Dim FirstActive As Integer = SupportFirstActiveStage(y.Supports2(LowerSupIndex))
            Select Case y.Supports2(LowerSupIndex).Type
                Case 0
                    If y.Supports2(LowerSupIndex).IsPrestressed(FirstActive) = True And y.Supports2(LowerSupIndex).Prestress(FirstActive) > BinaryResources.GetDouble(8) Then
                        GWL = False
                    Else
                        GWL = True
                    End If
                Case 1, 2
                    If y.Supports2(LowerSupIndex).IsPrestressed(FirstActive) = True And y.Supports2(LowerSupIndex).Prestress(FirstActive) < BinaryResources.GetDouble(8) Then
                        GWL = False
                    Else
                        GWL = True
                    End If
                Case 3
                    GWL = True
                Case 4
                    GWL = True
                Case 5
                    If y.Supports2(LowerSupIndex).IsPrestressed(FirstActive) = True And y.Supports2(LowerSupIndex).Prestress(FirstActive) > BinaryResources.GetDouble(8) Then
                        GWL = False
                    Else
                        GWL = True
                    End If
                Case 6
                    GWL = True
            End Select
            Return GWL
        End Function
        ''' <summary>
        ''' Returns the index of the first stage flagged active, or -1 when IsActive is Nothing or
        ''' no stage is active.
        ''' </summary>
        Private Function SupportFirstActiveStage(ByRef B As SoilReinforcement.Support) As Integer
            Dim StageActive As Integer = -1
            If B.IsActive IsNot Nothing Then
                For j = 0 To B.IsActive.GetUpperBound(0)
                    If B.IsActive(j) = True Then
                        StageActive = j
                        Exit For
                    End If
                Next
            End If
            Return StageActive
        End Function
        ''' <summary>
        ''' Adds the earthquake terms for stage i to every spring's R: on active springs (k &lt;= 0)
        ''' as they are, on passive springs with the sign reversed. The += accumulates, so each call
        ''' adds them again.
        ''' </summary>
        Public Sub PassArchingStressesToSoilSprings(ByRef r As WallAnalysis.WallSolver, ByRef i As Integer, ByRef k As Integer)
            Dim iMax As Integer = r.RES.EL.GetUpperBound(0)
            'add soil spring pressures
            If k <= 0 Then
                For j = 0 To iMax
                    r.ActiveSpringsA(j).R(i) += r.EarthquakeM(j, i)
                    r.ActiveSpringsB(j).R(i) += r.EarthquakeN(j, i)
                Next
            Else
                For j = 0 To iMax
                    r.PassiveSpringsA(j).R(i) += -r.EarthquakeM(j, i)
                    r.PassiveSpringsB(j).R(i) += -r.EarthquakeN(j, i)
                Next
            End If
        End Sub


    End Class
End Module
