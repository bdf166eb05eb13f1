Imports DeepEx
Imports System.Math

Partial Friend Module SegmentalJointTools

    ' the codes the segment generators give a Panel2 (the values of Panel2's own constants where
    ' it has them: shapes 0 straight / 2 tapered, taper 0 by angle / 1 by offset, category 3 honeycomb)
    Public Enum eCategory
        MAIN = 0
        KEY = 1
        COUNTERLeft = 2
        COUNTERRight = 4
    End Enum
    Public Enum OPENING_SHAPE
        RECT = 0
        TRAPEZOID = 2
    End Enum
    Public Enum eRadiusType
        CENTERLINE = 0
    End Enum
    Public Enum eTaperDefinition
        AddRemoveFraction = 2
    End Enum
    ' the project's unit system (GeneralInfo/ProjectInfo.UnitSystem): 1 English (in, psi, kips),
    ' 2 kg-cm, 3 SI (kN-m); Ton_m is the first system converted from kg-cm, hence 3 too
    Public Enum eUnitSystem
        English = 1
        ''' <summary>
        ''' The aliases US, eUS and IMP share the value 1, so every `= eUnitSystem.English` test
        ''' below also matches them, while Kg_cm/Metric and SI/Ton_m fall through to the other
        ''' branch.
        ''' </summary>
        US = 1
        eUS = 1
        IMP = 1
        Kg_cm = 2
        Metric = 2
        SI = 3
        eSI = 3
        International = 3
        Ton_m = 3
    End Enum
    ''' <summary>
    ''' Tunneling specific functions and procedures
    ''' </summary>
    Partial Public Class RingGenerator

        ''' <summary>
        ''' Generates a segment based on given parameters. The segment is placed on a given theta
        ''' </summary>
        Public Shared Function GenerateRectSegment(ByRef Span As Double, ByRef D As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Theta As Double, Optional Length As Double = -1) As SegmentalJointTools.Panel2
            ' Builds a straight (RECT) MAIN segment whose outer arc is the same length at start
            ' and end, so it has no taper. It starts from a Panel2 made with the True constructor
            ' flag and then sets radius, thickness, angle, width and arc lengths.
            Dim result As New SegmentalJointTools.Panel2(True)

            result.RADIUS_TYPE = eRadiusType.CENTERLINE
            ' BaseRadius is Span divided by the resource value GetDouble(11). The same divisor
            ' turns the width into CenterOffsetFromStart below, and every other generator in this
            ' class repeats both rules.
            result.BaseRadius = Span / BinaryResources.GetDouble(11)
            result.Thickness = D
            result.Shape = OPENING_SHAPE.RECT
            result.THETA_DEG = Theta

            ' An explicit Length is used only when it exceeds GetDouble(8). The default of -1, or
            ' any value not above that threshold, falls back to a width chosen by unit system.
            If Length > BinaryResources.GetDouble(8) Then
                result.width = Length
            Else
                Dim DEFAULT_LENGTH As Double = BinaryResources.GetDouble(3083)
                ' Only the English value 1 selects GetDouble(698); Kg_cm and SI projects keep
                ' GetDouble(3083).
                If U.UnitSystem = eUnitSystem.English Then
                    DEFAULT_LENGTH = BinaryResources.GetDouble(698)
                End If
                result.width = DEFAULT_LENGTH
            End If
            ' Outer arc length is the angle in radians times BaseRadius times U.Span. For example,
            ' THETA_DEG 60, BaseRadius 3 and Span 1 give about 1.047 × 3 = 3.14. Start and end are
            ' set equal, which is what keeps this segment untapered.
            result.LarcStartOut = GeometryHelpers.ToRadians(result.THETA_DEG) * result.BaseRadius * U.Span
            result.LarcEndOut = result.LarcStartOut
            result.CenterOffsetFromStart = result.width / BinaryResources.GetDouble(11)
            result.Category = eCategory.MAIN

            Return result
        End Function
        ''' <summary>
        ''' Generates a counter for one side of the radial axis
        ''' </summary>
        Public Shared Function GenerateCounterSegmentOneSide(ByRef Span As Double, ByRef D As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Theta As Double, ByRef Taper As Double, Optional Length As Double = -1) As SegmentalJointTools.Panel2
            ' Same base geometry as GenerateRectSegment, but with a TRAPEZOID shape and a taper
            ' written only to the left-side fields. The mirror variant below differs only in
            ' writing the right-side fields and category COUNTERRight.
            Dim result As New SegmentalJointTools.Panel2(True)

            result.RADIUS_TYPE = eRadiusType.CENTERLINE
            result.BaseRadius = Span / BinaryResources.GetDouble(11)
            result.Thickness = D
            result.Shape = OPENING_SHAPE.TRAPEZOID
            result.THETA_DEG = Theta

            If Length > BinaryResources.GetDouble(8) Then
                result.width = Length
            Else
                Dim DEFAULT_LENGTH As Double = BinaryResources.GetDouble(3083)
                If U.UnitSystem = eUnitSystem.English Then
                    DEFAULT_LENGTH = BinaryResources.GetDouble(698)
                End If
                result.width = DEFAULT_LENGTH
            End If

            result.LarcStartOut = GeometryHelpers.ToRadians(result.THETA_DEG) * result.BaseRadius * U.Span

            ' The end arc is shortened by the full Taper, matching the negative left offset set
            ' next. A positive Taper makes the end arc shorter than the start, and a negative one
            ' makes it longer.
            result.LarcEndOut = result.LarcStartOut - Taper

            result.taperOffsetLeft = -Taper
            result.TAPER_DEFINITION = eTaperDefinition.AddRemoveFraction
            ' The left taper angle in degrees comes from the offset over the width: Taper 0.1 and
            ' width 1.2 give Atan(-0.0833) ≈ -4.76°. The right-side taper fields are not touched
            ' here, so they keep whatever the Panel2 constructor gave them.
            result.taperAngleLeft = GeometryHelpers.DEG(Atan(-Taper / result.width))

            result.Category = eCategory.COUNTERLeft
            result.CenterOffsetFromStart = result.width / BinaryResources.GetDouble(11)
            Return result
        End Function
        ''' <summary>
        ''' Generates a counter for one side of the radial axis to be mirrored
        ''' </summary>
        Public Shared Function GenerateCounterSegmentOneSideMirror(ByRef Span As Double, ByRef D As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Theta As Double, ByRef Taper As Double, Optional Length As Double = -1) As SegmentalJointTools.Panel2
            ' Same width, radius and arc rules as GenerateCounterSegmentOneSide, with the taper
            ' stored on the right-side fields instead. The ring builders tell the two counters
            ' apart by the categories COUNTERLeft and COUNTERRight.
            Dim result As New SegmentalJointTools.Panel2(True)

            result.RADIUS_TYPE = eRadiusType.CENTERLINE
            result.BaseRadius = Span / BinaryResources.GetDouble(11)
            result.Thickness = D
            result.Shape = OPENING_SHAPE.TRAPEZOID
            result.THETA_DEG = Theta

            If Length > BinaryResources.GetDouble(8) Then
                result.width = Length
            Else
                Dim DEFAULT_LENGTH As Double = BinaryResources.GetDouble(3083)
                If U.UnitSystem = eUnitSystem.English Then
                    DEFAULT_LENGTH = BinaryResources.GetDouble(698)
                End If
                result.width = DEFAULT_LENGTH
            End If

            result.LarcStartOut = GeometryHelpers.ToRadians(result.THETA_DEG) * result.BaseRadius * U.Span

            result.LarcEndOut = result.LarcStartOut - Taper

            result.taperOffsetRight = -Taper
            result.TAPER_DEFINITION = eTaperDefinition.AddRemoveFraction
            ' With Taper 0.1 and width 1.2, taperOffsetRight is -0.1 and taperAngleRight ≈ -4.76°,
            ' the same numbers the left-hand counter stores on its left side.
            result.taperAngleRight = GeometryHelpers.DEG(Atan(-Taper / result.width))

            result.Category = eCategory.COUNTERRight
            result.CenterOffsetFromStart = result.width / BinaryResources.GetDouble(11)
            Return result
        End Function
        ''' <summary>
        ''' Generates a key segment based on the given parameters
        ''' </summary>
        Public Shared Function GenerateKeySegment(ByRef Span As Double, ByRef D As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Theta As Double, ByRef Taper As Double, Optional Length As Double = -1) As SegmentalJointTools.Panel2
            ' Unlike the counters, the key's end arc grows by Taper instead of shrinking, and the
            ' taper is shared equally by both edges.
            Dim result As New SegmentalJointTools.Panel2(True)

            result.RADIUS_TYPE = eRadiusType.CENTERLINE
            result.BaseRadius = Span / BinaryResources.GetDouble(11)
            result.Thickness = D
            result.Shape = OPENING_SHAPE.TRAPEZOID
            result.THETA_DEG = Theta

            If Length > BinaryResources.GetDouble(8) Then
                result.width = Length
            Else
                Dim DEFAULT_LENGTH As Double = BinaryResources.GetDouble(3083)
                If U.UnitSystem = eUnitSystem.English Then
                    DEFAULT_LENGTH = BinaryResources.GetDouble(698)
                End If
                result.width = DEFAULT_LENGTH
            End If

            result.LarcStartOut = GeometryHelpers.ToRadians(result.THETA_DEG) * result.BaseRadius * U.Span

            ' Both sides get the same share, Taper / GetDouble(11), so the two edges are
            ' symmetric. The end arc set next still grows by the whole Taper.
            result.taperOffsetLeft = Taper / BinaryResources.GetDouble(11)
            result.taperOffsetRight = Taper / BinaryResources.GetDouble(11)

            result.LarcEndOut = result.LarcStartOut + Taper

            result.TAPER_DEFINITION = eTaperDefinition.AddRemoveFraction
            ' The angle uses the per-side share over the width, so it is computed once and copied
            ' to the right side. For a positive Taper both angles are positive, whereas the
            ' counters store negative angles.
            result.taperAngleLeft = GeometryHelpers.DEG(Atan(Taper / BinaryResources.GetDouble(11) / result.width))
            result.taperAngleRight = result.taperAngleLeft

            result.Category = eCategory.KEY
            result.CenterOffsetFromStart = result.width / BinaryResources.GetDouble(11)
            Return result
        End Function

        Public Shared Function GenerateKeySegmentQuick(ByRef Span As Double, ByRef D As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Theta As Double, Optional Length As Double = -1)
            Dim result As New SegmentalJointTools.Panel2(False)
            ' The default key taper comes from a unit-system resource, with English projects again
            ' taking the alternative value.
            Dim Taper As Double = BinaryResources.GetDouble(288)
            If U.UnitSystem = eUnitSystem.English Then
                Taper = BinaryResources.GetDouble(93)
            End If
            ' Taper is multiplied by GetDouble(11) here, and GenerateKeySegment divides it by the
            ' same value per side. Each side offset therefore ends up equal to the resource taper
            ' chosen above, while LarcEndOut grows by the multiplied amount.
            result = GenerateKeySegment(Span, D, U, Theta, Taper * BinaryResources.GetDouble(11), Length)
            ' No return type is declared, so the method returns Object and callers get the Panel2
            ' only after a cast. The Panel2 created on entry is replaced by the generator's
            ' result.
            result.Name = "KeySegment"
            Return result
        End Function
        Public Shared Function GeneraterMainSegmentQuick(ByRef Span As Double, ByRef D As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Theta As Double, Optional Length As Double = -1)
            Dim result As New SegmentalJointTools.Panel2(False)

            ' All geometry comes from GenerateRectSegment; this wrapper only adds the Name, since
            ' the category there is already MAIN.
            result = GenerateRectSegment(Span, D, U, Theta, Length)
            result.Category = eCategory.MAIN
            result.Name = "MainSegment"

            Return result

        End Function
        Public Shared Function GenerateRhombusSegmentOneSideQuick(ByRef Span As Double, ByRef D As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Theta As Double, ByRef Taper As Double, Optional Length As Double = -1)
            Dim result As New SegmentalJointTools.Panel2(False)

            ' All geometry comes from GenerateRhombusSegmentOneSide, whose category is already
            ' MAIN; only the Name is new. Like the other Quick wrappers, the result is typed
            ' Object.
            result = GenerateRhombusSegmentOneSide(Span, D, U, Theta, Taper, Length)
            result.Category = eCategory.MAIN
            result.Name = "RhombusSegmentOneSide"

            Return result

        End Function
        ''' <summary>
        ''' Generates a rhombus segment based on the given parameters
        ''' </summary>
        Public Shared Function GenerateRhombusSegmentOneSide(ByRef Span As Double, ByRef D As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Theta As Double, ByRef Taper As Double, Optional Length As Double = -1) As SegmentalJointTools.Panel2
            ' The rhombus segment uses a TRAPEZOID shape but keeps category MAIN. Its two edges
            ' get opposite-signed taper offsets and angles, and its end arc shrinks by Taper as a
            ' counter's does.
            Dim result As New SegmentalJointTools.Panel2(True)

            result.RADIUS_TYPE = eRadiusType.CENTERLINE
            result.BaseRadius = Span / BinaryResources.GetDouble(11)
            result.Thickness = D
            result.Shape = OPENING_SHAPE.TRAPEZOID
            result.THETA_DEG = Theta

            If Length > BinaryResources.GetDouble(8) Then
                result.width = Length
            Else
                Dim DEFAULT_LENGTH As Double = BinaryResources.GetDouble(3083)
                If U.UnitSystem = eUnitSystem.English Then
                    DEFAULT_LENGTH = BinaryResources.GetDouble(698)
                End If
                result.width = DEFAULT_LENGTH
            End If

            result.LarcStartOut = GeometryHelpers.ToRadians(result.THETA_DEG) * result.BaseRadius * U.Span

            result.LarcEndOut = result.LarcStartOut - Taper

            result.taperOffsetLeft = -Taper
            result.taperOffsetRight = Taper
            result.TAPER_DEFINITION = eTaperDefinition.AddRemoveFraction
            result.taperAngleLeft = GeometryHelpers.DEG(Atan(-Taper / result.width))
            ' Taper 0.1 and width 1.2 give taperAngleLeft ≈ -4.76°, so taperAngleRight ≈ +4.76°,
            ' while the offsets are -0.1 and +0.1.
            result.taperAngleRight = -result.taperAngleLeft


            result.Category = eCategory.MAIN
            result.CenterOffsetFromStart = result.width / BinaryResources.GetDouble(11)

            Return result
        End Function
        Public Shared Function GenerateStartRingRectWithOneKeyTwoCountersQuick(ByRef Segs As List(Of SegmentalJointTools.Panel2), ByRef D As Double, ByRef T As Double, ByRef Length As Double, ByRef U As ProjectInfoHelper.ProjectInfo2) As SegmentalJointTools.RingTemplate2
            ' Each lookup passes D, the wanted category and shape, Segs, 0, Length and T to
            ' MatchBasedOnCategoryAndShape and gets back indexes into Segs. Only the first index
            ' of each list is used below.
            Dim Kes = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.KEY, OPENING_SHAPE.TRAPEZOID, Segs, 0, Length, T)
            Dim Counters = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.MAIN, OPENING_SHAPE.RECT, Segs, 0, Length, T)
            Dim CounterL = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.COUNTERLeft, OPENING_SHAPE.TRAPEZOID, Segs, 0, Length, T)
            Dim CounterM = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.COUNTERRight, OPENING_SHAPE.TRAPEZOID, Segs, 0, Length, T)
            ' Without a MAIN/RECT section neither ring form can be built, so the caller gets
            ' Nothing.
            If Counters.Count = 0 Then
                Return Nothing
            End If

            Dim tagC As String = ""
            ' tagK holds the MAIN section's tag and tagC the key's. The callee takes (TagK, tagC)
            ' and is called with (tagC, tagK), so the key tag reaches its TagK parameter and the
            ' MAIN tag reaches its tagC.
            Dim tagK As String = Segs(Counters(0)).TAG
            Dim tagCL As String = ""
            Dim tagCM As String = ""
            ' A full ring needs a key and both counters. If any of them is missing, the ring is
            ' built from the MAIN section alone, and both branches then apply the same Length
            ' handling.
            If Kes.Count > 0 And CounterL.Count > 0 And CounterM.Count > 0 Then
                tagC = Segs(Kes(0)).TAG
                tagCL = Segs(CounterL(0)).TAG
                tagCM = Segs(CounterM(0)).TAG
                Dim result As SegmentalJointTools.RingTemplate2 = GenerateStartRingRectWithOneKeyTwoCounters(Segs, D, tagC, tagK, tagCL, tagCM)
                result.Diameter = D
                result.Thickness = T
                result.Length = Length

                ' A Length below GetDouble(8) is replaced by the MAIN section's width. The result
                ' is then scaled by U.Span and rounded to GetInt(15) decimal places.
                If Length < BinaryResources.GetDouble(8) Then
                    result.Length = Segs(Counters(0)).width
                End If
                result.Length = Math.Round(result.Length * U.Span, BinaryResources.GetInt(15))
                Return result
            Else
                Dim result As SegmentalJointTools.RingTemplate2 = GenerateStartRingRectWithOnlyOneSection(Segs, D, tagK)
                result.Diameter = D
                result.Thickness = T
                result.Length = Length

                If Length < BinaryResources.GetDouble(8) Then
                    result.Length = Segs(Counters(0)).width
                End If
                result.Length = Math.Round(result.Length * U.Span, BinaryResources.GetInt(15))
                Return result

            End If

        End Function
        ''' <summary>
        ''' Returns a start ring with rectangular shape and one key and two counters
        ''' </summary>
        Public Shared Function GenerateStartRingRectWithOneKeyTwoCounters(ByRef Segs As List(Of SegmentalJointTools.Panel2), ByRef D As Double, ByRef TagK As String, ByRef tagC As String, ByRef tagCL As String, ByRef tagCM As String) As SegmentalJointTools.RingTemplate2
            ' Lays out one ring as an ordered list of RingSegments: the left counter, n copies of
            ' the filler section, the right counter and finally the key. Each entry records its
            ' reference angle THETA_REF and its span THETA, both in degrees.
            Dim result As New SegmentalJointTools.RingTemplate2(True)
            Dim SecK As SegmentalJointTools.Panel2 = SegmentalJointTools.Panel2.ReturnFromTag(Segs, TagK)
            Dim SecCL As SegmentalJointTools.Panel2 = SegmentalJointTools.Panel2.ReturnFromTag(Segs, tagCL)
            Dim SecC As SegmentalJointTools.Panel2 = SegmentalJointTools.Panel2.ReturnFromTag(Segs, tagC)
            Dim SecCM As SegmentalJointTools.Panel2 = SegmentalJointTools.Panel2.ReturnFromTag(Segs, tagCM)
            Dim tketa As Double = SecK.THETA_DEG
            Dim tcetaL As Double = SecCL.THETA_DEG
            Dim tcetaM As Double = SecCM.THETA_DEG
            Dim tceta As Double = SecC.THETA_DEG
            Dim tkL As Double = SecK.THETA_DEG
            Dim tkM As Double = SecK.THETA_DEG
            ' n is the number of filler sections that fit into what GetDouble(719) leaves after
            ' both counters and the key. CInt rounds to nearest with ties to even, so a quotient
            ' of 4.5 gives 4 and 5.5 gives 6. A filler angle of 0 gives an infinite or NaN
            ' quotient, and CInt then throws OverflowException.
            Dim n As Integer = CInt((BinaryResources.GetDouble(719) - tcetaL - tcetaM - tketa) / tceta)
            ' The starting reference is the key's share plus the left counter's share, each taken
            ' as THETA_DEG / GetDouble(11).
            Dim Theta_Ref As Double = tkM / BinaryResources.GetDouble(11) + tcetaL / BinaryResources.GetDouble(11)
            Dim S As New SegmentalJointTools.RingSegment(True)

            S.IsReversed = False
            S.SectionTag = SecCL.TAG
            S.THETA_REF = Theta_Ref
            S.THETA = tcetaL
            S.NAME = "SEC1"
            result.SEGS.Add(S)
            ' After each placement Theta_Ref advances by the placed section's share. Each filler
            ' adds its share both before and after it is placed, so consecutive filler references
            ' differ by two shares of the filler angle.
            Theta_Ref += tcetaL / BinaryResources.GetDouble(11)

            If n > 0 Then
                For i = 1 To n Step 1
                    Dim c = New SegmentalJointTools.RingSegment(True)
                    Theta_Ref += tceta / BinaryResources.GetDouble(11)
                    c.THETA_REF = Theta_Ref
                    c.THETA = SecC.THETA_DEG
                    c.NAME = "Sec" + CStr(n)
                    c.SectionTag = SecC.TAG
                    Theta_Ref += tceta / BinaryResources.GetDouble(11)
                    result.SEGS.Add(c)
                Next

            End If

            S = New SegmentalJointTools.RingSegment(True)
            ' The right counter advances by the left counter's share and also takes the left
            ' counter's angle as THETA, so both counters are laid out with the same span.
            Theta_Ref += tcetaL / BinaryResources.GetDouble(11)
            S.SectionTag = SecCM.TAG
            S.THETA_REF = Theta_Ref
            S.THETA = tcetaL
            S.NAME = "SEC2"
            S.IsReversed = False
            result.SEGS.Add(S)

            S = New SegmentalJointTools.RingSegment(True)
            ' The key's reference is set directly to GetDouble(719) rather than accumulated, so
            ' how n was rounded does not shift the key.
            Theta_Ref = BinaryResources.GetDouble(719)
            S.SectionTag = SecK.TAG
            S.THETA_REF = Theta_Ref
            S.THETA = tketa
            S.NAME = "SEC0"
            S.IsReversed = False
            result.SEGS.Add(S)

            ' SectionIndex is resolved from each tag only after assembly, so it matches the
            ' position of that section in Segs at return.
            For Each Sc In result.SEGS
                Sc.SectionIndex = SegmentalJointTools.Panel2.ReturnIndexFromTag(Segs, Sc.SectionTag)
            Next


            Return result
        End Function
        Public Shared Function GenerateStartRingRectWithOneKeyTwoCountersQuickTapper(ByRef Segs As List(Of SegmentalJointTools.Panel2), ByRef D As Double, ByRef T As Double, ByRef Length As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef Taper As Double, ByVal TN As Integer) As SegmentalJointTools.RingTemplate2
            ' Uses the same lookups, Nothing result and one-section fallback as
            ' GenerateStartRingRectWithOneKeyTwoCountersQuick. Only the full-ring branch differs:
            ' it calls the tapered builder with Taper and TN, and TN becomes the GroupId of the
            ' section copies that builder makes.
            Dim Kes = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.KEY, OPENING_SHAPE.TRAPEZOID, Segs, 0, Length, T)
            Dim Counters = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.MAIN, OPENING_SHAPE.RECT, Segs, 0, Length, T)
            Dim CounterL = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.COUNTERLeft, OPENING_SHAPE.TRAPEZOID, Segs, 0, Length, T)
            Dim CounterM = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.COUNTERRight, OPENING_SHAPE.TRAPEZOID, Segs, 0, Length, T)
            If Counters.Count = 0 Then
                Return Nothing
            End If

            Dim tagC As String = ""
            Dim tagK As String = Segs(Counters(0)).TAG
            Dim tagCL As String = ""
            Dim tagCM As String = ""
            If Kes.Count > 0 And CounterL.Count > 0 And CounterM.Count > 0 Then
                tagC = Segs(Kes(0)).TAG
                tagCL = Segs(CounterL(0)).TAG
                tagCM = Segs(CounterM(0)).TAG
                ' The arguments (tagC, tagK, tagCL, Taper, tagCM, TN) line up with the builder's
                ' (TagK, tagC, tagCL, Taper, tagCM, k). So again the key's tag reaches TagK and
                ' the MAIN tag reaches tagC.
                Dim result As SegmentalJointTools.RingTemplate2 = GenerateStartRingRectWithOneKeyTwoCountersWithOveralTaperAndSections(Segs, D, U, tagC, tagK, tagCL, Taper, tagCM, TN)
                result.Diameter = D
                result.Thickness = T
                result.Length = Length

                If Length < BinaryResources.GetDouble(8) Then
                    result.Length = Segs(Counters(0)).width
                End If
                result.Length = Math.Round(result.Length * U.Span, BinaryResources.GetInt(15))
                Return result
            Else
                ' The fallback ignores Taper and TN; the ring is the MAIN section repeated around
                ' the full angle.
                Dim result As SegmentalJointTools.RingTemplate2 = GenerateStartRingRectWithOnlyOneSection(Segs, D, tagK)
                result.Diameter = D
                result.Thickness = T
                result.Length = Length

                If Length < BinaryResources.GetDouble(8) Then
                    result.Length = Segs(Counters(0)).width
                End If
                result.Length = Math.Round(result.Length * U.Span, BinaryResources.GetInt(15))
                Return result

            End If

        End Function

        ''' <summary>
        ''' Returns a start ring built from one section only
        ''' </summary>
        Public Shared Function GenerateStartRingRectWithOnlyOneSection(ByRef Segs As List(Of SegmentalJointTools.Panel2), ByRef D As Double, ByRef TagK As String) As SegmentalJointTools.RingTemplate2
            ' Builds a ring from a single section repeated n times, where n = CInt(GetDouble(719)
            ' / THETA_DEG) rounded to nearest with ties to even. A THETA_DEG of 0 makes CInt throw
            ' OverflowException.
            Dim result As New SegmentalJointTools.RingTemplate2(True)
            Dim SecK As SegmentalJointTools.Panel2 = SegmentalJointTools.Panel2.ReturnFromTag(Segs, TagK)
            Dim tketa As Double = SecK.THETA_DEG
            Dim n As Integer = CInt(BinaryResources.GetDouble(719) / tketa)
            Dim Theta_Ref As Double
            ' Theta_Ref starts at the Double default of 0 and gains one share here and another
            ' inside the loop before use. The first segment's reference is therefore two shares of
            ' THETA_DEG / GetDouble(11).
            Theta_Ref += tketa / BinaryResources.GetDouble(11)

            If n > 0 Then
                For i = 1 To n Step 1
                    Dim c = New SegmentalJointTools.RingSegment(True)
                    Theta_Ref += tketa / BinaryResources.GetDouble(11)
                    c.THETA_REF = Theta_Ref
                    c.THETA = SecK.THETA_DEG
                    c.NAME = TextDecoder.Decode("", 58721) + CStr(n)
                    c.SectionTag = SecK.TAG
                    result.SEGS.Add(c)
                    Theta_Ref += tketa / BinaryResources.GetDouble(11)
                Next
            End If

            Dim LastSeg As Integer = result.SEGS.Count - 1
            ' Only the last segment is checked. When its THETA is at least GetDouble(719),
            ' GetDouble(720) is added to it, and no other segment's angle is adjusted.
            If result.SEGS(LastSeg).THETA >= BinaryResources.GetDouble(719) Then
                result.SEGS(LastSeg).THETA += BinaryResources.GetDouble(720)
            End If

            For Each Sc In result.SEGS
                Sc.SectionIndex = SegmentalJointTools.Panel2.ReturnIndexFromTag(Segs, Sc.SectionTag)
            Next

            Return result
        End Function
        Public Shared Function GenerateStartRingRectWithOneKeyTwoCountersQuickTapper(ByRef Segs As List(Of SegmentalJointTools.Panel2), ByRef D As Double, ByRef T As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef p As SegmentalJointTools.PanelSet, ByRef SplicePlates As List(Of BoltCatalog.SteelBolt)) As SegmentalJointTools.RingTemplate2
            ' These are unit-dependent defaults. w becomes the tapered ring's Taper; TaperK is
            ' both the Length passed to the ring builder and the length filter of the searches; BD
            ' is the bolt diameter to look for. English projects replace all three, and only the
            ' non-English TaperK is scaled by U.Scale.
            Dim w As Double = BinaryResources.GetDouble(22)
            Dim TN As Integer = 1
            Dim TaperK As Double = BinaryResources.GetDouble(52) * U.Scale
            Dim BD As Double = BinaryResources.GetDouble(627)
            If U.UnitSystem = eUnitSystem.English Then
                w = BinaryResources.GetDouble(95)
                TaperK = BinaryResources.GetDouble(698)
                BD = BinaryResources.GetDouble(9)
            End If
            ' Makelines decides whether new panels are generated into p. It is cleared only when
            ' the first panel whose rounded BaseRadius equals GetDouble(17) × D is found and Segs
            ' already holds a key and both counters for D, T and TaperK. The loop stops at that
            ' first radius match either way.
            Dim Makelines As Boolean = True
            If p.PANELS.Count <> 0 Then
                For i As Integer = 0 To p.PANELS.Count - 1 Step 1
                    ' Both radii are rounded to GetInt(2) decimals before comparison, so tiny
                    ' floating-point differences do not prevent a match.
                    If Math.Round(p.PANELS(i).BaseRadius, BinaryResources.GetInt(2)) = Math.Round(BinaryResources.GetDouble(17) * D, BinaryResources.GetInt(2)) Then
                        Dim Kes = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.KEY, OPENING_SHAPE.TRAPEZOID, Segs, 0, TaperK, T)
                        Dim Counters = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.MAIN, OPENING_SHAPE.RECT, Segs, 0, TaperK, T)
                        Dim CounterL = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.COUNTERLeft, OPENING_SHAPE.TRAPEZOID, Segs, 0, TaperK, T)
                        Dim CounterM = SegmentalJointTools.Panel2.MatchBasedOnCategoryAndShape(D, eCategory.COUNTERRight, OPENING_SHAPE.TRAPEZOID, Segs, 0, TaperK, T)
                        If Not (Kes.Count > 0 And CounterL.Count > 0 And CounterM.Count > 0) Then
                            Exit For
                        End If
                        Makelines = False
                        Exit For
                    End If
                Next
            End If

            Dim SPI As Double = BinaryResources.GetDouble(896)

            If Makelines = True Then
                ' GenerateSegmentalRingsAndJoints receives p, 0, D, T, the project's GeneralInfo,
                ' SPI and TaperK. An empty result aborts with Nothing; otherwise the panels are
                ' appended to the caller's p.PANELS.
                Dim lines As List(Of SegmentalJointTools.Panel2) = GenerateSegmentalRingsAndJoints(p, 0, D, T, CountryLookup.Project3D.GeneralInfo, SPI, TaperK)
                If lines.Count = 0 Then
                    Return Nothing
                End If
                p.PANELS.AddRange(lines)
            End If
            ' The ring is built from Segs, not from p, by the seven-argument overload with TaperK
            ' as Length, w as Taper and TN as group id. That overload returns Nothing when Segs
            ' has no MAIN/RECT section for these filters.
            Dim result As SegmentalJointTools.RingTemplate2 = SegmentalJointTools.RingGenerator.GenerateStartRingRectWithOneKeyTwoCountersQuickTapper(Segs, D, T, TaperK, U, w, TN)
            ' The first splice bolt whose Diam equals BD, after rounding both to U.Alignment
            ' decimals, is cloned into MyBolt. With no match, MyBolt keeps the value RingTemplate2
            ' was built with.
            For Each s As BoltCatalog.SteelBolt In SplicePlates
                If Math.Round(s.Diam, U.Alignment) = Math.Round(BD, U.Alignment) Then
                    result.MyBolt = s.Clone
                    Exit For
                End If
            Next
            result.BoltAngleDEG = BinaryResources.GetDouble(195)
            ' A tag is drawn from RingTemplate2.GetNextTag only when the template has none, so an
            ' existing tag is kept.
            If result.TAG = "" Then
                result.TAG = SegmentalJointTools.RingTemplate2.GetNextTag()
            End If
            Return result
        End Function


        ''' <summary>
        ''' Returns a start ring with rectangular shape and one key and two counters
        ''' </summary>
        Public Shared Function GenerateStartRingRectWithOneKeyTwoCountersWithOveralTaperAndSections(ByRef Segs As List(Of SegmentalJointTools.Panel2), ByRef D As Double, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef TagK As String, ByRef tagC As String, ByRef tagCL As String, ByRef Taper As Double, ByRef tagCM As String, ByRef k As Integer) As SegmentalJointTools.RingTemplate2
            ' Lays out the same left counter, fillers, right counter and key sequence as
            ' GenerateStartRingRectWithOneKeyTwoCounters. It then gives each entry a section whose
            ' length varies around the ring with the cosine of its angle, reusing a matching
            ' section in Segs where one exists and appending a new one to Segs otherwise.
            Dim result As New SegmentalJointTools.RingTemplate2(True)
            Dim SecK As SegmentalJointTools.Panel2 = SegmentalJointTools.Panel2.ReturnFromTag(Segs, TagK)
            Dim SecCL As SegmentalJointTools.Panel2 = SegmentalJointTools.Panel2.ReturnFromTag(Segs, tagCL)
            Dim SecC As SegmentalJointTools.Panel2 = SegmentalJointTools.Panel2.ReturnFromTag(Segs, tagC)
            Dim SecCM As SegmentalJointTools.Panel2 = SegmentalJointTools.Panel2.ReturnFromTag(Segs, tagCM)
            Dim tketa As Double = SecK.THETA_DEG
            Dim tcetaL As Double = SecCL.THETA_DEG
            ' Both counter angles are read from the left counter, so the right counter is laid out
            ' with the same span as the left.
            Dim tcetaM As Double = SecCL.THETA_DEG
            Dim tceta As Double = SecC.THETA_DEG
            Dim tkL As Double = SecK.THETA_DEG
            Dim tkM As Double = SecK.THETA_DEG
            Dim n As Integer = CInt((BinaryResources.GetDouble(719) - tcetaL - tcetaM - tketa) / tceta)
            Dim Theta_Ref As Double = tkM / BinaryResources.GetDouble(11) + tcetaL / BinaryResources.GetDouble(11)
            Dim S As New SegmentalJointTools.RingSegment(True)

            S.IsReversed = False
            S.SectionTag = SecCL.TAG
            S.THETA_REF = Theta_Ref
            S.THETA = tcetaL
            S.NAME = "S1C"
            result.SEGS.Add(S)
            Theta_Ref += tcetaL / BinaryResources.GetDouble(11)

            If n > 0 Then
                For i = 1 To n Step 1
                    Dim c = New SegmentalJointTools.RingSegment(True)
                    Theta_Ref += tceta / BinaryResources.GetDouble(11)
                    c.THETA_REF = Theta_Ref
                    c.THETA = SecC.THETA_DEG
                    c.NAME = "S" + CStr(n)
                    c.SectionTag = SecC.TAG
                    Theta_Ref += tceta / BinaryResources.GetDouble(11)
                    result.SEGS.Add(c)
                Next

            End If

            S = New SegmentalJointTools.RingSegment(True)
            Theta_Ref += tcetaL / BinaryResources.GetDouble(11)
            S.SectionTag = SecCM.TAG
            S.THETA_REF = Theta_Ref
            S.THETA = tcetaM
            S.NAME = "S2C"
            S.IsReversed = False
            result.SEGS.Add(S)

            S = New SegmentalJointTools.RingSegment(True)
            Theta_Ref = BinaryResources.GetDouble(719)
            S.SectionTag = SecK.TAG
            S.THETA_REF = Theta_Ref
            S.THETA = tketa
            S.NAME = "S0K"
            S.IsReversed = False
            result.SEGS.Add(S)
            ' L2 is D × U.Span / GetDouble(11) and L1 is the key section's width. Each a value is
            ' L2 × Cos(angle), so Taper × a / L2 reduces to Taper × Cos(angle). When D or Span is
            ' 0, that becomes 0/0 and the lengths turn into NaN.
            Dim L2 As Double = D * U.Span / BinaryResources.GetDouble(11)
            Dim L1 As Double = SecK.width

            For Each Sc In result.SEGS
                ' The segment's THETA1, THETA_REF and THETA2 angles are each shifted by
                ' GetDouble(198) degrees and converted to radians before their cosines are taken.
                Dim b1 As Double = Sc.THETA1 + BinaryResources.GetDouble(198)
                Dim BR As Double = GeometryHelpers.ToRadians(b1)
                Dim b2 As Double = Sc.THETA_REF + BinaryResources.GetDouble(198)
                Dim BC As Double = GeometryHelpers.ToRadians(b2)
                Dim b3 As Double = Sc.THETA2 + BinaryResources.GetDouble(198)
                Dim BF As Double = GeometryHelpers.ToRadians(b3)

                Dim a2 = L2 * Cos(BR)
                Dim a1 = L2 * Cos(BC)
                Dim a3 = L2 * Cos(BF)

                ' These are the section lengths at the three angles, with P1 for THETA1, P2 for
                ' THETA2 and P3 for THETA_REF. With L1 1.5 and Taper 0.05, a cosine of 1 gives
                ' 1.55, 0 gives 1.5 and -1 gives 1.45.
                Dim P1 As Double = L1 + Taper * a2 / L2
                Dim P2 As Double = L1 + Taper * a3 / L2
                Dim P3 As Double = L1 + Taper * a1 / L2
                Dim RES As SegmentalJointTools.Panel2
                RES = New SegmentalJointTools.Panel2(False)
                ' The segment's current section is cloned with Clone(True), and the copy gets
                ' GroupId k. That GroupId only persists when the copy is added to Segs below,
                ' because a matched existing section is used as it is.
                RES = SegmentalJointTools.Panel2.ReturnFromTag(Segs, Sc.SectionTag).Clone(True)
                RES.GroupId = k
                ' The start and end lengths minus the centre length, divided by GetDouble(11) and
                ' rounded to U.Alignment + 1 decimals, become the long tapers. With P1 1.55 and P3
                ' 1.5, longstart is 0.05 / GetDouble(11).
                Dim longstart As Double = Math.Round((P1 - P3) / BinaryResources.GetDouble(11), U.Alignment + 1)
                Dim longend As Double = Math.Round((P2 - P3) / BinaryResources.GetDouble(11), U.Alignment + 1)
                RES.taperLongStart = longstart
                RES.taperLongEnd = longend
                ' The centre length becomes the width, and the same divisor as in the generators
                ' turns it into the centre offset.
                RES.width = P3
                RES.CenterOffsetFromStart = P3 / BinaryResources.GetDouble(11)
                Dim BBx As Boolean = False
                ' FindMatchingSectionForTapers returns an index into Segs, or a negative value
                ' when none fits. BBx comes back through ByRef and is stored as the segment's
                ' IsReversed.
                Dim BI As Integer = SegmentalJointTools.Panel2.FindMatchingSectionForTapers(RES, Segs, BBx)
                If BI >= 0 Then
                    Sc.SectionTag = Segs(BI).TAG
                    Sc.SectionIndex = BI
                    Sc.IsReversed = BBx
                Else
                    ' With no match, the copy is appended to Segs with a fresh tag and a name
                    ' suffixed with "N" plus Segs.Count + GetInt(3). The caller's list grows, and
                    ' later segments in this loop search a list that already includes this copy.
                    RES.Name = RES.Name + "N" + CStr(Segs.Count + BinaryResources.GetInt(3))
                    RES.TAG = SegmentalJointTools.Panel2.GetNextTag()
                    Segs.Add(RES)
                    Sc.SectionTag = RES.TAG
                    Sc.SectionIndex = Segs.Count - 1
                    Sc.IsReversed = False
                End If
            Next

            ' Indexes are recomputed from the final tags after every addition, so each
            ' SectionIndex reflects Segs as it stands when the ring is returned.
            For Each Sc In result.SEGS
                Sc.SectionIndex = SegmentalJointTools.Panel2.ReturnIndexFromTag(Segs, Sc.SectionTag)
            Next


            Return result
        End Function
    End Class
End Module
