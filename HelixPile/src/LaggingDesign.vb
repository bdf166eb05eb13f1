Partial Module LaggingDesign
''' <summary>
''' Rebuilds the timber lagging list as three default sections whose size value rises in equal
''' steps. ReDim Preserve sets the array to exactly indices 0 to 2, which drops any longer tail. All
''' three slots are then replaced, so earlier contents are not kept.
''' </summary>
Public Sub SetDefaultTimberLagging(ByRef a() As TimberLagging, ByRef U As ProjectInfoHelper.ProjectInfo2)
ReDim Preserve a(2)
Dim b As Integer
Dim c As Double
Dim Name As String

' For UnitSystem 0 or 1 the start value 2 and step 1 stay as written, which gives sections of 2, 3
' and 4.
Dim Tlen As Double = 2
Dim TSpacing As Double = 1

' For UnitSystem 2 and above, both the resource start value and the step of 2 are multiplied by
' MaterialTable(1).Dx / MaterialTable(UnitSystem - 1).Dx. At UnitSystem 2 that ratio is 1, so the
' values pass through unchanged. UnitSystem must stay within the table's index range.
If U.UnitSystem >= 2 Then
    Tlen = BinaryResources.GetDouble(60)
    TSpacing = 2
    Tlen *= UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(U.UnitSystem - 1).Dx
    TSpacing *= UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(U.UnitSystem - 1).Dx
End If

For b = 0 To 2
    ' Each default is start plus index times step. With start 2 and step 1, slot 2 gets c = 4, and
    ' its name is "4 " followed by U.Finish and a closing ">".
    c = Tlen + b * TSpacing
    Name = CStr(c) & " " & U.Finish & ">"
    ' The size value c is the second constructor argument, and the third argument is always 0 for
    ' these defaults.
    a(b) = New TimberLagging(Name, c, 0)
Next b

End Sub
''' <summary>
''' Serializes the timber list as its upper bound, a "&gt;" separator, and then each item's
''' ToString(b) text joined with nothing in between. For three items the text starts "2&gt;".
''' TimberLaggings_FromString reads this layout back.
''' </summary>
Public Function TimberLaggingToString(ByRef a() As TimberLagging, ByVal b As String, ByRef c As Double) As String
Dim i As Integer
Dim d As String
Dim TsLagging As String = ""
Dim n As Integer
' A Nothing array makes GetUpperBound throw, and n becomes -1. A zero-length array also reports
' -1. Either way the output is just "-1>", which the reader turns back into Nothing.
Try
n = a.GetUpperBound(0)
Catch
n = -1
End Try
TsLagging = TsLagging & n & ">"
' If any item's ToString throws, the exception is swallowed. The text built so far (the count plus
' the earlier items) is still returned, so the count can then claim more items than follow it.
Try
If n >= 0 Then
    For i = 0 To n
        d = a(i).ToString(b)
        TsLagging = TsLagging & d
    Next
End If
Catch
End Try
TimberLaggingToString = TsLagging
End Function
''' <summary>
''' Reads a list written by TimberLaggingToString, starting at cursor b in string a. The count
''' before the first "&gt;" gives the upper bound. b is then moved forward and handed to each item's
''' FromString in array order.
''' </summary>
Public Sub TimberLaggings_FromString(ByRef a As String, ByRef b As Integer, ByRef c() As TimberLagging, ByRef d As String, ByRef e As Double)
Dim f As Integer
Dim j As String
Dim i As Integer
Dim h As Integer
' No try guards the header parse. If no ">" follows b, IndexOf returns -1 and Substring gets a
' negative length. A non-numeric count makes CInt fail. In both cases the exception reaches the
' caller before c is touched.
h = a.IndexOf(">", b)
j = a.Substring(b, h - b)
f = CInt(j)
' The cursor moves past the count digits plus two more characters. With b = 0 and header "12>", b
' becomes 4.
b = b + j.Length + 2

Try
' A negative count such as -1 means an empty list and sets c to Nothing. Otherwise the array is
' sized to f + 1 entries and filled with placeholder objects, so that every slot exists before
' parsing.
If f < 0 Then
    c = Nothing
Else
    ReDim Preserve c(f)
    For i = 0 To f
        c(i) = New TimberLagging(i, i + 2, 0)
    Next
End If
Catch ex As Exception
    ' If sizing or building the placeholders fails, f is set to -1 so the parsing loop below is
    ' skipped.
    f = -1
End Try

If f >= 0 Then
    ' Items are parsed in index order, and the first failure stops the loop silently. Every later
    ' slot keeps its placeholder built from (i, i + 2, 0).
    Try
    For i = 0 To f
        c(i).FromString(b, a, e, d)
    Next
    Catch ex As Exception
        h = h
    End Try
End If
End Sub
''' <summary>
''' Finds, across every design section, the wall copy that shares the selected wall's MyWallIndex
''' and has the highest RES.cp value. It then optimizes the lagging of that governing copy. Only
''' walls of WallType 0 whose section type is not 0 take part.
''' </summary>
Public Sub OptimizeLaggingThickness(ByRef a() As SummaryTableBuilder.DesignSection, ByRef b As Integer, ByRef c As Integer, ByVal d As Boolean, ByRef e() As WallDesign.Wall, ByRef f As CountryLookup.ProjectModel)
Dim g As New List(Of Integer)
Dim h As New List(Of Integer)
Dim i As Integer
Dim j As Integer
Dim k As Double
' The guard uses the selected wall (section b, wall c). The search below can still choose a
' different section and wall as the governing one.
If a(b).Walls(c).MyWall.WallType() = 0 AndAlso Not (a(b).GetWallSection(c, f).SectionType = 0) Then
    i = -1
    j = -1
    For jj As Integer = 0 To a.GetUpperBound(0)
        ' The inner loop runs up to GetNumberOfWalls() inclusive, so that method must return a
        ' valid last index and not a count.
        For ii As Integer = 0 To a(jj).GetNumberOfWalls()
            If a(jj).MyWallIndex(ii) = a(b).MyWallIndex(c) Then
                h.Add(jj)
                g.Add(ii)
                ' RES.cp holds the moment ratio that Lagging_Design writes as cr/Mcap for each
                ' stage. Taking its maximum gives this wall copy's worst stage.
                Dim maxP As Double = GeometryHelpers.Array_FindMax(a(jj).Walls(ii).Settings.RES.cp)
                ' k starts at 0 and the comparison is strict, so a copy wins only with a positive
                ' ratio. For example, copies at 0.8 and then 1.2 end with the 1.2 copy governing.
                ' If every ratio is 0 or less, i and j stay -1 and nothing is optimized.
                If maxP > k Then
                    i = jj
                    j = ii
                    k = maxP
                End If
            End If
        Next
    Next
    If i >= 0 And j >= 0 Then
        ' Section type 1 optimizes the shared timber lagging entry that the governing section
        ' points to through LagIndex_Timber. Section type 2 resizes the steel plate of the wall
        ' e(MyWallIndex(j)). Any other type does nothing.
        If a(i).GetWallSection(j, f).SectionType = 1 Then
            f.TimberLaggings(CInt(a(i).GetWallSection(j, f).LagIndex_Timber)).OptimizeThickness(CType(a(i).GetWallSection(j, f), WallDesign.Wall), f.GeneralInfo, d, a(i).Walls(j).Settings, f.StructuralMaterials, f.TimberLaggings)
        ElseIf a(i).GetWallSection(j, f).SectionType = 2 Then
            OptimizeSteelPlateLaggingThickness(e(a(i).MyWallIndex(j)), f.GeneralInfo, d, a(i).Walls(j).Settings)
        End If
    End If
End If
End Sub
''' <summary>
''' Single design section form of OptimizeLaggingThickness. It searches only walls inside section a
''' that share wall b's MyWallIndex and picks the one with the largest positive RES.cp. Flag f
''' chooses between changing the shared timber entry and only reporting a thickness into d.
''' </summary>
Public Sub OptimizeLaggingThicknessDS(ByRef a As SummaryTableBuilder.DesignSection, ByRef b As Integer, ByVal c As Boolean, ByRef d As WallDesign.Wall, ByRef e As CountryLookup.ProjectModel, ByVal f As Boolean)
Dim g As New List(Of Integer)
Dim h As New List(Of Integer)
Dim i As Integer
Dim j As Integer
Dim k As Double
If a.Walls(b).MyWall.WallType() = 0 AndAlso Not (a.GetWallSection(b, e).SectionType = 0) Then
    i = -1
    j = -1
    For ii As Integer = 0 To a.GetNumberOfWalls()
        If a.MyWallIndex(ii) = a.MyWallIndex(b) Then
            g.Add(ii)
            Dim maxP As Double = GeometryHelpers.Array_FindMax(a.Walls(ii).Settings.RES.cp)
            ' As in the multi-section search, only a strictly positive ratio moves j off -1. A
            ' section whose ratios are all zero therefore skips optimization.
            If maxP > k Then
                j = ii
                k = maxP
            End If
        End If
    Next
    If j >= 0 Then
        Dim SectionKind As Object = a.GetWallSection(j, e).SectionType
        If SectionKind = 1 Then
            ' When f is False, the shared TimberLaggings entry at d.LagIndex_Timber is optimized
            ' in place. Every wall that uses that index then sees the new section.
            If Not f Then
                e.TimberLaggings(d.LagIndex_Timber).OptimizeThickness(CType(a.GetWallSection(j, e), WallDesign.Wall), e.GeneralInfo, c, a.Walls(j).Settings, e.StructuralMaterials, e.TimberLaggings)
            Else
                ' When f is True, the object returned by Clone is optimized instead. Only its
                ' resulting Thickness is kept, in d.EccentricityOffset. The object made on this
                ' line is replaced at once by the Clone result.
                Dim Timber As TimberLagging = New TimberLagging("", 1, 0)
                Timber = e.TimberLaggings(d.LagIndex_Timber).Clone()
                Timber.OptimizeThickness(e.GeneralInfo, c, a.Walls(j).Settings, e.StructuralMaterials)
                d.EccentricityOffset = Timber.Thickness
            End If
        ElseIf SectionKind = 2 Then
            ' Steel plate optimization always writes into d, even when the governing demands come
            ' from another wall j in the section.
            OptimizeSteelPlateLaggingThickness(d, e.GeneralInfo, c, a.Walls(j).Settings)
        End If
    End If
End If
End Sub
''' <summary>
''' Rebuilds the concrete lagging list as three default rectangular sections of rising height. It
''' fills in material strengths, bar layers and derived section properties. It also computes axial
''' and moment capacities through SlabDesign, so V must already have Concrete(0) and
''' DesignSections(0).
''' </summary>
Public Sub SetDefaultConcreteLagging(ByRef a() As ConcreteLagging, ByRef U As ProjectInfoHelper.ProjectInfo2, ByRef V As CountryLookup.ProjectModel)
ReDim Preserve a(2)

Dim j As Integer
Dim Length As Double = BinaryResources.GetDouble(92)
' For UnitSystem 0 or 1 the height step is 3. For UnitSystem 2 and above, both the start height
' and the step come from resources and are scaled by the same Dx ratio used for the timber
' defaults.
Dim SpacingLengthEnglish As Double = 3
If U.UnitSystem >= 2 Then
    Length = BinaryResources.GetDouble(85)
    SpacingLengthEnglish = BinaryResources.GetDouble(60)

    Length *= UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(U.UnitSystem - 1).Dx
    SpacingLengthEnglish *= UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(U.UnitSystem - 1).Dx
End If
For j = 0 To 2
    a(j) = New ConcreteLagging("")
    ' Height is start plus j times step, so with step 3 the three heights are start, start + 3 and
    ' start + 6.
    a(j).Section.Height = Length + j * SpacingLengthEnglish
    ' The name is the height rounded to one decimal, then ">", then U.Finish, then the section's
    ' prior name. A height of 6.04 gives "6" followed by ">" and the unit text.
    a(j).Section.Name = CStr(Math.Round(a(j).Section.Height, 1)) & ">" & U.Finish & a(j).Section.Name
    ' The section label and FlangeThickness share the same step: 6, 9 and 12 for j = 0, 1 and 2.
    a(j).Section.Section = "12x" & (6 + j * 3)
    a(j).Section.Type = 0
    a(j).Section.MyColor = Color.LightGray
    a(j).Section.ConcreteStrength = V.Concrete(0).CompressiveStrength
    ' If the project has no usable RebarSteel(0) stress, the steel yield value falls back to the
    ' concrete strength times a resource factor. The section therefore always gets a value.
    Try
    a(j).Section.SteelYieldStrength = V.RebarSteel(0).Stresses(0)
    Catch ex As Exception
    a(j).Section.SteelYieldStrength = a(j).Section.ConcreteStrength * BinaryResources.GetDouble(97)
    End Try
    a(j).Section.ElasticModulus = V.Concrete(0).ElasticModulus
    a(j).Section.FlangeWidth = U.Scale
    ' Area, MomentOfInertiaX and InertiaY are rectangle formulas with width FlangeWidth and depth
    ' Height. With width 1 and height 6 they give an area of 6, Ix = 1·216/12 = 18, and Iy =
    ' 1·6/12 = 0.5.
    a(j).Section.Area = a(j).Section.FlangeWidth * a(j).Section.Height
    a(j).Section.FlangeThickness = 6 + j * 3
    a(j).Section.WebThickness = U.Scale
    a(j).Section.MomentOfInertiaX = a(j).Section.FlangeWidth * a(j).Section.Height ^ 3 / 12
    a(j).Section.InertiaY = a(j).Section.FlangeWidth ^ 3 * a(j).Section.Height / 12
    a(j).Section.RStop(0).CentreCoord = 2 'concrete cover at the top layer
    a(j).Section.RSbot(0).CentreCoord = 2 'concrete cover at the bottom layer
    ' Position2 holds the bar count of each layer. It and Bar must be set before SteelArea is
    ' computed below, because each layer's SteelArea is count times bar area. Two bars give twice
    ' one bar's area.
    a(j).Section.RStop(0).Position2 = 2 'no. of rebars at the top layer
    a(j).Section.RSbot(0).Position2 = 2 'no. of rebars at the bottom layer
    a(j).Section.RStop(0).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "10S") 'rebar properties at the top layer
    a(j).Section.RSbot(0).Bar = SlabDesign.RebarFrom(CountryLookup.Rebars(), "10S") 'rebar properties at the bottom layer
    ' Weight is area times the concrete unit weight times U.Span squared.
    a(j).Section.Weight = a(j).Section.Area * V.Concrete(0).UnitWeight * U.Span ^ 2
    a(j).Section.RStop(0).SteelArea = a(j).Section.RStop(0).Position2 * a(j).Section.RStop(0).Bar.SteelArea
    a(j).Section.RSbot(0).SteelArea = a(j).Section.RSbot(0).Position2 * a(j).Section.RSbot(0).Bar.SteelArea
    ' Both layers' steel areas must already be filled in, because Pu_RectSlab and Mn_Conc_Rect
    ' read the whole section. Fall is Fmax divided by a resource factor, and both are rounded to
    ' one decimal.
    a(j).Section.Fmax = Math.Round(SlabDesign.Pu_RectSlab(a(j).Section, 0, 0, 0, U.UnitSystem), 1)
    a(j).Section.Fall = Math.Round(a(j).Section.Fmax / BinaryResources.GetDouble(475), 1)
    a(j).Section.Mmax = Math.Round(SlabDesign.Mn_Conc_Rect(a(j).Section, False, SlabDesign.MaterialCodes(V.DesignSections(0).ConcCodeIndex).AllowBending, U.UnitSystem), 1)
    a(j).Section.ConcMatIndex = 0
    a(j).Section.RebarMatIndex = 0
Next j
End Sub
''' <summary>
''' Same layout as TimberLaggingToString: the upper bound, then "&gt;", then each item's ToString(b,
''' c) in order. A Nothing or empty array gives "-1&gt;". An item failure returns the text built so
''' far.
''' </summary>
Public Function ConcreteLaggingsToString(ByRef a() As ConcreteLagging, ByVal b As String, ByRef c As Double) As String
Dim i As Integer
Dim d As String
Dim f As String
Dim j As Integer
Try
j = a.GetUpperBound(0)
Catch ex As Exception
j = -1
End Try
f = ""
f = f & j & ">"
Try
If j >= 0 Then
    For i = 0 To j
        d = a(i).ToString(b, c)
        f = f & d
    Next
