Partial Module SteelBeamXml

    ''' <summary>
    ''' Tries a range of pipe sizes, builds a trial section for each diameter and wall-thickness
    ''' pair, and checks them all in one call to cx.Analyze_SteelBeamsMultiple. It then picks one of
    ''' the passing candidates. When FixedDiameter is True, only the thickness varies and the
    ''' diameter comes from PipeSection.D. On success PipeSection and CheckData are replaced by the
    ''' chosen design and its check results. If no candidate passes, both are left as they were and
    ''' the failure value in Z1 is returned.
    ''' </summary>
    Public Function Optimize_Steel_Pipe(ByRef PipeSection As SteelBeamSection, ByRef Loads As BeamLoadFunctions.BeamLoad, ByRef CheckData As BeamCheckData, ByRef Label As String, ByRef Code As SteelCodes.SteelCode,
                                        ByVal FixedDiameter As Boolean, ByVal Reserved As Boolean, ByVal EndDiameter As Double, ByVal StartDiameter As Double, ByVal DiameterStep As Double, ByVal StartThickness As Double, ByVal EndThickness As Double, ByVal ThicknessStep As Double, ByRef UnitType As Integer, ByRef Project As ProjectInfoHelper.ProjectInfo2, ByRef LoadCase As Integer, ByRef LoadFactor As Double, ByRef OptionIndex As Integer, ByRef Caption As String, ByRef Materials() As MaterialRoutines.Material, Optional ByVal MaxSlenderness As Double = -1, Optional ByVal AutoSelect As Boolean = False) As Boolean

        Dim cx As New SteelDesignChecks.BeamChecker


        Dim one As Integer
        Dim SectionNames() As String
        Dim Y4() As Double
        Dim Y4a() As Double
        Dim W1() As Double
        Dim Y4b() As Double
        Dim Status() As Boolean
        Dim XX() As BeamLoadFunctions.BeamLoad


        Dim BestItem As Integer

        Dim SelectedName As String

        ' Z1 holds the failure return until a section is committed at the end.
        Dim Z1 As Boolean = BinaryResources.GetInt(1) <> 0

        Dim SectionWeight As Double
        ' SectionWeight turns area into weight (W = A * SectionWeight). For unit types at or past
        ' the GetInt(3) threshold, it is rebuilt from Project.Scale and the weight ratio of two
        ' MaterialTable entries.
        SectionWeight = BinaryResources.GetDouble(1633)

        Dim convert1 As UnitConversions.UnitConversion


        If UnitType >= BinaryResources.GetInt(3) Then
            SectionWeight = BinaryResources.GetDouble(1634)

            SectionWeight /= BinaryResources.GetDouble(665)
            SectionWeight /= Project.Scale ^ BinaryResources.GetDouble(11)
            SectionWeight *= BinaryResources.GetDouble(1635) * UnitConversions.MaterialTable(BinaryResources.GetInt(0)).Weight / UnitConversions.MaterialTable(Project.UnitSystem - BinaryResources.GetInt(0)).Weight
        End If


        'convert the unit data between the current unit and the required unit system
        If UnitType >= BinaryResources.GetInt(3) Then
            ' convert1 is assigned only here. The step scaling below uses it only for unit types
            ' strictly above the same threshold, so it is always set when read.
            convert1 = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(BinaryResources.GetInt(1)), UnitConversions.MaterialTable(UnitType - BinaryResources.GetInt(0)))
        End If


        'This count keeps track of the number of sections
        'meant to be optimized in the analysis process
        Dim multiple As Integer
        ' multiple counts candidates starting from -1. After the counting pass it is the upper
        ' bound used to size every candidate array.
        multiple = -1
        ' A ThicknessStep equal to GetDouble(8) is replaced by a default step for the unit type.
        ' For the larger unit types that default is scaled by convert1.Dx.
        If ThicknessStep = BinaryResources.GetDouble(8) Then
            If UnitType = BinaryResources.GetInt(0) Then
                ThicknessStep = BinaryResources.GetDouble(467)
            Else
                ThicknessStep = BinaryResources.GetDouble(1)
                If UnitType > BinaryResources.GetInt(3) Then
                    ThicknessStep *= convert1.Dx
                End If
            End If

        End If


        'Arrays to hold Designs that will possibly be redesigned
        Dim XDesign() As SteelBeamSection
        Dim XLocation() As BeamCheckData
        Dim HT() As Integer
        Dim Hw() As Integer
        Dim Cost() As String

        Dim test1 As Boolean

        Dim ioa() As String

        Dim SectionNumber1() As Boolean
        Dim XS() As FormulaFormatting.FractionBuilder
        Dim Bn As Double
        Dim passCount As Integer
        Dim Der() As Integer

        Dim constraintArea() As Double
        Dim sectionCostAsString() As String
        Dim PipeOD As Double


        Dim QS As Double

        ' The first pass only counts candidates. With a slenderness limit above GetDouble(8), a
        ' pair counts when max(Lx*Kx, Ly*Ky) / (r * Project.Span) is below MaxSlenderness, where r
        ' = sqrt(PipeI / PipeA). Example: KL = 3, r = 0.05 and Span = 1 give a ratio of 60.
        If FixedDiameter = False Then
            For PipeOD = StartDiameter To EndDiameter Step DiameterStep

                For QS = StartThickness To EndThickness Step ThicknessStep
                    If MaxSlenderness <= BinaryResources.GetDouble(8) Then
                        multiple += BinaryResources.GetInt(0)
                    Else
                        If Math.Max(CheckData.Lx * CheckData.Kx, CheckData.Ly * CheckData.Ky) / _
                        (Math.Sqrt(StrutFunctions.PipeI(PipeOD, QS, BinaryResources.GetInt(21)) / _
                        StrutFunctions.PipeA(PipeOD, QS, BinaryResources.GetInt(21))) * Project.Span) < MaxSlenderness Then _
                        multiple += BinaryResources.GetInt(0)
                    End If

                Next QS
            Next PipeOD
        Else
            ' With a fixed diameter, every thickness in the range is counted.
            For QS = StartThickness To EndThickness Step ThicknessStep

                multiple += BinaryResources.GetInt(0)

            Next QS
        End If

        ' Every candidate array is sized to the counted bound. ReDim Preserve on an array that was
        ' never allocated simply allocates it.
        ReDim XDesign(multiple)
        ReDim XLocation(multiple)
        ReDim HT(multiple)
        ReDim Hw(multiple)
        ReDim Cost(multiple)

        ReDim Preserve SectionNames(multiple)
        ReDim Preserve Y4(multiple)
        ReDim Preserve Y4a(multiple)
        ReDim Preserve Y4b(multiple)
        ReDim Preserve Status(multiple)
        ReDim Preserve W1(multiple)
        ReDim Preserve XX(multiple)


        test1 = BinaryResources.GetInt(0) <> 0

        ' The second pass repeats the same loops and fills slot multiple for each accepted pair.
        ' Its accept test must accept no more pairs than the counting pass did, or multiple runs
        ' past the arrays.
        If FixedDiameter = False Then

            multiple = -1

            For PipeOD = StartDiameter To EndDiameter Step DiameterStep

                For QS = StartThickness To EndThickness Step ThicknessStep

                    ' test1 is reset for each pair and changes only when the slenderness ratio
                    ' exceeds MaxSlenderness.
                    test1 = BinaryResources.GetInt(0) <> 0

                    If MaxSlenderness > BinaryResources.GetDouble(8) Then
                        If Math.Max(CheckData.Lx * CheckData.Kx, CheckData.Ly * CheckData.Ky) / _
                        (Math.Sqrt(StrutFunctions.PipeI(PipeOD, QS, BinaryResources.GetInt(21)) / _
                        StrutFunctions.PipeA(PipeOD, QS, BinaryResources.GetInt(21))) * Project.Span) > MaxSlenderness Then _
                        test1 = BinaryResources.GetInt(1) <> 0
                    End If
                    If test1 Then

                        multiple += BinaryResources.GetInt(0)
                        HT(multiple) = LoadCase

                        Hw(multiple) = multiple
                        Cost(multiple) = CStr(multiple + BinaryResources.GetInt(0))


                        ' A pipe is symmetric, so the y-axis properties copy the x-axis ones and
                        ' rT equals rX. Only A, J, I, S and Z come from StrutFunctions.
                        XDesign(multiple).Type = BinaryResources.GetInt(0)

                        XDesign(multiple).tP = QS
                        XDesign(multiple).D = PipeOD

                        XDesign(multiple).Sxx = _
                        StrutFunctions.PipeSxx(PipeOD, QS, Project.Decimals)
                        XDesign(multiple).Syy = _
                        XDesign(multiple).Sxx
                        XDesign(multiple).Zxx = _
                        StrutFunctions.PipeZ(PipeOD, QS, Project.Decimals)
                        XDesign(multiple).Zyy = _
                        XDesign(multiple).Zxx
                        XDesign(multiple).A = _
                        StrutFunctions.PipeA(PipeOD, QS, Project.Precision)

                        XDesign(multiple).J = _
                        StrutFunctions.PipeJ(PipeOD, QS, Project.Rounding)
                        XDesign(multiple).Ixx = _
                        StrutFunctions.PipeI(PipeOD, QS, Project.Rounding)
                        XDesign(multiple).Iyy = _
                        XDesign(multiple).Ixx
                        XDesign(multiple).rX = _
                        Math.Sqrt(XDesign(multiple).Ixx / _
                        XDesign(multiple).A)
                        XDesign(multiple).rY = _
                        XDesign(multiple).rX
                        XDesign(multiple).rT = _
                        XDesign(multiple).rX

                        ' W is the value used later to rank passing candidates.
                        XDesign(multiple).W = XDesign(multiple).A * SectionWeight
                        ' XX, XDesign and XLocation are parallel arrays: slot multiple in each
                        ' describes the same candidate for Analyze_SteelBeamsMultiple.
                        XX(multiple).MomentX = Loads.MomentX
                        XX(multiple).MomentY = Loads.MomentY
                        XX(multiple).AxialForce = Loads.AxialForce
                        XX(multiple).ShearX = Loads.ShearX
                        XX(multiple).ShearY = Loads.ShearY
                        XX(multiple).AxialForce = Loads.AxialForce


                        ' CheckData's inputs are copied member by member, so XLocation members not
                        ' listed here keep their default values.
                        XLocation(multiple).Ltotal = CheckData.Ltotal
                        XLocation(multiple).Ly = CheckData.Ly
                        XLocation(multiple).Lx = CheckData.Lx
                        XLocation(multiple).Lb = CheckData.Lb
                        XLocation(multiple).Kx = CheckData.Kx
                        XLocation(multiple).Ky = CheckData.Ky

                        XLocation(multiple).IsSwayFrame = CheckData.IsSwayFrame
                        XLocation(multiple).GoverningClause = CheckData.GoverningClause
                        XLocation(multiple).CheckCode = CheckData.CheckCode
                        XLocation(multiple).IsBraced = CheckData.IsBraced
                        XLocation(multiple).AppliedLoad = CheckData.AppliedLoad
                        XLocation(multiple).PhiFactor = CheckData.PhiFactor
                        XLocation(multiple).Eccentricity = CheckData.Eccentricity
                        XLocation(multiple).FlexuralCapacity = CheckData.FlexuralCapacity
                        XLocation(multiple).ShearCapacity = CheckData.ShearCapacity

                        ' For sway frames, DL_Moments is given this candidate's weight scaled by
                        ' Project.Radius and LoadFactor, together with XX's Offset and Spacing.
                        If CheckData.IsSwayFrame Then _
                        DL_Moments(XLocation(multiple), _
                        XDesign(multiple).W * Project.Radius * LoadFactor, _
                        XX(multiple).Offset, XX(multiple).Spacing)
                        ' Exceptions here are swallowed. A failure leaves this candidate's label
                        ' and its W1, Y4 and Y4a entries at their defaults.
                        Try
                            XDesign(multiple).DES = CStr(multiple + BinaryResources.GetInt(0))
                            XDesign(multiple).Name = CStr(multiple + BinaryResources.GetInt(0))
                            ' Labels are rounded to GetInt(2) places. For unit systems at or past
                            ' GetInt(3), the sizes are first scaled by GetDouble(85).
                            SectionNames(multiple) = "PipeOD = " & _
