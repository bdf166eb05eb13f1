Imports System.Numerics
Imports GeometryLibNet
Imports MathNet.Numerics.LinearAlgebra.Factorization
Imports Microsoft.Office.Interop
Imports word = Microsoft.Office.Interop.Word

Partial Module SegmentalJointTools

    Partial Public Class RingGenerator

        ''' <summary>
        ''' generates typical segmental ring for tunnel linings
        ''' </summary>
        ''' <param name="PANELS">The list with all the segment sections</param>
        ''' <param name="D">the outer control diameter</param>
        ''' <param name="projectInfo">the deafult joint dimensions</param>
        ''' <param name="th">the thickness of the segments in mm</param>
        ''' <param name="tgapfliner">the gap between the face fo the forms and the final liner in mm assumed 5cm by default</param>
        ''' <param name="SECTAG_MAINSEG">the main segment section tand</param>
        ''' <param name="SECTAG_KEYSEG">the keysegment section tag</param>
        ''' <param name="SECTAG_COUNTER1">the second counter segment near the invertwhich usually has the extremities (left,right)</param>
        ''' <param name="MaxTaper">the maximum axial taper of the segment at the extremeties in the end elevations</param>
        ''' <param name="startcount">the id to start counting panel names like 1,2,3on</param>
        Public Shared Function GenerateStartRingRectWithOneKeyTwoCountersWithVerticalTaperAndSections(ByRef PANELS As List(Of Panel2), ByRef D As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef th As Double, ByRef SECTAG_KEYSEG As String, ByRef SECTAG_MAINSEG As String, ByRef SECTAG_COUNTER1 As String, ByRef MaxTaper As Double, ByRef SECTAG_COUNTER2 As String, ByRef startcount As Integer, Optional ByVal tgapfliner As Double = -1) As RingTemplate2


            '##################################################################################
            '##################################################################################
            'first get template generation settings
            Dim RING As New RingTemplate2(True)
            ' B is passed as the last size argument to the main section generator and to both
            ' counter section generators, while the key generator gets its own resource value, so
            ' changing B changes those three sections together.
            Dim B As Double = BinaryResources.GetDouble(896)
            '##################################################################################
            '##################################################################################
            'first we generate the section if not present already

            Dim KeySec As Panel2 = Panel2.ReturnFromTag(PANELS, SECTAG_KEYSEG)
            ' Each section is first looked up by tag in PANELS, and the Is Nothing checks below
            ' generate only the ones not found, so passing tags of stored sections reuses them as
            ' they are.
            Dim MainSec As Panel2 = Panel2.ReturnFromTag(PANELS, SECTAG_MAINSEG)
            Dim COUNTER1 As Panel2 = Panel2.ReturnFromTag(PANELS, SECTAG_COUNTER1)
            Dim COUNTER2 As Panel2 = Panel2.ReturnFromTag(PANELS, SECTAG_COUNTER2)

            ' The key section must be resolved before the counters, because both counter
            ' generators take KeySec.taperOffsetRight and so build their edges from the key's
            ' taper offset.
            If (KeySec Is Nothing) Then
                KeySec = GenerateKeySegmentQuick(D, th, projectInfo, BinaryResources.GetDouble(901), tgapfliner)
            End If
            If (MainSec Is Nothing) Then
                MainSec = GeneraterMainSegmentQuick(D, th, projectInfo, B, tgapfliner)
            End If

            If (COUNTER1 Is Nothing) Then
                COUNTER1 = GenerateCounterSegmentOneSide(D, th, projectInfo, B, KeySec.taperOffsetRight, tgapfliner)
            End If

            If (COUNTER2 Is Nothing) Then
                ' The second counter gets the same inputs as the first, including the key's right
                ' taper offset, but goes through the mirror variant of the generator.
                COUNTER2 = GenerateCounterSegmentOneSideMirror(D, th, projectInfo, B, KeySec.taperOffsetRight, tgapfliner)
            End If
            '##################################################################################
            '##################################################################################
            'we generate point and line coordinates
            Dim SPANTH_KEY As Double = KeySec.THETA_DEG
            Dim SPANTH_COUNTER1 As Double = COUNTER1.THETA_DEG
            Dim SPANTH_COUNTER2 As Double = COUNTER1.THETA_DEG
            Dim SPANTH_MAIN As Double = MainSec.THETA_DEG
            ' The main segment count fills the arc left after the key and two counters, and the
            ' Double quotient is converted to Integer by rounding, not truncation. For example, a
            ' 20° key, two 50° counters and 60° mains give (360-20-50-50)/60 = 4.
            Dim NMAINS As Integer = (360 - SPANTH_COUNTER1 - SPANTH_COUNTER2 - SPANTH_KEY) / SPANTH_MAIN

            ' MAIN_SEGMENTS holds only the four base sections, so the taper loop always clones
            ' from a base section by tag and never from a tapered section appended to PANELS
            ' later.
            Dim MAIN_SEGMENTS As New List(Of Panel2)
            MAIN_SEGMENTS.Add(KeySec)
            MAIN_SEGMENTS.Add(MainSec)
            MAIN_SEGMENTS.Add(COUNTER1)
            MAIN_SEGMENTS.Add(COUNTER2)


            ' Angles are laid out so the key ends up centred at 360°. The first counter's centre
            ' is half the key span plus half its own span: with a 20° key and 50° counters,
            ' thetaref = 10 + 25 = 35, so that counter spans 10° to 60°.
            Dim thetaref As Double = (SPANTH_KEY) / 2 + COUNTER1.THETA_DEG / 2
            '###################################################################
            '###################################################################
            Dim FIRST_COUNTER_ As New RingSegment(True)

            'First the upper left counter
            FIRST_COUNTER_.IsReversed = False
            FIRST_COUNTER_.SectionTag = COUNTER1.Tag
            FIRST_COUNTER_.THETA_REF = thetaref
            FIRST_COUNTER_.THETA = COUNTER1.THETA_DEG
            FIRST_COUNTER_.NAME = "CT (R )"
            RING.SEGS.Add(FIRST_COUNTER_)

            'second the first main segments
            thetaref = thetaref + COUNTER1.THETA_DEG / 2

            ' thetaref now sits at the first counter's far edge (60° in the example). Each main
            ' segment moves half a span to its own centre and another half to its far edge, so 60°
            ' mains are centred at 90°, 150°, 210° and 270°, and the loop ends at 300°.
            If (NMAINS > 0) Then

                For i As Integer = 1 To NMAINS
                    Dim MainM As New RingSegment(True)
                    thetaref = thetaref + SPANTH_MAIN / 2
                    MainM.THETA_REF = thetaref
                    MainM.THETA = MainSec.THETA_DEG
                    MainM.NAME = "SG (L" & NMAINS
                    MainM.SectionTag = MainSec.Tag
                    thetaref = thetaref + SPANTH_MAIN / 2
                    RING.SEGS.Add(MainM)
                Next
            End If

            'then the second counter to the right
            Dim SECOND_COUNTER_ As New RingSegment(True)
            ' The second counter is centred half a counter span past the last main edge: 300 + 25
            ' = 325° in the example, so it spans 300° to 350° and leaves 20° up to 10° for the
            ' key.
            thetaref = thetaref + SPANTH_COUNTER1 / 2
            SECOND_COUNTER_.SectionTag = COUNTER2.Tag
            SECOND_COUNTER_.THETA_REF = thetaref
            SECOND_COUNTER_.THETA = SPANTH_COUNTER1
            SECOND_COUNTER_.NAME = "CT (R )"
            SECOND_COUNTER_.IsReversed = False
            RING.SEGS.Add(SECOND_COUNTER_)


            'finally the key segment which should be in the front face or top 12-o-clock most present
            Dim KEYSEGMENT As New RingSegment(True)
            KEYSEGMENT.SectionTag = KeySec.Tag
            ' The key centre is fixed at 360° instead of following on from thetaref, so it closes
            ' the ring against both counters only when all spans add up to 360°.
            thetaref = 360
            KEYSEGMENT.THETA_REF = thetaref
            KEYSEGMENT.THETA = SPANTH_KEY
            KEYSEGMENT.NAME = "KEY (C)"
            KEYSEGMENT.IsReversed = False
            RING.SEGS.Add(KEYSEGMENT)

            '##################################################################################
            '##################################################################################
            'we would like to generate tapered sections in the longitudinal direction and then 
            'we just need to calculate the 
            Dim RX As Double = MaxTaper / 2
            ' Rz is the scaled outer radius. It cancels in the widths below because each PZ is
            ' divided by Rz again, so only the sine of each angle matters.
            Dim Rz As Double = D * projectInfo.Scale / 2
            ' The key section's width is the base longitudinal width from which every segment's
            ' tapered widths are derived.
            Dim WKEY As Double = KeySec.width

            '##################################################################################
            For Each SEG In RING.SEGS
                'refas to start angle 0 is at 3:00 oclock

                Dim THETA1 As Double = GeometryHelpers.ToRadians(SEG.THETA1 + BinaryResources.GetDouble(198))
                ' All three angles are shifted by the same resource offset before the sine is
                ' taken, and that offset sets where around the ring the widest and narrowest
                ' points fall.
                Dim THETAREF_RAD As Double = GeometryHelpers.ToRadians(SEG.THETA_REF + BinaryResources.GetDouble(198))
                Dim THETA2 As Double = GeometryHelpers.ToRadians(SEG.THETA2 + BinaryResources.GetDouble(198))

                Dim PZ1 As Double = Rz * Math.Sin(THETA1)
                Dim PZREF As Double = Rz * Math.Sin(THETAREF_RAD)
                Dim PZ2 As Double = Rz * Math.Sin(THETA2)
                ' The width at an angle is WKEY - RX*sin(angle), so it swings by MaxTaper/2 either
                ' side of WKEY. For example, WKEY 1500 and MaxTaper 40 give 1480 where the sine is
                ' 1 and 1520 where it is -1. Here e1 uses THETA1, eREF uses the THETA2 sine, and
                ' e2 uses the THETA_REF sine.
                Dim e1 As Double = WKEY - RX * PZ1 / Rz
                Dim eREF As Double = WKEY - RX * PZ2 / Rz
                Dim e2 As Double = WKEY - RX * PZREF / Rz

                Dim pn As New Panel2(False)

                ' The base section is found by the segment's current tag, which at this point is
                ' always one of the four base tags held in MAIN_SEGMENTS.
                pn = Panel2.ReturnFromTag(MAIN_SEGMENTS, SEG.SectionTag).Clone(True)

                Dim NewSection As Boolean = False
                ' For Category 1 sections, NewSection is set only when the two edge widths match
                ' after rounding; any other category always sets it. NewSection only decides
                ' whether an underscore separates the name from its number when a section is
                ' added.
                If (pn.Category = 1) Then
                    pn.GroupId = startcount
                    ' we check for the symmetry of the tapers at the edges if not we define a whole new segment
                    If (Math.Round(e1, BinaryResources.GetInt(15)) = Math.Round(eREF, BinaryResources.GetInt(15))) Then
                        NewSection = True
                    End If
                Else
                    pn.GroupId = startcount
                    NewSection = True

                End If
                'adjust the tapers width and offsets
                Dim TAPER_I As Double = Math.Round(e1 - e2, projectInfo.Alignment + 1)
                Dim TAPER_R As Double = Math.Round(eREF - e2, projectInfo.Alignment + 1)

                pn.taperLongStart = TAPER_I
                pn.taperLongEnd = TAPER_R
                pn.width = e2
                Dim returned As Boolean = False

                ' A non-negative result is used as an index into PANELS. The segment then points
                ' at that existing section and takes the flag set by the matcher as IsReversed, so
                ' no further section is added for it.
                Dim matchingSegTaper = Panel2.FindMatchingSectionForTapers(pn, PANELS, returned)
                If (matchingSegTaper >= 0) Then

                    SEG.SectionTag = PANELS(matchingSegTaper).Tag
                    SEG.SectionIndex = matchingSegTaper
                    SEG.IsReversed = returned
                Else
                    ' Otherwise the clone becomes a new section: an empty name is replaced, a
                    ' number from the current PANELS count plus a resource offset is appended, and
                    ' a fresh tag is drawn. It is then appended to PANELS, so its index is
                    ' PANELS.Count - 1 after the Add.
                    If (NewSection) Then
                        If (pn.Name = "") Then
                            pn.Name = "Tapered-section"
                        End If
                        pn.Name = pn.Name & "_" & PANELS.Count + BinaryResources.GetInt(3)

                    Else
                        pn.Name = pn.Name & PANELS.Count + BinaryResources.GetInt(3)
                    End If

                    pn.Tag = Panel2.GetNextTag
                    ' Every new section gets half the key width as its centre offset, whichever
                    ' base section it was cloned from.
                    pn.CenterOffsetFromStart = KeySec.width / 2
                    PANELS.Add(pn)
                    'adjust the sections and now we are ready
                    SEG.SectionTag = pn.Tag
                    SEG.SectionIndex = PANELS.Count - 1
                    SEG.IsReversed = False
                End If
            Next

            '###################################################
            '###################################################
            'we make sure we map the segetn sections to the proper sections
            For Each SEG In RING.SEGS
                ' Indices are resolved again from the final tags after every addition, so each
                ' segment's SectionIndex refers to a position in the final PANELS list.
                SEG.SectionIndex = Panel2.ReturnIndexFromTag(PANELS, SEG.SectionTag)
            Next

            '###################################################
            '###################################################
            Return RING

        End Function

        ''' <summary>
        ''' Builds a ring from one repeated section: the section is looked up by SECTAG_KEYSEG or
        ''' generated by the rhombus generator, then placed all round the circle. Each placed copy
        ''' gets its own sinusoidal taper and is either matched to an existing section in PANELS or
        ''' added to it, the same way as in the function above.
        ''' </summary>
        Public Shared Function GenerateStartRingRectWithRhombusVerticalTaperAndSections(ByRef PANELS As List(Of Panel2), ByRef D As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef th As Double, ByRef SECTAG_KEYSEG As String, ByRef MaxTaper As Double, ByRef startcount As Integer, Optional ByVal tgapfliner As Double = 60, Optional ByVal MAX_SPAN_TH As Double = -1) As RingTemplate2


            Dim RING As New RingTemplate2(True)
            '##################################################################################
            '##################################################################################
            Dim KeySec As Panel2 = Panel2.ReturnFromTag(PANELS, SECTAG_KEYSEG)
            If (KeySec Is Nothing) Then
                KeySec = GenerateRhombusSegmentOneSideQuick(D, th, projectInfo, tgapfliner, MaxTaper, MAX_SPAN_TH)
            End If
            '##################################################################################
            '##################################################################################
            Dim SPANTH_KEY As Double = KeySec.THETA_DEG
            ' The segment count is 360 divided by the section span, converted to Integer by
            ' rounding; a 45° span gives 8.
            Dim NSEGS As Integer = 360 / SPANTH_KEY

            Dim MAIN_SEGMENTS As New List(Of Panel2)
            MAIN_SEGMENTS.Add(KeySec)

            ' Starting at minus half a span puts the first centre at 0°; with a 45° span the
            ' centres fall at 0°, 45°, … 315°.
            Dim thetaref As Double = -SPANTH_KEY / 2
            '##################################################################################
            If (NSEGS > 0) Then

                For i As Integer = 1 To NSEGS
                    Dim MainM As New RingSegment(True)
                    thetaref = thetaref + SPANTH_KEY / 2
                    MainM.THETA_REF = thetaref
                    MainM.THETA = KeySec.THETA_DEG
                    MainM.NAME = "SEG (" & NSEGS
                    MainM.SectionTag = KeySec.Tag
                    thetaref = thetaref + SPANTH_KEY / 2
                    RING.SEGS.Add(MainM)
                Next
            End If

            Dim RX As Double = MaxTaper / 2
            Dim Rz As Double = D * projectInfo.Scale / 2
            Dim WKEY As Double = KeySec.width

            '##################################################################################
            '##################################################################################

            For Each SEG In RING.SEGS
                'refas to start angle 0 is at 3:00 oclock

                Dim THETA1 As Double = GeometryHelpers.ToRadians(SEG.THETA1 + BinaryResources.GetDouble(198))
                Dim THETAREF_RAD As Double = GeometryHelpers.ToRadians(SEG.THETA_REF + BinaryResources.GetDouble(198))
                Dim THETA2 As Double = GeometryHelpers.ToRadians(SEG.THETA2 + BinaryResources.GetDouble(198))

                Dim PZ1 As Double = Rz * Math.Sin(THETA1)
                Dim PZREF As Double = Rz * Math.Sin(THETAREF_RAD)
                Dim PZ2 As Double = Rz * Math.Sin(THETA2)
                Dim e1 As Double = WKEY - RX * PZ1 / Rz
                Dim eREF As Double = WKEY - RX * PZ2 / Rz
                Dim e2 As Double = WKEY - RX * PZREF / Rz

                Dim pn As New Panel2(False)

                pn = Panel2.ReturnFromTag(MAIN_SEGMENTS, SEG.SectionTag).Clone(True)

                Dim NewSection As Boolean = False
                ' In this function every segment takes the startcount group and NewSection is
                ' always True, so every added section is named with an underscore.
                pn.GroupId = startcount
                NewSection = True
                'adjust the tapers width and offsets
                Dim TAPER_I As Double = Math.Round(e1 - e2, projectInfo.Alignment + 1)
                Dim TAPER_R As Double = Math.Round(eREF - e2, projectInfo.Alignment + 1)

                pn.taperLongStart = TAPER_I
                pn.taperLongEnd = TAPER_R
                pn.width = e2
                Dim returned As Boolean = False

                ' PANELS is passed to the matcher again on each pass, after any earlier additions,
                ' so later segments are also compared against sections added earlier in this loop.
                Dim matchingSegTaper = Panel2.FindMatchingSectionForTapers(pn, PANELS, returned)
                If (matchingSegTaper >= 0) Then

                    SEG.SectionTag = PANELS(matchingSegTaper).Tag
                    SEG.SectionIndex = matchingSegTaper
                    SEG.IsReversed = returned
                Else
                    If (NewSection) Then
                        If (pn.Name = "") Then
                            pn.Name = "Tapered-section"
                        End If
                        pn.Name = pn.Name & "_" & PANELS.Count + BinaryResources.GetInt(3)

                    Else
                        pn.Name = pn.Name & PANELS.Count + BinaryResources.GetInt(3)
                    End If

                    pn.Tag = Panel2.GetNextTag
                    pn.CenterOffsetFromStart = KeySec.width / 2
                    PANELS.Add(pn)
                    'adjust the sections and now we are ready
                    SEG.SectionTag = pn.Tag
                    SEG.SectionIndex = PANELS.Count - 1
                    SEG.IsReversed = False
                End If
            Next

            '###################################################
            '###################################################
            'we make sure we map the segetn sections to the proper sections
            For Each SEG In RING.SEGS
                SEG.SectionIndex = Panel2.ReturnIndexFromTag(PANELS, SEG.SectionTag)
            Next

            '###################################################
            '###################################################
            Return RING
        End Function

        ''' <summary>
        ''' Builds a flat default joint from resource values. When UnitSystem is above 1, those
        ''' values are replaced by other resource values multiplied by UofM.Scale; for UnitSystem of
        ''' 1 or less the first set is used unscaled.
        ''' </summary>
        Public Shared Function GenerateDefaultFlatJoint(ByRef UofM As ProjectInfoHelper.ProjectInfo2) As SegmentalJoint

            Dim DEF_JNT As New SegmentalJoint(True)
            DEF_JNT.Name = "Flat joint"
            Dim ext_hr As Double = BinaryResources.GetDouble(50)
            Dim ext_hst As Double = BinaryResources.GetDouble(50)
            Dim t As Double = BinaryResources.GetDouble(3084)
            Dim tExt As Double = BinaryResources.GetDouble(3085)
            Dim tint As Double = BinaryResources.GetDouble(3085)
            Dim int_hr As Double = BinaryResources.GetDouble(16)
            Dim tOUt As Double = BinaryResources.GetDouble(467)
            Dim hINSER As Double = BinaryResources.GetDouble(17)
            Dim TINSERT As Double = tOUt
            Dim jntchamfer As Double = BinaryResources.GetDouble(82)



            If (UofM.UnitSystem > 1) Then

                ext_hr = UofM.Scale * BinaryResources.GetDouble(134)
                ext_hst = UofM.Scale * BinaryResources.GetDouble(3086)
                t = UofM.Scale * BinaryResources.GetDouble(456)
                tExt = UofM.Scale * BinaryResources.GetDouble(2921)
                tint = UofM.Scale * BinaryResources.GetDouble(2921)
                int_hr = UofM.Scale * BinaryResources.GetDouble(457)
                'the protruding tip
                tOUt = UofM.Scale * BinaryResources.GetDouble(1841)
                hINSER = UofM.Scale * BinaryResources.GetDouble(499)
                TINSERT = UofM.Scale * BinaryResources.GetDouble(1841)
                jntchamfer = UofM.Scale * BinaryResources.GetDouble(249)

            End If

            ' Which joint property each value lands in is decided by these assignments, not by the
            ' local names. For instance, Internal_hr takes ext_hr, External_hr takes t, and both
            ' slant properties take int_hr.
            DEF_JNT.Internal_hr = ext_hr
            DEF_JNT.Internal_t = tExt
            DEF_JNT.Internal_slant = tint
            DEF_JNT.External_hr = t
            DEF_JNT.External_hst = ext_hst
            DEF_JNT.External_t = tExt
            DEF_JNT.External_slantIn = int_hr
            DEF_JNT.External_slantOut = int_hr
            DEF_JNT.External_JointIsInternal = True
            DEF_JNT.TYPE = 1
            DEF_JNT.External_tOUT = tOUt
            DEF_JNT.External_hInsert = hINSER
            DEF_JNT.External_tInsert = TINSERT
            ' One chamfer value is used for both faces, while HasChamfer is set only on the
            ' external side.
            DEF_JNT.External_Chamfer = jntchamfer
            DEF_JNT.Internal_Chamfer = jntchamfer

            DEF_JNT.External_HasChamfer = True

            Return DEF_JNT

        End Function

        ''' <summary>
        ''' Returns True only when no message was produced; MESSAGES is cleared first and collects
        ''' one line per problem found.
        ''' </summary>
        Public Shared Function CheckTunnelInstanceRingsForConsistency(ByRef FLIST As TunnelData.TunnelModel, ByRef DB As CountryLookup.ProjectModel, ByRef MESSAGES As String) As Boolean

            MESSAGES = ""
            Dim TunnelSegSection As TunnelData.TunnelSection = TunnelData.TunnelSection.ReturnBasedOnTag(FLIST.SectionTag, DB.Stages2)
            ' Only sections with SHAPE_TYPE 0 are checked further; any other shape fails at once
            ' with a single message.
            If (TunnelSegSection.SHAPE_TYPE <> 0) Then
                MESSAGES = "the section tag for the tunnel instance is not a circular tunnel section (" + TunnelSegSection.Name + ")"
                Return False
            End If

            'next check if the liningcross section is present
            Dim LiningCrossSection As CompositeLiningSection
            ' LiningSections is indexed by the section's final lining id. An out-of-range id
            ' throws; the handler appends a message, leaves LiningCrossSection unset and lets the
            ' ring checks go on without the thickness test.
            Try
                LiningCrossSection = DB.LiningSections(TunnelSegSection.LiningId_final)
            Catch ex As Exception
                MESSAGES = MESSAGES & "the lining counter " & DB.LiningSections(TunnelSegSection.LiningId_Initial).name & " not found in bridge system"
            End Try
            ' The expected ring diameter is the section diameter, reduced by twice the initial
            ' lining's HeightEq when the section has an initial support. For example, radius 3.2
            ' and HeightEq 0.2 give D = 6.4 - 0.4 = 6.0.
            Dim D As Double = TunnelSegSection.Radius * 2
            If (TunnelSegSection.HAS_INITIAL_PROP) Then
                D = D - DB.LiningSections(TunnelSegSection.LiningId_Initial).HeightEq * 2
            End If

            Dim RingSegCount As Integer = 0
            For Each seg In FLIST.Rings
                ' Rings whose label matches no ring template are counted but not checked;
                ' RingSegCount is the 1-based ring position quoted in the messages.
                Dim S As RingTemplate2 = RingTemplate2.ReturnFromTag(DB.Solver.RINGTEMPLATES, seg.Label)
                RingSegCount = RingSegCount + 1
                If (Not S Is Nothing) Then
                    ' Diameter and thickness are compared for exact floating-point equality, so
                    ' values that differ only by rounding are still reported.
                    If (Not S.Diameter = D) Then
                        MESSAGES = MESSAGES & vbNewLine & "No consistency between ring " & RingSegCount & " lining diameters"
                    End If

                    If (Not LiningCrossSection Is Nothing) Then
                        If (Not LiningCrossSection.SectionWidth = S.Thickness) Then
                            MESSAGES = MESSAGES & vbNewLine & "No consistency between ring " & RingSegCount & " lining thicknesses"
                        End If
                    End If

                End If

            Next

            If (MESSAGES <> "") Then
                Return False
            Else
                Return True
            End If

        End Function
        ''' <summary>
        ''' Makes the tunnel instance's section circular and consistent with its ring templates. A
        ''' non-circular section is replaced by a circular clone, the lining is copied or created,
        ''' the radius follows the first template whose diameter differs, and the lining width
        ''' follows the template thicknesses. At the end the lining index is written back to the
        ''' section the instance now uses.
        ''' </summary>
        Public Shared Sub GenerateProjectSectionsForTunnelInstanceRingsCnsistency(ByRef FLIST As TunnelData.TunnelModel, ByRef DB As CountryLookup.ProjectModel)
            Dim TunnelSegSection = TunnelData.TunnelSection.ReturnBasedOnTag(FLIST.SectionTag, DB.Stages2)
            Dim LiningCounter As Integer
            Dim D As Double = TunnelSegSection.Radius * 2
            Dim CHECKPROFILE As Boolean = False
            Dim LiningCrossSection As CompositeLiningSection
            'here we need to go through the instance sections and then check the diameters
            If (TunnelSegSection.SHAPE_TYPE <> 0) Then
                'set the proper tag to check
                Dim NEWSEC As New TunnelData.TunnelSection(False)
                ' The original section stays in Stages2 unchanged. The clone gets a new tag and
                ' SHAPE_TYPE 0, and the instance is re-pointed to it; CHECKPROFILE records this so
                ' a later radius change edits this clone directly.
                NEWSEC = TunnelSegSection.Clone(False)
                NEWSEC.Tag = TunnelData.TunnelSection.GetNextTag
                NEWSEC.SHAPE_TYPE = 0
                NEWSEC.Name = "Initial Shape"
                DB.Stages2.Add(NEWSEC)
                FLIST.SectionTag = NEWSEC.Tag
                LiningCounter = TunnelSegSection.LiningId_final
                D = NEWSEC.Radius * 2
                CHECKPROFILE = True
            Else
                LiningCounter = TunnelSegSection.LiningId_final

            End If

            'check the lining

            Dim NEWLIN As Boolean = True
            Try
                ' The lining is taken through copyme. If the index is out of range, a default
                ' lining is created, added to LiningSections and its index recorded, and NEWLIN
                ' False marks that it is already in the list.
                LiningCrossSection = DB.LiningSections(LiningCounter).copyme
            Catch ex As Exception
                LiningCrossSection = New CompositeLiningSection
                LiningCrossSection.concId = 0
                LiningCrossSection.steelrebarId = 0
                LiningCrossSection.name = "GEN"
                LiningCrossSection.SprayInWidth = BinaryResources.GetDouble(85)
                NEWLIN = False
                DB.LiningSections.Add(LiningCrossSection)
                LiningCounter = DB.LiningSections.Count - 1
            End Try
            Dim RingSegCount As Integer = 0
            Dim DiameterAdjusted As Boolean = False
            For Each seg In FLIST.Rings
                Dim S As RingTemplate2 = RingTemplate2.ReturnFromTag(DB.Solver.RINGTEMPLATES, seg.Label)
                RingSegCount = RingSegCount + 1
                If (Not S Is Nothing) Then
                    ' Only the first ring with a known template whose diameter differs from D
                    ' changes the geometry; DiameterAdjusted stops later rings from changing it
                    ' again. The radius becomes half the template diameter, so 6.0 gives 3.0.
                    If (Not DiameterAdjusted) AndAlso (S.Diameter <> D) Then
                        ' If the instance already points to a clone made above, its radius is
                        ' edited directly; otherwise a new circular clone with that radius is
                        ' added and the instance is re-pointed to it.
                        If (CHECKPROFILE) Then
                            TunnelData.TunnelSection.ReturnBasedOnTag(FLIST.SectionTag, DB.Stages2).Radius = S.Diameter / 2
                        Else
                            Dim NEWSEC As New TunnelData.TunnelSection(False)
                            NEWSEC = TunnelSegSection.Clone(False)
                            NEWSEC.Tag = TunnelData.TunnelSection.GetNextTag
                            NEWSEC.SHAPE_TYPE = 0
                            NEWSEC.Name = "Initial Shape"
                            NEWSEC.Radius = S.Diameter / 2
                            DB.Stages2.Add(NEWSEC)
                            FLIST.SectionTag = NEWSEC.Tag
                            ' In this branch the lining index switches to the section's initial
                            ' lining id, and that value is what gets written back at the end
                            ' unless the thickness loop changes it.
                            LiningCounter = TunnelSegSection.LiningId_Initial
                            CHECKPROFILE = True

                        End If
                        DiameterAdjusted = True
                    End If


                End If

            Next
            For Each seg In FLIST.Rings
                Dim S As RingTemplate2 = RingTemplate2.ReturnFromTag(DB.Solver.RINGTEMPLATES, seg.Label)
                RingSegCount = RingSegCount + 1
                If (Not S Is Nothing) Then
                    ' When a template thickness differs from SprayInWidth, a generated lining
                    ' (NEWLIN False) only has its width changed. A copied lining is renamed after
                    ' the thickness and appended, and because NEWLIN stays True, each later
                    ' mismatch appends it again and moves LiningCounter to the last entry.
                    If (S.Thickness <> LiningCrossSection.SprayInWidth) Then
                        If (Not NEWLIN) Then
                            LiningCrossSection.SprayInWidth = S.Thickness
                        Else
                            LiningCrossSection.SprayInWidth = S.Thickness
                            LiningCrossSection.name = "t:" & S.Thickness
                            DB.LiningSections.Add(LiningCrossSection)
                            NEWLIN = True
                            LiningCounter = DB.LiningSections.Count - 1
                        End If
                    End If
                End If

            Next


            ' The last lining index set becomes the final lining of the section the instance now
            ' references, which may be a clone added above.
            TunnelData.TunnelSection.ReturnBasedOnTag(FLIST.SectionTag, DB.Stages2).LiningId_final = LiningCounter


        End Sub

    End Class

End Module