End If
Catch ex As Exception
End Try
ConcreteLaggingsToString = f
End Function
''' <summary>
''' Reader for ConcreteLaggingsToString output, with the same header parse and cursor advance as
''' TimberLaggings_FromString. Here ReDim has no Preserve, so the old array is discarded before the
''' placeholders are made. The project info f is passed through to each item.
''' </summary>
Public Sub ConcreteLaggings_FromString(ByRef a As String, ByRef b As Integer, ByRef c() As ConcreteLagging, ByRef d As String, ByRef e As Double, ByRef f As ProjectInfoHelper.ProjectInfo2)
Dim g As Integer
Dim i As String
Dim j As Integer
Dim h As Integer
h = a.IndexOf(">", b)
i = a.Substring(b, h - b)
g = CInt(i)
b = b + i.Length + 2
Try
' A count below zero gives Nothing. A count of g gives g + 1 placeholder sections made from their
' index, so that every slot exists before it is parsed.
If g < 0 Then
    c = Nothing
Else
    ReDim c(g)
    For j = 0 To g
        c(j) = New ConcreteLagging(j)
    Next
End If
Catch ex As Exception
    g = -1
End Try

If g >= 0 Then
' Parsing stops silently at the first item that throws, and the remaining slots keep their
' placeholders.
Try
    For j = 0 To g
        c(j).FromString(b, a, e, d, f)
    Next
Catch ex As Exception
    h = h
End Try
End If
End Sub
''' <summary>
''' Designs the lagging of wall i for stage b. Lagging_FindMaxPressures writes RES.cu(b) and the
''' side n. Lagging_FindDesignMomentShear turns that into RES.cv, ct, cr and cs. Capacities for the
''' lagging type are then compared with these to produce RES.cp and cq. The outer Try swallows every
''' failure, so a failed stage keeps whatever RES values were already written.
''' </summary>
Public Sub Lagging_Design(ByRef a As WallAnalysis.WallSolver, ByRef b As Integer, ByRef c As StageListHelpers.StageSettings, ByRef d() As TimberLagging, ByRef e() As ConcreteLagging, ByRef f As ProjectInfoHelper.ProjectInfo2, ByRef g As Boolean, ByRef h As Double, ByRef i As WallDesign.Wall, ByRef j As CountryLookup.ProjectModel)
Dim n As Integer
Dim fd As Boolean
Dim FactorX As Double = 1
Try
' These two calls must run first and in this order. The second reads RES.cu(b) from the first, and
' n picks the concrete design case below.
Lagging_FindMaxPressures(a, b, c, n, f, i)
Lagging_FindDesignMomentShear(a, b, d, e, f, n, i)
Dim Mcap As Double
Dim Vcap As Double

Dim Sy As Double
' When g is True and h differs from 1, the stage's pressure, moment, shear and side component are
' all multiplied by h before checking. With h = 1.5, a moment of 2 becomes 3. Capacities are not
' scaled.
If h <> 1 And g Then
    FactorX = h
    a.RES.cu(b) *= FactorX
    a.RES.cr(b) *= FactorX
    a.RES.cs(b) *= FactorX
    a.RES.ct(b) *= FactorX
End If
Select Case i.LagType
    ' Timber: the section modulus is recalculated and stored back on the shared TimberLaggings
    ' entry, so the summary tables show it. Both capacities use the material's first stress and
    ' the same resource factor.
    Case 0
        Dim SumPh As Double
        SumPh = j.StructuralMaterials(j.TimberLaggings(i.LagIndex_Timber).Kind).Stresses(0)
        Sy = j.TimberLaggings(i.LagIndex_Timber).CalcSxx(f)
        j.TimberLaggings(i.LagIndex_Timber).Sxx = Sy
        Mcap = j.TimberLaggings(i.LagIndex_Timber).MomentCapacity(j.TimberLaggings(i.LagIndex_Timber), SumPh, f)
        Mcap *= BinaryResources.GetDouble(251)
        Vcap = j.TimberLaggings(i.LagIndex_Timber).ShearCap(j.TimberLaggings(i.LagIndex_Timber), SumPh, f)
        Vcap *= BinaryResources.GetDouble(251)

    Case 1
        ' The concrete case passes fd as True when the pressure side n is -1 or 0, and as False
        ' when n is 1.
        If n <= 0 Then
            fd = True
        Else
            fd = False
        End If
        Dim Fb As Double
        Dim AcRect As Double
        Fb = SlabDesign.MaterialCodes(j.DesignSections(0).ConcCodeIndex).AllowBending
        ' Concrete capacities come back for the whole section. Dividing by FlangeWidth times Span
        ' gives values per unit width, comparable with the per-width demands. With width 1 and
        ' Span 12 the divisor is 12.
        AcRect = j.ConcreteLaggings(i.LagIndex_Conc).Section.FlangeWidth * f.Span
        Mcap = SlabDesign.Mu_RectConc(j.ConcreteLaggings(i.LagIndex_Conc).Section, 0, fd, f.UnitSystem, Fb)
        Mcap = Mcap / AcRect
        Vcap = SlabDesign.Vconc_Cap_Slab(j.ConcreteLaggings(i.LagIndex_Conc).Section, 0, 2, 0, f)
        Vcap = Vcap / AcRect
        Dim RR As New FormulaFormatting.FractionBuilder()
        ' The reinforcement ratio check writes its limits and flags into the solver's ResultsBx.
        ' The FractionBuilder RR is local and is dropped afterwards.
        ConcreteLagging_CheckAsMinAsMax(a.ResultsBx, j.ConcreteLaggings(i.LagIndex_Conc).Section, RR, f)
    Case 2
        ' Steel plate: a temporary TimberLagging carries the plate thickness so the timber section
        ' modulus and capacity routines can be reused. Shear capacity takes the yield stress times
        ' a resource factor, and both capacities are scaled by another resource factor.
        Sy = i.Lag_SteelFy
        Dim SteelLaggingSection As TimberLagging = New TimberLagging("", 0, 0)
        SteelLaggingSection.Thickness = i.Lag_SteelT
        SteelLaggingSection.Sxx = SteelLaggingSection.CalcSxx(f)
        Mcap = SteelLaggingSection.MomentCapacity(SteelLaggingSection, Sy, f)
        Mcap *= BinaryResources.GetDouble(247)
        Vcap = SteelLaggingSection.ShearCap(SteelLaggingSection, Sy * BinaryResources.GetDouble(111), f)
        Vcap *= BinaryResources.GetDouble(247)
End Select
Try
' cn and co keep the capacities. cp and cq are demand over capacity rounded to three decimals; for
' example, a moment of 2.5 against Mcap 4 gives cp = 0.625. A capacity of zero or less, including
' an unknown LagType that leaves both at 0, records a ratio of 0.
a.RES.cn(b) = Mcap
a.RES.co(b) = Vcap
If Mcap > 0 Then
    a.RES.cp(b) = Math.Round(a.RES.cr(b) / Mcap, 3)
Else
    a.RES.cp(b) = 0
End If
If Vcap > 0 Then
    a.RES.cq(b) = Math.Round(a.RES.cs(b) / Vcap, 3)
Else
    a.RES.cq(b) = 0
End If
Catch ex As Exception
End Try

Catch ex As Exception
End Try
End Sub
''' <summary>
''' Finds the largest lagging pressure down the wall for stage b and stores it in RES.cu(b). It also
''' reports through d which side is retained: -1 when the left ground end is higher, 1 when the
''' right start is higher, 0 when they are level.
''' </summary>
Public Sub Lagging_FindMaxPressures(ByRef a As WallAnalysis.WallSolver, ByRef b As Integer, ByRef c As StageListHelpers.StageSettings, ByRef d As Integer, ByRef e As ProjectInfoHelper.ProjectInfo2, ByRef f As WallDesign.Wall)
Dim Pressure As Double
Dim k As Integer
Dim MaxY As Double
' Nodes below Top - L are not scanned.
Dim SoilBearingLevel As Double = a.RES.Top - a.RES.L
Dim LoadMax As Double
LoadMax = BinaryResources.GetDouble(22)
' The default pressure cap is converted for UnitSystem 2 and above by the SectionModulus ratio of
' table entries 0 and UnitSystem - 1.
If e.UnitSystem > 1 Then
    LoadMax *= UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(e.UnitSystem - 1).SectionModulus
