' Builds a text record and a matching report of the passive-pressure inputs at one soil point,
' writing into a string passed by reference and into a FractionBuilder. The routine reads the
' elevation at index i from the solver and the soil layer at index j. It then takes one of two
' paths: a short depth-only path, or a branch chosen by mn. Branches 0, 3, 4, 5 and 6 pass the
' coefficient work and its report lines to EarthPressure routines. Both RecordXML and EC7 keep
' growing across calls, so the caller owns their contents and order.
Partial Friend Module SoilSpringSetup
    ''' <summary>
    ''' Within this body only RecordXML is reassigned, while EC7 grows through its Add_ methods;
    ''' several other arguments are handed on by reference to the EarthPressure routines.
    ''' </summary>
    Public Sub KP_calculation_RecordXML(ByRef RecordXML As String, ByRef Name As String, ByRef RES As WallAnalysis.WallSolver, ByRef SSloads As StageListHelpers.StageSettings, ByRef mn As Integer, ByRef i As Integer, ByRef j As Integer, ByRef SSls As SoilMath.SoilData2, ByRef PphiP As Double, ByRef PphiAV As Double, ByRef PphiD As Double, ByRef DpositiveP As Double, ByRef DnegativeP As Double, ByRef EC7 As FormulaFormatting.FractionBuilder, ByRef P_ass As Double, ByRef P_av As Double, ByRef Dmerged As Boolean, ByRef D0 As Double, ByRef SOILs As List(Of EarthPressure.SoilLayer2), ByRef Def_vl As ProjectInfoHelper.ProjectInfo2)

        ' Stays empty unless Dmerged is set, and is used only in the mn branches, never in the
        ' depth-only line further down.
        Dim MergeText = ""

        ' Every segment added to RecordXML starts with Name; the elevation is rounded to 3
        ' decimals and followed by Def_vl.Panel.
        RecordXML &= Name & "The soil at the point is: " & Math.Round(RES.RES.EL(i), 3) & Def_vl.Panel & "m"

        ' SoilIndex(j) maps the point to an entry in SOILs, and an index outside the list throws
        ' here. The three values are scaled by the same GetDouble(90)/GetDouble(10) ratio and
        ' rounded to 2 decimals as in the report lines below, so the record and the report show
        ' equal numbers.
        RecordXML &= Name & " t.g. lying on " & SOILs(SSls.SoilIndex(j)).Name & ", whose characteristics are: " & "a enclosed angle of friction: φ’v = " & Math.Round(SSls.VoidRatio(j) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2) & "m, " & " water table elevation: hw = " & Math.Round(P_ass * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2) & " m and buoy weight γ'v = " & Math.Round(P_av * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2) & " kN/m³. "

        ' The report gets the elevation and layer name as one text line; the three characteristics
        ' follow as separate equations.
        EC7.Add_SimpleText("The soil at the point is: " & Math.Round(RES.RES.EL(i), 3) & Def_vl.Panel & " t.g. lying on " & SOILs(SSls.SoilIndex(j)).Name)

        EC7.Add_SimpleEqual(vbTab & GeometryHelpers.ConfigTextTwo, "", Math.Round(SSls.VoidRatio(j) * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2), TextDecoder.Decode("", 62225))
        EC7.Add_SimpleEqual("    " & vbTab & GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 57598), Math.Round(P_ass * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2), TextDecoder.Decode("", 62225))
        EC7.Add_SimpleEqual("    " & vbTab & GeometryHelpers.ConfigTextTen, "", Math.Round(P_av * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), 2), TextDecoder.Decode("", 62225))

        ' The cohesion text is added when either DpositiveP or DnegativeP differs from
        ' GetDouble(8). Both values are shown to 3 decimals.
        If DpositiveP <> BinaryResources.GetDouble(8) Or DnegativeP <> BinaryResources.GetDouble(8) Then
            RecordXML &= Name & "  (cohesion:  成 = " & Math.Round(DpositiveP, 3) & TextDecoder.Decode("", 57617) & Math.Round(DnegativeP, 3) & "°)"
        End If
        If Dmerged = True Then
            MergeText = " -merged-"
        End If
        ' When VoidRatio(j) equals GetDouble(8) but P_ass does not, mn is ignored and only the
        ' depth line and the optional cohesion note are written.
        If SSls.VoidRatio(j) = BinaryResources.GetDouble(8) And P_ass <> BinaryResources.GetDouble(8) Then
            RecordXML &= Name & "   d: " & Math.Round(PphiD, 3) & "m"
            EC7.Add_SimpleText(TextDecoder.Decode("", 60071))
            EC7.Add_SimpleEqual(TextDecoder.Decode("", 62754), "dn", Math.Round(PphiD, 3), " m")
            If DpositiveP <> BinaryResources.GetDouble(8) Or DnegativeP <> BinaryResources.GetDouble(8) Then
                RecordXML = RecordXML & Name & TextDecoder.Decode("", 61061)
                EC7.Add_SimpleText(TextDecoder.Decode("", 60092))
            End If
        Else

            ' A value of mn outside 0 to 6 adds nothing here, which leaves only the closing
            ' summary line.
            Select Case mn

                Case 0
                    RecordXML &= Name & "   Compression " & MergeText & "d: " & Math.Round(PphiD, 3) & "m"
                    ' The depth goes only into RecordXML; the Coulomb routine receives Dmerged and
                    ' both D values and writes its own report lines.
                    Call EarthPressure.Coulomb_Kp(SSls.VoidRatio(j), P_ass, D0, P_av, True, Dmerged, DpositiveP, DnegativeP, EC7)

                Case 1
                    RecordXML &= Name & "   Compression " & MergeText & "d: " & Math.Round(PphiD, 3) & "m"
                    ' Cases 1 and 2 differ only in the report symbol taken from TextDecoder and in
                    ' the leading spaces of the record text.
                    EC7.Add_SimpleEqual(TextDecoder.Decode("", 62754), TextDecoder.Decode("", 58314), Math.Round(PphiD, 3), " m")
                    If DpositiveP <> BinaryResources.GetDouble(8) Or DnegativeP <> BinaryResources.GetDouble(8) Then
                        RecordXML = RecordXML & Name & TextDecoder.Decode("", 61061)
                        EC7.Add_SimpleText(TextDecoder.Decode("", 58615))
                    End If

                Case 2
                    RecordXML &= Name & "    Compression " & MergeText & "d: " & Math.Round(PphiD, 3) & "m"
                    EC7.Add_SimpleEqual(TextDecoder.Decode("", 62754), TextDecoder.Decode("", 59280), Math.Round(PphiD, 3), " m")
                    If DpositiveP <> BinaryResources.GetDouble(8) Or DnegativeP <> BinaryResources.GetDouble(8) Then
                        RecordXML = RecordXML & Name & TextDecoder.Decode("", 61061)
                        EC7.Add_SimpleText(TextDecoder.Decode("", 58615))
                    End If

                Case 3
                    EC7.Add_SimpleText("Lancellotta Formulation")
                    RecordXML &= Name & "   Compression " & MergeText & "d: " & Math.Round(PphiD, 3) & "m"
                    ' Unlike the Coulomb calls, this one gets no D0 and passes True in place of
                    ' Dmerged.
                    Call EarthPressure.Lancellota_Kp(SSls.VoidRatio(j), P_ass, P_av, True, True, DpositiveP, DnegativeP, EC7)

                Case 4
                    EC7.Add_SimpleText("EC7 Formulation")
                    RecordXML &= Name & "   Compression " & MergeText & "d: " & Math.Round(PphiD, 3) & "m"
                    ' In cases 4 and 5 this segment is appended unconditionally, whereas cases 1
                    ' and 2 append it only when a D value differs from GetDouble(8).
                    RecordXML = RecordXML & Name & TextDecoder.Decode("", 61061)
                    Call EarthPressure.EurocodePassiveCoefficientWithReport(SSls.VoidRatio(j), P_ass, D0, P_av, True, True, EC7)

                Case 5
                    EC7.Add_SimpleText("EC7 Formulation")
                    RecordXML &= Name & "   Compression " & MergeText & "d: " & Math.Round(PphiD, 3) & "m"
                    RecordXML = RecordXML & Name & TextDecoder.Decode("", 61061)
                    Call EarthPressure.ComputeEc7KpOrr(SSls.VoidRatio(j), P_ass, D0, P_av, True, True, EC7)

                Case 6
                    RecordXML &= Name & "  Compression " & MergeText & "d: " & Math.Round(PphiD, 3) & "m"
                    Call EarthPressure.Coulomb_Kp_DAS3(SSls.VoidRatio(j), P_ass, D0, P_av, True, Dmerged, DpositiveP, DnegativeP, EC7)

            End Select
        End If

        ' The closing summary is written on every path. It repeats PphiD twice, alongside PphiP,
        ' the layer cohesion, PphiAV and Def_vl.Grade.
        RecordXML &= Name & TextDecoder.Decode("", 63388) & Math.Round(PphiD, 3) & TextDecoder.Decode("", 59702) & Math.Round(PphiP, 3) & TextDecoder.Decode("", 57853) & Math.Round(SSls.Cohesion(j), 3) & TextDecoder.Decode("", 61015) & Math.Round(PphiD, 3) & TextDecoder.Decode("", 63344) & Math.Round(PphiAV, 3) & TextDecoder.Decode("", 62690) & Def_vl.Grade & "m"
        RecordXML = RecordXML & "m"
    End Sub
End Module
