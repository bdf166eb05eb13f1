Imports DeepEX
Imports Clipper2Lib
Imports OpenTK
Imports System.Text.RegularExpressions


Partial Module MOD_Helical


    Partial Public Class Helical_Pile



        ''' <summary>
        ''' Returns the axial stiffness of one shaft segment of length L at position Lpos for anchor
        ''' H. All areas are summed in units of H.E before multiplying by H.E. Corrosion applies
        ''' only when both HA.ExamineDesignLife and OptIncludeCorrosion are set, and the loss is
        ''' read from MyRES.TlossSteel(MyN).
        ''' </summary>
        Public Function Kaxial_Shaft(ByRef MyN As Integer, ByRef H As MOD_Helical.Helical_Anchor, ByRef L As Double, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptIncludeCorrosion As Boolean, ByRef OptIncludeAeff As Boolean, ByRef Lpos As Double, ByRef MyRES As MOD_HelicalPileResults.HelicalPileResults) As Double
            Dim Sp As Double
            Dim TotalRebarArea As Double
            Dim mycalculatedarea As Double
            Dim DpLossCorrosion As Double
            Dim TpLossCorrosion As Double
            Dim mycalculatedarea_CSPl As Double
            Dim mycalculatedarea_CSPr As Double

            'axial stiffness is computed based ONLY on ECT section

            'If the pile belongs to DESIGN GROUP 1, analysis is based on nominal (brand new) dimensions
            Sp = H.A ' this is the area for OC, Rebar, SH, SPC and SPO ... all others will be overwritten
            ' A zero or negative segment length returns 0 instead of dividing by L below.
            If L <= 0 Then
                Sp = 0
            Else
                'Add extra stiffness of external pipe or RC !
                If (H.HasExternalPipe = True) AndAlso Lpos <= Lexternal Then 'useless, if the pile has grout, the only reduction
                    'to A is due to ID etc... The External Pipe is accounted for until the ground surface, under the ground surface there is ONLY grout
                    Sp = H.ExternalPipe.A + H.A
                    ' This is the area inside diameter Dp − Tp of the external pipe, less H.A,
                    ' scaled by Ec/E into pile-steel units. When this branch runs, the
                    ' section-type corrosion logic below is skipped.
                    Dim Astl As Double = ((Math.PI / 4) * (H.ExternalPipe.Dp - H.ExternalPipe.Tp) ^ 2) - H.A
                    Astl *= (H.Ec / H.E)
                    Sp = Sp + Astl
                    ' Settlement_Aeffect is a percentage, so 80 gives 0.8. Anything below 0.1 is
                    ' raised to 0.001, so this factor never makes the stiffness zero.
                    If OptIncludeAeff Then Sp *= Math.Max(HA.Settlement_Aeffect / 100, 0.001)
                Else
                    If H.HasExternalRC = True AndAlso Lpos <= Lexternal Then
                        Dim ExtRC As Double = H.RC.Area - H.A
                        'there is no extra reinforcement area, extra assigned to the grout area all the same (pessimistic)
                        If Lpos < LrcONLY And LrcONLY > 0 Then
                            Sp = 0
                            ExtRC = H.RC.Area
                        End If
                        Dim RCBarArea As Double = H.RC.ReturnTotalLongBarArea
                        ' This is a transformed section: concrete area times concrete E plus bar
                        ' area times rebar E. After division by H.E on the next line it is an area
                        ' in pile-steel units that can be added to Sp. Bar area is not deducted
                        ' from the concrete area.
                        Dim RCSectionArea As Double = ExtRC * ModMain.Concrete(H.RC.ConcMatIndex).E + RCBarArea * ModMain.RebarSteel(H.RC.RebarMatIndex).E
                        RCSectionArea /= H.E
                        Sp += RCSectionArea
                        If OptIncludeAeff Then Sp *= Math.Max(HA.Settlement_Aeffect / 100, 0.001)
                        ' As with the external pipe, the section-type corrosion and Aeff logic
                        ' below is skipped within the jacket.
                    ElseIf (H.SectionType = Helical_Anchor.SectionTypeENUM.PIPE) Then
                        DpLossCorrosion = H.Dp
                        TpLossCorrosion = H.Tp
                        If HA.ExamineDesignLife And OptIncludeCorrosion Then
                            DpLossCorrosion -= MyRES.TlossSteel(MyN) * 0.5 'Assume symmetric loss. This might change for sections different from the pipe. (this is true only for cylindrical sections, if a continous section is used with I or H, external or internal bars etc. differentiation of section geometry is required)
                            TpLossCorrosion -= MyRES.TlossSteel(MyN)
                            ' A loss equal to or above the wall thickness leaves no steel, so Sp
                            ' is set to 0 here instead of calling PipeA with a wall that is zero
                            ' or negative.
                            If TpLossCorrosion <= 0 Then
                                Sp = 0
                            Else
                                ' H.A is scaled by the ratio of corroded to nominal PipeA, not
                                ' replaced by PipeA, so the stored section area stays the
                                ' reference. For Dp=100, Tp=10 and a loss of 2, the corroded pipe
                                ' has Dp=99 and Tp=8.
                                Dim ASectionLossCorrosion As Double = PipeA(DpLossCorrosion, TpLossCorrosion, 6)
                                Dim ASection As Double = PipeA(H.Dp, H.Tp, 6)
                                Sp = (H.A * ASectionLossCorrosion / ASection)
                            End If
                        End If
                        If OptIncludeAeff Then Sp *= Math.Max(HA.Settlement_Aeffect / 100, 0.001)
                        ' The grout term is added after the Aeff factor, so that factor does not
                        ' reduce it. It uses the nominal Dp and Tp, not the corroded ones. Ec/E
                        ' converts the grout area to pile-steel units.
                        If ShaftIsGrouted Then
                            Dim SpGrout As Double = (Math.PI / 4) * (H.Dp - H.Tp) ^ 2
                            SpGrout *= (H.Ec / H.E)
                            Sp += SpGrout
                        End If
                    ElseIf H.SectionType = Helical_Anchor.SectionTypeENUM.SOLID Then

                        If HA.ExamineDesignLife And OptIncludeCorrosion Then
                            DpLossCorrosion = H.Dp - 2 * MyRES.TlossSteel(MyN)
                            DpLossCorrosion = Math.Max(DpLossCorrosion, 0)
                            mycalculatedarea = DpLossCorrosion ^ 2
                            ' Area scales with the square of the diameter. For Dp=50 and a loss of
                            ' 5, the ratio is (40/50)² = 0.64 of H.A. The clamp above means a
                            ' total loss gives Sp = 0.
                            Sp = H.A * mycalculatedarea / (H.Dp ^ 2)

                        End If
                        If OptIncludeAeff Then Sp *= Math.Max(HA.Settlement_Aeffect / 100, 0.001)
                    ElseIf H.SectionType = Helical_Anchor.SectionTypeENUM.CHANNEL Then
                        If HA.ExamineDesignLife And OptIncludeCorrosion Then
                            DpLossCorrosion = H.Dp - MyRES.TlossSteel(MyN)
                            DpLossCorrosion = Math.Max(DpLossCorrosion, 0)
                            ' The loss is taken off both the outer and the inner term. The ratio
                            ' is floored at 0, so heavy loss never gives a negative area. For
                            ' Dp=100, Tp=10 and a loss of 1, the ratio is (99²−91²)/(100²−90²) =
                            ' 1520/1900 = 0.8, so Sp = 0.8·H.A.
                            mycalculatedarea_CSPl = DpLossCorrosion ^ 2 - (H.Dp - H.Tp + MyRES.TlossSteel(MyN)) ^ 2
                            mycalculatedarea_CSPr = H.Dp ^ 2 - (H.Dp - H.Tp) ^ 2
                            Sp = H.A * Math.Max(mycalculatedarea_CSPl / mycalculatedarea_CSPr, 0)
                        End If
                        If OptIncludeAeff Then Sp *= Math.Max(HA.Settlement_Aeffect / 100, 0.001)
                    End If
                End If
                ' Stiffness is A·E/L with the unit factors ConvFY and ConvLD. The branch at the
                ' top guarantees L > 0 here.
                Sp = Sp * H.E * MyI.ConvFY / (L * MyI.ConvLD) 'to convert to kPa

            End If

            Return Sp
        End Function

        'Axial Stiffness based on Eff Area method
        Public Function Kaxial_ShaftNH(ByRef MyN As Integer, ByRef L As Double, ByVal sectionId As Integer, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef OptIncludeCorrosion As Boolean, ByRef OptIncludeAeff As Boolean, ByRef Lpos As Double) As Double
            Dim EA As Double = 0
            'axial stiffness is computed based ONLY on ECT section
            EA = ModMain.NonHelicalSections(sectionId).getA(False)
            ' A zero or negative length returns 0, which avoids division by zero.
            If L <= 0 Then
                EA = 0
            Else
                'Compute kA in kPa
                EA = EA * ModMain.NonHelicalSections(sectionId).getE * MyI.ConvFY / (L * MyI.ConvLD) 'to convert to kPa
            End If
            Return EA
        End Function

        'Axial Stiffness based on Eff Area method
        Public Function Kaxial_NH(ByRef NH As Object, ByRef tempL As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef LoadType As Integer, Optional ByVal nonprismatic As Boolean = False, Optional ByVal rescalefactor As Single = 1) As Double
            Dim tempCS As New SectionModule.ConcreteSection(1)
            If nonprismatic Then
                tempCS = NH.getConcreteSection(True, rescalefactor)
            Else
                tempCS = NH.getConcreteSection()
            End If
            ' EA comes from the concrete section and depends on LoadType. It is divided by the
            ' length in converted units.
            Return tempCS.GetEA(MyI, LoadType, CountryLookup.Project3D) / (tempL * MyI.ConvLD)
        End Function

        Public Function calculateCost() As Double
            If Not Me.IsHelical Then
                calculateCostNH()
            End If

        End Function
        Public Function calculateCostNH() As Double
            Dim i As Integer
            For i = 0 To Me.Li.Count - 1

            Next i
            Return 0
        End Function

        Public Function CalculatesinglepileCostGradient() As Double(,)


            Return Nothing
        End Function

        ''' <summary>
        ''' Gets the short code for a bottom cleanout method from its numeric identifier.
        ''' </summary>
        ''' <param name="codeValue">The numeric code (typically stored in the database).</param>
        ''' <returns>The short code string (e.g., "NC") or "Unknown" if not found.</returns>
        ''' <remarks>
        ''' Returns the short code for use in calculations, input fields, or database storage.
        ''' For user-friendly display, use BottomCleanOutDescription instead.
        ''' </remarks>
        Public Shared Function BottomCleanOutCode(ByVal codeValue As Integer) As String
            ' Code 0 returns "Not Defined", which GetBottomCleanOutConstant maps back to 0 only
            ' through its fallback.
            Select Case codeValue
                Case 0 : Return "Not Defined"
                Case 1 : Return "ALP"
                Case 2 : Return "COB"
                Case 3 : Return "HC"
                Case 4 : Return "HP"
                Case 5 : Return "NC"
                Case 6 : Return "UNK"
                Case Else : Return "Unknown"
            End Select
        End Function

        ''' <summary>
        ''' Gets the full description for a bottom cleanout method from its numeric identifier.
        ''' </summary>
        ''' <param name="codeValue">The numeric code.</param>
        ''' <returns>The full descriptive text (e.g., "Not Cleaned") or "Unknown" if not found.</returns>
        ''' <remarks>
        ''' Returns the full descriptive text suitable for UI display or documentation.
        ''' Use BottomCleanOutCode if the short code is needed for logic or input.
        ''' </remarks>
        Public Shared Function BottomCleanOutDescription(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "Not Defined"
                Case 1 : Return "Air-Lift Pump"
                Case 2 : Return "Clean-out Bucket"
                Case 3 : Return "Hand Cleaned"
                Case 4 : Return "Hydraulic Pump"
                Case 5 : Return "Not Cleaned"
                ' Code 6 and out-of-range codes share the text "Unknown". Use BottomCleanOutCode
                ' to tell them apart.
                Case 6 : Return "Unknown"
                Case Else : Return "Unknown"
            End Select
        End Function

        ''' <summary>
        ''' Gets the short code constant for a bottom cleanout method from its code string.
        ''' </summary>
        ''' <param name="cleanOutCode">The short code (e.g., "NC", "UNK", "").</param>
        ''' <returns>The numeric identifier, or 0 if the code is not recognized.</returns>
        ''' <remarks>
        ''' Empty string is treated as 0 (Not Defined).
        ''' </remarks>
        Public Shared Function GetBottomCleanOutConstant(ByVal cleanOutCode As String) As Integer
            If cleanOutCode Is Nothing Then Return 0

            ' Trim and ToUpper make matching insensitive to case and surrounding spaces. Unlike
            ' the other parsers, unrecognised codes return 0 here, not -1, so bad input cannot be
            ' told apart from Not Defined.
            Select Case cleanOutCode.Trim().ToUpper()
                Case "" : Return 0
                Case "ALP" : Return 1
                Case "COB" : Return 2
                Case "HC" : Return 3
                Case "HP" : Return 4
                Case "NC" : Return 5
                Case "UNK" : Return 6
                Case Else : Return 0
            End Select
        End Function


        Public Shared Function ConcretePlacementCode(ByVal codeValue As Integer) As String
            ' Code 0 and out-of-range codes both return "UNK", which parses back to 0.
            Select Case codeValue
                Case 0 : Return "UNK"
                Case 1 : Return "FF"
                Case 2 : Return "T"
                Case Else : Return "UNK"  ' Default fallback
            End Select
        End Function

        Public Shared Function ConcretePlacementDescription(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "Unknown"
                Case 1 : Return "Free fall"
                Case 2 : Return "Tremi"
                Case Else : Return "Unknown"     ' Default fallback
            End Select
        End Function

        Public Shared Function GetConcretePlacementConstant(ByVal placementCode As String) As Integer
            If placementCode Is Nothing Then Return 0 ' Handle null as "Not Defined"

            Select Case placementCode.Trim().ToUpper()
                Case "" : Return 0   ' Handle empty as "Not Defined"
                Case "UNK" : Return 0
                Case "FF" : Return 1
                Case "T" : Return 2
                ' -1 marks an unrecognised code, while null, empty and "UNK" all give 0.
                Case Else : Return -1  ' Handle unrecognized placement codes
            End Select
        End Function

        ''' <summary>
        ''' These numbers are stored values, and GetConstructionMethodConstant must mirror this
        ''' table. The same short text means different numbers in other tables: "SP" is 20 here, 5
        ''' in ConstructionMethodShortCode and 13 in DeepFoundationTypeCodeShort.
        ''' </summary>
        Public Shared Function ConstructionMethodCode(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "UNK"         ' UNKNOWN
                Case 1 : Return "ACNP"        ' Auger Cast Pile Construction (No Casing)
                Case 2 : Return "DS"          ' DRILLED SHAFT
                Case 3 : Return "DSD"         ' Drilled Shaft Dry
                Case 4 : Return "DSOSC"       ' DS Oscillator
                Case 5 : Return "DSRC"        ' DS Reverse Circulation
                Case 6 : Return "DSRO"        ' DS Rotator
                Case 7 : Return "DSWB"        ' DS Wet with Bentonite
                Case 8 : Return "DSWBC"       ' DS Wet with Bentonite (Temp Casing)
                Case 9 : Return "DSWP"        ' DS Wet with Polymer Slurry
                Case 10 : Return "DSWPC"      ' DS Wet with Polymer Slurry (Temp Casing)
                Case 11 : Return "DSWW"       ' DS Wet with Water
                Case 12 : Return "DSWWC"      ' DS Wet with Water (Temp Casing)
                Case 13 : Return "FCC"        ' Franki Pile Construction (No Casing)
                Case 14 : Return "ID"         ' Impact Driven Only
                Case 15 : Return "JACK"       ' Jacked
                Case 16 : Return "JET"        ' Jetted
                Case 17 : Return "JETID"      ' Jetted & Impact Driven
                Case 18 : Return "MDC"        ' Mandrel Driven Concrete Filled (H-sections)
                Case 19 : Return "MIP"        ' Micro-pile Construction
                Case 20 : Return "SP"         ' Screw Piles
                Case 21 : Return "VD"         ' Vibrated Only
                Case 22 : Return "VDID"       ' Vibrated & Impact Driven
                Case 23 : Return "HEL"        ' Helical
                Case Else : Return "UNK"      ' Default fallback
            End Select
        End Function

        Public Shared Function ConstructionMethodDescription(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "Unknown"
                Case 1 : Return "Auger Cast Pile Construction"
                Case 2 : Return "Drilled Shaft"
                Case 3 : Return "Drilled Shaft Dry"
                Case 4 : Return "Drilled Shaft Oscillator"
                Case 5 : Return "Drilled Shaft Reverse Circulation"
                Case 6 : Return "Drilled Shaft Rotator"
                Case 7 : Return "Drilled Shaft Wet with Bentonite"
                Case 8 : Return "Drilled Shaft Wet with Bentonite (Temp Casing)"
                Case 9 : Return "Drilled Shaft Wet with Polymer Slurry"
                Case 10 : Return "Drilled Shaft Wet with Polymer Slurry (Temp Casing)"
                Case 11 : Return "Drilled Shaft Wet with Water"
                Case 12 : Return "Drilled Shaft Wet with Water (Temp Casing)"
                Case 13 : Return "Franki Pile Construction"
                Case 14 : Return "Impact Driven Only"
                Case 15 : Return "Jacked"
                Case 16 : Return "Jetted"
                Case 17 : Return "Jetted and Impact Driven"
                Case 18 : Return "Mandrel Driven Concrete Filled"
                Case 19 : Return "Micro Pile Construction"
                Case 20 : Return "Screw Piles"
                Case 21 : Return "Vibrated Only"
                Case 22 : Return "Vibrated and Impact Driven"
                Case 23 : Return "Helical"
                Case Else : Return "Unknown"
            End Select
        End Function

        ''' <summary>
        ''' Maps a ConstructionMethodCode number to a foundation type text. An empty string means no
        ''' type is assigned, and codes 3 to 12 all give "BC".
        ''' </summary>
        Public Shared Function ConstructionMethodFoundationType(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return ""
                Case 1 : Return "AC"
                Case 2 : Return "BCLegacy"
                Case 3 : Return "BC"
                Case 4 : Return "BC"
                Case 5 : Return "BC"
                Case 6 : Return "BC"
                Case 7 : Return "BC"
                Case 8 : Return "BC"
                Case 9 : Return "BC"
                Case 10 : Return "BC"
                Case 11 : Return "BC"
                Case 12 : Return "BC"
                Case 13 : Return "FC"
                Case 14 : Return ""
                Case 15 : Return ""
                Case 16 : Return ""
                Case 17 : Return "ST"
                Case 18 : Return "MDC"
                Case 19 : Return "MI"
                Case 20 : Return "SP"
                Case 21 : Return ""
                Case 22 : Return ""
                Case 23 : Return ""
                Case Else : Return ""
            End Select
        End Function

        ''' <summary>
        ''' Callers must handle -1 (unrecognised text) separately from 0 (null, empty or "UNK").
        ''' </summary>
        Public Shared Function GetConstructionMethodConstant(ByVal methodCode As String) As Integer
            If methodCode Is Nothing Then Return 0    ' Handle null as "Not Defined"

            Select Case methodCode.Trim().ToUpper()
                Case "" : Return 0                    ' Empty as "Not Defined"
                Case "UNK" : Return 0                ' Unknown as "Not Defined"
                Case "ACNP" : Return 1
                Case "DS" : Return 2
                Case "DSD" : Return 3
                Case "DSOSC" : Return 4
                Case "DSRC" : Return 5
                Case "DSRO" : Return 6
                Case "DSWB" : Return 7
                Case "DSWBC" : Return 8
                Case "DSWP" : Return 9
                Case "DSWPC" : Return 10
                Case "DSWW" : Return 11
                Case "DSWWC" : Return 12
                Case "FCC" : Return 13
                Case "ID" : Return 14
                Case "JACK" : Return 15
                Case "JET" : Return 16
                Case "JETID" : Return 17
                Case "MDC" : Return 18
                Case "MIP" : Return 19
                Case "SP" : Return 20
                Case "VD" : Return 21
                Case "VDID" : Return 22
                Case "HEL" : Return ConstructionMethodCOde_HEL

                Case Else : Return -1
            End Select
        End Function

        Public Shared Function GetFHWAconstructionMethodCodeFromGeneralTYpe(ByRef MyGeneralType As Integer, ByRef MyType As Integer) As Integer
            ' General type 0 maps by MyType, and shallow types not listed fall through to 0. Every
            ' MyType under general type 1 returns 5. Any other general type returns 0.
            If MyGeneralType = 0 Then
                'Shallow
                Select Case MyType
                    Case 4
                        Return 2
                    Case 1, 3
                        Return 3
                    Case 5
                        Return 1
                    Case 2
                        Return 4
                End Select
            ElseIf MyGeneralType = 1 Then
                'Deep
                Select Case MyType
                    Case Else
                        Return 5
                End Select

            End If
            'default
            Return 0
        End Function

        Public Shared Function ConstructionMethodShortCode(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "Not Defined"
                Case 1 : Return "ACNP"
                Case 2 : Return "CIP"
                Case 3 : Return "DS"
                Case 4 : Return "ID"
                Case 5 : Return "SP"
                Case 6 : Return "HEL"
                Case Else : Return "Unknown"
            End Select

        End Function

        Public Shared Function ConstructionMethodShortDescription(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "Not Defined"
                Case 1 : Return "Auger Cast"
                Case 2 : Return "Cast-In-Place"
                Case 3 : Return "Drilled Shaft"
                Case 4 : Return "Impact Driven"
                Case 5 : Return "Screw Pile"
                Case 6 : Return "Helical Pile"
                Case Else : Return "Unknown"
            End Select

        End Function

        Public Shared Function GetConstructionMethodShortConstant(ByVal methodCode As String) As Integer
            ' methodCode must not be Nothing, since Trim is called without a null check. Only ""
            ' parses to 0; the "Not Defined" text from ConstructionMethodShortCode gives -1.
            Select Case methodCode.Trim().ToUpper()
                Case "" : Return 0 ' "Not Defined"
                Case "ACNP" : Return 1
                Case "CIP" : Return 2
                Case "DS" : Return 3
                Case "ID" : Return 4
                Case "SP" : Return 5
                Case "HEL" : Return 6
                Case Else : Return -1
            End Select

        End Function


        Public Shared Function DeepFoundationGeometryCode(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "Not Defined"
                Case 1 : Return "U"
                Case 2 : Return "V"
                Case Else : Return "Unknown"
            End Select
        End Function

        Public Shared Function DeepFoundationGeometryDescription(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "Not Defined"
                Case 1 : Return "Uniform"
                Case 2 : Return "Variable"
                Case Else : Return "Unknown"
            End Select
        End Function

        Public Shared Function GetDeepFoundationGeometryConstant(ByVal geometryCode As String) As Integer
            ' This has the same precondition and round-trip limits as
            ' GetConstructionMethodShortConstant: input must be non-null, "" gives 0 and anything
            ' unrecognised gives -1.
            Select Case geometryCode.Trim().ToUpper()
                Case "" : Return 0  ' "Not Defined"
                Case "U" : Return 1
                Case "V" : Return 2
                Case Else : Return -1
            End Select

        End Function


        Public Shared Function DeepFoundationTypeCodeShort(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "Not Defined"
                Case 1 : Return "AC"
                Case 2 : Return "BC"
                Case 3 : Return "CC"
                Case 4 : Return "CMP"
                Case 5 : Return "FC"
                Case 6 : Return "HEL"
                Case 7 : Return "M"
                Case 8 : Return "MI"
                Case 9 : Return "OC"
                Case 10 : Return "RC"
                Case 11 : Return "SC"
                Case 12 : Return "SH"
                Case 13 : Return "SP"
                Case 14 : Return "SPC"
                Case 15 : Return "SPO"
                Case 16 : Return "ST"
                Case 17 : Return "T"
                Case Else : Return "Unknown"
            End Select
        End Function

        Public Shared Function DeepFoundationTypeDescription(ByVal codeValue As Integer) As String
            Select Case codeValue
                Case 0 : Return "Not Defined"
                Case 1 : Return "Auger Cast"
                Case 2 : Return "Drilled Shaft, Caisson, or Pier"
                Case 3 : Return "Concrete Cylinder (hollow)"
                Case 4 : Return "Composite"
                Case 5 : Return "Franki"
                Case 6 : Return "Helical Pile"
                Case 7 : Return "Monotube"
                Case 8 : Return "Micropile"
                Case 9 : Return "Octogonal Concrete"
                Case 10 : Return "Round Concrete (solid)"
                Case 11 : Return "Square Concrete"
                Case 12 : Return "Steel H-Pile"
                Case 13 : Return "Screw"
                Case 14 : Return "Steel Pipe Closed"
                Case 15 : Return "Steel Pipe Open"
                Case 16 : Return "Step Tapered"
                Case 17 : Return "Timber"
                Case Else : Return "Unknown"
            End Select
        End Function


    End Class


#Region "Properties"

#End Region

#Region "Methods"

#End Region

End Module