End If
'ACTIVE/LAGGING ONLY
Dim ArchingFactor As Double = BinaryResources.GetDouble(111)
' Mode 0 keeps the default arching factor and cap, except for steel plate lagging, which uses a
' factor of 1 and a resource cap. Mode 1 uses a factor of 1 and that cap for every lagging type.
' Mode 2 takes both the factor and the cap from the wall's Lag_Settings. Any other mode keeps the
' defaults.
Select Case f.Lag_Settings.Mode
    Case 0
        If f.LagType = 2 Then
            ArchingFactor = 1
            LoadMax = BinaryResources.GetDouble(252)
        End If
    Case 1
        ArchingFactor = 1
        LoadMax = BinaryResources.GetDouble(252)
    Case 2
        ArchingFactor = f.Lag_Settings.PressureFactor
        LoadMax = f.Lag_Settings.MaxPressure
End Select

    a.RES.cu(b) = 0 'initialize
    ' Compares the last point of LeftSurface with the first point of RightSurface. MaxY is the
    ' lower of the two, so only nodes at or above the lower ground are scanned. Level grounds give
    ' d = 0, no scan, and a pressure of 0.
    If c.LeftSurface(c.LeftSurface.GetUpperBound(0)).Y > c.RightSurface(0).Y Then
        d = -1
        MaxY = c.RightSurface(0).Y
    ElseIf c.LeftSurface(c.LeftSurface.GetUpperBound(0)).Y < c.RightSurface(0).Y Then
        d = 1
        MaxY = c.LeftSurface(c.LeftSurface.GetUpperBound(0)).Y
    Else
        d = 0
    End If

    If d = -1 Then
        ' The loop stops at the first node below MaxY or below the bearing level and never looks
        ' past it, so it assumes EL runs from the top downward. Nodes above RES.Top are skipped
        ' but do not end the loop.
        For k = 0 To a.NodeCount()
        If a.RES.EL(k) < MaxY Then
        Exit For
        ElseIf a.RES.EL(k) > a.RES.Top Then
        Else
        If a.RES.EL(k) < SoilBearingLevel Then
            Exit For
        Else
            ' Left retained: the active spring reaction times the arching factor is capped at
            ' LoadMax, then arched seismic, surcharge and the net water pressure are added. For
            ' example, a factor of 0.5, a reaction of 10 and a cap of 4 contribute 4, not 5.
            Pressure = Math.Max(CDbl(Math.Min(ArchingFactor * a.ActiveSpringsA(k).R(b), LoadMax) + ArchingFactor * a.EarthquakeAc(k, b) + a.SurchargeK(k, b) + a.WaterPressureO(k, b) - a.WaterPressureP(k, b)), Pressure)
        End If
        End If
        Next
        End If

        If d = 1 Then
            For k = 0 To a.NodeCount()
                If a.RES.EL(k) < MaxY Then
                    Exit For
                ElseIf a.RES.EL(k) > a.RES.Top Then
                Else
                    If a.RES.EL(k) < SoilBearingLevel Then Exit For 'ignore against the hard rock
                    ' Right retained uses passive spring reactions and flips the signs of seismic,
                    ' surcharge and water so they act toward the other side.
                    Pressure = Math.Max(CDbl(Math.Min(ArchingFactor * a.PassiveSpringsA(k).R(b), LoadMax) - ArchingFactor * a.EarthquakeAc(k, b) - a.SurchargeK(k, b) + a.WaterPressureP(k, b) - a.WaterPressureO(k, b)), Pressure)
                End If
            Next
        End If
    ' Pressure starts at 0 and only grows through Math.Max, so the stored value is never negative.
    Pressure = Math.Abs(Pressure)
    a.RES.cu(b) = Pressure

