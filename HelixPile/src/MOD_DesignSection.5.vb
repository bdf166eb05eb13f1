' Turns one stage's analysis settings into readable text in three forms: side tables drawn with
' GraphDrawing2.DrawTableGR, free text blocks drawn with Graphics.DrawString, and a two-column
' string array of labels and values. The readers take their input from StageSettings,
' FlowBoundaryHelpers.AnalysisOptions, ProjectInfo2 and the DesignSection, and compare the
' undrained and seismic-water option codes against the enums of the nested class. Where a label is
' translated, the Italian text is used when LangNumber is 1. The side-table drawers swallow every
' exception, so a bad index or missing code draws nothing instead of failing the caller.
' Draw_GeneralAssumptionTableOnSide is the only method that writes a new vertical position back to
' its caller.
Imports System.Drawing
Imports System.Drawing.Drawing2D

Imports DevExpress.XtraPrinting

Imports Clipper2Lib


Imports netDxf
Imports netDxf.Tables

Imports netDxf.Entities

Imports netDxf.Collections

Imports netDxf.Units

Imports netDxf.Header

Imports netDxf.Blocks

Imports netDxf.Objects


Partial Module MOD_DesignSection
    ' Option codes of the stage settings that the assumption texts spell out.
    Private Class clsINCis
        ' StageListHelpers.StageSettings.UndrainedAnalysis as SoilAt_XYZ_BASE reads it: 0 drained, 1 every
        ' cohesive layer undrained, 2 only the layers flagged undrained.
        Public Enum clsUndrainedAnalysisOption
            ''' <summary>
            ''' Partial (2) is printed as "Undr par." by Draw_ClassicalAssumptions and as "Default"
            ''' in the quick table, in both languages.
            ''' </summary>
            Drained = 0
            Undrained = 1
            [Partial] = 2
        End Enum
        ' Stage.EQ_kFlag besides -1 (automatic EC8).
        Public Enum Global_WMpermeabilityOpt
            ''' <summary>
            ''' Generate_AssumptionsQuickTable tests EQ_kFlag against these after the -1 case,
            ''' printing "Impervious"/"Pervious" (Italian "Impervio"/"Pervio"); any other value
            ''' leaves the EQ Water cell unset.
            ''' </summary>
            Impervious = 0
            Pervious = 1
        End Enum
    End Class
    ''' <summary>
    ''' Fills the table through the stage's GeneralInfo, draws it at (XoT, ZoT) with DrawTableGR and
    ''' stores the value DrawTableGR returns back in ZoT, so a caller stacking side tables can pass
    ''' the updated ZoT to the next one. Any exception, for example MyN outside DS.Stages, is
    ''' swallowed and leaves ZoT as it was.
    ''' </summary>
    Public Sub Draw_GeneralAssumptionTableOnSide(ByRef g As Graphics,
     ByRef MyN As Integer,
     ByRef DS As SummaryTableBuilder.DesignSection,
     ByRef XoT As Integer,
     ByRef ZoT As Integer,
     ByRef TableWidth As Integer,
     ByRef FontSizeT As Integer,
     ByVal MyFontTitle As Font,
     ByVal MyFontCells As Font,
     ByRef UseFillColorB As Boolean,
     ByRef MyFillColor As Color)
        Dim S(,) As String
        Try

            ' The second dimension of S holds the rows; its upper bound is passed to DrawTableGR
            ' as the last row to draw.
            DS.Stages(MyN).GeneralInfo.Generate_AssumptionsQuickTable(S, MyN, DS, MyFontCells, DS.Anchors3(0))

            ZoT = GraphDrawing2.DrawTableGR(g, True, 0, S.GetUpperBound(1), 0, XoT, ZoT, S, False, "General Assumptions", FontSizeT, TableWidth, MyFontTitle, MyFontCells, UseFillColorB, MyFillColor)


        Catch ex As Exception

        End Try
    End Sub 'Draw_GeneralAssumptionTableOnSide



    ''' <summary>
    ''' Draw on side - Soil Codes Complete Diagram
    ''' </summary>
    Public Sub Draw_UserSoilCodeTableOnSide(ByRef g As Graphics,
                                        ByRef IncludeB As List(Of StageListHelpers.SoilCodeEntry),
                                        ByRef SCODES As List(Of SoilCodeDefaults.SoilCodeSet), ByRef XoT As Integer, ByRef ZoT As Integer,
                                        ByRef TableWidth As Integer, ByRef FontSizeT As Integer, ByVal MyFontTitle As Font, ByVal MyFontCells As Font,
                                       ByRef UseFillColorB As Boolean, ByRef MyFillColor As Color,
                                      ByRef DS As SummaryTableBuilder.DesignSection)
        ' Only the service flag can become True here; the living, permanent and EQ flags keep
        ' their default False when passed to the table generator. The value DrawTableGR returns is
        ' not kept, so this method does not itself move ZoT on. Any exception in the lookup,
        ' generation or drawing is swallowed and nothing is drawn.
        Dim MyScode(,) As String

        Dim ShowLivingCodeFS As Boolean
        Dim ShowPermCodeFS As Boolean
        Dim ShowEQcodeFS As Boolean
        Dim ShowServiceFS As Boolean
        Try

            ' If DS.MySteelCode is not a valid index into CodeRecords, the exception jumps
            ' straight to the Catch and the table is skipped.
            If SteelCodes.CodeRecords(DS.MySteelCode).IsService Then ShowServiceFS = True

            Call SoilCodeDefaults.GenerateUserSoilCodeCaseTableVertical(MyScode, SCODES, IncludeB, True, ShowLivingCodeFS, ShowPermCodeFS, ShowEQcodeFS, ShowServiceFS)

            GraphDrawing2.DrawTableGR(g, True, 0, MyScode.GetUpperBound(1), 0, XoT, ZoT, MyScode, False, "User Codes", FontSizeT, TableWidth, MyFontTitle, MyFontCells, UseFillColorB, MyFillColor)


        Catch ex As Exception

        End Try
    End Sub 'Draw_UserSoilCodeTableOnSide

    ''' <summary>
    ''' Draw seismic accelerations and seismic method
    ''' </summary>
    Public Sub Draw_SeismicAccel(ByRef g As Graphics, ByVal MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByVal MyG As GraphDrawing2.GraphSettings, ByVal Xo As Double, ByVal Yo As Double, ByRef Xloc As Integer, ByRef MyFont As Font)
        ' Draws two lines right-aligned to Xloc: the acceleration line s1 sits 40 px above Yo, and
        ' the method line s0 sits 20 px above that. The left edge is Xloc minus the wider of the
        ' two measured strings minus a 50 px margin; for example Xloc 800 with widths 140 and 170
        ' gives x = 800 − 170 − 50 = 580.
        Dim s0 As String
        Dim s1 As String
        Dim MyBrushB As New SolidBrush(Color.Black)
        Dim ComputeXo As Integer
        Dim YLoc As Integer

        ComputeXo = Xloc
        YLoc = Yo - 40


        ' EQ_Method values 0 to 4 are named; any other value leaves s0 Nothing, which VB string
        ' comparison treats as equal to "", so only the acceleration line is drawn.
        Select Case ST.EQ_Method
            Case 0
                s0 = "EQ. Semirigid B= " & Math.Round(ST.EQ_B, 3)
                ' Only the semirigid and Richards-Shi cases state whether the height is taken from
                ' the excavation (EQ_Hexc) or from the whole wall.
                If ST.EQ_Hexc Then s0 = s0 + ", from Hexc" Else s0 = s0 + ", from Hwall"
            Case 1
                s0 = "EQ. Richards-Shi (Mod. Mononobe)"
                If ST.EQ_Hexc Then s0 = s0 + ", from Hexc" Else s0 = s0 + ", from Hwall"
            Case 2
                s0 = "EQ. Building Code"
            Case 3
                s0 = "EQ. User pressures"
            Case 4
                s0 = "EQ. Wood EC7"
        End Select


        ' Accelerations are in g, rounded to three decimals; for example EQ_ax 0.15432 prints "aX=
        ' 0.154g".
        s1 = "aX= " & Math.Round(ST.EQ_ax, 3) & "g, " & "aZ= " & Math.Round(ST.EQ_az, 3) & "g"

        ' The width is the larger of the two measured lines, so the longer line decides how far
        ' the pair shifts left.
        Dim PixF As Integer = g.MeasureString(s1, MyFont).ToSize.Width
        If s0 <> "" Then PixF = Math.Max(PixF, g.MeasureString(s0, MyFont).ToSize.Width)
        ComputeXo = ComputeXo - PixF - 50

        g.DrawString(s1, MyFont, MyBrushB, ComputeXo, YLoc)
        If s0 <> "" Then g.DrawString(s0, MyFont, MyBrushB, ComputeXo, YLoc - 20)
        MyBrushB.Dispose()

    End Sub 'Draw_SeismicAccel

    ''' <summary>
    ''' Draw soil code safety factors
    ''' </summary>
    Public Sub Draw_SoilCode(ByRef g As Graphics, ByVal MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByVal MyG As GraphDrawing2.GraphSettings, ByVal Xo As Double, ByVal Yloc As Double, ByRef Xloc As Integer,
                             ByRef AllignFromRightB As Boolean, ByRef MyFont As Font)
        ' Draws one multi-line block with the partial factors of the selected soil-code case, one
        ' group per line; each line ends with vbCrLf so DrawString breaks it. Nothing is drawn
        ' unless SoilCode_Use is set and both the code index and the case index are zero or more.
        ' An index past the end of Columns or Cases is not checked here and throws.
        Dim s As String
        Dim MyBrushB As New SolidBrush(Color.Black)
        Dim ComputeXo As Integer
        Dim YPos As Integer

        ComputeXo = Xloc
        YPos = Yloc

        Dim ScodeIndex As Integer = ST.SoilCode_Index
        Dim ScodeCaseIndex As Integer = ST.SoilCode_Case

        If ST.SoilCode_Use And ScodeIndex >= 0 And ScodeCaseIndex >= 0 Then
            s = SoilCodeDefaults.Columns(ScodeIndex).Name & ", Case: " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).Name & vbCrLf
            ' Right alignment estimates the width from the first line only, at 6 px per character
            ' including its two line-break characters, plus a 10 px gap. For example, a
            ' 38-character first line moves the block 38 × 6 + 10 = 238 px left of Xloc. A longer
            ' later line can still reach past Xloc.
            If AllignFromRightB Then
                Dim MyLength As Integer

                MyLength = s.Length * 6
                ComputeXo = ComputeXo - MyLength - 10
            End If
            ' The factor values are concatenated with VB's default number-to-string conversion, so
            ' unlike the accelerations they are printed unrounded.
            s = s & "Soil 'M': FS(tanFR)= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_Fr & ", FS c'= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_C & ", FS Su= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_Su & vbCrLf
            s = s & "gStab= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_gSTAB & ", gDstab= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_gDSTAB & ", FSres= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_RES & ", FSdriveE= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_DriveEarth & vbCrLf
            s = s & "Actions 'A': Temp= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_LV & ", Perm= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_LP & ", EQ= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_EQ & vbCrLf
            s = s & "Water: FS_Drive= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_WaterDR & ", FS_Res= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_WaterRES & ", HYDgDstab = " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_HYDgDST & ", HYDgStab = " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_HYDgSTAB & vbCrLf
            s = s & "Supports 'R': Temp= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_ANCH_T & ", Perm= " & SoilCodeDefaults.Columns(ScodeIndex).Cases(ScodeCaseIndex).F_ANCH_P & vbCrLf
            g.DrawString(s, MyFont, MyBrushB, ComputeXo, YPos)
        End If
        MyBrushB.Dispose()

    End Sub 'Draw_SoilCode

    ''' <summary>
    ''' Draws up to two text blocks side by side at Yloc. When UseConventional is set, a
    ''' classic-analysis block (drainage option, driving and resisting pressure choice) is drawn at
    ''' Xloc; the water block always follows. The water block's x is Xloc plus the classic block's
    ''' measured width plus 10 px. Without the classic block, s3 keeps its zero default and the
    ''' water block starts at Xloc. Labels here are English only.
    ''' </summary>
    Public Sub Draw_ClassicalAssumptions(ByRef g As Graphics, ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef MyG As GraphDrawing2.GraphSettings, ByVal Xo As Double, ByVal Yloc As Double,
                                 ByRef Xloc As Integer,
                                 ByRef GWT As FlowBoundaryHelpers.AnalysisOptions,
                                  ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                 ByRef DS As SummaryTableBuilder.DesignSection,
                                 ByRef MyFont As Font)
        Dim s0 As String
        Dim MyBrushB As New SolidBrush(Color.Black)
        Dim ComputeXo As Integer
        Dim YPos As Integer

        ComputeXo = Xloc
        YPos = Yloc

        Dim ScodeIndex As Integer = ST.SoilCode_Index
        Dim ScodeCaseIndex As Integer = ST.SoilCode_Case
        Dim s1 As String
        Dim s2 As String
        Dim s As String

        Dim s3 As SizeF
        Dim s4 As String
        Dim s5 As String
        If ST.UseConventional Then
            s = "Classic Assumptions: "
            Select Case ST.UndrainedAnalysis
                Case clsINCis.clsUndrainedAnalysisOption.Drained
                    s = s + "-Drained"
                Case clsINCis.clsUndrainedAnalysisOption.Undrained
                    s = s + "-Undrained"
                Case clsINCis.clsUndrainedAnalysisOption.Partial
                    s = s + "-Undr par."
            End Select

            s = s & vbCrLf
            ' The driving flags are tested in a fixed order and each True one overwrites s0, so
            ' the last True flag wins; for example, with Drive_Ka and Drive_Peck both set the text
            ' reads "Peck 1969, m= ...". If no flag is set, s0 stays Nothing and the line reads
            ' just "Drive: ".
            If ST.Drive_Ka Then
                s0 = "Ka"

            End If

            If ST.Drive_KaTrapezoid Then
                s0 = "Ka-Trap"
                s0 = s0 & "Km= " & Math.Round(ST.Drive_Ka_Mult, 3)
                s0 = s0 & "Htr(%)= " & Math.Round(ST.Drive_Ka_Htri, 0) & "/" & Math.Round(ST.Drive_Ka_HtriBot, 0)
            End If
            If ST.Drive_FHWA Then
                s0 = "FHWA"
                s0 = s0 & ", Km= " & Math.Round(ST.Drive_Ka_Mult, 3)
                s0 = s0 & ", m= " & Math.Round(ST.mClay, 3)
            End If
            If ST.Drive_Ko Then
                s0 = "Ko"

            End If
            If ST.Drive_Peck Then
                s0 = "Peck 1969"
                s0 = s0 & ", m= " & Math.Round(ST.mClay, 3)
            End If


            If ST.Drive_TwoStep_Rect Then
                s0 = "2 Step Rect"
                s0 = s0 & ", RM1= " & Math.Round(ST.Drive_TwoStep_RM1, 3) & "x H"
                s0 = s0 & ", RM2= " & Math.Round(ST.Drive_TwoStep_RM2, 3) & "x H"
            End If
            If ST.Drive_Custom Then
                s0 = "User Def."

            End If
            ' The wall-friction note is appended to whichever driving method won above.
            If ST.UseWallFRA Then
                s0 = s0 + ", + d-Coul"

            End If

            s0 = s + "Drive: " & s0

            If s4 <> "" Then
                s0 = s0 + ", 2nd Wall: " & s4
            End If

            s0 = s0 + vbCrLf

            ' The resisting flags follow the same last-True-wins order: Ko, then Ko times
            ' Resist_Ko_M, then Kp, then Kp divided by Resist_KpDIV.
            If ST.Resist_Ko Then
                s1 = "Ko"
            End If

            If ST.Resist_Ko_Custom Then
                s1 = "Ko x " & Math.Round(ST.Resist_Ko_M, 3)

            End If
            If ST.Resist_Kp Then
                s1 = "Kp"

            End If
            If ST.Resist_KpMult Then
                s1 = "Kp/" & Math.Round(ST.Resist_KpDIV, 3)

            End If


            If ST.UseWallFRP Then
                s1 = s1 + ",+ d"

                ' With wall friction on the passive side, Caquot takes precedence over
                ' Lancellotta, and Coulomb is printed when neither is set.
                If ST.Resist_UseCaquot Then
                    s1 = s1 + "-Caquot"
                ElseIf ST.Resist_UseLancellotta Then
                    s1 = s1 + "-Lancellotta"

                Else
                    s1 = s1 + "-Coul."

                End If
            End If

            s0 = s0 & "Resist: " & s1
            If s5 <> "" Then
                s0 = s0 + ", 2nd Wall: " & s5

            End If
            s0 = s0 + vbCrLf

            ComputeXo = ComputeXo

            g.DrawString(s0, MyFont, MyBrushB, ComputeXo, YPos)
            ' The measured size includes the trailing line breaks; the extra 10 px is the gap
            ' before the water block.
            s3 = g.MeasureString(s0, MyFont)
            s3.Width = s3.Width + 10

        End If

        ComputeXo = ComputeXo + s3.Width

        ' The "g" value printed is DS.Water.Height rounded to three decimals, followed by the unit
        ' text in MyI.UnitDS.
        s = "Water g= " & Math.Round(DS.Water.Height, 3) & " " & MyI.UnitDS & vbCrLf
        s = s + "Mode: "


        ' Only GWT.Mode values 1 to 4 have names here.
        Select Case GWT.Mode
            Case 1
                s1 = "Hydrostatic"

            Case 2
                s1 = "Simple flow"

            Case 3
                s1 = "Full flow"

            Case 4
                s1 = "User-Tab"


        End Select

        s = s + s1 & vbCrLf
        ' The water elevation is GWT.Z rounded to three decimals.
        s2 = "ELwater= " & Math.Round(GWT.Z, 3)

        s = s + s2
        g.DrawString(s, MyFont, MyBrushB, ComputeXo, YPos)
        MyBrushB.Dispose()

    End Sub

    ''' <summary>
    ''' Fills S as a two-column table, with S(0, i) as the label and S(1, i) as the value, one row
    ''' per assumption. Ntot is counted first from the same flags that later decide which rows are
    ''' written, then S is redimensioned once to (1, Ntot). The row counter i starts at −1 and is
    ''' increased before each row is written. Row order: steel code, an optional elastic-loads row,
    ''' the non-linear (springs) group, the limit-equilibrium group, then the driving and resisting
    ''' pressures.
    ''' </summary>
    Public Sub Generate_AssumptionsQuickTable(ByRef S(,) As String, ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyFont As Font)
        Dim MyBrushB As New SolidBrush(Color.Black)
        Dim MyWIDTH As Integer
        Dim Xloc As Integer

        Dim s1 As String
        Dim s2 As String

        Dim s3 As SizeF
        Dim i As Integer
        Dim Ntot As Integer
        Dim S0 As String
        Dim SAx As String
        Dim SAz As String
        Dim S4 As String
        Dim S5 As String
        Dim SHeight As String

        Dim LayLineSTRING As String

        ' With a custom surface line present, "-Wedge" is appended to the driving and resisting
        ' labels; otherwise LayLineSTRING stays Nothing and the labels are unchanged.
        If DS.UseCustomLineMode AndAlso DS.SurfaceLines IsNot Nothing Then LayLineSTRING = "-Wedge"

        ' Worked count with no conventional analysis, springs, EQ or elastic row: −1 + 4 + 2 = 5,
        ' giving rows 0 to 5 (steel code, wall header, drain state, water, drive, resist). With
        ' springs and EQ it is −1 + 4 + 4 + 5 + 2 = 14, covering the 15 rows written.
        Ntot = -1

        If ST.UseConventional Then Ntot = Ntot + 5 Else Ntot = Ntot + 4
        If ST.UseSprings Then Ntot = Ntot + 4
        If ST.mElasticLoads > 1 Or ST.UseElasticityRigidityEquations Then Ntot = Ntot + 1


        ' The five EQ rows counted here (Ax, Az, method, water, height) are written exactly once,
        ' either in the springs group or in the limit-equilibrium group.
        If ST.EQ_Use Then

            Ntot = Ntot + 5

            ' Assigning the rounded Double to a String relies on VB's implicit conversion.
            SAx = Math.Round(ST.EQ_ax, 3)
            SAz = Math.Round(ST.EQ_az, 3)

            ' A rigid wall replaces the method name entirely. For a flexible wall, EQ_Method
            ' values 0 to 6 pick the name, and any other value leaves S5 Nothing.
            If ST.EQ_WallIsRigid = False Then

                Select Case ST.EQ_Method
                    Case 0
                        S5 = "Semirigid"
                        S5 = S5 & ", B= " & Math.Round(ST.EQ_B, 3)
                    Case 1
                        S5 = "Richards-Shi"

                    Case 2
                        S5 = "Building code"
                        If LangNumber = 1 Then
                            S5 = "Normativa"

                        Else

                        End If
                    Case 3
                        S5 = "User"

                    Case 4
                        S5 = "Wood-Auto"
                        ' Ru is appended for the Wood methods only when springs are used.
                        If ST.UseSprings Then
                            S5 = S5 & ", Ru= " & Math.Round(ST.EQ_Ru, 3)
                        Else

                        End If
                    Case 5
                        S5 = "Mononobe"

                    Case 6
                        S5 = "Wood-Manual"
                        If ST.UseSprings Then
                            S5 = S5 & ", Ru= " & Math.Round(ST.EQ_Ru, 3)
                        End If

                End Select
                ' With EQ_Rmethod equal to 1 a reduction is always appended: "ITA 08" for
                ' EQ_CodeIndex 1 and "None" for any other index.
                If ST.EQ_Rmethod = 1 Then
                    s1 = "None"
                    Select Case ST.EQ_CodeIndex
                        Case 1
                            s1 = "ITA 08"

                        Case 0

                        Case 2

                    End Select
                    S5 = S5 & ", R= " & s1
                End If
            Else
                S5 = "Rigid (Wall)"
                If LangNumber = 1 Then
                    S5 = "Paratia rigida"

                End If

            End If

            ' −1 means automatic EC8; 0 and 1 are the permeability codes of
            ' Global_WMpermeabilityOpt.
            Select Case ST.EQ_kFlag

                Case -1
                    S4 = "Automatic EC8"
                    If LangNumber = 1 Then
                        S4 = "Automatico EC8"

                    Else

                    End If
                Case clsINCis.Global_WMpermeabilityOpt.Impervious
                    S4 = "Impervious"
                    If LangNumber = 1 Then
                        S4 = "Impervio"

                    Else

                    End If
                Case clsINCis.Global_WMpermeabilityOpt.Pervious
                    S4 = "Pervious"
                    If LangNumber = 1 Then
                        S4 = "Pervio"

                    End If
            End Select

            ' EQ_Hexc selects the excavation height as the seismic reference; otherwise the wall
            ' height is used.
            If ST.EQ_Hexc Then
                SHeight = "H excavation"

                If LangNumber = 1 Then
                    SHeight = "H scavo"
                End If
            Else
                SHeight = "H wall"

                If LangNumber = 1 Then
                    SHeight = "H paratia"
                End If
            End If
        End If 'ST.Use_EQ

        ' These two slots are for the closing driving and resisting rows, which are written in
        ' every case.
        Ntot = Ntot + 2

        If DS.Stages(0).UseConventional Then
            MyWIDTH = DS.Stages(MyN).UndrainedAnalysis
        End If

        ' ReDim discards any earlier content of S; cells that no branch below writes stay Nothing.
        ReDim S(1, Ntot)

        ' This label ends with a line break, so its cell holds the unit weight on one line above
        ' whatever follows.
        Dim WATERtext As String = "Water"
        If LangNumber = 1 Then WATERtext = "Acqua"
        WATERtext = WATERtext & " g= " & Math.Round(DS.Water.Height, 3) & " " & MyI.UnitDS & vbCrLf
        Dim WaterMODE As String = ""
        ' Each mode has a separate text for when lining is used; a mode outside 1 to 4 leaves
        ' WaterMODE empty.
        Select Case GWT.Mode
            Case 1

                If LangNumber = 1 Then
                    WaterMODE = "Idrostatico"
                    If GWT.UseLining Then WaterMODE = "Idrost.+tampone"
                Else
                    WaterMODE = "Hydrostatic"
                    If GWT.UseLining Then WaterMODE = "Hydrost.+lining"

                End If
            Case 2
                If LangNumber = 1 Then
                    WaterMODE = "Flusso 1D"
                    If GWT.UseLining Then WaterMODE = "No flusso, usare tampone"

                Else
                    WaterMODE = "Simple flow"
                    If GWT.UseLining Then WaterMODE = "No flow, lining used."

                End If
            Case 3
                If LangNumber = 1 Then
                    WaterMODE = "Flownet"
                    If GWT.UseLining Then WaterMODE = "Flownet (no tampone in an. classica)"

                Else
                    WaterMODE = "Flownet"
                    If GWT.UseLining Then WaterMODE = "Flownet (No lining-classic)"

                End If
            Case 4
                If LangNumber = 1 Then
                    WaterMODE = "Pressioni utente"
                    If GWT.UseLining Then WaterMODE = "Press. utente, tampone"

                Else
                    WaterMODE = "User-Tab"
                    If GWT.UseLining Then WaterMODE = "User press., lining"

                End If

        End Select
        i = -1

        i = i + 1
        S(0, i) = "Steel Code:"
        If LangNumber = 1 Then
            S(0, i) = "Codice Acciaio:"

        End If
        ' A failing steel-code lookup, such as an index out of range, gives "Not found" (Italian
        ' "N/A"). The no-design note is appended only when the lookup succeeds.
        Try

            S(1, i) = SteelCodes.CodeRecords(DS.MySteelCode).Name

            If DS.DoNotPerformStructuralDesign Then S(1, i) = S(1, i) & " (NO Wall Design)"
        Catch exSteel As Exception
            S(1, i) = "Not found"
            If LangNumber = 1 Then
                S(1, i) = "N/A"
            End If
        End Try
        ' This condition matches the Ntot increment for the elastic row, so the row always has a
        ' slot.
        If ST.mElasticLoads > 1 Or ST.UseElasticityRigidityEquations Then
            i = i + 1
            S(0, i) = "mElastic.Loads"
            S(1, i) = Math.Round(ST.mElasticLoads, 3)
            If ST.UseElasticityRigidityEquations Then S(1, i) = S(1, i) & ", Equations w rigidity"

        End If


        ' The springs group writes five rows, plus the five EQ rows when EQ is used; that is why
        ' the later EQ block runs only when springs are off.
        If ST.UseSprings Then

            s1 = ""
            s2 = ""
            S0 = ""
            i = i + 1

            S(0, i) = "Non linear"
            S(1, i) = "Assumptions: "
            If LangNumber = 1 Then
                S(0, i) = "Non lineare"
                S(1, i) = "Impostazioni: "

            End If

            ' With DS.ControlESP set the text reads "TSP", and with it cleared it reads "ESP".
            If DS.ControlESP Then
                S(1, i) = S(1, i) & "TSP"
            Else
                S(1, i) = S(1, i) & "ESP"

            End If
            i = i + 1

            ' Partial prints "Default". A value outside the enum leaves S0 as the empty string set
            ' at the start of this group.
            Select Case ST.UndrainedAnalysis
                Case clsINCis.clsUndrainedAnalysisOption.Drained
                    S0 = "Drained"
                    If LangNumber = 1 Then
                        S0 = "Drenato"

                    Else

                    End If
                Case clsINCis.clsUndrainedAnalysisOption.Undrained
                    S0 = "Undrained"
                    If LangNumber = 1 Then
                        S0 = "Non drenato"

                    Else

                    End If
                Case clsINCis.clsUndrainedAnalysisOption.Partial
                    S0 = "Default"


            End Select

            S(0, i) = "Drain State Clays"
            If LangNumber = 1 Then
                S(0, i) = "Cond. Argille"

            End If
            S(1, i) = S0
            i = i + 1

            S(0, i) = WATERtext
            S(1, i) = WaterMODE

            If ST.EQ_Use Then
                i = i + 1
                S(0, i) = "EQ. Ax (g)="
                If LangNumber = 1 Then
                    S(0, i) = "Sisma Ax (g)="

                End If
                S(1, i) = SAx
                i = i + 1
                S(0, i) = "EQ. Az (g) +Up = "
                If LangNumber = 1 Then
                    S(0, i) = "Sisma Az(g) +Su="

                End If
                S(1, i) = SAz
                i = i + 1
                S(0, i) = "EQ. Method"
                If LangNumber = 1 Then
                    S(0, i) = "Sisma Met."

                End If
                S(1, i) = S5
                i = i + 1
                S(0, i) = "EQ. Water"
                If LangNumber = 1 Then
                    S(0, i) = "Sisma Acqua"

                End If
                S(1, i) = S4
                i = i + 1
                S(0, i) = "EQ. Height"
                If LangNumber = 1 Then
                    S(0, i) = "Sisma Altezza"

                End If
                S(1, i) = SHeight
            End If 'EQ.USE


            i = i + 1
            ' In the springs group, driving is always shown as "Ka" unless Drive_Custom is set,
            ' and resisting is always "Kp"; the other Drive_ and Resist_ flags are not read here.
            S(0, i) = "Drive Ka" & LayLineSTRING
            If LangNumber = 1 Then
                S(0, i) = "Agente Ka" & LayLineSTRING

            End If
            s1 = "Ka"
            If ST.Drive_Custom Then
                s1 = "User Def."

                If LangNumber = 1 Then
                    s1 = "Utente"

                End If
            End If
            S(1, i) = s1
            i = i + 1

            s2 = "Kp"
            S(0, i) = "Resist Kp" & LayLineSTRING
            If LangNumber = 1 Then
                S(0, i) = "Resistente Kp" & LayLineSTRING

            End If
            s2 = "Kp"

            S(1, i) = s2
            Xloc = Xloc
        End If 'ST.UseSprings

        ' The limit-equilibrium header row is written in every case; UseSimpleSpanMoments only
        ' adds the hinge-beam note.
        i = i + 1
        If LangNumber = 1 Then
            S(0, i) = "Paratia 1 an. classica"
            S(1, i) = "Impostazioni"
            If ST.UseSimpleSpanMoments Then S(1, i) = "Impostazioni (hinge beam)"
        Else
            S(0, i) = "1st Wall Limit Equilibrium"
            S(1, i) = "Assumptions"
            If ST.UseSimpleSpanMoments Then S(1, i) = "Assumptions (hinge beam)"

        End If
        ' Without springs, the drain-state row belongs to this group. Here S0 has not been set
        ' before, so a value outside the enum leaves the cell Nothing.
        If ST.UseSprings = False Then

            i = i + 1
            Select Case ST.UndrainedAnalysis
                Case clsINCis.clsUndrainedAnalysisOption.Drained
                    S0 = "Drained"
                    If LangNumber = 1 Then
                        S0 = "Drenato"

                    Else

                    End If
                Case clsINCis.clsUndrainedAnalysisOption.Undrained
                    S0 = "Undrained"
                    If LangNumber = 1 Then
                        S0 = "Non drenato"

                    Else

                    End If
                Case clsINCis.clsUndrainedAnalysisOption.Partial
                    S0 = "Default"


            End Select

            S(0, i) = "Drain State Clays"
            If LangNumber = 1 Then
                S(0, i) = "Cond. Argille"

            End If
            S(1, i) = S0
        End If

        i = i + 1

        S(0, i) = WATERtext
        S(1, i) = WaterMODE

        ' EQ rows appear here only when springs are off, which keeps the single +5 in Ntot
        ' correct.
        If ST.EQ_Use And (ST.UseSprings = False) Then

            i = i + 1
            S(0, i) = "EQ. Ax (g)="
            If LangNumber = 1 Then
                S(0, i) = "Sisma Ax(g)="

            End If
            S(1, i) = SAx
            i = i + 1
            S(0, i) = "EQ. Az (g) +Up = "
            If LangNumber = 1 Then
                S(0, i) = "Sisma Az(g) +Su="

            End If
            S(1, i) = SAz
            i = i + 1
            S(0, i) = "EQ. Method"
            If LangNumber = 1 Then
                S(0, i) = "Sisma Met."

            End If
            S(1, i) = S5

            i = i + 1
            S(0, i) = "EQ. Water"
            If LangNumber = 1 Then
                S(0, i) = "Sisma Acqua"

            End If
            S(1, i) = S4
            i = i + 1
            S(0, i) = "EQ. Height"
            If LangNumber = 1 Then
                S(0, i) = "Sisma Altezza"

            End If
            S(1, i) = SHeight
        End If 'EQ.USE

        s1 = ""

        ' Uses the same last-True-wins order as Draw_ClassicalAssumptions, with the Drive_Custom
        ' label translated. If no flag is set, the value cell is the empty string.
        If ST.Drive_Ka Then
            s1 = "Ka"

        End If

        If ST.Drive_KaTrapezoid Then
            s1 = "Ka-Trap"
            s1 = s1 & "Km= " & Math.Round(ST.Drive_Ka_Mult, 3)
            s1 = s1 & "Htr(%)= " & Math.Round(ST.Drive_Ka_Htri, 0) & "/" & Math.Round(ST.Drive_Ka_HtriBot, 0)
        End If

        If ST.Drive_FHWA Then
            s1 = "FHWA"
            s1 = s1 & ", Km= " & Math.Round(ST.Drive_Ka_Mult, 3)
            s1 = s1 & ", m= " & Math.Round(ST.mClay, 3)
        End If


        If ST.Drive_Ko Then
            s1 = "Ko"

        End If

        If ST.Drive_Peck Then
            s1 = "Peck 1969"
            s1 = s1 & ", m= " & Math.Round(ST.mClay, 3)
        End If

        If ST.Drive_TwoStep_Rect Then
            s1 = "2 Step Rect"
            s1 = s1 & ", RM1= " & Math.Round(ST.Drive_TwoStep_RM1, 3) & "x H"
            s1 = s1 & ", RM2= " & Math.Round(ST.Drive_TwoStep_RM2, 3) & "x H"
        End If

        If ST.Drive_Custom Then
            s1 = "User Def."
            If LangNumber = 1 Then
                s1 = "Utente"

            End If
        End If
        If ST.UseWallFRA Then
            s1 = s1 + ", + d-Coul"

        End If

        i = i + 1
        S(0, i) = "Drive" & LayLineSTRING
        If LangNumber = 1 Then
            S(0, i) = "Agente" & LayLineSTRING

        End If
        S(1, i) = s1
        s2 = ""

        ' The resisting text follows the same override order and wall-friction precedence as
        ' Draw_ClassicalAssumptions.
        If ST.Resist_Ko Then
            s2 = "Ko"

        End If

        If ST.Resist_Ko_Custom Then
            s2 = "Ko x " & Math.Round(ST.Resist_Ko_M, 3)

        End If
        If ST.Resist_Kp Then
            s2 = "Kp"

        End If
        If ST.Resist_KpMult Then
            s2 = "Kp/" & Math.Round(ST.Resist_KpDIV, 3)

        End If
        If ST.UseWallFRP Then
            s2 = s2 + ",+ d"

            If ST.Resist_UseCaquot Then
                s2 = s2 + "-Caquot"
            ElseIf ST.Resist_UseLancellotta Then
                s2 = s2 + "-Lancellotta"
            Else
                s2 = s2 + "-Coul."

            End If
        End If
        i = i + 1

        S(0, i) = "Resist" & LayLineSTRING
        If LangNumber = 1 Then
            S(0, i) = "Resistente" & LayLineSTRING

        End If
        ' When a passive cap is used, it is appended rounded to three decimals with MyI.UnitS; for
        ' example, 149.9996 prints " (Max= 150 " followed by the unit text and ")".
        If ST.UseMaxPassivePressure Then s2 = s2 + " (Max= " & Math.Round(ST.PassiveMaxPressure, 3) & " " & MyI.UnitS & ")"
        S(1, i) = s2

        MyWIDTH = DS.Stages(MyN).UndrainedAnalysis

        Xloc = Xloc + s3.Width


        s1 = "Water"
        If LangNumber = 1 Then s1 = "Acqua"
        s1 = s1 & " g= " & Math.Round(DS.Water.Height, 3) & " " & MyI.UnitDS & vbCrLf
        If LangNumber = 1 Then
            s1 = s1 + "Tipo: "

        Else
            s1 = s1 + "Mode: "

        End If


        Select Case GWT.Mode
            Case 1
                If LangNumber = 1 Then
                    s2 = "Idrostatico"
                    If GWT.UseLining Then s2 = "Idrost.+tampone"
                Else
                    s2 = "Hydrostatic"
                    If GWT.UseLining Then s2 = "Hydrost.+lining"

                End If
            Case 2
                If LangNumber = 1 Then
                    s2 = "Flusso 1D"
                    If GWT.UseLining Then s2 = "No flusso, usare tampone"

                Else
                    s2 = "Simple flow"
                    If GWT.UseLining Then s2 = "No flow, lining used."

                End If

            Case 3
                If LangNumber = 1 Then
                    s2 = "Flownet"
                    If GWT.UseLining Then s2 = "Flownet (no tampone in an. classica)"

                Else
                    s2 = "Flownet"
                    If GWT.UseLining Then s2 = "Flownet (No lining-classic)"

                End If
            Case 4
                If LangNumber = 1 Then
                    s2 = "Pressioni utente"
                    If GWT.UseLining Then s2 = "Press. utente, tampone"

                Else
                    s2 = "User-Tab"
                    If GWT.UseLining Then s2 = "User press., lining"
                End If

        End Select


        s1 = s1 + s2 & vbCrLf
        S0 = "ELwater= " & Math.Round(GWT.Z, 3)

        s1 = s1 + S0
    End Sub

End Module
