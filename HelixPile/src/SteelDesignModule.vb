''' <summary>
''' Picks a steel sheet-pile section for a wall and decides from a wall's type whether it uses
''' steel. Each Optimize_Steel_SheetPile overload gathers candidate sections, either from the
''' database through SheetPileTools or from a list the caller passes in. It keeps those whose Sxx
''' falls inside a band derived from the design moment, turns them into beam sections and runs the
''' steel check on all of them in one call. SortSteelBeamRedesignList then orders the passing
''' sections by area, and the chosen entry is written back into the ByRef SheetPile and ReducedWall
''' arguments. The candidate data travels through parallel arrays that share one index, so they must
''' keep the same length and order throughout.
''' </summary>
Module SteelDesignModule
    ''' <summary>
    ''' Module-level fields, so one value is shared by every caller in the program rather than held
    ''' per SteelOptimizer instance.
    ''' </summary>
    Public ReportPrefix As String
    Public ReportFooter As String
    ''' <summary>
    ''' Keeps no state of its own; each member works only through its arguments, so one instance can
    ''' serve several walls in turn.
    ''' </summary>
    Public Class SteelOptimizer
        ''' <summary>
        ''' Returns True only when a passing section was found and copied into SheetPile and
        ''' ReducedWall; on False both ByRef arguments keep the values the caller passed in.
        ''' </summary>
        Function Optimize_Steel_SheetPile(ByRef SheetPile As SheetPileTools.SheetPileSection, ByRef s_Forces As BeamLoadFunctions.BeamLoad, ByRef ReducedWall As SteelBeamXml.BeamCheckData, ByRef Designation As String, ByRef code As SteelCodes.SteelCode, MultipleSectionsOptimize As Boolean, SheetPileManufacturer As String, SheetPileLengthType As Integer, ByRef UnitsType As ProjectInfoHelper.ProjectInfo2, ByRef UseType As Integer, ByRef maxLength As Double,
                                                       LineName As String, LineType As String, ByRef CoverLayerThickness As Double, ByRef CoreThickness As Double, ByRef Profile As CountryLookup.ProjectModel, BackwardOpt As Boolean, Optional WorkerID As Integer = -1) As Boolean
            Dim ListSheetPilesNames As New List(Of String)
            Dim ListSheetPilesDepths As New List(Of Double)
            Dim ListSheetPilesWpp As New List(Of Double)
            Dim ListSheetPilesAppp As New List(Of Double)
            Dim ListsheetPileType As New List(Of String)
            Dim active As Boolean = 0
            Dim SelectedSection As String
            ' With multiple-section optimisation off, or no manufacturer given, the whole database
            ' list is loaded; otherwise the overload that filters by manufacturer is used.
            If MultipleSectionsOptimize = False Or SheetPileManufacturer = "" Then
                SheetPileTools.UpdateSheetPileListFromDatabase_ARRAY(ListSheetPilesNames, ListsheetPileType, ListSheetPilesDepths, ListSheetPilesAppp, ListSheetPilesWpp, Profile.GeneralInfo.UnitSystem, WorkerID)
            Else
                SheetPileTools.UpdateSheetPileListFromDatabase_ARRAY(ListSheetPilesNames, ListsheetPileType, ListSheetPilesDepths, ListSheetPilesAppp, ListSheetPilesWpp, SheetPileManufacturer, Profile.GeneralInfo.UnitSystem, WorkerID)
            End If
            ' Sxx window for candidates, which scales linearly with MomentX. For example, MomentX
            ' = 100, Scale = 1, Ft(0) = 250, Width = 1 and Height = 1 give Sx_min = 0.068 and
            ' Sx_max = 0.172. Ft(0) comes from the Steel entry selected by ReducedWall.CheckCode,
            ' so CheckCode must be a valid index into Profile.Steel.
            Dim Sx_min As Double = 0.17 * s_Forces.MomentX * UnitsType.Scale / (Profile.Steel(ReducedWall.CheckCode).Ft(0) * UnitsType.Width * UnitsType.Height)
            Dim Sx_max As Double = 0.43 * s_Forces.MomentX * UnitsType.Scale / (Profile.Steel(ReducedWall.CheckCode).Ft(0) * UnitsType.Width * UnitsType.Height)

            Dim I As Integer
            ' An empty name list gives iup = -1, which creates zero-length arrays; the scan then
            ' never runs, K stays -1 and the function returns False.
            Dim iup As Integer = ListSheetPilesNames.Count - 1
            Dim tmp_array_Str(iup) As String
            Dim tmp_array_Pile(iup) As SheetPileTools.SheetPileSection
            Dim Tmp_Array_Wall(iup) As SteelBeamXml.BeamCheckData
            Dim tmp_array_designation(iup) As String
            Dim Tmp_Array_SP_Depths(iup) As Double
            Dim tmp_array_Override(iup) As Boolean
            Dim tmp_array_forces(iup) As BeamLoadFunctions.BeamLoad
            Dim tmp_array_fx(iup) As Integer
            Dim tmp_array_fy(iup) As Integer

            ' K is the index of the last filled slot in the compacted arrays, and -1 means no
            ' candidate has been stored yet.
            Dim K As Integer = -1
            Dim SelectedSheetPile As New SheetPileTools.SheetPileSection
            Try
                For I = 0 To iup
                    ' Fills the same SelectedSheetPile variable on every pass, and the result is
                    ' then stored into tmp_array_Pile(K).
                    SheetPileTools.GetSheetPileFromDatabase(ListSheetPilesNames(I), SelectedSheetPile, Profile.GeneralInfo.UnitSystem, True, WorkerID)
                    ' Both ends of the band are inclusive, and sections outside it are never
                    ' analysed.
                    If SelectedSheetPile.Sxx >= Sx_min And SelectedSheetPile.Sxx <= Sx_max Then
                        K = K + 1
                        tmp_array_Pile(K) = SelectedSheetPile
                        tmp_array_fy(K) = K
                        tmp_array_fx(K) = UseType
                        tmp_array_Str(K) = ListSheetPilesNames(I)
                        ' Each candidate gets its own copy of the design loads, so the batch
                        ' analysis can work through the arrays entry by entry.
                        tmp_array_forces(K).MomentX = s_Forces.MomentX
                        tmp_array_forces(K).MomentY = s_Forces.MomentY
                        tmp_array_forces(K).AxialForce = s_Forces.AxialForce
                        tmp_array_forces(K).ShearX = s_Forces.ShearX
                        tmp_array_forces(K).ShearY = s_Forces.ShearY
                        tmp_array_forces(K).AxialForce = s_Forces.AxialForce
                        ' The wall check data is copied field by field from ReducedWall, with
                        ' IsSwayFrame forced to False for every candidate.
                        Tmp_Array_Wall(K).Ltotal = ReducedWall.Ltotal
                        Tmp_Array_Wall(K).Ly = ReducedWall.Ly
                        Tmp_Array_Wall(K).Lx = ReducedWall.Lx
                        Tmp_Array_Wall(K).Lb = ReducedWall.Lb
                        Tmp_Array_Wall(K).Kx = ReducedWall.Kx
                        Tmp_Array_Wall(K).Ky = ReducedWall.Ky
                        Tmp_Array_Wall(K).IsSwayFrame = False
                        Tmp_Array_Wall(K).GoverningClause = ReducedWall.GoverningClause
                        Tmp_Array_Wall(K).CheckCode = ReducedWall.CheckCode
                        Tmp_Array_Wall(K).IsBraced = ReducedWall.IsBraced
                        Tmp_Array_Wall(K).AppliedLoad = ReducedWall.AppliedLoad
                        Tmp_Array_Wall(K).PhiFactor = ReducedWall.PhiFactor
                        Tmp_Array_Wall(K).Eccentricity = ReducedWall.Eccentricity
                        Tmp_Array_Wall(K).FlexuralCapacity = ReducedWall.FlexuralCapacity
                        Tmp_Array_Wall(K).ShearCapacity = ReducedWall.ShearCapacity
                        ' These lists are rewritten at the compacted position K, so their leading
                        ' entries follow candidate order from here on instead of database order.
                        ListSheetPilesWpp(K) = tmp_array_Pile(K).Mass
                        ListSheetPilesDepths(K) = tmp_array_Pile(K).Height
                        ' Temporary designation made from the database index followed by up to two
                        ' leading characters of the name. For example, I = 7 with name "PX40"
                        ' gives "7PX", and a one-character name "Q" gives "7Q".
                        tmp_array_Pile(K).Designation = I & tmp_array_Str(K).Substring(0, Math.Min(2, tmp_array_Str(K).Length))
                        tmp_array_designation(K) = tmp_array_Pile(K).Designation
                    End If
                Next
            Catch ex As Exception
                ' An exception ends the scan early, but the candidates already stored up to K are
                ' kept and processed as normal.
                I = I
            End Try
            Dim AngleIndex As Integer
            ' When no section fell inside the Sxx band, everything below is skipped and the
            ' function returns False.
            If K >= 0 Then
                iup = K
                ' Trims every parallel array to K + 1 entries so that the analysis and sorting see
                ' only the filtered candidates.
                ReDim Preserve tmp_array_Str(iup)
                ReDim Preserve tmp_array_Pile(iup)
                ReDim Preserve Tmp_Array_Wall(iup)
                ReDim Preserve tmp_array_designation(iup)
                ReDim Preserve Tmp_Array_SP_Depths(iup)
                ReDim Preserve tmp_array_Override(iup)
                ReDim Preserve tmp_array_forces(iup)
                ReDim Preserve tmp_array_fx(iup)
                ReDim Preserve tmp_array_fy(iup)
                Dim BeamProps(iup) As SteelBeamXml.SteelBeamSection
                For AngleIndex = 0 To iup
                    ' Fy and E are overwritten right after the transfer with the values of the
                    ' CheckCode steel entry, whatever the Steel(0) values passed into the
                    ' transfer.
                    SheetPileTools.Transfer_Sheet_To_Beam(tmp_array_Pile(AngleIndex), BeamProps(AngleIndex), Profile.Steel(0).E, Profile.Steel(0).Ft(0), Profile.GeneralInfo.UnitSystem, CoreThickness)
                    BeamProps(AngleIndex).Fy = Profile.Steel(ReducedWall.CheckCode).Ft(0)
                    BeamProps(AngleIndex).E = Profile.Steel(ReducedWall.CheckCode).E
                Next

                Dim CornerSheeting As New FormulaFormatting.FractionBuilder
                ' A cover layer reduces the thickness passed on. For example, Tf = 10 with cover 2
                ' passes 8, together with the original Tf, to AdjustBeamProperties. A cover of
                ' zero or less leaves the beam properties as transferred.
                If CoverLayerThickness > 0 Then
                    Dim stuffer As New SheetPileDesign.CorrosionParameters
                    For AngleIndex = 0 To iup
                        Dim ExtraStuffinThickness As Double
                        ExtraStuffinThickness = tmp_array_Pile(AngleIndex).Tf - CoverLayerThickness
                        stuffer.AdjustBeamProperties(BeamProps(AngleIndex), ExtraStuffinThickness, tmp_array_Pile(AngleIndex).Tf, CornerSheeting, UnitsType)
                    Next
                End If
                Dim beams As New SteelDesignChecks.BeamChecker
                ' Analyses all candidates in one call, and the loops below rely on the StressCheck
                ' value found in each Tmp_Array_Wall entry afterwards.
                beams.Analyze_SteelBeamsMultiple(BeamProps, tmp_array_forces, Tmp_Array_Wall, Nothing, code, UnitsType.UnitSystem, tmp_array_fx, True, Nothing, Nothing, Profile.Steel, UnitsType)
                ' dy serves only as a gate: it stays -1 unless some passing entry (ratio above 0
                ' and at most 1.0000001) has an area-list value at or below 0.17, which is the
                ' starting threshold.
                Dim Min_area As Double = 0.17
                Dim dy As Integer = -1
                For AngleIndex = 0 To Tmp_Array_Wall.GetUpperBound(0)

                    If Tmp_Array_Wall(AngleIndex).StressCheck <= 1.0000001 And Tmp_Array_Wall(AngleIndex).StressCheck > 0 Then
                        Try
                            If ListSheetPilesAppp(AngleIndex) <= Min_area Then
                                Min_area = ListSheetPilesAppp(AngleIndex)
                                dy = AngleIndex
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
                Dim ListsX() As Integer
                Dim ListlX() As Double
                Dim Listfilter() As String
                If dy >= 0 Then
                    ' Builds the passing entries ordered by ascending area and capped by ListCount
                    ' 20, so at most 21 entries; display strings come back in Listfilter.
                    SortSteelBeamRedesignList(ListsX, tmp_array_Pile, Tmp_Array_Wall, ListlX, 20, Listfilter, UnitsType, tmp_array_Str)
                    If BackwardOpt Then
                        ' Under BackwardOpt the value MyVAL from FRM_OptimizeSlabsSelect is used
                        ' as a position in the sorted list, and ListsX maps that position back to
                        ' a candidate index.
                        Dim SelectSlab As New HelixPile.FRM_OptimizeSlabsSelect(ListsX, ListlX, Listfilter)
                        dy = ListsX(SelectSlab.MyVAL)
                        If dy >= 0 Then
                            ReducedWall = Tmp_Array_Wall(dy)
                            SelectedSection = tmp_array_Str(dy)
                            ' The index-prefixed temporary designation is replaced with the full
                            ' section name before the section is returned.
                            tmp_array_Pile(dy).Designation = SelectedSection
                            SheetPile = tmp_array_Pile(dy)
                            SheetPile.Designation = SelectedSection
                            active = True
                        End If
                    Else
                        ' ListsX stays Nothing when no entry passed inside the sort, and this
                        ' check stops the lookup of ListsX(0) in that case.
                        If ListsX IsNot Nothing Then
                            ' Without BackwardOpt the smallest-area passing section is always the
                            ' one taken.
                            dy = ListsX(0)
                            ReducedWall = Tmp_Array_Wall(dy)
                            SelectedSection = tmp_array_Str(dy)
                            tmp_array_Pile(dy).Designation = SelectedSection
                            SheetPile = tmp_array_Pile(dy)
                            SheetPile.Designation = SelectedSection
                            active = True
                        End If
                    End If
                End If
            End If
            ' Returns True only if one of the selection branches above copied a section into the
            ' ByRef arguments.
            Optimize_Steel_SheetPile = active
        End Function
        ''' <summary>
        ''' Same selection as the other overload, but the candidates come from
        ''' ListOfSelectedSheetPiles instead of the database, and each entry's own Area fills the
        ''' area list.
        ''' </summary>
        Function Optimize_Steel_SheetPile(ByRef SheetPile As SheetPileTools.SheetPileSection, ByRef s_Forces As BeamLoadFunctions.BeamLoad, ByRef ReducedWall As SteelBeamXml.BeamCheckData, ByRef Designation As String, ByRef code As SteelCodes.SteelCode, MultipleSectionsOptimize As Boolean, SheetPileManufacturer As String, SheetPileLengthType As Integer, ByRef UnitsType As ProjectInfoHelper.ProjectInfo2, ByRef UseType As Integer, ByRef maxLength As Double,
                                                       LineName As String, LineType As String, ByRef CoverLayerThickness As Double, ByRef CoreThickness As Double, ByRef Profile As CountryLookup.ProjectModel, BackwardOpt As Boolean, ByRef ListOfSelectedSheetPiles As List(Of SheetPileTools.SheetPileSection)) As Boolean
            Dim ListSheetPilesNames As New List(Of String)
            Dim ListSheetPilesDepths As New List(Of Double)
            Dim ListSheetPilesWpp As New List(Of Double)
            Dim ListSheetPilesAppp As New List(Of Double)
            Dim ListsheetPileType As New List(Of String)
            Dim active As Boolean = 0
            Dim SelectedSection As String
            Dim SelectedProfileIndex As New List(Of Integer)
            ' SelectedProfileIndex records, for each kept entry, its position in
            ' ListOfSelectedSheetPiles, so the scan below can fetch the full section again.
            If MultipleSectionsOptimize = False Or SheetPileManufacturer = "" Then

                For PileIndex As Integer = 0 To ListOfSelectedSheetPiles.Count - 1
                    ListSheetPilesNames.Add(ListOfSelectedSheetPiles(PileIndex).Designation)
                    ListSheetPilesDepths.Add(ListOfSelectedSheetPiles(PileIndex).Height)
                    ListSheetPilesWpp.Add(ListOfSelectedSheetPiles(PileIndex).Mass)
                    ListSheetPilesAppp.Add(ListOfSelectedSheetPiles(PileIndex).Area)
                    ListsheetPileType.Add(ListOfSelectedSheetPiles(PileIndex).Manufacturer)
                    SelectedProfileIndex.Add(PileIndex)
                Next
            Else
                For PileIndex As Integer = 0 To ListOfSelectedSheetPiles.Count - 1
                    ' Manufacturer names are compared without regard to case, and entries from
                    ' other manufacturers are left out entirely.
                    If SheetPileManufacturer.ToUpper = ListOfSelectedSheetPiles(PileIndex).Manufacturer.ToUpper Then
                        ListSheetPilesNames.Add(ListOfSelectedSheetPiles(PileIndex).Designation)
                        ListSheetPilesDepths.Add(ListOfSelectedSheetPiles(PileIndex).Height)
                        ListSheetPilesWpp.Add(ListOfSelectedSheetPiles(PileIndex).Mass)
                        ListSheetPilesAppp.Add(ListOfSelectedSheetPiles(PileIndex).Area)
                        ListsheetPileType.Add(ListOfSelectedSheetPiles(PileIndex).Manufacturer)
                        SelectedProfileIndex.Add(PileIndex)
                    End If
                Next
            End If

            Dim Sx_min As Double = 0.17 * s_Forces.MomentX * UnitsType.Scale / (Profile.Steel(ReducedWall.CheckCode).Ft(0) * UnitsType.Width * UnitsType.Height)
            Dim Sx_max As Double = 0.43 * s_Forces.MomentX * UnitsType.Scale / (Profile.Steel(ReducedWall.CheckCode).Ft(0) * UnitsType.Width * UnitsType.Height)

            Dim I As Integer
            Dim iup As Integer = ListSheetPilesNames.Count - 1
            Dim tmp_array_Str(iup) As String
            Dim tmp_array_Pile(iup) As SheetPileTools.SheetPileSection
            Dim Tmp_Array_Wall(iup) As SteelBeamXml.BeamCheckData
            Dim tmp_array_designation(iup) As String
            Dim Tmp_Array_SP_Depths(iup) As Double
            Dim tmp_array_Override(iup) As Boolean
            Dim tmp_array_forces(iup) As BeamLoadFunctions.BeamLoad
            Dim tmp_array_fx(iup) As Integer
            Dim tmp_array_fy(iup) As Integer

            Dim K As Integer = -1
            Dim SelectedSheetPile As New SheetPileTools.SheetPileSection
            Try
                For I = 0 To iup
                    SelectedSheetPile = ListOfSelectedSheetPiles(SelectedProfileIndex(I))
                    If SelectedSheetPile.Sxx >= Sx_min And SelectedSheetPile.Sxx <= Sx_max Then
                        K = K + 1
                        tmp_array_Pile(K) = SelectedSheetPile
                        tmp_array_fy(K) = K
                        tmp_array_fx(K) = UseType
                        tmp_array_Str(K) = ListSheetPilesNames(I)
                        tmp_array_forces(K).MomentX = s_Forces.MomentX
                        tmp_array_forces(K).MomentY = s_Forces.MomentY
                        tmp_array_forces(K).AxialForce = s_Forces.AxialForce
                        tmp_array_forces(K).ShearX = s_Forces.ShearX
                        tmp_array_forces(K).ShearY = s_Forces.ShearY
                        tmp_array_forces(K).AxialForce = s_Forces.AxialForce
                        Tmp_Array_Wall(K).Ltotal = ReducedWall.Ltotal
                        Tmp_Array_Wall(K).Ly = ReducedWall.Ly
                        Tmp_Array_Wall(K).Lx = ReducedWall.Lx
                        Tmp_Array_Wall(K).Lb = ReducedWall.Lb
                        Tmp_Array_Wall(K).Kx = ReducedWall.Kx
                        Tmp_Array_Wall(K).Ky = ReducedWall.Ky
                        Tmp_Array_Wall(K).IsSwayFrame = False
                        Tmp_Array_Wall(K).GoverningClause = ReducedWall.GoverningClause
                        Tmp_Array_Wall(K).CheckCode = ReducedWall.CheckCode
                        Tmp_Array_Wall(K).IsBraced = ReducedWall.IsBraced
                        Tmp_Array_Wall(K).AppliedLoad = ReducedWall.AppliedLoad
                        Tmp_Array_Wall(K).PhiFactor = ReducedWall.PhiFactor
                        Tmp_Array_Wall(K).Eccentricity = ReducedWall.Eccentricity
                        Tmp_Array_Wall(K).FlexuralCapacity = ReducedWall.FlexuralCapacity
                        Tmp_Array_Wall(K).ShearCapacity = ReducedWall.ShearCapacity
                        ListSheetPilesWpp(K) = tmp_array_Pile(K).Mass
                        ListSheetPilesDepths(K) = tmp_array_Pile(K).Height
                        tmp_array_Pile(K).Designation = I & tmp_array_Str(K).Substring(0, Math.Min(2, tmp_array_Str(K).Length))
                        tmp_array_designation(K) = tmp_array_Pile(K).Designation
                    End If
                Next
            Catch ex As Exception
                ' An exception ends the scan, but the candidates already stored up to K go on to
                ' the analysis.
                I = I
            End Try
            Dim AngleIndex As Integer
            If K >= 0 Then
                iup = K
                ReDim Preserve tmp_array_Str(iup)
                ReDim Preserve tmp_array_Pile(iup)
                ReDim Preserve Tmp_Array_Wall(iup)
                ReDim Preserve tmp_array_designation(iup)
                ReDim Preserve Tmp_Array_SP_Depths(iup)
                ReDim Preserve tmp_array_Override(iup)
                ReDim Preserve tmp_array_forces(iup)
                ReDim Preserve tmp_array_fx(iup)
                ReDim Preserve tmp_array_fy(iup)
                Dim BeamProps(iup) As SteelBeamXml.SteelBeamSection
                For AngleIndex = 0 To iup
                    SheetPileTools.Transfer_Sheet_To_Beam(tmp_array_Pile(AngleIndex), BeamProps(AngleIndex), Profile.Steel(0).E, Profile.Steel(0).Ft(0), Profile.GeneralInfo.UnitSystem, CoreThickness)
                    BeamProps(AngleIndex).Fy = Profile.Steel(ReducedWall.CheckCode).Ft(0)
                    BeamProps(AngleIndex).E = Profile.Steel(ReducedWall.CheckCode).E
                Next

                Dim CornerSheeting As New FormulaFormatting.FractionBuilder
                If CoverLayerThickness > 0 Then
                    Dim stuffer As New SheetPileDesign.CorrosionParameters
                    For AngleIndex = 0 To iup
                        Dim ExtraStuffinThickness As Double
                        ExtraStuffinThickness = tmp_array_Pile(AngleIndex).Tf - CoverLayerThickness
                        stuffer.AdjustBeamProperties(BeamProps(AngleIndex), ExtraStuffinThickness, tmp_array_Pile(AngleIndex).Tf, CornerSheeting, UnitsType)
                    Next
                End If
                Dim beams As New SteelDesignChecks.BeamChecker
                beams.Analyze_SteelBeamsMultiple(BeamProps, tmp_array_forces, Tmp_Array_Wall, Nothing, code, UnitsType.UnitSystem, tmp_array_fx, True, Nothing, Nothing, Profile.Steel, UnitsType)
                Dim Min_area As Double = 0.17
                Dim dy As Integer = -1
                For AngleIndex = 0 To Tmp_Array_Wall.GetUpperBound(0)

                    If Tmp_Array_Wall(AngleIndex).StressCheck <= 1.0000001 And Tmp_Array_Wall(AngleIndex).StressCheck > 0 Then
                        Try
                            If ListSheetPilesAppp(AngleIndex) <= Min_area Then
                                Min_area = ListSheetPilesAppp(AngleIndex)
                                dy = AngleIndex
                            End If
                        Catch ex As Exception
                        End Try
                    End If
                Next
                Dim ListsX() As Integer
                Dim ListlX() As Double
                Dim Listfilter() As String
                If dy >= 0 Then
                    SortSteelBeamRedesignList(ListsX, tmp_array_Pile, Tmp_Array_Wall, ListlX, 20, Listfilter, UnitsType, tmp_array_Str)
                    If BackwardOpt Then
                        Dim SelectSlab As New HelixPile.FRM_OptimizeSlabsSelect(ListsX, ListlX, Listfilter)
                        dy = ListsX(SelectSlab.MyVAL)
                        If dy >= 0 Then
                            ReducedWall = Tmp_Array_Wall(dy)
                            SelectedSection = tmp_array_Str(dy)
                            tmp_array_Pile(dy).Designation = SelectedSection
                            SheetPile = tmp_array_Pile(dy)
                            SheetPile.Designation = SelectedSection
                            active = True
                        End If
                    Else
                        If ListsX IsNot Nothing Then
                            dy = ListsX(0)
                            ReducedWall = Tmp_Array_Wall(dy)
                            SelectedSection = tmp_array_Str(dy)
                            tmp_array_Pile(dy).Designation = SelectedSection
                            SheetPile = tmp_array_Pile(dy)
                            SheetPile.Designation = SelectedSection
                            active = True
                        End If
                    End If
                End If
            End If
            Optimize_Steel_SheetPile = active
        End Function
        ''' <summary>
        ''' Collects every candidate whose StressCheck is at most 1.0000001, sorts them by ascending
        ''' section area and keeps at most ListCount + 1 of them. Because tmp_array_designation
        ''' receives the section names from both callers, each display line shows the full name.
        ''' </summary>
        Sub SortSteelBeamRedesignList(ByRef ListsX() As Integer, ByRef tmp_array_Pile() As SheetPileTools.SheetPileSection, ByRef Tmp_Array_Wall() As SteelBeamXml.BeamCheckData, ByRef ListlX() As Double, ByRef ListCount As Integer, ByRef Listfilter() As String, ByRef UnitsType As ProjectInfoHelper.ProjectInfo2, ByRef tmp_array_designation() As String)
            Dim J As Integer, I As Integer
            Dim Up As Integer = -1
            Dim Add As Boolean
            Dim Diff As Double

            ' Up counts the kept entries minus one, and the three output arrays grow together so
            ' their positions always match.
            For J = 0 To tmp_array_Pile.GetUpperBound(0)
                Add = 1
                ' Unlike the gate in the callers, there is no lower bound here, so an entry with a
                ' ratio of 0 is also kept.
                If Tmp_Array_Wall(J).StressCheck > 1.0000001 Then
                    Add = 0 'Failed
                ElseIf Add Then
                    Up = Up + 1
                    ReDim Preserve ListsX(Up)
                    ReDim Preserve ListlX(Up)
                    ReDim Preserve Listfilter(Up)
                    ' The sort key is the section's own Area, and ListsX keeps the original
                    ' candidate index so the caller can reach the matching pile and wall data.
                    Diff = tmp_array_Pile(J).Area
                    ListsX(Up) = J
                    ListlX(Up) = Diff
                    Dim Rebar_singleLine As String = ""
                    ' Display line made of two tabs, the area rounded to the project's Precision
                    ' with the Texture unit text, padded to 23 characters, then the name, Sxx and
                    ' stress ratio each rounded to 3 places.
                    Rebar_singleLine = vbTab & vbTab & Math.Round(ListlX(Up), UnitsType.Precision) & " " & UnitsType.Texture
                    Rebar_singleLine = Rebar_singleLine.PadRight(23)
                    Rebar_singleLine = Rebar_singleLine & " " & " " & tmp_array_designation(J) & " " & " Sxx = " & Math.Round(tmp_array_Pile(J).Sxx, 3) & " " & " Stress Ratio = " & Math.Round(Tmp_Array_Wall(J).StressCheck, 3)
                    Listfilter(Up) = Rebar_singleLine
                End If
            Next

            ' With zero or one kept entry there is nothing to sort or trim, and if none were kept
            ' the arrays stay Nothing.
            If Up > 0 Then
                For J = 0 To Up - 1
                    For I = J + 1 To Up
                        ' Exchange sort that swaps the key together with its index and label, so
                        ' the three arrays stay aligned. For example, areas 120, 95 and 140 at
                        ' candidates 0, 1 and 2 end as ListsX = {1, 0, 2}.
                        If ListlX(J) > ListlX(I) Then
                            GeometryHelpers.SwapValues(ListlX(J), ListlX(I))
                            GeometryHelpers.SwapValues(ListsX(J), ListsX(I))
                            GeometryHelpers.SwapValues(Listfilter(J), Listfilter(I))
                        End If
                    Next
                Next
                ' The list keeps positions 0 to ListCount, and a negative ListCount disables the
                ' trimming.
                If ListCount >= 0 Then
                    Up = Math.Min(ListCount, Up)
                    ReDim Preserve ListsX(Up)
                    ReDim Preserve ListlX(Up)
                    ReDim Preserve Listfilter(Up)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Sorts alist in ascending order while carrying ListsX and ListID along with it, then
        ''' trims all three to ListCount + 1 entries and rebuilds FilterList as labels for the
        ''' trimmed entries.
        ''' </summary>
        Sub SortListRedesignList(ByRef alist() As Double, ByRef ListsX() As Integer, ByRef ListID() As String, ByRef ListCount As Integer, ByRef UnitsType As ProjectInfoHelper.ProjectInfo2, ByRef FilterList() As String)
            Dim J, I As Integer
            Dim Up As Integer = -1
            ' GetUpperBound throws if alist is Nothing, so callers must pass an allocated array.
            Up = alist.GetUpperBound(0)
            If Up > 0 Then
                For J = 0 To Up - 1
                    For I = J + 1 To Up
                        If alist(J) > alist(I) Then
                            GeometryHelpers.SwapValues(alist(J), alist(I))
                            GeometryHelpers.SwapValues(ListsX(J), ListsX(I))
                            GeometryHelpers.SwapValues(ListID(J), ListID(I))
                        End If
                    Next
                Next
            End If
            ' FilterList is reallocated without Preserve, so any labels the caller passed in are
            ' discarded.
            If ListCount >= 0 Then
                Up = Math.Min(ListCount, Up)
                ReDim Preserve ListsX(Up)
                ReDim Preserve alist(Up)
                ReDim Preserve ListID(Up)
                ReDim FilterList(Up)
                For J = 0 To Up
                    ' Each label starts with the value rounded to Precision, the Texture unit text
                    ' and a comma, and ends with the ID after an opening parenthesis.
                    FilterList(J) = Math.Round(alist(J), UnitsType.Precision) & " " & UnitsType.Texture & ","
                    FilterList(J) = FilterList(J).Substring(0, 68)
                    FilterList(J) = FilterList(J) & "(" & ListID(J)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns whether the wall uses steel. MinHeight and WallNote are written only on the
        ''' paths shown, so in every other case they keep the caller's values.
        ''' </summary>
        Function WallUsesSteel(ByRef WallS As WallDesign.Wall, ByRef MinHeight As Double, ByRef WallNote As String) As Boolean

            ' The default is True, so any WallType not listed below, such as 4 or 6, counts as
            ' using steel.
            WallUsesSteel = 1
            Dim WatetTight As Boolean = 1
            Select Case WallS.WallType

                ' For type 0 without reinforcement the minimum height comes from the wall's own Lb
                ' rather than the fixed 0.7 used by the other cases.
                Case 0
                    If WallS.UseReinforcement = 0 Then
                        WallUsesSteel = 0
                        MinHeight = WallS.Lb
                    End If
                ' Types 1 and 8 never use steel, whatever their reinforcement setting, and they
                ' also clear the watertight flag.
                Case 1
                    WallUsesSteel = 0
                    WatetTight = 0
                    MinHeight = 0.7
                Case 2
                    If WallS.UseReinforcement = 0 Then
                        WallUsesSteel = 0
                        MinHeight = 0.7
                    End If

                Case 3
                    If WallS.UseReinforcement = 0 Then
                        WallUsesSteel = 0
                        MinHeight = 0.7
                    End If

                Case 5
                    WallUsesSteel = 0


                Case 8
                    WallUsesSteel = 0
                    WatetTight = 0
                    MinHeight = 0.7

                ' Type 10 drops steel only for class index 174, and every other class of this type
                ' keeps the default True.
                Case 10
                    If WallS.WallTypeClassIndex = 174 Then
                        WallUsesSteel = 0

                    End If
            End Select
            ' The wale note is written only when the result is still True; the two-wale text also
            ' needs WatetTight cleared and a Beam.Type of 0.
            If WallUsesSteel Then
                If WatetTight = 0 Then
                    If WallS.Beam.Type = 0 Then
                        WallNote = "2 wales per floor"
                    End If
                Else
                    WallNote = "1 Wale per floor"
                End If
            End If
        End Function

    End Class
End Module