End Sub
''' <summary>
''' Turns the stage pressure RES.cu(b) and the clear span into a bending moment (cr), an along-wall
''' shear (cs) and a component across the wall (ct). The span is stored in RES.cv, which is one
''' value per solver, so each stage overwrites it.
''' </summary>
Public Sub Lagging_FindDesignMomentShear(ByRef a As WallAnalysis.WallSolver, ByRef b As Integer, ByRef c() As TimberLagging, ByRef d() As ConcreteLagging, ByRef e As ProjectInfoHelper.ProjectInfo2, ByVal f As Integer, ByRef g As WallDesign.Wall)
Dim i As Double
Dim j As Double
Dim Pressure As Double

Dim m As Double = Lagging_FindClearSpan(g, c(g.LagIndex_Timber), d(g.LagIndex_Conc), e)
a.RES.cv = m

Dim BendingAngle As Double
' An angle is set only for LagType 0, and it comes from the concrete lagging's Depth. For other
' types the angle is 0, so sin gives no ct component and cos leaves the shear unreduced.
If g.LagType = 0 Then BendingAngle = d(g.LagIndex_Conc).Depth * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

'ACTIVE/LAGGING ONLY
Dim LoadArchedFactor As Double = BinaryResources.GetDouble(17)
Dim BendingModulus As Double
' BendingType 0 and 1 take fixed resource factors, and type 2 takes StressFactor and
' AllowableStress from the wall's settings. Any other value leaves BendingModulus at 0, so the
' moment is 0 and later ratios are 0.
Select Case g.Lag_Settings.BendingType
    Case 0
        LoadArchedFactor = BinaryResources.GetDouble(17)
        BendingModulus = BinaryResources.GetDouble(467)
    Case 1
        LoadArchedFactor = BinaryResources.GetDouble(491)
        BendingModulus = BinaryResources.GetDouble(304)
    Case 2
        LoadArchedFactor = g.Lag_Settings.StressFactor
        BendingModulus = g.Lag_Settings.AllowableStress
End Select
' Moment equals pressure times span squared times the modulus factor. With pressure 2, span 3 and
' a factor of 0.125, it is 2·9·0.125 = 2.25.
i = a.RES.cu(b) * m ^ 2 * BendingModulus 'Bending

If BendingAngle <> 0 Then
j = a.RES.cu(b) * m * LoadArchedFactor * Math.Sin(BendingAngle)
' When the pressure side is the right one (f = 1), the component across the wall changes sign.
If f = 1 Then
j = -j
End If
End If
Pressure = a.RES.cu(b) * m * LoadArchedFactor * Math.Cos(BendingAngle)

a.RES.ct(b) = j
a.RES.cr(b) = i
a.RES.cs(b) = Pressure

End Sub
''' <summary>
''' Clear span between soldier beams for the lagging. Without reinforcement it is the spacing S less
''' the beam flange width times Span. With reinforcement the LagPosition offset chooses the
''' deduction. The result is clamped to zero, and any LagType other than 0, 1 or 2 gives 0.
''' </summary>
Public Function Lagging_FindClearSpan(ByRef a As WallDesign.Wall, ByRef b As TimberLagging, ByRef c As ConcreteLagging, ByRef d As ProjectInfoHelper.ProjectInfo2)
Dim l As Double
Select Case a.LagType
    Case 0, 2
        If a.UseReinforcement = False Then
            ' For example, S = 8, bf = 0.5 and Span = 12 give 8 - 6 = 2. With S = 4 the raw value
            ' is -2, and the final clamp makes it 0.
            l = a.S - a.Beam.bf * d.Span
        Else
            l = a.S

            ' Positions 0 and 4 deduct nothing. Positions 1 and 3 deduct the timber or plate
            ' thickness times Span. Position 2 deducts the wall's Width. Other offsets leave S
            ' unchanged.
            Select Case a.LagPosition - BinaryResources.GetInt(176)
                Case 0, 4
                Case 1
                    l -= b.Thickness * d.Span
                Case 2
                    l -= a.Width
                Case 3
                    l -= b.Thickness * d.Span
            End Select

        End If
    Case 1
        If a.UseReinforcement = False Then
            l = a.S - a.Beam.bf * d.Span
        Else
            l = a.S
            ' Concrete lagging uses the same position rules, with the section Height standing in
            ' for the thickness.
            Select Case a.LagPosition - BinaryResources.GetInt(176)
                Case 0, 4
                Case 1
                    l -= c.Section.Height * d.Span
                Case 2
                    l -= a.Width
                Case 3
                    l -= c.Section.Height * d.Span
            End Select

        End If
End Select
l = Math.Max(l, 0)
Lagging_FindClearSpan = l
End Function
''' <summary>
''' Builds a 17-row string table with one column per stage, taking values from the solver's RES
''' arrays. Only stages whose StageSettings fa is True are filled below row 0, and other cells stay
''' Nothing. d must hold at least as many stages as RES.cr.
''' </summary>
Public Sub Lagging_GenerateSummaryTable(ByRef a As WallAnalysis.WallSolver, ByRef b(,) As String, ByRef c As WallDesign.Wall, ByRef d As List(Of StageListHelpers.StageSettings), ByRef e As CountryLookup.ProjectModel)
Dim dd As Integer
Dim x As Integer = 16
Dim FoundSolution As Boolean = True
If c.WallType = 2 And c.UseReinforcement = False Then FoundSolution = False
If c.WallType = 5 Then FoundSolution = False
' Type 2 walls without reinforcement and type 5 walls do not leave here. They go on to the
' per-stage table, where the WallType 2 and 5 branches fill their columns.
If FoundSolution = False Then
    ReDim b(x, 0)
    If UnitConversions.StageCount = 0 Then
        b(0, 0) = "No Solution for this Wall"
    Else
        b(0, 0) = "No Solution for this Wall"
    End If
ElseIf c.WallType > 1 Then
    ReDim b(x, 0)
    If UnitConversions.StageCount = 0 Then
        b(0, 0) = "No Solution for this Wall"
    Else
        b(0, 0) = "No Solution for this Wall"
    End If
    If UnitConversions.StageCount = 0 Then
        b(1, 0) = "Problem: Must Specify at Least One Support"
    Else
        b(1, 0) = "Problem: Must Specify at Least One Support"
    End If
    For dd = 2 To x
        b(dd, 0) = " "
    Next
    Exit Sub
End If
ReDim b(x, a.RES.cr.GetUpperBound(0))
For dd = 0 To a.RES.cr.GetUpperBound(0)
    b(0, dd) = "Lagging " & dd
    If d(dd).fa = True Then
        ' Row layout: 1 name, 2 thickness or height, 3 section modulus, 4 concrete depth, 5
        ' material, 15 and 16 two RES values used only for wall types 2 and 5. Wall type 1 matches
        ' no case, so rows 1 to 5 stay Nothing.
        Select Case c.WallType
            Case 0
                Select Case c.LagType
                    Case 0
                        b(1, dd) = e.TimberLaggings(c.LagIndex_Timber).Name
                        b(2, dd) = Math.Round(e.TimberLaggings(c.LagIndex_Timber).Thickness, 5)
                        b(3, dd) = Math.Round(e.TimberLaggings(c.LagIndex_Timber).Sxx, 5)
                        b(4, dd) = " "
                        b(5, dd) = "Material: " & e.StructuralMaterials(e.TimberLaggings(c.LagIndex_Timber).Kind).Name
                        b(15, dd) = " "
                        b(16, dd) = " "
                    Case 1
                        b(1, dd) = e.ConcreteLaggings(c.LagIndex_Conc).Section.Name
                        b(2, dd) = Math.Round(e.ConcreteLaggings(c.LagIndex_Conc).Section.Height, 5)
                        b(3, dd) = " "
                        b(4, dd) = e.ConcreteLaggings(c.LagIndex_Conc).Depth
                        b(5, dd) = "Material: " & e.Concrete(e.ConcreteLaggings(c.LagIndex_Conc).Section.ConcMatIndex).Name
                        b(15, dd) = " "
                        b(16, dd) = " "
                    Case 2
                        b(1, dd) = "Steel Plate"
                        b(2, dd) = Math.Round(c.Lag_SteelT, 5)
                        b(3, dd) = "N/A"
                        b(4, dd) = " "
                        b(5, dd) = "Material: " & Math.Round(c.Lag_SteelFy, e.GeneralInfo.Style) & e.GeneralInfo.Solvent
                        b(15, dd) = " "
                        b(16, dd) = " "
                End Select
            Case 2
                b(1, dd) = "None"
                b(2, dd) = " "
                b(3, dd) = " "
                b(4, dd) = " "
                b(5, dd) = "Material: " & e.Concrete(c.ConcMatIndex).Name
                b(15, dd) = a.RES.bs(dd)
                b(16, dd) = a.RES.br(dd)
            Case 5
                b(1, dd) = "No Solution for this Lagging"
                b(2, dd) = " "
                b(3, dd) = " "
                b(4, dd) = " "
                b(5, dd) = "Material: " & e.Concrete(c.ConcMatIndex).Name
                b(15, dd) = a.RES.bs(dd)
                b(16, dd) = a.RES.br(dd)
        End Select
        ' Rows 6 to 14 are span, pressure, cross component, moment, shear, moment and shear
        ' capacities (4 decimals), and then the two ratios (3 decimals).
        b(6, dd) = Math.Round(a.RES.cv, 4)
        b(7, dd) = Math.Round(a.RES.cu(dd), 4)
        b(8, dd) = Math.Round(a.RES.ct(dd), 4)
        b(9, dd) = Math.Round(a.RES.cr(dd), 4)
        b(10, dd) = Math.Round(a.RES.cs(dd), 4)
        b(11, dd) = Math.Round(a.RES.cn(dd), 4)
        b(12, dd) = Math.Round(a.RES.co(dd), 4)
        b(13, dd) = Math.Round(a.RES.cp(dd), 3)
        b(14, dd) = Math.Round(a.RES.cq(dd), 3)
    End If
Next dd
End Sub
''' <summary>
''' Same content as the 17-row summary table, with two header columns added. Column 0 holds row
''' captions and column 1 holds unit captions from the project info. Stage jj is written to column
''' jj + 2, so three stages need five columns.
''' </summary>
Public Sub Lagging_GenerateSummaryTableWithHeaders(ByRef a As WallDesign.Wall, ByRef b(,) As String, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As WallAnalysis.WallSolver, ByRef e As List(Of StageListHelpers.StageSettings), ByRef f As CountryLookup.ProjectModel)
Dim jj As Integer
Dim x As Integer = 16
Dim ii As Integer
' The first branch does not return either. A type 2 wall without reinforcement reaches the header
' table, and the "None" branch in the loop fills its stage columns.
If a.WallType = 2 And a.UseReinforcement = False Then
ReDim b(x, 0)
If UnitConversions.StageCount = 0 Then
    b(0, 0) = "None, Concrete Lagging FS>2 w/o T&B Slabs"
