Partial Module StrutModel
    Partial Public Class Strut
        Public Const Zero As Integer = 0
        Public Const BaseVersion As Integer = 1
        ''' <summary>
        ''' Identifier that ReturnFromTag searches for; generated values take the form Str followed
        ''' by the counter, for example Str0, Str1.
        ''' </summary>
        Public TAG As String
        Public Name As String
        Public Manufacturer As String

        'Section for Development Length of Strut along Drift
        Public MainStrutSection As StrutFunctions.StrutSection

        'Strut plate
        Public StartPlate As StrutModel.StrutPlate 'geometry of start plate in pipes
        Public EndPlate As StrutModel.StrutPlate 'geometry of end plate in pipes

        Public StartStrutPlate As StrutModel.StrutPlate 'strut plate 
        Public EndStrutPlate As StrutModel.StrutPlate 'strut plate

        Public StartConnector As StrutModel.StrutConnector2 'start connector in case of pipe section
        Public EndConnector As StrutModel.StrutConnector2 'end connector in case of pipe section

        'Section for Hydraulics (1 main unit)
        Public UseJack As Boolean
        Public JackType As Integer
        Public Lhydraulics As Double 'Length from the center of steel of the main structure to the first hydraulic unit
        Public Ahydraulics As Double 'area of the inner diameter of the largest hydraulic unit
        Public Efluid As Double
        Public Dhydraulic As Double
        Public DhydInner As Double
        Public LHydraulicUnit As Double   'Length of the hydraulic unit
        Public HYD_Lmax As Double 'distance between center of brackets of both ends of main strut during deployement
        Public HYD_Lmin As Double 'Minimum distance between child unit and parent pipes unit inner walls
        Public HYD_Lout As Double 'Distance between brackets at both ends of main strut (start and end)
        Public NumberOfHydraulicUnits As Integer

        Public Lconnect As Double 'Length between steel center of the hydraulic units chain and steel center of the strut attachment site.

        'Section for Transitions
        Public StandardLengths As New List(Of Double)
        Public TransitionsAreSymmetrical As Boolean

        ''' <summary>
        ''' ModifyUnits converts these lists from index 1 onward, whereas ToString writes every
        ''' item, index 0 included.
        ''' </summary>
        Public LeftTransitions As New List(Of StrutModel.StrutTransition) 'Transitions list for lateral thrust calculations
        Public RightTransitions As New List(Of StrutModel.StrutTransition) 'Transitions list for lateral thrust calculations

        'Section for strength of strut
        Public HasRatedStrength As Boolean 'true if user provides strength of strut rather than have it calculated based on steel and Fe code
        Public Pall As Double 'Strut's capacity in compression/tension (whichever is smaller)
        Public Pyield As Double 'Strut's capacity in compression/tension (whichever is smaller)
        Public FySteel As Double

        Public CapProfiles As New List(Of StrutModel.CapProfile)

        ''' <summary>
        ''' Shared by every strut. It starts at -1 so the first GetNextTag returns Str0, and
        ''' ReadXMLlist overwrites it when it meets a DataClassVersion element.
        ''' </summary>
        Public Shared FormatVersion As Integer = -1
        Public Sub New(Optional ByVal assignTag As Boolean = False)
            If assignTag Then
                Me.TAG = GetNextTag()

            End If

        End Sub
        ''' <summary>
        ''' Reset needs info and a materials array with an element at index 1. The tag is drawn
        ''' after the reset, so Reset cannot overwrite it.
        ''' </summary>
        Public Sub New(ByRef doReset As Boolean, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef materials() As MaterialRoutines.Material, ByVal assignTag As Boolean)
            If (doReset) Then
                Me.Reset(info, materials)
            End If
            If assignTag Then
                Me.TAG = GetNextTag()

            End If

        End Sub

        ''' <summary>
        ''' Increments the shared counter before building the tag, so each call returns a new value:
        ''' starting from -1, successive calls give Str0, Str1, Str2.
        ''' </summary>
        Public Shared Function GetNextTag() As String
            FormatVersion += 1
            Return "Str" & FormatVersion

        End Function

        ''' <summary>
        ''' Linear search that returns the first strut whose TAG equals tag, or Nothing when none
        ''' does; with duplicates, such as clones from CloneList, the earliest in the list wins.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef struts As List(Of StrutModel.Strut), ByRef tag As String) As StrutModel.Strut
            For Each item As StrutModel.Strut In struts
                If item.TAG = tag Then Return item

            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Builds the defaults in order. ResetLocal first sets unit-dependent values, then this
        ''' method overwrites LHydraulicUnit, Lhydraulics and Ahydraulics from the finger pipe
        ''' sizes, while Efluid and Lconnect keep ResetLocal's values. The main section is rebuilt
        ''' last from the pipe diameters.
        ''' </summary>
        Public Sub Reset(ByRef AASHTO As ProjectInfoHelper.ProjectInfo2, ByRef materials() As MaterialRoutines.Material)
            Me.Name = ""
            Me.Manufacturer = ""
            Me.UseJack = False
            Me.JackType = 1
            Me.ResetLocal(AASHTO, materials)

            Me.NumberOfHydraulicUnits = 0 'number of units (children) in a finger
            ' Both diameters start in inches and are converted by the branch below; LHydraulicUnit
            ' starts equal to the outer figure, 12.75.
            Dim DFingerOuter As Double = 12.75 'inches, nominal diameter of main unit outer pipe
            Dim DFingerInner As Double = 11.75 'inches, nominal diameter of main unit inner pipe
            Me.LHydraulicUnit = DFingerOuter * 1


            If AASHTO.UnitSystem = 0 Then
                ' Traced: 12.75 becomes 323.85 and 11.75 becomes 298.45, and the second pair of
                ' Round calls leaves these two-decimal values unchanged.
                DFingerOuter = Math.Round(DFingerOuter * 25.4 / 1, 2)
                DFingerInner = Math.Round(DFingerInner * 25.4 / 1, 2)
                DFingerOuter = Math.Round(DFingerOuter, 2)
                DFingerInner = Math.Round(DFingerInner, 2)
                Me.LHydraulicUnit = Math.Round(Me.LHydraulicUnit / 304.8, 0)
                Me.Lhydraulics = Math.Round(Me.LHydraulicUnit / 7, 0) 'arbitrary, there is no assumption behind the number 7

            Else
                ' Traced for other unit systems: the outer 12.75 × 0.305 = 3.88875 rounds to 3.89
                ' and the inner 11.75 × 0.305 = 3.58375 rounds to 3.58, each then rounded again to
                ' AASHTO.Alignment digits. LHydraulicUnit rounds 12.75 to 13, and Lhydraulics
                ' becomes Round(13 / 7 ≈ 1.857) = 2.
                DFingerOuter = Math.Round(DFingerOuter * 0.305, 2)
                DFingerInner = Math.Round(DFingerInner * 0.305, 2)
                DFingerOuter = Math.Round(DFingerOuter, AASHTO.Alignment)
                DFingerInner = Math.Round(DFingerInner, AASHTO.Alignment)

                Me.LHydraulicUnit = Math.Round(Me.LHydraulicUnit, 0)
                Me.Lhydraulics = Math.Round(Me.LHydraulicUnit / 7, 0) 'arbitrary, there is no assumption behind the number 7

            End If
            ' Both hydraulic diameters are fixed fractions of the outer finger diameter, and
            ' Ahydraulics is the circle area of Dhydraulic. With an outer 3.89 and two Alignment
            ' digits, Dhydraulic = 2.75, DhydInner = 1.5 and Ahydraulics = π/4 × 2.75² ≈ 5.94
            ' before rounding to Precision digits.
            Me.Dhydraulic = Math.Round(DFingerOuter * 0.707, AASHTO.Alignment)
            Me.DhydInner = Math.Round(DFingerOuter * 0.3864, AASHTO.Alignment)
            Me.Ahydraulics = Math.Round(Math.PI / 4 * Me.Dhydraulic ^ 2, AASHTO.Precision)

            Me.FySteel = materials(1).BaseStrength

            ' MainStrutSection is passed ByRef, so the section built there is the strut's own
            ' field; the inner figure goes in as W.
            ResetPipeStrut(Me.MainStrutSection, DFingerOuter, DFingerInner, AASHTO, materials)

        End Sub

        ''' <summary>
        ''' Sets unit-dependent hydraulic and strength defaults. UnitSystem 0 uses fixed numbers,
        ''' while any other value scales the metre sizes by AASHTO.Scale and rounds them to
        ''' AASHTO.Alignment digits. Reset then replaces the lengths and area set here.
        ''' </summary>
        Private Sub ResetLocal(ByRef AASHTO As ProjectInfoHelper.ProjectInfo2, ByRef materials() As MaterialRoutines.Material)
            Dim jackDiameter As Double
            If AASHTO.UnitSystem = 0 Then
                jackDiameter = 1.5 '1.5"
                Me.Efluid = 26000000
                ' The F suffix makes these Single literals, widened to Double on assignment, so
                ' 0.785F is stored as the nearest Single value rather than exactly 0.785.
                Me.Ahydraulics = 0.785F
                Me.Lhydraulics = 7.0F
                Me.LHydraulicUnit = 60.0F
                Me.Lconnect = 24.0F

            Else
                jackDiameter = 0.0381 '1.5"
                Dim jackOuterDiameter As Double = 0.0762 '3"
                jackDiameter *= AASHTO.Scale
                Dim scaledOuterDiameter As Double = jackOuterDiameter * AASHTO.Scale

                jackDiameter = Math.Round(jackDiameter, AASHTO.Alignment)
                scaledOuterDiameter = Math.Round(scaledOuterDiameter, AASHTO.Alignment)
                Me.Efluid = materials(1).ElasticModulus / 93.0F '93 is the factor that gives the oil equivalent Young's modulus of the fluid as a function of steel
                ' With Scale 1 and at least four Alignment digits, jackDiameter stays 0.0381 and
                ' the area is π/4 × 0.0381² ≈ 0.00114, then rounded to Precision digits.
                Me.Ahydraulics = Math.Round(Math.PI / 4 * jackDiameter ^ 2, AASHTO.Precision)
                Me.Lhydraulics = 0.305F
                Me.LHydraulicUnit = 3.6576
                Me.Lconnect = 0.5334F

            End If
            Me.FySteel = materials(1).BaseStrength

            Me.HasRatedStrength = True
            Me.Pall = 9 'value should be entered by user or from capacity of bracket assembly assessment.
            Me.Pyield = 9 'value should be entered by user or from capacity of bracket assembly assessment.

        End Sub
        ''' <summary>
        ''' Fills a round pipe section from D and W. The StrutFunctions pipe routines give Sxx, A,
        ''' Ixx, J and Zxx, each rounded by its own AASHTO field, and every y value is set equal to
        ''' its x counterpart.
        ''' </summary>
        Public Sub ResetPipeStrut(ByRef pipeStrut As StrutFunctions.StrutSection,
                                  ByRef D As Double, ByRef W As Double,
                                  ByRef AASHTO As ProjectInfoHelper.ProjectInfo2, ByRef materials() As MaterialRoutines.Material)

            pipeStrut.BeamData.Type = 0
            pipeStrut.BeamData.IsCustom = True

            pipeStrut.BeamData.IsComposite = True
            pipeStrut.MyColor = Color.Yellow

            pipeStrut.BeamData.Rotation = 0
            pipeStrut.BeamData.E = materials(1).ElasticModulus
            pipeStrut.BeamData.IsFlat = False

            pipeStrut.BeamData.D = D
            pipeStrut.BeamData.tP = W
            pipeStrut.BeamData.Sxx = StrutFunctions.PipeSxx(pipeStrut.BeamData.D, pipeStrut.BeamData.tP, AASHTO.Decimals)
            pipeStrut.BeamData.Syy = pipeStrut.BeamData.Sxx
            pipeStrut.BeamData.A = StrutFunctions.PipeA(pipeStrut.BeamData.D, pipeStrut.BeamData.tP, AASHTO.Precision)
            pipeStrut.BeamData.Ixx = StrutFunctions.PipeI(pipeStrut.BeamData.D, pipeStrut.BeamData.tP, AASHTO.Rounding)
            pipeStrut.BeamData.Iyy = StrutFunctions.PipeI(pipeStrut.BeamData.D, pipeStrut.BeamData.tP, AASHTO.Rounding)
            pipeStrut.BeamData.bf = 0
            pipeStrut.BeamData.tf = pipeStrut.BeamData.tP
            pipeStrut.BeamData.tw = pipeStrut.BeamData.tP
            pipeStrut.BeamData.T = 0
            pipeStrut.BeamData.k = 0
            pipeStrut.BeamData.J = StrutFunctions.PipeJ(pipeStrut.BeamData.D, pipeStrut.BeamData.tP, AASHTO.Rounding)
            pipeStrut.BeamData.Zxx = StrutFunctions.PipeZ(pipeStrut.BeamData.D, pipeStrut.BeamData.tP, AASHTO.Rounding)
            pipeStrut.BeamData.Zyy = pipeStrut.BeamData.Zxx
            ' The radius of gyration is sqrt(Ixx / A): for Ixx = 100 and A = 4 it is 5. A zero A
            ' gives Infinity or NaN.
            pipeStrut.BeamData.rX = Math.Sqrt(pipeStrut.BeamData.Ixx / pipeStrut.BeamData.A)
            pipeStrut.BeamData.rY = pipeStrut.BeamData.rX
            ' W scales the area by Span squared and the first material's UnitWeight; for
            ' UnitSystem 0 it is then divided by 12, e.g. 48 becomes 4.
            pipeStrut.BeamData.W = pipeStrut.BeamData.A * AASHTO.Span ^ 2 * materials(1).UnitWeight
            If AASHTO.UnitSystem = 0 Then
                pipeStrut.BeamData.W *= 1 / 12
            End If
            pipeStrut.BeamData.Fy = materials(1).Stresses(1)
            ' Fmax is 0.6 × Fy × A times the AASHTO Width and Height, and Fall is 3.14 times that:
            ' with Fy = 36, A = 10 and Width = Height = 1, Fmax = 216 and Fall = 678.24.
            pipeStrut.Fmax = 0.6 * pipeStrut.BeamData.Fy * pipeStrut.BeamData.A * AASHTO.Width * AASHTO.Height
            pipeStrut.Fall = 3.14 * pipeStrut.Fmax


            ' The label uses the default Double-to-text conversion, so D = 323.85 and tP = 298.45
            ' give Pipe 323.85 X 298.45 under a culture with a point decimal separator.
            pipeStrut.BeamData.Section = "Pipe " & pipeStrut.BeamData.D & " X " & pipeStrut.BeamData.tP
            pipeStrut.SteelMatIndex = 1
            pipeStrut.ConcMatIndex = 1

        End Sub
        ''' <summary>
        ''' Converts the strut between unit systems in place. Each dimensional field is multiplied
        ''' by the matching factor of U and, when DoRound is set, rounded to that factor's digit
        ''' count. The section, transitions, profiles, plates and connectors are then converted by
        ''' their own routines.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            Me.Lhydraulics *= U.L
            Me.Ahydraulics *= U.CrossSectionArea
            Me.Efluid *= U.E
            Me.Dhydraulic *= U.Dx
            Me.DhydInner *= U.Dx
            Me.LHydraulicUnit *= U.L
            Me.FySteel *= U.DensityFactor
            Me.HYD_Lmax *= U.L
            Me.HYD_Lmin *= U.L
            Me.HYD_Lout *= U.L

            If DoRound Then
                Me.Lhydraulics = Math.Round(Me.Lhydraulics, U.h)
                Me.Ahydraulics = Math.Round(Me.Ahydraulics, U.m)
                Me.Efluid = Math.Round(Me.Efluid, U.ModulusDigits)
                Me.Dhydraulic = Math.Round(Me.Dhydraulic, U.i)
                Me.DhydInner = Math.Round(Me.DhydInner, U.i)
                Me.LHydraulicUnit = Math.Round(Me.LHydraulicUnit, U.h)
                Me.FySteel = Math.Round(Me.FySteel, U.o)
                Me.HYD_Lmax = Math.Round(Me.HYD_Lmax, U.h)
                Me.HYD_Lmin = Math.Round(Me.HYD_Lmin, U.h)
                Me.HYD_Lout = Math.Round(Me.HYD_Lout, U.h)

            End If

            ' Lists with one item or none skip conversion entirely. Longer lists convert items
            ' from 1 onward and leave item 0 as it was, e.g. {0, 10, 20} with U.L = 0.3048 becomes
            ' {0, 3.048, 6.096}.
            If Me.StandardLengths.Count > 1 Then
                For i As Integer = 1 To Me.StandardLengths.Count - 1

                    Me.StandardLengths(i) *= U.L

                Next
                If DoRound Then
                    For i As Integer = 1 To Me.StandardLengths.Count - 1

                        Me.StandardLengths(i) = Math.Round(Me.StandardLengths(i), U.h)
                    Next
                End If
            End If

            UnitConversions.ModifyUnits_SteelStrut(Me.MainStrutSection, U, DoRound)
            ' Each transition is a structure read through the list indexer, and passing it ByRef
            ' makes VB copy the converted value back into the list. Index 0 is skipped, as with
            ' StandardLengths.
            If Me.LeftTransitions IsNot Nothing Then
                For i As Integer = 1 To Me.LeftTransitions.Count - 1
                    ModifyUnitsStrutTransition(Me.LeftTransitions(i), U, DoRound)
                Next
            End If
            If Me.RightTransitions IsNot Nothing Then
                For i As Integer = 1 To Me.RightTransitions.Count - 1
                    ModifyUnitsStrutTransition(Me.RightTransitions(i), U, DoRound)
                Next
            End If


            ' The loop variable is a copy of each structure, yet the conversion still reaches the
            ' stored profiles because the copy shares their Pressures and Lengths arrays, whose
            ' elements are changed in place.
            If Me.CapProfiles IsNot Nothing Then
                For Each profile As StrutModel.CapProfile In Me.CapProfiles
                    ModifyUnits_CapProfile(profile, U, DoRound)
                Next
            End If

            ModifyUnits_StrutPlate(Me.StartPlate, U, DoRound)
            ModifyUnits_StrutPlate(Me.EndPlate, U, DoRound)

            ModifyUnits_StrutPlate(Me.StartStrutPlate, U, DoRound)
            ModifyUnits_StrutPlate(Me.EndStrutPlate, U, DoRound)

            ModifyUnitsStrutConnection(Me.StartConnector, U, DoRound)
            ModifyUnitsStrutConnection(Me.EndConnector, U, DoRound)

        End Sub
        ''' <summary>
        ''' Scales the three plate dimensions by U.Dx and rounds them to U.i digits; Type, ID and
        ''' the counts Npl_Start and Npl_Strut stay as they are.
        ''' </summary>
        Public Sub ModifyUnitsStrutConnection(ByRef s As StrutModel.StrutConnector2, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            s.Width *= U.Dx
            s.Depth *= U.Dx
            s.PlateThickness *= U.Dx

            If DoRound Then

                s.Width = Math.Round(s.Width, U.i)
                s.Depth = Math.Round(s.Depth, U.i)
                s.PlateThickness = Math.Round(s.PlateThickness, U.i)

            End If
        End Sub
        ''' <summary>
        ''' Length uses the longitudinal factor U.L and U.h digits. The cross-section sizes,
        ''' stiffener sizes, offset and flange values use U.Dx and U.i, matching how ModifyUnits
        ''' treats the strut's own lengths and diameters.
        ''' </summary>
        Public Sub ModifyUnitsStrutTransition(ByRef s As StrutModel.StrutTransition, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            s.Length *= U.L

            s.Dend *= U.Dx
            s.Dstart *= U.Dx
            s.Bend *= U.Dx
            s.Bstart *= U.Dx
            s.WebThickness *= U.Dx
            s.Lstiff1 *= U.Dx
            s.Lstiff2 *= U.Dx
            s.Dstiff1 *= U.Dx
            s.Dstiff2 *= U.Dx
            s.Tstiff *= U.Dx
            s.Offset *= U.Dx
            s.ConnectionFlangeEnd *= U.Dx
            s.ConnectionFlangeStart *= U.Dx

            If DoRound Then
                s.Length = Math.Round(s.Length, U.h)
                s.Dend = Math.Round(s.Dend, U.i)
                s.Dstart = Math.Round(s.Dstart, U.i)
                s.Bend = Math.Round(s.Bend, U.i)
                s.Bstart = Math.Round(s.Bstart, U.i)
                s.WebThickness = Math.Round(s.WebThickness, U.i)
                s.Lstiff1 = Math.Round(s.Lstiff1, U.i)
                s.Lstiff2 = Math.Round(s.Lstiff2, U.i)
                s.Dstiff1 = Math.Round(s.Dstiff1, U.i)
                s.Dstiff2 = Math.Round(s.Dstiff2, U.i)
                s.Tstiff = Math.Round(s.Tstiff, U.i)
                s.Offset = Math.Round(s.Offset, U.i)
                s.ConnectionFlangeEnd = Math.Round(s.ConnectionFlangeEnd, U.i)
                s.ConnectionFlangeStart = Math.Round(s.ConnectionFlangeStart, U.i)

            End If

        End Sub
        ''' <summary>
        ''' Converts indices 1 up to the upper bound read from Pressures, scaling pressures by
        ''' U.PoissonRatio and lengths by U.L; index 0 of both arrays is left unchanged.
        ''' </summary>
        Public Sub ModifyUnits_CapProfile(ByRef s As StrutModel.CapProfile, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If s.Pressures.GetUpperBound(1) >= 1 Then
                Dim upper As Integer = s.Pressures.GetUpperBound(1)
                For n As Integer = 1 To upper
                    s.Pressures(n) *= U.PoissonRatio
                    s.Lengths(n) *= U.L

                Next
                If DoRound Then
                    For n As Integer = 1 To upper
                        s.Pressures(n) = Math.Round(s.Pressures(n), U.rF)
                        s.Lengths(n) = Math.Round(s.Lengths(n), U.h)
                    Next
                End If
            End If
        End Sub
        ''' <summary>
        ''' Every stored plate dimension scales by U.Dx and rounds to U.i digits; UsePlate,
        ''' ShapeType, Nstiff and HasStiffeners carry no unit.
        ''' </summary>
        Public Sub ModifyUnits_StrutPlate(ByRef s As StrutModel.StrutPlate, ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            s.PlateWidth *= U.Dx
            s.PlateDepth *= U.Dx
            s.Dstiff1 *= U.Dx
            s.BottomLength *= U.Dx
            s.LstTop *= U.Dx
            s.Tplate *= U.Dx
            s.tStiff *= U.Dx

            If DoRound Then
                s.PlateWidth = Math.Round(s.PlateWidth, U.i)
                s.PlateDepth = Math.Round(s.PlateDepth, U.i)
                s.Dstiff1 = Math.Round(s.Dstiff1, U.i)
                s.BottomLength = Math.Round(s.BottomLength, U.i)
                s.LstTop = Math.Round(s.LstTop, U.i)
                s.Tplate = Math.Round(s.Tplate, U.i)
                s.tStiff = Math.Round(s.tStiff, U.i)

            End If


        End Sub
        ''' <summary>
        ''' Builds a flat text record of the strut whose later parts depend on version: profiles
        ''' from 400, hydraulic limits and standard lengths from 416, plates and connectors from
        ''' 630, jack type from 631 and HYD_Lout from 632. Blocks are appended in code order, not
        ''' version order, so at version 631 the plate and jack fields come before HYD_Lmax.
        ''' </summary>
        Public Function ToString(ByRef separator As String, ByRef version As Double) As String
            If Me.Name = "" Then Me.Name = ""
            If Me.Manufacturer = "" Then Me.Manufacturer = ""

            Dim result As String = Me.Name & separator & Me.Manufacturer & ""
            StrutFunctions.StrutToString(result, Me.MainStrutSection, separator, version)
            result &= Me.UseJack & separator & separator
            result &= Me.Lhydraulics & separator
            result &= Me.Ahydraulics & separator
            result &= Me.Efluid & separator
            result &= Me.Dhydraulic & separator
            result &= Me.LHydraulicUnit & separator
            result &= Me.NumberOfHydraulicUnits & ""
            result &= Me.Lconnect & ""
            result &= Me.TransitionsAreSymmetrical & ""


            ' The count written is Count - 1, or -1 when the list is Nothing, but the loop then
            ' writes every transition: three transitions give 2 followed by three records.
            Dim leftCount As Integer = -1
            If Me.LeftTransitions IsNot Nothing Then
                leftCount = Me.LeftTransitions.Count - 1
            End If
            result &= leftCount & ""
            If leftCount > -1 Then
                For Each transition As StrutModel.StrutTransition In Me.LeftTransitions
                    result &= Me.TransitionToString(transition, separator, version)
                Next
            End If

            Dim rightCount As Integer = -1
            If Me.RightTransitions IsNot Nothing Then
                rightCount = Me.RightTransitions.Count - 1
            End If
            result &= rightCount & ""
            If rightCount > -1 Then
                For Each transition As StrutModel.StrutTransition In Me.RightTransitions
                    result &= Me.TransitionToString(transition, separator, version)
                Next
            End If
            result &= Me.HasRatedStrength & ""
            result &= Pall & separator
            result &= Pyield & separator
            result &= Me.FySteel & ""

            If version >= 400 Then
                ' This count is also written as Count - 1, but profiles follow only when it is at
                ' least 1: three profiles give 2 and three records, while a single profile gives 0
                ' and no records.
                Dim profileCount As Integer = Me.CapProfiles.Count - 1

                result &= profileCount & ""
                If profileCount >= 1 Then
                    For Each profile As StrutModel.CapProfile In CapProfiles
                        result &= Me.CapProfileToString(separator, version, profile)
                    Next

                End If

            End If

            If version >= 630 Then
                result &= Me.StrutPlateToString(Me.StartPlate, separator, version)
                result &= Me.StrutPlateToString(Me.EndPlate, separator, version)

                result &= Me.StrutPlateToString(Me.StartStrutPlate, separator, version)
                result &= Me.StrutPlateToString(Me.EndStrutPlate, separator, version)

                result &= Me.StrutConnectionToString(Me.StartConnector, separator, version)
                result &= Me.StrutConnectionToString(Me.EndConnector, separator, version)
            End If

            If version >= 631 Then
                result &= Me.JackType & separator
                result &= Me.DhydInner & ""
            End If

            ' Unlike the transition counts, the standard-length count is the full Count, while
            ' only items 1 onward follow, so {0, 10, 20} writes 3, then 10 and 20.
            If version >= 416 Then
                result &= Me.HYD_Lmax & separator
                result &= Me.HYD_Lmin & ""
                result &= Me.StandardLengths.Count & ""
                If Me.StandardLengths.Count > 1 Then
                    For i As Integer = 1 To Me.StandardLengths.Count - 1
                        result &= Me.StandardLengths(i) & ""

                    Next
                End If

            End If

            If version >= 632 Then
                result &= Me.HYD_Lout & ""

            End If
            Return result
        End Function
    End Class

End Module
