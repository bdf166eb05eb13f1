Imports System.Math

Partial Module SummaryTableBuilder

    ' The widening of a plug slab's extent on each side when its weight is spread on the soil below
    ' (Slab_VerticalStressAtXZ). No file gives it: the slab's own extent (0).
    Private Const Opin As Double = 0.0

    Public Sub Recheck_SupportCoord(ByRef tsup As SoilReinforcement.Support, ByRef WS As List(Of StageListHelpers.StageSettings), ByRef DS As DesignSection, ByRef PhaseIndex As CountryLookup.ProjectModel)
        Dim i As Integer, j As Integer, NN As Integer, xmin As Double
        Dim WW1 As Double, WW2 As Double, xmax As Double
        ' These wall-section reads sit outside the Try, so a failure here reaches the caller.
        WW1 = DS.GetWallSection(0, PhaseIndex).BottomY
        WW2 = DS.GetWallSection(0, PhaseIndex).TopY
        j = WS(0).RightSurface.GetUpperBound(0)
        xmax = WS(0).RightSurface(j).X
        NN = WS.Count - 1
        ' Example: a right-surface end of 20, wall X of 5, TopY of 0.6 and BottomY of 0.4 give
        ' xmin = 14 and a BaseOffset of 6.
        xmin = xmax - DS.Walls(0).MyWall.X - WW2 - WW1
        ' Any exception is swallowed, so the support keeps whatever values were set before the
        ' failure.
        Try
            ' For an RT wall nothing is changed; the exit happens before BaseOffset is touched.
            If DS.Walls(0).MyWall.UseRT_Wall Then Exit Sub
            tsup.BaseOffset = DS.Walls(0).MyWall.X + WW2 + WW1
            If DS.GetWallSection(0, PhaseIndex).MatType = 0 And DS.GetWallSection(0, PhaseIndex).IdAnchor = False Then
                ' Both sides are rounded to 3 decimals so that tiny float differences do not
                ' trigger the shift.
                If Math.Round(WW2, 3) > Math.Round(DS.GetWallSection(0, PhaseIndex).Profile.GetMaxWidth * DS.ProjectInfo.x, 3) Then
                    ' BaseOffset and xmin are moved by the same amount, which keeps the automatic
                    ' free length consistent with the shifted base.
                    tsup.BaseOffset = tsup.BaseOffset + (DS.GetWallSection(0, PhaseIndex).TopY - DS.GetWallSection(0, PhaseIndex).Profile.GetMaxWidth * DS.ProjectInfo.x) * 17
                    xmin = xmin + (DS.GetWallSection(0, PhaseIndex).TopY - DS.GetWallSection(0, PhaseIndex).Profile.GetMaxWidth * DS.ProjectInfo.x) * 17
                End If
            End If
            ' The loop runs over every stage of WS, but Lfree is a single value, so any
            ' auto-length stage sets the same 0.65 × xmin. With xmin = 14 that is 9.1.
            For i = 0 To NN
                If tsup.AutoLength(i) Then
                    Select Case tsup.Type
                        Case 1
                            tsup.Lfree = 0.65 * xmin
                        Case 3
                            tsup.Lfree = 0.65 * xmin
                    End Select
                End If

                If tsup.Type = 0 Then
                    If DS.UseRightWall = False Then
                        ' A cosine below 0.1 means an angle steeper than about 84.3° (for example
                        ' 90°). BaseOffset then becomes the X of the support's own wall.
                        If Math.Cos(tsup.Angle * Math.PI / 180) < 0.1 Then tsup.BaseOffset = DS.Walls(tsup.WallIndex).MyWall.X
                    Else
                        ' With a right wall, the same reset applies only to supports whose
                        ' WallIndexEnd is negative.
                        If tsup.WallIndexEnd < 0 And tsup.WallIndex <> tsup.WallIndexEnd Then
                            If Math.Cos(tsup.Angle * Math.PI / 180) < 0.1 Then tsup.BaseOffset = DS.Walls(tsup.WallIndex).MyWall.X
                        End If
                    End If
                End If
            Next i
        Catch ex As Exception
        End Try

    End Sub
    Public Sub Recheck_SupportCoord(ByRef tsup As List(Of SoilReinforcement.Support), ByRef WS As List(Of StageListHelpers.StageSettings), ByRef DS As DesignSection, ByRef PhaseIndex As CountryLookup.ProjectModel)
        Dim i As Integer
        If tsup.Count <> 0 Then
            For i = 0 To tsup.Count - 1
                ' Each support is rechecked on its own. An empty list does nothing.
                Recheck_SupportCoord(tsup(i), WS, DS, PhaseIndex)
            Next i
        End If
    End Sub
    Public Function NewerSteelCodeExists(ByRef steelcodeindex As Integer) As Integer
        NewerSteelCodeExists = steelcodeindex
        ' Codes 1 and 2 map to 6, and any other index is returned unchanged.
        Select Case steelcodeindex
            Case 1
                NewerSteelCodeExists = 6
            Case 2
                NewerSteelCodeExists = 6
        End Select
    End Function
    Public Sub StringToThrustOptions(ByRef LoadCondition As String, ByRef pIndex As Integer, ByRef lowercahr As String, ByRef ProgramVersion As Double)
        ' Files at version 3.42 or older get fixed defaults, and nothing is read from the string.
        If ProgramVersion <= 3.42 Then
            UnitConversions.ShowSpringSymbols = False
            UnitConversions.ZoomLevel = 0
            UnitConversions.ShowOrientation = False
            UnitConversions.IsZoomEnabled = False
            UnitConversions.PageWidth = 0
            UnitConversions.PageHeight = 0
        Else
            ' The six values are read in the order ThrustOptionsToString writes them. pIndex is
            ' passed ByRef on every call, so the reader works through one shared position and the
            ' order must not change.
            UnitConversions.ShowSpringSymbols = UnitConversions.GetTextToCharNew(LoadCondition, pIndex)
            UnitConversions.ZoomLevel = UnitConversions.GetTextToCharNew(LoadCondition, pIndex, lowercahr)
            UnitConversions.ShowOrientation = UnitConversions.GetTextToCharNew(LoadCondition, pIndex)
            UnitConversions.IsZoomEnabled = UnitConversions.GetTextToCharNew(LoadCondition, pIndex, lowercahr)
            UnitConversions.PageWidth = UnitConversions.GetTextToCharNew(LoadCondition, pIndex, lowercahr)
            UnitConversions.PageHeight = UnitConversions.GetTextToCharNew(LoadCondition, pIndex)
        End If

        ' ShowOrientation only ever turns these three include flags on. When it is False they keep
        ' their previous values.
        If UnitConversions.ShowOrientation Then
            UnitConversions.IncludeLoadCases = True
            UnitConversions.IncludeMaterials = True
            UnitConversions.IncludeSections = True
        End If
    End Sub
    Public Function ThrustOptionsToString(ByRef lowercahr As String, ByRef ProgramVersion As Double) As String
        ThrustOptionsToString = ""
        ' Older versions get an empty string. Otherwise the layout is "a~b<sep>c~d<sep>e<sep>f~",
        ' where <sep> is lowercahr.
        If ProgramVersion >= 3.42 Then
            ThrustOptionsToString = UnitConversions.ShowSpringSymbols & "~"
            ThrustOptionsToString = ThrustOptionsToString & UnitConversions.ZoomLevel & lowercahr & UnitConversions.ShowOrientation & "~"
            ThrustOptionsToString = ThrustOptionsToString & UnitConversions.IsZoomEnabled & lowercahr & UnitConversions.PageWidth & lowercahr & UnitConversions.PageHeight & "~"
        End If
    End Function
    Public Sub ThrustMode_ApplySettingsToDS(ByRef DS() As DesignSection)
        Dim i As Integer
        For i = 0 To DS.GetUpperBound(0)
            ' Each section is in its own Try, so a failing section leaves the rest still updated.
            ' Flag is always False and Index is always 0 here.
            Try
                ThrustMode_ApplySettingsToDS(DS(i), UnitConversions.ShowOrientation, UnitConversions.ShowOrientation, UnitConversions.PageWidth, UnitConversions.PageHeight, False, 0)
            Catch ex As Exception

            End Try
        Next i

    End Sub
    ''' <summary>
    ''' One section takes the program's thrust options (the UnitConversions values ThrustOptionsToString
    ''' saves) with the caller's flag and index.
    ''' </summary>
    Public Sub ThrustMode_ApplySettingsToDS(ByRef DS As DesignSection, ByVal ShowOrientation As Boolean, ByVal ZoomLevel As Integer, ByVal PageWidth As Integer, ByVal PageHeight As Integer, ByVal Flag As Boolean, ByVal Index As Integer)
        DS.ThrustOptions.ShowOrientation = ShowOrientation
        DS.ThrustOptions.ZoomLevel = ZoomLevel
        DS.ThrustOptions.PageWidth = PageWidth
        DS.ThrustOptions.PageHeight = PageHeight
        DS.ThrustOptions.Flag = Flag
        DS.ThrustOptions.Index = Index
    End Sub
    ''' <summary>
    ''' The thrust options a design section holds (ThrustMode_ApplySettingsToDS sets them). No file
    ''' reads them from the section yet: they stay as set.
    ''' </summary>
    Public Class ThrustModeSettings
        Public ShowOrientation As Boolean
        Public ZoomLevel As Integer
        Public PageWidth As Integer
        Public PageHeight As Integer
        Public Flag As Boolean
        Public Index As Integer
    End Class
    Partial Public Class DesignSection
        ''' <summary>
        ''' Created with the section, so ThrustOptions is never Nothing when the apply routine
        ''' writes to it.
        ''' </summary>
        Public ThrustOptions As New ThrustModeSettings
    End Class

    Public Function Slab_VerticalStressAtXZ(ByRef pIndex As Integer, ByRef X As Double, ByRef Z As Double, ByRef DS As DesignSection, ByRef en As SoilCodeDefaults.SoilCodeSet, ByRef w() As SectionModule.ConcreteSection) As Double
        Dim i As Integer, Xb As Double, Xa As Double, ZG As Double, Cosa As Double, wGSTAB As Double
        Slab_VerticalStressAtXZ = 0
        ' With no supports the stress stays 0.
        If DS.Supports2.Count = 0 Then Exit Function
        For i = 0 To DS.Supports2.Count - 1
            ' Only supports active in stage pIndex, of Type 3 and treated as a plug in that stage
            ' contribute.
            If DS.Supports2(i).IsActive(pIndex) Then
                If DS.Supports2(i).Type = 3 Then
                    If DS.Supports2(i).TreatSlabAsPlug(pIndex) Then
                        ' ZG is the plug's underside: elevation minus the section height ×
                        ' ProjectInfo.x / 0.65. Only points at or below ZG receive load.
                        ZG = DS.Supports2(i).Elevation - w(DS.Supports2(i).Index).Height * DS.ProjectInfo.x / 0.65
                        If Z <= ZG Then
                            Cosa = Math.Cos(DS.Supports2(i).Angle * PI / 180)
                            Xa = DS.Supports2(i).BaseOffset
                            ' Xb comes from the original BaseOffset before Xa is replaced below,
                            ' so this order matters.
                            Xb = Xa + DS.Supports2(i).Lfree * Cosa
                            If Cosa > 0.1 Then
                                ' For shallow supports (cosine above 0.1), Xa is the wall X.
                                ' Otherwise it is the first point of the wall's right surface in
                                ' this stage.
                                Xa = DS.MyWall(DS.Supports2(i).WallIndex).X
                            Else
                                Xa = DS.Walls(DS.Supports2(i).WallIndex).Stages(pIndex).RightSurface(0).X
                            End If
                            If DS.UseRightWall Then
                                ' A support that runs to a different wall has its far end set from
                                ' that wall: wall 0 gives its right-surface start, and wall 1
                                ' gives its wall X.
                                If DS.Supports2(i).WallIndexEnd >= 0 And DS.Supports2(i).WallIndex <> DS.Supports2(i).WallIndexEnd Then
                                    If DS.Supports2(i).WallIndexEnd = 0 Then
                                        Xb = DS.Walls(0).Stages(pIndex).RightSurface(0).X
                                    End If
                                    If DS.Supports2(i).WallIndexEnd = 1 Then
                                        Xb = DS.Walls(1).MyWall.X
                                    End If
                                End If
                            End If
                            ' The swap makes Xa ≤ Xb, so the range test works whichever way the
                            ' slab points.
                            If Xb < Xa Then GeometryHelpers.SwapValues(Xb, Xa)
                            Xa = Xa - Opin
                            Xb = Xb + Opin
                            If X >= Xa And X <= Xb Then
                                ' Example: F_gSTAB 1.0, weight 12, spacing 2 and F_LVfavor 0 give
                                ' 6. A zero spacing gives an infinite or NaN value, not an
                                ' exception.
                                wGSTAB = en.Cases(0).F_gSTAB * w(DS.Supports2(i).Index).Weight / DS.Supports2(i).Spacing + en.Cases(0).F_LVfavor * DS.Supports2(i).LiveLoads(pIndex)
                                ' Every plug slab covering X adds its own share, so overlapping
                                ' slabs sum.
                                Slab_VerticalStressAtXZ = Slab_VerticalStressAtXZ + wGSTAB
                                If DS.Surcharges2.Count > 0 Then
                                    Dim ListOfAttachedTiedownPrestress As New List(Of Integer)
                                    ' Prestress from tiedowns attached to this slab's tag is added
                                    ' at depth Z on top of the slab weight.
                                    ListOfAttachedTiedownPrestress = SupportElements.SupportElement.ListOfAttachedTiedownElements(DS.Surcharges2, DS.Supports2(i).Tag)
                                    Slab_VerticalStressAtXZ = Slab_VerticalStressAtXZ + SupportElements.SupportElement.TotalPressureFromTiedownPrestress(pIndex, DS.Supports2(i).Lfree, DS.Surcharges2, ListOfAttachedTiedownPrestress, Z)
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        Next
    End Function
    ''' <summary>
    ''' This repeats the plain overload and appends a Greek-language trace of each contribution to
    ''' ssdatabase. It does not add the tiedown prestress term.
    ''' </summary>
    Public Function Slab_VerticalStressAtXZ(ByRef pIndex As Integer, ByRef X As Double, ByRef Z As Double, ByRef DS As DesignSection, ByRef en As SoilCodeDefaults.SoilCodeSet, ByRef ssdatabase As String, ByVal spaces As String, ByRef w() As SectionModule.ConcreteSection) As Double
        Dim Xb As Double, Xa As Double, ZG As Double, Cosa As Double, wGSTAB As Double, i1 As Integer
        Slab_VerticalStressAtXZ = 0
        If DS.Supports2.Count <> 0 Then
            Dim spaces2 As String = spaces & spaces
            ' The header is appended only when there are supports, but the closing star line is
            ' always appended.
            ssdatabase = ssdatabase & spaces & "Δημιουργία Πίεσης Εδάφους στο τέλος Slab οπλισμών στο Στάδιο:"
            For i1 = 0 To DS.Supports2.Count - 1
                If DS.Supports2(i1).IsActive(pIndex) Then
                    If DS.Supports2(i1).Type = 3 Then
                        If DS.Supports2(i1).TreatSlabAsPlug(pIndex) Then
                            ZG = DS.Supports2(i1).Elevation - w(DS.Supports2(i1).Index).Height * DS.ProjectInfo.x / 0.65
                            If Z <= ZG Then
                                Cosa = Math.Cos(DS.Supports2(i1).Angle * PI / 180)
                                Xa = DS.Supports2(i1).BaseOffset
                                Xb = Xa + DS.Supports2(i1).Lfree * Cosa
                                If Cosa > 0.1 Then
                                    Xa = DS.MyWall(DS.Supports2(i1).WallIndex).X
                                Else
                                    ' For a steep support, only wall indices 0 and 1 replace Xa.
                                    ' Any other index leaves Xa at BaseOffset.
                                    If DS.Supports2(i1).WallIndex = 0 Then Xa = DS.Walls(0).Stages(pIndex).RightSurface(0).X
                                    If DS.Supports2(i1).WallIndex = 1 Then Xa = DS.Walls(1).Stages(pIndex).RightSurface(0).X
                                End If
                                If DS.UseRightWall Then
                                    If DS.Supports2(i1).WallIndexEnd >= 0 And DS.Supports2(i1).WallIndex <> DS.Supports2(i1).WallIndexEnd Then
                                        If DS.Supports2(i1).WallIndexEnd = 0 Then
                                            Xb = DS.Walls(0).Stages(pIndex).RightSurface(0).X
                                        End If
                                        If DS.Supports2(i1).WallIndexEnd = 1 Then
                                            Xb = DS.Walls(1).MyWall.X
                                        End If
                                    End If
                                End If
                                If Xb < Xa Then GeometryHelpers.SwapValues(Xb, Xa)
                                Xa = Xa - Opin
                                Xb = Xb + Opin
                                If X >= Xa And X <= Xb Then
                                    wGSTAB = en.Cases(0).F_gSTAB * w(DS.Supports2(i1).Index).Weight / DS.Supports2(i1).Spacing + en.Cases(0).F_LVfavor * DS.Supports2(i1).LiveLoads(pIndex)
                                    ssdatabase = ssdatabase & spaces2 & "Profil Διατομής αντίστασης :" & i1 & "Z=" & DS.Supports2(i1).Elevation & "X=" & X & "Z connection=" & ZG & " "
                                    ssdatabase = ssdatabase & spaces2 & "Maximum Pressure= F_gSTAB * w / S + F_LVfavor * wL=" & en.Cases(0).F_gSTAB & "*" & Math.Round(w(DS.Supports2(i1).Index).Weight, 4) & "/" & Math.Round(DS.Supports2(i1).Spacing, 3) & "+" & en.Cases(0).F_gSTAB & "*" & en.Cases(0).F_LVfavor & "*" & DS.Supports2(i1).LiveLoads(pIndex) & "=" & Math.Round(wGSTAB, 5) & " "
                                    Slab_VerticalStressAtXZ = Slab_VerticalStressAtXZ + wGSTAB
                                End If
                            End If
                        End If
                    End If
                End If
            Next
        End If
        ssdatabase = ssdatabase & spaces & "**************************************************************"
    End Function
    ' The wall envelopes of a dynamic FE stage (Stages(stage).ga = 2). Its results per time step are
    ' written by the outside FE program (files "stg<stage>dyn<step>") and no file of the program reads
    ' them back per step: the wall results are kept per stage, and CalculateEnvelopes has already
    ' folded this stage's into each wall's envelope through Calculate_Menvelope. Nothing more to fold.
    Public Sub CalculateDynamicAnalysisWallEnvelopes(ByRef DS As DesignSection, ByRef peq As Integer, ByVal stageIndex As Integer)
    End Sub

    ''' <summary>
    ''' Envelopes are built in a fixed order: walls first, then anchors, then dynamic FE stages,
    ''' then supports. Each group is wrapped so that a failure in one does not stop the later ones.
    ''' </summary>
    Public Sub CalculateEnvelopes(ByRef DS As DesignSection, ByRef peq As Integer, ByRef CalcEnergy As Boolean, ByRef InRecover As Boolean, ByRef ss As FileUtilities.LogFile, ByRef PhaseIndex As CountryLookup.ProjectModel)
        Dim i As Integer, mm As Integer
        For i = 0 To DS.GetNumberOfWalls
            Try
                ' Nd is clamped to the last index of the stored moment results, and the envelope
                ' arrays are resized to match. Example: Nd 120 with results up to 100 gives 100.
                mm = Min(DS.Walls(i).MyWall.Nd, DS.Walls(i).Settings.RES.Moment.GetUpperBound(0))
                DS.Walls(i).Settings.RedimPreserveEnvelopeResults(mm)
                DS.Walls(i).MyWall.Nd = mm
                ' The log is optional; without it the envelopes are still calculated.
                If Not ss Is Nothing Then ss.WriteMSG(MSG188 & i)
                SoilSpringSetup.MseCalculator.Calculate_Menvelope(DS.Walls(i).Settings, DS, CalcEnergy, InRecover, DS.Walls(i).Stages, DS.GetWallSection(i, PhaseIndex), ss, i, PhaseIndex)
            Catch ex As Exception

            End Try
        Next i
        Try
            If DS.Anchors IsNot Nothing Then
                ' The first anchor receives the whole anchor array and fills in the envelopes for
                ' all of them.
                DS.Anchors(0).SetEnvelopes(DS.Anchors, DS)
            End If
        Catch ex As Exception

        End Try
        If DS.UseFE Then
            ' The stage loop runs only in FE mode and checks the ga flag of wall 0 only.
            For stageIndex As Integer = 0 To DS.Nstages
                If DS.Walls(0).Stages(stageIndex).ga = 2 Then
                    CalculateDynamicAnalysisWallEnvelopes(DS, peq, stageIndex)
                End If
            Next stageIndex
        End If
        Try
            ' Support envelopes come last, after the wall and anchor envelopes are in place.
            SoilSpringSetup.Calculate_RsupportEnvelopes(DS.Supports2, DS, ss)
        Catch ex As Exception

        End Try
    End Sub
End Module