Else
    b(0, 0) = "None, Concrete Lagging FS>2 w/o T&B Slabs"
End If
ElseIf a.WallType > 1 Then
    ReDim b(x, 0)
    If UnitConversions.StageCount = 0 Then
        b(0, 0) = "None, Concrete Lagging FS>2 w/o T&B Slabs"
    Else
        b(0, 0) = "None, Concrete Lagging FS>2 w/o T&B Slabs"
    End If
    If UnitConversions.StageCount = 0 Then
        b(1, 0) = "None, Number of Solutions = 0"
    Else
        b(1, 0) = "None, Number of Solutions = 0"
    End If
    For jj = 2 To x
        b(jj, 0) = " "
    Next
    Exit Sub
End If
' The upper bound is the last stage index plus 2, which leaves room for both header columns.
ReDim b(x, d.RES.cr.GetUpperBound(0) + 2)
b(0, 0) = "Lagging Type W"
b(1, 0) = "Material"
b(2, 0) = "Thickness"
b(3, 0) = "Bottom Width"
b(4, 0) = "Arch Friction"
b(5, 0) = "Major Bending Stress"
b(6, 0) = "Minor Bending Stress"
b(7, 0) = "Distributed Load"
b(8, 0) = "Bending Moment"
b(9, 0) = "Shear Stress"
b(10, 0) = "Bending Capacity"
b(11, 0) = "Bending Rating"
b(12, 0) = "Shear Capacity"
b(13, 0) = "Shear Rating"
b(14, 0) = "Load Rating"
b(15, 0) = "Concrete Fc"
b(16, 0) = "Concrete Fc"

b(0, 1) = "Name"
b(1, 1) = "Material"
b(2, 1) = "(" & c.Finish & ")"
b(3, 1) = "(" & c.Pattern & "/" & c.Panel & ")"
b(4, 1) = "Arch Friction"
b(5, 1) = "Major Bending Stress"
b(6, 1) = "(" & c.Panel & ")"
b(7, 1) = "(" & c.Grade & ")"
b(8, 1) = "(" & c.Material & ")"
b(9, 1) = "(" & c.Packaging & ")"
b(10, 1) = "(" & c.Material & ")"
b(11, 1) = "(" & c.Packaging & ")"
b(12, 1) = "(" & c.Material & ")"
b(13, 1) = "Shear Rating"
b(14, 1) = "Load Rating"
b(15, 1) = "Concrete Fc (" & c.Solvent & ")"
b(16, 1) = "Steel Fy (" & c.Solvent & ")"
For jj = 0 To d.RES.cr.GetUpperBound(0)
    ii = jj + 2
    b(0, ii) = jj

    If e(jj).fa = True Then

        ' Unreinforced type 2 walls show concrete material from the concrete lagging entry and the
        ' RES values bs and br in rows 15 and 16. Every other wall follows its LagType.
        If a.WallType = 2 And a.UseReinforcement = False Then

            b(1, ii) = "None"
            b(2, ii) = " "
            b(3, ii) = " "
            b(4, ii) = " "
            b(5, ii) = "Conc Mat'l: " & f.Concrete(f.ConcreteLaggings(a.LagIndex_Conc).Section.ConcMatIndex).Name

            b(15, ii) = d.RES.bs(jj)
            b(16, ii) = d.RES.br(jj)

        Else
            Select Case a.LagType
                Case 0
                    b(1, ii) = f.TimberLaggings(a.LagIndex_Timber).Name
                    b(2, ii) = Math.Round(f.TimberLaggings(a.LagIndex_Timber).Thickness, 5)
                    b(3, ii) = Math.Round(f.TimberLaggings(a.LagIndex_Timber).Sxx, 5)
                    b(4, ii) = " "
                    b(5, ii) = "Material: " & f.StructuralMaterials(f.TimberLaggings(a.LagIndex_Timber).Kind).Name

                    b(15, ii) = " " 'set empty for NOT conc/steel
                    b(16, ii) = " " 'set empty for NOT conc/steel

                Case 1
                    b(1, ii) = f.ConcreteLaggings(a.LagIndex_Conc).Section.Name
                    b(2, ii) = Math.Round(f.ConcreteLaggings(a.LagIndex_Conc).Section.Height, 5)
                    b(3, ii) = " "
                    b(4, ii) = f.ConcreteLaggings(a.LagIndex_Conc).Depth
                    b(5, ii) = "Conc Mat'l: " & f.Concrete(f.ConcreteLaggings(a.LagIndex_Conc).Section.ConcMatIndex).Name

                    b(15, ii) = " " 'set empty for NOT conc/steel
                    b(16, ii) = " " 'set empty for NOT conc/steel
                Case 2
                    b(1, ii) = "Steel Plate"
                    b(2, ii) = Math.Round(a.Lag_SteelT, 5)
                    b(3, ii) = "N/A"
                    b(4, ii) = " "
                    b(5, ii) = "Material: " & Math.Round(a.Lag_SteelFy, f.GeneralInfo.Style) & f.GeneralInfo.Solvent

                    b(15, ii) = " " 'set empty for NOT conc/steel
                    b(16, ii) = " " 'set empty for NOT conc/steel
            End Select
        End If
        b(6, ii) = Math.Round(d.RES.cv, 4)
        b(7, ii) = Math.Round(d.RES.cu(jj), 4)
        b(8, ii) = Math.Round(d.RES.ct(jj), 4)
        b(9, ii) = Math.Round(d.RES.cr(jj), 4)
        b(10, ii) = Math.Round(d.RES.cs(jj), 4)
        b(11, ii) = Math.Round(d.RES.cn(jj), 4)
        b(12, ii) = Math.Round(d.RES.co(jj), 4)

        b(13, ii) = Math.Round(d.RES.cp(jj), 3)
        b(14, ii) = Math.Round(d.RES.cq(jj), 3)
    End If
Next jj
End Sub
''' <summary>
''' Summary table for wall d that can use wall element results in place of the wall's own. Each
''' stage column starts from the wall's RES values when the wall is type 0. Any active element of
''' wall d on a type 0 wall property whose moment or shear ratio is higher then replaces that
''' column.
''' </summary>
Public Sub Lagging_GenerateSummaryTable(ByRef a As WallDesign.Wall, ByRef b(,) As String, ByRef c As List(Of BeamDrawing.WallElement), ByRef d As Integer, ByRef e As Boolean, ByRef f() As WallDesign.Wall, ByRef g As WallAnalysis.WallSolver, ByRef h As List(Of StageListHelpers.StageSettings), ByRef i As CountryLookup.ProjectModel)
Dim ii As Integer
Dim jj As Integer
Dim uu As Integer = c.Count - 1

Dim x As Integer = 16
Dim Where As Integer
Dim UseElementTable As Boolean = False
Dim LagCWL, LagMajorBm, LagMinorBm, LagMajorSS, LagMinorSS, LagMajorBCap, LagMinorBCap, LagMajorRating, LagMinorRating As Double
' Unreinforced type 2 walls and type 5 walls always use the element table.
Select Case a.WallType
    Case 2
        If a.UseReinforcement = False Then
            UseElementTable = True
        End If
    Case 5
        UseElementTable = True
End Select
' Other wall types above 1 use the element table only if some element of wall d has an active slot
' pointing to a type 0 wall. Otherwise they get the short single-column table and return. Types 0
' and 1 go straight on.
If Not UseElementTable And a.WallType > 1 Then
    If uu >= 0 Then
        For ii = 0 To uu
            If c(ii).WallIndex = d Then
                For jj = 0 To c(ii).IsActive.GetUpperBound(0)
                    If c(ii).IsActive(jj) AndAlso f(c(ii).WallProperty(jj)).WallType = 0 Then
                        UseElementTable = True
                        Exit For
                    End If
                Next jj
            End If
            If UseElementTable Then Exit For
        Next ii
    End If
    If Not UseElementTable Then
        ReDim b(x, 0)
        b(0, 0) = "Lagging Type Z"
        b(1, 0) = "Forces (k/ft)"

        For jj = 2 To x
            b(jj, 0) = " "
        Next
        Exit Sub
    End If
