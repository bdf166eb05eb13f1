Option Strict Off
Imports DeepEx
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports ETABSv1
Imports MathNet.Numerics.RootFinding
Imports SAP2000v1
Imports Microsoft.Office.Interop
Imports System.Linq
Imports System.Runtime.CompilerServices

Partial Module SectionPropertyQueries

    ''' <summary>
    ''' The side length is taken from the first of three ExtraData keys, in order, that yields a
    ''' value above the GetDouble(8) threshold; if none does, the GetDouble(800) default stays.
    ''' </summary>
    Private Function CreateSquareConcreteSection(pile As PileRecord, pileIndex As Integer, ByRef concreteIndex As Integer) As SectionModule.ConcreteSection
        Try
            Dim section As SectionModule.ConcreteSection
            Dim sideLength As Double
            Dim sizeFound As Boolean
            section = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
            sideLength = BinaryResources.GetDouble(800)
            ' The later keys are consulted only while sizeFound still holds this initial value.
            sizeFound = CBool(BinaryResources.GetInt(1))
            If pile.ExtraData IsNot Nothing Then
                If pile.ExtraData.ContainsKey(TextDecoder.Decode("", 61264)) Then
                    Dim firstSize As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(pile.ExtraData(TextDecoder.Decode("", 61264))), TextDecoder.Decode("", 60207), TextDecoder.Decode("", 63344))
                    If firstSize.HasValue AndAlso firstSize.Value > BinaryResources.GetDouble(8) Then
                        ' Only the first key has two paths. A value above GetDouble(83) is used as
                        ' it stands, and a smaller one is scaled by GetDouble(88); the second and
                        ' third keys are always scaled.
                        If firstSize.Value > BinaryResources.GetDouble(83) Then
                            sideLength = firstSize.Value
                            sizeFound = CBool(BinaryResources.GetInt(0))
                        Else
                            sideLength = firstSize.Value * BinaryResources.GetDouble(88)
                            sizeFound = CBool(BinaryResources.GetInt(0))
                        End If
                        Console.WriteLine(String.Format(TextDecoder.Decode("", 57706), pile.ExtraData(TextDecoder.Decode("", 61264)), sideLength))
                    End If
                End If
                ' Fallback key, read only when the first key produced no usable size.
                If Not sizeFound AndAlso pile.ExtraData.ContainsKey(TextDecoder.Decode("", 58894)) Then
                    Dim secondSize As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(pile.ExtraData(TextDecoder.Decode("", 58894))), TextDecoder.Decode("", 60207), TextDecoder.Decode("", 61821))
                    If secondSize.HasValue AndAlso secondSize.Value > BinaryResources.GetDouble(8) Then
                        sideLength = secondSize.Value * BinaryResources.GetDouble(88)
                        Console.WriteLine(String.Format(TextDecoder.Decode("", 61290), pile.ExtraData(TextDecoder.Decode("", 58894)), sideLength))
                        sizeFound = CBool(BinaryResources.GetInt(0))
                    End If
                End If
                ' Last fallback, read only when neither earlier key produced a usable size.
                If Not sizeFound AndAlso pile.ExtraData.ContainsKey(TextDecoder.Decode("", 61328)) Then
                    Dim thirdSize As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(pile.ExtraData(TextDecoder.Decode("", 61328))), TextDecoder.Decode("", 60207), TextDecoder.Decode("", 59113))
                    If thirdSize.HasValue AndAlso thirdSize.Value > BinaryResources.GetDouble(8) Then
                        sideLength = thirdSize.Value * BinaryResources.GetDouble(88)
                        sizeFound = CBool(BinaryResources.GetInt(0))
                        Console.WriteLine(String.Format(TextDecoder.Decode("", 57706), pile.ExtraData(TextDecoder.Decode("", 61328)), sideLength))
                    End If
                End If
            End If
            ' A square uses one side length for height, flange width and web thickness.
            section.Height = sideLength
            section.Type = BinaryResources.GetInt(1)
            section.FlangeWidth = sideLength
            section.WebThickness = sideLength
            section.Name = String.Format(TextDecoder.Decode("", 62479), sideLength * BinaryResources.GetDouble(85))
            ' Top and bottom reinforcement start with the same default count, cover and bar; a
            ' steel-area field below may change only the counts.
            section.RStop(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(15)
            section.RStop(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(245)
            section.RStop(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(19))
            section.RSbot(BinaryResources.GetInt(1)).Position2 = BinaryResources.GetDouble(15)
            section.RSbot(BinaryResources.GetInt(1)).CentreCoord = BinaryResources.GetDouble(245)
            section.RSbot(BinaryResources.GetInt(1)).Bar = CountryLookup.Rebars(BinaryResources.GetInt(19))
            section.ShearSpacingVertical = BinaryResources.GetDouble(97)
            section.ShearRebar = CountryLookup.Rebars(BinaryResources.GetInt(3))
            ' Can grow the shared concrete array and advances concreteIndex through ByRef, so
            ' later piles continue from the new position.
            section.ConcMatIndex = SetFHWAPolyconcreteMarerialFixed(pile, concreteIndex)
            If pile.ExtraData IsNot Nothing Then
                If pile.ExtraData.ContainsKey(TextDecoder.Decode("", 62591)) Then
                    Dim totalSteelArea As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(pile.ExtraData(TextDecoder.Decode("", 62591))), TextDecoder.Decode("", 60207), TextDecoder.Decode("", 62372))
                    If totalSteelArea.HasValue AndAlso totalSteelArea.Value > BinaryResources.GetDouble(8) Then
                        ' The top layer's bar area serves as the reference for both layers, since
                        ' both use the same bar.
                        Dim barArea As Double = section.RStop(BinaryResources.GetInt(1)).Bar.SteelArea
                        If barArea > BinaryResources.GetDouble(8) Then
                            ' CInt rounds to the nearest integer before the clamp between
                            ' GetInt(15) and GetInt(42); e.g. a total area of 10.4 with a bar area
                            ' of 2 gives 5.2, then 5.
                            Dim barCount As Integer = Math.Max(BinaryResources.GetInt(15), Math.Min(BinaryResources.GetInt(42), CInt(totalSteelArea.Value / barArea)))
                            ' Integer division floors, so any remainder goes to the bottom layer,
                            ' and the two layers always add up to barCount.
                            section.RStop(BinaryResources.GetInt(1)).Position2 = barCount \ BinaryResources.GetInt(3)
                            section.RSbot(BinaryResources.GetInt(1)).Position2 = barCount - section.RStop(BinaryResources.GetInt(1)).Position2
                            Console.WriteLine(String.Format(TextDecoder.Decode("", 59239), barCount))
                        End If
                    End If
                End If
                ' This value is only logged; nothing in the section is changed by it.
                If pile.ExtraData.ContainsKey(TextDecoder.Decode("", 61961)) Then
                    Dim extraValue As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(pile.ExtraData(TextDecoder.Decode("", 61961))), TextDecoder.Decode("", 60207), TextDecoder.Decode("", 62389))
                    If extraValue.HasValue AndAlso extraValue.Value > BinaryResources.GetDouble(8) Then
                        Console.WriteLine(String.Format(TextDecoder.Decode("", 61641), extraValue.Value))
                    End If
                End If
            End If
            ' The gross area is computed after the bar counts are final, and the layer areas are
            ' set last from those counts.
            section.Area = section.ReturnGrossConcreteArea(BinaryResources.GetDouble(8))
            section.SetReinforcementLayerAreas()
            Return section
        Catch ex As Exception
            Console.WriteLine(String.Format(TextDecoder.Decode("", 63151), ex.Message))
            ' On any failure the caller receives Nothing instead of a partly built section.
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns an existing concrete entry whose strength lies within the GetDouble(9) tolerance of
    ''' the target, without touching concreteIndex; otherwise it claims the next slot and fills it.
    ''' </summary>
    Private Function SetFHWAPolyconcreteMarerialFixed(pile As PileRecord, ByRef concreteIndex As Integer) As Integer
        Try
            ' Default strength, replaced only by a converted field value above the GetDouble(8)
            ' threshold.
            Dim strength As Double = BinaryResources.GetDouble(367)
            If pile.ExtraData IsNot Nothing AndAlso pile.ExtraData.ContainsKey(TextDecoder.Decode("", 60600)) Then
                Dim strengthValue As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(pile.ExtraData(TextDecoder.Decode("", 60600))), TextDecoder.Decode("", 63179), TextDecoder.Decode("", 60600))
                If strengthValue.HasValue AndAlso strengthValue.Value > BinaryResources.GetDouble(8) Then
                    strength = strengthValue.Value
                End If
            End If
            ' The bounds come from Project3D.Concrete while the entries are read through
            ' CountryLookup.Concrete, so both must refer to the same data for the match to hold.
            For index As Integer = BinaryResources.GetInt(1) To CountryLookup.Project3D.Concrete.GetUpperBound(BinaryResources.GetInt(1))
                If Math.Abs(CountryLookup.Concrete(index).CompressiveStrength - strength) < BinaryResources.GetDouble(9) Then
                    Return index
                End If
            Next
            ' When the advanced index is still inside the array, the existing entry there is
            ' overwritten instead of a new one being appended.
            concreteIndex = concreteIndex + BinaryResources.GetInt(0)
            If concreteIndex > CountryLookup.Project3D.Concrete.GetUpperBound(BinaryResources.GetInt(1)) Then
                Dim newIndex As Integer = CountryLookup.Project3D.Concrete.GetUpperBound(BinaryResources.GetInt(1)) + BinaryResources.GetInt(0)
                ' ReDim Preserve keeps the existing entries; the previous last material is then
                ' copied into the new slot as a template before its fields are set.
                ReDim Preserve CountryLookup.Project3D.Concrete(newIndex)
                MaterialRoutines.Copy_Material(CountryLookup.Concrete(newIndex - BinaryResources.GetInt(0)), CountryLookup.Concrete(newIndex))
                concreteIndex = newIndex
            End If
            CountryLookup.Project3D.Concrete(concreteIndex).Name = String.Format(TextDecoder.Decode("", 59530), strength)
            CountryLookup.Project3D.Concrete(concreteIndex).CompressiveStrength = strength
            If pile.ExtraData IsNot Nothing AndAlso pile.ExtraData.ContainsKey(TextDecoder.Decode("", 59902)) Then
                Dim modulusValue As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(pile.ExtraData(TextDecoder.Decode("", 59902))), TextDecoder.Decode("", 63179), TextDecoder.Decode("", 59530))
                If modulusValue.HasValue AndAlso modulusValue.Value > BinaryResources.GetDouble(8) Then
                    CountryLookup.Project3D.Concrete(concreteIndex).ElasticModulus = modulusValue.Value
                Else
                    ' Without a usable modulus field, the modulus follows the square root of the
                    ' strength; e.g. a strength of 25 gives GetDouble(3324) × 5.
                    CountryLookup.Project3D.Concrete(concreteIndex).ElasticModulus = BinaryResources.GetDouble(3324) * Math.Sqrt(strength)
                End If
            Else
                CountryLookup.Project3D.Concrete(concreteIndex).ElasticModulus = BinaryResources.GetDouble(3324) * Math.Sqrt(strength)
            End If
            ' This value is only logged and does not change the material.
            If pile.ExtraData IsNot Nothing AndAlso pile.ExtraData.ContainsKey(TextDecoder.Decode("", 58523)) Then
                Dim extraValue As Double? = FieldConverter.ConvertFHWAFieldToDeepFND(CDbl(pile.ExtraData(TextDecoder.Decode("", 58523))), TextDecoder.Decode("", 63179), TextDecoder.Decode("", 59433))
                If extraValue.HasValue AndAlso extraValue.Value > BinaryResources.GetDouble(8) Then
                    Console.WriteLine(String.Format(TextDecoder.Decode("", 57637), extraValue.Value))
                End If
            End If
            ' These properties are fixed for every material created here, whatever the input.
            CountryLookup.Project3D.Concrete(concreteIndex).SecondaryStrength = BinaryResources.GetDouble(85)
            CountryLookup.Project3D.Concrete(concreteIndex).UnitWeight = BinaryResources.GetDouble(306)
            CountryLookup.Project3D.Concrete(concreteIndex).PoissonRatio = BinaryResources.GetDouble(82)
            CountryLookup.Project3D.Concrete(concreteIndex).UltimateStrain = BinaryResources.GetDouble(1841)
            Return concreteIndex
        Catch ex As Exception
            Console.WriteLine(String.Format(TextDecoder.Decode("", 63090), ex.Message))
            ' The caller always gets an index, the larger of concreteIndex and GetInt(1), even
            ' though concreteIndex may already have been advanced before the failure.
            Return Math.Max(concreteIndex, BinaryResources.GetInt(1))
        End Try
    End Function

    Private Function CreateOctagonalConcreteSection(pile As PileRecord, pileIndex As Integer, ByRef concreteIndex As Integer, ByRef project As CountryLookup.ProjectModel) As SectionModule.ConcreteSection
        ' Built as a drilled-shaft section and then retyped. If that section is Nothing, the
        ' assignments throw, the empty Catch swallows the error, and Nothing is returned.
        Dim section As SectionModule.ConcreteSection = CreateDrilledShaftSection(project, pile, pileIndex, concreteIndex, BinaryResources.GetDouble(3))
        Try
            section.Type = BinaryResources.GetInt(19)
            ' The area is recomputed after the type change, so it follows the octagonal type
            ' rather than the drilled-shaft one.
            section.Area = section.ReturnGrossConcreteArea(BinaryResources.GetDouble(8))
        Catch ex As Exception
        End Try
        Return section
    End Function

End Module
