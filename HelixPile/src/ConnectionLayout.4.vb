Partial Module ConnectionLayout
    Partial Class SteelConnection

        ''' <summary>
        ''' Builds a string grid in which the first index picks the field and the second picks the
        ''' column. Column 0 (CI's default) holds field labels, the next column holds header text
        ''' built partly from UN strings, and each later column holds one connection. With
        ''' ShowResults every connection gets a column; otherwise only those whose SectionModulus is
        ''' within tolerance of targetModulus get one, and count is recomputed from those matches so
        ''' the grid fits them.
        ''' </summary>
        Public Shared Function PrepareSummaryTableReport(ByRef UN As ProjectInfoHelper.ProjectInfo2, ByRef SCS As List(Of SteelConnection), ByRef ShowResults As Boolean, ByRef targetModulus As Double, ByRef GI As CountryLookup.ProjectModel) As String(,)
            Dim count As Integer = SCS.Count
            ' This filtered count uses the same tolerance test as the Else loop below. If the two
            ' tests ever differed, columns would be left empty or writes would run past the array
            ' bound.
            If Not ShowResults Then
                count = BinaryResources.GetInt(1)
                For Each V In SCS
                    If GeometryHelpers.VAL_IsWithinTolerance(V.SectionModulus, targetModulus, BinaryResources.GetDouble(17)) Then count = count + BinaryResources.GetInt(0)
                Next
            End If
            ' The size of the first dimension comes from a resource value, and every field index
            ' used below must stay under it.
            Dim S(BinaryResources.GetInt(22) - 1, count + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As String
            Dim CI As Integer
            'column cells indices
            S(BinaryResources.GetInt(1), CI) = TextDecoder.Decode("", 61142)
            S(BinaryResources.GetInt(0), CI) = TextDecoder.Decode("", 59259)
            S(BinaryResources.GetInt(3), CI) = TextDecoder.Decode("", 63600)
            S(BinaryResources.GetInt(2), CI) = TextDecoder.Decode("", 62609)
            S(BinaryResources.GetInt(15), CI) = TextDecoder.Decode("", 63390)
            S(BinaryResources.GetInt(16), CI) = TextDecoder.Decode("", 59559)
            S(BinaryResources.GetInt(17), CI) = TextDecoder.Decode("", 62213)
            S(BinaryResources.GetInt(18), CI) = TextDecoder.Decode("", 62844)
            S(BinaryResources.GetInt(19), CI) = TextDecoder.Decode("", 62844)
            S(BinaryResources.GetInt(20), CI) = TextDecoder.Decode("", 61637)
            S(BinaryResources.GetInt(21), CI) = TextDecoder.Decode("", 58638)
            ' From here each column step uses the resource increment, the same one used when
            ' sizing count.
            CI = CI + BinaryResources.GetInt(0)
            S(BinaryResources.GetInt(1), CI) = TextDecoder.Decode("", 62554)
            S(BinaryResources.GetInt(0), CI) = TextDecoder.Decode("", 61142)
            S(BinaryResources.GetInt(3), CI) = TextDecoder.Decode("", 63225)
            S(BinaryResources.GetInt(2), CI) = TextDecoder.Decode("", 62850) + UN.Panel + TextDecoder.Decode("", 57542)
            S(BinaryResources.GetInt(15), CI) = TextDecoder.Decode("", 62850) + UN.Finish + TextDecoder.Decode("", 57542)
            S(BinaryResources.GetInt(16), CI) = TextDecoder.Decode("", 62850) + UN.Finish + TextDecoder.Decode("", 57542)
            S(BinaryResources.GetInt(17), CI) = TextDecoder.Decode("", 58499)
            S(BinaryResources.GetInt(18), CI) = TextDecoder.Decode("", 58777)
            S(BinaryResources.GetInt(19), CI) = TextDecoder.Decode("", 62213)
            S(BinaryResources.GetInt(20), CI) = TextDecoder.Decode("", 58638)
            S(BinaryResources.GetInt(21), CI) = TextDecoder.Decode("", 61353)

            If ShowResults Then
                For Each j In SCS
                    CI = CI + BinaryResources.GetInt(0)
                    S(BinaryResources.GetInt(1), CI) = j.NAME
                    S(BinaryResources.GetInt(0), CI) = WalerAnalysis.Waler.ReturnFromTag(GI.Walers, j.WALER_TAG).Name
                    ' STRUT_TAG is looked up in the strut list when STRUT_TAG_TYPE is 0 and in the
                    ' waler list for the other handled type. Any other type leaves this cell
                    ' empty.
                    Select Case j.STRUT_TAG_TYPE
                        Case 0
                            S(BinaryResources.GetInt(3), CI) = (TextDecoder.Decode("", 57656) & StrutHelpers.Strut.ReturnFromTag(GI.Struts, j.STRUT_TAG).Name)
                        Case BinaryResources.GetInt(0)
                            S(BinaryResources.GetInt(3), CI) = (TextDecoder.Decode("", 62746) & WalerAnalysis.Waler.ReturnFromTag(GI.Walers, j.STRUT_TAG).Name)
                    End Select
                    ' Numeric results are rounded and then stored in the String array through VB's
                    ' implicit conversion.
                    S(BinaryResources.GetInt(2), CI) = (Math.Round(j.SectionModulus, BinaryResources.GetInt(2)))
                    S(BinaryResources.GetInt(15), CI) = (Math.Round(j.BaseWeld, UN.Alignment + BinaryResources.GetInt(0)))
                    S(BinaryResources.GetInt(16), CI) = (Math.Round(j.ReturnWeldLength(), UN.Alignment))
                    S(BinaryResources.GetInt(17), CI) = (j.ReturnStiffenerDescribe(UN))
                    S(BinaryResources.GetInt(18), CI) = (Math.Round(j.WeldStressRatioMax, BinaryResources.GetInt(2)))
                    S(BinaryResources.GetInt(19), CI) = (Math.Round(j.StiffenerCheckMax, BinaryResources.GetInt(2)))
                    ' This cell shows the larger of the member and shear axial checks, so each
                    ' connection is reported by its governing connector check.
                    S(BinaryResources.GetInt(20), CI) = (Math.Round(Math.Max(j.ConnectorAxialMemberStressCheckMax, j.ConnectorAxialShearStressCheckMax), BinaryResources.GetInt(2)))
                    ' The stub description reads the global GeneralInfo rather than the GI
                    ' parameter.
                    S(BinaryResources.GetInt(21), CI) = j.ReturnStubConnectorDescription(CountryLookup.Project3D.GeneralInfo)

                Next
            Else
                ' Uses the same cell layout as the ShowResults branch, except that the strut
                ' column carries the bare name without the decoded prefix.
                For Each j In SCS
                    If GeometryHelpers.VAL_IsWithinTolerance(j.SectionModulus, targetModulus, BinaryResources.GetDouble(17)) Then
                        CI = CI + BinaryResources.GetInt(0)
                        S(BinaryResources.GetInt(1), CI) = j.NAME
                        S(BinaryResources.GetInt(0), CI) = WalerAnalysis.Waler.ReturnFromTag(GI.Walers, j.WALER_TAG).Name
                        Select Case j.STRUT_TAG_TYPE
                            Case 0
                                S(BinaryResources.GetInt(3), CI) = (StrutHelpers.Strut.ReturnFromTag(GI.Struts, j.STRUT_TAG).Name)
                            Case BinaryResources.GetInt(0)
                                S(BinaryResources.GetInt(3), CI) = (WalerAnalysis.Waler.ReturnFromTag(GI.Walers, j.STRUT_TAG).Name)
                        End Select
                        S(BinaryResources.GetInt(2), CI) = (Math.Round(j.SectionModulus, BinaryResources.GetInt(2)))
                        S(BinaryResources.GetInt(15), CI) = (Math.Round(j.BaseWeld, UN.Alignment + BinaryResources.GetInt(0)))
                        S(BinaryResources.GetInt(16), CI) = (Math.Round(j.ReturnWeldLength(), UN.Alignment))
                        S(BinaryResources.GetInt(17), CI) = (j.ReturnStiffenerDescribe(UN))
                        S(BinaryResources.GetInt(18), CI) = (Math.Round(j.WeldStressRatioMax, BinaryResources.GetInt(2)))
                        S(BinaryResources.GetInt(19), CI) = (Math.Round(j.StiffenerCheckMax, BinaryResources.GetInt(2)))
                        S(BinaryResources.GetInt(20), CI) = (Math.Round(Math.Max(j.ConnectorAxialMemberStressCheckMax, j.ConnectorAxialShearStressCheckMax), BinaryResources.GetInt(2)))
                        S(BinaryResources.GetInt(21), CI) = j.ReturnStubConnectorDescription(CountryLookup.Project3D.GeneralInfo)


                    End If
                Next
            End If


            Return S

        End Function
        ''' <summary>
        ''' Builds a small grid for one stage result: a label column at ci 0, then one column each
        ''' for stub axial member strength, axial shear strength and weld resistance. Each of those
        ''' columns holds a label, a text built around UN.Material, the capacity rounded to UN.Style
        ''' digits and its check ratio.
        ''' </summary>
        Public Function PrepareStubResultsTable(ByRef UN As ProjectInfoHelper.ProjectInfo2, ByRef STR As SteelConnectionModule.SteelConnectionDeepResults) As String(,)
            Dim T(BinaryResources.GetInt(15) - 1, BinaryResources.GetInt(15) - 1) As String
            Dim ci As Integer
            T(BinaryResources.GetInt(1), ci) = TextDecoder.Decode("", 60937)
            T(BinaryResources.GetInt(0), ci) = TextDecoder.Decode("", 58380)
            T(BinaryResources.GetInt(3), ci) = TextDecoder.Decode("", 58330)
            T(BinaryResources.GetInt(2), ci) = TextDecoder.Decode("", 61746)
            ci = ci + BinaryResources.GetInt(0)
            T(BinaryResources.GetInt(1), ci) = TextDecoder.Decode("", 62258)
            T(BinaryResources.GetInt(0), ci) = TextDecoder.Decode("", 58162) & UN.Material & TextDecoder.Decode("", 59843)
            T(BinaryResources.GetInt(3), ci) = (Math.Round(STR.RES.Stub_AxialMemberStrength, UN.Style))
            T(BinaryResources.GetInt(2), ci) = (Math.Round(STR.RES.Stub_AxialMemberStressCheck, BinaryResources.GetInt(2)))
            ci = ci + BinaryResources.GetInt(0)
            T(BinaryResources.GetInt(1), ci) = TextDecoder.Decode("", 61180)
            T(BinaryResources.GetInt(0), ci) = TextDecoder.Decode("", 58162) & UN.Material & TextDecoder.Decode("", 59843)
            T(BinaryResources.GetInt(3), ci) = (Math.Round(STR.RES.Stub_AxialShearStrength, UN.Style))
            T(BinaryResources.GetInt(2), ci) = (Math.Round(STR.RES.Stub_AxialShearStrengthCheck, BinaryResources.GetInt(2)))
            ci = ci + BinaryResources.GetInt(0)
            T(BinaryResources.GetInt(1), ci) = TextDecoder.Decode("", 62433)
            T(BinaryResources.GetInt(0), ci) = TextDecoder.Decode("", 58162) & UN.Material & TextDecoder.Decode("", 59843)
            T(BinaryResources.GetInt(3), ci) = (Math.Round(STR.RES.Stub_WeldResistanceProvided, UN.Style))
            T(BinaryResources.GetInt(2), ci) = (Math.Round(STR.RES.Stub_WeldResistanceStressCheck, BinaryResources.GetInt(2)))
            Return T
        End Function
        ''' <summary>
        ''' After the header column, adds one column per strut weld holding a running number from
        ''' ci, the weld length rounded to UN.Alignment digits, and the LocationDescription text for
        ''' its SideIndex.
        ''' </summary>
        Public Function PrepareWeldTable(ByRef UN As ProjectInfoHelper.ProjectInfo2) As String(,)
            ' ci first sizes the array from StrutWelds.Count, then is reset and reused as the
            ' column counter.
            Dim ci As Integer = StrutWelds.Count - BinaryResources.GetInt(0)
            Dim T(BinaryResources.GetInt(2) - 1, ci + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As String
            T(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60068)
            T(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60111) + UN.Finish + TextDecoder.Decode("", 57828)
            T(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 62371)
            ci = 0
            For Each W In StrutWelds
                ci = ci + BinaryResources.GetInt(0)
                T(BinaryResources.GetInt(1), ci) = (ci)
                T(BinaryResources.GetInt(0), ci) = Math.Round(W.L, UN.Alignment)
                T(BinaryResources.GetInt(3), ci) = (Global.HelixPile.SteelConnection.Weld.LocationDescription(W.SideIndex))
            Next
            Return T
        End Function
        ''' <summary>
        ''' Lays out the stiffener equations of one stage result in columns. A header column comes
        ''' first, then a fixed column whose texts embed NextPerimeterIndex, then one column per
        ''' STIFFEQ entry. Each entry column holds the resistance and the tension and compression
        ''' forces, rounded to the project's RoundingDigits.
        ''' </summary>
        Public Function PrepareStiffenerResultTable(ByVal ST As SteelConnectionModule.SteelConnectionDeepResults) As String(,)
            Dim ci As Integer = ST.RES.STIFFEQ.Count

            Dim T(BinaryResources.GetInt(16) - 1, ci + BinaryResources.GetInt(0) + BinaryResources.GetInt(0) - 1) As String
            T(BinaryResources.GetInt(1), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59953)
            T(BinaryResources.GetInt(0), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61145)
            T(BinaryResources.GetInt(3), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 58906)
            T(BinaryResources.GetInt(2), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59782)
            T(BinaryResources.GetInt(15), BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59010)
            ci = 0
            ci = ci + BinaryResources.GetInt(0)
            T(BinaryResources.GetInt(1), ci) = TextDecoder.Decode("", 61447)
            ' NextPerimeterIndex is read from the global CountryLookup.Project3D.GeneralInfo
            ' rather than a parameter, so this column depends on that shared state.
            T(BinaryResources.GetInt(0), ci) = TextDecoder.Decode("", 58040) & CountryLookup.Project3D.GeneralInfo.NextPerimeterIndex & TextDecoder.Decode("", 63327)
            T(BinaryResources.GetInt(3), ci) = TextDecoder.Decode("", 61984) & CountryLookup.Project3D.GeneralInfo.NextPerimeterIndex & TextDecoder.Decode("", 63327)
            T(BinaryResources.GetInt(2), ci) = TextDecoder.Decode("", 61984) & CountryLookup.Project3D.GeneralInfo.NextPerimeterIndex & TextDecoder.Decode("", 63327)
            T(BinaryResources.GetInt(15), ci) = TextDecoder.Decode("", 63601)
            For Each ij In ST.RES.STIFFEQ
                ci = ci + BinaryResources.GetInt(0)
                T(BinaryResources.GetInt(1), ci) = ij.EquationName
                T(BinaryResources.GetInt(0), ci) = (Math.Round(ij.ResistanceProvided, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                T(BinaryResources.GetInt(3), ci) = (Math.Round(ij.StiffenerForceReqT, CountryLookup.Project3D.GeneralInfo.RoundingDigits))
                T(BinaryResources.GetInt(2), ci) = (Math.Round(ij.StiffenerForceReqC, CountryLookup.Project3D.GeneralInfo.RoundingDigits))

                ' StiffenersRequired of -1 overwrites the three numeric cells and the status cell
                ' with one placeholder text. Values 0 and 1 set only the status cell, and any
                ' other value leaves the status cell as Nothing.
                Select Case ij.StiffenersRequired
                    Case -1
                        T(BinaryResources.GetInt(0), ci) = TextDecoder.Decode("", 61493)
                        T(BinaryResources.GetInt(3), ci) = TextDecoder.Decode("", 61493)
                        T(BinaryResources.GetInt(2), ci) = TextDecoder.Decode("", 61493)
                        T(BinaryResources.GetInt(15), ci) = TextDecoder.Decode("", 61493)
                    Case 0
                        T(BinaryResources.GetInt(15), ci) = TextDecoder.Decode("", 57615)
                    Case 1
                        T(BinaryResources.GetInt(15), ci) = TextDecoder.Decode("", 62466)
                End Select
            Next

            Return T
        End Function
        ''' <summary>
        ''' Returns True for any STRUT_TAG_TYPE other than 0. For 0 it looks up the strut by tag and
        ''' defers to the overload below.
        ''' </summary>
        Public Function HasStubConnection(ByRef A As CountryLookup.ProjectModel) As Boolean
            ' Do We Have a Stub Connection?
            Select Case STRUT_TAG_TYPE
                Case 0
                    Return HasStubConnection(StrutHelpers.Strut.ReturnFromTag(A.Struts, STRUT_TAG), A)
                Case 1
                    Return True
            End Select
            Return True
        End Function
        ''' <summary>
        ''' A corner beam of type GT_WalingStub or GT_NONE always counts as a stub connection, with
        ''' the corner chosen by the strut's SP_Index. Otherwise ConnectionBeamType decides:
        ''' StageZeroIndex gives True, DefaultCount, StageTwoIndex and 3 give False, and any other
        ''' value falls through to True.
        ''' </summary>
        Public Function HasStubConnection(ByRef A As StrutHelpers.Strut, ByRef AA As CountryLookup.ProjectModel) As Boolean
            ' Do We Have a Stub Connection?
            Select Case AA.Corners(A.SP_Index).BeamData.Type
                Case SteelBeamXml.SteelBeamSection.GeneralType.GT_WalingStub, SteelBeamXml.SteelBeamSection.GeneralType.GT_NONE
                    Return True
                Case Else
                    Select Case ConnectionBeamType
                        Case StageZeroIndex
                            Return True
                        Case DefaultCount
                            Return False
                        Case StageTwoIndex, 3
                            Return False
                    End Select
            End Select
            Return True
        End Function
        ''' <summary>
        ''' Starts from the flange width bf of the waler's section. For a strut-type connection it
        ''' replaces bf with the width of the bearing plate at whichever strut end meets this waler,
        ''' keeping bf if no plate matches the tag. Other STRUT_TAG_TYPE values return bf unchanged.
        ''' </summary>
        Public Function ConnectionDepthLimit(ByRef W As List(Of WalerAnalysis.Waler), ByRef S As List(Of WaleSectionModule.WaleSection), ByRef A As CountryLookup.ProjectModel) As Double
            Dim DCSA As Double = 0
            Dim WOBJ As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(W, WALER_TAG)
            DCSA = S(WOBJ.WL_Index).BM.bf
            Select Case STRUT_TAG_TYPE
                Case 0
                    Dim SOBJSUP As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(A.Struts, STRUT_TAG)
                    ' IsAtStartOfStrut decides whether the start or the end plate tag is used.
                    If IsAtStartOfStrut(SOBJSUP, W) Then
                        Dim SPOBJA As SlopeStability2.BearingPlate
                        SPOBJA = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(A.BearingPlates, SOBJSUP.AttachedStartPlateTag)
                        If SPOBJA IsNot Nothing Then
                            DCSA = SPOBJA.Width
                        End If
                    Else
                        Dim SPOBJA As SlopeStability2.BearingPlate
                        SPOBJA = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(A.BearingPlates, SOBJSUP.AttachedEndPlateTag)
                        If SPOBJA IsNot Nothing Then
                            DCSA = SPOBJA.Width
                        End If
                    End If
                Case BinaryResources.GetInt(0)
            End Select
            Return DCSA
        End Function

        ''' <summary>
        ''' Adds a base plate weld for SideIndex when none exists, clearing the list first if Clear
        ''' is set. Otherwise it updates the existing weld's length in place. Clear has no effect on
        ''' the update path, and an existing weld keeps its Throat rather than taking BaseWeld.
        ''' </summary>
        Public Sub AddOrAdjustMatchingBasePlateWeld(ByRef Length As Double, ByRef SideIndex As Integer, ByVal Clear As Boolean)
            If IncludesBasePlateWeldOnSide(SideIndex) = False Then
                If Clear Then BasePlateWelds.Clear()
                Dim W As New Global.HelixPile.SteelConnection.Weld
                W.Use = 1
                W.Throat = BaseWeld
                W.L = Length
                W.SideIndex = SideIndex
                BasePlateWelds.Add(W)
            Else
                Dim matchingWeld As Global.HelixPile.SteelConnection.Weld = ReturnMatchingBasePlateWeld(SideIndex)
                matchingWeld.Use = 1
                matchingWeld.L = Length
                matchingWeld.SideIndex = SideIndex
            End If

        End Sub
        ''' <summary>
        ''' Fills section properties of a solid rectangle from two dimensions. Properties about x
        ''' raise Dim1 to the power and those about y raise DIM2; area is the product, D and tw are
        ''' both set to Dim1, and J is combined from Ixx and Iyy.
        ''' </summary>
        Public Sub SetPlateBeamProperties(ByRef A As SteelBeamXml.SteelBeamSection, ByRef Dim1 As Double, ByRef DIM2 As Double)

            A.Ixx = Dim1 ^ BinaryResources.GetDouble(43) * DIM2 / BinaryResources.GetDouble(95)
            A.Iyy = Dim1 * DIM2 ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95)
            A.Sxx = Dim1 ^ BinaryResources.GetDouble(11) * DIM2 / BinaryResources.GetDouble(92)
            A.Syy = Dim1 * DIM2 ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(95)
            A.Zxx = Dim1 ^ BinaryResources.GetDouble(11) * DIM2 / BinaryResources.GetDouble(15)
            A.Zyy = Dim1 * DIM2 ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
            A.A = Dim1 * DIM2
            A.J = Math.Sqrt(A.Ixx ^ BinaryResources.GetDouble(11) + A.Iyy ^ BinaryResources.GetDouble(11))
            A.D = Dim1
            A.tw = Dim1
            A.rX = Math.Sqrt(A.Ixx / A.A)
            A.rY = Math.Sqrt(A.Iyy / A.A)
        End Sub
        ''' <summary>
        ''' Returns a brush colored from the larger of the stub shear and member checks for
        ''' ActiveStage. That happens only when CLRM is True, the Teh flag at the resource index is
        ''' set, and RES has an entry for that stage; otherwise it returns a plain GL_COLORSCALE
        ''' brush. Each call creates a new SolidBrush, which the caller must dispose.
        ''' </summary>
        Public Function ReturnStubStressColor(ByRef GL_COLORSCALE As Color, ByRef ActiveStage As Integer, ByRef Teh() As Boolean, ByRef CLRM As Boolean) As SolidBrush
            If CLRM = True Then
                If Teh(BinaryResources.GetInt(71)) Then
                    Dim SDS As SteelConnectionModule.SteelConnectionDeepResults = SteelConnectionModule.SteelConnectionDeepResults.ReturnBasedOnStageNumber(RES, ActiveStage)

                    If SDS IsNot Nothing Then
                        Return New SolidBrush(UnitConversions.interpolatedColor(Math.Max(SDS.RES.Stub_AxialShearStrengthCheck, SDS.RES.Stub_AxialMemberStressCheck)))
                    End If
                End If
            End If
            Return New SolidBrush(GL_COLORSCALE)
        End Function
        ''' <summary>
        ''' The result is (k·H·tan|AngHOR| + Stub_C)·UN.Span, where H is the strut's plan width
        ''' times UN.Scale and k is a resource value. Taking the absolute angle makes a negative
        ''' AngHOR give the same distance as a positive one of equal size.
        ''' </summary>
        Public Function ReturnDistanceForStub(ByRef UN As ProjectInfoHelper.ProjectInfo2, ByRef Waler As StrutHelpers.Strut, ByRef ZA As CountryLookup.ProjectModel) As Double
            Dim H As Double = Beam.D
            Dim AngHORR As Double = Math.Abs(GeometryHelpers.ToRadians(AngHOR))
            H = (Waler.PlanWidth(ZA) * UN.Scale)
            Return (BinaryResources.GetDouble(17) * H * Math.Tan(AngHORR) + Stub_C) * UN.Span
        End Function
        ''' <summary>
        ''' Maps WeldDesignation to one of two decoded texts; any other value gives an empty string.
        ''' </summary>
        Public Function ReturnWeldDescription() As String

            Select Case WeldDesignation
                Case 0
                    Return TextDecoder.Decode("", 59507)
                Case BinaryResources.GetInt(0)
                    Return TextDecoder.Decode("", 61257)
            End Select
            Return ""
        End Function
        ''' <summary>
        ''' Picks the stage whose stub member or weld check exceeds the running maximum, which is
        ''' tracked over both checks. For example, stages with (member 0.8, weld 1.1) then (0.9,
        ''' 0.5) select the first, because neither 0.9 nor 0.5 exceeds 1.1. StubStressCheck starts
        ''' at 0, so if no check is above zero the result is Nothing.
        ''' </summary>
        Public Function ReturnCriticalStubStage() As SteelConnectionModule.SteelConnectionDeepResults
            Dim StubStressCheck As Double
            Dim CritStage As Integer = -1

            For Each b In RES
                If b.RES.Stub_AxialMemberStressCheck > StubStressCheck Or b.RES.Stub_WeldResistanceStressCheck > StubStressCheck Then
                    CritStage = b.StageNumber
                    StubStressCheck = Math.Max(StubStressCheck, b.RES.Stub_AxialMemberStressCheck)
                    StubStressCheck = Math.Max(StubStressCheck, b.RES.Stub_WeldResistanceStressCheck)
                End If
            Next
            If CritStage = -1 Then Return Nothing
            Return SteelConnectionModule.SteelConnectionDeepResults.ReturnBasedOnStageNumber(RES, CritStage)
        End Function
        ''' <summary>
        ''' Uses the same selection as ReturnCriticalStubStage but on WeldsStressRatio alone. On
        ''' equal ratios the earlier stage is kept, because the test is strictly greater.
        ''' </summary>
        Public Function ReturnCriticalStrutWeldStage() As SteelConnectionModule.SteelConnectionDeepResults
            Dim StubStressCheck As Double
            Dim CritStage As Integer = -1

            For Each b In RES
                If b.RES.WeldsStressRatio > StubStressCheck Then
                    CritStage = b.StageNumber
                    StubStressCheck = (b.RES.WeldsStressRatio)
                End If
            Next
            If CritStage = -1 Then Return Nothing
            Return SteelConnectionModule.SteelConnectionDeepResults.ReturnBasedOnStageNumber(RES, CritStage)
        End Function
        ''' <summary>
        ''' Selects the stage with the largest stiffener StressCheck, returning Nothing if none is
        ''' above zero.
        ''' </summary>
        Public Function ReturnCriticalStiffenerStage() As SteelConnectionModule.SteelConnectionDeepResults
            Dim StubStressCheck As Double
            Dim CritStage As Integer = -1

            For Each b In RES
                If b.RES.StiffStageSummary.StressCheck > StubStressCheck Then
                    CritStage = b.StageNumber
                    StubStressCheck = (b.RES.StiffStageSummary.StressCheck)
                End If
            Next
            If CritStage = -1 Then Return Nothing
            Return SteelConnectionModule.SteelConnectionDeepResults.ReturnBasedOnStageNumber(RES, CritStage)

        End Function
        ''' <summary>
        ''' Moves stiffener nodes and paths and the paths of strut, connector and base plate welds.
        ''' Each point is rotated about BasePoint by Angle first and then shifted by the
        ''' translation, so the shift itself is not rotated.
        ''' </summary>
        Public Sub TransposeAndRotate(ByRef OriginTranslationXMod As Double, ByRef OriginTranslationYMod As Double, ByRef BasePoint As NodeTools.Node, ByRef Angle As Double)
            For Each sa As Global.HelixPile.SteelConnection.StiffenerPlate In Stiffeners
                ' Stiffeners also carry end nodes N1 and N2, which move the same way as their path
                ' points.
                GeometryHelpers.Rotate_Coordinates(sa.N1.X, sa.N1.Y, BasePoint.X, BasePoint.Y, Angle)
                GeometryHelpers.Rotate_Coordinates(sa.N2.X, sa.N2.Y, BasePoint.X, BasePoint.Y, Angle)
                sa.N1.X += OriginTranslationXMod
                sa.N1.Y += OriginTranslationYMod
                sa.N2.X += OriginTranslationXMod
                sa.N2.Y += OriginTranslationYMod
                For Each pt As SlabReinforcement.SlabPoint In sa.Path
                    GeometryHelpers.Rotate_Coordinates(pt.X, pt.Y, BasePoint.X, BasePoint.Y, Angle)
                    pt.X += OriginTranslationXMod
                    pt.Y += OriginTranslationYMod
                Next
            Next


            For Each WL As Global.HelixPile.SteelConnection.Weld In StrutWelds
                For Each Pts As SlabReinforcement.SlabPoint In WL.Path
                    GeometryHelpers.Rotate_Coordinates(Pts.X, Pts.Y, BasePoint.X, BasePoint.Y, Angle)
                    Pts.X += OriginTranslationXMod
                    Pts.Y += OriginTranslationYMod
                Next
            Next
            For Each WL As Global.HelixPile.SteelConnection.Weld In ConnectorWelds
                For Each Pts As SlabReinforcement.SlabPoint In WL.Path
                    GeometryHelpers.Rotate_Coordinates(Pts.X, Pts.Y, BasePoint.X, BasePoint.Y, Angle)
                    Pts.X += OriginTranslationXMod
                    Pts.Y += OriginTranslationYMod
                Next
            Next
            'Transpose Base Plate Welds
            For Each WL As Global.HelixPile.SteelConnection.Weld In BasePlateWelds
                For Each Pts As SlabReinforcement.SlabPoint In WL.Path
                    GeometryHelpers.Rotate_Coordinates(Pts.X, Pts.Y, BasePoint.X, BasePoint.Y, Angle)
                    Pts.X += OriginTranslationXMod
                    Pts.Y += OriginTranslationYMod
                Next
            Next
        End Sub
        ''' <summary>
        ''' Keeps the first weld for each SideIndex in StrutWelds and removes later ones. Lists no
        ''' longer than the resource threshold are left unchanged.
        ''' </summary>
        Public Sub RemoveDuplicateWelds()
            If StrutWelds.Count <= BinaryResources.GetInt(0) Then Exit Sub
            Dim start1 As Integer
' A For loop fixes its upper bound on entry. After removals, the GoTo re-enters the loop so it
' re-reads StrutWelds.Count, resuming at the index after i.
XX1:        For i = start1 To StrutWelds.Count - BinaryResources.GetInt(3)
                Dim flagg As Boolean = BinaryResources.GetInt(1)
                ' Scanning backward from the end means each RemoveAt shifts only entries that have
                ' already been checked.
                For j = StrutWelds.Count - BinaryResources.GetInt(0) To i + BinaryResources.GetInt(0) Step -1
                    If StrutWelds(i).SideIndex = StrutWelds(j).SideIndex Then
                        StrutWelds.RemoveAt(j)
                        flagg = BinaryResources.GetInt(0)
                    End If

                Next
                If flagg Then
                    start1 = i + BinaryResources.GetInt(0)
                    GoTo XX1
                End If
            Next
        End Sub
    End Class
End Module