End If
ReDim b(x, g.RES.cr.GetUpperBound(0))
For jj = 0 To g.RES.cr.GetUpperBound(0)
    b(0, jj) = "Wall Element " & jj
    LagCWL = 0
    LagMajorBm = 0
    LagMinorBm = 0
    LagMajorSS = 0
    LagMinorSS = 0
    LagMajorBCap = 0
    LagMinorBCap = 0
    LagMajorRating = 0
    LagMinorRating = 0
    ' Every row is reset to a blank per column, so stages with no results show blanks and not
    ' Nothing.
    b(1, jj) = " "
    b(2, jj) = " "
    b(3, jj) = " "
    b(4, jj) = " "
    b(5, jj) = " "
    b(6, jj) = " "
    b(7, jj) = " "
    b(8, jj) = " "
    b(9, jj) = " "
    b(10, jj) = " "
    b(11, jj) = " "
    b(12, jj) = " "
    b(13, jj) = " "
    b(14, jj) = " "
    b(15, jj) = " "
    b(16, jj) = " "
    ' The wall's own values fill the column only for active stages of a type 0 wall. In every
    ' other case the comparison ratios stay 0, so any element with a positive ratio takes over.
    If h(jj).fa = True AndAlso a.WallType = 0 Then
        Select Case a.LagType
            Case 0
                b(1, jj) = i.TimberLaggings(a.LagIndex_Timber).Name
                b(2, jj) = Math.Round(i.TimberLaggings(a.LagIndex_Timber).Thickness, 5)
                b(3, jj) = Math.Round(i.TimberLaggings(a.LagIndex_Timber).Sxx, 5)
                b(4, jj) = " "
                b(5, jj) = "Material: " & i.StructuralMaterials(i.TimberLaggings(a.LagIndex_Timber).Kind).Name
            Case 1
                b(1, jj) = i.ConcreteLaggings(a.LagIndex_Conc).Section.Name
                b(2, jj) = Math.Round(i.ConcreteLaggings(a.LagIndex_Conc).Section.Height, 5)
                b(3, jj) = " "
                b(4, jj) = i.ConcreteLaggings(a.LagIndex_Conc).Depth
                b(5, jj) = "Conc Mat'l: " & i.Concrete(i.ConcreteLaggings(a.LagIndex_Conc).Section.ConcMatIndex).Name
            Case 2
                b(1, jj) = "Steel Plate"
                b(2, jj) = Math.Round(a.Lag_SteelT, 5)
                b(3, jj) = "N/A"
                b(4, jj) = " "
                b(5, jj) = "Material: " & Math.Round(a.Lag_SteelFy, i.GeneralInfo.Style) & i.GeneralInfo.Solvent
                b(15, jj) = " "
                b(16, jj) = " "
        End Select
        LagCWL = g.RES.cv
        LagMajorBm = g.RES.cu(jj)
        LagMinorBm = g.RES.ct(jj)
        LagMajorSS = g.RES.cr(jj)
        LagMinorSS = g.RES.cs(jj)
        LagMajorBCap = g.RES.cn(jj)
        LagMinorBCap = g.RES.co(jj)
        LagMajorRating = g.RES.cp(jj)
        LagMinorRating = g.RES.cq(jj)

        b(6, jj) = Math.Round(g.RES.cv, 4)
        b(7, jj) = Math.Round(g.RES.cu(jj), 4)
        b(8, jj) = Math.Round(g.RES.ct(jj), 4)
        b(9, jj) = Math.Round(g.RES.cr(jj), 4)
        b(10, jj) = Math.Round(g.RES.cs(jj), 4)
        b(11, jj) = Math.Round(g.RES.cn(jj), 4)
        b(12, jj) = Math.Round(g.RES.co(jj), 4)
        b(13, jj) = Math.Round(g.RES.cp(jj), 3)
        b(14, jj) = Math.Round(g.RES.cq(jj), 3)
    End If

    ' Elements are tried in list order and each one is compared with the ratios now in the column.
    ' For example, with wall ratios 0.5 and 0.3, an element at 0.7 and 0.2 replaces them. A later
    ' element at 0.6 and 0.4 replaces again, because 0.4 exceeds 0.2.
    For ii = 0 To uu
        If c(ii).WallIndex = d And c(ii).IsActive(jj) = True Then
            Where = c(ii).WallProperty(jj)

            If f(Where).WallType = 0 AndAlso (c(ii).Joints(jj) > LagMajorRating Or c(ii).NodalValuesCg(jj) > LagMinorRating) Then

                b(0, jj) = "Wall Element " & jj & "-" & ii & " (Cntrng on Rgd Baron)" & c(ii).Name

                ' Only LagType 0 and 1 rewrite rows 1 to 5 from the element's wall property. With
                ' LagType 2 those rows keep what the wall branch wrote, or the blanks.
                Select Case a.LagType
                    Case 0
                        b(1, jj) = i.TimberLaggings(f(Where).LagIndex_Timber).Name
                        b(2, jj) = Math.Round(i.TimberLaggings(f(Where).LagIndex_Timber).Thickness, 5)
                        b(3, jj) = Math.Round(i.TimberLaggings(f(Where).LagIndex_Timber).Sxx, 5)
                        b(4, jj) = " "
                        b(5, jj) = "Material: " & i.StructuralMaterials(i.TimberLaggings(a.LagIndex_Timber).Kind).Name
                    Case 1
                        b(1, jj) = i.ConcreteLaggings(f(Where).LagIndex_Conc).Section.Name
                        b(2, jj) = Math.Round(i.ConcreteLaggings(f(Where).LagIndex_Conc).Section.Height, 5)
                        b(3, jj) = " "
                        b(4, jj) = i.ConcreteLaggings(f(Where).LagIndex_Conc).Depth
                        b(5, jj) = "Conc Mat'l: " & i.Concrete(i.ConcreteLaggings(f(Where).LagIndex_Conc).Section.ConcMatIndex).Name
                End Select
                ' Element arrays line up with the RES arrays: Bolts with cv, NodalValuesCk with
                ' cu, NodalValuesCj with ct, CheckRatios with cr, Braces with cs, NodalValuesCd
                ' with cn, Connections with co, Joints with cp, and NodalValuesCg with cq.
                LagCWL = c(ii).Bolts(jj)
                LagMajorBm = c(ii).NodalValuesCk(jj)
                LagMinorBm = c(ii).NodalValuesCj(jj)
                LagMajorSS = c(ii).CheckRatios(jj)
                LagMinorSS = c(ii).Braces(jj)
                LagMajorBCap = c(ii).NodalValuesCd(jj)
                LagMinorBCap = c(ii).Connections(jj)
                LagMajorRating = c(ii).Joints(jj)
                LagMinorRating = c(ii).NodalValuesCg(jj)
                b(6, jj) = Math.Round(LagCWL, 4)
                b(7, jj) = Math.Round(LagMajorBm, 4)
                b(8, jj) = Math.Round(LagMinorBm, 4)
                b(9, jj) = Math.Round(LagMajorSS, 4)
                b(10, jj) = Math.Round(LagMinorSS, 4)
                b(11, jj) = Math.Round(LagMajorBCap, 4)
                b(12, jj) = Math.Round(LagMinorBCap, 4)
                b(13, jj) = Math.Round(LagMajorRating, 3)
                b(14, jj) = Math.Round(LagMinorRating, 3)
            End If
        End If
    Next ii
Next jj

End Sub
''' <summary>
''' Element counterpart of Lagging_Design for slot d of element a. It uses wall b(WallProperty(d))
''' for the lagging and wall c for the pressure settings, and stores pressure, demands, capacities
''' and ratios in the element's slot-d arrays. It returns early if that wall is not type 0 or the
''' slot is inactive.
''' </summary>
Public Sub Lagging_DesignWallElement(ByRef a As BeamDrawing.WallElement, ByRef b() As WallDesign.Wall, ByRef c As WallDesign.Wall, ByRef d As Integer, ByRef e As StageListHelpers.StageSettings, ByRef f() As TimberLagging, ByRef g() As ConcreteLagging, ByRef h As ProjectInfoHelper.ProjectInfo2, ByRef i As Boolean, ByRef j As Double, ByRef k As WallAnalysis.WallSolver, ByRef l As CountryLookup.ProjectModel)
Dim m As Integer
Dim fd As Boolean
Dim FactorX As Double = 1
Dim WhereIs As Integer

Try

    WhereIs = a.WallProperty(d)

    If b(WhereIs).WallType <> 0 Then Exit Sub

    If a.IsActive(d) = False Then Exit Sub

    ' These two calls must run first and in this order. The second reads NodalValuesCk(d), which
    ' the first writes, and m gives the pressure side for the concrete case.
    Lagging_FindMaxPressuresWallElement(a, c, d, e, m, h, k)
    Lagging_FindDesignMomentShearWallElement(a, b(WhereIs), d, f, g, h, m, k)
    Dim Mcap As Double
    Dim Vcap As Double

    Dim Sy As Double
    ' Scaling works as in Lagging_Design. It multiplies the pressure, moment, shear and cross
    ' component of slot d when i is True and j differs from 1.
    If j <> 1 And i Then
        FactorX = j
        a.NodalValuesCk(d) *= FactorX
        a.CheckRatios(d) *= FactorX
        a.Braces(d) *= FactorX
        a.NodalValuesCj(d) *= FactorX
    End If

    Select Case b(WhereIs).LagType
        Case 0
            Dim SumPh As Double
            SumPh = l.StructuralMaterials(l.TimberLaggings(b(WhereIs).LagIndex_Timber).Kind).Stresses(0)
            Sy = l.TimberLaggings(b(WhereIs).LagIndex_Timber).CalcSxx(h)
            l.TimberLaggings(b(WhereIs).LagIndex_Timber).Sxx = Sy
            Mcap = l.TimberLaggings(b(WhereIs).LagIndex_Timber).MomentCapacity(l.TimberLaggings(b(WhereIs).LagIndex_Timber), SumPh, h)
            Mcap *= BinaryResources.GetDouble(251)
            Vcap = l.TimberLaggings(b(WhereIs).LagIndex_Timber).ShearCap(l.TimberLaggings(b(WhereIs).LagIndex_Timber), SumPh, h)
            Vcap *= BinaryResources.GetDouble(251)

        ' Here the concrete capacities are not divided by a section area the way Lagging_Design
        ' divides them. The ShearStrengthAci318 call takes FrFixed set to 0 and the concrete
        ' strength.
        Case 1
            If m <= 0 Then
                fd = True
            Else
                fd = False
            End If
            Dim FrFixed As Integer
            Dim Fb As Double
            Fb = SlabDesign.MaterialCodes(l.DesignSections(0).ConcCodeIndex).AllowBending
            FrFixed = 0
            SlabDesign.ShearStrengthAci318(FrFixed, l.ConcreteLaggings(b(WhereIs).LagIndex_Conc).Section.ConcreteStrength, BinaryResources.GetDouble(251), h.UnitSystem, h, True, False)
            Mcap = SlabDesign.Mu_RectConc(l.ConcreteLaggings(b(WhereIs).LagIndex_Conc).Section, 0, fd, h.UnitSystem, Fb)
            Vcap = SlabDesign.Vconc_Cap_Slab(l.ConcreteLaggings(b(WhereIs).LagIndex_Conc).Section, 0, 2, 0, h)

        Case 2
            Sy = b(WhereIs).Lag_SteelFy
            Dim SteelLaggingSection As TimberLagging = New TimberLagging("", 0, 0)
            SteelLaggingSection.Thickness = b(WhereIs).Lag_SteelT
            SteelLaggingSection.Sxx = SteelLaggingSection.CalcSxx(h)
            Mcap = SteelLaggingSection.MomentCapacity(SteelLaggingSection, Sy, h)
            Mcap *= BinaryResources.GetDouble(247)
            Vcap = SteelLaggingSection.ShearCap(SteelLaggingSection, Sy * BinaryResources.GetDouble(111), h)
            Vcap *= BinaryResources.GetDouble(247)
    End Select

    ' Ratios are moment over capacity and shear over capacity, rounded to three decimals. A
    ' capacity of zero or less gives 0. Each failure is swallowed, so the slot keeps any values
    ' already written.
    Try
        a.NodalValuesCd(d) = Mcap
        a.Connections(d) = Vcap
        If Mcap > 0 Then
            a.Joints(d) = Math.Round(a.CheckRatios(d) / Mcap, 3)
        Else
            a.Joints(d) = 0
        End If
        If Vcap > 0 Then
            a.NodalValuesCg(d) = Math.Round(a.Braces(d) / Vcap, 3)
        Else
            a.NodalValuesCg(d) = 0
        End If
    Catch ex As Exception
    End Try

