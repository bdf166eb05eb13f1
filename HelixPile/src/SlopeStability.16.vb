Partial Friend Module SlopeStability

    ''' <summary>
    ''' Builds the soil-reinforcement spring record for row indexMAT. A material value PultMat,
    ''' chosen by rfSection.Type, is spread over spacing and effective length. It is optionally
    ''' projected by the plane angle and scaled by the stiffness percent. secINPUT receives a
    ''' readable trace and the space-separated record is returned.
    ''' </summary>
    Function PAR_GEN_WIRE_FromSoilReinforcement(ByVal nameINPUTs As String, ByVal NameMATs As String, ByRef rfSection As SoilReinforcement.Support, ByRef rfSectionN As String, ByVal indexMAT As Integer, ByVal PinAVG As Double, ByRef ss As ProjectInfoHelper.ProjectInfo2, ByRef secINPUT As String, ByRef txt As String, ByRef ty As SummaryTableBuilder.DesignSection, ByRef ANGrotGeoz As Boolean, ByRef Posf As Boolean, ByRef mySet_max As CountryLookup.ProjectModel, ByRef wa_max As Double) As String

        ' Unset value of a stiffness, prestress or limit; a right angle in radians (P0 / 90 turns degrees into radians).
        Const oNaN As Double = 0
        Const P0 As Double = Math.PI / 2
        ' unit factor of the default unit weight 20 of the first unit system (the others set Gammap0 below)
        Const lNaN As Double = 1
        Dim curDistribution As Double
        Dim Gammap0 As Double = 20 * lNaN
        ' Prestress per unit spacing, rounded to 4 decimals, e.g. 150 over Spacing 2.5 gives 60;
        ' it is cleared below when the row is not prestressed.
        Dim fPrestress As Double = Math.Round(rfSection.Prestress(indexMAT) / rfSection.Spacing, 4)
        Dim AnglePrestress As Double = oNaN

        If ss.UnitSystem = 2 Then Gammap0 = 1.6 / 1000
        ' Because this test is >=, unit system 2 is also moved to 1/Span^3 here.
        If ss.UnitSystem >= 2 Then Gammap0 = 1 / (ss.Span ^ 3)

        If Not rfSection.IsPrestressed(indexMAT) Then fPrestress = oNaN

        ' Header with elevation and material name. When FootingLoadFactors is disabled, secINPUT
        ' is reassigned further down, so this header and the Area lines remain only while that
        ' flag is on.
        secINPUT = txt & " Z=" & CStr(rfSection.Elevation) & " " & NameMATs & " " & vbCrLf


        ' This second pair decides the final value: system 2 ends at 1.6/1000 again, systems above
        ' 2 at 1/Span^3, and lower systems keep 20.
        If ss.UnitSystem = 2 Then Gammap0 = 1.6 / 1000
        If ss.UnitSystem > 2 Then Gammap0 = 1 / (ss.Span ^ 3)

        Dim k As Integer
        Dim curEs As Double
        Dim PultMat As Double 'Pult di ogni barra
        Dim mypguidaSTR As String = ""

        If rfSection.IsSlave Then
            mypguidaSTR = Chr(34) & "SLAVE" & Chr(34)
        End If
        Dim TypeMatName As String
        Dim strMateriale As String
        Dim strCALCOLO As String
        Select Case rfSection.Type
            Case 8
                ' A strip whose own E is 0 takes the E of mySet_max.Steel(0); PultMat is then area
                ' times that E over wa_max * Gammap0.
                curEs = mySet_max.SteelStrips(rfSection.Index).E
                If curEs = oNaN Then
                    curEs = mySet_max.Steel(0).E
                End If
                PultMat = mySet_max.SteelStrips(rfSection.Index).GetArea() * curEs / (wa_max * Gammap0)

                secINPUT = secINPUT & txt & vbTab & "Area=" & Math.Round(PultMat, ss.Precision)
                TypeMatName = "MICROPALI" & mySet_max.SteelStrips(rfSection.Index).Name
            Case 9
                ' The counted length is the smaller of AnchorLimit and Spacing, with a 0 minimum
                ' falling back to Spacing, e.g. AnchorLimit 0 and Spacing 2 give 2.
                Dim curAss As Double = Math.Min(rfSection.AnchorLimit, rfSection.Spacing)
                If curAss = oNaN Then curAss = rfSection.Spacing

                PultMat = mySet_max.Connections(rfSection.Index).J * curAss / (ss.Ratio * wa_max)
                secINPUT = secINPUT & txt & vbTab & "Area=" & Math.Round(PultMat, ss.Precision)
                curEs = wa_max
                TypeMatName = "GEOGRIDS" & mySet_max.Connections(rfSection.Index).Name
            Case 10
                Dim curAss As Double = Math.Min(rfSection.AnchorLimit, rfSection.Spacing)
                If curAss = oNaN Then curAss = rfSection.Spacing
                PultMat = mySet_max.GeoTextiles(rfSection.Index).J * curAss / (ss.Ratio * wa_max)
                secINPUT = secINPUT & txt & vbTab & "Area=" & Math.Round(PultMat, ss.Precision)
                curEs = wa_max
                TypeMatName = "NAILS" & mySet_max.GeoTextiles(rfSection.Index).Name
        End Select

        ' Spring value per unit width over the effective length Lfree + Rfix% of Lfix, rounded to
        ' 10 decimals, e.g. PultMat 400, Spacing 2, Lfree 4, Rfix 60, Lfix 10 give 200 / 10 = 20.
        curDistribution = PultMat / rfSection.Spacing

        curDistribution *= 1 / (rfSection.Lfree + rfSection.Rfix * rfSection.Lfix / 100)
        curDistribution = Math.Round(curDistribution, 10)

        Dim cosALF As Double = 1

        ' AnglePlane is in degrees; its cosine scales the spring value and fPrestress, e.g. 60°
        ' halves 20 to 10.
        If ANGrotGeoz Then
            cosALF = Math.Cos(rfSection.AnglePlane * P0 / 90)
            curDistribution *= cosALF
            strMateriale = " " & GeometryHelpers.CaptionText & " ang=" & Math.Round(rfSection.AnglePlane, 2) & " °"
            strCALCOLO = " ang " & GeometryHelpers.CaptionText & " °"
            fPrestress *= cosALF
            AnglePrestress *= cosALF
        End If
        ' Kc is the stiffness percent as a fraction, used only when AdjustStiffness is set.
        Dim Kc As Double = rfSection.StiffAdjustPercent / 100
        If Not rfSection.AdjustStiffness Then Kc = 1

        curDistribution *= Kc
        ' The trace is written only when FootingLoadFactors is disabled; the returned record is
        ' built either way.
        If Not FootingLoadFactors.IsEnabled Then

            secINPUT = txt & " Z=" & CStr(rfSection.Elevation) & " " & NameMATs &
                " TYPE=" & TypeMatName & vbCrLf

            secINPUT = secINPUT & txt & " (" & strCALCOLO & ") " & strMateriale & vbCrLf

            secINPUT = secINPUT & txt & " FROM_SOIL_REINFORCEMENT_INTO MAT=" & strCALCOLO &
                     " Kc=" & Math.Round(Kc, 3) & " Lfix=" & strMateriale & Math.Round(PultMat, 4) & ss.Texture & " Gamma=" & Gammap0 & ss.Texture &
                     " Pguida=" & ss.Panel &
                     " I=" & rfSection.Spacing & " " & ss.Panel &
                     " LO=" & rfSection.Lfree & " " & ss.Panel &
                     " Rfix=" & rfSection.Rfix & " Lfix=" & rfSection.Lfix & " " & ss.Panel & " Delta_Phi=" & curDistribution & vbCrLf

            If AnglePrestress <> oNaN Then
                secINPUT = secINPUT & txt & " POINT-PULTGEO(TON)=" & k & " " & Math.Round(rfSection.PultGEO(k), 3) &
                     " PultSTR(TON)= " & Math.Round(rfSection.PultSTR(k), 3) & " I=" & rfSection.Spacing & " Ptres=" & Math.Round(AnglePrestress, 3) & " " & ss.Material &
                     " Gamma=" & ss.Panel & vbCrLf
            Else
                secINPUT = secINPUT & txt & " PrestressCoupling = No" & vbCrLf
            End If

        End If

        ' Record fields in order: txt, the type tag, nameINPUTs, NameMATs, Elevation, rfSectionN,
        ' curDistribution, fPrestress, PinAVG, AnglePrestress and the slave tag, separated by
        ' single spaces.
        Return txt & " TYPE=SOIL_REINFORCEMENT " &
              nameINPUTs & " " &
              NameMATs & " " &
              CStr(rfSection.Elevation) & " " &
              rfSectionN & " " &
              curDistribution & " " &
              fPrestress & " " &
              PinAVG & " " &
              AnglePrestress & mypguidaSTR & " "
    End Function
    ''' <summary>
    ''' Builds an elastic-spring record from one support. It uses translational stiffness per
    ''' spacing and Span, rotational stiffness per spacing, and the cosines of AnglePlane and Angle,
    ''' both given in degrees.
    ''' </summary>
    Function PAR_GEN_CELA_fromSpring(nameINPUTs As String, NameMATs As String, ByRef spring As SoilReinforcement.Support, ByRef ss As ProjectInfoHelper.ProjectInfo2) As String
        Const oNaN As Double = 0
        Const P0 As Double = Math.PI / 2
        Dim stxt As String = ""
        ' E.g. TranslationalStiffness 1000, Spacing 2 and Span 1 give kN 500; a zero Spacing or
        ' Span gives Infinity or NaN.
        Dim kN As Double = spring.TranslationalStiffness / (spring.Spacing * ss.Span)
        Dim kROT As Double = spring.kROT / (spring.Spacing)
        Dim CosAlfa As Double = Math.Cos(spring.AnglePlane * P0 / 90)
        Dim CosAlfa1 As Double = Math.Cos(spring.Angle * P0 / 90)

        ' A zero stiffness clears the cosine paired with it; when both are zero, CosAlfa1 is
        ' restored while CosAlfa stays 0.
        If kROT = oNaN Then CosAlfa = oNaN
        If kN = oNaN Then CosAlfa1 = oNaN
        If kN = oNaN And kROT = oNaN Then
            CosAlfa1 = Math.Cos(spring.Angle * P0 / 90)
        End If

        Dim kNMAX = kN
        ' The test holds for every CosAlfa1, since 0 rounds below 1, so kNMAX is kN times
        ' |CosAlfa1|, e.g. kN 500 at Angle 60° gives 250.
        If CosAlfa1 <> oNaN Or Math.Round(Math.Abs(CosAlfa1), 3) < 1 Then kNMAX = kN * Math.Abs(CosAlfa1)
        stxt = vbTab & "TYPE=CELA"

        stxt = stxt & " K_node_X (FOND) " &
         spring.TranslationalStiffness & " Ton/m, " & ss.Material & " " & ss.Finish & " CELAnome A_INCLINATA (FOND)=" & spring.TranslationalStiffness &
         " Ton/m, Angolo=" & Math.Round(Math.Abs(CosAlfa1), 3) & " " &
         spring.Spacing & " " & ss.Panel & " A_PERP_PASSO (FOND)=" & Math.Round(kNMAX, 5) & " " & ss.Material & " " & ss.Panel & " "

        Dim slaveSTR As String = ""
        If spring.IsSlave Then
            slaveSTR = Chr(34) & "SLAVE" & Chr(34)
        End If

        ' Data fields after the text part: nameINPUTs, NameMATs, Elevation, kNMAX, kROT, CosAlfa,
        ' CosAlfa1 and the slave tag.
        stxt = stxt & " " & nameINPUTs & " " & NameMATs & " " & CStr(spring.Elevation) & " " & kNMAX & " " & kROT & " " & CosAlfa & " " & CosAlfa1 & slaveSTR & " "


        Return stxt
    End Function


End Module
