Imports DeepEx

Partial Module SlopeStability
    ''' <summary>
    ''' fb is placed between each label and its value in the trace and record strings built below.
    ''' </summary>
    Private ReadOnly fb As String = HiddenNames.fb


    ''' <summary>
    ''' Builds the section record for a strut support. The required area is the strut's equivalent
    ''' area divided by a stage-dependent divisor eqA and by spacing. It is optionally projected by
    ''' the cosine of the plane angle and scaled by the stiffness percentage. Prestress is handled
    ''' per spacing the same way. An explanatory trace goes into Strs_TRUS_Hyd unless
    ''' FootingLoadFactors.IsEnabled.
    ''' </summary>
    Public Function PAR_GEN_TRUS_HYD(ByRef [ctype] As String, ByRef s As SoilReinforcement.Support, ByRef bs As StrutModel.Strut, ByRef zlabel As String, ByVal FromParams As Boolean, ByVal StageIndex As Integer, ByVal StageIndex_VB As Integer, ByRef p As ProjectInfoHelper.ProjectInfo2, ByRef Strs_TRUS_Hyd As String, ByRef ss As String, ByRef DrawStiffness As Boolean, ByRef sc As CountryLookup.ProjectModel) As String
        Dim eqA As Double = BinaryResources.GetDouble(305)

        If StageIndex_VB = 2 Then
            eqA = BinaryResources.GetDouble(236)
        End If

        ' Above stage value 2, the divisor is a resource constant over a power of Span. It
        ' replaces the value set for stage 2.
        If StageIndex_VB > 2 Then
            eqA = BinaryResources.GetDouble(9) / (p.Span ^ BinaryResources.GetDouble(11))
        End If

        ' The equivalent area uses the support's free length and the modulus of the project's
        ' first steel entry.
        Dim EquivLorAnchorArea As Double = bs.ReturnEquivalenArea(s.Lfree, sc.Steel(0).E)
        Dim As_req As Double = EquivLorAnchorArea / eqA / s.Spacing
        Dim P0_ As Double
        Dim Prest As Double

        ' P0_ keeps the total prestress for the trace, while Prest is per unit spacing. Without
        ' prestress, P0_ stays 0 and Prest takes a resource value.
        If s.IsPrestressed(StageIndex) Then
            P0_ = s.Prestress(StageIndex)
            Prest = s.Prestress(StageIndex) / s.Spacing
        End If
        If Not s.IsPrestressed(StageIndex) Then
            Prest = BinaryResources.GetDouble(8)
        End If

        Dim eqAsec As String

        If FromParams Then
            eqAsec = cAformat
        Else
            eqAsec = cAformat_brief
        End If

        ' Non-elastic struts always use the brief format, whatever FromParams says.
        If Not bs.MainStrutSection.ModelAsElastic Then
            eqAsec = cAformat_brief
        End If

        ' When DrawStiffness is False, t and tt stay Nothing. Visual Basic's & treats Nothing as
        ' an empty string, so the trace just omits the angle captions.
        Dim t, tt As String
        Dim PlaneCos As Double = BinaryResources.GetDouble(9)
        If DrawStiffness Then
            PlaneCos = Math.Cos(s.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            ' Area and prestress are both reduced by the same cosine, so a 0° plane angle leaves
            ' them unchanged.
            As_req = As_req * PlaneCos
            t = cAngleSym & GeometryHelpers.CaptionText & " = " & Math.Round(s.AnglePlane, 2) & cAngleDegSym
            tt = cAngleSym & GeometryHelpers.CaptionText & cAngleDegSym
            Prest = Prest * PlaneCos
        End If

        Dim dwg_stiffness As Double = s.StiffAdjustPercent / BinaryResources.GetDouble(88)
        If Not s.AdjustStiffness Then
            dwg_stiffness = BinaryResources.GetDouble(9)
        End If

        As_req = As_req * dwg_stiffness

        If Not FootingLoadFactors.IsEnabled Then
            Strs_TRUS_Hyd = ss & "No." & s.Elevation & " (" & p.Panel & ")@" & bs.Name & "@"
            ' Double members omit the stiffness-percent entry from the trace, but As_req is still
            ' scaled by it.
            If Not bs.MainStrutSection.IsDoubleMember Then
                Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & cLineBreak
                Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & scolon & tt & "Stiffness_adjust_percent" & fb & Math.Round(dwg_stiffness, 3) & cPersent & fb & t & Math.Round(EquivLorAnchorArea, 4) & p.Texture & " = " & eqA & p.Texture & scolon & "num_hrz" & fb & p.Panel & scolon & "s" & fb & s.Spacing & scolon & p.Panel & scolon & "As_req" & fb & As_req & p.Panel & "@"
            Else
                Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & cLineBreak
                Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & scolon & tt & fb & t & Math.Round(EquivLorAnchorArea, 4) & p.Texture & " = " & eqA & p.Texture & scolon & "num_hrz" & fb & p.Panel & scolon & "s" & fb & s.Spacing & scolon & p.Panel & scolon & "As_req" & fb & As_req & p.Panel & "@"
            End If
            Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & "Prest" & fb & Math.Round(P0_, 3) & scolon & p.Material & scolon & "As" & fb & Math.Round(s.Spacing, 3) & scolon & p.Panel & scolon & "As,eff" & fb & Prest & scolon & p.Material & scolon & "ea_as,var" & fb & p.Panel & scolon & scolon
        End If

        Dim P0 As Double
        Dim Act As Integer

        If Not bs.MainStrutSection.ModelAsElastic Then
            ' Takes the first active stage. Its Pult is negated, divided by spacing, rounded to 4
            ' places, then projected. Act keeps that stage index for the trace line below.
            For Act = 0 To s.IsActive.GetUpperBound(0)
                If s.IsActive(Act) Then P0 = Math.Round(-s.Pult(Act) / s.Spacing, 4) * PlaneCos : Exit For
            Next
            If Not FootingLoadFactors.IsEnabled Then
                Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & cAformat & fb & t & Math.Round(-s.Pult(Act), 3) & scolon & p.Material & scolon & "As" & fb & Math.Round(s.Spacing, 3) & scolon & p.Panel & scolon & "As,eff" & fb & P0 & scolon & p.Material & scolon & "ea_as,var" & fb & p.Panel & scolon & scolon
            End If
        Else
            If Not FootingLoadFactors.IsEnabled Then
                Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & "element" & fb & "_Area_Direct_Get_add" & cComma & fb & "_ea_as" & fb & cEleAreaAsMin & cComma & fb & "_As_pan" & fb & cNumTiny & scolon & scolon
            End If
            ' Elastic struts get the resource value as P0 instead of a capacity.
            P0 = BinaryResources.GetDouble(8)
        End If
        Dim extstr As String = ""
        If s.IsSlave Then
            extstr = cSlave
        End If

        ' Record order: section tag, ctype, elevation, zlabel, As_req to 6 places, format, Prest,
        ' P0, the tiny-number constant, then the slave marker.
        Return ss & "section" & fb & [ctype] & scolon & s.Elevation & scolon & zlabel & scolon & Math.Round(As_req, 6) & scolon & eqAsec & scolon & Prest & scolon & P0 & scolon & cNumTiny & scolon & extstr & scolon
    End Function

    ''' <summary>
    ''' Tieback counterpart of PAR_GEN_TRUS_HYD. It takes the area directly from the tieback's Afree
    ''' and the capacity from Pult at StageIndex. It always writes the trace, and it starts the
    ''' result with cSection and ends it with an extra separator.
    ''' </summary>
    Public Function PAR_GEN_TRUS_FromTieback(ByRef [ctype] As String, ByRef s As SoilReinforcement.Support, ByRef bs As Calculations.Tieback, ByRef zlabel As String, ByVal FromParams As Boolean, ByVal StageIndex As Integer, ByVal StageIndex_VB As Integer, ByRef p As ProjectInfoHelper.ProjectInfo2, ByRef Strs_TRUS_Hyd As String, ByRef ss As String, ByRef DrawStiffness As Boolean) As String
        Dim eqA As Double = BinaryResources.GetDouble(305)

        If StageIndex_VB = 2 Then
            eqA = BinaryResources.GetDouble(236)
        End If

        If StageIndex_VB > 2 Then
            eqA = BinaryResources.GetDouble(9) / (p.Span ^ BinaryResources.GetDouble(11))
        End If

        Dim As_req As Double = bs.Afree / eqA / s.Spacing
        Dim P0_ As Double
        Dim Prest As Double

        If s.IsPrestressed(StageIndex) Then
            P0_ = s.Prestress(StageIndex)
            Prest = s.Prestress(StageIndex) / s.Spacing
        End If
        If Not s.IsPrestressed(StageIndex) Then
            Prest = BinaryResources.GetDouble(8)
        End If


        Dim eqAsec As String

        If FromParams Then
            eqAsec = cTiebackFormat
        Else
            eqAsec = cTiebackFormat_brief
        End If

        ' The capacity per spacing comes from the given stage, not from a search over IsActive as
        ' in the strut version.
        Dim FreeBondP0 As Double = Math.Round(s.Pult(StageIndex) / s.Spacing, 4)
        Dim P0, Palt As String
        Dim PlaneCos As Double = BinaryResources.GetDouble(9)

        If DrawStiffness Then
            PlaneCos = Math.Cos(s.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            As_req = As_req * PlaneCos
            ' Here P0 and Palt hold angle caption text, not forces. FreeBondP0 carries the force
            ' value.
            P0 = cAngleSym & GeometryHelpers.CaptionText & " = " & Math.Round(s.AnglePlane, 2) & cAngleDegSym
            Palt = cAngleSym & GeometryHelpers.CaptionText & cAngleDegSym
            Prest = Prest * PlaneCos
            FreeBondP0 = FreeBondP0 * PlaneCos
        End If

        Dim dwg_stiffness As Double = s.StiffAdjustPercent / BinaryResources.GetDouble(88)
        If Not s.AdjustStiffness Then
            dwg_stiffness = BinaryResources.GetDouble(9)
        End If

        As_req = As_req * dwg_stiffness

        Strs_TRUS_Hyd = ss & "No." & s.Elevation & cFrom & bs.Name & "@ha" & cEqual & cAng45 & "@"
        Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & cLineBreak
        Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & scolon & Palt & "Stiffness_adjust_percent" & fb & Math.Round(dwg_stiffness, 3) & cPersent & fb & P0 & Math.Round(bs.Afree, 4) & p.Texture & " = " & eqA & p.Texture & scolon & "num_hrz" & fb & p.Panel & scolon & "s" & fb & s.Spacing & scolon & p.Panel & scolon & "As_req" & fb & As_req & p.Panel & scolon & scolon
        Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & "Prest" & fb & Palt & fb & P0 & Math.Round(P0_, 3) & scolon & p.Material & scolon & "As" & fb & Math.Round(s.Spacing, 3) & scolon & p.Panel & scolon & "As,eff" & fb & Prest & scolon & p.Material & scolon & "ea_as,var" & fb & p.Panel & scolon & scolon

        ' Wire tiebacks record the direct-area element line, and their capacity value is replaced
        ' by the resource value.
        If Not bs.UseWire Then
            Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & cLength & fb & Palt & fb & P0 & Math.Round(s.Pult(StageIndex), 3) & scolon & p.Material & scolon & "As" & fb & Math.Round(s.Spacing, 3) & scolon & p.Panel & scolon & "As,eff" & fb & FreeBondP0 & scolon & p.Material & scolon & "ea_as,var" & fb & p.Panel & scolon & scolon
        Else
            Strs_TRUS_Hyd = Strs_TRUS_Hyd & ss & "element" & fb & "_Ap_Direct_Get_add" & cComma & fb & "_ea_as" & fb & cEleAreaAsMin & cComma & fb & "_As_pan" & fb & cNumTiny & scolon & scolon
            FreeBondP0 = BinaryResources.GetDouble(8)
        End If

        Dim extstr As String = ""
        If s.IsSlave Then
            extstr = cSlave
        End If

        Return cSection & fb & [ctype] & scolon & s.Elevation & scolon & zlabel & scolon & Math.Round(As_req, 6) & scolon & eqAsec & scolon & Prest & scolon & FreeBondP0 & scolon & cNumTiny & scolon & extstr & scolon & scolon
    End Function

End Module