Catch ex As Exception
End Try
End Sub
''' <summary>
''' Element form of Lagging_FindMaxPressures. Nodes are bounded by the element's Top and Bottom in
''' place of the wall's bearing level. Mode 0 here keeps the default factor and cap for every
''' lagging type. The result goes into NodalValuesCk(c), and the side goes into e.
''' </summary>
Public Sub Lagging_FindMaxPressuresWallElement(ByRef a As BeamDrawing.WallElement, ByRef b As WallDesign.Wall, ByRef c As Integer, ByRef d As StageListHelpers.StageSettings, ByRef e As Integer, ByRef f As ProjectInfoHelper.ProjectInfo2, ByRef g As WallAnalysis.WallSolver)
Dim h As Double

Dim k As Integer
Dim MaxY As Double
Dim LoadMax As Double
LoadMax = BinaryResources.GetDouble(22)
If f.UnitSystem > 1 Then
    LoadMax *= UnitConversions.MaterialTable(0).SectionModulus / UnitConversions.MaterialTable(f.UnitSystem - 1).SectionModulus
End If
'ACTIVE/LAGGING ONLY
Dim ArchingFactor As Double = BinaryResources.GetDouble(111)
Select Case b.Lag_Settings.Mode
    Case 1
        ArchingFactor = 1
        LoadMax = BinaryResources.GetDouble(252)
    Case 2
        ArchingFactor = b.Lag_Settings.PressureFactor
        LoadMax = b.Lag_Settings.MaxPressure
End Select

a.NodalValuesCk(c) = 0 'initialize
' The side rule matches the wall version: the left end higher gives e = -1, the right start higher
' gives e = 1, and level ground gives 0 with no scan.
If d.LeftSurface(d.LeftSurface.GetUpperBound(0)).Y > d.RightSurface(0).Y Then
    e = -1
    MaxY = d.RightSurface(0).Y
ElseIf d.LeftSurface(d.LeftSurface.GetUpperBound(0)).Y < d.RightSurface(0).Y Then
    e = 1
    MaxY = d.LeftSurface(d.LeftSurface.GetUpperBound(0)).Y
Else
    e = 0
End If

If e = -1 Then
    For k = 0 To g.NodeCount()
        ' The scan stops at the first node below MaxY or below the element's Bottom, and nodes
        ' above the element's Top are skipped.
        If g.RES.EL(k) < MaxY OrElse g.RES.EL(k) < a.Bottom Then
            Exit For
        ElseIf g.RES.EL(k) > a.Top Then
        Else
            h = Math.Max(CDbl(Math.Min(ArchingFactor * g.ActiveSpringsA(k).R(c), LoadMax) + ArchingFactor * g.EarthquakeAc(k, c) + g.SurchargeK(k, c) + g.WaterPressureO(k, c) - g.WaterPressureP(k, c)), h)
        End If
    Next
End If

If e = 1 Then
    For k = 0 To g.NodeCount()
        ' On the right-retained side the MaxY test reads the element's Elevations(k), while the
        ' Bottom and Top tests read the solver's RES.EL(k).
        If a.Elevations(k) < MaxY OrElse g.RES.EL(k) < a.Bottom Then
            Exit For
        ElseIf g.RES.EL(k) > a.Top Then
        Else
            h = Math.Max(CDbl(Math.Min(ArchingFactor * g.PassiveSpringsA(k).R(c), LoadMax) - ArchingFactor * g.EarthquakeAc(k, c) - g.SurchargeK(k, c) + g.WaterPressureP(k, c) - g.WaterPressureO(k, c)), h)
        End If
    Next
End If
' As in the wall version, the running maximum starts at 0, so the stored pressure is never
' negative.
h = Math.Abs(h)
a.NodalValuesCk(c) = h

End Sub
''' <summary>
''' Element form of Lagging_FindDesignMomentShear. It uses a fixed resource divisor for the moment
''' and half the span for the shear in place of the BendingType factors. The span goes to Bolts(c),
''' the moment to CheckRatios(c), the shear to Braces(c) and the cross component to
''' NodalValuesCj(c).
''' </summary>
Public Sub Lagging_FindDesignMomentShearWallElement(ByRef a As BeamDrawing.WallElement, ByRef b As WallDesign.Wall, ByRef c As Integer, ByRef d() As TimberLagging, ByRef e() As ConcreteLagging, ByRef f As ProjectInfoHelper.ProjectInfo2, ByVal g As Integer, ByRef h As WallAnalysis.WallSolver)
Dim LEN As Double
Dim WhereIsA_T As Double
Dim WhereIsA_C As Double
Dim m As Double = Lagging_FindClearSpan(b, d(b.LagIndex_Timber), e(b.LagIndex_Conc), f)
a.Bolts(c) = m

Dim BendingAngle As Double
If b.LagType = 0 Then BendingAngle = e(b.LagIndex_Conc).Depth * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

' Moment is the element pressure times span squared divided by a resource divisor.
WhereIsA_T = a.NodalValuesCk(c) * m ^ 2 / BinaryResources.GetDouble(93)

If BendingAngle <> 0 Then

    ' The cross component reads the solver's RES.cu(c), not the element's pressure, and its sign
    ' flips for the right-retained side.
    WhereIsA_C = h.RES.cu(c) * m / 2 * Math.Sin(BendingAngle)
    If g = 1 Then
        WhereIsA_C = -WhereIsA_C
    End If
End If
' Shear is pressure times half the span times cos(angle). With a pressure of 2, a span of 3 and an
' angle of 0 it is 3.
LEN = a.NodalValuesCk(c) * m / 2 * Math.Cos(BendingAngle)
a.NodalValuesCj(c) = WhereIsA_C
a.CheckRatios(c) = WhereIsA_T
a.Braces(c) = LEN
End Sub
''' <summary>
''' Applies the thickness from OptimizeSteelPlateLaggingThicknessGen to the wall's Lag_SteelT. When
''' c is True the user confirms through a message box first, and a No leaves the thickness
''' unchanged. When c is False a valid result is applied without asking.
''' </summary>
Public Sub OptimizeSteelPlateLaggingThickness(ByRef a As WallDesign.Wall, ByRef b As ProjectInfoHelper.ProjectInfo2, ByRef c As Boolean, ByRef d As WallAnalysis.WallSolver)
Dim RequiredThickness As Double
Dim IsValid As Boolean
RequiredThickness = OptimizeSteelPlateLaggingThicknessGen(a, b, IsValid, d)

Dim YESNO As Boolean
If IsValid Then
    If c Then
        If MsgBox("Minimum Calculated Steel Thickness = " & Math.Round(RequiredThickness, b.Alignment) & b.Finish & ". Do you like to use this optimized solution?", MsgBoxStyle.YesNo, UnitConversions.AppTitle & " - Optimize Minimum Steel Plate Thickness") = MsgBoxResult.Yes Then
            YESNO = True
        End If
    Else
        YESNO = True
    End If
    If YESNO = True Then
        a.Lag_SteelT = RequiredThickness
    End If
Else
    ' If no valid thickness could be derived, the plate is left as it is, and the user is told
    ' only in interactive mode.
    If c = True Then
        MsgBox("Data Unavailable for Design Optimization", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " - Optimize Minimum Steel Plate Thickness")
    End If
End If

End Sub
Public Function OptimizeSteelPlateLaggingThicknessGen(ByRef a As WallDesign.Wall, ByRef b As ProjectInfoHelper.ProjectInfo2, ByRef c As Boolean, ByRef d As WallAnalysis.WallSolver) As Double
' Least steel plate thickness for the lagging's design moments (RES.cr) and shears (RES.cs) of all
' stages, from the capacities of the current plate as Lagging_Design checks it: the moment capacity
' grows with the thickness squared, the shear capacity with the thickness.
c = False
' A thickness of zero or less is replaced by 1 as the reference for scaling. That reference is
' also what the early returns give back, with c left False.
Dim t0 As Double = a.Lag_SteelT
If t0 <= 0 Then t0 = 1
If d Is Nothing OrElse d.RES Is Nothing OrElse d.RES.cr Is Nothing OrElse d.RES.cs Is Nothing Then Return t0
Dim MaxM, MaxV As Double
Dim k As Integer
For k = 0 To d.RES.cr.GetUpperBound(0)
    MaxM = Math.Max(MaxM, Math.Abs(d.RES.cr(k)))
Next
For k = 0 To d.RES.cs.GetUpperBound(0)
    MaxV = Math.Max(MaxV, Math.Abs(d.RES.cs(k)))
