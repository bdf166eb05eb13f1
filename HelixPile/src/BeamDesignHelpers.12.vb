Partial Module BeamDesignHelpers

    Partial Public Class WalerSupport

        ' Waler beam optimization is disabled (its callers, the support redesign, report so): the
        ' waler support is left as it is.
        Public Sub OptimizeWalerSupport(ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef ActiveDS As Integer, ByRef SupportID As Integer, ByRef Project As CountryLookup.ProjectModel)
        End Sub

        ''' <summary>
        ''' Picks the stiffness routine by UseHydraulicWalers. SectionIndex indexes whichever list
        ''' is used, so it must be valid for Hyd_Sections in hydraulic mode and for waleSections
        ''' otherwise. The chosen routine overwrites outstr with the derivation text.
        ''' </summary>
        Public Function ReturnEquivalentLateralSpringStiffness(ByRef dc As ProjectInfoHelper.ProjectInfo2, ByRef waleSections As List(Of WaleSectionModule.WaleSection), ByRef Hyd_Sections As List(Of BeamJackModule.JackBeam), ByRef outstr As String, ByRef MatProp As CountryLookup.ProjectModel) As Double
            If UseHydraulicWalers = True Then
                Return ReturnEquivalentLateralSpringStiffness_HYD(dc, Hyd_Sections(SectionIndex), outstr)
            Else
                Return ReturnEquivalentLateralSpringStiffness_WaleSec(dc, waleSections(SectionIndex), outstr, MatProp)
            End If
        End Function

        ''' <summary>
        ''' Builds the spring stiffness k* from the section's E, Ixx and A after scaling them into
        ''' the project unit system. The formula is picked by this support's own Type and
        ''' BendingType (not the section's d.Type), and the steel or concrete stiffness modifier is
        ''' applied last. outstr is rebuilt from scratch as two report lines.
        ''' </summary>
        Public Function ReturnEquivalentLateralSpringStiffness_WaleSec(ByRef dc As ProjectInfoHelper.ProjectInfo2, ByRef d As WaleSectionModule.WaleSection,
                                                                 ByRef outstr As String, ByRef MatProp As CountryLookup.ProjectModel) As Double
            Dim E As Double, Ixx As Double, A As Double, gamma As Double
            ' Steel sections (d.Type 0) take E from the steel material and multiply Ixx and A by
            ' nBeams when several beams act together. Concrete sections (d.Type 1) use the slab
            ' properties. Any other d.Type leaves E, Ixx and A at zero.
            Select Case d.Type
                Case 0
                    E = MatProp.Steel(d.SteelMatIndex).E
                    Ixx = d.BM.Ixx
                    A = d.BM.A
                    If d.UseMultipleBeams = True Then
                        Ixx = Ixx * d.nBeams
                        A = A * d.nBeams
                    End If
                Case 1
                    E = MatProp.Concrete(d.ConcMatIndex).E
                    Ixx = d.SL.MomentOfInertiaX
                    A = d.SL.Area
            End Select
            ' Only E is converted per unit system: systems 1, 3, 5 and 6 multiply it by
            ' Ratio/Span², system 2 by Width, and system 4 or any unlisted value leaves it as
            ' stored.
            Select Case dc.UnitSystem
                Case 1
                    E = E * dc.Ratio / dc.Span ^ 2
                Case 2
                    E = E * dc.Width
                Case 3
                    E = E * dc.Ratio / dc.Span ^ 2
                Case 4
                    E = E
                Case 5
                    E = E * dc.Ratio / dc.Span ^ 2
                Case 6
                    E = E * dc.Ratio / dc.Span ^ 2
            End Select
            ' Span acts as a length scale here: area goes with its square and the second moment
            ' with its fourth power, so Span = 2 makes A four times and Ixx sixteen times larger.
            A = A * dc.Span ^ 2
            Ixx = Ixx * dc.Span ^ 4
            gamma = 9.81

            ' Type 0 walers use bending stiffness: 384·E·I·g/(60·L⁴) for BendingType 0 and
            ' 384·E·I·g/L⁴ for BendingType 1. With E = 200e6, I = 1e-4 and L = 4, the first gives
            ' 7.534e7/15360 ≈ 4905 and the second sixty times that, ≈ 294300.
            Select Case Type
                Case 0
                    Select Case BendingType
                        Case 0
                            ReturnEquivalentLateralSpringStiffness_WaleSec = 384 * E * Ixx * gamma / (60 * Length ^ 4)
                            ' Math.Round rejects more than 15 decimal digits, so the Ixx digits
                            ' are capped at 10 here.
                            outstr = "k*=0.9*" & Math.Round(E, 1) & " (kN/m2)*" & Math.Round(Ixx, Math.Min(dc.Rounding + 6, 10)) & " (m4)*9.81/(60 (kN/m3)*" & Math.Round(Length, 3) & " (m)^4)=" & Math.Round(ReturnEquivalentLateralSpringStiffness_WaleSec, 8)
                        Case 1
                            ReturnEquivalentLateralSpringStiffness_WaleSec = 384 * E * Ixx * gamma / Length ^ 4
                            outstr = "k*=0.9*" & Math.Round(E, 1) & " (kN/m2)*" & Math.Round(Ixx, dc.Rounding + 6) & " (m4)*9.81/(" & Math.Round(Length, 3) & " (m)^4)=" & Math.Round(ReturnEquivalentLateralSpringStiffness_WaleSec, 8)
                    End Select
                ' Types 1 and 2 use axial stiffness E·A·g/θ², with θ taken directly from Radius;
                ' E·A = 1e6 and Radius = 2 give 1e6·9.81/4 = 2452500. A Type outside 0–2 leaves
                ' the result at zero and outstr as the caller passed it.
                Case 1, 2
                    Dim theta As Double
                    theta = Radius
                    ReturnEquivalentLateralSpringStiffness_WaleSec = E * A * gamma / theta ^ 2
                    outstr = "k*=" & Math.Round(E, 1) & " (kN/m2)*" & Math.Round(A, dc.Rounding + 6) & " (m4)*9.81/(" & Math.Round(theta, 3) & " (rad)^2)=" & Math.Round(ReturnEquivalentLateralSpringStiffness_WaleSec, 8)

            End Select
            outstr = outstr & vbNewLine
            ' The modifier is the field divided by 88: StiffModifySteel = 44 halves k, and 88
            ' leaves it unchanged. It is chosen by section material (d.Type); an unmatched d.Type
            ' applies no modifier and appends nothing.
            Select Case d.Type
                Case 0
                    outstr = outstr & "k*steel =" & Math.Round(ReturnEquivalentLateralSpringStiffness_WaleSec, 6) & " (kN/m2)*" & Math.Round(StiffModifySteel / 88, 2) & "="
                    ReturnEquivalentLateralSpringStiffness_WaleSec *= StiffModifySteel / 88
                    outstr = outstr & "=" & Math.Round(ReturnEquivalentLateralSpringStiffness_WaleSec, 8)
                Case 1
                    outstr = outstr & "k*conc =" & Math.Round(ReturnEquivalentLateralSpringStiffness_WaleSec, 6) & " (kN/m2)*" & Math.Round(StiffModifyConc / 88, 2) & "="
                    ReturnEquivalentLateralSpringStiffness_WaleSec *= StiffModifyConc / 88
                    outstr = outstr & Math.Round(ReturnEquivalentLateralSpringStiffness_WaleSec, 8)
            End Select
            outstr = outstr & vbNewLine

            Return ReturnEquivalentLateralSpringStiffness_WaleSec
        End Function

        ''' <summary>
        ''' Same derivation as ReturnEquivalentLateralSpringStiffness_WaleSec, but E, Ixx and A come
        ''' from the jack beam's PrimaryBeam, and the steel modifier always applies. With no Return
        ''' statement, the caller receives the value left in the function-name variable.
        ''' </summary>
        Public Function ReturnEquivalentLateralSpringStiffness_HYD(ByRef dc As ProjectInfoHelper.ProjectInfo2, ByRef d As BeamJackModule.JackBeam,
                                                                 ByRef outstr As String) As Double
            Dim E As Double = d.PrimaryBeam.E, Ixx As Double = d.PrimaryBeam.Ixx, A As Double = d.PrimaryBeam.A, gamma As Double
            If d.UseMultipleBeams = True Then
                Ixx = Ixx * d.nBeams
                A = A * d.nBeams
            End If
            Select Case dc.UnitSystem
                Case 1
                    E = E * dc.Ratio / dc.Span ^ 2
                Case 2
                    E = E * dc.Width
                Case 3
                    E = E * dc.Ratio / dc.Span ^ 2
                Case 4
                    E = E
                Case 5
                    E = E * dc.Ratio / dc.Span ^ 2
                Case 6
                    E = E * dc.Ratio / dc.Span ^ 2
            End Select
            A = A * dc.Span ^ 2
            Ixx = Ixx * dc.Span ^ 4

            gamma = 9.81

            Select Case Type
                Case 0
                    Select Case BendingType
                        Case 0
                            ReturnEquivalentLateralSpringStiffness_HYD = 384 * E * Ixx * gamma / (60 * Length ^ 4)
                            outstr = "k*=0.9*" & Math.Round(E, 1) & " (kN/m2)*" & Math.Round(Ixx, Math.Min(dc.Rounding + 6, 10)) & " (m4)*9.81/(60 (kN/m3)*" & Math.Round(Length, 3) & " (m)^4)=" & Math.Round(ReturnEquivalentLateralSpringStiffness_HYD, 8)
                        Case 1
                            ReturnEquivalentLateralSpringStiffness_HYD = 384 * E * Ixx * gamma / Length ^ 4
                            outstr = "k*=0.9*" & Math.Round(E, 1) & " (kN/m2)*" & Math.Round(Ixx, dc.Rounding + 6) & " (m4)*9.81/(" & Math.Round(Length, 3) & " (m)^4)=" & Math.Round(ReturnEquivalentLateralSpringStiffness_HYD, 8)
                    End Select
                Case 1, 2
                    Dim theta As Double
                    theta = Radius
                    ReturnEquivalentLateralSpringStiffness_HYD = E * A * gamma / theta ^ 2
                    outstr = "k*=" & Math.Round(E, 1) & " (kN/m2)*" & Math.Round(A, dc.Rounding + 6) & " (m4)*9.81/(" & Math.Round(theta, 3) & " (rad)^2)=" & Math.Round(ReturnEquivalentLateralSpringStiffness_HYD, 8)

            End Select
            outstr = outstr & vbNewLine
            outstr = outstr & "k*steel =" & Math.Round(ReturnEquivalentLateralSpringStiffness_HYD, 6) & " (kN/m2)*" & Math.Round(StiffModifySteel / 88, 2) & "="
            ReturnEquivalentLateralSpringStiffness_HYD *= StiffModifySteel / 88
            outstr = outstr & "=" & Math.Round(ReturnEquivalentLateralSpringStiffness_HYD, 8)
            outstr = outstr & vbNewLine

        End Function

        ''' <summary>
        ''' Shared helper that appends a level. When one already existed, it calls Copy on the
        ''' previous level with the new one as its argument before renaming. Names use the
        ''' zero-based index, so the first level is "LEVEL 0" and the third "LEVEL 2".
        ''' </summary>
        Public Shared Sub AddWaleSupport(ByRef w As List(Of WalerSupport))
            w.Add(New WalerSupport)
            Dim i = w.Count - 1
            If i > 0 Then w(i - 1).Copy(w(i))
            w(i).Name = "LEVEL " & i
        End Sub

        ''' <summary>
        ''' Writes one support as text: Name and Type on the first line, eleven geometry and
        ''' stiffness fields on the second, and UseHydraulicWalers on a third line only when version
        ''' v is 7.2 or later. The field order must match FromString exactly. An empty Name is
        ''' replaced with "Wale Level" on the object itself, not just in the output.
        ''' </summary>
        Public Function ToString(ByRef spr As String, ByRef v As Double) As String
            Dim s As String
            If Name = "" Then Name = "Wale Level"
            s = Name & spr & Type & vbNewLine                              'added for transition detection
            s = s & Width & spr & BendingType & spr & eccMin & spr & eccPercent & spr & Length & spr & VerticalLength & spr & Radius & spr & RadiusType & spr & SectionIndex & spr & StiffModifyConc & spr & StiffModifySteel & vbNewLine 'changed for v3
            If v >= 7.2 Then s += UseHydraulicWalers & vbNewLine
            Return s
        End Function

        ''' <summary>
        ''' Reads the fields back in the order ToString writes them. GetTextToCharNew advances cnt
        ''' past each token, so every read depends on the one before it. Type and StiffModifySteel
        ''' stop at vbCr because they close a line. For v below 7.2, UseHydraulicWalers is not read
        ''' and keeps its current value.
        ''' </summary>
        Public Sub FromString(ByRef s As String, ByRef spr As String, ByRef v As Double, ByRef cnt As Integer)
            Name = UnitConversions.GetTextToCharNew(s, cnt, spr)
            Type = UnitConversions.GetTextToCharNew(s, cnt, vbCr)          'added for transition detection
            Width = UnitConversions.GetTextToCharNew(s, cnt, spr)
            BendingType = UnitConversions.GetTextToCharNew(s, cnt, spr)
            eccMin = UnitConversions.GetTextToCharNew(s, cnt, spr)      'changed for v3 
            eccPercent = UnitConversions.GetTextToCharNew(s, cnt, spr)
            Length = UnitConversions.GetTextToCharNew(s, cnt, spr)
            VerticalLength = UnitConversions.GetTextToCharNew(s, cnt, spr)
            Radius = UnitConversions.GetTextToCharNew(s, cnt, spr)
            RadiusType = UnitConversions.GetTextToCharNew(s, cnt, spr)
            SectionIndex = UnitConversions.GetTextToCharNew(s, cnt, spr)
            StiffModifyConc = UnitConversions.GetTextToCharNew(s, cnt, spr)
            StiffModifySteel = UnitConversions.GetTextToCharNew(s, cnt, vbCr)
            If v >= 7.2 Then
                UseHydraulicWalers = UnitConversions.GetTextToCharNew(s, cnt, vbCr)
            End If
        End Sub

        ''' <summary>
        ''' Writes a header holding Count − 1, then each support's text, then a closing blank line.
        ''' Three supports produce "Braces2Number"; an empty list produces "Braces-1Number" and no
        ''' entries.
        ''' </summary>
        Public Function WaleSupportsToString(ByRef w As List(Of WalerSupport), ByRef spr As String, ByRef v As Double) As String
            Dim s As String
            s = "Braces"
            Dim nWale As Integer = w.Count - 1
            s = s & nWale & "Number" & vbNewLine
            If nWale >= 0 Then
                Dim ss As String
                For i = 0 To nWale
                    ss = w(i).ToString(spr, v)
                    s = s & ss
                Next
            End If
            s = s & vbNewLine
            Return s
        End Function

    End Class

End Module
