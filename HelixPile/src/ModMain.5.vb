' Resolves soil strength at a point or for a stage, finds boring layers below a stage surface, and
' handles decimal separators, line and ground intersections, coordinate text, value prompts,
' draw-tool state and a load drawing scale. SoilAt_XYZ_BASE finds the layer under the surface from
' Y_Surface and the boring elevations, then picks drained or undrained strength, optionally
' applies Su profiles, and divides strengths by code factors. SoilAt_Stage applies the same
' selection and factoring to a soil it is given. The three surface intersection routines share one
' scheme: a horizontal-line scan when m is 0, otherwise a segment-by-segment LinesIntersect search
' with extensions past the end points. TEXT_ToCoordinates parses numbers with CDbl in the current
' culture; the decimal helpers read that culture's separator by formatting 0.1.
Option Strict Off
Option Explicit On

Imports clipper2lib
Imports DeepExDxf
Imports DeepExCurveFITTING
Imports DeepExMakeSection
Imports DeepExCloud
Imports DeepExLinkCsharp
Imports SpreadsheetSettingsDLL
Imports STRAUSS8MATH
Imports DeepExPile
Imports CBios.Windows.DataVisualization.Charting
Imports CBios.Windows.Forms
Imports DeepExCommandSAP2000
Imports DeepExSAP2000
Imports DeepEXCommandsBOUSSINESQ
Imports DeepExLoadBoussinesq
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports CBiosMathNet
Imports Deepexpiles
Imports GeometryHelpers
Imports Mod_XY_TO_PLAXIS
Imports System.Reflection

