Partial Module SummaryTableBuilder
    Public Const ModeNone As Integer = 0

    ''' <summary>
    ''' Builds the soil-code case table for one side of proj and draws it at (s, y0). The table
    ''' comes from one of two generators: the generic vertical one, or the AASHTO deep-foundation
    ''' one, which also needs the first anchor's pile, its loads and the given stage. DrawTableGR's
    ''' return value is discarded, so the caller's y0 stays as passed, unlike in
    ''' Draw_GeneralAssumptionTableOnSide. Any exception while building or drawing ends the method
    ''' with nothing drawn and nothing reported.
    ''' </summary>
    Public Sub Draw_SoilCodeTableOnSide(ByRef g As Graphics, ByRef proj As SoilCodeDefaults.SoilCodeSet, ByRef side As Integer, ByRef s As Integer, _
                        ByRef y0 As Integer, ByRef bord As Integer, ByRef hpainttable As Integer, ByVal noteFontTahoma As Font, ByVal bodyfont As Font, ByRef show_title As Boolean, ByRef titlecolor As Color, ByRef dev As DesignSection, ByRef Settings_Stage0 As Integer)
        Try
            Dim table(,) As String
            Dim show_units, show_headers As Boolean
            Dim AutoCADprofile As SoilCodeDefaults.AdditionalLoad
            Dim alls As Boolean
            ' Integer 1 converts to True here; likewise CType(1, Boolean) and CType(0, Boolean)
            ' below are True and False.
            alls = 1
            AutoCADprofile = Nothing
            ' The factor is looked up only when DesignIndex lies in 0 to Count - 1 of
            ' proj.Factors. For example, with three factors, index 2 picks Factors(2), while index
            ' 3 or -1 leaves AutoCADprofile as Nothing, and Nothing is what the generic generator
            ' then receives.
            If dev.DesignIndex >= 0 AndAlso proj.Factors IsNot Nothing Then
                If (dev.DesignIndex <= (proj.Factors.Count - 1)) Then
                    AutoCADprofile = proj.Factors.Item(dev.DesignIndex).Clone
                End If
            End If

            ' The generic table is used only when the side's case has UseExtendedAASHTOdefinitions
            ' False and proj.IsActive6 is also False. If either flag is True, the AASHTO
            ' deep-foundation generator is used instead.
            If proj.Cases(side).UseExtendedAASHTOdefinitions = False And proj.IsActive6 = False Then
                SoilCodeDefaults.GenerateSoilCodeCaseTableVertical(table, proj.Cases(side), CType(1, Boolean), proj.Name, show_units, alls, show_headers, CType(0, Boolean), CType(0, Boolean), CType(0, Boolean), CType(0, Boolean), AutoCADprofile)
            Else
                ' The AASHTO pile type comes from the first anchor's pile and serves both as an
                ' index into proj.Reinforcements and as its own argument, so dev.Anchors3 must
                ' hold at least one entry on this path.
                Dim pileTypeAASHTO As Integer = dev.Anchors3(0).MyPile.ReturnAASHTOpileType()
                Dim showOEdata As Boolean
                ' showOEdata starts False. Mode 0 copies the first pile's IsNotRedundant, mode 1
                ' sets True only when the first footing has exactly one pile, and mode 2 or any
                ' other value keeps it False.
                Select Case dev.DeepFNDanalysisMode
                    Case 0 : showOEdata = dev.Anchors3(0).MyPile.IsNotRedundant
                    Case 1 : If dev.Footings(0).Piles.Count = 1 Then showOEdata = 1
                    Case 2
                End Select
                ' Settings_Stage0 is passed through and also selects the stage whose
                ' Shaft_Friction_Method is read, so it must be a valid index into dev.Stages.
                SoilCodeDefaults.GenerateSoilCodeCaseTableVerticalAASHTO_DeepFND(table, proj.Cases(side), 1, proj.Name, UnitConversions.IsReadOnly, dev.Anchors3(0).MyLoads, Settings_Stage0, proj.Reinforcements(pileTypeAASHTO), pileTypeAASHTO, dev.Stages(Settings_Stage0).GeneralInfo.Shaft_Friction_Method, showOEdata)
            End If
            ' The upper bound of the table's second dimension is passed in, so the drawn extent
            ' follows whatever the chosen generator allocated.
            GraphDrawing2.DrawTableGR(g, 1, 0, table.GetUpperBound(1), 0, s, y0, table, 0, "", hpainttable, bord, noteFontTahoma, bodyfont, show_title, titlecolor)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Lets the stage's GeneralInfo fill the assumptions table, draws it, and writes DrawTableGR's
    ''' return value back into the caller's y0. Both dev.Stages(Settings_Stage0) and the first
    ''' element of dev.Anchors3 must exist; if anything throws, y0 keeps its old value and nothing
    ''' is reported.
    ''' </summary>
    Public Sub Draw_GeneralAssumptionTableOnSide(ByRef g As Graphics, ByRef Settings_Stage0 As Integer, ByRef dev As DesignSection, ByRef s As Integer, ByRef y0 As Integer, ByRef bord As Integer, ByRef hpainttable As Integer, ByVal noteFontTahoma As Font, ByVal bodyfont As Font, ByRef show_title As Boolean, ByRef titlecolor As Color)
        Try
            Dim table(,) As String
            dev.Stages(Settings_Stage0).GeneralInfo.Generate_AssumptionsQuickTable(table, Settings_Stage0, dev, bodyfont, dev.Anchors3(0))
            y0 = GraphDrawing2.DrawTableGR(g, 1, 0, table.GetUpperBound(1), 0, s, y0, table, 0, "", hpainttable, bord, noteFontTahoma, bodyfont, show_title, titlecolor)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws the user-defined soil-code table. show_caption, show_units and show_headers start as
    ''' False and are handed to the generator. show_only_used_soil_co becomes True only when the
    ''' steel-code record selected by dev.MySteelCode has IsService set. As in the other table
    ''' methods, y0 is not updated and exceptions end the call silently.
    ''' </summary>
    Public Sub Draw_UserSoilCodeTableOnSide(ByRef g As Graphics, ByRef usercod As List(Of StageListHelpers.SoilCodeEntry), ByRef userlev As List(Of SoilCodeDefaults.SoilCodeSet), ByRef s As Integer, ByRef y0 As Integer, ByRef bord As Integer, ByRef hpainttable As Integer, ByVal noteFontTahoma As Font, ByVal bodyfont As Font, ByRef show_title As Boolean, ByRef titlecolor As Color, ByRef dev As DesignSection)
        Try
            Dim table(,) As String
            Dim show_caption, show_units, show_headers, show_only_used_soil_co As Boolean

            If SteelCodes.CodeRecords(dev.MySteelCode).IsService Then show_only_used_soil_co = 1

            SoilCodeDefaults.GenerateUserSoilCodeCaseTableVertical(table, userlev, usercod, 1, show_caption, show_units, show_headers, show_only_used_soil_co)
            GraphDrawing2.DrawTableGR(g, 1, 0, table.GetUpperBound(1), 0, s, y0, table, 0, "", hpainttable, bord, noteFontTahoma, bodyfont, show_title, titlecolor)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws the seismic coefficients as up to two text lines, shifted so that the wider line ends
    ''' 54 units left of scalex1. The first line holds ax and az rounded to three decimals and sits
    ''' 19 units above scaley1; the method line sits a further 42 units above it.
    ''' </summary>
    Public Sub Draw_SeismicAccel(ByRef g As Graphics, ByVal i As Integer, ByRef CS As StageListHelpers.StageSettings, ByVal G0 As GraphDrawing2.GraphSettings, ByVal scaley0 As Double, ByVal scaley1 As Double, ByRef scalex1 As Integer, ByRef titlefont As Font)
        Dim scaley, scalex As Integer
        Dim drawbrush As New SolidBrush(Color.Black)
        scalex = scalex1
        ' CInt rounds the Double, so scaley1 = 300.4 gives 300.4 - 19 = 281.4, which becomes 281.
        scaley = CInt(scaley1 - 19)
        Dim stri, stri2 As String
        ' Methods 0 and 1 add a height reference chosen by EQ_Hexc. Any EQ_Method outside 0 to 4
        ' leaves stri2 as Nothing, which VB compares equal to "", so only the coefficient line is
        ' drawn.
        Select Case CS.EQ_Method
            Case 0 'cosF
                stri2 = "B=" & Math.Round(CS.EQ_B, 3)
                If CS.EQ_Hexc Then
                    stri2 += "h exc."
                Else
                    stri2 += "h site"
                End If
            Case 1 '2approx
                stri2 = "2 * Simplified || "
                If CS.EQ_Hexc Then
                    stri2 += "h exc."
                Else
                    stri2 += "h site"
                End If
            Case 2 'custom
                stri2 = "Custom"
            Case 3 'SpecHold
                stri2 = "Uniform HS"
            Case 4 'OL Museum
                stri2 = "OL Museum, + h site"
        End Select

        stri = "ax = " & Math.Round(CS.EQ_ax, 3) & " || " & "az = " & Math.Round(CS.EQ_az, 3) & ""
        ' ToSize truncates the measured SizeF to whole units before the two widths are compared.
        Dim Widthstri As Integer = g.MeasureString(stri, titlefont).ToSize.Width
        If stri2 <> "" Then Widthstri = Math.Max(Widthstri, g.MeasureString(stri2, titlefont).ToSize.Width)
        ' Example: scalex1 = 600 with a widest line of 200 units puts both lines at x = 600 - 200
        ' - 54 = 346.
        scalex = CInt(scalex - Widthstri - 54)

        g.DrawString(stri, titlefont, drawbrush, scalex, scaley)
        If stri2 <> "" Then g.DrawString(stri2, titlefont, drawbrush, scalex, CInt(scaley - 42))
    End Sub

    ''' <summary>
    ''' Draws one line naming the selected soil-code column and case, followed by its partial
    ''' factors, all joined into a single string. Nothing is drawn unless SoilCode_Use is True and
    ''' both SoilCode_Index and SoilCode_Case are non-negative. Those indices must then be within
    ''' range of SoilCodeDefaults.Columns and its Cases.
    ''' </summary>
    Public Sub Draw_SoilCode(ByRef g As Graphics, ByVal i As Integer, ByRef CS As StageListHelpers.StageSettings, ByVal G0 As GraphDrawing2.GraphSettings, ByVal scaley0 As Double, ByVal scaley1 As Double, ByRef scalex1 As Integer, ByRef select_view_zeta As Boolean, ByRef titlefont As Font)
        Dim scaley, scalex As Integer

        Dim J, j1 As Integer
        Dim drawbrush As New SolidBrush(Color.Black)
        scalex = scalex1
        scaley = CInt(scaley1)
        Dim stri As String

        J = CS.SoilCode_Index
        j1 = CS.SoilCode_Case

        If CS.SoilCode_Use = True And J >= 0 And j1 >= 0 Then
            stri = SoilCodeDefaults.Columns(J).Name & " (" & SoilCodeDefaults.Columns(J).Cases(j1).Name & ")"
            ' The left shift is estimated at 6 units per character of the name-and-case text plus
            ' 10, and it is computed before the factors are appended. For example, a 20-character
            ' header moves the start 130 units left.
            If select_view_zeta = True Then
                Dim lenstri As Integer = stri.Length * 6
                scalex = scalex - lenstri - 10
            End If

            ' Each factor group ends with ")" and the groups are appended without any line break,
            ' so DrawString renders everything on one line.
            stri = stri & "Fr.Block = " & SoilCodeDefaults.Columns(J).Cases(j1).F_Fr & " || " & "cVert = " & SoilCodeDefaults.Columns(J).Cases(j1).F_C & " || " & _
                   "Su = " & SoilCodeDefaults.Columns(J).Cases(j1).F_Su & ")"
            stri = stri & "G.STAB = " & SoilCodeDefaults.Columns(J).Cases(j1).F_gSTAB & " || " & "G.DSTAB = " & SoilCodeDefaults.Columns(J).Cases(j1).F_gDSTAB & " || " & _
                   "Resist = " & SoilCodeDefaults.Columns(J).Cases(j1).F_RES & " || " & "DriveEarth = " & SoilCodeDefaults.Columns(J).Cases(j1).F_DriveEarth & ")"
            stri = stri & "LimitV = " & SoilCodeDefaults.Columns(J).Cases(j1).F_LV & " || " & "LimitP = " & SoilCodeDefaults.Columns(J).Cases(j1).F_LP & " || " & _
                   "Seismic = " & SoilCodeDefaults.Columns(J).Cases(j1).F_EQ & ")"
            stri = stri & "Water DR = " & SoilCodeDefaults.Columns(J).Cases(j1).F_WaterDR & " || " & "Hydrostatic = " & SoilCodeDefaults.Columns(J).Cases(j1).F_WaterRES & " || " & _
                   "Hyd. G.DST = " & SoilCodeDefaults.Columns(J).Cases(j1).F_HYDgDST & " || " & "Hyd. G.STAB = " & SoilCodeDefaults.Columns(J).Cases(j1).F_HYDgSTAB & ")"
            stri = stri & "Anchor T.= " & SoilCodeDefaults.Columns(J).Cases(j1).F_ANCH_T & " || " & "Anchor Pul. = " & SoilCodeDefaults.Columns(J).Cases(j1).F_ANCH_P & ")"

            g.DrawString(stri, titlefont, drawbrush, scalex, scaley)
        End If
    End Sub

    ''' <summary>
    ''' Draws two text blocks side by side. When UseConventional is True, a first block with the
    ''' validity note and the drive and resist earth-pressure methods is drawn at scalex1 and
    ''' measured; its width plus 14 becomes the offset of the second block. Otherwise sizer stays
    ''' zero, and the second block (unit weight, water level, wall shape and beta) starts at
    ''' scalex1.
    ''' </summary>
    Public Sub Draw_ClassicalAssumptions(ByRef g As Graphics, ByRef height As Integer, ByRef CS As StageListHelpers.StageSettings, ByRef G0 As GraphDrawing2.GraphSettings, ByVal scaley0 As Double, ByVal scaley1 As Double, ByRef scalex1 As Integer, ByRef dev As FlowBoundaryHelpers.AnalysisOptions, ByRef s As ProjectInfoHelper.ProjectInfo2, ByRef mywater As DesignSection, ByRef titlefont As Font)

        Dim scaley, scalex As Integer
        Dim i, j1 As Integer
        Dim drawbrush As New SolidBrush(Color.Black)
        scalex = scalex1
        scaley = CInt(scaley1)
        i = CS.SoilCode_Index
        j1 = CS.SoilCode_Case
        Dim sizer As New SizeF
        Dim validstri, stri, undr, resstri As String
        If CS.UseConventional Then
            validstri = "Valid only for "
            ' UndrainedAnalysis values outside 0 to 2 leave only the "Valid only for " prefix
            ' before the line break.
            Select Case CS.UndrainedAnalysis
                Case 0 : validstri += "permanently submerged walls. "
                Case 1 : validstri += "fully undrained saturated conditions wall. "
                Case 2 : validstri += "unsaturated walls."
            End Select
            validstri += vbCrLf

            ' These checks run in order and each later match overwrites stri, so with several
            ' flags set the last one wins, Drive_Custom over all. The WallFRA note is appended to
            ' the winner. With no flag set, stri stays Nothing, which concatenates as empty.
            If CS.Drive_Ka Then stri = "Ka Coulomb"
            If CS.Drive_KaTrapezoid Then stri = "Ka Trapez.= "
            If CS.Drive_KaTrapezoid Then stri += "Ka " & Math.Round(CS.Drive_Ka_Mult, 3)
            If CS.Drive_KaTrapezoid Then stri += " || hRect" & Math.Round(CS.Drive_Ka_Htri, 0) & " || hRectBot=" & Math.Round(CS.Drive_Ka_HtriBot, 0)
            If CS.Drive_FHWA Then stri = "Ka FHWA Clay || Ka=" & Math.Round(CS.Drive_Ka_Mult, 3)
            If CS.Drive_FHWA Then stri += " || m Clay=" & Math.Round(CS.mClay, 3)
            If CS.Drive_Ko Then stri = "Ko (at rest active)"
            If CS.Drive_Peck Then stri = "Peck Clay " & " || m Clay=" & Math.Round(CS.mClay, 3)
            If CS.Drive_TwoStep_Rect Then stri = "2 Step - Rect || RecM1=" & Math.Round(CS.Drive_TwoStep_RM1, 3) & "(kPa)"
            If CS.Drive_TwoStep_Rect Then stri += " || RecM2=" & Math.Round(CS.Drive_TwoStep_RM2, 3) & "(kPa)"
            If CS.Drive_Custom Then stri = "Custom"
            If CS.UseWallFRA Then stri += ", adj. by WallFRA."
            stri = validstri & "DriveEarthPressure (Drive): " & stri
            If undr <> "" Then stri += " || " & undr
            stri += vbCrLf

            ' Resistance uses the same last-match-wins order: Resist_KpMult beats Resist_Kp, which
            ' beats Resist_Ko_Custom and Resist_Ko.
            If CS.Resist_Ko Then resstri = "Ko (at rest passive "
            If CS.Resist_Ko_Custom Then resstri = "Custom Mo = " & Math.Round(CS.Resist_Ko_M, 3)
            If CS.Resist_Kp Then resstri = "Kp Coulomb "
            If CS.Resist_KpMult Then resstri = "Kp Multiple" & Math.Round(CS.Resist_KpDIV, 3)
            If CS.UseWallFRP Then
                resstri += ", adj. by WallFRP using "
                ' Caquot-Kerisel is checked before Lancellotta, so it wins if both flags are set;
                ' if neither is set, the Coulomb text is used.
                If CS.Resist_UseCaquot Then
                    resstri += "Caquot-Kerisel (Broms 1964) method."
                ElseIf CS.Resist_UseLancellotta Then
                    resstri += "Lancellotta (2009) analytical approach."
                Else
                    resstri += "Coulomb method."
                End If
            End If

            stri += "ResistEarthPressure (Resist): " & resstri
            If undr <> "" Then stri += " || " & undr
            stri += vbCrLf

            scalex = scalex
            g.DrawString(stri, titlefont, drawbrush, scalex, scaley)
            sizer = g.MeasureString(stri, titlefont)
            sizer.Width += 14 'distance for second table, on table of assumptions
        End If
        ' scalex is an Integer, so adding the Single width rounds the sum. For example, a measured
        ' width of 310.6 plus the 14 gap moves the second block about 325 units right.
        scalex += sizer.Width 'distance for second table, on table of assumptions

        ' The unit weight shown comes from mywater.Water.Height and the water level from
        ' s.Coating, both as stored on those objects.
        stri = "g = " & Math.Round(mywater.Water.Height, 3) & "(kN / m3)" & " || "
        stri += "Water level elev. = " & s.Coating
        stri += vbCrLf
        stri += "Wall shape around = "
        ' dev.Mode values 1 to 4 pick the wall-shape text; resstri is reused to hold it.
        Select Case dev.Mode
            Case 1 : resstri = "Rectangular (Width=Diameter)"
            Case 2 : resstri = "Circular"
            Case 3 : resstri = "Rectangular"
            Case 4 : resstri = "I-Shaped"
        End Select
        stri += resstri & vbCrLf
        ' beta is dev.Z rounded to three decimals, appended after the wall shape on its own line.
        stri += " || beta_adm (redundancy) = " & Math.Round(dev.Z, 3)
        g.DrawString(stri, titlefont, drawbrush, scalex, scaley)

    End Sub

End Module
