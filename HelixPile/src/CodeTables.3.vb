Partial Module CodeTables
    ' Unit conversion factors of the helical pile tables below (1 in = 1/12 ft, 1 cm = 1/30.48 ft, 1 ksi = 6.894757 MPa).
    Public Const in2ft As Double = 1 / 12
    Public Const ft2in As Double = 12
    Public Const mm2ft As Double = 1 / 304.8
    ''' <summary>
    ''' The ^ operator binds tighter than /, so these three factors are 1/(30.48^n). That makes 1
    ''' cm² about 0.001076 ft² and 1 cm³ about 3.53e-5 ft³.
    ''' </summary>
    Public Const cm2ft2 As Double = 1 / 30.48 ^ 2
    Public Const cm2ft3 As Double = 1 / 30.48 ^ 3
    Public Const cm2ft4 As Double = 1 / 30.48 ^ 4
    Public Const ksi2Mpa As Double = 6.894757
    Public Const rad2deg2nd As Double = 180 / Math.PI ' torsional stiffness per degree to per radian
    Public Const SF As Double = 2 ' safety factor between the tables' allowable and ultimate plate capacities

    ''' <summary>
    ''' Determines the color for the support stress forces
    ''' </summary>
    Public Function SupportStressColor(ByRef SI As SoilReinforcement.Support, ByRef i As Int32, ByRef [Type] As Int32, ByRef Force As Int32) As Color
        ' Type picks one of three result families, and Force picks within it: 0 reads the
        ' per-index array at i, 1 reads one support-wide value and 2 reads a force factor. Any
        ' other Type or Force leaves F at 0, which is then colored like a zero result. If a read
        ' fails, for example with i outside the array, the empty Catch falls through and the
        ' function returns the default Color.
        Try
            Dim F As Double
            Select Case [Type]
                Case 0
                    Select Case Force
                        Case 0
                            F = SI.StressCheck(i)
                        Case 1
                            F = SI.StressCheckMax
                        Case 2
                            F = SI.ForceFactorA
                    End Select
                Case 1
                    Select Case Force
                        Case 0
                            F = SI.UtilizationStr(i)
                        Case 1
                            F = SI.LoadFactor
                        Case 2
                            F = SI.ForceFactorB
                    End Select
                Case 2
                    Select Case Force
                        Case 0
                            F = SI.SubgradeReactions(i)
                        Case 1
                            F = SI.StressLimitB
                        Case 2
                            F = SI.ForceFactorC
                    End Select
            End Select
            Return UnitConversions.interpolatedColor(F)
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Replaces PI with a new pile. It is centred between the section's left and right limits,
    ''' topped at stage 0's first boundary, given one section covering its free plus fixed length,
    ''' and marked active in each stage. A.Stages must hold at least one stage with at least one
    ''' boundary.
    ''' </summary>
    Public Sub CreateDefaultHelicalPile(ByRef PI As Helical_Pile, ByRef A As SummaryTableBuilder.DesignSection)
        PI = New Helical_Pile
        PI.X = (A.ProjectInfo.Right + A.ProjectInfo.Left) / 2
        PI.Z = A.Stages(0).Boundaries(0).Y
        PI.Type = 0
        PI.Index = 0
        ' The angle is 0.17 of a full turn, 0.17 × 2π ≈ 1.068.
        PI.Angle = 0.17 * (2 * Math.PI)
        PI.kUnbraced = 9
        ' For unit system 1, Lfree = 0.8 × 120 / 12 = 8 and Lfix is read from a resource. The
        ' other branch gives Lfix = 0.6 × 120 / 12 = 6 and Lfree = 18 / 12 = 1.5.
        If A.ProjectInfo.UnitSystem = 1 Then
            PI.Lfree = 0.8 * 120 * in2ft
            PI.Lfix = BinaryResources.GetDouble(85)
        Else
            PI.Lfix = 0.6 * 120 * in2ft
            PI.Lfree = 18 * in2ft
        End If
        ' The single section spans Lfree + Lfix, so it can only be added after both lengths are
        ' set.
        PI.Li.Add(New HelixPile.Lsection(PI.Lfree + PI.Lfix, 0))

        ' The stage count minus one is passed as an upper bound. The loop then marks every slot up
        ' to IsActive's upper bound as active.
        PI.Redim_Support_Nstages(A.Stages.Count - 1)
        For i = 0 To PI.IsActive.GetUpperBound(0)
            PI.IsActive(i) = True
        Next
    End Sub
    ''' <summary>
    ''' Appends four catalogue anchors after any entries already in A. Lengths are entered in feet
    ''' and stresses in MPa. The method then derives capacities and common defaults for the new
    ''' entries, and converts only those entries when ImportUnitSystem is not 1.
    ''' </summary>
    Public Sub ImportPeltaNia_HelicalAnchors(ByRef A() As MOD_Helical.Helical_Anchor, ByVal ImportUnitSystem As Int32)
        Dim i As Int32
        Dim InitialValue As Int32 = -1
        If A Is Nothing Then
            InitialValue = -1
        Else
            InitialValue = A.GetUpperBound(0)
        End If
        ' i is the first new slot: 0 when A is Nothing, otherwise one past the last existing
        ' entry. InitialValue keeps that boundary for the two loops at the end.
        i = InitialValue + 1
        ' Each anchor grows the array by one slot, and ReDim Preserve keeps the earlier entries.
        ReDim Preserve A(i)
        A(i) = New MOD_Helical.Helical_Anchor
        A(i).Name = "RJ-PSTA-300 (with 36"" pile)"
        A(i).MAN = "PELTANIA"
        A(i).WEB = "peltania.example"
        A(i).TEL = "1-800-555-0100"
        A(i).Dp = 12 * in2ft
        A(i).Tp = 0.75 * in2ft
        ' Inch figures become feet through in2ft and its powers. For example, 4.372 in² × 1/144 ≈
        ' 0.03036 ft².
        A(i).A = 4.372 * in2ft ^ 2
        ' Fy = 80 × 6.894757 ≈ 551.6 MPa. Fu multiplies 100 ksi by 1.33, giving ≈ 917.0 MPa.
        A(i).Fy = 80 * ksi2Mpa
        A(i).Fu = 100 * ksi2Mpa * 1.33
        A(i).I = 78.9 * in2ft ^ 4
        A(i).Sxx = 13.1 * in2ft ^ 3
        A(i).Zxx = 19.3 * in2ft ^ 3
        A(i).r = BinaryResources.GetDouble(4073)
        A(i).J = 157.8 * in2ft ^ 4
        ' Torque figures are multiplied by ft2in³ = 1728.
        A(i).Ty = 262000 * ft2in ^ 3
        A(i).Tplastic = 27900 * ft2in ^ 3
        A(i).Qshaft = BinaryResources.GetDouble(4077)
        ReDim A(i).MyPlates(0)
        A(i).MyPlates(0) = New MOD_Helical.Helical_Plate
        A(i).UseDifferentPlates = False
        A(i).MyPlates(0).Dh = BinaryResources.GetDouble(95)
        A(i).MyPlates(0).Th = 130 * in2ft
        A(i).MyPlates(0).AhelixEffective = BinaryResources.GetDouble(4073)
        ' Qs doubles the table value through SF, so 2.8 becomes 5.6.
        A(i).MyPlates(0).Qs = 2.8 * SF
        A(i).MyPlates(0).QsAll = BinaryResources.GetDouble(4077)
        ' The spacing is 18 in (1.5 ft), scaled by Dh over the value at resource index 95, which
        ' is the same index Dh was just read from.
        A(i).MyPlates(0).S = 18 * in2ft * A(i).MyPlates(0).Dh / BinaryResources.GetDouble(95)
        A(i).kT = BinaryResources.GetDouble(85)
        A(i).TorqueRating = BinaryResources.GetDouble(15)

        i = i + 1
        ReDim Preserve A(i)
        A(i) = New MOD_Helical.Helical_Anchor
        A(i).Name = "RJ-SS 10 (with 10-inch pile)"
        A(i).MAN = "PELTANIA"
        A(i).WEB = "peltania.example"
        A(i).TEL = "1-800-555-0100"
        A(i).Dp = 2.375 * in2ft
        A(i).Tp = 0.203 * in2ft
        A(i).A = 1.309 * in2ft ^ 2
        A(i).Fy = 80 * ksi2Mpa
        A(i).Fu = 100 * ksi2Mpa * 1.33
        A(i).I = 0.975 * in2ft ^ 4
        A(i).Sxx = 0.822 * in2ft ^ 3
        A(i).Zxx = 1.08 * in2ft ^ 3
        A(i).r = 0.862 * in2ft
        A(i).J = 1.95 * in2ft ^ 4
        A(i).Ty = 15800 * ft2in ^ 3
        A(i).Tplastic = 867 * ft2in ^ 3
        A(i).Qshaft = BinaryResources.GetDouble(4077)
        ReDim A(i).MyPlates(0)
        A(i).MyPlates(0) = New MOD_Helical.Helical_Plate
        A(i).UseDifferentPlates = False
        A(i).MyPlates(0).Dh = BinaryResources.GetDouble(95)
        A(i).MyPlates(0).Th = BinaryResources.GetDouble(17)
        A(i).MyPlates(0).AhelixEffective = 95.8 * in2ft ^ 2
        A(i).MyPlates(0).Qs = 13.6 * SF
        A(i).MyPlates(0).QsAll = 13.6 * SF
        A(i).MyPlates(0).S = 18 * in2ft * A(i).MyPlates(0).Dh / BinaryResources.GetDouble(95)
        ' The torque factor is 26.7 × 57.296 / 12 ≈ 127.48.
        A(i).kT = 26.7 * rad2deg2nd / ft2in
        A(i).TorqueRating = BinaryResources.GetDouble(15)
        i = i + 1
        ReDim Preserve A(i)
        A(i) = New MOD_Helical.Helical_Anchor
        A(i).Name = "RJ-SS 150 (with 3.5-inch pile)"
        A(i).MAN = "PELTANIA"
        A(i).WEB = "peltania.example"
        A(i).TEL = "1-800-555-0100"
        ' This anchor's section is entered in metric figures, so it is converted with the mm and
        ' cm factors instead of inches.
        A(i).Dp = 12.4 * mm2ft
        A(i).Tp = 0.67 * mm2ft
        A(i).A = 24.1 * cm2ft2
        A(i).Fy = 80 * ksi2Mpa
        A(i).Fu = 100 * ksi2Mpa * 1.33
        A(i).I = 18.3 * cm2ft4
        A(i).Sxx = 24.5 * cm2ft3
        A(i).Zxx = 46.3 * cm2ft3
        A(i).r = 2.2 * mm2ft
        A(i).J = 40.8 * cm2ft4
        A(i).Ty = 901150 * cm2ft3
        A(i).Tplastic = 99700 * cm2ft3
        A(i).Qshaft = BinaryResources.GetDouble(4077)
        ReDim A(i).MyPlates(0)
        A(i).MyPlates(0) = New MOD_Helical.Helical_Plate
        A(i).UseDifferentPlates = False
        A(i).MyPlates(0).Dh = BinaryResources.GetDouble(95)
        A(i).MyPlates(0).Th = BinaryResources.GetDouble(17)
        A(i).MyPlates(0).AhelixEffective = 50.6 * in2ft ^ 2
        A(i).MyPlates(0).Qs = 19 * SF
        A(i).MyPlates(0).QsAll = 147 * SF
        A(i).MyPlates(0).S = 18 * in2ft * A(i).MyPlates(0).Dh / BinaryResources.GetDouble(95)
        A(i).kT = BinaryResources.GetDouble(93)
        A(i).TorqueRating = BinaryResources.GetDouble(95)
        i = i + 1
        ReDim Preserve A(i)
        A(i) = New MOD_Helical.Helical_Anchor
        ' The fourth anchor's name and most section values come from resources. Fy, Fu and the
        ' loop below still apply to it.
        A(i).Name = TextDecoder.Decode("", 61151)
        A(i).MAN = "PELTANIA"
        A(i).WEB = "peltania.example"
        A(i).TEL = "1-800-555-0100"
        A(i).Dp = BinaryResources.GetDouble(503)
        A(i).Tp = BinaryResources.GetDouble(4094)
        A(i).A = BinaryResources.GetDouble(4095)
        A(i).Fy = 80 * ksi2Mpa
        A(i).Fu = 100 * ksi2Mpa * 1.33
        A(i).I = BinaryResources.GetDouble(4096)
        A(i).Sxx = BinaryResources.GetDouble(4097)
        A(i).Zxx = BinaryResources.GetDouble(4098)
        A(i).r = BinaryResources.GetDouble(4099)
        A(i).J = BinaryResources.GetDouble(4100)
        A(i).Ty = BinaryResources.GetDouble(113)
        A(i).Tplastic = BinaryResources.GetDouble(4101)
        ReDim A(i).MyPlates(0)
        A(i).MyPlates(0) = New MOD_Helical.Helical_Plate
        A(i).UseDifferentPlates = False
        A(i).Qshaft = BinaryResources.GetDouble(4077)
        A(i).MyPlates(0).Dh = BinaryResources.GetDouble(95)
        A(i).MyPlates(0).Th = BinaryResources.GetDouble(17)
        A(i).MyPlates(0).AhelixEffective = BinaryResources.GetDouble(4102)
        A(i).MyPlates(0).Qs = BinaryResources.GetDouble(4103)
        A(i).MyPlates(0).QsAll = BinaryResources.GetDouble(4104)
        A(i).MyPlates(0).S = 18 * in2ft * A(i).MyPlates(0).Dh / BinaryResources.GetDouble(95)
        A(i).kT = BinaryResources.GetDouble(93)
        A(i).TorqueRating = BinaryResources.GetDouble(326)
        Dim j As Int32
        ' This loop runs over the appended anchors only. The Qshaft set above for each anchor is
        ' replaced here by A × Fy. For the first anchor that is 0.03036 × 551.6 ≈ 16.75, and QuT =
        ' 0.03036 × 917.0 ≈ 27.84. Each appended anchor ends with one helix and an 18-inch pitch.
        For j = InitialValue + 1 To i
            A(j).QuT = A(j).A * A(j).Fu
            A(j).Qshaft = A(j).A * A(j).Fy
            A(j).Nhelix = 1
            A(j).MyPlates(0).Pitch = 18 * in2ft
            A(j).InitialOffset = BinaryResources.GetDouble(17)
            A(j).E = 70 * ksi2Mpa
        Next
        ' Unit system 1 keeps the entered values. Otherwise a converter from MaterialTable(0) to
        ' MaterialTable(ImportUnitSystem - 1) is applied without rounding, again to the appended
        ' entries only.
        If ImportUnitSystem = 1 Then Return
        Dim UC As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(ImportUnitSystem - 1))
        For j = InitialValue + 1 To i
            A(j).ModifyUnits(UC, False)
        Next
    End Sub
    ' Appends the Magnum catalogue anchors, read from the manufacturer's section files in the
    ' program's Helicals\Magnum folder (as the helical form opens a manufacturer's section), and
    ' converts them from the catalogue's US units as ImportPeltaNia_HelicalAnchors does.
    Public Sub Import_Magnum(ByRef A() As MOD_Helical.Helical_Anchor, ByVal ImportUnitSystem As Int32)
        Dim folder As String = UnitConversions.ProjectFolder & "\Helicals\Magnum"
        ' Without the folder nothing is appended, and A is left as it was.
        If Not IO.Directory.Exists(folder) Then Return
        Dim InitialValue As Int32 = -1
        If A IsNot Nothing Then InitialValue = A.GetUpperBound(0)
        Dim i As Int32 = InitialValue
        ' Only files whose OpenFromXML returns True are appended. Failed files leave no empty slot
        ' in A.
        For Each fileName As String In IO.Directory.GetFiles(folder, "*.xml")
            Dim anchor As New MOD_Helical.Helical_Anchor
            If anchor.OpenFromXML(fileName) Then
                i += 1
                ReDim Preserve A(i)
                A(i) = anchor
            End If
        Next
        ' When no file was appended, i still equals InitialValue, so there is nothing to convert.
        If ImportUnitSystem = 1 Or i = InitialValue Then Return
        Dim UC As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(ImportUnitSystem - 1))
        For j As Int32 = InitialValue + 1 To i
            A(j).ModifyUnits(UC, False)
        Next
    End Sub
    ''' <summary>
    ''' Discards the current list and rebuilds it from ImportPeltaNia_HelicalAnchors alone, in the
    ''' unit system from GeneralInfo.
    ''' </summary>
    Public Sub SetOnlyPeltania(ByRef a() As MOD_Helical.Helical_Anchor)
        Dim UnitSystem As Int32 = CountryLookup.GeneralInfo.UnitSystem
        a = Nothing
        ImportPeltaNia_HelicalAnchors(a, UnitSystem)
    End Sub
    ''' <summary>
    ''' Works like SetOnlyPeltania but fills the list through Import_Magnum. With no folder or no
    ''' readable file, a ends as Nothing.
    ''' </summary>
    Public Sub SetOnlyMagnum(ByRef a() As MOD_Helical.Helical_Anchor)
        Dim UnitSystem As Int32 = CountryLookup.GeneralInfo.UnitSystem
        a = Nothing
        Import_Magnum(a, UnitSystem)
    End Sub
    ''' <summary>
    ''' Clamps every design section's pile index into the range from 0 to the upper bound of the
    ''' global anchor list. With an upper bound of 4, index 7 becomes 4 and -2 becomes 0. For a
    ''' zero-length list the bound is -1, so Min gives -1 and Max then lifts it to 0.
    ''' </summary>
    Public Sub CheckAllHelicalPileIndexes(ByRef A() As SummaryTableBuilder.DesignSection)
        Dim iHmax As Int32 = CountryLookup.HelicalAnchors.GetUpperBound(0)
        Dim i As Int32
        For i = 0 To A.GetUpperBound(0)
            For j As Int32 = 0 To A(i).Anchors3.Count - 1
                A(i).Anchors3(j).MyPile.Index = Math.Min(iHmax, A(i).Anchors3(j).MyPile.Index)
                A(i).Anchors3(j).MyPile.Index = Math.Max(A(i).Anchors3(j).MyPile.Index, 0)
            Next
        Next

    End Sub
    ''' <summary>
    ''' Maps a pile type code to a decoded label. Codes -1 to 6 have their own entries except 0,
    ''' which falls to the Case Else label along with any other value.
    ''' </summary>
    Public Function GetPileTypeDescription(ByRef PileType As Int32) As String
        Select Case PileType
            Case -1
                Return TextDecoder.Decode("", 58599)
            Case 3
                Return TextDecoder.Decode("", 62557)
            Case 5
                Return TextDecoder.Decode("", 62258)
            Case 1
                Return TextDecoder.Decode("", 57787)
            Case 2
                Return TextDecoder.Decode("", 57470)
            Case 4
                Return TextDecoder.Decode("", 61279)
            Case 6
                Return TextDecoder.Decode("", 58715)
            Case Else
                Return TextDecoder.Decode("", 63657)
        End Select
    End Function
    ''' <summary>
    ''' The input is lowercased before matching, so it only matches labels that decode to lowercase
    ''' text. Some codes come from integer resources. One label returns -1, and text matching no
    ''' label returns 0.
    ''' </summary>
    Public Function EncodeInstallationMethod(ByVal Method As String) As Int32
        Select Case Method.ToLower()
            Case TextDecoder.Decode("", 58389)
                Return 1
            Case TextDecoder.Decode("", 57983)
                Return 3
            Case TextDecoder.Decode("", 61706)
                Return BinaryResources.GetInt(2)
            Case TextDecoder.Decode("", 62897)
                Return BinaryResources.GetInt(16)
            Case TextDecoder.Decode("", 59118)
                Return BinaryResources.GetInt(15)
            Case TextDecoder.Decode("", 58238)
                Return BinaryResources.GetInt(17)
            Case TextDecoder.Decode("", 62842)
                Return -1
            Case Else
                Return 0
        End Select
    End Function

End Module
