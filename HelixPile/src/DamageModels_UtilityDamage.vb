' Holds the damage-assessment data for buried utilities: per-material classifications made of
' level-keyed profiles, each profile a list of category sets with limit ranges, and per-utility
' repair cost models. Defaults are built from fixed figures in unit system 1 and then converted to
' the project's unit system through ModifyUnits, which cascades from a classification to its
' profiles and from each profile to its sets. Assessment runs from
' DamageClassification.ReturnApplicableProfile to DamageProfile.ReturnMaxCategory, which takes the
' largest category any set reports; DamageCost then prices a repair from a size curve, an
' excavation curve and a damage-to-fraction curve. Tags come from two shared counters, one per
' class. The list writers save each counter and the list readers restore it, so tags issued after
' a load continue the saved sequence.
Imports System.Xml

Partial Module DamageModels
    Partial Public Class DamageClassification
        ''' <summary>
        ''' Name is display text. TAG is the key that ReturnFromTag and ReturnIndexFromTag search
        ''' for; it is drawn from the shared counter unless the constructor is told not to.
        ''' </summary>
        Public Name As String
        Public TAG As String


        ''' <summary>
        ''' Holds one of the constants below. It defaults to 0, which is Rcp, until a SetDefault
        ''' method or ReadXML assigns it.
        ''' </summary>
        Public MAT_TYPE As Integer

        ''' <summary>
        ''' Material-type codes. GenerateStandard switches on these, and GenerateStandardList builds
        ''' one classification for each code from Rcp through CastIron, in this order; NoType yields
        ''' no classification.
        ''' </summary>
        Public Const Unassigned As Integer = -1
        Public Const Rcp As Integer = 0
        Public Const Brick As Integer = 1
        Public Const Wsp As Integer = 2
        Public Const Cip As Integer = 3
        Public Const Tcp As Integer = 4
        Public Const Vcp As Integer = 5
        Public Const Dip As Integer = 6
        Public Const CastIron As Integer = 7
        Public Const NoType As Integer = 8

        ''' <summary>
        ''' Level-keyed profiles. Each SetDefault method replaces this list with a new one, so
        ''' repeated calls never accumulate profiles.
        ''' </summary>
        Public Profiles As List(Of DamageProfile) = New List(Of DamageProfile)
        ''' <summary>
        ''' One counter for every instance, not one per list: GetNextTag increments it, ReadXMLlist
        ''' resets it and reloads it, and WriteXMLlist saves its current value as Last_Tag.
        ''' </summary>
        Public Shared TagCounter As Integer = 0
        ''' <summary>
        ''' Pass False when the tag will be assigned afterwards, as ReadXMLlist and Clone do, so
        ''' that no counter value is consumed.
        ''' </summary>
        Public Sub New(Optional ByVal SetTag As Boolean = True)
            If SetTag Then
                TAG = GetNextTag()
            End If
        End Sub
        ''' <summary>
        ''' Pre-increments, so the first tag after a reset to 0 is UDPPR1 and the next UDPPR2. Tags
        ''' stay distinct only while the counter is not set below a number already in use.
        ''' </summary>
        Public Shared Function GetNextTag() As String
            TagCounter += 1
            Return "UDPPR" & TagCounter
        End Function
        ''' <summary>
        ''' Linear scan that returns the first classification whose TAG equals tag by ordinary
        ''' string comparison. A null list or no match gives Nothing.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef L As List(Of DamageClassification), ByRef tag As String) As DamageClassification
            If L Is Nothing Then Return Nothing
            For Each g As DamageClassification In L
                If g.TAG = tag Then Return g
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Returns every classification with the given MAT_TYPE, in list order, or an empty list
        ''' when none match. The returned list is new but holds the same instances, so changes to
        ''' its items show in L.
        ''' </summary>
        Public Shared Function ReturnFromMaterialType(ByRef L As List(Of DamageClassification), ByRef typ As Integer) As List(Of DamageClassification)
            Dim app = New List(Of DamageClassification)
            For Each g As DamageClassification In L
                If g.MAT_TYPE = typ Then app.Add(g)
            Next
            Return app
        End Function

        ''' <summary>
        ''' Gathers the profiles that apply at the given level. Every profile with a negative Value
        ''' is always included. Then, if SeaLevel is positive, the list is scanned from the last
        ''' profile back and only the first one found with a positive Value below SeaLevel is added.
        ''' Example: Values -1, 2 and 5 with SeaLevel 4 give the -1 profile and then, skipping 5
        ''' because 4 is not above it, the 2 profile. A SeaLevel of zero or less returns the
        ''' negative-Value profiles only, and a profile with Value exactly 0 is never returned.
        ''' </summary>
        Function ReturnApplicableProfile(ByRef SeaLevel As Double) As List(Of DamageProfile)
            Dim app As New List(Of DamageProfile)
            For Each g As DamageProfile In Profiles
                If g.Value < 0 Then app.Add(g)
            Next
            ' When Profiles is ordered by increasing Value, the backward scan picks the largest
            ' Value that SeaLevel exceeds; with another order it picks whichever qualifying
            ' profile sits last.
            If SeaLevel > 0 Then
                For index = Profiles.Count - 1 To 0 Step -1
                    If Profiles(index).Value > 0 AndAlso SeaLevel > Profiles(index).Value Then
                        app.Add(Profiles(index))
                        ' Returning here stops after one level-keyed profile, so at most one
                        ' positive-Value profile joins the negative-Value ones.
                        Return app
                    End If
                Next
            End If
            Return app
        End Function
        ''' <summary>
        ''' Same search as ReturnFromTag, but yields the zero-based position, or -1 for a null list,
        ''' an empty list or no match.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef L As List(Of DamageClassification), ByRef tag As String) As Integer
            If L Is Nothing Then Return -1
            If L.Count = 0 Then Return -1
            For i = 0 To L.Count - 1
                If L(i).TAG = tag Then Return i
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Creates eight classifications, one per material code from Rcp to CastIron, each with a
        ''' fresh tag, so each call advances TagCounter by eight. The defaults are written in unit
        ''' system 1. For any other system the whole list is converted once, from 1 to the project's
        ''' system, with rounding.
        ''' </summary>
        Public Shared Function GenerateStandardList(ByRef UNITS As ProjectInfoHelper.ProjectInfo2) As List(Of DamageClassification)
            Dim out As New List(Of DamageClassification)
            Dim pba As New DamageClassification(True)
            pba.SetDefaultRCP(UNITS)
            out.Add(pba)

            Dim pbb As New DamageClassification(True)
            pbb.SetDefaultBrick(UNITS)
            out.Add(pbb)

            Dim pbc As New DamageClassification(True)
            pbc.SetDefaultWSP(UNITS)
            out.Add(pbc)

            Dim pbd As New DamageClassification(True)
            pbd.SetDefaultCIP(UNITS)
            out.Add(pbd)

            Dim pbe As New DamageClassification(True)
            pbe.SetDefaultTCP(UNITS)
            out.Add(pbe)

            Dim pbf As New DamageClassification(True)
            pbf.SetDefaultVCP(UNITS)
            out.Add(pbf)

            Dim pbg As New DamageClassification(True)
            pbg.SetDefaultDIP(UNITS)
            out.Add(pbg)

            Dim pbh As New DamageClassification(True)
            pbh.SetCastIron(UNITS)
            out.Add(pbh)

            ' The conversion has to follow all the SetDefault calls. Converting earlier would
            ' leave the classifications built after it in unit system 1.
            If UNITS.UnitSystem <> 1 Then
                Dim U As New UnitConversions.UnitConversion
                Dim fromm As Integer = 1
                U = UnitConversions.DetermineUnitConvertor(fromm, UNITS.UnitSystem)
                ModifyUnits(out, U, True)
            End If
            Return out
        End Function
        ''' <summary>
        ''' Builds one default classification for code C and converts it the same way as
        ''' GenerateStandardList. The tag is drawn before the Select, so even NoType, which returns
        ''' Nothing, consumes a counter value. A non-negative code outside the listed cases, such as
        ''' 9, returns a classification with no profiles, no name and MAT_TYPE 0. A negative code
        ''' reaches the end of the function and returns Nothing, the default for a reference type.
        ''' </summary>
        Public Shared Function GenerateStandard(ByRef UNITS As ProjectInfoHelper.ProjectInfo2, ByRef C As Integer) As DamageClassification
            Dim app As New DamageClassification(True)
            Select Case C
                Case Rcp
                    app.SetDefaultRCP(UNITS)
                Case Brick
                    app.SetDefaultBrick(UNITS)
                Case Wsp
                    app.SetDefaultWSP(UNITS)
                Case Cip
                    app.SetDefaultCIP(UNITS)
                Case Tcp
                    app.SetDefaultTCP(UNITS)
                Case Vcp
                    app.SetDefaultVCP(UNITS)
                Case Dip
                    app.SetDefaultDIP(UNITS)
                Case CastIron
                    app.SetCastIron(UNITS)
                Case NoType
                    Return Nothing
            End Select

            If UNITS.UnitSystem <> 1 Then
                Dim U As New UnitConversions.UnitConversion
                Dim fromm As Integer = 1
                U = UnitConversions.DetermineUnitConvertor(fromm, UNITS.UnitSystem)
                app.ModifyUnits(U, True)
            End If
            If C >= 0 Then
                Return app
            End If
        End Function

        ''' <summary>
        ''' Brick default: one profile with three category sets, 0, 2 and 3, that use tensile strain
        ''' limits only. Each set's lower bound is the previous set's ValMax, read after its
        ''' SetValues call, so the sets have to be built in this order. The profile keeps
        ''' DamageProfile's default Value of 3, so ReturnApplicableProfile returns it only for a
        ''' SeaLevel above 3, or above the converted value after ModifyUnits.
        ''' </summary>
        Public Sub SetDefaultBrick(ByRef U As ProjectInfoHelper.ProjectInfo2)
            MAT_TYPE = Brick
            Name = "Brick (C.I.P.P. or CI Liner)"
            Profiles = New List(Of DamageProfile)

            Dim P1 As New DamageProfileSet
            P1.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P1.TensileStrainLimits.SetValues(0, 0.0003)
            P1.MyColor = System.Drawing.Color.Green
            P1.Category = 0

            Dim P2 As New DamageProfileSet
            P2.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            ' P2 starts where P1 ends: its lower bound is P1's ValMax, which here is 0.0003.
            P2.TensileStrainLimits.SetValues(P1.TensileStrainLimits.ValMax, 0.00015)
            P2.Category = 2
            P2.MyColor = System.Drawing.Color.Orange

            Dim P3 As New DamageProfileSet
            P3.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P3.TensileStrainLimits.SetValues(P2.TensileStrainLimits.ValMax, 0.0001)
            P3.Category = 3
            P3.MyColor = System.Drawing.Color.Red


            Dim profile As New DamageProfile
            profile.Categories.Add(P1)
            profile.Categories.Add(P2)
            profile.Categories.Add(P3)

            Profiles.Add(profile)

        End Sub
        ''' <summary>
        ''' Same three-set, tensile-only layout as the brick default, with upper limits 0.0002,
        ''' 0.00015 and 0.0001 for categories 0, 2 and 3.
        ''' </summary>
        Public Sub SetDefaultWSP(ByRef U As ProjectInfoHelper.ProjectInfo2)
            MAT_TYPE = Wsp
            Name = "Welded Steel Pipe"
            Profiles = New List(Of DamageProfile)

            Dim P1 As New DamageProfileSet
            P1.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P1.TensileStrainLimits.SetValues(0, 0.0002)
            P1.MyColor = System.Drawing.Color.Green
            P1.Category = 0

            Dim P2 As New DamageProfileSet
            P2.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P2.TensileStrainLimits.SetValues(P1.TensileStrainLimits.ValMax, 0.00015)
            P2.Category = 2
            P2.MyColor = System.Drawing.Color.Orange

            Dim P3 As New DamageProfileSet
            P3.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P3.TensileStrainLimits.SetValues(P2.TensileStrainLimits.ValMax, 0.0001)
            P3.Category = 3
            P3.MyColor = System.Drawing.Color.Red

            Dim profile As New DamageProfile
            profile.Categories.Add(P1)
            profile.Categories.Add(P2)
            profile.Categories.Add(P3)

            Profiles.Add(profile)

        End Sub
        ''' <summary>
        ''' Tensile-only like the brick default, with upper limits 0.00015, 0.00025 and 0.0002 for
        ''' categories 0, 2 and 3.
        ''' </summary>
        Public Sub SetDefaultCIP(ByRef U As ProjectInfoHelper.ProjectInfo2)
            MAT_TYPE = Cip
            Name = "Pre Cast Concrete"
            Profiles = New List(Of DamageProfile)

            Dim P1 As New DamageProfileSet
            P1.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P1.TensileStrainLimits.SetValues(0, 0.00015)
            P1.MyColor = System.Drawing.Color.Green
            P1.Category = 0

            Dim P2 As New DamageProfileSet
            P2.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P2.TensileStrainLimits.SetValues(P1.TensileStrainLimits.ValMax, 0.00025)
            P2.Category = 2
            P2.MyColor = System.Drawing.Color.Orange

            Dim P3 As New DamageProfileSet
            P3.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P3.TensileStrainLimits.SetValues(P2.TensileStrainLimits.ValMax, 0.0002)
            P3.Category = 3
            P3.MyColor = System.Drawing.Color.Red

            Dim profile As New DamageProfile
            profile.Categories.Add(P1)
            profile.Categories.Add(P2)
            profile.Categories.Add(P3)

            Profiles.Add(profile)

        End Sub
        ''' <summary>
        ''' Adds joint-rotation ranges beside the tensile ones. Each rotation limit is Math.Atan of
        ''' GeometryHelpers.ToRadians applied to the count 1, then 0.5, then 2, and the ranges chain
        ''' from the previous set's ValMax just as the tensile ones do.
        ''' </summary>
        Public Sub SetDefaultRCP(ByRef U As ProjectInfoHelper.ProjectInfo2)
            MAT_TYPE = Rcp
            Name = "Concrete Pipe w/ Gaskets"
            Profiles = New List(Of DamageProfile)

            Dim P1 As New DamageProfileSet
            P1.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P1.TensileStrainLimits.SetValues(0, 0.00015)
            P1.JointRotation = New AssessmentData.LimitRange(True, 3)
            ' Joint-rotation ranges are created only in the jointed defaults; the tensile-only
            ' defaults leave JointRotation as the inactive range from the field initializer.
            P1.JointRotation.SetValues(0, Math.Atan(GeometryHelpers.ToRadians(1)))
            P1.MyColor = System.Drawing.Color.Green
            P1.Category = 0


            Dim P2 As New DamageProfileSet
            P2.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P2.TensileStrainLimits.SetValues(P1.TensileStrainLimits.ValMax, 0.00025)
            P2.JointRotation = New AssessmentData.LimitRange(True, 3)
            P2.JointRotation.SetValues(P1.JointRotation.ValMax, Math.Atan(GeometryHelpers.ToRadians(0.5)))
            P2.Category = 2
            P2.MyColor = System.Drawing.Color.Orange


            Dim P3 As New DamageProfileSet
            P3.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P3.TensileStrainLimits.SetValues(P2.TensileStrainLimits.ValMax, 0.0002)
            P3.JointRotation = New AssessmentData.LimitRange(True, 3)
            P3.JointRotation.SetValues(P2.JointRotation.ValMax, Math.Atan(GeometryHelpers.ToRadians(2)))
            P3.Category = 3
            P3.MyColor = System.Drawing.Color.Red

            Dim profile As New DamageProfile
            profile.Categories.Add(P1)
            profile.Categories.Add(P2)
            profile.Categories.Add(P3)

            Profiles.Add(profile)

        End Sub
        ''' <summary>
        ''' Same limits as SetDefaultRCP; only MAT_TYPE and Name differ, so an edit to one default
        ''' does not carry over to the other.
        ''' </summary>
        Public Sub SetDefaultTCP(ByRef U As ProjectInfoHelper.ProjectInfo2)
            MAT_TYPE = Tcp
            Name = "Concrete Pipe w/ Concrete Joints"
            Profiles = New List(Of DamageProfile)

            Dim P1 As New DamageProfileSet
            P1.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P1.TensileStrainLimits.SetValues(0, 0.00015)
            P1.JointRotation = New AssessmentData.LimitRange(True, 3)
            P1.JointRotation.SetValues(0, Math.Atan(GeometryHelpers.ToRadians(1)))
            P1.MyColor = System.Drawing.Color.Green
            P1.Category = 0


            Dim P2 As New DamageProfileSet
            P2.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P2.TensileStrainLimits.SetValues(P1.TensileStrainLimits.ValMax, 0.00025)
            P2.JointRotation = New AssessmentData.LimitRange(True, 3)
            P2.JointRotation.SetValues(P1.JointRotation.ValMax, Math.Atan(GeometryHelpers.ToRadians(0.5)))
            P2.Category = 2
            P2.MyColor = System.Drawing.Color.Orange


            Dim P3 As New DamageProfileSet
            P3.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P3.TensileStrainLimits.SetValues(P2.TensileStrainLimits.ValMax, 0.0002)
            P3.JointRotation = New AssessmentData.LimitRange(True, 3)
            P3.JointRotation.SetValues(P2.JointRotation.ValMax, Math.Atan(GeometryHelpers.ToRadians(2)))
            P3.Category = 3
            P3.MyColor = System.Drawing.Color.Red

            Dim profile As New DamageProfile
            profile.Categories.Add(P1)
            profile.Categories.Add(P2)
            profile.Categories.Add(P3)

            Profiles.Add(profile)

        End Sub
        ''' <summary>
        ''' Same limits as SetDefaultRCP and SetDefaultTCP, under its own code and name.
        ''' </summary>
        Public Sub SetDefaultVCP(ByRef U As ProjectInfoHelper.ProjectInfo2)
            MAT_TYPE = Vcp
            Name = "Vitrified Clay (Pipe w/ Gaskets)"
            Profiles = New List(Of DamageProfile)

            Dim P1 As New DamageProfileSet
            P1.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P1.TensileStrainLimits.SetValues(0, 0.00015)
            P1.JointRotation = New AssessmentData.LimitRange(True, 3)
            P1.JointRotation.SetValues(0, Math.Atan(GeometryHelpers.ToRadians(1)))
            P1.MyColor = System.Drawing.Color.Green
            P1.Category = 0


            Dim P2 As New DamageProfileSet
            P2.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P2.TensileStrainLimits.SetValues(P1.TensileStrainLimits.ValMax, 0.00025)
            P2.JointRotation = New AssessmentData.LimitRange(True, 3)
            P2.JointRotation.SetValues(P1.JointRotation.ValMax, Math.Atan(GeometryHelpers.ToRadians(0.5)))
            P2.Category = 2
            P2.MyColor = System.Drawing.Color.Orange


            Dim P3 As New DamageProfileSet
            P3.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P3.TensileStrainLimits.SetValues(P2.TensileStrainLimits.ValMax, 0.0002)
            P3.JointRotation = New AssessmentData.LimitRange(True, 3)
            P3.JointRotation.SetValues(P2.JointRotation.ValMax, Math.Atan(GeometryHelpers.ToRadians(2)))
            P3.Category = 3
            P3.MyColor = System.Drawing.Color.Red

            Dim profile As New DamageProfile
            profile.Categories.Add(P1)
            profile.Categories.Add(P2)
            profile.Categories.Add(P3)

            Profiles.Add(profile)

        End Sub
        ''' <summary>
        ''' Jointed layout like SetDefaultRCP, but with the tensile limits of the welded steel
        ''' default (0.0002, 0.00015, 0.0001). The rotation counts are the same 1, 0.5 and 2.
        ''' </summary>
        Public Sub SetDefaultDIP(ByRef U As ProjectInfoHelper.ProjectInfo2)
            MAT_TYPE = Dip
            Name = "Ductile Iron Pipe w/ Push-On Bell Joint"
            Profiles = New List(Of DamageProfile)

            Dim P1 As New DamageProfileSet
            P1.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P1.TensileStrainLimits.SetValues(0, 0.0002)
            P1.JointRotation = New AssessmentData.LimitRange(True, 3)
            P1.JointRotation.SetValues(0, Math.Atan(GeometryHelpers.ToRadians(1)))
            P1.MyColor = System.Drawing.Color.Green
            P1.Category = 0


            Dim P2 As New DamageProfileSet
            P2.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P2.TensileStrainLimits.SetValues(P1.TensileStrainLimits.ValMax, 0.00015)
            P2.JointRotation = New AssessmentData.LimitRange(True, 3)
            P2.JointRotation.SetValues(P1.JointRotation.ValMax, Math.Atan(GeometryHelpers.ToRadians(0.5)))
            P2.Category = 2
            P2.MyColor = System.Drawing.Color.Orange


            Dim P3 As New DamageProfileSet
            P3.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P3.TensileStrainLimits.SetValues(P2.TensileStrainLimits.ValMax, 0.0001)
            P3.JointRotation = New AssessmentData.LimitRange(True, 3)
            P3.JointRotation.SetValues(P2.JointRotation.ValMax, Math.Atan(GeometryHelpers.ToRadians(2)))
            P3.Category = 3
            P3.MyColor = System.Drawing.Color.Red

            Dim profile As New DamageProfile
            profile.Categories.Add(P1)
            profile.Categories.Add(P2)
            profile.Categories.Add(P3)

            Profiles.Add(profile)

        End Sub
        ''' <summary>
        ''' Cast iron: one profile from SetCastIronBase that applies at every depth (a negative
        ''' depth is always applicable); its first joint-rotation limit is the 1 degree of the other
        ''' jointed pipes and its shear strain limit the tensile limit of 674 micro strain.
        ''' </summary>
        Public Sub SetCastIron(ByRef U As ProjectInfoHelper.ProjectInfo2)
            MAT_TYPE = CastIron
            Name = "Cast Iron"
            Profiles = New List(Of DamageProfile)
            ' With strainMax = 674/1000000, the shear tops of the three sets become 0.000674,
            ' 0.055942 and 0.007414.
            Profiles.Add(SetCastIronBase(-1, 674 / 1000000, 1, U))
        End Sub
        ''' <summary>
        ''' Builds the three-set profile. Tensile limits always come from the local EpMax of 674
        ''' microstrain, whatever strainMax is passed; strainMax feeds the shear ranges and jrotmax
        ''' feeds the rotation ranges. The tops of sets 2 and 3 are the base times 83 and times 11,
        ''' and each range starts at the previous set's top. Def becomes the profile's Value.
        ''' </summary>
        Private Function SetCastIronBase(ByVal Def As Double, ByRef strainMax As Double, ByRef jrotmax As Double, ByRef U As ProjectInfoHelper.ProjectInfo2) As DamageProfile
            Dim P1 As New DamageProfileSet
            Dim EpMax As Double = 674 'micro strain

            P1.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P1.TensileStrainLimits.SetValues(0, EpMax / 1000000)
            P1.JointRotation = New AssessmentData.LimitRange(True, 3)
            P1.JointRotation.SetValues(0, Math.Atan(GeometryHelpers.ToRadians(jrotmax)))
            P1.ShearLimits = New AssessmentData.LimitRange(True, 4)
            P1.ShearLimits.SetValues(0, strainMax)
            P1.MyColor = System.Drawing.Color.Green
            P1.Category = 0

            Dim P2 As New DamageProfileSet
            P2.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            ' Tensile tops: 674/1000000 = 0.000674, then 674*83/1000000 = 0.055942, then
            ' 674*11/1000000 = 0.007414.
            P2.TensileStrainLimits.SetValues(P1.TensileStrainLimits.ValMax, EpMax * 83 / 1000000)
            P2.JointRotation = New AssessmentData.LimitRange(True, 3)
            P2.JointRotation.SetValues(P1.JointRotation.ValMax, Math.Atan(GeometryHelpers.ToRadians(jrotmax * 83)))
            P2.ShearLimits = New AssessmentData.LimitRange(True, 4)
            ' The shear bounds are computed directly from strainMax rather than read from the
            ' previous set's ValMax, so they chain by value: strainMax, then strainMax*83, then
            ' strainMax*11.
            P2.ShearLimits.SetValues(strainMax, strainMax * 83)


            P2.Category = 2
            P2.MyColor = System.Drawing.Color.Orange


            Dim P3 As New DamageProfileSet
            P3.TensileStrainLimits = New AssessmentData.LimitRange(True, 5)
            P3.TensileStrainLimits.SetValues(P2.TensileStrainLimits.ValMax, EpMax * 11 / 1000000)
            P3.JointRotation = New AssessmentData.LimitRange(True, 3)
            P3.JointRotation.SetValues(P2.JointRotation.ValMax, Math.Atan(GeometryHelpers.ToRadians(jrotmax * 11)))

            P3.ShearLimits = New AssessmentData.LimitRange(True, 4)
            P3.ShearLimits.SetValues(strainMax * 83, strainMax * 11)
            P3.Category = 3
            P3.MyColor = System.Drawing.Color.Red

            Dim pr As New DamageProfile With {.Value = Def}
            pr.Categories.Add(P1)
            pr.Categories.Add(P2)
            pr.Categories.Add(P3)
            pr.Value = Def
            Select Case U.UnitSystem
                Case 1

            End Select

            Return pr
        End Function
        ''' <summary>
        ''' Writes the wrapper with its ID attribute, then the current TagCounter as Last_Tag, then
        ''' each classification with a 1-based ID. A null list still produces the wrapper and
        ''' Last_Tag. ReadXMLlist matches child names only, so GENNAME does not affect reading.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef L As List(Of DamageClassification), ByRef ListID As String, Optional ByRef GENNAME As String = "UtilityDamageClassificationList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ListID)

            w.WriteElementString("Last_Tag", TagCounter)

            Dim I As Integer = 0
            If Not L Is Nothing Then
                For Each item As DamageClassification In L
                    I += 1
                    item.WriteToXML(w, I)
                Next
            End If
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Replaces L with a new list, so the caller's variable, passed ByRef, receives the loaded
        ''' list and any earlier list is left as it was. TagCounter is reset to 0 and then set from
        ''' Last_Tag when that element is present; without it, the next tag issued is UDPPR1. Items
        ''' are created without tags and take theirs from the TAG element, so loading consumes no
        ''' counter values.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef R As XmlNodeList, ByRef L As List(Of DamageClassification))
            L = New List(Of DamageClassification)
            TagCounter = 0
            Dim ntmp As XmlNode
            For Each ntmp In R
                Select Case ntmp.LocalName
                    Case "Last_Tag"
                        ' Implicit conversion of the text to Integer; non-numeric text throws
                        ' here.
                        TagCounter = ntmp.InnerText
                    ' Only children named UtilityDamageClassification become items, which is the
                    ' default name WriteToXML writes.
                    Case "UtilityDamageClassification"
                        Dim app As New DamageClassification(False)
                        app.ReadXML(ntmp.ChildNodes)
                        L.Add(app)
                End Select
            Next

        End Sub

        ''' <summary>
        ''' Writes Name, TAG and MAT_TYPE, then each profile with a zero-based ID. WriteXMLlist
        ''' passes an Integer for ID, and it is converted implicitly to the String parameter.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "UtilityDamageClassification")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)
            w.WriteElementString("TAG", TAG)
            w.WriteElementString("MAT_TYPE", MAT_TYPE)


            Dim I As Integer = -1
            For Each item As DamageProfile In Profiles
                I += 1
                item.WriteToXML(w, I)
            Next
            w.WriteEndElement()


        End Sub
        ''' <summary>
        ''' Profiles is rebuilt from the UtilityDamageProfile children, so profiles present before
        ''' the call are discarded. Name, TAG and MAT_TYPE keep their old values when their elements
        ''' are absent.
        ''' </summary>
        Sub ReadXML(ByRef R As XmlNodeList)
            Profiles = New List(Of DamageProfile)
            Dim ntmp As XmlNode
            For Each ntmp In R
                Select Case ntmp.LocalName

                    Case "TAG"
                        TAG = ntmp.InnerText

                    Case "Name"
                        Name = ntmp.InnerText

                    Case "MAT_TYPE"
                        MAT_TYPE = ntmp.InnerText


                    Case "UtilityDamageProfile"
                        Dim app As New DamageProfile
                        app.ReadXML(ntmp.ChildNodes)
                        Profiles.Add(app)

                End Select
            Next
        End Sub
        ''' <summary>
        ''' Shared overload that converts each classification in place. A null list is ignored, and
        ''' the caller decides whether to round.
        ''' </summary>
        Public Shared Sub ModifyUnits(ByRef L As List(Of DamageClassification), ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            If L Is Nothing Then Exit Sub
            For Each g As DamageClassification In L
                g.ModifyUnits(U, DoRound)
            Next
        End Sub
        ''' <summary>
        ''' Converts this classification's profiles in place. Calling it twice converts twice, so it
        ''' should run once per change of unit system.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            For Each g As DamageProfile In Profiles
                g.ModifyUnits(U, DoRound)
            Next
        End Sub

        ''' <summary>
        ''' The copy keeps the same TAG rather than drawing a new one, so ReturnFromTag finds the
        ''' clone and the original alike. Profiles are copied through DamageProfile.Clone, so the
        ''' clone gets its own profile and set objects, and its limit ranges come from
        ''' LimitRange.Clone.
        ''' </summary>
        Function Clone() As DamageClassification
            Dim pr As New DamageClassification(False)
            pr.TAG = TAG
            pr.Name = Name
            pr.MAT_TYPE = MAT_TYPE
            For Each g As DamageProfile In Profiles
                pr.Profiles.Add(g.Clone)
            Next
            Return pr
        End Function

    End Class

    ''' <summary>
    ''' One level-keyed group of category sets. Value is the threshold that ReturnApplicableProfile
    ''' tests and is saved as BelowDepth. A negative Value marks a profile that is included at every
    ''' level; the default Value is 3.
    ''' </summary>
    Public Class DamageProfile
        Public Value As Double = 3
        Public TAG As String

        Public Categories As List(Of DamageProfileSet)

        ''' <summary>
        ''' Categories starts empty. The SetDefault methods add sets in the order 0, 2, 3;
        ''' ReturnMaxCategory does not depend on that order because it takes a maximum.
        ''' </summary>
        Public Sub New()
            Categories = New List(Of DamageProfileSet)

        End Sub
        ''' <summary>
        ''' Value is written under the name BelowDepth, which ReadXML reads back into Value. Sets
        ''' get zero-based IDs.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "UtilityDamageProfile")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("TAG", TAG)
            w.WriteElementString("BelowDepth", Value)
            Dim I As Integer = -1
            For Each item As DamageProfileSet In Categories
                I += 1
                item.WriteToXML(w, I)
            Next
            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Categories is rebuilt from scratch, so sets already present are discarded. Elements with
        ''' unrecognised names are ignored.
        ''' </summary>
        Sub ReadXML(ByRef R As XmlNodeList)
            Categories = New List(Of DamageProfileSet)
            Dim ntmp As XmlNode
            For Each ntmp In R

                Select Case ntmp.LocalName
                    Case "TAG"
                        TAG = ntmp.InnerText
                    Case "BelowDepth"
                        ' Implicit conversion of the text to Double; non-numeric text throws here.
                        Value = ntmp.InnerText
                    Case "PressureProfile"
                        Dim app As New DamageProfileSet
                        app.ReadXML(ntmp.ChildNodes)
                        Categories.Add(app)

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Only a positive Value is scaled by U.D and, when asked, rounded to U.i decimals. A
        ''' negative marker such as -1, or a zero Value, passes through unchanged. Example: Value 3
        ''' with U.D 0.5 and U.i 2 becomes 1.5. The sets are converted whatever the Value is.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)

            If Value > 0 Then

                Value *= U.D
                If DoRound Then Value = Math.Round(Value, U.i)

            End If
            For Each g As DamageProfileSet In Categories
                g.ModifyUnits(U, DoRound)
            Next

        End Sub
        ''' <summary>
        ''' Asks each set for its category and returns the largest. The result starts from 0, so an
        ''' empty Categories gives 0. Every argument goes unchanged to every set.
        ''' </summary>
        Public Function ReturnMaxCategory(ByRef TensileStrain As Double, ByRef CompressiveStrain As Double, ByRef AxialStrainPerLength As Double, ByRef SettlementPercent As Double, ByRef horizontalstrain As Double, ByRef RotatePercent As Double, Optional PercentOfPipe As Double = 100) As Double

            Dim maxcat As Double = 0
            For Each g As DamageProfileSet In Categories
                Dim catcurr As Double = g.ReturnMaxCategory(TensileStrain, CompressiveStrain, AxialStrainPerLength, SettlementPercent, horizontalstrain, RotatePercent, PercentOfPipe)
                maxcat = Math.Max(maxcat, catcurr)
            Next
            Return maxcat
        End Function
        ''' <summary>
        ''' The copy keeps Value and TAG and clones each set, so the new profile does not share set
        ''' objects with this one.
        ''' </summary>
        Function Clone() As DamageProfile
            Dim pr As New DamageProfile
            pr.Value = Value
            pr.TAG = TAG
            For Each g As DamageProfileSet In Categories
                pr.Categories.Add(g.Clone)
            Next
            Return pr
        End Function

    End Class

    ''' <summary>
    ''' One damage category with up to six limit ranges. Every range starts inactive, and the
    ''' SetDefault methods activate a range by replacing it with a new LimitRange. An inactive range
    ''' contributes 3 in ReturnCatSimple.
    ''' </summary>
    Public Class DamageProfileSet
        Public Category As Integer
        Public Description As String
        Public MyColor As System.Drawing.Color = Color.Green
        ''' <summary>
        ''' PercentMin, PercentMax and Description are written, read and cloned here, but they do
        ''' not enter ReturnMaxCategory.
        ''' </summary>
        Public PercentMin As Double
        Public PercentMax As Double
        Public TensileStrainLimits As AssessmentData.LimitRange = New AssessmentData.LimitRange() With {.IsActive = False}
        Public CompressiveStrainLimits As AssessmentData.LimitRange = New AssessmentData.LimitRange() With {.IsActive = False}
        ''' <summary>
        ''' ShearLimits is stored under the XML name AxialStrainPerLength and is compared with the
        ''' AxialStrainPerLength argument in ReturnMaxCategory.
        ''' </summary>
        Public ShearLimits As AssessmentData.LimitRange = New AssessmentData.LimitRange() With {.IsActive = False}
        Public JointRotation As AssessmentData.LimitRange = New AssessmentData.LimitRange() With {.IsActive = False}
        Public SettlementLimits As AssessmentData.LimitRange = New AssessmentData.LimitRange() With {.IsActive = False}
        Public HorizontalDisplacement As AssessmentData.LimitRange = New AssessmentData.LimitRange() With {.IsActive = False}
        ''' <summary>
        ''' Writes the scalar fields, then each range through LimitRange.WriteToXML under the
        ''' element name that ReadXML matches. The skipped middle argument takes LimitRange's
        ''' default.
        ''' </summary>
        Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "UtilityDamageProfileSet")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("CAT", Category)
            w.WriteElementString("Description", Description)
            ' Color is stored as its ToArgb integer, and ReadXML restores it with Color.FromArgb,
            ' so the alpha channel survives.
            w.WriteElementString("Color", MyColor.ToArgb)
            w.WriteElementString("PercentMin", PercentMin)
            w.WriteElementString("PercentMax", PercentMax)

            TensileStrainLimits.WriteToXML(w, , "TensileStrainLimits")
            CompressiveStrainLimits.WriteToXML(w, , "CompressiveStrainLimits")
            ShearLimits.WriteToXML(w, , "AxialStrainPerLength")
            JointRotation.WriteToXML(w, , "JointRotation")
            SettlementLimits.WriteToXML(w, , "Settlement")
            HorizontalDisplacement.WriteToXML(w, , "HorizontalDisplacement")

            w.WriteEndElement()


        End Sub
        ''' <summary>
        ''' Unlike DamageProfile.ReadXML, nothing is reset first. Each range is filled in place by
        ''' its own ReadXML, so a range whose element is missing keeps its previous state, which is
        ''' inactive for a new set.
        ''' </summary>
        Sub ReadXML(ByRef R As XmlNodeList)
            Dim ntmp As XmlNode
            For Each ntmp In R
                Select Case ntmp.LocalName
                    Case "CAT"
                        Category = ntmp.InnerText
                    Case "Description"
                        Description = ntmp.InnerText
                    Case "Color"
                        Dim i As Integer = ntmp.InnerText
                        MyColor = Color.FromArgb(i)
                    Case "PercentMin"
                        PercentMin = ntmp.InnerText
                    Case "PercentMax"
                        PercentMax = ntmp.InnerText

                    Case "TensileStrainLimits"
                        TensileStrainLimits.ReadXML(ntmp.ChildNodes)
                    Case "CompressiveStrainLimits"
                        CompressiveStrainLimits.ReadXML(ntmp.ChildNodes)
                    Case "AxialStrainPerLength"
                        ShearLimits.ReadXML(ntmp.ChildNodes)
                    Case "JointRotation"
                        JointRotation.ReadXML(ntmp.ChildNodes)
                    Case "Settlement"
                        SettlementLimits.ReadXML(ntmp.ChildNodes)


                    Case "HorizontalDisplacement"
                        HorizontalDisplacement.ReadXML(ntmp.ChildNodes)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Scales the shear, horizontal displacement and settlement ranges by U.D through
        ''' MultiplyVals, passing True and one more decimal place than U.i. The tensile, compressive
        ''' and joint-rotation ranges are left as they are.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)


            ShearLimits.MultiplyVals(U.D, True, U.i + 1)
            HorizontalDisplacement.MultiplyVals(U.D, True, U.i + 1)
            SettlementLimits.MultiplyVals(U.D, True, U.i + 1)

        End Sub
        ''' <summary>
        ''' Checks each parameter against its own range and returns the largest result. A
        ''' PercentOfPipe of 88 or more, or a negative one, uses the limits unscaled; a value from 0
        ''' up to 88 scales the limits by PercentOfPipe/88. Example: 44 gives a factor of 0.5, so a
        ''' ValMax of 0.0002 is treated as 0.0001 in the exceedance test. The default of 100 takes
        ''' the unscaled path.
        ''' </summary>
        Public Function ReturnMaxCategory(ByRef TensileStrain As Double, ByRef CompressiveStrain As Double, ByRef AxialStrainPerLength As Double, ByRef SettlementPercent As Double, ByRef horizontalstrain As Double, ByRef RotatePercent As Double, Optional ByRef PercentOfPipe As Double = 100) As Double

            ' Every outcome of ReturnCatSimple other than an exceedance is at least 3. So maxcat
            ' falls below 3 only when all six ranges are active and exceeded and Category itself
            ' is below 3.
            Dim maxcat As Double = 0
            If PercentOfPipe >= 88 Or PercentOfPipe < 0 Then

                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.TensileStrainLimits, TensileStrain))
                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.CompressiveStrainLimits, CompressiveStrain))
                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.ShearLimits, AxialStrainPerLength))
                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.JointRotation, RotatePercent))
                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.SettlementLimits, SettlementPercent))
                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.HorizontalDisplacement, horizontalstrain))
            Else
                ' A PercentOfPipe of 0 gives a factor of 0, so any positive parameter exceeds
                ' ValMax * 0 and returns the set's Category.
                Dim FactorPercentOfPipe As Double = PercentOfPipe / 88

                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.TensileStrainLimits, TensileStrain, FactorPercentOfPipe))
                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.CompressiveStrainLimits, CompressiveStrain, FactorPercentOfPipe))
                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.ShearLimits, AxialStrainPerLength, FactorPercentOfPipe))
                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.JointRotation, RotatePercent, FactorPercentOfPipe))
                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.SettlementLimits, SettlementPercent, FactorPercentOfPipe))
                maxcat = Math.Max(maxcat, ReturnCatSimple(Me.HorizontalDisplacement, horizontalstrain, FactorPercentOfPipe))
            End If
            Return maxcat
        End Function
        ''' <summary>
        ''' Traced outcomes: an inactive range gives 3, and a PARAM above ValMax gives the set's
        ''' Category. A PARAM that IsWithinLimits rejects without being above ValMax ends at the
        ''' final Return 3. A PARAM within the range gives the larger of 3 and
        ''' ReturnRatioWithin(PARAM) + Category - 1. Example: Category 3 with a ratio of 0.5 gives
        ''' max(3, 2.5) = 3. The result exceeds 3 only when the ratio plus Category - 1 does.
        ''' </summary>
        Public Function ReturnCatSimple(ByRef LIM As AssessmentData.LimitRange, ByRef PARAM As Double) As Double
            If LIM.IsActive Then
                Dim out As Double = 3

                If PARAM > LIM.ValMax Then
                    Return Category
                ElseIf Not LIM.IsWithinLimits(PARAM) Then
                Else
                    out = Math.Max(out, LIM.ReturnRatioWithin(PARAM) + (Category - 1))
                    Return out
                End If
            End If
            Return 3
        End Function
        ''' <summary>
        ''' Same trace with the limits scaled: the exceedance test uses ValMax * Factor_DmgLimit,
        ''' and the factor is passed on to IsWithinLimits and ReturnRatioWithin. Example: with
        ''' factor 0.5 and ValMax 0.0002, a PARAM of 0.00015 already returns Category.
        ''' </summary>
        Public Function ReturnCatSimple(ByRef LIM As AssessmentData.LimitRange, ByRef PARAM As Double, ByRef Factor_DmgLimit As Double) As Double
            If LIM.IsActive Then
                Dim out As Double = 3

                If PARAM > LIM.ValMax * Factor_DmgLimit Then
                    Return Category
                ElseIf Not LIM.IsWithinLimits(PARAM, Factor_DmgLimit) Then
                Else
                    out = Math.Max(out, LIM.ReturnRatioWithin(PARAM, Factor_DmgLimit) + (Category - 1))
                    Return out
                End If
            End If
            Return 3
        End Function
        ''' <summary>
        ''' Copies every field in one initializer. Each range object comes from its own
        ''' LimitRange.Clone, so the ranges are not assigned across by reference.
        ''' </summary>
        Function Clone() As DamageProfileSet
            Return New DamageProfileSet With {.Category = Category, .Description = Description, .MyColor = MyColor, .PercentMax = PercentMax, .PercentMin = PercentMin, .TensileStrainLimits = TensileStrainLimits.Clone, .CompressiveStrainLimits = CompressiveStrainLimits.Clone, .ShearLimits = ShearLimits.Clone, .JointRotation = JointRotation.Clone, .SettlementLimits = SettlementLimits.Clone, .HorizontalDisplacement = HorizontalDisplacement.Clone}
        End Function

        ''' <summary>
        ''' Raises each range's ValMax by PercentOfAcc times Acc's matching ValMax. The exception is
        ''' CompressiveStrainLimits, whose ValMax is multiplied by PercentOfAcc instead. Example
        ''' with the default 0.5: a tensile ValMax of 0.0002 and Acc's 0.0001 give 0.00025. Only
        ''' ValMax changes, not lower bounds, and Acc is only read.
        ''' </summary>
        Sub IncreasePercentOfOtherSet(ByRef Acc As DamageProfileSet, Optional ByRef PercentOfAcc As Double = 0.5)
            Me.TensileStrainLimits.ValMax += Acc.TensileStrainLimits.ValMax * PercentOfAcc
            Me.CompressiveStrainLimits.ValMax *= PercentOfAcc
            Me.ShearLimits.ValMax += Acc.ShearLimits.ValMax * PercentOfAcc
            Me.JointRotation.ValMax += Acc.JointRotation.ValMax * PercentOfAcc
            Me.SettlementLimits.ValMax += Acc.SettlementLimits.ValMax * PercentOfAcc
            Me.HorizontalDisplacement.ValMax += Acc.HorizontalDisplacement.ValMax * PercentOfAcc
        End Sub


    End Class

    ''' <summary>
    ''' Cost model for a group of utility types. SizeCosts is looked up at a size, ExcavationCost at
    ''' an excavation value, and VALS at a damage value; ReturnReplacementCost combines all three.
    ''' MatTypes and UtilityTypes decide which models ReturnApplicableProfileList picks.
    ''' </summary>
    Public Class DamageCost

        Public NAME As String
        Public TAG As String

        Public ReplacementCostPerUnitL As Double
        Public SizeCosts As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)
        ''' <summary>
        ''' Field defaults for a new instance; among the SetDefault methods, only the gas-line
        ''' default overwrites MobilizationCostPerIncident and RepairDelayDays. These fields,
        ''' together with DisruptionCostMult and DisruptionCost, are saved, loaded and cloned here
        ''' but are not read by ReturnReplacementCost.
        ''' </summary>
        Public MinDamageCategoryForRepair As Double = 7.1
        Public MobilizationCostPerIncident As Double = 7882
        Public DisruptionCostMult As Double = 127
        Public DisruptionCost As Double
        Public RepairDelayDays As Double = 4
        Public ExcavationCost As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)
        Public VALS As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)
        ''' <summary>
        ''' An empty MatTypes matches every material in ReturnApplicableProfileList, whereas
        ''' UtilityTypes must contain the requested type.
        ''' </summary>
        Public MatTypes As List(Of Integer) = New List(Of Integer)
        Public UtilityTypes As List(Of Integer) = New List(Of Integer)
        Public Const Gas As Integer = 0
        Public Const Electric As Integer = 1
        Public Const Sewer As Integer = 2
        Public Const Water As Integer = 3
        Public Const Telecom As Integer = 4
        Public Const Storm As Integer = 5
        Public Const Other As Integer = 6
        ''' <summary>
        ''' Tag counter for this class, separate from DamageClassification.TagCounter and shared by
        ''' all instances.
        ''' </summary>
        Public Shared LastTagNumber As Integer = 0

        ''' <summary>
        ''' Pass False for loaded or cloned copies, so that no counter value is consumed.
        ''' </summary>
        Public Sub New(ByVal SetTag As Boolean)
            If SetTag Then
                TAG = GetNextTag()
            End If
        End Sub

        ''' <summary>
        ''' Pre-increments, so the first tag after the counter is at 0 is UTILCOST1.
        ''' </summary>
        Public Shared Function GetNextTag() As String
            LastTagNumber += 1
            Return "UTILCOST" & LastTagNumber



        End Function
        ''' <summary>
        ''' Returns the first model whose TAG equals tag, or Nothing for a null list, an empty list
        ''' or no match.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef L As List(Of DamageCost), ByRef tag As String) As DamageCost
            If L Is Nothing Then Return Nothing
            If L.Count = 0 Then Return Nothing
            For Each g As DamageCost In L
                If g.TAG = tag Then Return g
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Zero-based position kept by a manual counter, or -1 when the list is null or empty or no
        ''' model matches.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef L As List(Of DamageCost), ByRef tag As String) As Integer
            If L Is Nothing Then Return -1
            If L.Count = 0 Then Return -1
            Dim ind As Integer = -1
            For Each g As DamageCost In L
                ind += 1
                If g.TAG = tag Then Return ind
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Field-by-field copy that keeps the same TAG. The point lists are rebuilt from new
        ''' DataPoint objects, and the two integer lists are new lists holding the same values, so
        ''' editing the copy's curves or type lists leaves the original's alone.
        ''' </summary>
        Function Clone() As DamageCost
            Dim app As New DamageCost(False)
            app.NAME = Me.NAME
            app.TAG = Me.TAG
            app.ReplacementCostPerUnitL = Me.ReplacementCostPerUnitL
            app.MinDamageCategoryForRepair = Me.MinDamageCategoryForRepair

            app.MobilizationCostPerIncident = Me.MobilizationCostPerIncident

            app.DisruptionCostMult = Me.DisruptionCostMult
            app.DisruptionCost = Me.DisruptionCost
            app.RepairDelayDays = Me.RepairDelayDays
            app.SizeCosts = CloneDpointList(Me.SizeCosts)
            app.ExcavationCost = CloneDpointList(Me.ExcavationCost)
            app.VALS = CloneDpointList(Me.VALS)
            app.MatTypes.AddRange(Me.MatTypes)
            app.UtilityTypes.AddRange(Me.UtilityTypes)
            Return app

        End Function
        ''' <summary>
        ''' Returns Nothing for a null list. Otherwise it returns a new list of new points on which
        ''' only X and Y are set, copied from the source points.
        ''' </summary>
        Public Function CloneDpointList(ByRef L As List(Of GraphDrawing2.DataPoint)) As List(Of GraphDrawing2.DataPoint)
            If L Is Nothing Then Return Nothing
            Dim app As New List(Of GraphDrawing2.DataPoint)
            For Each gf As GraphDrawing2.DataPoint In L

                app.Add(New GraphDrawing2.DataPoint With {.X = gf.X, .Y = gf.Y})

            Next
            Return app
        End Function
        ''' <summary>
        ''' Resets VALS to five fixed points, stored in the order given.
        ''' ReturnDamagePercentAtCategory and ReturnReplacementCost read this curve through
        ''' Find_VALatX, with the damage value as X.
        ''' </summary>
        Public Sub SetDefaultReplacementProf()
            VALS.Clear()
            VALS.Add(New GraphDrawing2.DataPoint With {.X = 0, .Y = 0})
            VALS.Add(New GraphDrawing2.DataPoint With {.X = 0.1, .Y = 0.9})
            VALS.Add(New GraphDrawing2.DataPoint With {.X = 11, .Y = 0.3})
            VALS.Add(New GraphDrawing2.DataPoint With {.X = 0.7, .Y = 0.1})
            VALS.Add(New GraphDrawing2.DataPoint With {.X = 88, .Y = 0.15})
        End Sub
        ''' <summary>
        ''' Returns the VALS value at cat when Find_VALatX reports success; otherwise returns 0.
        ''' </summary>
        Function ReturnDamagePercentAtCategory(ByRef cat As Double) As Double

            Dim val As Double
            If GeometryHelpers.Find_VALatX(VALS, cat, val, 0) Then Return val
            Return 0

        End Function

        ''' <summary>
        ''' Builds four models in the order gas, water, sewer and cable, each with a fresh tag, so
        ''' each call advances LastTagNumber by four. Each default converts its own units.
        ''' </summary>
        Public Shared Function GenerateDefaultList(ByRef UNITS As ProjectInfoHelper.ProjectInfo2) As List(Of DamageCost)
            Dim out As New List(Of DamageCost)
            Dim g As New DamageCost(True)
            g.SetDefaultGasLine(UNITS)
            out.Add(g)

            Dim h As New DamageCost(True)
            h.SetDefaultWaterLine(UNITS)
            out.Add(h)

            Dim i As New DamageCost(True)
            i.SetDefaultSewerLine(UNITS)
            out.Add(i)

            Dim J As New DamageCost(True)
            J.SetDefaultElectricTeleLine(UNITS)
            out.Add(J)

            Return out
        End Function
        ''' <summary>
        ''' Sets the sewer cost figures, the common replacement and excavation curves and the sewer
        ''' size curve. It then converts from unit system 1 if the project uses another system; the
        ''' conversion comes last so that it acts on every curve just set. MatTypes is emptied so
        ''' the model matches any material, and UtilityTypes holds the single code 3.
        ''' </summary>
        Public Sub SetDefaultSewerLine(ByRef U As ProjectInfoHelper.ProjectInfo2)
            NAME = "Below Gravity Sewer Line"
            ReplacementCostPerUnitL = 2.37
            DisruptionCost = 0.85

            SetDefaultReplacementProf()
            SetExcavationCost(U)
            SetSizeCostProfsSewer(U)
            MatTypes.Clear()
            UtilityTypes.Clear()
            UtilityTypes.Add(3)

            If U.UnitSystem <> 1 Then
                Dim UC As New UnitConversions.UnitConversion
                Dim i As Integer = 1
                UC = UnitConversions.DetermineUnitConvertor(i, U.UnitSystem)

                ModifyUnits(UC, True)
            End If
        End Sub
        ''' <summary>
        ''' As for the sewer model, but with the water size curve and UtilityTypes holding 2.
        ''' MatTypes is not cleared here, so it is empty on a fresh instance, but a reused instance
        ''' keeps its material list.
        ''' </summary>
        Public Sub SetDefaultWaterLine(ByRef U As ProjectInfoHelper.ProjectInfo2)

            NAME = "Buried Water Line"
            ReplacementCostPerUnitL = 0.87
            DisruptionCost = 0.85

            SetDefaultReplacementProf()
            SetExcavationCost(U)
            SetSizeCostProfsWaterLine(U)
            UtilityTypes.Clear()
            UtilityTypes.Add(2)

            If U.UnitSystem <> 1 Then
                Dim UC As New UnitConversions.UnitConversion
                Dim i As Integer = 1
                UC = UnitConversions.DetermineUnitConvertor(i, U.UnitSystem)

                ModifyUnits(UC, True)
            End If
        End Sub
        ''' <summary>
        ''' SizeCosts is cleared, so ReturnReplacementCost uses ReplacementCostPerUnitL whenever the
        ''' size lookup fails. UtilityTypes holds 5 and 4.
        ''' </summary>
        Public Sub SetDefaultElectricTeleLine(ByRef U As ProjectInfoHelper.ProjectInfo2)
            NAME = "Telecommunication or Electric Power Cable"
            ReplacementCostPerUnitL = 4.21
            DisruptionCost = 127

            SetDefaultReplacementProf()
            SetExcavationCost(U)
            SizeCosts.Clear()
            UtilityTypes.Clear()
            UtilityTypes.Add(5)
            UtilityTypes.Add(4)

            If U.UnitSystem <> 1 Then
                Dim UC As New UnitConversions.UnitConversion
                Dim i As Integer = 1
                UC = UnitConversions.DetermineUnitConvertor(i, U.UnitSystem)

                ModifyUnits(UC, True)
            End If
        End Sub

        ''' <summary>
        ''' Gas model: SizeCosts is left as it was, which is empty on a new instance.
        ''' RepairDelayDays and MobilizationCostPerIncident are also set here. UtilityTypes holds 1.
        ''' </summary>
        Public Sub SetDefaultGasLine(ByRef U As ProjectInfoHelper.ProjectInfo2)
            NAME = "Gas Line"
            ReplacementCostPerUnitL = 2.37
            DisruptionCost = 0.87
            RepairDelayDays = 3.09

            SetDefaultReplacementProf()
            SetExcavationCost(U)

            MatTypes.Clear()
            UtilityTypes.Clear()
            UtilityTypes.Add(1)
            MobilizationCostPerIncident = 1827

            If U.UnitSystem <> 1 Then
                Dim UC As New UnitConversions.UnitConversion
                Dim i As Integer = 1
                UC = UnitConversions.DetermineUnitConvertor(i, U.UnitSystem)

                ModifyUnits(UC, True)
            End If
        End Sub
        ''' <summary>
        ''' Replaces SizeCosts with eleven fixed points. Their X values are scaled by ModifyUnits
        ''' when the project is not in unit system 1.
        ''' </summary>
        Public Sub SetSizeCostProfsWaterLine(ByRef U As ProjectInfoHelper.ProjectInfo2)
            SizeCosts.Clear()
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 0, .Y = 1.95})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 0.15, .Y = 1.95})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 0.9, .Y = 1.15})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 9.3, .Y = 3.972})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 0.85, .Y = 2.98})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 10.0, .Y = 3.17})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 8.5, .Y = 7.12})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 6.5, .Y = 9.9})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 17.8, .Y = 21.8})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 34.6, .Y = 36.8})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 70.0, .Y = 4.43})
        End Sub
        ''' <summary>
        ''' Replaces ExcavationCost with five fixed points; all four default models get this same
        ''' curve.
        ''' </summary>
        Public Sub SetExcavationCost(ByRef U As ProjectInfoHelper.ProjectInfo2)

            ExcavationCost.Clear()
            ExcavationCost.Add(New GraphDrawing2.DataPoint With {.X = 0, .Y = 0.85})
            ExcavationCost.Add(New GraphDrawing2.DataPoint With {.X = 0.15, .Y = 0.96})
            ExcavationCost.Add(New GraphDrawing2.DataPoint With {.X = 9.3, .Y = 0.97})
            ExcavationCost.Add(New GraphDrawing2.DataPoint With {.X = 0.85, .Y = 1.95})
            ExcavationCost.Add(New GraphDrawing2.DataPoint With {.X = 0.97, .Y = 0.87})

        End Sub
        ''' <summary>
        ''' Replaces SizeCosts with twelve fixed points for the sewer model; ModifyUnits scales
        ''' their X values as it does for water.
        ''' </summary>
        Public Sub SetSizeCostProfsSewer(ByRef U As ProjectInfoHelper.ProjectInfo2)
            SizeCosts.Clear()
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 0, .Y = 3.16})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 0.9, .Y = 3.16})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 9.3, .Y = 3.59})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 0.85, .Y = 3.09})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 10, .Y = 2.711})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 8.5, .Y = 88})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 6.5, .Y = 32.59})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 17.8, .Y = 6.19})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 34.6, .Y = 4.43})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 70.0, .Y = 32.6})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 0.12, .Y = 32.61})
            SizeCosts.Add(New GraphDrawing2.DataPoint With {.X = 8.65, .Y = 16.1})
        End Sub
        ''' <summary>
        ''' Converts in place. ReplacementCostPerUnitL is multiplied by 0.1/Utemp.L and, when
        ''' DoRound is set, rounded to 2 decimals. The X values of ExcavationCost and SizeCosts are
        ''' multiplied by Utemp.L and always rounded to 3 decimals. Example: 2.37 with L = 0.5 gives
        ''' 2.37 * 0.2 = 0.474, which rounds to 0.47. VALS and all Y values are left unchanged, and
        ''' running this twice converts twice.
        ''' </summary>
        Public Sub ModifyUnits(ByRef Utemp As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            ReplacementCostPerUnitL *= (0.1 / Utemp.L)
            If DoRound Then ReplacementCostPerUnitL = Math.Round(ReplacementCostPerUnitL, 2)

            MultiplyX(ExcavationCost, Utemp)
            MultiplyX(SizeCosts, Utemp)

        End Sub

        ''' <summary>
        ''' Each point is changed in place and X is rounded to 3 decimals every time, so a small X
        ''' such as 0.0004 becomes 0.
        ''' </summary>
        Public Sub MultiplyX(ByRef L As List(Of GraphDrawing2.DataPoint), ByRef U As UnitConversions.UnitConversion)
            For Each g As GraphDrawing2.DataPoint In L
                g.X *= U.L
                g.X = Math.Round(g.X, 3)
            Next
        End Sub
        ''' <summary>
        ''' Multiplies each Y by D in place, without rounding.
        ''' </summary>
        Public Sub MultiplyY(ByRef L As List(Of GraphDrawing2.DataPoint), ByRef D As Double)
            For Each g As GraphDrawing2.DataPoint In L
                g.Y *= D
            Next
        End Sub

        ''' <summary>
        ''' Saves LastTagNumber as Last_Tag, then each model with a zero-based ID. A null entry is
        ''' skipped but still uses up its index, so the IDs can have gaps.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As XmlWriter, ByRef L As List(Of DamageCost), ByRef ListID As String, Optional ByRef GENNAME As String = "UtilityDamageCostList")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ListID)
            w.WriteElementString("Last_Tag", LastTagNumber)
            Dim i As Integer = -1
            If Not L Is Nothing Then
                For Each g As DamageCost In L
                    i += 1
                    If g Is Nothing Then Continue For
                    g.WriteToXML(w, i)
                Next
            End If
            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' L is replaced by a new list. LastTagNumber changes only when a Last_Tag element is
        ''' present; unlike the classification reader, it is not reset to 0 first. Models are
        ''' created without tags and read theirs from the TAG element.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef R As XmlNodeList, ByRef L As List(Of DamageCost))
            L = New List(Of DamageCost)


            For Each ntmp As XmlNode In R
                Select Case ntmp.LocalName
                    Case "Last_Tag"
                        ' Implicit conversion of the text to Integer; non-numeric text throws
                        ' here.
                        LastTagNumber = ntmp.InnerText
                    Case "UtilityDamageCost"
                        Dim app As New DamageCost(False)
                        app.ReadXML(ntmp.ChildNodes)
                        L.Add(app)
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Writes every field that ReadXML recognises, under the same element names. The point
        ''' lists and integer lists go through XmlStore.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "UtilityDamageCost")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("NAME", NAME)
            w.WriteElementString("TAG", TAG)

            w.WriteElementString("ReplacementCostPerUnitL", ReplacementCostPerUnitL)

            w.WriteElementString("MinDamageCategoryForRepair", MinDamageCategoryForRepair)

            w.WriteElementString("MobilizationCostPerIncident", MobilizationCostPerIncident)

            w.WriteElementString("DisruptionCostMult", DisruptionCostMult)
            w.WriteElementString("DisruptionCost", DisruptionCost)
            w.WriteElementString("RepairDelayDays", RepairDelayDays)

            XmlStore.WriteDpointListToXML(w, Me.SizeCosts, "SizeCosts")
            XmlStore.WriteDpointListToXML(w, Me.ExcavationCost, "ExcavationCosts")

            XmlStore.WriteDpointListToXML(w, Me.VALS, "ReplacementProfile")

            XmlStore.WriteIntegerListToXML(w, "MaterialTypes", Me.MatTypes)
            XmlStore.WriteIntegerListToXML(w, "UtilityTypes", Me.UtilityTypes)

            w.WriteEndElement()


        End Sub
        ''' <summary>
        ''' A field is assigned only when its element is present, so a missing element leaves the
        ''' constructor default, for example RepairDelayDays 4. The lists are handed to the XmlStore
        ''' readers as they are, and those readers decide whether existing entries are kept.
        ''' </summary>
        Public Sub ReadXML(ByRef R As XmlNodeList)

            For Each ntmp As XmlNode In R
                Select Case ntmp.LocalName

                    Case "TAG"
                        TAG = ntmp.InnerText
                    Case "NAME"
                        NAME = ntmp.InnerText
                    Case "ReplacementCostPerUnitL"
                        ReplacementCostPerUnitL = ntmp.InnerText
                    Case "MinDamageCategoryForRepair"
                        MinDamageCategoryForRepair = ntmp.InnerText
                    Case "MobilizationCostPerIncident"
                        MobilizationCostPerIncident = ntmp.InnerText
                    Case "DisruptionCostMult"
                        DisruptionCostMult = ntmp.InnerText
                    Case "DisruptionCost"
                        DisruptionCost = ntmp.InnerText
                    Case "RepairDelayDays"
                        RepairDelayDays = ntmp.InnerText
                    Case "SizeCosts"
                        XmlStore.ReadDpointListFromXML(ntmp, Me.SizeCosts)
                    Case "ExcavationCosts"
                        XmlStore.ReadDpointListFromXML(ntmp, Me.ExcavationCost)
                    Case "ReplacementProfile"
                        XmlStore.ReadDpointListFromXML(ntmp, Me.VALS)
                    Case "MaterialTypes"
                        XmlStore.ReadIntegerListFromXML(ntmp, Me.MatTypes)

                    Case "UtilityTypes"
                        XmlStore.ReadIntegerListFromXML(ntmp, Me.UtilityTypes)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Returns 0 at once when fdamageFactor is zero or less. Otherwise the per-length cost is
        ''' the SizeCosts value at d, or ReplacementCostPerUnitL if that lookup fails. The
        ''' excavation cost is added, and the sum is scaled by the VALS fraction at fdamageFactor,
        ''' or set to 0 if VALS gives no value there. Example: a size cost of 2.37, an excavation
        ''' cost of 0.85 and a fraction of 0.9 give (2.37 + 0.85) * 0.9 = 2.898.
        ''' </summary>
        Public Function ReturnReplacementCost(ByRef d As Double, ByRef Excav As Double, ByRef fdamageFactor As Double) As Double
            If fdamageFactor <= 0 Then Return 0
            Dim repC As Double
            If Not GeometryHelpers.Find_VALatX(Me.SizeCosts, d, repC, 0) Then repC = Me.ReplacementCostPerUnitL
            Dim ExC As Double
            ' The lookup's success flag is not checked. ExC starts at 0, the Double default, so a
            ' failed lookup adds 0 unless Find_VALatX writes to it anyway.
            GeometryHelpers.Find_VALatX(Me.ExcavationCost, Excav, ExC, 0)
            Dim T As Double = (repC + ExC)
            Dim tens As Double
            If GeometryHelpers.Find_VALatX(Me.VALS, fdamageFactor, tens, 0) Then
                T *= tens
            Else
                T = 0
            End If
            Return T

        End Function

        ''' <summary>
        ''' Returns, in list order, the models whose UtilityTypes contains Utility_TYPE and whose
        ''' MatTypes is empty or contains Mat_Type. Example: MatTypes {} with UtilityTypes {2}
        ''' matches any material for type 2, while MatTypes {3} does not match material 1.
        ''' </summary>
        Public Shared Function ReturnApplicableProfileList(ByRef L As List(Of DamageCost), ByRef Mat_Type As Integer, ByRef Utility_TYPE As Integer) As List(Of DamageCost)
            If L Is Nothing Then Return Nothing
            If L.Count = 0 Then Return Nothing
            Dim app As New List(Of DamageCost)
            For Each gg In L
                If gg.MatTypes.Count > 0 Then
                    If Not gg.MatTypes.Contains(Mat_Type) Then Continue For
                End If
                If gg.UtilityTypes.Contains(Utility_TYPE) Then app.Add(gg)
            Next
            ' A null list, an empty list or no match all yield Nothing rather than an empty list,
            ' so callers have to test for Nothing before iterating.
            If app.Count = 0 Then
                Return Nothing
            End If
            Return app
        End Function

    End Class

End Module
