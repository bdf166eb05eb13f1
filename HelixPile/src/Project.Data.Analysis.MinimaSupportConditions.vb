' Holds one stage's minimum-pressure rule for a wall, stores it as delimited text or XML, and
' applies it by raising spring values in a WallAnalysis.WallSolver. SetMinActivePressures picks a
' branch from the stage's equation type, or an override, and calls SetToWallActive or a
' SetToWallalphaTimesDepth overload. Each of these walks elevation indices from the ground-level
' index to the end of its range and lifts each spring's n with Math.Max: the active springs when
' L_R is zero or less, the passive ones otherwise. SetSpringMinR then lifts R to at least n
' through SetMinR, so the n floors must already be in place.
Imports System.Xml

Friend Module WallPressureModule

    Public Class WallPressureSettings

        ''' <summary>
        ''' Type codes choose the branch in SetMinActivePressures and the label in
        ''' ReturnDescribeString; when the code in force is 0, 4 or 5, SetMinActivePressures and
        ''' SetSpringMinR return without changing any spring.
        ''' </summary>
        Public Const KindNone As Integer = 0
        Public Const KindAlphaZ As Integer = 1
        Public Const KindAlphaTimesDepthConverted As Integer = 2
        Public Const KindThirdMode As Integer = 3
        Public Const KindGroundWater As Integer = 4
        Public Const KindRockWall As Integer = 5
        Public Const KindSupportWall As Integer = 6
        Public Const KindFreeSurface As Integer = 7

        ''' <summary>
        ''' Holds one of the Kind codes; it is the first field of the text form and the nTyp element
        ''' in XML.
        ''' </summary>
        Public Type As Integer

        ''' <summary>
        ''' Rate for the KindAlphaTimesDepthConverted rule: the floor at an index is alphaZ times
        ''' the depth below ground level. ModifyUnits rescales it by SectionModulus/L.
        ''' </summary>
        Public alphaZ As Double 'α*z
        ''' <summary>
        ''' Multiplier on the at-rest value in the KindAlphaZ rule; ModifyUnits leaves it as it is.
        ''' </summary>
        Public minKa As Double
        ''' <summary>
        ''' Constant floor in the KindAlphaZ rule; the applied value is the larger of minKa times
        ''' the at-rest value and minSh.
        ''' </summary>
        Public minSh As Double 'min horizontal active pressure
        ''' <summary>
        ''' When set, each spring-raising method here leaves entries whose SoilType for the wall is
        ''' 5 unchanged.
        ''' </summary>
        Public OptDoNotApplyToRock As Boolean
        ''' <summary>
        ''' When False, SetSpringMinR may start at Find_iExc's index instead of ground level, for
        ''' drive methods not handled separately and only if supports are listed at the wall.
        ''' </summary>
        Public OptApplyToApparentDiagrams As Boolean
        ''' <summary>
        ''' In this file it only shapes the title text, besides being stored and copied; no spring
        ''' method reads it.
        ''' </summary>
        Public OptApplyToActivePressures As Boolean

        ''' <summary>
        ''' OptApplyToActivePressures starts True; every other field keeps its zero or False
        ''' default, so Type starts as KindNone.
        ''' </summary>
        Sub New()
            OptApplyToActivePressures = True

            OptApplyToActivePressures = True

        End Sub

        ''' <summary>
        ''' Writes Type, alphaZ, minKa and minSh, each followed by c, then the three options
        ''' separated by c with nothing after the last, using Visual Basic's implicit conversions.
        ''' With defaults except Type 1, minKa 0.3 and minSh 5, and with c = ",", the result is
        ''' "1,0,0.3,5,False,False,True". FromString must read the fields in this same order.
        ''' </summary>
        Overloads Function ToString(ByRef i As Double, ByRef c As String) As String

            Dim s As String
            Dim s1 As String()
            ReDim s1(7)
            s1(0) = Type
            s1(1) = c
            s1(2) = alphaZ
            s1(3) = c
            s1(4) = minKa
            s1(5) = c
            s1(6) = minSh
            s1(7) = c

            s = String.Concat(s1)

            ' The second array has one element fewer because no separator follows the last option.
            ReDim s1(6)

            s1(0) = s
            s1(1) = OptApplyToApparentDiagrams
            s1(2) = c
            s1(3) = OptDoNotApplyToRock
            s1(4) = c
            s1(5) = OptApplyToActivePressures
            s1(6) = ""
            s = String.Concat(s1)

            Return s

        End Function

        ''' <summary>
        ''' Reads the fields back in the order ToString writes them, passing the same ByRef cursor i
        ''' and the delimiter c to each GetTextToCharNew call. The results convert implicitly to
        ''' Integer, Double or Boolean, so text such as "True" sets an option.
        ''' </summary>
        Overloads Sub FromString(ByRef s As String, ByRef d As Double, ByRef c As String, ByRef i As Integer)
            Type = UnitConversions.GetTextToCharNew(s, i, c)
            alphaZ = UnitConversions.GetTextToCharNew(s, i, c)
            minKa = UnitConversions.GetTextToCharNew(s, i, c)
            minSh = UnitConversions.GetTextToCharNew(s, i, c)

            OptApplyToApparentDiagrams = UnitConversions.GetTextToCharNew(s, i, c)
            OptDoNotApplyToRock = UnitConversions.GetTextToCharNew(s, i, c)
            ' The last field has no trailing c, so it is read with a different delimiter
            ' character, built from a stored resource code.
            OptApplyToActivePressures = UnitConversions.GetTextToCharNew(s, i, ChrW(BinaryResources.GetInt(24)))

        End Sub

        ''' <summary>
        ''' Writes one M2 element with the fixed UID attribute setM2 and one child per field,
        ''' converted implicitly to text so that the options appear as True or False. The child
        ''' order differs from the text form, with nTyp last; ReadFromXML does not depend on order.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)

            w.WriteStartElement("M2")
            w.WriteAttributeString("UID", "setM2")

            w.WriteElementString("alphaZ", alphaZ)

            w.WriteElementString("minKa", minKa)
            w.WriteElementString("minSh", minSh)

            w.WriteElementString("optdash", OptApplyToApparentDiagrams)
            w.WriteElementString("optrock", OptDoNotApplyToRock)
            w.WriteElementString("optAtoi", OptApplyToActivePressures)
            w.WriteElementString("nTyp", Type)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Matches each node by LocalName, so order does not matter; unknown names are ignored and
        ''' a missing element leaves its field unchanged. InnerText converts implicitly, which
        ''' throws InvalidCastException for text that does not parse as the field's type.
        ''' </summary>
        Sub ReadFromXML(ByRef wl As XmlNodeList)

            Dim i As Integer
            With wl
                For i = 0 To .Count - 1

                    With .Item(i)

                        Select Case .LocalName

                            Case "alphaZ"
                                alphaZ = .InnerText
                            Case "minKa"
                                minKa = .InnerText
                            Case "minSh"
                                minSh = .InnerText
                            Case "optdash"
                                OptApplyToApparentDiagrams = .InnerText
                            Case "optrock"
                                OptDoNotApplyToRock = .InnerText
                            Case "optAtoi"
                                OptApplyToActivePressures = .InnerText
                            Case "nTyp"
                                Type = .InnerText

                        End Select
                    End With
                Next i

            End With

        End Sub

        ''' <summary>
        ''' Copies every field onto M2. Because M2 is ByRef, a Nothing argument is replaced by a new
        ''' instance that the caller receives; an existing target is overwritten field by field, not
        ''' replaced.
        ''' </summary>
        Sub CopyTo(ByRef M2 As WallPressureSettings)


            If M2 Is Nothing Then M2 = New WallPressureSettings

            M2.alphaZ = alphaZ

            M2.minKa = minKa
            M2.minSh = minSh

            M2.OptApplyToApparentDiagrams = OptApplyToApparentDiagrams
            M2.OptDoNotApplyToRock = OptDoNotApplyToRock
            M2.OptApplyToActivePressures = OptApplyToActivePressures

            M2.Type = Type

        End Sub

        ''' <summary>
        ''' Rescales in place: alphaZ by SectionModulus/L and minSh by SectionModulus, with minKa
        ''' and Type unchanged. For SectionModulus 2 and L 4, alphaZ 3 becomes 1.5 and minSh 5
        ''' becomes 10. Calling it twice applies the factors twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion)
            With Me
                .alphaZ *= U.SectionModulus / U.L
                .minSh *= U.SectionModulus
            End With
        End Sub

        ''' <summary>
        ''' Raises the n floors on one side of one wall by rule type. The stage's
        ''' EquationSettings.Type is used unless pForceType_1_5_6 is zero or more; its default of -1
        ''' means no override. ForceType is only used as an index into deepex.Walls in the
        ''' KindFreeSurface branch, and codes with no case here change nothing.
        ''' </summary>
        Sub SetMinActivePressures(ByRef wallL_R As WallAnalysis.WallSolver, ByRef wall As Integer,
                                  ByRef L_R As Integer,
                                  ByRef [Object] As StageListHelpers.StageSettings,
                                  ByRef deepex As SummaryTableBuilder.DesignSection,
                                  ByRef ForceType As Integer,
                                  Optional ByVal pForceType_1_5_6 As Integer = -1)

            Dim ff As Integer = [Object].EquationSettings.Type
            If pForceType_1_5_6 >= 0 Then ff = pForceType_1_5_6
            ' Codes 0, 4 and 5 leave every spring untouched.
            If ff = 0 OrElse (ff = KindGroundWater Or ff = KindRockWall) Then Exit Sub
            Select Case ff
                Case Is = KindAlphaZ
                    ' The floor at each index is max(AtRestV*minKa, minSh), and it only replaces n
                    ' when it is larger.
                    Call SetToWallActive(wallL_R, wall, L_R, [Object], deepex, minKa, minSh)
                Case Is = KindAlphaTimesDepthConverted
                    ' The floor grows linearly with depth below ground level at the rate alphaZ.
                    Call SetToWallalphaTimesDepth(wallL_R, wall, L_R, [Object], deepex,
                                               Me.alphaZ)
                Case Is = KindThirdMode
                    ' A stored factor, converted when the project's unit system is not 2, using
                    ' the same SectionModulus/L ratio that ModifyUnits applies to alphaZ; the
                    ' converter maps MaterialTable(1) to the project's entry at UnitSystem-1.
                    Dim alphaFactor As Double = BinaryResources.GetDouble(60)
                    If deepex.ProjectInfo.UnitSystem <> 2 Then
                        Dim uc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(1), UnitConversions.MaterialTable(deepex.ProjectInfo.UnitSystem - 1))
                        alphaFactor *= uc.SectionModulus / uc.L
                    End If
                    Call SetToWallalphaTimesDepth(wallL_R, wall, L_R, [Object], deepex, alphaFactor)
                Case Is = KindSupportWall
                    ' Applies a stored constant pair through the at-rest rule, then a depth rule.
                    ' Both only raise n through Math.Max, so each index ends at the larger of the
                    ' two floors.
                    Call SetToWallActive(wallL_R, wall, L_R, [Object], deepex, BinaryResources.GetDouble(1), BinaryResources.GetDouble(8))
                    Dim alphaMod As Double = BinaryResources.GetDouble(133)
                    ' The depth factor is converted from MaterialTable(0) when the unit system is
                    ' not 1, unlike the third mode, which converts from MaterialTable(1) unless
                    ' the system is 2.
                    If deepex.ProjectInfo.UnitSystem <> 1 Then
                        Dim uc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(deepex.ProjectInfo.UnitSystem - 1))
                        alphaMod *= uc.SectionModulus / uc.L
                    End If
                    Call SetToWallalphaTimesDepth(wallL_R, wall, L_R, [Object], deepex, alphaMod)
                Case Is = KindFreeSurface
                    Dim dpRB, dpRS As Double
                    ' Here the converter is built from the numeric codes 1 and UnitSystem
                    ' directly, and only when UnitSystem is greater than 1.
                    Dim pq As Double = BinaryResources.GetDouble(134)
                    If deepex.ProjectInfo.UnitSystem > 1 Then
                        Dim uc As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, deepex.ProjectInfo.UnitSystem)
                        pq *= uc.SectionModulus / uc.L
                    End If

                    ' Water elevations on both sides are read at the X of deepex.Walls(ForceType);
                    ' L_R zero or less picks dpRB, otherwise dpRS.
                    [Object].GetLeftRightWaterElev(dpRB, dpRS, deepex.Walls(ForceType).MyWall.X)
                    Dim eLev As Double
                    If L_R <= 0 Then eLev = dpRB Else eLev = dpRS
                    ' A negative index means the elevation was not matched, and nothing is
                    ' applied. Otherwise the depth rule stops at the water index instead of the
                    ' last EL index.
                    Dim iAtGWt As Integer = WallDesign.Find_iAtEL(wallL_R.RES.EL, eLev)
                    If iAtGWt >= 0 Then
                        Call SetToWallalphaTimesDepth(wallL_R, wall, L_R, [Object], deepex, pq, iAtGWt)
                    End If
            End Select

        End Sub

        ''' <summary>
        ''' Lifts each spring's R to at least its n over a range chosen by the stage's drive method,
        ''' so it must run after the n floors are set; n values raised later reach R only on another
        ''' call. Unlike SetMinActivePressures, it always uses the stage's own
        ''' EquationSettings.Type, with no override.
        ''' </summary>
        Sub SetSpringMinR(ByRef wallL_R As WallAnalysis.WallSolver, ByRef wall As Integer,
                          ByRef L_R As Integer,
                          ByRef [Object] As StageListHelpers.StageSettings,
                          ByRef deepex As SummaryTableBuilder.DesignSection,
                          ByRef SPRINGINDEX As Integer)

            If [Object].EquationSettings.Type = 0 OrElse ([Object].EquationSettings.Type = KindGroundWater Or [Object].EquationSettings.Type = KindRockWall) Then Exit Sub

            ' The stage's ground level gives the first elevation index of the range.
            Dim eLev As Double = SummaryTableBuilder.DesignSection.GetGroundLevel([Object])
            ' Find_iAtEL can return a negative index, so the result is clamped to 0 and the range
            ' then starts at the first elevation.
            Dim iAtGW As Integer = Math.Max(WallDesign.Find_iAtEL(wallL_R.RES.EL, eLev), 0)
            ' The range always ends at the last EL index.
            Dim iMax As Integer = wallL_R.RES.EL.GetUpperBound(0)

            Dim i As Integer = iAtGW
            With [Object]
                ' Drive methods 0, 1, 8 and 9 start at ground level, 4 returns without change, and
                ' any other method may start at a different index.
                Select Case .DriveMethod
                    Case 0, 1
                        'nothing
                    Case Is = 4
                        Exit Sub
                    Case 8, 9
                        'nothing
                    Case Else
                        Dim s As New List(Of Integer)
                        s = deepex.ListOfSupportsAtWall(SPRINGINDEX, wall, True, True)
                        ' When supports are listed at this wall and apparent diagrams are off, the
                        ' start moves to the index Find_iExc returns for the stage.
                        If s.Count > 0 AndAlso OptApplyToApparentDiagrams = False Then
                            i = WallDesign.Find_iExc(wallL_R, [Object])
                        End If

                End Select

                ' i1 and i2 are passed ByRef, but SetMinR does not change them.
                Call SetMinR(i, iMax, wallL_R, wall, L_R)

            End With

        End Sub

        ''' <summary>
        ''' Raises n from the ground-level index to the last EL index so that n is at least
        ''' max(base*alphaFactor, Sh). The base is AtRestV on the active side (L_R zero or less) and
        ''' ResultsRa on the passive side. For base 10, alphaFactor 0.25 and Sh 3 the floor is
        ''' max(2.5, 3) = 3: an n of 2 becomes 3 and an n of 5 stays 5.
        ''' </summary>
        Overloads Sub SetToWallActive(ByRef wallL_R As WallAnalysis.WallSolver, ByRef wall As Integer,
                          ByRef L_R As Integer,
                          ByRef [Object] As StageListHelpers.StageSettings,
                          ByRef deepex As SummaryTableBuilder.DesignSection,
                          ByRef alphaFactor As Double, ByRef Sh As Double)

            Dim eLev As Double = SummaryTableBuilder.DesignSection.GetGroundLevel([Object])
            ' Find_iAtEL can return a negative index for an elevation it does not match; clamping
            ' to 0 starts the walk at the first index.
            Dim iAtGW As Integer = WallDesign.Find_iAtEL(wallL_R.RES.EL, eLev)
            iAtGW = Math.Max(iAtGW, 0)
            Dim iMax As Integer = wallL_R.RES.EL.GetUpperBound(0)

            Dim i As Integer
            ' With the rock option set, springs with SoilType 5 for this wall keep their n. The
            ' Else branch below repeats the same walks with no SoilType test.
            If OptDoNotApplyToRock Then
                If L_R <= 0 Then

                    'do not apply active pressures to rock layers here!
                    With wallL_R
                        ' The first index sets only the B spring, interior indices set both A and
                        ' B, and the last index sets only A. For iAtGW 0 and iMax 3 this touches
                        ' B0, A1, B1, A2, B2 and A3: six entries.
                        i = iAtGW


                        ' SoilType is read from the entry being updated, so the A and B springs at
                        ' one index are tested separately.
                        If .ActiveSpringsB(i).SoilType(wall) <> 5 Then

                            .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), Math.Max(.AtRestV(i, wall) * alphaFactor, Sh))

                        End If

                        ' If iAtGW+1 exceeds iMax-1 the loop is skipped and only the two end
                        ' entries change; if they are the same index, that index has both its B
                        ' and A raised.
                        For i = iAtGW + 1 To iMax - 1
                            If .ActiveSpringsA(i).SoilType(wall) <> 5 Then
                                .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), Math.Max(.AtRestV(i, wall) * alphaFactor, Sh))
                            End If
                            If .ActiveSpringsB(i).SoilType(wall) <> 5 Then
                                .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), Math.Max(.AtRestV(i, wall) * alphaFactor, Sh))
                            End If

                        Next

                        i = iMax
                        If .ActiveSpringsA(i).SoilType(wall) <> 5 Then
                            .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), Math.Max(.AtRestV(i, wall) * alphaFactor, Sh))
                        End If
                    End With

                Else
                    ' The passive side uses ResultsRa as the base instead of AtRestV; the walk
                    ' pattern is the same.
                    With wallL_R
                        i = iAtGW
                        'do not apply active pressures to rock layers here!

                        If .PassiveSpringsB(i).SoilType(wall) <> 5 Then
                            .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), Math.Max(.ResultsRa(i, wall) * alphaFactor, Sh))
                        End If
                        For i = iAtGW + 1 To iMax - 1
                            If .PassiveSpringsA(i).SoilType(wall) <> 5 Then
                                .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), Math.Max(.ResultsRa(i, wall) * alphaFactor, Sh))
                            End If
                            If .PassiveSpringsB(i).SoilType(wall) <> 5 Then
                                .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), Math.Max(.ResultsRa(i, wall) * alphaFactor, Sh))
                            End If
                        Next
                        i = iMax
                        If .PassiveSpringsA(i).SoilType(wall) <> 5 Then
                            .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), Math.Max(.ResultsRa(i, wall) * alphaFactor, Sh))
                        End If
                    End With
                End If


            Else

                ' Same walks as above with no SoilType test, so every entry in the range can be
                ' raised.
                With wallL_R
                    If L_R <= 0 Then
                        i = iAtGW
                        .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), Math.Max(.AtRestV(i, wall) * alphaFactor, Sh))

                        For i = iAtGW + 1 To iMax - 1
                            .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), Math.Max(.AtRestV(i, wall) * alphaFactor, Sh))
                            .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), Math.Max(.AtRestV(i, wall) * alphaFactor, Sh))
                        Next
                        i = iMax
                        .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), Math.Max(.AtRestV(i, wall) * alphaFactor, Sh))

                    Else
                        i = iAtGW

                        .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), Math.Max(.ResultsRa(i, wall) * alphaFactor, Sh))
                        For i = iAtGW + 1 To iMax - 1
                            .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), Math.Max(.ResultsRa(i, wall) * alphaFactor, Sh))
                            .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), Math.Max(.ResultsRa(i, wall) * alphaFactor, Sh))
                        Next

                        i = iMax
                        .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), Math.Max(.ResultsRa(i, wall) * alphaFactor, Sh))

                    End If

                End With
            End If

        End Sub

        ''' <summary>
        ''' Same walk as SetToWallActive, but the floor is alphaFactor times depth below ground,
        ''' alphaFactor*(eLev - EL(i)). With eLev 100, EL(i) 94 and alphaFactor 2 the floor is 12.
        ''' Indices above ground give a negative floor, which Math.Max ignores unless n is lower
        ''' still.
        ''' </summary>
        Sub SetToWallalphaTimesDepth(ByRef wallL_R As WallAnalysis.WallSolver, ByRef wall As Integer,
                          ByRef L_R As Integer,
                          ByRef [Object] As StageListHelpers.StageSettings,
                          ByRef deepex As SummaryTableBuilder.DesignSection,
                          ByRef alphaFactor As Double)

            ' eLev is both where the walk starts and the zero point for depth.
            Dim eLev As Double = SummaryTableBuilder.DesignSection.GetGroundLevel([Object])
            Dim iAtGW As Integer = WallDesign.Find_iAtEL(wallL_R.RES.EL, eLev)
            iAtGW = Math.Max(iAtGW, 0)
            Dim iMax As Integer = wallL_R.RES.EL.GetUpperBound(0)

            Dim i As Integer
            ' The SoilType 5 skip applies here just as in SetToWallActive.
            If OptDoNotApplyToRock Then
                If L_R <= 0 Then

                    'do not apply active pressures to rock layers here!
                    With wallL_R
                        i = iAtGW
                        If .ActiveSpringsB(i).SoilType(wall) <> 5 Then
                            .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        End If


                        For i = iAtGW + 1 To iMax - 1
                            If .ActiveSpringsA(i).SoilType(wall) <> 5 Then
                                .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            End If
                            If .ActiveSpringsB(i).SoilType(wall) <> 5 Then
                                .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            End If

                        Next

                        i = iMax
                        If .ActiveSpringsA(i).SoilType(wall) <> 5 Then
                            .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        End If
                    End With

                Else
                    ' The passive springs get the same depth floor; only the arrays differ.
                    With wallL_R
                        i = iAtGW
                        'do not apply active pressures to rock layers here!

                        If .PassiveSpringsB(i).SoilType(wall) <> 5 Then
                            .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        End If
                        For i = iAtGW + 1 To iMax - 1
                            If .PassiveSpringsA(i).SoilType(wall) <> 5 Then
                                .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            End If
                            If .PassiveSpringsB(i).SoilType(wall) <> 5 Then
                                .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            End If
                        Next
                        i = iMax
                        If .PassiveSpringsA(i).SoilType(wall) <> 5 Then
                            .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        End If
                    End With
                End If


            Else

                ' Without the rock option, every active or passive entry in the range is compared
                ' with the depth floor.
                With wallL_R
                    If L_R <= 0 Then
                        i = iAtGW
                        .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))

                        For i = iAtGW + 1 To iMax - 1
                            .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        Next
                        i = iMax
                        .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))

                    Else
                        i = iAtGW

                        .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        For i = iAtGW + 1 To iMax - 1
                            .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        Next

                        i = iMax
                        .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))

                    End If

                End With
            End If

        End Sub

        ''' <summary>
        ''' Same depth rule as the other overload, but the walk ends at iAtH rather than the last EL
        ''' index, so springs past that index are left alone. If iAtH equals the ground index, the
        ''' loop is skipped and that one index has both its B and A raised.
        ''' </summary>
        Sub SetToWallalphaTimesDepth(ByRef wallL_R As WallAnalysis.WallSolver, ByRef wall As Integer,
                          ByRef L_R As Integer,
                          ByRef [Object] As StageListHelpers.StageSettings,
                          ByRef deepex As SummaryTableBuilder.DesignSection,
                          ByRef alphaFactor As Double, ByRef iAtH As Integer)

            Dim eLev As Double = SummaryTableBuilder.DesignSection.GetGroundLevel([Object])
            Dim iAtGW As Integer = WallDesign.Find_iAtEL(wallL_R.RES.EL, eLev)
            iAtGW = Math.Max(iAtGW, 0)
            ' iAtH is used as given; the only caller here passes it only when it is zero or more.
            Dim iMax As Integer = iAtH

            Dim i As Integer
            If OptDoNotApplyToRock Then
                If L_R <= 0 Then

                    'do not apply active pressures to rock layers here!
                    With wallL_R
                        i = iAtGW
                        If .ActiveSpringsB(i).SoilType(wall) <> 5 Then
                            .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        End If


                        For i = iAtGW + 1 To iMax - 1
                            If .ActiveSpringsA(i).SoilType(wall) <> 5 Then
                                .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            End If
                            If .ActiveSpringsB(i).SoilType(wall) <> 5 Then
                                .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            End If

                        Next

                        i = iMax
                        If .ActiveSpringsA(i).SoilType(wall) <> 5 Then
                            .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        End If
                    End With

                Else
                    With wallL_R
                        i = iAtGW
                        'do not apply active pressures to rock layers here!

                        If .PassiveSpringsB(i).SoilType(wall) <> 5 Then
                            .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        End If
                        For i = iAtGW + 1 To iMax - 1
                            If .PassiveSpringsA(i).SoilType(wall) <> 5 Then
                                .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            End If
                            If .PassiveSpringsB(i).SoilType(wall) <> 5 Then
                                .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            End If
                        Next
                        i = iMax
                        If .PassiveSpringsA(i).SoilType(wall) <> 5 Then
                            .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        End If
                    End With
                End If


            Else

                With wallL_R
                    If L_R <= 0 Then
                        i = iAtGW
                        .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))

                        For i = iAtGW + 1 To iMax - 1
                            .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            .ActiveSpringsB(i).n(wall) = Math.Max(.ActiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        Next
                        i = iMax
                        .ActiveSpringsA(i).n(wall) = Math.Max(.ActiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))

                    Else
                        i = iAtGW

                        .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        For i = iAtGW + 1 To iMax - 1
                            .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                            .PassiveSpringsB(i).n(wall) = Math.Max(.PassiveSpringsB(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))
                        Next

                        i = iMax
                        .PassiveSpringsA(i).n(wall) = Math.Max(.PassiveSpringsA(i).n(wall), alphaFactor * (eLev - .RES.EL(i)))

                    End If

                End With
            End If

        End Sub

        ''' <summary>
        ''' Lifts R to at least n from i1 to i2 on the side chosen by L_R, with the same pattern as
        ''' the n walks: B at i1, A and B in between, A at i2. For n 7 and R 4, R becomes 7; an R of
        ''' 9 stays 9. With the rock option set, SoilType 5 entries keep their R.
        ''' </summary>
        Public Sub SetMinR(ByRef i1 As Integer, ByRef i2 As Integer, ByRef c As WallAnalysis.WallSolver, ByRef wall As Integer, ByRef L_R As Integer)

            Dim i As Integer
            If OptDoNotApplyToRock = False Then
                If L_R <= 0 Then

                    c.ActiveSpringsB(i1).R(wall) = Math.Max(c.ActiveSpringsB(i1).R(wall), c.ActiveSpringsB(i1).n(wall))
                    For i = i1 + 1 To i2 - 1
                        c.ActiveSpringsA(i).R(wall) = Math.Max(c.ActiveSpringsA(i).n(wall), c.ActiveSpringsA(i).R(wall))
                        c.ActiveSpringsB(i).R(wall) = Math.Max(c.ActiveSpringsB(i).n(wall), c.ActiveSpringsB(i).R(wall))
                    Next
                    c.ActiveSpringsA(i2).R(wall) = Math.Max(c.ActiveSpringsA(i2).n(wall), c.ActiveSpringsA(i2).R(wall))

                Else
                    c.PassiveSpringsB(i1).R(wall) = Math.Max(c.PassiveSpringsB(i1).R(wall), c.PassiveSpringsB(i1).n(wall))
                    For i = i1 + 1 To i2 - 1
                        c.PassiveSpringsA(i).R(wall) = Math.Max(c.PassiveSpringsA(i).n(wall), c.PassiveSpringsA(i).R(wall))
                        c.PassiveSpringsB(i).R(wall) = Math.Max(c.PassiveSpringsB(i).n(wall), c.PassiveSpringsB(i).R(wall))
                    Next
                    c.PassiveSpringsA(i2).R(wall) = Math.Max(c.PassiveSpringsA(i2).n(wall), c.PassiveSpringsA(i2).R(wall))

                End If

            Else
                ' The active springs are used when L_R is zero or less, and the passive ones
                ' otherwise, the same split the n methods use.
                If L_R <= 0 Then
                    'do not apply active pressures to rock layers here!

                    If c.ActiveSpringsB(i1).SoilType(wall) <> 5 Then c.ActiveSpringsB(i1).R(wall) = Math.Max(c.ActiveSpringsB(i1).R(wall), c.ActiveSpringsB(i1).n(wall))
                    For i = i1 + 1 To i2 - 1
                        If c.ActiveSpringsA(i).SoilType(wall) <> 5 Then c.ActiveSpringsA(i).R(wall) = Math.Max(c.ActiveSpringsA(i).n(wall), c.ActiveSpringsA(i).R(wall))
                        If c.ActiveSpringsB(i).SoilType(wall) <> 5 Then c.ActiveSpringsB(i).R(wall) = Math.Max(c.ActiveSpringsB(i).n(wall), c.ActiveSpringsB(i).R(wall))
                    Next
                    If c.ActiveSpringsA(i2).SoilType(wall) <> 5 Then c.ActiveSpringsA(i2).R(wall) = Math.Max(c.ActiveSpringsA(i2).n(wall), c.ActiveSpringsA(i2).R(wall))

                Else
                    'do not apply active pressures to rock layers here!

                    If c.PassiveSpringsB(i1).SoilType(wall) <> 5 Then c.PassiveSpringsB(i1).R(wall) = Math.Max(c.PassiveSpringsB(i1).R(wall), c.PassiveSpringsB(i1).n(wall))
                    For i = i1 + 1 To i2 - 1
                        If c.PassiveSpringsA(i).SoilType(wall) <> 5 Then c.PassiveSpringsA(i).R(wall) = Math.Max(c.PassiveSpringsA(i).n(wall), c.PassiveSpringsA(i).R(wall))
                        If c.PassiveSpringsB(i).SoilType(wall) <> 5 Then c.PassiveSpringsB(i).R(wall) = Math.Max(c.PassiveSpringsB(i).n(wall), c.PassiveSpringsB(i).R(wall))
                    Next
                    If c.PassiveSpringsA(i2).SoilType(wall) <> 5 Then c.PassiveSpringsA(i2).R(wall) = Math.Max(c.PassiveSpringsA(i2).n(wall), c.PassiveSpringsA(i2).R(wall))

                End If


            End If

        End Sub

        ''' <summary>
        ''' Builds a short label for the rule type. Only KindAlphaZ and KindAlphaTimesDepthConverted
        ''' include values; the other cases are fixed text. A Type outside 0 to 7 leaves s
        ''' unassigned, and the function returns Nothing.
        ''' </summary>
        Public Function ReturnDescribeString(ByRef UO As ProjectInfoHelper.ProjectInfo2) As String

            Dim s As String
            Select Case Type
                Case Is = KindNone
                    s = "(→not applicable)"
                Case Is = KindAlphaZ
                    Dim s1(6) As String
                    s1(0) = "(& min"
                    ' minKa is shown to 3 decimals, so 0.28571 appears as 0.286, while minSh uses
                    ' UO.Style+1 decimals and is followed by the text in UO.Grade.
                    s1(1) = Math.Round(minKa, 3)
                    s1(2) = ", "
                    s1(3) = GeometryHelpers.ConfigTextFour
                    s1(4) = " sh ="
                    s1(5) = Math.Round(minSh, UO.Style + 1)
                    s1(6) = UO.Grade
                    s = String.Concat(s1)
                Case Is = KindAlphaTimesDepthConverted
                    ' alphaZ is rounded to UO.Style+1 decimals, so with Style 1 a value of 2.456
                    ' shows as 2.46.
                    s = Math.Round(alphaZ, UO.Style + 1) & " γh)"
                Case Is = KindThirdMode
                    s = "(→Liqu.Lim)"
                Case Is = KindGroundWater
                    s = "(→reqd.L.Forc)"
                Case Is = KindRockWall
                    s = "(→modr.a-Diag)"
                Case Is = 6
                    s = "(→bact.ext.Diag)"
                Case Is = 7
                    s = "(→ReqOrActv)"
            End Select

            Return s

        End Function

        ''' <summary>
        ''' Builds the title prefix from the options. Types 4 and 5 return "Nail)" whatever the
        ''' options are, and type 7 discards the option text and returns "(Reqrd,". Otherwise,
        ''' active on and apparent off gives "(minApplAtv"; both on gives "(minApplAtv, AppDiag), ";
        ''' apparent only gives "(minAppl), ".
        ''' </summary>
        Function ReturnTitleDescribeString() As String
            Dim s, s1 As String
            s1 = "(minAppl"

            If Type = KindGroundWater Or Type = KindRockWall Then
                s = "Nail)"
            Else

                If OptApplyToActivePressures Then s1 &= "Atv"

                If OptApplyToApparentDiagrams Then
                    ' AppDiag is added only when the active option is also set, but the closing
                    ' "), " depends on the apparent option alone.
                    If OptApplyToActivePressures Then s1 &= ", AppDiag"

                    s1 &= "), "

                End If
                If Type = KindFreeSurface Then
                    s1 = "(Reqrd,"    'overrides OptApplyToActivePressures
                End If
                s = s1
            End If
            Return s
        End Function

    End Class

End Module
