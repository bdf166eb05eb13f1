' Builds concrete-filled steel pipe sections for a pile record and registers the concrete they use
' in the project. CreateMonotubeSections starts from resource defaults for two diameters and a
' wall thickness, overrides them from the record's ExtraData, orders and clamps them, and then
' asks CreateSingleMonotubeSection for one or two sections. That helper fills a steel pipe from
' the project's first steel material, wraps it in a ConcreteSection and obtains a concrete index
' from SetMonotubeConcreteMaterial, which reuses a matching concrete or writes a new one.
' numberOfBdmt and project are passed ByRef down this chain, so the caller sees new materials and
' the updated counter.
Partial Module SectionPropertyQueries

    ''' <summary>
    ''' Returns a list holding zero, one or two sections and never Nothing. Any exception raised
    ''' while reading or sizing sends control to the catch, which still tries to add one fallback
    ''' section.
    ''' </summary>
    Private Function CreateMonotubeSections(ByVal pier As PileRecord,
                                            ByVal pierIndex As Integer,
                                            ByRef numberOfBdmt As Integer,
                                            ByRef project As CountryLookup.ProjectModel) As List(Of SectionModule.ConcreteSection)

        Dim F1 As New List(Of SectionModule.ConcreteSection)
        Try
            ' Defaults are set first, so a missing key, a null value or a rejected conversion
            ' still leaves usable geometry.
            Dim s1 As Double = BinaryResources.GetDouble(3325)
            Dim s2 As Double = BinaryResources.GetDouble(3326)
            Dim t As Double = BinaryResources.GetDouble(3327)
            ' These flags record which diameters came from the import; only when both are set can
            ' two sections be produced.
            Dim hasDiameter2 As Boolean = False
            Dim hasDiameter1 As Boolean = False

            If pier.ExtraData IsNot Nothing Then
                ' === Log all members of the imported pier ===
                Console.WriteLine($"  [IMPORT PIER] Pier {pier.PileGroup} - tổng số member: {pier.ExtraData.Count}")
                ' Every ExtraData entry is printed before any key is checked.
                For Each kvp In pier.ExtraData
                    Console.WriteLine($"  [IMPORT PIER]   {kvp.Key} = {kvp.Value}")
                Next

                If pier.ExtraData.ContainsKey("Tam") Then
                    Dim TamValue = pier.ExtraData("Tam")

                    ' Values are tested for both Nothing and DBNull; CType then throws on a
                    ' non-numeric value, and the outer catch turns that into the fallback section.
                    If TamValue IsNot Nothing AndAlso Not IsDBNull(TamValue) Then
                        ' The conversion returns a nullable value; no value, or one not above the
                        ' resource threshold, keeps the default s1.
                        Dim tamFeet = FieldConverter.ConvertFHWAFieldToDeepFND(CType(TamValue, Double), "Length", "Tam")
                        If tamFeet.HasValue AndAlso tamFeet.Value > BinaryResources.GetDouble(8) Then
                            ' The converted length is scaled by a resource factor and rounded to
                            ' one decimal place.
                            s1 = Math.Round(tamFeet.Value * BinaryResources.GetDouble(88), 1)
                            hasDiameter1 = True
                            Console.WriteLine($"  ✅ Using Tam flange thickness: {TamValue} = {s1} mm")
                        End If
                    End If
                End If

                If pier.ExtraData.ContainsKey("Nhị") Then
                    Dim nhiValue = pier.ExtraData("Nhị")

                    If nhiValue IsNot Nothing AndAlso Not IsDBNull(nhiValue) Then
                        Dim nhiFeet = FieldConverter.ConvertFHWAFieldToDeepFND(CType(nhiValue, Double), "Length", "Nhị")
                        If nhiFeet.HasValue AndAlso nhiFeet.Value > BinaryResources.GetDouble(8) Then
                            s2 = Math.Round(nhiFeet.Value * BinaryResources.GetDouble(88), 1)
                            hasDiameter2 = True
                            Console.WriteLine($"  ✅ Using Nhị flange thickness: {nhiValue} = {s2} mm")
                        End If
                    End If
                End If

                ' The key is decoded at run time; the null and conversion checks mirror the two
                ' diameter blocks above.
                If pier.ExtraData.ContainsKey(TextDecoder.Decode("", 63653)) Then
                    Dim thicknessValue = pier.ExtraData(TextDecoder.Decode("", 63653))

                    If thicknessValue IsNot Nothing AndAlso Not IsDBNull(thicknessValue) Then
                        Dim thicknessConverted = FieldConverter.ConvertFHWAFieldToDeepFND(CType(thicknessValue, Double), "Length", TextDecoder.Decode("", 57664))
                        If thicknessConverted.HasValue AndAlso thicknessConverted.Value > BinaryResources.GetDouble(8) Then
                            ' t comes from a power formula applied to the raw ExtraData value; the
                            ' converted value only decides whether the formula runs.
                            t = BinaryResources.GetDouble(3328) * Math.Pow(BinaryResources.GetDouble(3329), CType(thicknessValue, Double)) * BinaryResources.GetDouble(627)
                            ' Results above the resource limit are replaced by a fixed resource
                            ' thickness.
                            If t > BinaryResources.GetDouble(83) Then
                                t = BinaryResources.GetDouble(3330)
                            End If
                            Console.WriteLine(String.Format(TextDecoder.Decode("", 60627), thicknessValue, t))
                        End If
                    End If
                End If
            Else
                Console.WriteLine(String.Format(TextDecoder.Decode("", 59132), pier.PileGroup))
            End If

            ' Keep the larger diameter first, then clamp the values to their limits
            If s1 < s2 Then
                GeometryHelpers.SwapValues(s1, s2)
            End If
            ' Out-of-range values are replaced rather than clamped. A low s1 returns to its
            ' starting default, while a high s1 takes a different resource value.
            If s1 < BinaryResources.GetDouble(96) Then
                s1 = BinaryResources.GetDouble(3325)
            End If
            If s1 > BinaryResources.GetDouble(98) Then
                s1 = BinaryResources.GetDouble(87)
            End If
            If s2 < BinaryResources.GetDouble(96) Then
                s2 = BinaryResources.GetDouble(3326)
            End If
            If s2 > BinaryResources.GetDouble(98) Then
                s2 = BinaryResources.GetDouble(359)
            End If
            ' A thickness outside either bound falls back to its starting default.
            If t < BinaryResources.GetDouble(82) Then
                t = BinaryResources.GetDouble(3327)
            End If
            If t > BinaryResources.GetDouble(43) Then
                t = BinaryResources.GetDouble(3327)
            End If

            ' Two sections are built only when both diameters were imported and differ by more
            ' than a resource tolerance. Otherwise one section is built from s1, the larger value.
            If hasDiameter2 AndAlso hasDiameter1 AndAlso Math.Abs(s2 - s1) > BinaryResources.GetDouble(11) Then
                Console.WriteLine(String.Format(TextDecoder.Decode("", 57626), pier.PileGroup, s1 * BinaryResources.GetDouble(85), s2 * BinaryResources.GetDouble(85), t * BinaryResources.GetDouble(85)))

                ' Both sections share the same t and the same ByRef counter, and a Nothing result
                ' is simply left out of the list.
                Dim FUMerge01 = CreateSingleMonotubeSection(pier, s1, t, numberOfBdmt, String.Format(TextDecoder.Decode("", 57971), s1 * BinaryResources.GetDouble(85), t * BinaryResources.GetDouble(85)), project)
                If FUMerge01 IsNot Nothing Then F1.Add(FUMerge01)

                Dim FUMerge02 = CreateSingleMonotubeSection(pier, s2, t, numberOfBdmt, String.Format(TextDecoder.Decode("", 58143), s2 * BinaryResources.GetDouble(85), t * BinaryResources.GetDouble(85)), project)
                If FUMerge02 IsNot Nothing Then F1.Add(FUMerge02)

                Console.WriteLine(String.Format(TextDecoder.Decode("", 60681), F1.Count, pier.PileGroup))
            Else
                Console.WriteLine(String.Format(TextDecoder.Decode("", 63377), pier.PileGroup, s1 * BinaryResources.GetDouble(85), t * BinaryResources.GetDouble(85)))

                Dim singleSection = CreateSingleMonotubeSection(pier, s1, t, numberOfBdmt, String.Format(TextDecoder.Decode("", 62180), s1 * BinaryResources.GetDouble(85), t * BinaryResources.GetDouble(85)), project)
                If singleSection IsNot Nothing Then F1.Add(singleSection)
            End If

        Catch ex As Exception
            Console.WriteLine(String.Format(TextDecoder.Decode("", 62872), pier.PileGroup, ex.Message))
            ' The fallback uses the default diameter with the same fixed thickness that caps t,
            ' not the thickness default.
            Dim fallbackSection = CreateSingleMonotubeSection(pier, BinaryResources.GetDouble(3325), BinaryResources.GetDouble(3330), numberOfBdmt, TextDecoder.Decode("", 61467), project)
            If fallbackSection IsNot Nothing Then F1.Add(fallbackSection)
        End Try
        Return F1
    End Function


    ' ===== 辅助函数：创建单根管道 =====
    Private Function CreateSingleMonotubeSection(ByVal pier As PileRecord,
                                                 ByVal D As Double,
                                                 ByVal t As Double,
                                                 ByRef numberOfBdmt As Integer,
                                                 ByVal sectionName As String,
                                                 ByRef project As CountryLookup.ProjectModel) As SectionModule.ConcreteSection
        ' Any failure is logged and returns Nothing, which the callers skip.
        Try
            Dim s As New SectionModule.ConcreteSection(0)
            Dim M As New SteelBeamXml.SteelBeamSection

            ' This needs project.Steel to hold at least one element; an empty array ends in the
            ' catch.
            M.Fy = project.Steel(0).BaseStrength
            M.E = project.Steel(0).ElasticModulus
            M.Type = 1

            ' Fcm is optional. When it is absent or converts to no value or to a value not above
            ' the threshold, E keeps the steel modulus.
            If pier.ExtraData IsNot Nothing AndAlso
                       pier.ExtraData.ContainsKey("Fcm") Then

                Dim ConcreteStrength = FieldConverter.ConvertFHWAFieldToDeepFND(
                    CType(pier.ExtraData("Fcm"), Double), "Strength", "SectionFC")

                If ConcreteStrength.HasValue AndAlso ConcreteStrength.Value > BinaryResources.GetDouble(8) Then
                    M.E = ConcreteStrength.Value
                    Console.WriteLine($"  ✅ Using BASED on READ-FCM value... wrap it allll to pipe: {pier.ExtraData("Fcm")} = {ConcreteStrength.Value} MPa")
                End If
            End If

            M.Name = sectionName
            M.tP = t
            ' Derives the pipe properties in M from D and t; it must run before M.D is read for
            ' Height.
            SteelBeamHelpers.CalculateSteelbeamPipe(M, D, t)

            Dim j As New SectionModule.PositionedSteelBeam
            j.SteelSection = M
            s.SteelBeams = New List(Of SectionModule.PositionedSteelBeam)
            s.SteelBeams.Add(j)
            s.Type = BinaryResources.GetInt(20)
            ' Height is M.D as set by the pipe calculation, less a resource multiple of the wall
            ' thickness.
            s.Height = M.D - BinaryResources.GetDouble(11) * M.tP
            s.SteelSecHasConc = True

            ' This call may increment numberOfBdmt and grow project.Concrete.
            s.ConcMatIndex = SetMonotubeConcreteMaterial(numberOfBdmt, project)
            s.Name = M.Name

            Console.WriteLine($"  ✅ Successfully create Monotube SimpI . Name: {s.Name}        IMPORT {D}x{t}mm")
            Return s
        Catch ex As Exception
            Console.WriteLine($"                      TESTING   {ex.Message}")
            Return Nothing
        End Try
    End Function

    ' ===================================================================
    Private Function SetMonotubeConcreteMaterial(ByRef numberOfBdmt As Integer,
                                                 ByRef project As CountryLookup.ProjectModel) As Integer
        Try
            ' The strength is a fixed resource value, not read from the pier.
            Dim FC As Double = BinaryResources.GetDouble(195)

            ' Look for an existing concrete with the same strength
            For i As Integer = 0 To project.Concrete.GetUpperBound(0)
                If Math.Abs(project.Concrete(i).CompressiveStrength - FC) < BinaryResources.GetDouble(9) Then
                    Return i
                End If
            Next i

            ' Create a new concrete material
            numberOfBdmt = numberOfBdmt + 1
            ' If the incremented counter passes the array end, the array grows by one slot and the
            ' previous last entry is copied in as a template. For example, upper bound 3 and
            ' numberOfBdmt 3 give 4 > 3, so the array is resized to 0..4, entry 3 is copied into
            ' 4, and the counter becomes 4. When the counter still falls inside the array, that
            ' existing slot is overwritten instead.
            If numberOfBdmt > project.Concrete.GetUpperBound(0) Then
                Dim U11 As Integer = project.Concrete.GetUpperBound(0) + 1
                ReDim Preserve project.Concrete(U11)
                MaterialRoutines.Copy_Material(project.Concrete(U11 - 1), project.Concrete(U11))
                numberOfBdmt = U11
            End If

            project.Concrete(numberOfBdmt).Name = $"TaoMoiBetong_{FC}Mpa"
            project.Concrete(numberOfBdmt).CompressiveStrength = FC
            ' The modulus is a resource factor times the square root of FC.
            project.Concrete(numberOfBdmt).ElasticModulus = BinaryResources.GetDouble(3324) * Math.Sqrt(FC)
            project.Concrete(numberOfBdmt).SecondaryStrength = BinaryResources.GetDouble(85)
            project.Concrete(numberOfBdmt).UnitWeight = BinaryResources.GetDouble(306)
            project.Concrete(numberOfBdmt).PoissonRatio = BinaryResources.GetDouble(82)
            project.Concrete(numberOfBdmt).UltimateStrain = BinaryResources.GetDouble(1841)

            Console.WriteLine($"  ✅ Created new Monotube concrete: {CountryLookup.Concrete(numberOfBdmt).Name}, Fc={FC}, E={CountryLookup.Concrete(numberOfBdmt).ElasticModulus}")
            Return numberOfBdmt
        Catch ex As Exception
            Console.WriteLine(String.Format(TextDecoder.Decode("", 60707), ex.Message))
            ' On failure this returns the current counter, or 1 if the counter is lower.
            Return Math.Max(numberOfBdmt, 1)
        End Try
    End Function

    ' ===================================================================
    Private Function CreateDefaultConcreteSection(ByVal pier As PileRecord, ByVal pindx As Integer, ByRef numberOfBdmt As Integer, ByRef project As CountryLookup.ProjectModel) As SectionModule.ConcreteSection
        ' Delegates to the drilled-shaft builder, passing a resource value as the last argument.
        Return CreateDrilledShaftSection(project, pier, pindx, numberOfBdmt, BinaryResources.GetDouble(3))
    End Function
End Module
