' Part of the soil class that turns numeric codes and strength values into text, applies a fixed
' organic-clay parameter preset, adjusts strength for anisotropy, maintains soil lists and exports
' a soil as nested dictionaries. GeneralDescription combines the friction-angle, Su and cohesion
' classifiers, whose cut-offs are written in unit system 1 and rescaled for other systems on every
' call. SetAdjustedStrength changes the instance's c, Su and FR in place, so applying it twice
' compounds the ellipse factor. returnIndexFromName and SimplifyLongSoilNames start at index 1, so
' element 0 of a soil list is never searched or renamed. GetASTMcode and ASTMcodeDescription share
' one code numbering, 0 to 66.
Partial Module MODsoils
    Partial Public Class Soil
        ''' <summary>
        ''' Maps a soil type code to a short word: 0 sand, 1 clay, 2 silt, 3 gravel, 4 igm. Any
        ''' other code, including 5, gives an empty string. The argument is passed ByRef but is only
        ''' read.
        ''' </summary>
        Public Shared Function returnsoiltypedscription(ByRef v As Integer) As String

            Select Case v
                Case 0
                    returnsoiltypedscription = "sand"
                Case 2
                    returnsoiltypedscription = "silt"
                Case 1
                    returnsoiltypedscription = "clay"
                Case 3
                    returnsoiltypedscription = "gravel"
                Case 4
                    returnsoiltypedscription = "igm"
                Case Else
                    returnsoiltypedscription = ""
            End Select
        End Function


        ''' <summary>
        ''' Loads a fixed parameter set for soft organic clay or peat. Every literal is in unit
        ''' system 1. The conversion step at the end rescales the whole set when the project uses
        ''' another system.
        ''' </summary>
        Public Sub SetSoilToOrganicClay(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            'These are improved parameters for soft peat.
            Me.SoilType = 1 ' clay
            Name = "O1"
            Description = "Soft organic clay/peat"
            c = 0.0
            ' 350 equals the lowest cut-off in ReturnClayDesciptionFromSu, and that test is
            ' strict. This preset is therefore labelled "soft", not "very soft".
            Su = 350.0
            FR = 20.0 'Effective Friction Angle
            FRcv = 20.0 'Effective Friction Angle
            FRpeak = 15.0 'effective peak friction angle
            YAngle = 0.0 ' dilatancy angle
            gt = 105.0     'set unit weight
            'total
            gd = 90
            UseInVariation = True
            Me.Color = Drawing.Color.LightGreen
            Me.Kx = 0.01
            Me.Kz = 0.01

            'define Stiff simulation parameters
            Me.Model = 1
            ' With both flags True, IsUndrainedState(2) returns True. In SetAdjustedStrength with
            ' drained state 2 both branches run and the undrained one runs last, so c ends as Su.
            Me.IsDrained = True
            Me.IsUndrained = True
            Me.E = 60.0
            Me.M = 0.8
            Me.v = 0.45
            Me.vur = 0.2
            Me.Pref = 2.0
            Me.Eoed = 60.0 'Eoed / Pref is the "m" power
            'define consolidation parameters for stress history
            Me.Cv = 100
            Me.Ch = 300
            Me.Cc = 0.5
            Me.Cr = 0.05
            Me.e0 = 1.5

            'p-y curve parameters

            Me.PYmodel = 6 'soft clay
            Me.kReese = 0.0
            'soft clay parameters
            e50 = 0.02
            ' GenerateSoilJSON exports this value under the key subgrade_modulus.
            f = 20.0
            'bond
            Bond = 5

            ' Conversion runs only after every assignment, so every value set above is converted
            ' together. It is skipped when the project is already in system 1.
            If MyI.UnitSystem <> 1 Then
                Dim MyU As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(1, MyI.UnitSystem)

                MODsoils.ModifyUnits_Soil(Me, MyU, True)
            End If

        End Sub

#Region "SaveToText"

        ''' <summary>
        ''' Returns sqrt(sin²α + r²·cos²α) with α = theta − theta0, where r is AnisotropyRatio. The
        ''' factor equals r at α = 0 and 1 at α = 90°. Example: r = 0.8, theta = 30°, theta0 = 0
        ''' gives sqrt(0.25 + 0.64·0.75) = sqrt(0.73) ≈ 0.854. theta0DEG is always in degrees. theta
        ''' is in degrees or radians according to IsRAD.
        ''' </summary>
        Public Shared Function GetAnisotropicFactorEllipse(ByVal AnisotropyRatio As Double, ByVal theta As Double, ByRef IsRAD As Boolean, ByRef theta0DEG As Double) As Double
            'get factor to multiply strength of material for anisotropy
            'theta0 is angle where maximum strength occurs
            'theta is angle
            Dim alpha As Double = theta
            ' The reference angle is converted unconditionally because it is always supplied in
            ' degrees, whatever IsRAD says.
            Dim theta0 As Double = GeometryHelpers.ToRadians(theta0DEG)
            If IsRAD = False Then
                alpha = theta * Math.PI / 180.0
            End If
            alpha -= theta0
            Dim Ry As Double = Math.Sqrt(Math.Sin(alpha) ^ 2.0 + AnisotropyRatio ^ 2.0 * Math.Cos(alpha) ^ 2.0)
            GetAnisotropicFactorEllipse = Ry
        End Function

        ''' <summary>
        ''' Overwrites this soil's c, Su and FR for a given direction theta. Model 0, and any value
        ''' not listed, leaves them unchanged. MyDrainedState is read only for clays under the layer
        ''' model.
        ''' </summary>
        Public Sub SetAdjustedStrength(ByVal theta As Double, ByRef IsRAD As Boolean, ByVal MyDrainedState As Integer)
            Dim theta_NOTRAD As Double
            Dim fa As Double
            Select Case AnisotropyModel
                Case 1 'ellipse model
                    fa = GetAnisotropicFactorEllipse(AnisotropyRatio, theta, IsRAD, AnisotropyAngle)
                    ' Cohesion and undrained strength scale linearly with the factor. Friction is
                    ' scaled through its tangent below.
                    c *= fa
                    Su *= fa
                    ' Scales tan(FR) by the factor rather than FR itself. Example: FR = 30°, fa =
                    ' 0.854 gives tan = 0.577·0.854 ≈ 0.493, so FR becomes about 26.2°.
                    Dim T1 As Double = Math.Tan(GeometryHelpers.ToRadians(FR)) * fa
                    FR = GeometryHelpers.DEG(Math.Atan(T1))
                Case 2 'layer soils
                    ' AppliesToAngle receives degrees, so a radian input is converted first.
                    theta_NOTRAD = theta
                    If IsRAD = True Then
                        theta_NOTRAD = GeometryHelpers.DEG(theta)
                    End If
                    Dim sa As MODsoils.StrengthAnisotropyLayer
                    ' Every matching layer overwrites the values in turn, so when ranges overlap
                    ' the last matching layer in the list wins.
                    For Each sa In AnistropyLayers
                        If sa.AppliesToAngle(theta_NOTRAD) = True Then
                            If Me.SoilType = 1 Then
                                ' Clay handling by state: 0 takes the layer's c and FR; 1 or 3
                                ' sets c to the soil's own Su and keeps FR. Any other state value
                                ' leaves the clay unchanged.
                                Select Case MyDrainedState
                                    Case 0 'drained
                                        c = sa.c
                                        FR = sa.FR
                                    ' Both flag checks can pass. The undrained one runs second, so
                                    ' a soil flagged both ways ends with c = Su, while FR still
                                    ' comes from the layer.
                                    Case 2  'UU (CTD as well)
                                        If (Me.IsDrained = True) Then
                                            c = sa.c
                                            FR = sa.FR
                                        End If
                                        If (Me.IsUndrained = True) Then
                                            c = Su
                                        End If
                                    Case 1, 3
                                        c = Su
                                        'for undrained we must use undrained strength for clays.
                                End Select
                            Else
                                ' Non-clay soils take the layer's c and FR whatever the drained
                                ' state.
                                c = sa.c
                                FR = sa.FR
                            End If
                        End If
                    Next
                Case 0 'isotropic
                    'do nothing
            End Select

        End Sub

        ''' <summary>
        ''' Returns True as soon as any soil uses the layered model (2). This includes index 0,
        ''' unlike the name helpers. An empty list gives False.
        ''' </summary>
        Public Shared Function SoilsHaveDiscreteAnisotropy(ByRef L As List(Of MODsoils.Soil)) As Boolean
            For Each s As MODsoils.Soil In L
                If s.AnisotropyModel = 2 Then
                    Return True
                End If
            Next s
            Return False
        End Function


#End Region

        ''' <summary>
        ''' Builds a one-line label from the soil type. Sand, silt and intermediate geomaterial gain
        ''' a cohesion word only when c &gt; 0. Clay shows Su rounded to RoundF+1 decimals with the
        ''' project's cohesion unit. An unlisted type starts from an empty label. A known-soil
        ''' description and an "organics" tag, triggered by "org" anywhere in Description in any
        ''' case, are appended afterwards.
        ''' </summary>
        Public Function GeneralDescription(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String
            Dim Label As String = ""
            Select Case SoilType
                Case 0
                    Label = ReturnStrengthDescriptionFromFrictionAngle() & " sand"
                    If c > 0.0 Then
                        Label &= " " & ReturnSandCohesionDesciption(MyI)
                    Else

                    End If
                Case 2
                    ' Silt shifts every friction cut-off down by 10°, giving 16, 22, 24 and 28. A
                    ' silt with FR = 25 is therefore labelled "dense".
                    Label = ReturnStrengthDescriptionFromFrictionAngle(10) & " silt"
                    If c > 0.0 Then
                        Label &= " " & ReturnSandCohesionDesciption(MyI)
                    Else

                    End If
                Case 1
                    ' For the organic-clay preset in unit system 1 this reads "soft clay Su= 350"
                    ' followed by the unit.
                    Label = ReturnClayDesciptionFromSu(MyI) & " clay Su= " & Math.Round(Su, MyI.RoundF + 1) & " " & MyI.UnitC
                Case 3
                    ' Passing −2 raises the gravel cut-offs to 28, 34, 36 and 40.
                    Label = ReturnStrengthDescriptionFromFrictionAngle(-2) & " gravel"
                Case 4
                    Label = ReturnStrengthDescriptionFromFrictionAngle() & " intermediate geomaterial"
                    If c > 0.0 Then
                        Label &= " " & ReturnSandCohesionDesciption(MyI)
                    Else

                    End If
                Case 5
                    Label = "rock"
                    ' Rock appends the free-text Description only when a specific rock type is
                    ' set.
                    If RockExactType > 0 Then
                        Label &= " " & Description
                    End If
            End Select
            If Me.KnownSoilType > 0 Then
                Label &= " " & MOD_KnownSoils.KnownSoil.ReturnDescription(KnownSoilType)
            End If
            ' The organic-clay preset's Description "Soft organic clay/peat" triggers this tag.
            If Me.Description.ToLower.Contains("org") Then
                Label &= " organics"
            End If
            Return Label
        End Function

        ''' <summary>
        ''' Cut-offs are lowered by MinusFR. The second test is strict and the others are inclusive.
        ''' With no shift, FR = 26 is "very loose", FR = 32 is "medium dense" and FR = 38 is
        ''' "dense".
        ''' </summary>
        Public Function ReturnStrengthDescriptionFromFrictionAngle(Optional ByVal MinusFR As Double = 0.0) As String
            If FR <= 26.0 - MinusFR Then
                Return "very loose"
            ElseIf FR < 32 - MinusFR Then
                Return "loose"
            ElseIf FR <= 34.0 - MinusFR Then
                Return "medium dense"
            ElseIf FR <= 38 - MinusFR Then
                Return "dense"
            Else
                Return "very dense"
            End If
        End Function

        ''' <summary>
        ''' Returns the label of the first cut-off that Su is strictly below. Su at or above the
        ''' last cut-off (2500 in system 1) gives "hard". Example in system 1: Su = 900 passes 350,
        ''' 500 and 800 and is below 1500, so it is "stiff".
        ''' </summary>
        Public Function ReturnClayDesciptionFromSu(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String
            Dim SuCut(4) As Double
            SuCut(0) = 350.0
            SuCut(1) = 500.0
            SuCut(2) = 800.0
            SuCut(3) = 1500
            SuCut(4) = 2500
            Dim SuDes(5) As String
            SuDes(0) = "very soft"
            SuDes(1) = "soft"
            SuDes(2) = "medium stiff"
            SuDes(3) = "stiff"
            SuDes(4) = "very stiff"
            SuDes(5) = "hard"
            Dim i As Integer
            Dim CF As Double
            ' Unit systems above 1 rescale the cut-offs with the cohesion convertor. The arrays
            ' are rebuilt on each call, so the scaling never accumulates.
            If MyI.UnitSystem > 1 Then
                CF = ModMain.DetermineUnitConvertorCohesion(1, MyI.UnitSystem)
                For i = 0 To SuCut.GetUpperBound(0)
                    SuCut(i) *= CF
                Next i
            End If
            For i = 0 To SuCut.GetUpperBound(0)
                If Su < SuCut(i) Then
                    Return SuDes(i)
                End If
            Next i
            Return SuDes(SuDes.GetUpperBound(0))
        End Function

        ''' <summary>
        ''' Same scheme as the clay classifier, applied to c. With four cut-offs and four labels, c
        ''' = 500 falls through to the last label and reads "very cohesive", the same as c = 300.
        ''' Example: c = 50 gives "slightly cohesive". GeneralDescription calls this only for c &gt;
        ''' 0, so 0 &lt; c &lt; 15 gives "cohesionless".
        ''' </summary>
        Public Function ReturnSandCohesionDesciption(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String
            Dim SuCut(3) As Double
            SuCut(0) = 15.0
            SuCut(1) = 100.0
            SuCut(2) = 200.0
            SuCut(3) = 400.0
            Dim SuDes(3) As String
            SuDes(0) = "cohesionless"
            SuDes(1) = "slightly cohesive"
            SuDes(2) = "cohesive"
            SuDes(3) = "very cohesive"
            Dim i As Integer
            Dim CF As Double
            If MyI.UnitSystem > 1 Then
                CF = ModMain.DetermineUnitConvertorCohesion(1, MyI.UnitSystem)
                For i = 0 To SuCut.GetUpperBound(0)
                    SuCut(i) *= CF
                Next i
            End If
            For i = 0 To SuCut.GetUpperBound(0)
                If c < SuCut(i) Then
                    Return SuDes(i)
                End If
            Next i
            Return SuDes(SuDes.GetUpperBound(0))
        End Function

        ''' <summary>
        ''' Returns the short group symbol for a code. The numbering matches ASTMcodeDescription
        ''' entry for entry, so adding a code means editing both tables. Code 8 comes from the
        ''' shared CL constant. Unlisted codes return the shared unknown text.
        ''' </summary>
        Public Shared Function GetASTMcode(codeValue As Integer) As String
            Select Case codeValue
                Case 0
                    Return "Not Defined"

                Case 1
                    Return "CH"

                Case 2
                    Return "CH w gravel"

                Case 3
                    Return "CH w sand"

                Case 4
                    Return "CH, gravelly"

                Case 5
                    Return "CH, gravelly w sand"

                Case 6
                    Return "CH, sandy"

                Case 7
                    Return "CH, sandy w gravel"

                Case 8
                    Return SoilDescriptionPrimaryCode_CL
                Case 9
                    Return "CL w gravel"

                Case 10
                    Return "CL w sand"

                Case 11
                    Return "CL, gravelly"

                Case 12
                    Return "CL, gravelly w sand"

                Case 13
                    Return "CL, sandy"

                Case 14
                    Return "CL, sandy w gravel"

                Case 15
                    Return "GC"

                Case 16
                    Return "GC w sand"

                Case 17
                    Return "GM"

                Case 18
                    Return "GM w sand"

                Case 19
                    Return "GP"

                Case 20
                    Return "GP w sand"

                Case 21
                    Return "GP-GC"

                Case 22
                    Return "GP-GC w sand"

                Case 23
                    Return "GP-GM"

                Case 24
                    Return "GP-GM w sand"

                Case 25
                    Return "GW"

                Case 26
                    Return "GW w sand"

                Case 27
                    Return "GW-GC"

                Case 28
                    Return "GW-GC w sand"

                Case 29
                    Return "GW-GM w silt"

                Case 30
                    Return "GW-GM w silt and sand"

                Case 31
                    Return "MH"

                Case 32
                    Return "MH w gravel"

                Case 33
                    Return "MH w sand"

                Case 34
                    Return "MH, gravelly"

                Case 35
                    Return "MH, gravelly w sand"

                Case 36
                    Return "MH, sandy"

                Case 37
                    Return "MH, sandy w gravel"

                Case 38
                    Return "ML"

                Case 39
                    Return "ML w gravel"

                Case 40
                    Return "ML w sand"

                Case 41
                    Return "ML, gravelly"

                Case 42
                    Return "ML, gravelly w sand"

                Case 43
                    Return "ML, sandy"

                Case 44
                    Return "ML, sandy w gravel"

                Case 45
                    Return "OL/OH"

                Case 46
                    Return "OL/OH w gravel"

                Case 47
                    Return "OL/OH, gravelly"

                Case 48
                    Return "OL/OH, gravelly w sand"

                Case 49
                    Return "OL/OH, sandy"

                Case 50
                    Return "OL/OH, sandy w gravel"

                Case 51
                    Return "SC"

                Case 52
                    Return "SC w gravel"

                Case 53
                    Return "SM"

                Case 54
                    Return "SM w gravel"

                Case 55
                    Return "SP"

                Case 56
                    Return "SP w gravel"

                Case 57
                    Return "SP-SC"

                Case 58
                    Return "SP-SC w gravel"

                Case 59
                    Return "SP-SM"

                Case 60
                    Return "SP-SM w gravel"

                Case 61
                    Return "SW"

                Case 62
                    Return "SW w gravel"

                Case 63
                    Return "SW-SC"

                Case 64
                    Return "SW-SC w gravel"

                Case 65
                    Return "SW-SM"

                Case 66
                    Return "SW-SM w gravel"

                Case Else
                    Return SoilDescriptionPrimaryDesc_UNK

            End Select
        End Function

        ''' <summary>
        ''' Long-form names for the same numbering as GetASTMcode. Codes outside 0–66 return the
        ''' shared unknown text.
        ''' </summary>
        Public Shared Function ASTMcodeDescription(codeValue As Integer) As String
            'D2487 - 10e1
            Select Case codeValue
                Case 0
                    Return "Not Defined"

                Case 1
                    Return "CH: Fat CLAY"

                Case 2
                    Return "CH: FAT Clay with Gravel"

                Case 3
                    Return "CH: Fat CLAY with Sand"

                Case 4
                    Return "CH: Gravelly Fat CLAY"

                Case 5
                    Return "CH: Gravelly Fat CLAY with Sand"

                Case 6
                    Return "CH: Sandy Fat CLAY"

                Case 7
                    Return "CH: Sandy Fat CLAY with Gravel"

                Case 8
                    Return "CL: Lean CLAY"

                Case 9
                    Return "CL: Lean CLAY with Gravel"

                Case 10
                    Return "CL: Lean CLAY with Sand"

                Case 11
                    Return "CL: Gravelly Lean CLAY"

                Case 12
                    Return "CL: Gravelly Lean CLAY with Sand"

                Case 13
                    Return "CL: Sandy Lean CLAY"

                Case 14
                    Return "CL: Sandy Lean CLAY with Gravel"

                Case 15
                    Return "GC: Clayey GRAVEL"

                Case 16
                    Return "GC: Clayey GRAVEL with Sand"

                Case 17
                    Return "GM: Silty GRAVEL"

                Case 18
                    Return "GM: Silty GRAVEL with Sand"

                Case 19
                    Return "GP: Poorly Graded GRAVEL"

                Case 20
                    Return "GP: Poorly Graded GRAVEL with Sand"

                Case 21
                    Return "GP-GC: Poorly Graded GRAVEL with Clay"

                Case 22
                    Return "GP-GC: Poorly Graded GRAVEL with Clay and Sand"

                Case 23
                    Return "GP-GM: Poorly Graded GRAVEL with Silt"

                Case 24
                    Return "GP-GM: Poorly Graded GRAVEL with Silt and Sand"

                Case 25
                    Return "GW: Well-Graded GRAVEL"

                Case 26
                    Return "GW: Well-Graded GRAVEL with Sand"

                Case 27
                    Return "GW-GC: Well-Graded GRAVEL with Clay"

                Case 28
                    Return "GW-GC: Well-Graded GRAVEL with Clay and Sand"

                Case 29
                    Return "GW-GM: Well-Graded GRAVEL with Silt"

                Case 30
                    Return "GW-GM: Well-Graded GRAVEL with Silt and Sand"

                Case 31
                    Return "MH: Elastic SILT"

                Case 32
                    Return "MH: Elastic SILT with Gravel"

                Case 33
                    Return "MH: Elastic SILT with Sand"

                Case 34
                    Return "MH: Gravelly Elastic SILT"

                Case 35
                    Return "MH: Gravelly Elastic SILT with Sand"

                Case 36
                    Return "MH: Sandy Elastic SILT"

                Case 37
                    Return "MH: Sandy Elastic SILT with Gravel"

                Case 38
                    Return "ML: SILT"

                Case 39
                    Return "ML: SILT with Gravel"

                Case 40
                    Return "ML: SILT with Sand"

                Case 41
                    Return "ML: Gravelly SILT"

                Case 42
                    Return "ML: Gravelly SILT with Sand"

                Case 43
                    Return "ML: Sandy SILT"

                Case 44
                    Return "ML: Sandy SILT with Gravel"

                Case 45
                    Return "OL/OH: ORGANIC SOIL"

                Case 46
                    Return "OL/OH: ORGANIC SOIL with Gravel"

                Case 47
                    Return "OL/OH: Gravelly ORGANIC SOIL"

                Case 48
                    Return "OL/OH: Gravelly ORGANIC SOIL with Sand"

                Case 49
                    Return "OL/OH: Sandy ORGANIC SOIL"

                Case 50
                    Return "OL/OH: Sandy ORGANIC SOIL with Gravel"

                Case 51
                    Return "SC: Clayey SAND"

                Case 52
                    Return "SC: Clayey SAND with Gravel"

                Case 53
                    Return "SM: Silty SAND"

                Case 54
                    Return "SM: Silty SAND with Gravel"

                Case 55
                    Return "SP: Poorly Graded SAND"

                Case 56
                    Return "SP: Poorly Graded SAND with Gravel"

                Case 57
                    Return "SP-SC: Poorly Graded SAND with Clay"

                Case 58
                    Return "SP-SC: Poorly Graded SAND with Clay and Gravel"

                Case 59
                    Return "SP-SM: Poorly Graded SAND with Silt"

                Case 60
                    Return "SP-SM: Poorly Graded SAND with Silt and Gravel"

                Case 61
                    Return "SW: Well-Graded SAND"

                Case 62
                    Return "SW: Well-Graded SAND with Gravel"

                Case 63
                    Return "SW-SC: Well-Graded SAND with Clay"

                Case 64
                    Return "SW-SC: Well-Graded SAND with Clay and Gravel"

                Case 65
                    Return "SW-SM: Well-Graded SAND with Silt"

                Case 66
                    Return "SW-SM: Well-Graded SAND with Silt and Gravel"


                Case Else
                    Return SoilDescriptionPrimaryDesc_UNK
            End Select
        End Function

        ''' <summary>
        ''' n is the new highest index, not the new count, because it is compared with Count − 1.
        ''' Example: Count 4 (j = 3) and n = 5 adds indices 4 and 5. n = 1 removes indices 3 and 2.
        ''' Growing needs at least one element, since every new entry is cloned from the last one.
        ''' </summary>
        Public Shared Sub ResizeList(ByRef L As List(Of MODsoils.Soil), ByRef n As Integer)
            'n is the new size
            Dim i As Integer
            Dim j As Integer = L.Count - 1
            If n <> j Then
                If n > j Then
                    Dim LayerNew As MODsoils.Soil
                    For i = j + 1 To n
                        LayerNew = New MODsoils.Soil()
                        ' Each new entry is cloned from the same original last element, so the
                        ' suffixes do not pile up. A last layer named "Sand" yields "Sand 4" and
                        ' "Sand 5".
                        LayerNew = L(j).Clone(False)
                        LayerNew.Name = LayerNew.Name & " " & CStr(i)
                        L.Add(LayerNew)
                    Next i
                Else
                    ' Removing from the highest index downward keeps the remaining indices valid
                    ' for each RemoveAt.
                    For i = j To n + 1 Step -1
                        L.RemoveAt(i)
                    Next i
                End If
            End If
        End Sub

        ''' <summary>
        ''' Returns the first index from 1 upward whose name equals NameToMatch, ignoring case.
        ''' Index 0 is never returned. It returns −1 for Nothing, for lists of one element or fewer,
        ''' and when nothing matches.
        ''' </summary>
        Public Shared Function returnIndexFromName(ByRef L As List(Of MODsoils.Soil), ByRef NameToMatch As String, Optional SecondaryMatch As String = "") As Integer
            If L Is Nothing Then
                Return -1
            End If
            If L.Count <= 1 Then
                Return -1
            End If
            Dim i As Integer
            For i = 1 To L.Count - 1
                If L(i).Name.ToLower = NameToMatch.ToLower Then
                    Return i
                End If
            Next i
            ' The suffixed form is tried only after the exact pass finishes, so an exact match
            ' wins even when it sits later in the list. Example: "Clay" with SecondaryMatch "Soft"
            ' matches a layer named "clay_soft".
            If SecondaryMatch <> "" Then
                'for ex. clays from MODstandardNames
                For i = 1 To L.Count - 1
                    If L(i).Name.ToLower = NameToMatch.ToLower & "_" & SecondaryMatch.ToLower Then
                        Return i
                    End If
                Next i
            End If
            Return -1
        End Function

        ''' <summary>
        ''' Value 2 defers to the soil's own IsUndrained flag. Any value other than 0, 1 or 2 is
        ''' treated as drained.
        ''' </summary>
        Public Function IsUndrainedState(ByVal UndrainedAnalysis As Integer) As Boolean
            'UndrainedAnalysis - 0 (drained), 1 (undrained) or 2 (undrained ramp) 
            Select Case UndrainedAnalysis
                Case 0
                    Return False
                Case 1
                    Return True
                Case 2
                    If IsUndrained = True Then
                        Return True
                    End If
            End Select
            Return False
        End Function

        ''' <summary>
        ''' Returns nested Dictionary(Of String, Object) groups describing this soil. Many keys and
        ''' whole groups are added only when a value is positive or a group is non-empty. A reader
        ''' must treat a missing key as unset, and a stored value of zero is indistinguishable from
        ''' one never entered.
        ''' </summary>
        Public Function GenerateSoilJSON(ByRef UndrainedType As Integer) As Dictionary(Of String, Object)
            Dim soilJson As New Dictionary(Of String, Object)

            ' Basic soil properties
            soilJson.Add("name", Name)
            soilJson.Add("description", Description)
            soilJson.Add("soil_type", SoilType)
            soilJson.Add("soil_type_name", GetSoilTypeName(SoilType))

            If USCS_Code > 0 Then
                soilJson.Add("uscs_code", USCS_Code)
            End If

            If ASTMcode > 0 Then
                soilJson.Add("astm_code", ASTMcode)
            End If

            'Engineering parameters
            Dim strengthParams As New Dictionary(Of String, Object)
            strengthParams.Add("friction_angle", FR)
            strengthParams.Add("dilatancy_angle", YAngle)
            strengthParams.Add("cohesion", c)
            strengthParams.Add("undrained_shear_strength", Su)

            ' Zero or negative OCR and relative density are treated as unset and omitted.
            If OCR > 0 Then strengthParams.Add("ocr", OCR)
            If DR > 0 Then strengthParams.Add("relative_density", DR)

            ' Add strength-specific parameters
            If SoilType = SoilTypeCLAY Then
                ' Minimum lateral pressure and K are written only for clays. The Su profile pair
                ' is added only when the slope option is on.
                strengthParams.Add("min_lateral_pressure", MinSh)
                strengthParams.Add("min_lateral_k", MinK)
                If UseClaySVEslope Then
                    strengthParams.Add("su_start", SuStart)
                    strengthParams.Add("su_slope", fClaySVEslope)
                End If
            End If

            If UseStrainSoftening Then
                ' Nested as a Double dictionary inside the Object dictionary. Readers see the
                ' value type Dictionary(Of String, Double).
                Dim strainSoftening As New Dictionary(Of String, Double)
                strainSoftening.Add("residual_reduction_ratio", RatioResidualReduce)
                strainSoftening.Add("peak_strain", ePeak)
                strainSoftening.Add("residual_strain", eResidual)
                strengthParams.Add("strain_softening", strainSoftening)
            End If

            soilJson.Add("strength_parameters", strengthParams)

            ' Unit Weights
            soilJson.Add("unit_weight_total", gt)
            soilJson.Add("unit_weight_dry", gd)

            'Stiffness parameters
            Dim elasticParams As New Dictionary(Of String, Object)
            elasticParams.Add("model_type", Model)
            elasticParams.Add("is_drained", IsDrained)
            elasticParams.Add("is_undrained", IsUndrained)
            elasticParams.Add("youngs_modulus", E)
            elasticParams.Add("undrained_modulus", Eu)
            elasticParams.Add("poissons_ratio", v)
            elasticParams.Add("unloading_poissons_ratio", vur)
            If Model > 0 Then
                ' Visual Basic identifiers ignore case, so m here is the same member that
                ' SetSoilToOrganicClay sets through Me.M. Eoed is written alongside it, as in the
                ' preset.
                elasticParams.Add("hyperbolic_factor", m)
                elasticParams.Add("reference_stress", Pref)
                elasticParams.Add("oedometer_modulus", Eoed)
            End If

            ' The three small-strain values are written together, gated only by Go > 0.
            If Go > 0 Then
                elasticParams.Add("initial_shear_modulus", Go)
                elasticParams.Add("g70", g70)
                elasticParams.Add("hardening_factor", RFhs)
            End If

            soilJson.Add("elasticity_parameters", elasticParams)

            ' Add consolidation parameters if defined
            Dim consolParams As New Dictionary(Of String, Double)
            If Cv > 0 Then consolParams.Add("vertical_consolidation", Cv)
            If Ch > 0 Then consolParams.Add("horizontal_consolidation", Ch)
            If Cc > 0 Then consolParams.Add("compression_index", Cc)
            If Cr > 0 Then consolParams.Add("recompression_index", Cr)
            If e0 > 0 Then consolParams.Add("initial_void_ratio", e0)
            ' The consolidation group appears only if at least one of the five values is positive.
            ' The organic-clay preset fills all five.
            If consolParams.Count > 0 Then soilJson.Add("consolidation_parameters", consolParams)

            'Permeability
            Dim permeability As New Dictionary(Of String, Double)
            ' Permeability is always written, even when both values are zero.
            permeability.Add("horizontal_permeability", Kx)
            permeability.Add("vertical_permeability", Kz)
            soilJson.Add("permeability", permeability)

            ' Py curve parameters
            soilJson.Add("py_model", PYmodel)
            soilJson.Add("py_model_name", GetPYModelName(PYmodel))

            Dim springParams As New Dictionary(Of String, Object)
            springParams.Add("spring_type", SpringType)
            ' This gate tests the stiffness model, not PYmodel. A soil with Model 0 omits e50 even
            ' when its p-y model is soft clay.
            If Model > 0 Then springParams.Add("e50", e50)
            springParams.Add("k_reese", kReese)
            springParams.Add("subgrade_modulus", f)
            soilJson.Add("spring_parameters", springParams)

            ' SPT, CPT, and other tests
            Dim testResults As New Dictionary(Of String, Object)
            If N60 > 0 Then testResults.Add("n60", N60)
            If nSPT > 0 Then testResults.Add("n_spt", nSPT)
            If qC > 0 Then testResults.Add("qc", qC)
            If qS > 0 Then testResults.Add("qs", qS)
            If qNK > 0 Then testResults.Add("qnk", qNK)
            If PL > 0 Then testResults.Add("pressuremeter_pl", PL)

            Dim grainSize As New Dictionary(Of String, Object)
            If D10 > 0 Then grainSize.Add("d10", D10)
            If D30 > 0 Then grainSize.Add("d30", D30)
            If D50 > 0 Then grainSize.Add("d50", D50)
            If D60 > 0 Then grainSize.Add("d60", D60)
            If Cu > 0 Then grainSize.Add("uniformity_coefficient", Cu)
            If Ccc > 0 Then grainSize.Add("curvature_coefficient", Ccc)
            If PercentFines > 0 Then grainSize.Add("percent_fines", PercentFines)
            If PercentGravel > 0 Then grainSize.Add("percent_gravel", PercentGravel)
            ' Grain size and plasticity are nested inside the test results, so they must be
            ' inserted before the emptiness check on testResults further down.
            If grainSize.Count > 0 Then testResults.Add("grain_size", grainSize)

            Dim plasticity As New Dictionary(Of String, Object)
            If PIindex > 0 Then plasticity.Add("plasticity_index", PIindex)
            If LLlimit > 0 Then plasticity.Add("liquid_limit", LLlimit)
            If PLlimit > 0 Then plasticity.Add("plastic_limit", PLlimit)
            If MC > 0 Then plasticity.Add("moisture_content", MC)
            If plasticity.Count > 0 Then testResults.Add("plasticity", plasticity)

            If testResults.Count > 0 Then soilJson.Add("test_results", testResults)

            ' Characteristics for rock materials
            If SoilType = SoilTypeROCK Or SoilType = SoilTypeINTERMEDIATEGEO Then
                ' The rock block is also written for intermediate geomaterial. The rock type and
                ' quality fields are then included even if they are zero.
                Dim rockParams As New Dictionary(Of String, Object)
                rockParams.Add("rock_type", RockExactType)
                rockParams.Add("rock_type_name", GetRockTypeName(RockExactType))
                rockParams.Add("rock_quality", RockQuality)
                rockParams.Add("rqd", RQD)
                rockParams.Add("recovery_percent", REC)
                rockParams.Add("unconfined_compressive_strength", RockQu)
                rockParams.Add("krm", Krm)
                rockParams.Add("joints_open", Rock_JointsOpen)


                If RockJoint_Spacing > 0 Then
                    rockParams.Add("joint_spacing", RockJoint_Spacing)
                End If
                If RockJoint_Thickness > 0 Then
                    rockParams.Add("joint_thickness", RockJoint_Thickness)
                End If

                ' The rock strength sub-group is written only when a rock strength model is
                ' selected.
                If RockStrengthModel > 0 Then
                    Dim HBmodel As New Dictionary(Of String, Object)
                    HBmodel.Add("model_type", RockStrengthModel)
                    HBmodel.Add("gsi", GSI)
                    HBmodel.Add("disturbance_factor", Dhb)
                    HBmodel.Add("intact_compressive_strength", sci)
                    HBmodel.Add("material_constant", mi)
                    HBmodel.Add("m_factor", m_HB)
                    HBmodel.Add("s_factor", s_HB)
                    rockParams.Add("hoek_brown", HBmodel)
                End If

                soilJson.Add("rock_parameters", rockParams)
            End If


            ' Add bond zone parameters if defined
            Dim bondParams As New Dictionary(Of String, Double)
            ' Bond values of zero are omitted. The organic-clay preset exports only tieback_bond =
            ' 5.
            If Bond > 0 Then bondParams.Add("tieback_bond", Bond)
            If BondNails > 0 Then bondParams.Add("soil_nail_bond", BondNails)
            If BondConcreteWalls > 0 Then bondParams.Add("concrete_wall_bond", BondConcreteWalls)
            If bondParams.Count > 0 Then soilJson.Add("bond_parameters", bondParams)

            ' Statistical variation settings
            If UseInVariation Then
                ' Written only when the soil takes part in variation. Each property gets its
                ' standard deviation and limits only when its own VAR flag is set, and the group
                ' is dropped if no flag is set.
                Dim stats As New Dictionary(Of String, Object)
                If VAR_FR Then
                    Dim frStats As New Dictionary(Of String, Double)
                    frStats.Add("std_dev", STD_Fr)
                    frStats.Add("lower_limit", LIMmD_Fr)
                    frStats.Add("upper_limit", LIMmU_Fr)
                    stats.Add("friction_angle", frStats)
                End If

                If VAR_C Then
                    Dim cStats As New Dictionary(Of String, Double)
                    cStats.Add("std_dev", STD_c)
                    cStats.Add("lower_limit", LIMmD_c)
                    cStats.Add("upper_limit", LIMmU_c)
                    stats.Add("cohesion", cStats)
                End If

                If VAR_Su Then
                    Dim suStats As New Dictionary(Of String, Double)
                    suStats.Add("std_dev", STD_Su)
                    suStats.Add("lower_limit", LIMmD_Su)
                    suStats.Add("upper_limit", LIMmU_Su)
                    stats.Add("undrained_strength", suStats)
                End If

                If VAR_E Then
                    Dim eStats As New Dictionary(Of String, Double)
                    eStats.Add("std_dev", STD_E)
                    eStats.Add("lower_limit", LIMmD_E)
                    eStats.Add("upper_limit", LIMmU_E)
                    stats.Add("elastic_modulus", eStats)
                End If

                If stats.Count > 0 Then soilJson.Add("statistical_parameters", stats)
            End If

            Return soilJson
        End Function

        'Helper function to get soil type name
        Private Function GetSoilTypeName(soilType As Integer) As String
            ' Maps the module's type constants to display names. Intermediate geomaterial uses a
            ' literal instead of a shared constant.
            Select Case soilType
                Case SoilTypeSAND : Return SoilDescriptionPrimaryDesc_SA
                Case SoilTypeCLAY : Return SoilDescriptionPrimaryDesc_CL
                Case SoilTypeSILT : Return SoilDescriptionPrimaryDesc_SI
                Case SoilTypeGRAVEL : Return SoilDescriptionPrimaryDesc_GR
                Case SoilTypeINTERMEDIATEGEO : Return "Intermediate Geomaterial"
                Case SoilTypeROCK : Return SoilDescriptionPrimaryDesc_ROCK
                Case Else : Return SoilDescriptionPrimaryDesc_UNK
            End Select
        End Function

        ' Helper function to get PY model name
        Private Function GetPYModelName(pyModel As Integer) As String
            ' Names the p-y curve codes 0–6. Code 6 is the one the organic-clay preset selects.
            Select Case pyModel
                Case 0 : Return "Sand (API)"
                Case 1 : Return "Sand (Reese)"
                Case 2 : Return "Silt (Reese)"
                Case 3 : Return "Stiff Clay No Water (Reese)"
                Case 4 : Return "Stiff Clay With Water (Reese)"
                Case 5 : Return "Weak Rock (Reese)"
                Case 6 : Return "Soft Clay (Matlock)"
                Case Else : Return SoilDescriptionPrimaryDesc_UNK
            End Select
        End Function

        ''' <summary>
        ''' Renames long layer names to their first word plus a per-type counter, such as "S2" for
        ''' the second sand, counted in list order from index 1. Example: the second sand named
        ''' "Sand 4 upper" becomes "Sand S2". Names of six characters or fewer are kept, but still
        ''' advance their type's counter. An unlisted type gets the bare prefix "S".
        ''' </summary>
        Public Shared Sub SimplifyLongSoilNames(ByRef L As List(Of MODsoils.Soil))
            Dim iSand As Integer = 0
            Dim iSilt As Integer = 0
            Dim iCLAY As Integer = 0
            Dim iGRAVEL As Integer = 0
            Dim iIGM As Integer = 0
            Dim iRock As Integer = 0
            Dim i As Integer
            Dim s As MODsoils.Soil
            For i = 1 To L.Count - 1
                s = L(i)
                Dim OldName As String = s.Name
                Dim NewPrefix As String = "S"
                Select Case s.SoilType
                    Case MODsoils.SoilTypeSAND

                        iSand += 1
                        NewPrefix = "S" & CStr(iSand)
                    Case MODsoils.SoilTypeCLAY

                        iCLAY += 1
                        NewPrefix = "C" & CStr(iCLAY)
                    Case MODsoils.SoilTypeSILT

                        iSilt += 1
                        NewPrefix = "M" & CStr(iSilt)
                    Case MODsoils.SoilTypeINTERMEDIATEGEO

                        iIGM += 1
                        NewPrefix = "IGM" & CStr(iIGM)
                    Case MODsoils.SoilTypeGRAVEL

                        iGRAVEL += 1
                        NewPrefix = SoilDescriptionPrimaryCode_GR & CStr(iGRAVEL)
                    Case MODsoils.SoilTypeROCK

                        iRock += 1
                        NewPrefix = "R" & CStr(iRock)

                End Select
                If s.Name.Length > 6 Then

                    ' Splitting on spaces keeps only the first word. A name with no spaces keeps
                    ' its whole text before the new prefix.
                    Dim P() As String = s.Name.Split(" "c)
                    If Not P Is Nothing Then
                        s.Name = P(0) & " " & NewPrefix
                    End If
                End If
            Next
        End Sub


    End Class
    Partial Public Class StrengthAnisotropyLayer
        ''' <summary>
        ''' Angle bounds for one band of the layered anisotropy model. SetAdjustedStrength passes
        ''' the direction to AppliesToAngle in degrees.
        ''' </summary>
        Public AngleMin As Double
        Public AngleMax As Double
        Public AppliesToPlus180 As Boolean

        ''' <summary>
        ''' The clay undrained branches in SetAdjustedStrength set c from the soil's own Su, not
        ''' from this field. Only c and FR are copied from a matching layer.
        ''' </summary>
        Public Su As Double
        Public c As Double
        Public FR As Double

    End Class
End Module
