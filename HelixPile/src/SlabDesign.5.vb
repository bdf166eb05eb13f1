Partial Module SlabDesign

    ''' <summary>
    ''' Searches bottom-layer bar and spacing combinations for a wall or slab section and writes
    ''' back the passing one with the least steel area, thickening the section when allowed and
    ''' nothing passes. Returns a boxed Boolean that says whether a design was found. Candidates
    ''' come from rebars between firstBar and lastBar, each tried at every spacing from minSpacing
    ''' to maxSpacing. loadFactor scales both moment and axial load before the capacity checks.
    ''' </summary>
    Function Redesign_WallSlab_Bottom(ByRef section As SectionModule.ConcreteSection, moment As Double, axialLoad As Double,
                                 ByRef loadFactor As Double, ByRef extraValue As Double,
                                 ByRef rebars() As Rebar,
                                 minSpacing As Double, maxSpacing As Double, spacingStep As Double,
                                 allowThickening As Boolean, maxHeight As Double, heightStep As Double,
                                 project As ProjectInfoHelper.ProjectInfo2,
                                 ByRef materials() As MaterialRoutines.Material, ByRef model As CountryLookup.ProjectModel) As Object
        Dim bestIndex As Integer
        Dim momentCapacity As Double
        Dim axialCapacity As Double
        Dim steelAreas() As Double
        Dim isValid() As Boolean
        Dim ratios() As Double
        Dim barCounts() As Double
        Dim barTypes() As Rebar
        Dim belowMinimum() As Boolean
        Dim ratio As Double
        Dim minArea As Double
        Dim index As Integer
        Dim count As Integer
        Dim factoredMoment As Double
        Dim spacing As Double
        Dim minSteel As Double
        Dim maxSteel As Double
        Dim maxHeightConverted As Double
        Dim heightStepConverted As Double
        Dim converter As UnitConversions.UnitConversion

        Dim found As Boolean = False

        Dim axialForce As Double = axialLoad
        ' trialSection is the working copy that every candidate is written into. section changes
        ' only when trialSection is copied back into it at the end.
        Dim trialSection As New SectionModule.ConcreteSection(0)

        ' Only the first design section's concrete code index is read; it selects the AllowBending
        ' setting passed to every capacity call below.
        Dim codeIndex As Integer = model.DesignSections(0).ConcCodeIndex
        Try
            ' This is read before the early return, so a bad ConcMatIndex lands in the outer
            ' Catch. The value is used only in the converted-units path.
            Dim unitWeight As Double = materials(section.ConcMatIndex).UnitWeight

            ' With no moment there is nothing to size, so the bars already in section are kept and
            ' the result is True.
            If moment = 0 Then
                found = True
                Return found
            End If

            Dim firstBar As Integer = 0
            Dim lastBar As Integer = UBound(rebars)


            ' When the existing top bar's name begins with the first decoded marker, the range is
            ' cut to end just before the first rebar whose name starts with the second decoded
            ' marker.
            If section.RStop(0).Bar.Name.Substring(0, 1) = TextDecoder.Decode("", 57775) Then
                For index = 0 To lastBar
                    If rebars(index).Name.Substring(0, 1) = TextDecoder.Decode("", 63335) Then
                        lastBar = index - 1
                        Exit For
                    End If
                Next
            End If

            ' When the top bar's name begins with the second marker, the range instead starts at
            ' the first rebar carrying it, searching only up to the current lastBar.
            If section.RStop(0).Bar.Name.Substring(0, 1) = TextDecoder.Decode("", 63335) Then
                For index = 0 To lastBar
                    If rebars(index).Name.Substring(0, 1) = TextDecoder.Decode("", 63335) Then
                        firstBar = index
                        Exit For
                    End If
                Next
            End If


            If project.UnitSystem = 1 Then

                section.Copy(trialSection)

' Each thickening pass re-enters here. count restarts at -1, so the candidate arrays are refilled
' from index 0 at the new height.
Stck:
                ratio = 0
                factoredMoment = moment * loadFactor
                count = -1

                ' Candidates are enumerated spacing first, then bar. For example, spacings 10, 15
                ' and 20 with 4 bars give count 0 to 11.
                For spacing = minSpacing To maxSpacing Step spacingStep

                    For index = firstBar To lastBar
                        trialSection.RSbot(0).Bar = rebars(index)
                        ' Steel per flange width is the bar area times FlangeWidth over spacing.
                        ' For example, area 1.29 with width 100 at spacing 20 gives 6.45, and
                        ' Position2 holds the bar count, 100 / 20 = 5.
                        trialSection.RSbot(0).SteelArea = trialSection.RSbot(0).Bar.SteelArea * trialSection.FlangeWidth / spacing
                        trialSection.RSbot(0).Position2 = trialSection.FlangeWidth / spacing

                        count = count + 1
                        ' All six arrays grow together, so one index names the same candidate in
                        ' each; ReDim Preserve keeps the earlier entries.
                        ReDim Preserve steelAreas(count)
                        ReDim Preserve isValid(count)
                        ReDim Preserve ratios(count)
                        ReDim Preserve barCounts(count)
                        ReDim Preserve barTypes(count)
                        ReDim Preserve belowMinimum(count)
                        barCounts(count) = trialSection.RSbot(0).Position2
                        barTypes(count) = trialSection.RSbot(0).Bar

                        ' A spacing below the bar diameter times the stored factor rejects the
                        ' candidate before any strength work.
                        If spacing < trialSection.RSbot(0).Bar.Diameter * BinaryResources.GetDouble(101) Then
                            isValid(count) = False
                        Else
                            ' Steel under the minimum is not rejected here. It is flagged in
                            ' belowMinimum and penalised in the interaction ratio instead.
                            minSteel = Concrete_Amin(0, trialSection)
                            If trialSection.RSbot(0).SteelArea < minSteel Then
                                belowMinimum(count) = True
                            End If
                            maxSteel = Concrete_Asmax_Comp(0, trialSection)
                            ' The limit applies to top plus bottom steel together, so the existing
                            ' top layer reduces the area left for the bottom layer.
                            If trialSection.RSbot(0).SteelArea + trialSection.RStop(0).SteelArea > maxSteel Then
                                isValid(count) = False
                            Else

                                Try

                                    ' Capacities are computed only for Type 0 sections. With axial
                                    ' load, the moment capacity at the factored axial force feeds
                                    ' the axial capacity for the factored moment. Without axial
                                    ' load, only the flexural capacity is found and axial capacity
                                    ' takes a stored constant.
                                    If trialSection.Type = 0 Then
                                        'If concrete is reinforced beam or wall or slab
                                        If axialForce <> 0 Then

                                            momentCapacity = Mu_RectConc(trialSection, axialForce * loadFactor, True, 1, MaterialCodes(codeIndex).AllowBending)
                                            axialCapacity = Pu_RectSlab(trialSection, factoredMoment, axialForce * loadFactor, momentCapacity, 1)
                                        Else

                                            momentCapacity = Mn_Conc_Rect(trialSection, False, MaterialCodes(codeIndex).AllowBending, 1)
                                            axialCapacity = BinaryResources.GetDouble(9)
                                        End If

                                        ' A candidate passes when axial capacity matches the sign
                                        ' of the force. A zero or positive force needs a capacity
                                        ' of zero or more; a negative force needs a negative
                                        ' capacity.
                                        If axialForce >= 0 Then
                                            If axialCapacity >= 0 Then
                                                isValid(count) = True
                                            Else
                                                isValid(count) = False
                                            End If
                                        Else
                                            If axialCapacity < 0 Then
                                                isValid(count) = True
                                            Else
                                                isValid(count) = False
                                            End If
                                        End If
                                    End If
                                Catch ex As Exception
                                    ' Any failure inside the capacity routines rejects the
                                    ' candidate and zeroes axialCapacity.
                                    axialCapacity = 0
                                    isValid(count) = False
                                End Try

                                Try
                                    If belowMinimum(count) = False Then
                                        ' The combined usage is the square root of the axial and
                                        ' moment usages, each raised to the stored exponent. The
                                        ' selection below accepts values up to a stored limit.
                                        ratio = Math.Sqrt((axialForce * loadFactor / axialCapacity) ^ BinaryResources.GetDouble(11) + (factoredMoment / momentCapacity) ^ BinaryResources.GetDouble(11))
                                    Else

                                        ' For candidates flagged under the minimum, the moment
                                        ' term is scaled by the ratio of two stored factors before
                                        ' combining.
                                        ratio = Math.Sqrt((axialForce * loadFactor / axialCapacity) ^ BinaryResources.GetDouble(11) + (BinaryResources.GetDouble(15) * factoredMoment / (BinaryResources.GetDouble(43) * momentCapacity)) ^ BinaryResources.GetDouble(11))
                                    End If

                                Catch ex As Exception
                                    ' If the ratio computation throws, the candidate is rejected
                                    ' and its ratio takes a stored value.
                                    isValid(count) = False
                                    ratio = BinaryResources.GetDouble(314)
                                End Try

                                ' Only candidates that reached the strength checks record their
                                ' area and ratio here.
                                steelAreas(count) = trialSection.RSbot(0).SteelArea
                                ratios(count) = ratio

                            End If

                        End If

                    Next

                Next


                ' minArea starts at a stored ceiling. The scan keeps the valid candidate with the
                ' smallest area whose ratio is within the limit. The comparison is strict, so on
                ' ties the earlier candidate wins (smaller spacing, then earlier bar).
                minArea = BinaryResources.GetDouble(320)

                For index = 0 To count

                    If isValid(index) And ratios(index) <= BinaryResources.GetDouble(9) Then

                        If steelAreas(index) < minArea Then


                            ' The bar, area and count are written into trialSection each time a
                            ' smaller area is seen, so after the loop it holds the overall
                            ' minimum.
                            trialSection.RSbot(0).Bar = barTypes(index)
                            trialSection.RSbot(0).SteelArea = steelAreas(index)
                            trialSection.RSbot(0).Position2 = barCounts(index)
                            found = True
                            minArea = steelAreas(index)
                            bestIndex = index


                        End If
                    End If
                Next

                ' If nothing passed and thickening is allowed, height grows by heightStep and the
                ' whole search repeats until a design is found or the height reaches maxHeight.
                ' For example, height 20, step 2 and max 24 give passes at 20, 22 and 24.
                If found = False And allowThickening Then
                    If trialSection.Height < maxHeight Then
                        trialSection.Height = trialSection.Height + heightStep
                        GoTo Stck
                    End If
                End If

                If found Then

                    ' A message box warns when the chosen candidate was one flagged under minimum
                    ' steel.
                    If belowMinimum(bestIndex) Then
                        MsgBox(TextDecoder.Decode("", 63623), MsgBoxStyle.OkOnly, UnitConversions.AppTitle & TextDecoder.Decode("", 57820))
                    End If

                    ' In this path, the caller's section is replaced only after a successful
                    ' search.
                    trialSection.Copy(section)
                End If
            End If

            ' This path serves project unit systems at or above a stored threshold. It is a
            ' separate If, so it is tested after the first block regardless of that block's
            ' result.
            If project.UnitSystem >= BinaryResources.GetInt(3) Then

                ' The converter maps the project's unit table to table entry 0. Height limits go
                ' through Dx, axial force through the PoissonRatio factor and moment through the
                ' Moment factor, while the spacing limits are used as given.
                converter = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(project.UnitSystem - 1), UnitConversions.MaterialTable(0))

                heightStepConverted = heightStep / converter.Dx
                maxHeightConverted = maxHeight / converter.Dx
                axialForce = axialForce * converter.PoissonRatio

                moment = moment * converter.Moment
                section.Copy(trialSection)

                ' The trial copy is converted in place, so every check below runs in base units.
                trialSection.ModifyUnits(converter, False)
Stck2:

                ' W_Slab is called on each pass with the gravity-scaled unit weight. Its result
                ' goes into ratio, which each candidate that reaches the strength checks
                ' overwrites.
                ratio = W_Slab(trialSection, 1, project, unitWeight * converter.Gravity)

                factoredMoment = moment * loadFactor
                count = -1


                For spacing = minSpacing To maxSpacing Step spacingStep

                    For index = firstBar To lastBar

                        trialSection.RSbot(0).Bar = rebars(index)
                        trialSection.RSbot(0).SteelArea = trialSection.RSbot(0).Bar.SteelArea * trialSection.FlangeWidth / spacing
                        trialSection.RSbot(0).Position2 = trialSection.FlangeWidth / spacing
                        count = count + 1
                        ReDim Preserve steelAreas(count)
                        ReDim Preserve isValid(count)
                        ReDim Preserve ratios(count)
                        ReDim Preserve barCounts(count)
                        ReDim Preserve barTypes(count)

                        barCounts(count) = trialSection.RSbot(0).Position2
                        barTypes(count) = trialSection.RSbot(0).Bar
                        If spacing < trialSection.RSbot(0).Bar.Diameter * BinaryResources.GetDouble(101) Then
                            isValid(count) = False
                        Else
                            minSteel = Concrete_Amin(0, trialSection)
                            ' Unlike the first path, steel below the minimum rejects the candidate
                            ' outright, so there is no penalty term and no warning here.
                            If trialSection.RSbot(0).SteelArea < minSteel Then
                                isValid(count) = False
                            Else

                                maxSteel = Concrete_Asmax_Comp(0, trialSection)
                                If trialSection.RSbot(0).SteelArea + trialSection.RStop(0).SteelArea > maxSteel Then
                                    isValid(count) = False
                                Else


                                    Try

                                        If trialSection.Type = 0 Then
                                            'If concrete is reinforced beam or wall or slab
                                            If axialForce <> 0 Then

                                                momentCapacity = Mu_RectConc(trialSection, axialForce * loadFactor, True, 1, MaterialCodes(codeIndex).AllowBending)
                                                axialCapacity = Pu_RectSlab(trialSection, factoredMoment, axialForce * loadFactor, momentCapacity, 1)
                                            Else

                                                momentCapacity = Mn_Conc_Rect(trialSection, False, MaterialCodes(codeIndex).AllowBending, 1)
                                                axialCapacity = BinaryResources.GetDouble(9)
                                            End If

                                            If axialForce >= 0 Then
                                                ' Here a zero axial capacity under a non-negative
                                                ' force fails, whereas the first path accepts it.
                                                If axialCapacity > 0 Then
                                                    isValid(count) = True
                                                Else
                                                    isValid(count) = False
                                                End If
                                            Else
                                                If axialCapacity < 0 Then
                                                    isValid(count) = True
                                                Else
                                                    isValid(count) = False
                                                End If
                                            End If
                                        End If
                                    Catch ex As Exception
                                        axialCapacity = 0
                                        isValid(count) = False
                                    End Try

                                    Try
                                        ratio = Math.Sqrt((axialForce * loadFactor / axialCapacity) ^ BinaryResources.GetDouble(11) + (factoredMoment / momentCapacity) ^ BinaryResources.GetDouble(11))
                                    Catch ex As Exception
                                        isValid(count) = False
                                        ratio = BinaryResources.GetDouble(314)
                                    End Try

                                    steelAreas(count) = trialSection.RSbot(0).SteelArea
                                    ratios(count) = ratio
                                End If
                            End If

                        End If

                    Next

                Next


                ' This is the same smallest-area selection as in the first path, applied to
                ' results in base units.
                minArea = BinaryResources.GetDouble(320)

                For index = 0 To count


                    If isValid(index) And ratios(index) <= BinaryResources.GetDouble(9) Then

                        If steelAreas(index) < minArea Then

                            trialSection.RSbot(0).Bar = barTypes(index)
                            trialSection.RSbot(0).SteelArea = steelAreas(index)
                            trialSection.RSbot(0).Position2 = barCounts(index)

                            found = True

                            minArea = steelAreas(index)

                        End If

                    End If
                Next


                ' Thickening here compares against the converted maximum height and converted
                ' step.
                If found = False And allowThickening Then
                    If trialSection.Height < maxHeightConverted Then
                        trialSection.Height = trialSection.Height + heightStepConverted

                        GoTo Stck2
                    End If
                End If

                Try

                    ' The reverse converter maps base units back to the project's units. A failure
                    ' is shown, and the copy below still runs.
                    converter = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(project.UnitSystem - 1))

                    trialSection.ModifyUnits(converter, False)
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & TextDecoder.Decode("", 61883))
                End Try

                Try
                    ' The section is copied back whether or not a design was found.
                    trialSection.Copy(section)
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & TextDecoder.Decode("", 60028))
                End Try
            End If
        Catch ex As Exception
            ' Any other failure is shown to the user, and found is returned as it stood.
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & TextDecoder.Decode("", 57989))
        End Try

        Return found
    End Function

End Module
