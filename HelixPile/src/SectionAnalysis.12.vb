Partial Module SectionAnalysis

    Partial Public Class SectionState

        ''' <summary>
        ''' Fills GLE as a column-by-row grid, GLE(column, row), with one row per load from
        ''' Diameters, AxialArray and BarMaterials. GLE is cleared first, so a caller gets Nothing
        ''' back when no loads have been generated. BarMaterials must have at least as many entries
        ''' as Diameters, as after GenerateLoadsAndEnvelopeRatiosFromElement.
        ''' </summary>
        Public Sub GenerateExtendedLoadAndCheckTable(ByRef Start As Boolean, ByRef GLE(,) As String)
            GLE = Nothing
            If Me.Diameters IsNot Nothing Then
                Dim h As Integer = Me.Diameters.GetUpperBound(0)
                Dim StartIndex As Integer = 0

                Dim InsertRow As Integer = 0
                ' When Start is True, row 0 holds the headers and every data row moves down by
                ' one. For example, three loads give rows 0 to 3, with the loads in rows 1 to 3.
                If Start = True Then InsertRow = 1
                ' The first dimension is the column count taken from the resource table. The
                ' second is the last row index, so the grid holds h + 1 + InsertRow rows.
                ReDim GLE(BinaryResources.GetInt(17) - 1, h + InsertRow)
                If Start = True Then
                    GLE(0, 0) = "P [KN] in LRFD [" & CountryLookup.GeneralInfo().r & "]"
                    GLE(1, 0) = "P [KN] in ASD [" & CountryLookup.GeneralInfo().b & "]"
                    GLE(BinaryResources.GetInt(3), 0) = "ΜΧ ACI LRFD"
                    GLE(BinaryResources.GetInt(2), 0) = "SR"
                    GLE(BinaryResources.GetInt(15), 0) = "Axial In Extended LRFD [" & CountryLookup.GeneralInfo().r & "]"
                    GLE(BinaryResources.GetInt(16), 0) = "Axial In Extended ASD [" & CountryLookup.GeneralInfo().r & "]"
                End If
                For i As Integer = 0 To h
                    Dim k As Integer = i + InsertRow
                    ' Numbers are rounded and then stored as text through the implicit conversion
                    ' into the String array. Diameters holds the same per-load values that
                    ' GenerateLoadsAndEnvelopeRatiosFromElement passes on as MomentX.
                    GLE(0, k) = Math.Round(Me.Diameters(i), BinaryResources.GetInt(3))
                    GLE(1, k) = Math.Round(Me.AxialArray(i), BinaryResources.GetInt(3))
                    ' StressCheckM and StressCheck are the moment ratio and the governing ratio
                    ' written by Calculate_CombinedSTRChecks.
                    GLE(BinaryResources.GetInt(3), k) = Math.Round(Me.BarMaterials(i).StressCheckM, BinaryResources.GetInt(2))
                    GLE(BinaryResources.GetInt(2), k) = Math.Round(Me.BarMaterials(i).StressCheck, BinaryResources.GetInt(2))
                    ' Calculate_CombinedSTRChecks stores MyCap in Eccentricity and MxCap in
                    ' SlendernessRatio, so these two columns show those capacities. The first one
                    ' has its sign flipped.
                    GLE(BinaryResources.GetInt(15), k) = Math.Round(-Me.BarMaterials(i).Eccentricity, BinaryResources.GetInt(2))
                    GLE(BinaryResources.GetInt(16), k) = Math.Round(Me.BarMaterials(i).SlendernessRatio, BinaryResources.GetInt(2))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Uses the same column-by-row layout and optional header row as
        ''' GenerateExtendedLoadAndCheckTable, but the grid comes first in the parameter list here.
        ''' Rebars must not be Nothing, because its upper bound sizes the grid.
        ''' </summary>
        Public Sub GenerateReinforcementPositionTable(ByRef TheR(,) As String, ByRef Start As Boolean)
            Dim i As Integer
            Dim h As Integer
            Dim InsertRow As Integer = 0
            If Start = True Then InsertRow = 1
            h = Me.Rebars.GetUpperBound(0) + InsertRow
            ReDim TheR(BinaryResources.GetInt(17) - 1, h)
            If Start = True Then
                TheR(0, 0) = "ID"
                TheR(1, 0) = "Name"
                TheR(BinaryResources.GetInt(3), 0) = "Loc D [" & CountryLookup.GeneralInfo().d & "]"
                TheR(BinaryResources.GetInt(2), 0) = "Area [" & CountryLookup.GeneralInfo().h & "]"
                TheR(BinaryResources.GetInt(15), 0) = "Z [" & CountryLookup.GeneralInfo().d & "]"
                TheR(BinaryResources.GetInt(16), 0) = "Loc B [" & CountryLookup.GeneralInfo().d & "]"
            End If
            Dim j As Integer
            For i = 0 To Me.Rebars.GetUpperBound(0)
                j = i + InsertRow
                ' IDs are 1-based, so rebar i is listed as i + 1.
                TheR(0, j) = i + 1
                TheR(1, j) = Me.Rebars(i).NodeMaterial.Name
                TheR(BinaryResources.GetInt(3), j) = System.Math.Round(Me.Rebars(i).NodeMaterial.Diameter, CountryLookup.Project3D.GeneralInfo.ah)
                ' Area is rounded to one more decimal place than the project's area setting.
                ' Lengths use the project's length precision.
                TheR(BinaryResources.GetInt(2), j) = System.Math.Round(Me.Rebars(i).NodeMaterial.SteelArea, CountryLookup.Project3D.GeneralInfo.ae + 1)
                TheR(BinaryResources.GetInt(15), j) = System.Math.Round(Me.Rebars(i).X, CountryLookup.Project3D.GeneralInfo.ah)
                TheR(BinaryResources.GetInt(16), j) = System.Math.Round(Me.Rebars(i).Y, CountryLookup.Project3D.GeneralInfo.ah)
            Next
        End Sub

        ''' <summary>
        ''' Asks Element for one moment and one axial force per load, then rebuilds BarMaterials
        ''' with one check result per load. The checks run with a factor of 1 and reset enabled, so
        ''' earlier results are replaced, not merged.
        ''' </summary>
        Public Sub GenerateLoadsAndEnvelopeRatiosFromElement(ByRef Element As SectionXmlHelper.ConcreteElement, ByRef Mode As Integer, ByRef Index As Integer)
            ' Both arrays are cleared before being passed ByRef, so values from an earlier element
            ' cannot survive if the call fills nothing. Sls and Lsind only receive outputs that
            ' this method does not keep.
            Me.Diameters = Nothing : Me.AxialArray = Nothing : Dim Sls() As String = Nothing : Dim Lsind() As Integer = Nothing
            Element.GenerateLoadMomentAxialArrays(Me.Diameters, Me.AxialArray, Sls, Lsind, Mode, Index)

            Me.BarMaterials = Nothing

            ' If the element returns no loads, Diameters and BarMaterials both stay Nothing. The
            ' table generator then returns Nothing as well.
            If Me.Diameters IsNot Nothing Then
                Dim h As Integer = Me.Diameters.GetUpperBound(0)
                ReDim Me.BarMaterials(h)

                Dim MyL() As BeamLoadFunctions.BeamLoad = Nothing
                ReDim MyL(h)

                ' Each BeamLoad carries only a moment and an axial force.
                ' Calculate_CombinedSTRChecks reads just these two members.
                For j As Integer = 0 To MyL.GetUpperBound(0)
                    MyL(j).MomentX = Me.Diameters(j)
                    MyL(j).AxialForce = Me.AxialArray(j)
                Next
                Calculate_CombinedSTRChecks(MyL, Me.BarMaterials, 1, True)
            End If
        End Sub

        ''' <summary>
        ''' Rates every load in MyL against the interaction envelope held in Strains and Capacities.
        ''' It takes the largest of three ratios: the axial ratio, the moment ratio, and the vector
        ''' ratio along the load's direction in the P-M plane. BC must have an entry for each load.
        ''' An exception anywhere in the loop ends it, leaving the remaining entries unchanged.
        ''' </summary>
        Public Sub Calculate_CombinedSTRChecks(ByRef MyL() As BeamLoadFunctions.BeamLoad, ByRef BC() As SlabDesign.ConcreteCheckResults, ByRef MyFS As Double,
                                               ByRef ResetChecksB As Boolean)

            Dim LoadIndex As Integer
            Dim LoadCount As Integer
            Dim MyoMax As Double, MxoMax As Double
            Dim Pno As Double, PnMax As Double
            Dim PnoAtM As Double, PnMaxAtM As Double, MyAtP As Double, MxAtP As Double
            Dim PnVector As Double, PnReverse As Double, MnReverse As Double, MnVector As Double
            Dim AxialRatio As Double, MomentRatio As Double, VectorRatio As Double, Ratio As Double
            Dim P As Double, Mx As Double
            Dim PnoCap As Double, PnMaxCap As Double, MxCap As Double, MyCap As Double, PnVectorCap As Double, MnVectorCap As Double
            Dim Scale As Double

            ' Baseline capacities at zero axial load and zero moment. If a query fails, its values
            ' stay at their default of 0.
            Try
                DetermineAllowableAxialLoadFromEnvelope(Pno, PnMax, 0, False)
            Catch ex As Exception
            End Try

            Try
                DetermineAllowableMomentsFromEnvelope(MxoMax, MyoMax, 0, True)
            Catch ex As Exception
            End Try

            LoadCount = MyL.GetUpperBound(0)
            Try
                For LoadIndex = 0 To LoadCount
                    P = MyL(LoadIndex).AxialForce
                    Mx = MyL(LoadIndex).MomentX
                    Ratio = 0
                    ' Each load starts from the baseline values. A load with P = 0 skips the
                    ' envelope queries and uses the zero-load capacities, and no value carries
                    ' over from the previous load.
                    MyAtP = MyoMax : MxAtP = MxoMax : PnoAtM = Pno : PnMaxAtM = PnMax
                    MnVector = MxoMax : MnReverse = MyoMax : PnVector = Pno : PnReverse = PnMax
                    If P <> 0 Then
                        Try
                            ' Moment capacities on both sides, found where the envelope meets the
                            ' load's axial level P.
                            DetermineAllowableMomentsFromEnvelope(MxAtP, MyAtP, P, True)
                        Catch ex As Exception
                            ' A failed query gives zero capacity, which later turns the matching
                            ' ratio into Infinity.
                            MyAtP = 0 : MxAtP = 0
                        End Try

                        Try
                            DetermineAllowableAxialLoadFromEnvelope(PnoAtM, PnMaxAtM, Mx, True)
                        Catch ex As Exception
                            PnoAtM = 0 : PnMaxAtM = 0
                        End Try

                        Try
                            ' Finds where the ray from the origin through (Mx, P) meets the
                            ' envelope. If this throws, PnVector and MnVector keep their baseline
                            ' values.
                            DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(PnVector, MnVector, PnReverse, MnReverse, Mx, P, True)
                        Catch ex As Exception
                        End Try
                    End If

                    PnoCap = PnoAtM
                    PnMaxCap = PnMaxAtM
                    MxCap = MxAtP
                    MyCap = MyAtP

                    PnVectorCap = PnVector
                    MnVectorCap = MnVector

                    ' With P = 0 the ray is horizontal, so the vector capacity becomes the moment
                    ' capacity on the side given by the sign of Mx.
                    If P = 0 Then
                        PnVectorCap = 0
                        If Mx >= 0 Then MnVectorCap = Math.Abs(MxAtP) Else MnVectorCap = Math.Abs(MyAtP)
                    End If

                    ' MyFS divides every capacity. For example, MyFS = 2 halves them and doubles
                    ' each ratio. PnVector is scaled too, because the axial ratio reads it
                    ' directly.
                    If MyFS <> 1 Then
                        Scale = 1 / MyFS
                        PnoCap *= Scale
                        PnMaxCap *= Scale
                        MxCap *= Scale
                        MyCap *= Scale

                        PnVectorCap *= Scale
                        MnVectorCap *= Scale
                        PnVector *= Scale
                    End If

                    ' Double division by zero gives Infinity or NaN and does not throw. The Catch
                    ' covers other failures and substitutes a value from the resource table.
                    Try
                        ' Non-negative P is rated against the envelope point on its own ray.
                        ' Negative P is rated against PnMaxCap.
                        If P >= 0 Then
                            AxialRatio = P / PnVector
                            BC(LoadIndex).Pcap = PnVector
                        Else
                            AxialRatio = P / PnMaxCap
                            BC(LoadIndex).Pcap = PnMaxCap
                        End If
                    Catch ex As Exception
                        AxialRatio = BinaryResources.GetDouble(88)
                    End Try

                    Ratio = Math.Max(Ratio, AxialRatio)

                    Try
                        ' Positive moments use MxCap and negative moments use MyCap. This matches
                        ' the side chosen when P = 0.
                        If Mx <> 0 Then
                            If Mx > 0 Then
                                MomentRatio = Mx / MxCap
                            Else
                                MomentRatio = Math.Abs(Mx / MyCap)
                            End If
                        Else
                            MomentRatio = 0
                        End If
                    Catch ex As Exception
                        MomentRatio = BinaryResources.GetDouble(88)
                    End Try

                    ' When the axial ratio is infinite, the moment ratio replaces it only if it is
                    ' at least 1. Otherwise Ratio stays infinite.
                    If Double.IsInfinity(Ratio) Then
                        If MomentRatio >= 1 Then Ratio = MomentRatio
                    Else
                        Ratio = Math.Max(Ratio, MomentRatio)
                    End If

                    Try
                        ' Compares the load's distance from the origin with the envelope point's
                        ' distance along the same ray. For example, (P, Mx) = (500, 100) against
                        ' (1000, 200) gives 509.9 / 1019.8 = 0.5, which equals the axial ratio 500
                        ' / 1000.
                        VectorRatio = Math.Sqrt(P ^ 2 + Mx ^ 2) / Math.Sqrt(PnVectorCap ^ 2 + MnVectorCap ^ 2)
                    Catch ex As Exception
                        VectorRatio = BinaryResources.GetDouble(88)
                    End Try

                    Ratio = Math.Max(Ratio, VectorRatio)

                    ' These two result fields store the moment capacities.
                    ' GenerateExtendedLoadAndCheckTable reads them back for its last two columns.
                    BC(LoadIndex).SlendernessRatio = MxCap
                    BC(LoadIndex).Eccentricity = MyCap

                    ' With reset, both ratios are overwritten. Without it, StressCheck keeps the
                    ' larger of the old and new values, so repeated calls build an envelope of
                    ' results, and StressCheckM is left unchanged.
                    If ResetChecksB = True Then
                        BC(LoadIndex).StressCheck = Ratio
                        BC(LoadIndex).StressCheckM = MomentRatio
                    Else
                        BC(LoadIndex).StressCheck = Math.Max(Ratio, BC(LoadIndex).StressCheck)
                    End If

                Next

            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Gets the two moment capacities at axial level Pload from the closed path formed by
        ''' Strains and Capacities. If there is no intersection, or the call throws, both are set to
        ''' 0.
        ''' </summary>
        Public Sub DetermineAllowableMomentsFromEnvelope(ByRef MxoMax As Double, ByRef MyoMax As Double, ByRef Pload As Double,
                                                         ByRef AbsValue As Boolean)
            Dim MxMax As Double, MyMax As Double, PathMaxExists As Boolean
            Try
                PathMaxExists = GeometryHelpers.Inter_ClosedPath_Y(Me.Strains, Capacities, MyMax, MxMax, Pload)
                If PathMaxExists = True Then MxoMax = MxMax : MyoMax = MyMax Else MxoMax = 0 : MyoMax = 0
            Catch ex As Exception
                MxoMax = 0 : MyoMax = 0
            End Try
            ' Absolute values are taken only when an intersection was found. After an exception
            ' PathMaxExists is still False, so the zeros stay as they are.
            If AbsValue And PathMaxExists = True Then MxoMax = Math.Abs(MxoMax) : MyoMax = Math.Abs(MyoMax)
        End Sub

        ''' <summary>
        ''' Gets the two axial capacities where the closed path crosses the given Moment. The lower
        ''' one goes to Pno and the upper one to PnMax, and both are 0 when nothing is found.
        ''' </summary>
        Public Sub DetermineAllowableAxialLoadFromEnvelope(ByRef Pno As Double, ByRef PnMax As Double,
                                                           ByRef Moment As Double, ByRef AbsValue As Boolean)
            Dim PnMin As Double, PnTop As Double, PathMaxExists As Boolean
            Try
                PathMaxExists = GeometryHelpers.Inter_ClosedPath_X(Me.Strains, Capacities, PnMin, PnTop, Moment)
                If PathMaxExists = True Then PnMax = PnTop : Pno = PnMin Else Pno = 0 : PnMax = 0
            Catch ex As Exception
                Pno = 0 : PnMax = 0
            End Try
            If AbsValue And PathMaxExists = True Then Pno = Math.Abs(Pno) : PnMax = Math.Abs(PnMax)
        End Sub

        ''' <summary>
        ''' Finds where the ray from the origin through the point (Mx, P) meets the envelope. When
        ''' AbsValue is set, it also finds where the opposite ray meets it.
        ''' </summary>
        Public Sub DetermineAllowableAxialAndMomentsFromEnvelopeAndLoadVector(ByRef Pn As Double, ByRef Mn As Double,
                                                                              ByRef PnReverse As Double, ByRef MnReverse As Double,
                                                                              ByRef Mx As Double, ByRef P As Double,
                                                                              ByRef AbsValue As Boolean)
            Dim PathMaxExists As Boolean
            Dim Angle As Double, AxialFound As Double, MomentFound As Double
            Dim MaxAxial() As Double, MinAxial() As Double
            Dim v As Integer
            Dim j As Integer
            Try
                v = Me.Strains.GetUpperBound(0)
                ReDim MaxAxial(v)
                ReDim MinAxial(v)
                ' Works on copies, so the change to the last entry below never touches
                ' Me.Capacities.
                For j = 0 To v
                    MaxAxial(j) = Me.Strains(j)
                    MinAxial(j) = Capacities(j)
                Next
                ' The last entry of the Capacities copy is overwritten with its first entry before
                ' the path is intersected.
                MinAxial(v) = MinAxial(0)

                Angle = GeometryHelpers.FindAnglefromX(Mx, P, 0, 0)
                PathMaxExists = GeometryHelpers.Path_Vector_Intesect(MaxAxial, MinAxial, MomentFound, AxialFound, Angle, 0, 0)
                If PathMaxExists = True Then Mn = MomentFound : Pn = AxialFound Else Pn = 0 : Mn = 0

            Catch ex As Exception
                Pn = 0 : Mn = 0
            End Try

            If AbsValue And PathMaxExists = True Then
                ' Turning the ray by 180 queries the opposite side of the envelope. If the forward
                ' query failed, PnReverse and MnReverse keep whatever the caller passed in.
                Angle += 180
                Try
                    PathMaxExists = GeometryHelpers.Path_Vector_Intesect(MaxAxial, MinAxial, MomentFound, AxialFound, Angle, 0, 0)
                    If PathMaxExists = True Then MnReverse = MomentFound : PnReverse = AxialFound Else PnReverse = 0 : MnReverse = 0
                Catch ex As Exception
                    PnReverse = 0 : MnReverse = 0
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Rates the loads against a one-entry result array, so it returns a result for MyL(0)
        ''' only, boxed as Object. Capacities are divided by MyFS.
        ''' </summary>
        Public Function GetChecks(ByRef MyL() As BeamLoadFunctions.BeamLoad, ByVal MyFS As Double) As Object
            Dim BoundC() As SlabDesign.ConcreteCheckResults = Nothing
            ReDim BoundC(0)
            Calculate_CombinedSTRChecks(MyL, BoundC, MyFS, True)
            Return BoundC
        End Function

        ''' <summary>
        ''' Sizes Values and Positions to an upper bound of SlicedContours.Count - 2. For example, 5
        ''' contours give 4 entries in each.
        ''' </summary>
        Public Sub GenerateStressDistributionToCorrelationValuePicker(ByRef CoVaPi As correlationControl.CorrelationValuePicker) ''For sigma distribution in the sections

            Dim SliceCount As Integer
            Dim Values() As Double
            Dim Positions() As Double
            SliceCount = Me.Slice.SlicedContours.Count - 1 - 1
            ReDim Preserve Values(SliceCount)
            ReDim Preserve Positions(SliceCount)
        End Sub

        ''' <summary>
        ''' Copies Connections(i) into each selected rebar: into Total when IsStart is True,
        ''' otherwise into Order. Selected and Connections must have at least as many entries as
        ''' Rebars.
        ''' </summary>
        Public Sub SetConnectioBars(ByRef Selected() As Boolean, ByRef Connections() As Integer, ByRef IsStart As Boolean)
            Dim i As Integer

            If IsStart = True Then
                For i = 0 To Me.Rebars.GetUpperBound(0)
                    If Selected(i) = True Then Me.Rebars(i).Total = Connections(i)
                Next
            Else
                For i = 0 To Me.Rebars.GetUpperBound(0)
                    If Selected(i) = True Then Me.Rebars(i).Order = Connections(i)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Puts every rebar back to Total = -1, Order = -1 and not selected. It does nothing when
        ''' Rebars is Nothing.
        ''' </summary>
        Public Sub ResetRebarConnections()
            If Me.Rebars Is Nothing = False Then
                Dim i As Integer
                For i = 0 To Me.Rebars.GetUpperBound(0)
                    Me.Rebars(i).Total = -1 : Me.Rebars(i).Order = -1 : Me.Rebars(i).IsSelected = False
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns the greatest height of contour 1's nodes above PlasticPoint, starting from node
        ''' 1, or 0 if no node lies above it. For example, with PlasticPoint.y = 10 and node heights
        ''' 4, 25 and 18, the result is 15.
        ''' </summary>
        Public Function ReturnDistanceTopToPL() As Double
            Dim MyDist As Double = 0
            For i As Integer = 1 To Me.Slice.Contours(1).Nodes.Count - 1
                If Me.Slice.Contours(1).Nodes(i).y > PlasticPoint.y Then MyDist = Math.Max(MyDist, Me.Slice.Contours(1).Nodes(i).y - PlasticPoint.y)
            Next
            Return MyDist
        End Function

        ''' <summary>
        ''' Case 0 interpolates linearly from 0.75 at Moms &lt;= Mpr to 1 above fr. For example, Mpr
        ''' = 0.002, fr = 0.005 and Moms = 0.0035 give 0.875. The other two matched cases give 0.75,
        ''' and an unmatched case returns 0. The Object arguments are compared late-bound.
        ''' </summary>
        Public Function LRFD_ReturnPHIprestress(ByVal MyCase As Object, ByVal Moms As Object, ByVal Mpr As Object, ByVal fr As Object) As Double
            If MyCase = 0 Then
                If Moms <= Mpr Then
                    LRFD_ReturnPHIprestress = 0.75
                ElseIf Moms > fr Then
                    LRFD_ReturnPHIprestress = 1
                Else
                    LRFD_ReturnPHIprestress = 0.75 + 0.25 * (Moms - Mpr) / (fr - Mpr)
                End If
            ElseIf MyCase = 1 Then
                LRFD_ReturnPHIprestress = 0.75
            ElseIf MyCase = BinaryResources.GetInt(3) Then
                LRFD_ReturnPHIprestress = 0.75
            End If
        End Function

        ''Offsets in the slices are not considered. The Function is Based on the Dimensions of the Column
        Public Function ACI_ReturnPHI(ByRef ety As Double, ByRef fy As Double, ByRef Code As ConcreteCodeDefaults.ConcreteCode, ByRef aR As Boolean) As Double
            ' The factor at or below fy starts from the compression limit, or from the flexure
            ' limit when aR is True.
            Dim Dia As Double = Code.AllowCompression
            If aR = True Then Dia = Code.AllowFlexureSteel
            ' Code indexes at or above the resource threshold end the interpolation at fy + 0.003.
            ' Lower indexes end it at a fixed 0.005.
            If Code.Index >= BinaryResources.GetInt(71) Then
                Dim ety2 As Double = fy + 0.003
                If ety <= fy Then
                    ACI_ReturnPHI = Dia
                ElseIf fy < ety And ety <= ety2 Then
                    ' Linear from Dia at ety = fy to AllowTension at the upper limit. For example,
                    ' fy = 0.002, ety = 0.0035, limits 0.65 and 0.9 with an end of 0.005 give
                    ' 0.775.
                    ACI_ReturnPHI = Code.AllowTension - ((Code.AllowTension - Dia) * (ety2 - ety) / (ety2 - fy)) 'Interpolation
                    ACI_ReturnPHI = Math.Min(ACI_ReturnPHI, Code.AllowTension)
                Else
                    ACI_ReturnPHI = Code.AllowTension
                End If
            Else
                If ety <= fy Then
                    ACI_ReturnPHI = Dia
                ElseIf fy < ety And ety <= 0.005 Then
                    ACI_ReturnPHI = Code.AllowTension - ((Code.AllowTension - Dia) * (0.005 - ety) / (0.005 - fy)) 'Interpolation
                    ACI_ReturnPHI = Math.Min(ACI_ReturnPHI, Code.AllowTension)
                Else
                    ACI_ReturnPHI = Code.AllowTension
                End If
            End If
        End Function

        ''' <summary>
        ''' Converts cf to the scale of the 4000 and 1000 constants, using a factor of 1000 for unit
        ''' system 1 and table ratios otherwise. It then reduces 0.85 by 0.05 per 1000 above 4000
        ''' and clamps the result to 0.65 to 0.85. For example, cf = 6 in unit system 1 gives 0.75.
        ''' </summary>
        Public Function ACI_ReturnB1(ByRef cf As Double, ByRef Project As ProjectInfoHelper.ProjectInfo2) As Double
            Dim fce As Double = cf
            If Project.UnitSystem = 1 Then
                fce = fce * 1000
            Else
                fce = fce * 1000 * UnitConversions.MaterialTable(Project.UnitSystem - 1).d / UnitConversions.MaterialTable(0).d
            End If
            ACI_ReturnB1 = 0.85 - 0.05 * (fce - 4000) / 1000

            ACI_ReturnB1 = Math.Min(0.85, ACI_ReturnB1)
            ACI_ReturnB1 = Math.Max(0.65, ACI_ReturnB1)
        End Function

        Public Function ACI_ReturnMaxCompression(ByRef Fc As Double, ByRef BarPhi As Double, ByRef StressType As Double, ByRef Section As SectionModule.ConcreteSection) As Double
            ' Net concrete area is contour 1's gross area minus the main and secondary bar areas.
            ' Secondary bars also subtract their Compression values after the unit factor is
            ' applied.
            Dim Ag As Double = Slice.Contours(1).calcArea
            Dim Ast As Double = 0
            If Me.Rebars IsNot Nothing Then
                For j As Integer = 0 To Me.Rebars.GetUpperBound(0)
                    Ast += Me.Rebars(j).NodeMaterial.SteelArea
                Next
            End If
            Dim Asti As Double, Afy As Double, fy2 As Double = 0

            If Me.SecondaryRebars IsNot Nothing Then
                For j As Integer = 0 To Me.SecondaryRebars.GetUpperBound(0)
                    Asti += Me.SecondaryRebars(j).NodeMaterial.SteelArea
                    Afy += Me.SecondaryRebars(j).Compression
                Next
            End If

            ' Assumes Section.SteelBeams has at least Slices.Count entries. Interior steel has Fc
            ' deducted from Fy, so the concrete it displaces is not counted twice.
            If Slices.Count > 0 Then
                For j As Integer = 0 To Slices.Count - 1
                    If Section.SteelBeams(j).IsInterior = False Then
                        fy2 += Section.SteelBeams(j).SteelSection.Fy * Section.SteelBeams(j).SteelSection.A
                    Else
                        fy2 += (Section.SteelBeams(j).SteelSection.Fy - Fc) * Section.SteelBeams(j).SteelSection.A
                    End If
                Next
            End If
            ' The factor starts at 0.65 and rises to 0.75 for the matching stress type. Any
            ' secondary steel sets it to 0.85, overriding both.
            Dim B1 As Double = 0.65
            If StressType = BinaryResources.GetDouble(3) Then B1 = 0.75
            If Asti > 0 Then B1 = 0.85
            ' For example, with Ag = 100000, Ast = 2000, Fc = 30, BarPhi = 400, no other steel, a
            ' unit factor of 1 and B1 = 0.65, the result is 0.52 × 3299000 = 1715480.
            ACI_ReturnMaxCompression = B1 * 0.8 * ((0.85 * Fc * (Ag - Ast - Asti) + BarPhi * Ast + fy2) * CountryLookup.GeneralInfo().ac - Afy)
        End Function

        ''' <summary>
        ''' Converts Fc into the unit of material table entry 1 unless the unit system matches the
        ''' resource value. It then gives 0.8 up to 50 and falls by 1/400 per unit up to 90, so 70
        ''' gives 0.75. Above 90 the result is 0.
        ''' </summary>
        Public Function EC2_ReturnBlockLamda(ByRef FcPr As Double, ByRef Project As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Fc As Double = FcPr
            If Project.UnitSystem <> BinaryResources.GetInt(3) Then Fc = Fc * UnitConversions.MaterialTable(Project.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d
            If Fc <= 50 Then
                EC2_ReturnBlockLamda = 0.8
            ElseIf Fc > 50 And Fc <= 90 Then
                EC2_ReturnBlockLamda = 0.8 - ((Fc - 50) / 400)
            End If
        End Function

        ''' <summary>
        ''' Uses the same conversion and ranges as EC2_ReturnBlockLamda. The value falls from 1 by
        ''' 1/200 per unit above 50, so 70 gives 0.9, and above 90 it returns 0.
        ''' </summary>
        Public Function EC2_ReturnBlock_n(ByRef FcPr As Double, ByRef Project As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Fc As Double = FcPr
            If Project.UnitSystem <> BinaryResources.GetInt(3) Then Fc = Fc * UnitConversions.MaterialTable(Project.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d
            If Fc <= 50 Then
                EC2_ReturnBlock_n = 1
            ElseIf Fc > 50 And Fc <= 90 Then
                EC2_ReturnBlock_n = 1 - ((Fc - 50) / 200)
            End If
        End Function

        ''' <summary>
        ''' Scales every point of the envelope by its own strength factor. It must run only once per
        ''' envelope, because Capacities and Strains are multiplied in place and a second call would
        ''' apply the factors again.
        ''' </summary>
        Public Sub AS3600_2018_AdjustForPHI(ByRef PT As sNodeCl, ByRef MOCTCC As sNodeCl, ByRef MOCLCC As sNodeCl, ByRef MOCRCC As sNodeCl, ByRef MOCBCC As sNodeCl,
                                            ByRef Tlflag As Boolean, ByRef Tlfbg As Boolean, ByRef Mym As MaterialRoutines.Material, ByRef material As MaterialRoutines.Material,
                                            ByRef Code As ConcreteCodeDefaults.ConcreteCode, ByRef Section As SectionModule.ConcreteSection,
                                            ByRef Project As ProjectInfoHelper.ProjectInfo2)

            If Me.Capacities IsNot Nothing Then
                Dim PtTo As Double = PTensionMax(Mym, material, Code, Section, Project)
                Dim PtAx As Double = PaxialMax(Mym, material, Code, Section, Project)
                AS3600_2018_Kuo(PT, MOCTCC, MOCLCC, MOCRCC, MOCBCC, Tlflag, Tlfbg)
                Dim pndx As Double, AxDst As Double = GeometryHelpers.Node_DistancePlan(MOCTCC, MOCBCC)
                Dim EndDst As Double = GeometryHelpers.Node_DistancePlan(MOCTCC, MOCBCC), WidLin As Double = GeometryHelpers.Node_DistancePlan(MOCTCC, MOCLCC)
                Dim AxEc As Double = GeometryHelpers.Node_DistancePlan(MOCTCC, MOCBCC) / WidLin, EndEC As Double = GeometryHelpers.Node_DistancePlan(MOCLCC, MOCRCC) / WidLin

                Dim tpndx As Double, MyNuo As Double = AS3600_2018_ReturnNuo(CountryLookup.Concrete(ConcMatIndex).Fc, CountryLookup.RebarSteel(RebarMatIndex).Fb, 0, Section, Project)
                ' An active point with non-positive strain is measured from MOCTCC over AxDst, and
                ' any other active point from MOCLCC over EndDst. Inactive points use 1, which
                ' gives the lowest factor, 0.65.
                For i As Integer = 0 To Me.Capacities.GetUpperBound(0)
                    If Me.IsActive(i) = True Then
                        If Me.Strains(i) <= 0 Then
                            pndx = GeometryHelpers.Node_DistancePlan(MOCTCC, Me.Nodes(i)) / AxDst
                        Else
                            pndx = GeometryHelpers.Node_DistancePlan(MOCLCC, Me.Nodes(i)) / EndDst
                        End If
                    Else
                        pndx = 1
                    End If

                    ' The factor is taken from the unscaled capacity before the multiplication
                    ' below. It is also saved in Curvatures.
                    tpndx = AS3600_2018_PHI(pndx, Capacities(i), PtTo, PtAx)
                    Curvatures(i) = tpndx

                    Me.Capacities(i) *= tpndx
                    ' After scaling, each capacity is capped at the value MyNuo computed for the
                    ' current concrete and rebar materials.
                    Capacities(i) = Math.Min(Capacities(i), MyNuo)

                    Me.Strains(i) *= tpndx

                Next
            End If
        End Sub

        ''' <summary>
        ''' Each ratio is used only when its flag is set. If both ratios are 0, it returns 1;
        ''' otherwise it returns the larger ratio.
        ''' </summary>
        Public Function AS3600_2018_Kuo(ByRef PT As sNodeCl, ByRef MOCTCC As sNodeCl, ByRef MOCLCC As sNodeCl, ByRef MOCRCC As sNodeCl, ByRef MOCBCC As sNodeCl,
                                        ByRef Tlflag As Boolean, ByRef Tlfbg As Boolean) As Double

            Dim kl1 As Double
            If Tlflag = True Then kl1 = GeometryHelpers.Node_DistancePlan(MOCRCC, PT) / GeometryHelpers.Node_DistancePlan(MOCTCC, PT)
            Dim kl2 As Double
            If Tlfbg = True Then kl2 = GeometryHelpers.Node_DistancePlan(MOCBCC, PT) / GeometryHelpers.Node_DistancePlan(MOCLCC, PT)
            If kl1 = 0 And kl2 = 0 Then
                AS3600_2018_Kuo = 1
            Else
                AS3600_2018_Kuo = Math.Max(kl1, kl2)
            End If
        End Function

        Public Function AS3600_2018_PHI(ByRef pndx As Double, ByRef NDDFORCE As Double, ByRef PnMomTensL As Double, ByRef PnMomTensR As Double) As Double
            ' The base factor falls linearly with pndx and is clamped to 0.65 to 0.85. For
            ' example, pndx = 0 gives 0.85 and pndx = 0.5 gives 0.698.
            Dim phiL As Double = 1.24 - 13 * pndx / 12
            phiL = Math.Min(Math.Max(phiL, 0.65), 0.85)
            If NDDFORCE = 0 Then
                AS3600_2018_PHI = phiL
            Else
                Dim phiu As Double = phiL
                ' A negative force moves the factor toward 0.85 in proportion to its share of
                ' PnMomTensL, so half of it takes 0.698 to 0.774. A positive force moves it toward
                ' 0.65 as its share of PnMomTensR approaches 1, so a share of 0.4 gives 0.679.
                If NDDFORCE < 0 Then
                    phiu = phiL + ((0.85 - phiL) * Math.Abs(NDDFORCE / PnMomTensL))
                Else
                    phiu = 0.65 + ((phiL - 0.65) * (1 - Math.Abs(NDDFORCE / PnMomTensR)))
                End If
                AS3600_2018_PHI = phiu
            End If
        End Function

        Public Function AS3600_2018_Alpha2(ByRef FCP As Double, ByRef Project As ProjectInfoHelper.ProjectInfo2, ByRef MyCase As Integer) As Double

            Dim fc As Double = FCP
            ' Converts fc into the unit of material table entry 1 for any unit system other than
            ' 1.
            If Project.UnitSystem <> 1 Then fc *= UnitConversions.MaterialTable(Project.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d

            ' The factor is 0.85 - 0.0015 fc with a floor of 0.67. For example, fc = 50 gives
            ' 0.775 and fc = 150 gives 0.67. The listed cases then scale it by a factor from the
            ' resource table.
            AS3600_2018_Alpha2 = 0.85 - (0.0015 * fc)
            AS3600_2018_Alpha2 = Math.Max(AS3600_2018_Alpha2, 0.67)

            Select Case MyCase

                Case BinaryResources.GetInt(15), BinaryResources.GetInt(18) To BinaryResources.GetInt(18) + 1
                    AS3600_2018_Alpha2 = AS3600_2018_Alpha2 * BinaryResources.GetDouble(248)

            End Select

        End Function

        Public Function AS3600_2018_gamma(ByRef FCP As Double, ByRef Project As ProjectInfoHelper.ProjectInfo2) As Double

            Dim fc As Double = FCP
            If Project.UnitSystem <> 1 Then fc *= UnitConversions.MaterialTable(Project.UnitSystem - 1).d / UnitConversions.MaterialTable(1).d

            ' The factor is 0.97 - 0.0025 fc with a floor of 0.67. For example, fc = 40 gives 0.87
            ' and fc = 150 gives 0.67.
            AS3600_2018_gamma = Math.Max(0.97 - (0.0025 * fc), 0.67)

        End Function

    End Class

End Module