Partial Module ModMain

    ''' <summary>
    ''' Resolves the soil at elevation Z under position X for stage MyN in boring MyB. It locates
    ''' the layer, picks drained or undrained strength, optionally overlays Su profiles, divides
    ''' strengths by code factors, and converts angles when UseRadians is set. When Z is above the
    ''' elevation returned by Y_Surface, the result keeps the zero cohesion, friction and unit
    ''' weights set below.
    ''' </summary>
    Public Function SoilAt_XYZ_BASE(MyN As Integer, X As Double, Z As Double, ByRef MyST As StageListHelpers.StageSettings, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef UseRadians As Boolean, ByRef UseSlopeSearchCode As Boolean, ByRef SuTags As List(Of String)) As EarthPressure.SoilLayer2
        Dim TopSubLayer As Integer
        Dim L As Integer
        Dim MySoil As New EarthPressure.SoilLayer2
        MySoil.Cohesion = 0
        MySoil.FrictionAngle = 0
        MySoil.UnitWeightDry = 0
        MySoil.UnitWeightTotal = 0
        Dim TopElev As Double
        TopElev = Y_Surface(MyN, X, MyST)
        ' Z equal to the surface counts as in the ground here (<=), whereas LayerAt_XYZ_BASE and
        ' soilIDAt_XYZ_BASE use a strict < and return -1 at the surface.
        If Z <= TopElev Then
            L = 1
            ' L defaults to 1. Only when Z is below EL(1) is every index 0..Nlayers scanned, and
            ' the largest index whose EL is above Z is kept. With EL = 10, 8, 5, 2 and Z = 3,
            ' indices 0, 1 and 2 qualify, so L = 2; with Z = 6, L = 1.
            If Not Z >= MyB.EL(1) Then
                For TopSubLayer = 0 To MyB.Nlayers()
                    If Z < MyB.EL(TopSubLayer) Then
                        L = TopSubLayer
                    End If
                Next
            End If
            ' All other properties come from the cloned layer; the clay block below overrides only
            ' cohesion and friction angle.
            MySoil = MySoils(MyB.MyLayerIndex(L)).Clone(False)
            Dim IS_Undrained_HERE As Boolean = False
            If MySoils(MyB.MyLayerIndex(L)).SoilType = MODsoils.SoilType.CLAY Then
                ' UndrainedAnalysis 0 keeps drained c and phi. A value of 1 uses Su with phi = 0
                ' for every clay, and 2 does so only for clays flagged IsUndrained. Any other
                ' value leaves the cloned values. IS_Undrained_HERE records whether Su was used,
                ' so the Su profile adjustment runs only in that case.
                Select Case MyST.UndrainedAnalysis
                    Case 0            'Drained
                        MySoil.Cohesion = MySoils(MyB.MyLayerIndex(L)).Cohesion
                        MySoil.FrictionAngle = MySoils(MyB.MyLayerIndex(L)).FrictionAngle
                    Case 1            'Undrained - healthy
                        MySoil.FrictionAngle = 0
                        MySoil.Cohesion = MySoils(MyB.MyLayerIndex(L)).UndrainedShearStrength
                        IS_Undrained_HERE = True
                    Case 2            'Undrained - must check drained condition
                        If MySoils(MyB.MyLayerIndex(L)).IsUndrained Then
                            MySoil.FrictionAngle = 0
                            MySoil.Cohesion = MySoils(MyB.MyLayerIndex(L)).UndrainedShearStrength
                            IS_Undrained_HERE = True
                        End If
                End Select
                'Applies the Su of the Su profiles before the division takes place
                If SuTags IsNot Nothing AndAlso SuTags.Count > 0 AndAlso IS_Undrained_HERE Then
                    AdjustForSoilSuProfiles(MySoil, MyB.Layers(L).SoilTypeIndex, MyN, MyB, SuTags, Z, MOD_3D_Project.Project3D.SuProfiles)
                End If
            End If
        End If
        ' The right-hand group requires Not UseMultipleCodes, so the whole test reduces to four
        ' conditions: UseSlopeSearchCode is false, the soil has UseInVariation, the stage has
        ' SoilCode_Use, and a single code is in use. The factors then come from the stage's
        ' selected column and case in SoilCodeDefaults; the Else branch covers the multiple-code
        ' case.
        If (MyST.UseMultipleCodes = True Or Not UseSlopeSearchCode) AndAlso (MySoil.UseInVariation And MyST.SoilCode_Use And Not MyST.UseMultipleCodes) Then
            Dim RSLIP As Double = 1
            Dim RC As Double = 1
            Dim RFr As Double = 1
            Dim RSu As Double = 1
            'must exclude the soils that are not included in the variation
            'MUST MODIFY PROFILE PROPERTIES BASED ON FS
            RFr = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr
            RC = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
            RSu = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
            'DETERMINES THE UNDRINED SHEAR STRENGTH
            If MySoils(MyB.MyLayerIndex(L)).SoilType = MODsoils.SoilType.CLAY Then
                Select Case MyST.UndrainedAnalysis
                    Case 0            'Drained
                        RSLIP = RC
                    Case 1            'Undrained - healthy
                        RSLIP = RSu
                    Case 2            'Undrained - must check drained condition
                        If MySoils(MyB.MyLayerIndex(L)).IsUndrained Then
                            RSLIP = RSu
                        End If
                End Select
                ' Angles are factored on their tangent: phi' = atan(tan(phi) / RFr). With phi = 30
                ' and RFr = 1.25, tan 30 = 0.577, divided it gives 0.462, so phi' is about 24.8
                ' degrees. A phi of 0 from the undrained branch stays 0.
                MySoil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(MySoil.ConstantVolumeFrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
                MySoil.FRpeak = Math.Atan(Math.Tan(MySoil.FRpeak * Math.PI / 180) / RFr) * 180 / Math.PI
            Else
                RSLIP = RC
                ' For non-clay soils the constant-volume and peak angles are both rebuilt from
                ' FrictionAngle, not from their own stored values. This must run before
                ' FrictionAngle itself is factored below, or the reduction would be applied twice
                ' to them.
                MySoil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(MySoil.FrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
                MySoil.FRpeak = Math.Atan(Math.Tan(MySoil.FrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
            End If
            MySoil.FrictionAngle = Math.Atan(Math.Tan(MySoil.FrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
            ' Example: a cohesion of 20 with RSLIP 1.25 becomes 16. Where Su replaced cohesion
            ' above, the Su value is divided by the Su factor instead.
            MySoil.Cohesion = MySoil.Cohesion / RSLIP
        Else
            ' The multiple-code path takes its factors only from Cases(0) of tempUserCode. Unlike
            ' the single-code path, non-clay soils here keep their stored constant-volume and peak
            ' angles unfactored.
            If MySoil.UseInVariation And MyST.UseMultipleCodes Then
                Dim RSLIP As Double = 1
                Dim RC As Double = 1
                Dim RFr As Double = 1
                Dim RSu As Double = 1

                RFr = tempUserCode.Cases(0).F_Fr
                RC = tempUserCode.Cases(0).F_C
                RSu = tempUserCode.Cases(0).F_Su
                'DETERMINES THE UNDRINED SHEAR STRENGTH
                If MySoils(MyB.MyLayerIndex(L)).SoilType = MODsoils.SoilType.CLAY Then
                    Select Case MyST.UndrainedAnalysis
                        Case 0            'Drained
                            RSLIP = RC
                        Case 1            'Undrained - healthy
                            RSLIP = RSu
                        Case 2            'Undrained - must check drained condition
                            If MySoils(MyB.MyLayerIndex(L)).IsUndrained Then
                                RSLIP = RSu
                            End If
                    End Select
                    MySoil.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(MySoil.ConstantVolumeFrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
                    MySoil.FRpeak = Math.Atan(Math.Tan(MySoil.FRpeak * Math.PI / 180) / RFr) * 180 / Math.PI
                Else
                    RSLIP = RC
                End If
                MySoil.FrictionAngle = Math.Atan(Math.Tan(MySoil.FrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
                MySoil.Cohesion = MySoil.Cohesion / RSLIP
            End If
        End If
        ' The conversion runs last because all the factoring above works in degrees; cohesion and
        ' unit weights are not touched.
        If UseRadians Then
            MySoil.FrictionAngle *= Math.PI / 180
            MySoil.ConstantVolumeFrictionAngle *= Math.PI / 180
            MySoil.FRpeak *= Math.PI / 180
        End If
        Return MySoil
    End Function
    ''' <summary>
    ''' Applies the same drained or undrained selection, code factoring and radian conversion as
    ''' SoilAt_XYZ_BASE to a supplied soil rather than one located by position. There is no layer
    ''' search and no Su profile adjustment; every change is made on MySoil_OUT after the Clone.
    ''' </summary>
    Public Function SoilAt_Stage(ByRef MyST As StageListHelpers.StageSettings, ByRef MyB As BoringHelpers.Boring, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef UseRadians As Boolean, ByRef UseSlopeSearchCode As Boolean, ByRef MySoil As EarthPressure.SoilLayer2) As EarthPressure.SoilLayer2
        Dim MySoil_OUT As New EarthPressure.SoilLayer2
        MySoil_OUT.Cohesion = 0
        MySoil_OUT.FrictionAngle = 0
        MySoil_OUT.UnitWeightDry = 0
        MySoil_OUT.UnitWeightTotal = 0
        MySoil_OUT = MySoil.Clone(False)
        If MySoil.SoilType = MODsoils.SoilType.CLAY Then
            Select Case MyST.UndrainedAnalysis
                Case 0            'Drained
                    MySoil_OUT.Cohesion = MySoil.Cohesion
                    MySoil_OUT.FrictionAngle = MySoil.FrictionAngle
                Case 1            'Undrained - healthy
                    MySoil_OUT.FrictionAngle = 0
                    MySoil_OUT.Cohesion = MySoil.UndrainedShearStrength
                Case 2            'Undrained - must check drained condition
                    If MySoil.IsUndrained Then
                        MySoil_OUT.FrictionAngle = 0
                        MySoil_OUT.Cohesion = MySoil.UndrainedShearStrength
                    End If
            End Select
        End If
        ' Same test as in SoilAt_XYZ_BASE: it passes only for single-code factoring with
        ' UseSlopeSearchCode false, a soil with UseInVariation and a stage with SoilCode_Use.
        If (MyST.UseMultipleCodes = True Or Not UseSlopeSearchCode) AndAlso (MySoil_OUT.UseInVariation And MyST.SoilCode_Use And Not MyST.UseMultipleCodes) Then
            Dim RSLIP As Double = 1
            Dim RC As Double = 1
            Dim RFr As Double = 1
            Dim RSu As Double = 1
            RFr = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Fr
            RC = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_C
            RSu = SoilCodeDefaults.Columns(MyST.SoilCode_Index).Cases(MyST.SoilCode_Case).F_Su
            'DETERMINES THE UNDRINED SHEAR STRENGTH
            If MySoil.SoilType = MODsoils.SoilType.CLAY Then
                Select Case MyST.UndrainedAnalysis
                    Case 0            'Drained
                        RSLIP = RC
                    Case 1            'Undrained - healthy
                        RSLIP = RSu
                    Case 2            'Undrained - must check drained condition
                        If MySoil.IsUndrained Then
                            RSLIP = RSu
                        End If
                End Select
                MySoil_OUT.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(MySoil_OUT.ConstantVolumeFrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
                MySoil_OUT.FRpeak = Math.Atan(Math.Tan(MySoil_OUT.FRpeak * Math.PI / 180) / RFr) * 180 / Math.PI
            Else
                RSLIP = RC
                ' Non-clay angles are derived from FrictionAngle before FrictionAngle itself is
                ' reduced below, so each receives a single reduction.
                MySoil_OUT.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(MySoil_OUT.FrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
                MySoil_OUT.FRpeak = Math.Atan(Math.Tan(MySoil_OUT.FrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
            End If
            MySoil_OUT.FrictionAngle = Math.Atan(Math.Tan(MySoil_OUT.FrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
            MySoil_OUT.Cohesion = MySoil_OUT.Cohesion / RSLIP
        Else
            ' The multiple-code case uses Cases(0) of tempUserCode; non-clay soils keep their
            ' constant-volume and peak angles unchanged here.
            If MySoil_OUT.UseInVariation And MyST.UseMultipleCodes Then
                Dim RSLIP As Double = 1
                Dim RC As Double = 1
                Dim RFr As Double = 1
                Dim RSu As Double = 1

                RFr = tempUserCode.Cases(0).F_Fr
                RC = tempUserCode.Cases(0).F_C
                RSu = tempUserCode.Cases(0).F_Su
                'DETERMINES THE UNDRINED SHEAR STRENGTH
                If MySoil.SoilType = MODsoils.SoilType.CLAY Then
                    Select Case MyST.UndrainedAnalysis
                        Case 0            'Drained
                            RSLIP = RC
                        Case 1            'Undrained - healthy
                            RSLIP = RSu
                        Case 2            'Undrained - must check drained condition
                            If MySoil.IsUndrained Then
                                RSLIP = RSu
                            End If
                    End Select
                    MySoil_OUT.ConstantVolumeFrictionAngle = Math.Atan(Math.Tan(MySoil_OUT.ConstantVolumeFrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
                    MySoil_OUT.FRpeak = Math.Atan(Math.Tan(MySoil_OUT.FRpeak * Math.PI / 180) / RFr) * 180 / Math.PI
                Else
                    RSLIP = RC
                End If
                MySoil_OUT.FrictionAngle = Math.Atan(Math.Tan(MySoil_OUT.FrictionAngle * Math.PI / 180) / RFr) * 180 / Math.PI
                MySoil_OUT.Cohesion = MySoil_OUT.Cohesion / RSLIP
            End If
        End If
        If UseRadians Then
            MySoil_OUT.FrictionAngle *= Math.PI / 180
            MySoil_OUT.ConstantVolumeFrictionAngle *= Math.PI / 180
            MySoil_OUT.FRpeak *= Math.PI / 180
        End If
        Return MySoil_OUT
    End Function
    ''' <summary>
    ''' Returns the index of the layer in MyB that contains Z below the surface of stage MyN, or -1
    ''' when Z is at or above that surface. There is no EL(1) guard as in SoilAt_XYZ_BASE, so with
    ''' EL(0) = 10, EL(1) = 8 and Z = 9 only index 0 qualifies and 0 is returned.
    ''' </summary>
    Public Function LayerAt_XYZ_BASE(MyN As Integer, X As Double, Z As Double, ByRef MyST As StageListHelpers.StageSettings, ByRef MyB As BoringHelpers.Boring) As Integer
        Dim L As Integer
        Dim TopSubLayer As Integer
        Dim TopElev As Double
        LayerAt_XYZ_BASE = -1
        TopElev = Y_Surface(MyN, X, MyST)
        If Z < TopElev Then
            L = 1
            For TopSubLayer = 0 To MyB.Nlayers()
                If Z < MyB.EL(TopSubLayer) Then
                    L = TopSubLayer
                End If
            Next
            LayerAt_XYZ_BASE = L
        End If
    End Function
    ''' <summary>
    ''' Uses the same search as LayerAt_XYZ_BASE but returns the SoilTypeIndex of the layer found,
    ''' or -1 at or above the surface.
    ''' </summary>
    Public Function soilIDAt_XYZ_BASE(MyN As Integer, X As Double, Z As Double, ByRef MyST As StageListHelpers.StageSettings, ByRef MyB As BoringHelpers.Boring) As Integer
        Dim L As Integer
        Dim TopSubLayer As Integer
        Dim TopElev As Double
        soilIDAt_XYZ_BASE = -1
        TopElev = Y_Surface(MyN, X, MyST)
        If Z < TopElev Then
            L = 1
            For TopSubLayer = 0 To MyB.Nlayers
                If Z < MyB.EL(TopSubLayer) Then
                    L = TopSubLayer
                End If
            Next
            soilIDAt_XYZ_BASE = MyB.Layers(L).SoilTypeIndex
        End If
    End Function
    ''' <summary>
    ''' Formatting 0.1 in the current culture gives "0.1" or "0,1", so the character at index 1 is
    ''' that culture's decimal separator. When it differs from ExistDEC, every occurrence of
    ''' ExistDEC in s is replaced with it; otherwise s is left as is.
    ''' </summary>
    Public Sub Smart_DecimalStringReplace(ByRef s As String, ByRef ExistDEC As String)
        Dim Tenth As Double = 0.1
        Dim nwDEC As String
        nwDEC = Tenth.ToString
        nwDEC = nwDEC.Substring(1, 1)
        If Not (nwDEC = ExistDEC) Then
            s = s.Replace(ExistDEC, nwDEC)
        End If
        s = s
    End Sub
    ''' <summary>
    ''' Returns "." if S contains one anywhere, else "," if present, else S itself; for "1,234.5"
    ''' the result is ".". If S is Nothing, IndexOf throws, both exceptions are swallowed and
    ''' Nothing is returned.
    ''' </summary>
    Public Function Return_DecimalString(ByRef S As String) As String
        Return_DecimalString = S
        Try
            If S.IndexOf(".") >= 0 Then
                Return_DecimalString = "."
                Exit Function
            End If
        Catch EX As Exception
        End Try
        Try
            If S.IndexOf(",") >= 0 Then
                Return_DecimalString = ","
            End If
        Catch EX As Exception
        End Try
    End Function
    ''' <summary>
    ''' Uses the same 0.1 formatting to read the current culture's decimal separator.
    ''' </summary>
    Public Function Return_CurrentDecimal() As String
        Return (0.1).ToString.Substring(1, 1)
    End Function
    ''' <summary>
    ''' Intersects the line through (X0, Y0) with slope m with the LeftSurface polyline of stage ST.
    ''' Only LookLeft = True searches; otherwise found stays False. xi and yi are written only on a
    ''' hit.
    ''' </summary>
    Public Function Find_Line_StageIntersection(LookLeft As Boolean, ByRef X0 As Double, ByRef Y0 As Double, ByRef m As Double, ByRef ST As StageListHelpers.StageSettings, ByRef xi As Double, ByRef yi As Double) As Boolean
        Dim iSeg As Integer, mm As Integer
        Dim found As Boolean, xout As Double, yout As Double
        Dim X1 As Double, Y1 As Double, X2 As Double, Y2 As Double
        Dim Ye As Double
        If LookLeft = True Then
            'Look for intersection over the stage
            mm = (ST.LeftSurface.GetUpperBound(0))
            ' Ye is the line's elevation at the first surface point, computed as Y0 + m * (X0 -
            ' first surface X).
            Ye = Y0 + m * (X0 - ST.LeftSurface(0).X)
            ' If the first surface point is above Ye and m >= 0, the line is treated as missing the
            ' stage. Otherwise the hit is set at that point's elevation along the line.
            If ST.LeftSurface(0).Y > Ye Then
                If m >= 0 Then
                    found = False
                Else
                    found = True
                    yout = ST.LeftSurface(0).Y
                    xout = (yout - Y0) / m + X0
                End If
            Else
                X1 = ST.LeftSurface(0).X : Y1 = ST.LeftSurface(0).Y
                ' Each consecutive surface segment is passed to LinesIntersect in point order, and
                ' the first segment reporting a hit supplies xout and yout.
                For iSeg = 1 To mm
                    X2 = ST.LeftSurface(iSeg).X : Y2 = ST.LeftSurface(iSeg).Y
                    found = LinesIntersect(X0, Y0, m, X1, Y1, X2, Y2, xout, yout)
                    If found Then
                        Exit For
                    End If
                    X1 = X2 : Y1 = Y2
                Next iSeg
            End If
        End If
        If found Then
            xi = xout : yi = yout
        End If
        Find_Line_StageIntersection = found
    End Function 'find intersection
    ''' <summary>
    ''' Intersects the line y = Y0 + m(x - X0) with the ground polyline Xground/Zground, whose
    ''' arrays share indices. For m = 0 the polyline is scanned for a crossing at height Y0, from
    ''' the left or right as LookFromleft asks. Otherwise segments go through LinesIntersect in
    ''' order, with extensions before the first and after the last point. xi and yi are written only
    ''' when found.
    ''' </summary>
    Public Function Find_Line_SurfaceIntersection(ByRef X0 As Double, ByRef Y0 As Double, ByRef m As Double, ByRef xi As Double, ByRef yi As Double, ByRef Xground() As Double, ByRef Zground() As Double, LookFromleft As Boolean) As Boolean
        Dim iSeg As Integer
        Dim found As Boolean, xout As Double, yout As Double
        Dim X1 As Double, Y1 As Double, X2 As Double, Y2 As Double
        Dim mm As Integer
        Dim Ye As Double
        Dim ymin As Double, ymax As Double
        mm = Xground.GetUpperBound(0)
        If m = 0 Then
            'look for intersections vertically
            If LookFromleft = True Then
                ' Segments are visited left to right. A segment starting at or right of X0 hits
                ' when its Z range spans Y0, and x is interpolated along it. ymax is then reused
                ' to hold dx/dz: for segment (5,2)-(7,6) and Y0 = 3, dx/dz = 2/4 = 0.5, so x = 5 +
                ' 0.5 * 1 = 5.5.
                For iSeg = 0 To mm - 1
                    If Xground(iSeg) >= X0 Then
                        ymax = Math.Max(Zground(iSeg), Zground(iSeg + 1))
                        ymin = Math.Min(Zground(iSeg), Zground(iSeg + 1))
                        If ymin <= Y0 And Y0 <= ymax Then
                            found = True : yout = Y0
                            ' A vertical segment gives its own X directly.
                            If Xground(iSeg) = Xground(iSeg + 1) Then
                                xout = Xground(iSeg)
                            Else
                                If ymax <> ymin Then
                                    ymax = (Xground(iSeg + 1) - Xground(iSeg)) / (Zground(iSeg + 1) - Zground(iSeg))
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                Else
                                    ' In this branch the segment is horizontal at height Y0, so Y0
                                    ' - Zground(iSeg) is 0 and x is the segment start.
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                End If
                            End If
                            Exit For
                        End If
                    Else
                        ' A segment starting left of X0 counts only when it strictly straddles X0
                        ' and is not horizontal. Its crossing at Y0 may lie on either side of X0.
                        If Xground(iSeg) < X0 And X0 < Xground(iSeg + 1) Then
                            If Zground(iSeg + 1) <> Zground(iSeg) Then
                                If Y0 <= Math.Max(Zground(iSeg + 1), Zground(iSeg)) And Y0 >= Math.Min(Zground(iSeg + 1), Zground(iSeg)) Then
                                    ymax = (Xground(iSeg + 1) - Xground(iSeg)) / (Zground(iSeg + 1) - Zground(iSeg))
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                    yout = Y0 : found = True : Exit For
                                End If
                            End If
                        End If
                    End If
                Next iSeg
            Else
                ' The right-to-left scan visits segments from the last one backwards. It accepts
                ' the first segment whose start is at or left of X0 and whose Z range spans Y0;
                ' that segment's end may lie right of X0.
                For iSeg = mm - 1 To 0 Step -1
                    If Xground(iSeg) <= X0 Then
                        ymax = Math.Max(Zground(iSeg), Zground(iSeg + 1))
                        ymin = Math.Min(Zground(iSeg), Zground(iSeg + 1))
                        If ymin <= Y0 And Y0 <= ymax Then
                            found = True : yout = Y0
                            If Xground(iSeg) = Xground(iSeg + 1) Then
                                xout = Xground(iSeg)
                            Else
                                If ymax <> ymin Then
                                    ymax = (Xground(iSeg + 1) - Xground(iSeg)) / (Zground(iSeg + 1) - Zground(iSeg))
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                Else
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                End If
                            End If
                            Exit For
                        End If
                    End If
                Next iSeg
            End If
        Else
            'Look for intersection over the surface
            Ye = Y0 + m * (Xground(0) - X0)
            ' Before the first ground point: if the ground is above the line there and m < 0, the
            ' hit is placed where the line reaches Zground(0). Example: X0 = 10, Y0 = 0, m = -0.5
            ' and first point (0, 8) give Ye = 5 < 8, so x = 8 / -0.5 + 10 = -6 and y = 8. With m
            ' > 0, found stays False and the segment search below still runs.
            If Zground(0) > Ye Then
                If m > 0 Then
                    found = False
                Else
                    found = True
                    yout = Zground(0)
                    xout = (yout - Y0) / m + X0
                End If
            End If
            If Not found Then
                X1 = Xground(0) : Y1 = Zground(0)
                ' The first segment, in point order, for which LinesIntersect reports a hit wins.
                For iSeg = 1 To mm
                    X2 = Xground(iSeg) : Y2 = Zground(iSeg)
                    found = LinesIntersect(X0, Y0, m, X1, Y1, X2, Y2, xout, yout)
                    If found Then
                        Exit For
                    End If
                    X1 = X2 : Y1 = Y2
                Next iSeg
                If Not found Then
                    ' Past the last ground point the extension is mirrored. Ground above the line
                    ' there with m > 0 places the hit where the line reaches Zground(mm); with m <
                    ' 0 there is no hit.
                    Ye = Y0 + m * (Xground(mm) - X0)
                    If Zground(mm) > Ye Then
                        If m < 0 Then
                            found = False
                        Else
                            found = True
                            yout = Zground(mm)
                            xout = (yout - Y0) / m + X0
                        End If
                    End If
                End If
            End If
        End If
        If found Then
            xi = xout : yi = yout
        End If
        Find_Line_SurfaceIntersection = found
    End Function 'find intersection
    ''' <summary>
    ''' Runs the same search as the overload without indices and also returns, in iP1 and iP2, the
    ''' polyline indices of the hit segment's endpoints. In the right-to-left horizontal scan iP1 is
    ''' the higher index, so iP1 is the endpoint met first in the scan direction. Neither is set for
    ''' a hit from the extension past the last point, nor when there is no hit.
    ''' </summary>
    Public Function Find_Line_SurfaceIntersection(ByRef X0 As Double, ByRef Y0 As Double, ByRef m As Double, ByRef xi As Double, ByRef yi As Double, ByRef Xground() As Double, ByRef Zground() As Double, LookFromleft As Boolean, ByRef iP1 As Integer, ByRef iP2 As Integer) As Boolean
        Dim iSeg As Integer
        Dim found As Boolean, xout As Double, yout As Double
        Dim X1 As Double, Y1 As Double, X2 As Double, Y2 As Double
        Dim mm As Integer
        Dim Ye As Double
        Dim ymin As Double, ymax As Double
        mm = Xground.GetUpperBound(0)
        If m = 0 Then
            'look for intersections vertically
            If LookFromleft = True Then
                For iSeg = 0 To mm - 1
                    If Xground(iSeg) >= X0 Then
                        ymax = Math.Max(Zground(iSeg), Zground(iSeg + 1))
                        ymin = Math.Min(Zground(iSeg), Zground(iSeg + 1))
                        If ymin <= Y0 And Y0 <= ymax Then
                            found = True : yout = Y0
                            If Xground(iSeg) = Xground(iSeg + 1) Then
                                xout = Xground(iSeg)
                            Else
                                If ymax <> ymin Then
                                    ymax = (Xground(iSeg + 1) - Xground(iSeg)) / (Zground(iSeg + 1) - Zground(iSeg))
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                Else
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                End If
                            End If
                            iP1 = iSeg : iP2 = iSeg + 1
                            Exit For
                        End If
                    Else
                        If Xground(iSeg) < X0 And X0 < Xground(iSeg + 1) Then
                            If Zground(iSeg + 1) <> Zground(iSeg) Then
                                If Y0 <= Math.Max(Zground(iSeg + 1), Zground(iSeg)) And Y0 >= Math.Min(Zground(iSeg + 1), Zground(iSeg)) Then
                                    ymax = (Xground(iSeg + 1) - Xground(iSeg)) / (Zground(iSeg + 1) - Zground(iSeg))
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                    yout = Y0 : found = True : iP1 = iSeg : iP2 = iSeg + 1 : Exit For
                                End If
                            End If
                        End If
                    End If
                Next iSeg
            Else
                For iSeg = mm - 1 To 0 Step -1
                    If Xground(iSeg) <= X0 Then
                        ymax = Math.Max(Zground(iSeg), Zground(iSeg + 1))
                        ymin = Math.Min(Zground(iSeg), Zground(iSeg + 1))
                        If ymin <= Y0 And Y0 <= ymax Then
                            found = True : yout = Y0
                            If Xground(iSeg) = Xground(iSeg + 1) Then
                                xout = Xground(iSeg)
                            Else
                                If ymax <> ymin Then
                                    ymax = (Xground(iSeg + 1) - Xground(iSeg)) / (Zground(iSeg + 1) - Zground(iSeg))
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                Else
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                End If
                            End If
                            iP1 = iSeg + 1 : iP2 = iSeg
                            Exit For
                        End If
                    End If
                Next iSeg
            End If
        Else
            'Look for intersection over the surface
            Ye = Y0 + m * (Xground(0) - X0)
            If Zground(0) > Ye Then
                If m > 0 Then
                    found = False
                Else
                    found = True
                    yout = Zground(0)
                    xout = (yout - Y0) / m + X0
                    ' The start extension reports segment 0-1 even though the hit lies before
                    ' point 0.
                    iP1 = 0 : iP2 = 1
                End If
            End If
            If Not found Then
                X1 = Xground(0) : Y1 = Zground(0)
                For iSeg = 1 To mm
                    X2 = Xground(iSeg) : Y2 = Zground(iSeg)
                    found = LinesIntersect(X0, Y0, m, X1, Y1, X2, Y2, xout, yout)
                    If found Then
                        iP1 = iSeg - 1 : iP2 = iSeg : Exit For
                    End If
                    X1 = X2 : Y1 = Y2
                Next iSeg
                If Not found Then
                    Ye = Y0 + m * (Xground(mm) - X0)
                    If Zground(mm) > Ye Then
                        If m < 0 Then
                            found = False
                        Else
                            found = True
                            yout = Zground(mm)
                            xout = (yout - Y0) / m + X0
                        End If
                    End If
                End If
            End If
        End If
        If found Then
            xi = xout : yi = yout
        End If
        Find_Line_SurfaceIntersection = found
    End Function 'find intersection
    ''' <summary>
    ''' The body matches the indexed Find_Line_SurfaceIntersection overload line for line, with the
    ''' same scans, end extensions and iP1/iP2 reporting.
    ''' </summary>
    Public Function Find_Line_SurfaceIntersectionFromPoint(ByRef X0 As Double, ByRef Y0 As Double, ByRef m As Double, ByRef xi As Double, ByRef yi As Double, ByRef Xground() As Double, ByRef Zground() As Double, LookFromleft As Boolean, ByRef iP1 As Integer, ByRef iP2 As Integer) As Boolean
        Dim iSeg As Integer
        Dim found As Boolean, xout As Double, yout As Double
        Dim X1 As Double, Y1 As Double, X2 As Double, Y2 As Double
        Dim mm As Integer
        Dim Ye As Double
        Dim ymin As Double, ymax As Double
        mm = Xground.GetUpperBound(0)
        If m = 0 Then
            'look for intersections vertically
            If LookFromleft = True Then
                For iSeg = 0 To mm - 1
                    If Xground(iSeg) >= X0 Then
                        ymax = Math.Max(Zground(iSeg), Zground(iSeg + 1))
                        ymin = Math.Min(Zground(iSeg), Zground(iSeg + 1))
                        If ymin <= Y0 And Y0 <= ymax Then
                            found = True : yout = Y0
                            If Xground(iSeg) = Xground(iSeg + 1) Then
                                xout = Xground(iSeg)
                            Else
                                If ymax <> ymin Then
                                    ymax = (Xground(iSeg + 1) - Xground(iSeg)) / (Zground(iSeg + 1) - Zground(iSeg))
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                Else
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                End If
                            End If
                            iP1 = iSeg : iP2 = iSeg + 1
                            Exit For
                        End If
                    Else
                        If Xground(iSeg) < X0 And X0 < Xground(iSeg + 1) Then
                            If Zground(iSeg + 1) <> Zground(iSeg) Then
                                If Y0 <= Math.Max(Zground(iSeg + 1), Zground(iSeg)) And Y0 >= Math.Min(Zground(iSeg + 1), Zground(iSeg)) Then
                                    ymax = (Xground(iSeg + 1) - Xground(iSeg)) / (Zground(iSeg + 1) - Zground(iSeg))
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                    yout = Y0 : found = True : iP1 = iSeg : iP2 = iSeg + 1 : Exit For
                                End If
                            End If
                        End If
                    End If
                Next iSeg
            Else
                For iSeg = mm - 1 To 0 Step -1
                    If Xground(iSeg) <= X0 Then
                        ymax = Math.Max(Zground(iSeg), Zground(iSeg + 1))
                        ymin = Math.Min(Zground(iSeg), Zground(iSeg + 1))
                        If ymin <= Y0 And Y0 <= ymax Then
                            found = True : yout = Y0
                            If Xground(iSeg) = Xground(iSeg + 1) Then
                                xout = Xground(iSeg)
                            Else
                                If ymax <> ymin Then
                                    ymax = (Xground(iSeg + 1) - Xground(iSeg)) / (Zground(iSeg + 1) - Zground(iSeg))
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                Else
                                    xout = Xground(iSeg) + ymax * (Y0 - Zground(iSeg))
                                End If
                            End If
                            iP1 = iSeg + 1 : iP2 = iSeg
                            Exit For
                        End If
                    End If
                Next iSeg
            End If
        Else
            'Look for intersection over the surface
            Ye = Y0 + m * (Xground(0) - X0)
            If Zground(0) > Ye Then
                If m > 0 Then
                    found = False
                Else
                    found = True
                    yout = Zground(0)
                    xout = (yout - Y0) / m + X0
                    iP1 = 0 : iP2 = 1
                End If
            End If
            If Not found Then
                X1 = Xground(0) : Y1 = Zground(0)
                For iSeg = 1 To mm
                    X2 = Xground(iSeg) : Y2 = Zground(iSeg)
                    found = LinesIntersect(X0, Y0, m, X1, Y1, X2, Y2, xout, yout)
                    If found Then
                        iP1 = iSeg - 1 : iP2 = iSeg : Exit For
                    End If
                    X1 = X2 : Y1 = Y2
                Next iSeg
                If Not found Then
                    Ye = Y0 + m * (Xground(mm) - X0)
                    If Zground(mm) > Ye Then
                        If m < 0 Then
                            found = False
                        Else
                            found = True
                            yout = Zground(mm)
                            xout = (yout - Y0) / m + X0
                        End If
                    End If
                End If
            End If
        End If
        If found Then
            xi = xout : yi = yout
        End If
        Find_Line_SurfaceIntersectionFromPoint = found
    End Function 'find intersection
    ''' <summary>
    ''' Parses "X&lt;sep&gt;Z", or "X&lt;sep&gt;Z&lt;sep&gt;Y" when is3D, using SPACEchar as the
    ''' separator. Values are assigned in that order, so X (and Z) may already be written when a
    ''' later part fails. Any exception leaves Flag False. When UseCommaB is set and the separator
    ''' was not already a comma, one retry uses "," with UseCommaB False, so the recursion stops
    ''' there.
    ''' </summary>
    Public Function TEXT_ToCoordinates(ByRef S As String, ByRef X As Double, ByRef Z As Double, ByRef Y As Double, ByRef SPACEchar As String, is3D As Boolean, ByRef UseCommaB As Boolean) As Boolean
        'Retrieve coordinates from a text
        Dim i1 As Integer
        Dim i2 As Integer
        Dim ln As Integer
        Dim Flag As Boolean
        Dim temps As String
        Flag = False
        Try
            ' Example: "12.5,3.0" with SPACEchar " " gives i1 = -1, and Substring(0, -1) throws.
            ' The comma retry then yields X = 12.5 and Z = 3.0 under a culture whose decimal
            ' separator is ".".
            i1 = S.IndexOf(SPACEchar, 0)
            If (is3D = False) Then
                ln = S.Length
                temps = S.Substring(0, i1)
                X = CDbl(temps)
                temps = (S.Substring(i1 + 1, ln - i1 - 1))
                Z = CDbl(temps)
                Flag = True
            Else
                i2 = S.IndexOf(SPACEchar, i1 + 1)
                ln = S.Length
                temps = S.Substring(0, i1)
                X = CDbl(temps)
                temps = (S.Substring(i1 + 1, i2 - i1 - 1))
                Z = CDbl(temps)
                temps = (S.Substring(i2 + 1, ln - i2 - 1))
                Y = CDbl(temps)
                Flag = True
            End If
        Catch ex As Exception
        End Try
        If Flag = False And UseCommaB = True Then
            If Not (SPACEchar = ",") Then
                Flag = TEXT_ToCoordinates(S, X, Z, Y, ",", is3D, False)
            End If
        End If
        TEXT_ToCoordinates = Flag
    End Function
    ''' <summary>
    ''' Returns InitialVal unless NewVal differs and the user answers Yes in a Yes/No box that lists
    ''' both values with UnitS. Equal values never prompt.
    ''' </summary>
    Function TEXT_ReturnParameterWhenDifferent(ByRef InitialVal As Double, ByRef NewVal As Double, ByRef PARAM As String, ByRef UnitS As String) As Double
        Dim myitem As String, yn As MsgBoxResult, mytext As String
        TEXT_ReturnParameterWhenDifferent = (InitialVal)
        If NewVal <> InitialVal Then
            myitem = MyProgName & ": Warning"
            mytext = ("Initial value for " & PARAM & "= ") & InitialVal & " " & UnitS & ChrW(13) & ChrW(10)
            mytext = mytext & ("New value for " & PARAM & "= ") & (NewVal) & " " & UnitS & ChrW(13) & ChrW(10)
            mytext = mytext & "Would you like to use the new value for " & PARAM & "?"
            yn = MsgBox(mytext, MsgBoxStyle.YesNo, myitem)
            If yn = MsgBoxResult.Yes Then
                TEXT_ReturnParameterWhenDifferent = (NewVal)
            End If
        End If
    End Function
    ''' <summary>
    ''' True when any module-level Push flag is set or DeepCommandManager.IsDrawButtonPushed()
    ''' reports a pushed button; the command manager is queried on every call. With no As clause and
    ''' Option Strict Off, the result is returned as an Object holding a Boolean.
    ''' </summary>
    Public Function DrawButtonsArePushed()
        Dim YES As Boolean, O As Boolean
        YES = False
        If PushSelect Then
            YES = True
        End If
        If PushDraw Then
            YES = True
        End If
        If PushErase Then
            YES = True
        End If
        If PushSplit Then
            YES = True
        End If
        If PushAddWall Then
            YES = True
        End If
        If PushAddTieback Then
            YES = True
        End If
        If PushAddStrut Then
            YES = True
        End If
        If PushAddRaker Then
            YES = True
        End If
        If PushAddSlab Then
            YES = True
        End If
        If PushAddFixity Then
            YES = True
        End If
        If PushAddSpring Then
            YES = True
        End If
        If PushAddSurcharge Then
            YES = True
        End If
        If PushAddPointLoad Then
            YES = True
        End If
        If PushAddWallSurcharge Then
            YES = True
        End If
        If PushAddWallLineLoad Then
            YES = True
        End If
        If PushExcavate Then
            YES = True
        End If
        If PushBackfill Then
            YES = True
        End If
        If PushAutodesign Then
            YES = True
        End If
        O = False
        O = DeepCommandManager.IsDrawButtonPushed()
        DrawButtonsArePushed = YES Or O
    End Function

    ''' <summary>
    ''' Returns a drawing scale for the loads of stage MyN. P collects PxLoads, anchor horizontal
    ''' loads and surcharge qX values; Q collects PzLoads, anchor axial loads and surcharge qZ
    ''' values. The largest P magnitude maps to 5% of the graph width and the largest Q to 10% of
    ''' its height, and the smaller of the two scales is returned.
    ''' </summary>
    Function DetermineLoadDrawingScale(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyG As GraphDrawing2.GraphSettings, ByRef IncludeLineLoadsB As Boolean, ByRef IncludeStripLoadsB As Boolean) As Double
        'get maximum load
        Dim Pmax As Double = 0, Pmin As Double = 0, Qmax As Double = 0, Qmin As Double = 0
        Dim i As Integer
        If IncludeLineLoadsB Then
            ' Each group has its own Try, so an exception stops only that group, keeping the
            ' extremes gathered so far, and the remaining groups are still read.
            Try
                For i = 0 To DS.LineLoads.Count - 1
                    Pmax = Math.Max(Pmax, DS.LineLoads.Item(i).PxLoads(MyN))
                    Qmax = Math.Max(Qmax, DS.LineLoads.Item(i).PzLoads(MyN))
                    Pmin = Math.Min(Pmin, DS.LineLoads.Item(i).PxLoads(MyN))
                    Qmin = Math.Min(Qmin, DS.LineLoads.Item(i).PzLoads(MyN))
                Next i
            Catch ex As Exception

            End Try
        End If
        If IncludeLineLoadsB Then
            Try
                ' Anchors are included under the line-load flag. Their maxima use the primary
                ' horizontal and axial loads and their minima the secondary ones.
                For i = 0 To DS.Anchors3.Count - 1
                    Pmax = Math.Max(Pmax, DS.Anchors3.Item(i).MyLoads.HorizontalXPrimary(MyN))
                    Qmax = Math.Max(Qmax, DS.Anchors3.Item(i).MyLoads.AxialPrimary(MyN))
                    Pmin = Math.Min(Pmin, DS.Anchors3.Item(i).MyLoads.HorizontalXSecondary(MyN))
                    Qmin = Math.Min(Qmin, DS.Anchors3.Item(i).MyLoads.AxialSecondary(MyN))
                Next i
            Catch ex As Exception

            End Try
        End If
        If IncludeStripLoadsB Then
            Try
                For i = 0 To DS.Surcharges.Count - 1
                    ' Both ends of each surcharge (qX1/qZ1 and qX2/qZ2) count toward the extremes.
                    Pmax = Math.Max(Pmax, DS.Surcharges.Item(i).Stages(MyN).qX1)
                    Qmax = Math.Max(Qmax, DS.Surcharges.Item(i).Stages(MyN).qZ1)
                    Pmin = Math.Min(Pmin, DS.Surcharges.Item(i).Stages(MyN).qX1)
                    Qmin = Math.Min(Qmin, DS.Surcharges.Item(i).Stages(MyN).qZ1)
                    Pmax = Math.Max(Pmax, DS.Surcharges.Item(i).Stages(MyN).qX2)
                    Qmax = Math.Max(Qmax, DS.Surcharges.Item(i).Stages(MyN).qZ2)
                    Pmin = Math.Min(Pmin, DS.Surcharges.Item(i).Stages(MyN).qX2)
                    Qmin = Math.Min(Qmin, DS.Surcharges.Item(i).Stages(MyN).qZ2)
                Next i
            Catch ex As Exception

            End Try
        End If

        ' The governing magnitude is the larger of the maximum and the absolute minimum, floored
        ' at 1 so the divisions below never divide by zero.
        Pmax = Math.Max(Pmax, Math.Abs(Pmin))
        Qmax = Math.Max(Qmax, Math.Abs(Qmin))
        Pmax = Math.Max(Pmax, 1)
        Qmax = Math.Max(Qmax, 1)
        ' Graph width and height are scale times extent, rounded by CInt.
        Dim Wg As Integer = CInt(MyG.XScale * (MyG.Xmax - MyG.Xmin))
        Dim Hg As Integer = CInt(MyG.YScale * (MyG.Ymax - MyG.Ymin))
        ' Example: Wg = 800, Hg = 600, Pmax = 40 and Qmax = 120 give a = 40 / 40 = 1 and b = 60 /
        ' 120 = 0.5, so 0.5 is returned.
        Dim a As Double = (Wg * 0.05) / Pmax
        Dim b As Double = (Hg * 0.1) / Qmax
        Return Math.Min(a, b)
    End Function
End Module