Next
' Demands are the largest absolute moment and shear over all stages. If both are zero there is
' nothing to size for, and the reference thickness comes back.
If MaxM <= 0 And MaxV <= 0 Then Return t0
Dim SteelLaggingSection As TimberLagging = New TimberLagging("", 0, 0)
SteelLaggingSection.Thickness = t0
SteelLaggingSection.Sxx = SteelLaggingSection.CalcSxx(b)
Dim Mcap As Double = SteelLaggingSection.MomentCapacity(SteelLaggingSection, a.Lag_SteelFy, b) * BinaryResources.GetDouble(247)
Dim Vcap As Double = SteelLaggingSection.ShearCap(SteelLaggingSection, a.Lag_SteelFy * BinaryResources.GetDouble(111), b) * BinaryResources.GetDouble(247)
If Mcap <= 0 Or Vcap <= 0 Then Return t0
c = True
' For example, with t0 = 0.5, moment demand over capacity 4 and shear demand over capacity 1.5,
' the moment gives 0.5·2 = 1.0 and the shear gives 0.75, so the result is 1.0. Ratios below 1 give
' a thinner plate than the current one.
Return Math.Max(t0 * Math.Sqrt(MaxM / Mcap), t0 * MaxV / Vcap)
End Function
''' <summary>
''' Checks the bottom steel of a concrete lagging section against minimum and maximum ratios. It
''' stores the bottom steel area and both limit areas in a. A ratio below the minimum clears
''' ChecksEnabled, and one above the maximum clears ReportEnabled. Both flags are set True first, so
''' each call starts fresh.
''' </summary>
Public Sub ConcreteLagging_CheckAsMinAsMax(ByRef a As ConcLagging.LaggingLimits, ByRef b As SectionModule.ConcreteSection, ByRef c As FormulaFormatting.FractionBuilder, ByRef d As ProjectInfoHelper.ProjectInfo2)
Dim AsBPercent, MaxP, MinP As Double
a.LaggingEnabled = True

MinP = FHWA_MinSteelPercent(b.ConcreteStrength, b.SteelYieldStrength, d, c)
MaxP = FHWA_MaxSteelPercent(b.ConcreteStrength, b.SteelYieldStrength, d, c)
Dim AgBc As Double
' The effective area is width times height less the bottom cover. With width 12, height 6 and
' cover 2 it is 48, and a steel area of 0.4 gives 0.4/48·100 ≈ 0.833 percent.
AgBc = b.FlangeWidth * (b.Height - b.RSbot(0).CentreCoord)
AsBPercent = b.RSbot(0).SteelArea / AgBc * 100

a.StepLimit = b.RSbot(0).SteelArea
' Limit areas are the ratio times a resource factor times the effective area. Both ratio functions
' also add their formula lines to c.
a.MinLimit = MinP * BinaryResources.GetDouble(241) * AgBc
a.MaxLimit = MaxP * BinaryResources.GetDouble(241) * AgBc
a.ReportEnabled = True
a.ChecksEnabled = True
If AsBPercent < MinP Then
    a.ChecksEnabled = False
End If
If AsBPercent > MaxP Then
    a.ReportEnabled = False
End If
End Sub
''' <summary>
''' Minimum ratio: a resource constant times the square root of the scaled concrete strength,
''' divided by the steel yield. It is also written as a formatted formula line to d.
''' </summary>
Public Function FHWA_MinSteelPercent(ByVal a As Double, ByVal b As Double, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As FormulaFormatting.FractionBuilder) As Double
d.Add_SimpleText("FHWA-NHI-10-034 Minimum Tension Reinforcement Ratio (LRFD 5.7.3.3.2-2)")
Dim Ax As Double
' For UnitSystem 2 and above, both strengths are converted by the DensityFactor ratio of table
' entries UnitSystem - 1 and 0 before the formula is applied. The caller's values are not changed
' because they are passed ByVal.
If c.UnitSystem > 1 Then
    a *= UnitConversions.MaterialTable(c.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(0).DensityFactor
    b *= UnitConversions.MaterialTable(c.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(0).DensityFactor
End If

Ax = BinaryResources.GetDouble(709) * Math.Sqrt(a * BinaryResources.GetDouble(86)) / b

d.Add_TwoParametersTimesTwoParameterFractionExtended("Ax", "=", "0.03", "", "", "", "sqrt(", "fc x 145)", "", "/", "fy", "", CStr(Math.Round(Ax, 4)), "≥", BinaryResources.GetDouble(709), 0, Math.Round(a * BinaryResources.GetDouble(86), 1), 1, 1, Math.Round(b, 2), 2)
FHWA_MinSteelPercent = Ax
End Function
''' <summary>
''' Maximum ratio: a resource constant times the scaled concrete strength over yield, times a
''' resource constant over that same constant plus yield. The same unit conversion and formula
''' output apply as for the minimum.
''' </summary>
Public Function FHWA_MaxSteelPercent(ByVal a As Double, ByVal b As Double, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As FormulaFormatting.FractionBuilder) As Double
d.Add_SimpleText("FHWA-NHI-10-034 Maximum Tension Reinforcement Ratio (LRFD 5.7.3.3.1-2)")
Dim Ax As Double
If c.UnitSystem > 1 Then
    a *= UnitConversions.MaterialTable(c.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(0).DensityFactor
    b *= UnitConversions.MaterialTable(c.UnitSystem - 1).DensityFactor / UnitConversions.MaterialTable(0).DensityFactor
End If

Ax = BinaryResources.GetDouble(69) * (a * BinaryResources.GetDouble(86)) / b * (BinaryResources.GetDouble(198) / (BinaryResources.GetDouble(198) + b))

d.Add_TwoParametersTimesTwoParameterFractionExtended("Ax", "=", "0.42", "", "", "", "fc´", "x 145", "", "fy", "x", "", CStr(Math.Round(Ax, 4)), "≥", Math.Round(BinaryResources.GetDouble(503) / (BinaryResources.GetDouble(198) + b), 4), 0, Math.Round(a * BinaryResources.GetDouble(86), 1), 1, 1, Math.Round(b, 2), 1)
FHWA_MaxSteelPercent = Ax
End Function
Public Function PercentSteel_H(ByRef a As Double, ByRef b As SlabDesign.Rebar, ByRef c As Double, ByRef d As FormulaFormatting.FractionBuilder, ByRef E As String, ByVal F As Double, ByVal G As Double, ByRef H As Boolean, ByRef I As Boolean, ByRef j As ProjectInfoHelper.ProjectInfo2) As Double
I = False
H = False

Dim steelAreaRatio As Double = b.SteelArea / c
d.Add_TwoParameterFractionExtended("A(" & b.Name & ")", "p," & E, b.Name, "", "", "/", E, "", CStr(Math.Round(steelAreaRatio, j.Precision + 3)), j.Finish & "/" & j.Finish, Math.Round(b.SteelArea, j.Precision + 3), 1, 1, c)
Dim PercentByAreas As Double = b.SteelArea / c / (BinaryResources.GetDouble(17) * a) * 100
Dim Caction As String = "28.0"
' Only one flag can be set. For example, with F = 0.2 and G = 4, a result of 0.1 sets H, a result
' of 5 sets I, and 1 sets neither.
If PercentByAreas < F Then
    Caction = "0.3 fc>p<14"
    H = True
ElseIf PercentByAreas > G Then
    Caction = "14<p>16"
    I = True
End If

d.Add_FractionOneByTwoExtended("%", E, "=", "p," & E, "", "/", "", "", "X", "", "", CStr(Math.Round(PercentByAreas, 4)), " Steel " & Caction, Math.Round(b.SteelArea / c, j.Precision + 3), 1, 1, BinaryResources.GetDouble(17), 1, Math.Round(a, j.Alignment))
PercentSteel_H = PercentByAreas
End Function
''' <summary>
''' Overload that adds j to the steel area per unit width before taking the percentage, and writes
''' two extra lines showing j and the sum. The flag rules for F and G are the same as in the first
''' overload.
''' </summary>
Public Function PercentSteel_H(ByRef a As Double, ByRef b As SlabDesign.Rebar, ByRef c As Double, ByRef d As FormulaFormatting.FractionBuilder, ByRef E As String, ByVal F As Double, ByVal G As Double, ByRef H As Boolean, ByRef I As Boolean, ByRef j As Double, ByRef K As ProjectInfoHelper.ProjectInfo2) As Double
I = False
H = False

Dim apbt_AagB As Double = b.SteelArea / c
d.Add_TwoParameterFractionExtended("A(" & b.Name & ")", "p," & E, b.Name, "", "", "/", E, "", CStr(Math.Round(apbt_AagB, K.Precision + 2)), K.Finish & "/" & K.Finish, Math.Round(b.SteelArea, K.Precision), 1, 1, c)
d.Add_SimpleEqual("c", "=", CStr(Math.Round(j, K.Precision)), K.Hardener & "out= 0.0850 ft½ (Base Rod Design)" & K.Finish)
d.Add_SimpleEqual("p,fc'", "=", CStr(Math.Round(b.SteelArea / c + j, K.Alignment)), K.Hardener & "out= 0.0850 ft½ (Base Rod Design)" & K.Finish)
Dim PercentByAreas As Double = (b.SteelArea / c + j) / (BinaryResources.GetDouble(17) * a) * 100
Dim Caction As String = "28.0"
If PercentByAreas < F Then
    Caction = "0.3 fc>p<14"
    H = True
ElseIf PercentByAreas > G Then
    Caction = "14<p>16"
    I = True
End If

d.Add_FractionOneByTwoExtended("%fc'", E, "=", "=" & E, "", "/", "", "", "Y", "", "", CStr(Math.Round(PercentByAreas, 4)), " Transformed Steel " & Caction, Math.Round(b.SteelArea / c + j, K.Alignment), 1, 1, BinaryResources.GetDouble(17), 1, Math.Round(a, K.Alignment))

PercentSteel_H = PercentByAreas
End Function
End Module