CStr(Math.Round(PipeOD, BinaryResources.GetInt(2))) & " X WallThickness = " & _
CStr(Math.Round(QS, BinaryResources.GetInt(2)))
                            If Project.UnitSystem >= BinaryResources.GetInt(3) Then


                                SectionNames(multiple) = "PipeOD = " & _
                                CStr(Math.Round(PipeOD * BinaryResources.GetDouble(85), BinaryResources.GetInt(2))) & " X WallThickness = " & _
                                CStr(Math.Round(QS * BinaryResources.GetDouble(85), BinaryResources.GetInt(2)))
                            End If


                            ' W1, Y4 and Y4a keep weight, diameter and thickness by candidate
                            ' index so the winner can be rebuilt after selection.
                            W1(multiple) = XDesign(multiple).W
                            Y4(multiple) = XDesign(multiple).D
                            Y4a(multiple) = XDesign(multiple).tP


                        Catch ex As Exception
                        End Try
                    End If

                Next QS
            Next PipeOD
        Else
            multiple = -1


            ' A fixed diameter comes from the incoming section; only the wall thickness is swept.
            PipeOD = PipeSection.D
            For QS = StartThickness To EndThickness Step ThicknessStep
                test1 = BinaryResources.GetInt(0) <> 0

                If MaxSlenderness > BinaryResources.GetDouble(8) Then
                    If Math.Max(CheckData.Lx * CheckData.Kx, CheckData.Ly * CheckData.Ky) / _
                    (Math.Sqrt(StrutFunctions.PipeI(PipeOD, QS, BinaryResources.GetInt(21)) / _
                    StrutFunctions.PipeA(PipeOD, QS, BinaryResources.GetInt(21))) * Project.Span) > MaxSlenderness Then _
                     test1 = BinaryResources.GetInt(1) <> 0
                End If
                If test1 Then

                    multiple += BinaryResources.GetInt(0)
                    HT(multiple) = LoadCase

                    Hw(multiple) = multiple
                    Cost(multiple) = CStr(multiple + BinaryResources.GetInt(0))

                    XDesign(multiple).Type = BinaryResources.GetInt(0)


                    XDesign(multiple).tP = QS
                    XDesign(multiple).D = PipeOD

                    XDesign(multiple).Sxx = _
                    StrutFunctions.PipeSxx(PipeOD, QS, Project.Alignment)
                    XDesign(multiple).Syy = _
                    XDesign(multiple).Sxx
                    XDesign(multiple).Zxx = _
                    StrutFunctions.PipeZ(PipeOD, QS, Project.Alignment)
                    XDesign(multiple).Zyy = _
                    XDesign(multiple).Zxx

                    XDesign(multiple).A = StrutFunctions.PipeA(PipeOD, QS, Project.Alignment)
                    XDesign(multiple).J = StrutFunctions.PipeJ(PipeOD, QS, Project.Alignment)
                    XDesign(multiple).Ixx = StrutFunctions.PipeI(PipeOD, QS, Project.Alignment)
                    XDesign(multiple).Iyy = XDesign(multiple).Ixx
                    XDesign(multiple).rX = _
                    Math.Sqrt(XDesign(multiple).Ixx / XDesign(multiple).A)
                    XDesign(multiple).rY = XDesign(multiple).rX
                    XDesign(multiple).rT = XDesign(multiple).rX

                    XDesign(multiple).W = XDesign(multiple).A * SectionWeight

                    XX(multiple).MomentX = Loads.MomentX
                    XX(multiple).MomentY = Loads.MomentY
                    XX(multiple).AxialForce = Loads.AxialForce
                    XX(multiple).ShearX = Loads.ShearX
                    XX(multiple).ShearY = Loads.ShearY
                    XX(multiple).AxialForce = Loads.AxialForce


                    XLocation(multiple).Ltotal = CheckData.Ltotal
                    XLocation(multiple).Ly = CheckData.Ly
                    XLocation(multiple).Lx = CheckData.Lx
                    XLocation(multiple).Lb = CheckData.Lb
                    XLocation(multiple).Kx = CheckData.Kx
                    XLocation(multiple).Ky = CheckData.Ky

                    XLocation(multiple).IsSwayFrame = CheckData.IsSwayFrame
                    XLocation(multiple).GoverningClause = CheckData.GoverningClause
                    XLocation(multiple).CheckCode = CheckData.CheckCode
                    XLocation(multiple).IsBraced = CheckData.IsBraced
                    XLocation(multiple).AppliedLoad = CheckData.AppliedLoad
                    XLocation(multiple).PhiFactor = CheckData.PhiFactor
                    XLocation(multiple).Eccentricity = CheckData.Eccentricity
                    XLocation(multiple).FlexuralCapacity = CheckData.FlexuralCapacity
                    XLocation(multiple).ShearCapacity = CheckData.ShearCapacity

                    If CheckData.IsSwayFrame Then _
                    DL_Moments(XLocation(multiple), _
                    PipeSection.W * Project.Radius * LoadFactor, _
                    XX(multiple).Offset, XX(multiple).Spacing)
                    Try
                        XDesign(multiple).DES = CStr(multiple + BinaryResources.GetInt(0))
                        XDesign(multiple).Name = CStr(multiple + BinaryResources.GetInt(0))
                        SectionNames(multiple) = "PipeOD = " & _
                        CStr(Math.Round(PipeOD, BinaryResources.GetInt(2))) & " X WallThickness = " & _
                        CStr(Math.Round(QS, BinaryResources.GetInt(2)))
                        If Project.UnitSystem >= BinaryResources.GetInt(3) Then


                            SectionNames(multiple) = "PipeOD = " & _
                            CStr(Math.Round(PipeOD * BinaryResources.GetDouble(85), BinaryResources.GetInt(2))) & " X WallThickness = " & _
                            CStr(Math.Round(QS * BinaryResources.GetDouble(85), BinaryResources.GetInt(2)))
                        End If

                        W1(multiple) = XDesign(multiple).W
                        Y4(multiple) = XDesign(multiple).D
                        Y4a(multiple) = XDesign(multiple).tP


                    Catch ex As Exception
                    End Try
                End If

            Next QS

        End If


        ' One call checks every candidate. Afterwards XLocation(i).StressCheck is read as
        ' candidate i's unity check.
        cx.Analyze_SteelBeamsMultiple(XDesign, XX, XLocation, ioa, Code, Project.UnitSystem, HT, BinaryResources.GetInt(1) <> 0, SectionNumber1, XS, Materials, Project)

        ' Bn starts at GetDouble(252) as a weight ceiling. The lightest passing candidate at or
        ' below it becomes BestItem, and because the test is <=, a later candidate wins a tie.
        Bn = BinaryResources.GetDouble(252)
        BestItem = -1
        passCount = -1
        ' A candidate passes when StressCheck lies above GetDouble(8) and at most GetDouble(9).
        ' For each pass, Der records the candidate index, constraintArea its area, and
        ' sectionCostAsString a label with the rounded unity check.
        For one = BinaryResources.GetInt(1) To XLocation.GetUpperBound(BinaryResources.GetInt(1))
            If XLocation(one).StressCheck <= BinaryResources.GetDouble(9) And XLocation(one).StressCheck > BinaryResources.GetDouble(8) Then
                passCount += BinaryResources.GetInt(0)
                ReDim Preserve Der(passCount)

                ReDim Preserve constraintArea(passCount)
                ReDim Preserve sectionCostAsString(passCount)
                Der(passCount) = one
                constraintArea(passCount) = XDesign(one).A
                sectionCostAsString(passCount) = SectionNames(one) & _
                " Unity Check=" & CStr(Math.Round(XLocation(one).StressCheck, BinaryResources.GetInt(2)))
                Try

                    If W1(one) <= Bn Then
                        Bn = W1(one)
                        BestItem = one
                    End If
                Catch ex As Exception
                End Try

            End If
        Next one
        ' No passing candidate: the failure value is returned and PipeSection and CheckData are
        ' left unchanged.
        If BestItem < BinaryResources.GetInt(1) Then
            Return Z1
        End If

        If AutoSelect = False Then
            Dim Angle() As String
            Dim DataType As Integer = BinaryResources.GetInt(21)
            ' SortListRedesignList receives the pass lists and Angle before the selection form is
            ' shown with them.
            SortListRedesignList(constraintArea, Der, sectionCostAsString, DataType, Project, Angle, BinaryResources.GetInt(1) <> 0)
            Beep()

            Dim X1 As New HelixPile.FRM_OptimizeSlabsSelect(Der, constraintArea, Angle, OptionIndex, Caption)
            ' The form's MyVAL is a position in Der, which maps it back to a candidate index.
            BestItem = Der(X1.MyVAL)
        Else
            ' With AutoSelect, the lightest-weight choice is replaced by the index read from
            ' GetInt(1).
            BestItem = BinaryResources.GetInt(1)
        End If

        If BestItem < BinaryResources.GetInt(1) Then
            Return Z1
        End If
        ' The winner's properties are recomputed from its stored diameter and thickness with
        ' Project.Alignment, and its DES becomes the size label.
        QS = Y4a(BestItem)
        PipeOD = Y4(BestItem)
        XDesign(BestItem).tP = QS
        XDesign(BestItem).D = PipeOD
        XDesign(BestItem).DES = SectionNames(BestItem)

        XDesign(BestItem).Sxx = _
        StrutFunctions.PipeSxx(PipeOD, QS, Project.Alignment)
        XDesign(BestItem).Syy = _
        XDesign(BestItem).Sxx
        XDesign(BestItem).Zxx = _
        StrutFunctions.PipeZ(PipeOD, QS, Project.Alignment)
        XDesign(BestItem).Zyy = _
        XDesign(BestItem).Zxx
        XDesign(BestItem).A = _
        StrutFunctions.PipeA(PipeOD, QS, Project.Alignment)

        XDesign(BestItem).J = _
        StrutFunctions.PipeJ(PipeOD, QS, Project.Alignment)
        XDesign(BestItem).Ixx = _
        StrutFunctions.PipeI(PipeOD, QS, Project.Alignment)
        XDesign(BestItem).Iyy = _
        XDesign(BestItem).Ixx
        XDesign(BestItem).rX = _
        Math.Sqrt(XDesign(BestItem).Ixx / _
        XDesign(BestItem).A)
        XDesign(BestItem).rY = _
        XDesign(BestItem).rX
        XDesign(BestItem).rT = _
        XDesign(BestItem).rX
        XDesign(BestItem).W = XDesign(BestItem).A * SectionWeight
        ' CheckData takes the winner's check results. PipeSection is replaced as a whole, with
        ' Section, DES and Name all set to the size label.
        CheckData = XLocation(BestItem)
        SelectedName = XDesign(BestItem).DES
        PipeSection = XDesign(BestItem)
        PipeSection.Section = SelectedName
        PipeSection.DES = SelectedName
        PipeSection.Name = SelectedName
        ' Z1 switches to the success value from GetInt(0) only after PipeSection has been
        ' committed.
        Z1 = BinaryResources.GetInt(0) <> 0
        Return Z1
    End Function


End Module
