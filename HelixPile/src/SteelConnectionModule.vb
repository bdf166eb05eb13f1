''' <summary>
''' Calculates and tunes steel connections between a strut and a waler, or between two walers, stage
''' by stage. The all-stages methods resolve the two members by tag. For every stage where both are
''' active, they build a ConnectionInput from member results and connection data, run
''' StiffenerDesigner.CalculateConnection into a new SteelConnectionDeepResults, and fold it into
''' maxima stored on the connection. The optimizer reads those stored results to enlarge the base
''' weld, resize or remove stiffeners and size stub welds, then recalculates every stage and returns
''' messages. Three shared factors, saved and loaded as XML, apply to every connection.
''' </summary>
Module SteelConnectionModule
    ''' <summary>
    ''' All members are shared, so the factors are process-wide: ReadXML changes them for every
    ''' connection at once.
    ''' </summary>
    Public Class ConnectionOptimizer
        ''' <summary>
        ''' WeldSizeFactor is both the scaled minimum base weld in the optimizers and the first
        ''' candidate size in OptimizeStubConnectorWeld.
        ''' </summary>
        Public Shared WeldSizeFactor As Double = BinaryResources.GetDouble(3064)
        Public Shared PlateFactor As Double = BinaryResources.GetDouble(1)
        Public Shared ConnectorFactor As Double = BinaryResources.GetDouble(3064)
        ''' <summary>
        ''' Writes the three factors as children of one element with an ID attribute; the child
        ''' names are what ReadXML matches. CStr and CDbl both use the current culture, so the text
        ''' reads back as written only under the same number format.
        ''' </summary>
        Public Overloads Shared Sub SaveToXML(ByRef wn As System.Xml.XmlWriter, ByRef ID As String)
            wn.WriteStartElement("LineSectionImporter")
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("Current_Stage_Steps1", CStr(WeldSizeFactor))
            wn.WriteElementString("Current_Stage_StageCount", CStr(PlateFactor))
            wn.WriteElementString("COLS", CStr(ConnectorFactor))
            wn.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Each recognised child replaces one factor. A missing child leaves the previous value,
        ''' which may come from an earlier load since the factors are shared. Text that CDbl cannot
        ''' parse throws InvalidCastException.
        ''' </summary>
        Public Overloads Shared Sub ReadXML(ByRef wn As System.Xml.XmlNodeList)
            For Each child As System.Xml.XmlNode In wn
                Select Case child.LocalName
                    Case "Current_Stage_Steps1"
                        WeldSizeFactor = CDbl(child.InnerText)
                    Case "Current_Stage_StageCount"
                        PlateFactor = CDbl(child.InnerText)
                    Case "COLS"
                        ConnectorFactor = CDbl(child.InnerText)
                End Select
            Next
        End Sub


        ''' <summary>
        ''' Does nothing unless ConnectionLayout.IsPrecheckPassed is True; otherwise recalculates
        ''' each entry of BCs.Ledgers in list order through the per-connection overload.
        ''' </summary>
        Public Overloads Shared Sub PerformCalculationsForAllStages(ByRef BCs As CountryLookup.ProjectModel)
            If ConnectionLayout.IsPrecheckPassed = False Then Exit Sub
            For Each LC As ConnectionLayout.SteelConnection In BCs.Ledgers
                PerformCalculationsForAllStages(LC, BCs)
            Next
        End Sub
        ''' <summary>
        ''' STRUT_TAG_TYPE 0 selects the strut-to-waler calculation and 1 the waler-to-waler one;
        ''' any other value leaves the connection and its previous results untouched.
        ''' </summary>
        Public Overloads Shared Sub PerformCalculationsForAllStages(ByRef LC As ConnectionLayout.SteelConnection, ByRef BCs As CountryLookup.ProjectModel)
            Select Case LC.STRUT_TAG_TYPE
                Case 0
                    PerformCalculationsForAllStagesStrut(LC, BCs)
                Case 1
                    PerformCalculationsForAllStagesWaler(LC, BCs)
            End Select
        End Sub
        ''' <summary>
        ''' Clears LC.RES and zeroes the aggregate maxima first, so nothing from an earlier run
        ''' survives. If either tag fails to resolve, the method exits with the results empty and
        ''' the maxima at zero.
        ''' </summary>
        Public Shared Sub PerformCalculationsForAllStagesStrut(ByRef LC As ConnectionLayout.SteelConnection, ByRef BCs As CountryLookup.ProjectModel)
            LC.RES.Clear()
            LC.StiffenersRequired = False
            LC.WeldStressMax = 0
            LC.StiffenersOK = True
            LC.StiffenerCheckMax = 0
            LC.WeldStressRatioMax = 0
            LC.StrutWeld = 0
            LC.ConnectorWeldStressCheckMax = 0
            LC.ConnectorAxialShearStressCheckMax = 0
            LC.ConnectorAxialMemberStressCheckMax = 0

            ' Passed to the stage method as its Stagecount parameter, which stores it in
            ' ConnectionInput.ProfileIndex; the optimizer's recomputation passes 2 instead.
            Dim stagecountStruct As Integer = 3
            Dim WALE1 As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(BCs.Walers, LC.WALER_TAG)
            Dim STRUT As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(BCs.Struts, LC.STRUT_TAG)
            If WALE1 Is Nothing Then Exit Sub
            If STRUT Is Nothing Then Exit Sub
            ' Taking the smaller upper bound keeps the loop inside both arrays: with waler results
            ' up to index 5 and strut activity flags up to 3, stages 0 to 3 are processed.
            Dim Ubound_RES As Integer = WALE1.Results.RES.GetUpperBound(0)
            Dim Ubound_IsActive As Integer = STRUT.IsActive.GetUpperBound(0)
            Dim Stagecount As Integer = Math.Min(Ubound_RES, Ubound_IsActive)
            ' Waleisn2 is True only for a GENERALTYPE 0 strut that uses a second waler whose tag
            ' is this connection's waler. The stage method then reads the start support force and
            ' start plate instead of the end ones.
            Dim Waleisn2 As Boolean = False
            If STRUT.GENERALTYPE = 0 Then
                If STRUT.UseWaleN2 Then
                    If LC.WALER_TAG = BCs.Walers(STRUT.WL2_Index).Tag Then
                        Waleisn2 = True
                    End If
                End If
            End If
            ' The first wall perimeter's design section index is clamped into DesignSections: 7
            ' with an upper bound of 4 becomes 4, and -1 becomes 0.
            Dim WL As Integer = BCs.WallPerimeters(0).DS_Index
            WL = Math.Max(Math.Min(WL, BCs.DesignSections.GetUpperBound(0)), 0)
            Dim DS As SummaryTableBuilder.DesignSection = BCs.DesignSections(WL)
            ' ULS starts at 4 and becomes 3 under a service steel code; it reaches the designer as
            ' CheckMode.
            Dim ULS As Integer = 4
            ' Only a zero Fy is filled in: from the corner section's steel material for section
            ' type 0, from the hanger for type 1, and from the first steel material otherwise. Any
            ' exception during the lookup is swallowed, leaving Fy at 0.
            If LC.Beam.Fy = 0 Then
                Try
                    Select Case STRUT.StrutSectionType
                        Case 0
                            LC.Beam.Fy = BCs.Steel(BCs.Corners(STRUT.SP_Index).SteelMatIndex).Ft(0)
                        Case 1
                            LC.Beam.Fy = BCs.Hangers(STRUT.SP_Index).FySteel
                        Case Else
                            LC.Beam.Fy = BCs.Steel(0).Ft(0) 'first steel material

                    End Select
                Catch ex As Exception
                End Try
            End If
            ' A stage is calculated only when both the waler and the strut are active in it. Each
            ' result carries its stage number so the optimizer can later find it with
            ' ReturnBasedOnStageNumber.
            For i As Integer = 0 To Stagecount
                If WALE1.IsActive(i) And STRUT.IsActive(i) Then
                    Dim ConRES As New SteelConnectionDeepResults With {.StageNumber = i}

                    ' FS1 is the waler's structural factor for this stage; under a service code it
                    ' is forced to 1, so the strut force enters the check without multiplication.
                    Dim FS1 As Double = WALE1.GetFS_Structural(i, DS)
                    If SteelCodes.CodeRecords(DS.MySteelCode).IsService = True Then
                        FS1 = 1
                        ULS = 3
                    End If
                    PerformCalculationsForStage(i, LC, WALE1, STRUT, Waleisn2, ConRES, BCs.Nodes, BCs.Connectors, BCs.WallPerimeters, FS1, stagecountStruct, ULS, BCs)
                    ' For a single strut weld of type 0, L is overwritten at every active stage,
                    ' so after the loop it holds the weld length from the last active stage
                    ' calculated.
                    If LC.StrutWelds.Count = 1 Then
                        If LC.StrutWelds(0).Type = 0 Then
                            LC.StrutWelds(0).L = ConRES.RES.WeldsLength
                        End If
                    End If
                    LC.RES.Add(ConRES)

                    ' Each stage result is folded into running maxima and the StiffenersRequired
                    ' flag; the optimizer and its final messages read these aggregates.
                    If ConRES.RES.StiffSummary.StiffenersRequired = 1 Then LC.StiffenersRequired = True
                    LC.WeldStressMax = Math.Max(LC.WeldStressMax, ConRES.RES.WeldsStressMax)
                    LC.WeldStressRatioMax = Math.Max(LC.WeldStressRatioMax, ConRES.RES.WeldsStressRatio)

                    LC.StrutWeld = Math.Max(LC.StrutWeld, ConRES.RES.BasePlateRes.WeldStressRatio)

                    LC.StiffenerCheckMax = Math.Max(LC.StiffenerCheckMax, ConRES.RES.StiffStageSummary.StressCheck)
                    'stubs
                    LC.ConnectorWeldStressCheckMax = Math.Max(LC.ConnectorWeldStressCheckMax, ConRES.RES.Stub_WeldResistanceStressCheck)
                    LC.ConnectorAxialShearStressCheckMax = Math.Max(LC.ConnectorAxialShearStressCheckMax, ConRES.RES.Stub_AxialShearStrengthCheck)
                    LC.ConnectorAxialMemberStressCheckMax = Math.Max(LC.ConnectorAxialMemberStressCheckMax, ConRES.RES.Stub_AxialMemberStressCheck)

                    ' A failing stiffener summary clears StiffenersOK only at or after the first
                    ' stage that required stiffeners. Example: if stage 0 fails but needs none and
                    ' stage 1 needs stiffeners and passes, StiffenersOK stays True.
                    If LC.StiffenersRequired = True Then
                        If ConRES.RES.StiffSummary.OK = False Then
                            LC.StiffenersOK = False
                        End If
                    End If

                End If

            Next


        End Sub
        ''' <summary>
        ''' Same loop as the strut version, but the second waler is resolved from STRUT_TAG, and
        ''' there is no strut weld length update or stub folding. Waleisn2 follows from whether the
        ''' two walers' plan nodes match at an end.
        ''' </summary>
        Public Shared Sub PerformCalculationsForAllStagesWaler(ByRef LC As ConnectionLayout.SteelConnection, ByRef BCs As CountryLookup.ProjectModel)
            LC.RES.Clear()
            LC.StiffenersRequired = False
            LC.WeldStressMax = 0
            LC.StiffenersOK = True
            LC.StiffenerCheckMax = 0
            LC.WeldStressRatioMax = 0
            LC.StrutWeld = 0

            LC.ConnectorWeldStressCheckMax = 0
            LC.ConnectorAxialShearStressCheckMax = 0

            Dim stagecountStruct As Integer = 3
            Dim WALE1 As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(BCs.Walers, LC.WALER_TAG)
            Dim WALE2 As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(BCs.Walers, LC.STRUT_TAG)
            If WALE1 Is Nothing Then Exit Sub
            If WALE2 Is Nothing Then Exit Sub
            Dim Ubound_RES As Integer = WALE1.Results.RES.GetUpperBound(0)
            Dim Ubound_IsActive As Integer = WALE2.IsActive.GetUpperBound(0)
            Dim Stagecount As Integer = Math.Min(Ubound_RES, Ubound_IsActive)
            Dim Waleisn2 As Boolean = False
            If WALE1.WalesMatchW2PlanNodesOnEnd(WALE2) = True Then
                Waleisn2 = True
            End If
            Dim WL As Integer = BCs.WallPerimeters(0).DS_Index
            WL = Math.Max(Math.Min(WL, BCs.DesignSections.GetUpperBound(0)), 0)
            Dim DS As SummaryTableBuilder.DesignSection = BCs.DesignSections(WL)
            Dim ULS As Integer = 4
            ' As in the strut version, a stage counts only when both walers are active, and each
            ' result is stored with its stage number.
            For i As Integer = 0 To Stagecount
                If WALE1.IsActive(i) And WALE2.IsActive(i) Then

                    Dim ConRES As New SteelConnectionDeepResults With {.StageNumber = i}
                    Dim FS1 As Double = WALE1.GetFS_Structural(i, DS)
                    If SteelCodes.CodeRecords(DS.MySteelCode).IsService = True Then
                        FS1 = 1
                        ULS = 3
                    End If

                    PerformCalculationsForStageWaler(i, LC, WALE1, WALE2, Waleisn2, ConRES, BCs.Nodes, BCs.Connectors, BCs.WallPerimeters, FS1, stagecountStruct, ULS, BCs)

                    LC.RES.Add(ConRES)

                    If ConRES.RES.StiffSummary.StiffenersRequired = 1 Then LC.StiffenersRequired = True
                    LC.WeldStressMax = Math.Max(LC.WeldStressMax, ConRES.RES.WeldsStressMax)
                    LC.WeldStressRatioMax = Math.Max(LC.WeldStressRatioMax, ConRES.RES.WeldsStressRatio)

                    LC.StiffenerCheckMax = Math.Max(LC.StiffenerCheckMax, ConRES.RES.StiffStageSummary.StressCheck)
                    If LC.StiffenersRequired = True Then
                        If ConRES.RES.StiffSummary.OK = False Then
                            LC.StiffenersOK = False
                        End If
                    End If

                End If

            Next

        End Sub

        ''' <summary>
        ''' Concatenates the messages of every connection in list order; a connection that returns
        ''' Nothing adds nothing.
        ''' </summary>
        Public Shared Function OptimizeAllConnections(ByRef LCs As List(Of ConnectionLayout.SteelConnection), ByRef BCs As CountryLookup.ProjectModel) As List(Of String)
            Dim Res As New List(Of String)
            For Each LC As ConnectionLayout.SteelConnection In LCs
                Dim LCRes As List(Of String) = OptimizeConnection(LC, BCs)
                If LCRes IsNot Nothing Then Res.AddRange(LCRes)

            Next
            Return Res
        End Function


        ''' <summary>
        ''' Returns Nothing when the precheck has not passed or STRUT_TAG_TYPE is neither 0 nor 1;
        ''' otherwise returns the message list of the matching optimizer.
        ''' </summary>
        Public Overloads Shared Function OptimizeConnection(ByRef LC As ConnectionLayout.SteelConnection, ByRef BCs As CountryLookup.ProjectModel) As List(Of String)
            If ConnectionLayout.IsPrecheckPassed = False Then Return Nothing
            Select Case LC.STRUT_TAG_TYPE
                Case 0
                    Return OptimizeConnectionStrutToWaler(LC, BCs)
                Case 1
                    Return OptimizeConnectionWalerToWaler(LC, BCs)
                Case Else
                    Return Nothing
            End Select
        End Function

        ''' <summary>
        ''' Resizes one strut-to-waler connection in a fixed order: make sure stage results exist,
        ''' raise the base weld to cover the governing stage, resize or delete stiffeners from the
        ''' governing plate check, and size the stub connector weld. It then recalculates every
        ''' stage with the new sizes, puts summary warnings at the front of the messages and
        ''' regenerates the weld drawing paths.
        ''' </summary>
        Public Shared Function OptimizeConnectionStrutToWaler(ByRef LC As ConnectionLayout.SteelConnection, ByRef BCs As CountryLookup.ProjectModel) As List(Of String)

            ' With no stored results, the connection is calculated here only when
            ' BCs.AllSectionsReset is True; otherwise a single message is returned and nothing is
            ' changed.
            If LC.RES.Count = 0 Then
                If BCs.AllSectionsReset = True Then
                    PerformCalculationsForAllStagesStrut(LC, BCs)

                Else
                    Return New List(Of String)({"This Connection Has Not Been Optimized. You have to Calculate Cross-Section Results First. Aborting Optimization..."})
                End If
            End If
            Dim WELD As Double
            Dim WALE1 As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(BCs.Walers, LC.WALER_TAG)
            Dim STRUT As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(BCs.Struts, LC.STRUT_TAG)
            If WALE1 Is Nothing Then Return Nothing
            If STRUT Is Nothing Then Return Nothing
            Dim Ubound_RES As Integer = WALE1.Results.RES.GetUpperBound(0)
            Dim Ubound_IsActive As Integer = STRUT.IsActive.GetUpperBound(0)
            Dim Stagecount As Integer = Math.Min(Ubound_RES, Ubound_IsActive)


            ' PTS holds the strut's start and end nodes. The start node is cloned so later
            ' geometry changes do not touch PTS, while the second-waler case uses PTS(1) itself.
            Dim PTS As New List(Of NodeTools.Node)
            PTS = STRUT.GetStartEndNodes(0, BCs.Nodes, BCs.GeneralInfo, BCs.Walers, False, BCs, False, False)
            Dim strut_start_node_3D As NodeTools.Node = PTS(0).Clone(False)
            Dim Waleisn2 As Boolean = False
            If STRUT.GENERALTYPE = 0 Then
                If STRUT.UseWaleN2 Then
                    If LC.WALER_TAG = BCs.Walers(STRUT.WL2_Index).Tag Then
                        Waleisn2 = True
                        strut_start_node_3D = PTS(1)
                    End If
                End If
            End If
            ' Scan for the governing weld stage: ChangeStage ends at the stage with the highest
            ' WeldsStressRatio, and STbaseWeld is the largest TweldsMin among stages that raised
            ' the running maximum. Example: ratios 0.8, 0.5, 1.2 with TweldsMin 6, 9, 7 give stage
            ' 2 and STbaseWeld 7, because stage 1 never exceeded 0.8. If no stage has a positive
            ' ratio, ChangeStage stays -1 and the base weld is left alone.
            Dim ChangeStage As Integer = -1
            Dim GmaxMax As Double = 0
            Dim STbaseWeld As Double

            For I As Integer = 0 To Stagecount
                If WALE1.IsActive(I) And STRUT.IsActive(I) Then

                    Dim CON As SteelConnectionDeepResults = SteelConnectionDeepResults.ReturnBasedOnStageNumber(LC.RES, I)
                    If CON IsNot Nothing Then
                        If CON.RES.WeldsStressRatio > GmaxMax Then
                            ChangeStage = I
                            GmaxMax = CON.RES.WeldsStressRatio
                            STbaseWeld = Math.Max(STbaseWeld, CON.RES.TweldsMin)
                        End If

                    End If

                End If

            Next
            Dim ResText As New List(Of String)
            'Base Weld
            If ChangeStage >= 0 Then
                ' WELD is the minimum base weld: WeldSizeFactor times GeneralInfo.Scale over a
                ' BinaryResources divisor, rounded to Alignment + 1 decimals.
                WELD = Math.Round(WeldSizeFactor * BCs.GeneralInfo.Scale / BinaryResources.GetDouble(95), BCs.GeneralInfo.Alignment + 1)

                ' The required size is rounded up to the weld size step, and the base weld becomes
                ' the larger of that and the minimum.
                STbaseWeld = ReturnRoundedWeldSize(STbaseWeld, BCs.GeneralInfo)
                LC.BaseWeld = Math.Max(STbaseWeld, WELD)

                ' Every strut weld takes the new size as its Throat, and the weld drawing paths
                ' are then rebuilt for the connection.
                For Each strutWeld As SteelConnection.Weld In LC.StrutWelds
                    strutWeld.Throat = LC.BaseWeld
                Next
                ConnectionLayout.ConnectionRegenerator.SetWeldDrawingPathsPlanFull(LC, STRUT, WALE1, Waleisn2, BCs.GeneralInfo, BCs.Nodes, BCs.Connectors, BCs.WallPerimeters, BCs.Walers, strut_start_node_3D, BCs)
                ResText.Add("Strut Base Weld Size Changed to T: " & LC.BaseWeld & " " & BCs.GeneralInfo.Finish)
            End If


            'stiffeners
            If LC.StiffenersRequired = True Then


                ' Second scan, now for the stage with the highest StressCheckPlates in the
                ' stiffener stage summary.
                Dim Gmax As Double = 0
                ChangeStage = -1

                For I As Integer = 0 To Stagecount
                    If WALE1.IsActive(I) And STRUT.IsActive(I) Then
                        Dim CON As SteelConnectionDeepResults = SteelConnectionDeepResults.ReturnBasedOnStageNumber(LC.RES, I)
                        If CON.RES.StiffStageSummary.StressCheckPlates > Gmax Then
                            ChangeStage = I
                            Gmax = CON.RES.StiffStageSummary.StressCheckPlates
                        End If

                    End If

                Next

                ' Stiffeners are redesigned only when a stage with a positive plate check exists;
                ' otherwise all of the connection's stiffeners are removed.
                If (ChangeStage < 0) = False And Gmax > 0 Then 'DETERMINISTIC BUG FIX FEB 26 2018
                    ' The governing stage is recalculated into a new result that is not added to
                    ' LC.RES, with 2 instead of 3 as the stage method's Stagecount, so its
                    ' stiffener summary can be read for new sizes.
                    Dim CON As New SteelConnectionDeepResults With {.StageNumber = ChangeStage}

                    Dim WL As Integer = BCs.WallPerimeters(0).DS_Index
                    WL = Math.Max(Math.Min(WL, BCs.DesignSections.GetUpperBound(0)), 0)
                    Dim DS As SummaryTableBuilder.DesignSection = BCs.DesignSections(WL)

                    Dim FS1 As Double = WALE1.GetFS_Structural(ChangeStage, DS)
                    Dim ULS As Integer = 4
                    If SteelCodes.CodeRecords(DS.MySteelCode).IsService = True Then
                        FS1 = 1
                        ULS = 3
                    End If
                    PerformCalculationsForStage(ChangeStage, LC, WALE1, STRUT, Waleisn2, CON, BCs.Nodes, BCs.Connectors, BCs.WallPerimeters, FS1, 2, ULS, BCs)

                    ' New stiffeners are set only when that recalculation reports OK; otherwise
                    ' the existing stiffeners stay and no message is added.
                    If CON.RES.StiffSummary.OK = True Then
                        Dim Stiff_flange_thickness As Double = CON.RES.StiffStageSummary.Tstiff
                        Dim Stiff_height As Double = CON.RES.StiffStageSummary.Hstiff
                        Dim stiff_weld As Double = CON.RES.StiffStageSummary.Twelds
                        ' Height and flange thickness are shown to Alignment decimals and the weld
                        ' to Alignment + 2.
                        ResText.Add("Stiffeners Changed to: Height= " & Math.Round(Stiff_height, BCs.GeneralInfo.Alignment) & BCs.GeneralInfo.Finish & ", T_flange= " & Math.Round(Stiff_flange_thickness, BCs.GeneralInfo.Alignment) & BCs.GeneralInfo.Finish & " , T_welds= " & Math.Round(stiff_weld, BCs.GeneralInfo.Alignment + 2) & BCs.GeneralInfo.Finish)

                        ConnectionLayout.ConnectionRegenerator.SetStiffeners(LC, WALE1, STRUT, BCs.WallPerimeters, BCs.Nodes, BCs.Connectors, Waleisn2, BCs.Walers, BCs.GeneralInfo, Stiff_flange_thickness, stiff_weld, Stiff_height, BCs)
                    End If
                Else
                    ResText.Add("Stiffeners Were Deleted. Gmax<= 1.0m")
                    LC.Stiffeners.Clear()
                End If
            End If
            ' For a stub connection, LC.ConnectorWeld and every connector weld's Throat take the
            ' optimized size when it is positive; otherwise a message is added and the weld stays
            ' as it was.
            If LC.HasStubConnection(BCs) Then

                ' OptimizeStubConnectorWeld reads LC.ConnectorWeldStressCheckMax, which at this
                ' point still comes from the calculation made before this method changed the base
                ' weld and stiffeners.
                Dim wup As Double = OptimizeStubConnectorWeld(LC, BCs.GeneralInfo)

                If wup > 0 Then
                    LC.ConnectorWeld = wup
                    For Each con_weld As SteelConnection.Weld In LC.ConnectorWelds
                        con_weld.Throat = wup
                    Next

                Else
                    ResText.Add("Stub - Beam weld needs to be greater than 2m")
                End If

            End If
            ' Recalculating every stage makes LC.RES and all the maxima reflect the new sizes; the
            ' summary messages below read those refreshed values.
            PerformCalculationsForAllStages(LC, BCs)
            ' Insert(0, ...) puts each summary ahead of the change messages, and the weld warning
            ' is inserted last, so it ends up first.
            If LC.StiffenersRequired = True Then
                If LC.StiffenersOK = False Then
                    ResText.Insert(0, "Not Enough Stiffeners to Meet Code Requirements")
                Else
                    ResText.Insert(0, "Changed stiffeners' Section to meet Code Requirements")
                End If
            End If
            If LC.WeldStressRatioMax > 1 Then
                ResText.Insert(0, "Not Enough Welds To Meet Code requirements")
            End If
            ' The plan weld drawing paths are regenerated last, after all sizes and results are
            ' final.
            ConnectionLayout.ConnectionRegenerator.SetWeldDrawingPathsPlan(LC, BCs)
            Return ResText

        End Function

        ''' <summary>
        ''' Rounds a weld size up to the next multiple of a BinaryResources step; when the project's
        ''' unit system is above 1, the step is first multiplied by the converter's Dx. Int floors,
        ''' so with a step of 2 a size of 7 gives 6, then 8 because 6 &lt; 7. An exact multiple such
        ''' as 6 stays 6, and 0 stays 0.
        ''' </summary>
        Public Shared Function ReturnRoundedWeldSize(ByRef WELD As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Toriginal As Double = BinaryResources.GetDouble(490)
            If GeneralInfo.UnitSystem > 1 Then
                Dim Db1 As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, GeneralInfo.UnitSystem)
                Toriginal *= Db1.Dx
            End If
            Dim reductionWeld As Double = Int(WELD / Toriginal) * Toriginal
            If reductionWeld < WELD Then reductionWeld += Toriginal
            Return reductionWeld
        End Function
        ''' <summary>
        ''' Waler-to-waler version of the optimizer: the base weld and stiffeners are resized as in
        ''' the strut version, then every stage is recalculated, with no stub step. It relies on
        ''' LC.RES already holding a result for each stage where both walers are active.
        ''' </summary>
        Public Shared Function OptimizeConnectionWalerToWaler(ByRef LC As ConnectionLayout.SteelConnection, ByRef BCs As CountryLookup.ProjectModel) As List(Of String)

            Dim WELD As Double
            Dim WALE1 As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(BCs.Walers, LC.WALER_TAG)
            Dim WALE2 As WalerAnalysis.Waler = WalerAnalysis.Waler.ReturnFromTag(BCs.Walers, LC.STRUT_TAG)
            If WALE1 Is Nothing Then Return Nothing
            If WALE2 Is Nothing Then Return Nothing
            Dim Ubound_RES As Integer = WALE1.Results.RES.GetUpperBound(0)
            Dim Ubound_IsActive As Integer = WALE2.IsActive.GetUpperBound(0)
            Dim Stagecount As Integer = Math.Min(Ubound_RES, Ubound_IsActive)

            'on w1, welds
            Dim Waleisn2 As Boolean = False
            ' Waleisn2 tells the stage method to read the second waler's first element rather than
            ' its last.
            If WALE1.WalesMatchW2PlanNodesOnEnd(WALE2) = True Then
                Waleisn2 = True
            End If

            Dim ResText As New List(Of String)

            Dim ChangeStage As Integer = -1
            Dim GmaxMax As Double = 0
            Dim STbaseWeld As Double

            ' Same governing-stage scan as in the strut version: the highest WeldsStressRatio
            ' wins, and STbaseWeld collects TweldsMin only from stages that raised the maximum.
            For I As Integer = 0 To Stagecount
                If WALE1.IsActive(I) And WALE2.IsActive(I) Then
                    Dim CON As SteelConnectionDeepResults = SteelConnectionDeepResults.ReturnBasedOnStageNumber(LC.RES, I)
                    If CON.RES.WeldsStressRatio > GmaxMax Then
                        ChangeStage = I
                        GmaxMax = CON.RES.WeldsStressRatio
                        STbaseWeld = Math.Max(STbaseWeld, CON.RES.TweldsMin)
                    End If

                End If

            Next


            If ChangeStage >= 0 Then
                WELD = Math.Round(WeldSizeFactor * BCs.GeneralInfo.Scale / BinaryResources.GetDouble(95), BCs.GeneralInfo.Alignment + 1)
                STbaseWeld = ReturnRoundedWeldSize(STbaseWeld, BCs.GeneralInfo)

                LC.BaseWeld = Math.Max(STbaseWeld, WELD)

                For Each strutWeld As SteelConnection.Weld In LC.StrutWelds
                    strutWeld.Throat = LC.BaseWeld

                Next

                ' The drawing paths are rebuilt with WALE2 passed before WALE1.
                ConnectionLayout.ConnectionRegenerator.SetWeldDrawingPathsPlanFullWaler(LC, WALE2, WALE1, BCs.GeneralInfo, BCs.Nodes, BCs.Connectors, BCs.WallPerimeters, BCs.DesignLoads, BCs)
                ResText.Add("Base Weld Size Changed to T: " & LC.BaseWeld & " " & BCs.GeneralInfo.Finish)

            End If

            'stiffener
            If LC.StiffenersRequired = True Then


                Dim Gmax As Double = 0
                ChangeStage = -1

                For I As Integer = 0 To Stagecount
                    If WALE1.IsActive(I) And WALE2.IsActive(I) Then
                        Dim CON As SteelConnectionDeepResults = SteelConnectionDeepResults.ReturnBasedOnStageNumber(LC.RES, I)
                        If CON.RES.StiffStageSummary.StressCheckPlates > Gmax Then
                            ChangeStage = I
                            Gmax = CON.RES.StiffStageSummary.StressCheckPlates
                        End If

                    End If

                Next
                If (ChangeStage < 0) = False And Gmax > 0 Then 'DETERMINISTIC BUG FIX FEB 26 2018
                    Dim CON As New SteelConnectionDeepResults With {.StageNumber = ChangeStage}

                    Dim WL As Integer = BCs.WallPerimeters(0).DS_Index
                    WL = Math.Max(Math.Min(WL, BCs.DesignSections.GetUpperBound(0)), 0)
                    Dim DS As SummaryTableBuilder.DesignSection = BCs.DesignSections(WL)

                    Dim FS1 As Double = WALE1.GetFS_Structural(ChangeStage, DS)
                    Dim ULS As Integer = 4
                    If SteelCodes.CodeRecords(DS.MySteelCode).IsService = True Then
                        FS1 = 1
                        ULS = 3
                    End If


                    ' As in the strut optimizer, the governing stage is recomputed into a result
                    ' kept outside LC.RES, with 2 as the Stagecount argument.
                    PerformCalculationsForStageWaler(ChangeStage, LC, WALE1, WALE2, Waleisn2, CON, BCs.Nodes, BCs.Connectors, BCs.WallPerimeters, FS1, 2, ULS, BCs)

                    If CON.RES.StiffSummary.OK = True Then
                        Dim Stiff_flange_thickness As Double = CON.RES.StiffStageSummary.Tstiff
                        Dim Stiff_height As Double = CON.RES.StiffStageSummary.Hstiff
                        Dim stiff_weld As Double = CON.RES.StiffStageSummary.Twelds
                        ResText.Add("Stiffeners Changed to: Height= " & Math.Round(Stiff_height, BCs.GeneralInfo.Alignment) & BCs.GeneralInfo.Finish & ", T_flange= " & Math.Round(Stiff_flange_thickness, BCs.GeneralInfo.Alignment) & BCs.GeneralInfo.Finish & " , T_welds= " & Math.Round(stiff_weld, BCs.GeneralInfo.Alignment + 2) & BCs.GeneralInfo.Finish)
                        ConnectionLayout.ConnectionRegenerator.SetStiffenersWalerToWaler(WALE1, WALE2, LC, BCs.Nodes, BCs.Connectors, BCs.WallPerimeters, BCs.DesignLoads, BCs.GeneralInfo, Stiff_flange_thickness, stiff_weld, BCs)
                    End If

                Else
                    ResText.Add("Stiffeners Were Deleted. Gmax<= 1.0m")
                    LC.Stiffeners.Clear()
                End If
            End If
            PerformCalculationsForAllStages(LC, BCs)

            If LC.StiffenersRequired = True Then
                If LC.StiffenersOK = False Then
                    ResText.Insert(0, "Not Enough Stiffeners to Meet Code Requirements")
                Else
                    ResText.Insert(0, "Changed stiffeners' Section to meet Code Requirements")

                End If
            End If
            If LC.WeldStressRatioMax > 1 Then
                ResText.Insert(0, "Not Enough Welds To Meet Code requirements")
            End If

            Return ResText
        End Function
        ''' <summary>
        ''' Calculates one stage of a strut-to-waler connection into CON.RES. It finds the waler
        ''' element under the strut, takes the waler's axial force and shear there, picks the strut
        ''' force at the waler-side end, and splits it by lc.AngHOR into axial and shear parts
        ''' scaled by FS1. It then fills a new ConnectionInput with cloned welds and stiffeners, the
        ''' beams and any bearing plate. StiffenerDesigner.CalculateConnection fills CON.RES, stub
        ''' checks follow, and the force fields are then rewritten. When no waler element matches
        ''' the strut position, CON.RES is left untouched.
        ''' </summary>
        Public Shared Sub PerformCalculationsForStage(ByRef i As Integer, ByRef lc As ConnectionLayout.SteelConnection, ByRef WALE1 As WalerAnalysis.Waler, ByRef STRUT1 As StrutHelpers.Strut, ByRef Waleisn2 As Boolean, ByRef CON As SteelConnectionDeepResults, ByRef Nodes As List(Of NodeTools.Node), ByRef Connectors As List(Of GeometryHelpers.NodeWithLayers), ByRef Perimeters As List(Of WallModel.WallPerimeter), ByRef FS1 As Double, ByRef Stagecount As Integer, ByRef ULS As Integer, ByRef BCs As CountryLookup.ProjectModel)
            Dim L_ToWalePlanNode As Double = STRUT1.DistanceFromStartWaleNode(WALE1, Waleisn2, Nodes, Connectors, Perimeters, BCs.Walers, False)
            Dim WALE1L As Double = WALE1.ReturnLength(Nodes, Connectors, Perimeters, BCs.Walers, False)
            ' Find_iAtX gives the waler element at the strut's distance; a negative result skips
            ' the whole calculation.
            Dim ix As Integer = WALE1.Find_iAtX(L_ToWalePlanNode)

            If ix >= 0 Then
                Dim NF1 As New SteelConnection.ConnectionInput
                NF1.Compression = WALE1.Results.RES(i).PI(ix)
                NF1.Vy = Math.Max(Math.Abs(WALE1.Results.RES(i).VI(ix)), Math.Abs(WALE1.Results.RES(i).VJ(ix)))

                Dim PS As New BeamLoadFunctions.BeamLoad

                Dim Px As Double
                ' Waleisn2 selects the support force at the strut's start; otherwise the end force
                ' is used.
                If Waleisn2 = True Then
                    Px = STRUT1.MySupport.FxST(i)
                Else
                    Px = STRUT1.MySupport.FxEND(i)
                End If

                ' When splays are connected, the vertical shear is the end reaction on the waler
                ' side: the first value of VLS for the start, the second for the end.
                If STRUT1.SplaysAreConnected(i, BCs.Struts) Then
                    Dim VLS As New List(Of Double)
                    VLS = STRUT1.VerticalReactionAtEnds(i, BCs.Struts, Nodes, BCs.GeneralInfo, Perimeters, BCs.Walers, BCs)
                    If Waleisn2 = True Then
                        PS.ShearY = VLS(0)
                    Else
                        PS.ShearY = VLS(1)
                    End If
                Else

                    ' Without connected splays, Px is widened to the strut's axial force in its
                    ' own direction. Px 50 with axial 70 gives 70, Px -50 with axial -70 gives
                    ' -70, and Px -50 with axial 20 stays -50; a Px of 0 takes the Min branch. The
                    ' vertical shear is half the strut weight.
                    If Px > 0 Then
                        Px = Math.Max(Px, STRUT1.MySupport.AxialForces(i))
                    Else
                        Px = Math.Min(Px, STRUT1.MySupport.AxialForces(i))
                    End If
                    PS.ShearY = STRUT1.Return_Weight(BCs) / 2
                End If

                ' Px is split by the horizontal angle, with the absolute value taken on the trig
                ' factor only, so Px keeps its sign. Px 100, AngHOR 30 and FS1 1.5 give axial
                ' 0.866 × 150 ≈ 129.9 and ShearX 0.5 × 150 = 75.
                PS.AxialForce = System.Math.Abs(Math.Cos(GeometryHelpers.ToRadians(lc.AngHOR))) * Px * FS1
                PS.ShearX = System.Math.Abs(Math.Sin(GeometryHelpers.ToRadians(lc.AngHOR))) * Px * FS1


                ' Cloning the connection's welds and stiffeners keeps the designer from changing
                ' the connection's own lists; the base weld size goes in as the throat thickness.
                NF1.Welds.AddRange(SteelConnection.Weld.CloneList(lc.StrutWelds))

                NF1.Stiffeners.AddRange(SteelConnection.StiffenerPlate.CloneList(lc.Stiffeners))
                NF1.ThroatThickness = lc.BaseWeld


                NF1.HasWebStiffener = True
                NF1.PlateGap = lc.AngHOR
                ' M1 comes from BCs.Corners for section type 0 and from the hanger's
                ' MainStrutSection for type 1; for other types it stays the new StrutSection
                ' created here.
                Dim M1 As New StrutFunctions.StrutSection
                Select Case STRUT1.StrutSectionType
                    Case 0
                        M1 = BCs.Corners(STRUT1.SP_Index)
                    Case 1
                        M1 = BCs.Hangers(STRUT1.SP_Index).MainStrutSection
                End Select

                ' SectionIndex defaults to 1 and becomes 2 only for a type 0 beam that is not
                ' flat.
                NF1.SectionIndex = 1
                ' The distance to the nearer waler end: a strut at 3 on a 10-long waler gives
                ' Min(3, 7) = 3.
                NF1.SpanLength = Math.Min(L_ToWalePlanNode, WALE1L - L_ToWalePlanNode)
                NF1.ProfileIndex = Stagecount

                Select Case M1.BeamData.Type
                    Case 0
                        If Not M1.BeamData.IsFlat Then
                            NF1.SectionIndex = 2
                        End If
                End Select
                ' CInt rounds halves to even, so 3 stiffeners give 1.5 → 2 plates, 5 give 2.5 → 2,
                ' and 1 gives 0.5 → 0.
                NF1.Nplates = CInt(lc.Stiffeners.Count / 2)
                NF1.PlateEdgeMode = 3
                NF1.Beam = BCs.DesignLoads(WALE1.WL_Index).BM

                If BCs.DesignLoads(WALE1.WL_Index).UseMultipleBeams = True Then
                    NF1.UseMultipleBeams = True
                    NF1.nBeams = BCs.DesignLoads(WALE1.WL_Index).nBeams
                    NF1.PlateThickness = BCs.DesignLoads(WALE1.WL_Index).Cclear
                End If

                ' SecondaryBeam defaults to the corner section's beam. When that beam's type is
                ' not 0, lc.ConnectionBeamType decides the stub handling: 1 marks a stub without
                ' changing the beam, 2 uses lc.Beam and also asks for the stub weld axial check,
                ' and 3 uses lc.Beam without that check.
                NF1.SecondaryBeam = BCs.Corners(STRUT1.SP_Index).BeamData
                Dim Stub_From_Beam As Boolean = False
                Dim Stub_From_Beam_Struct As Boolean = False
                If BCs.Corners(STRUT1.SP_Index).BeamData.Type <> 0 Then
                    Select Case lc.ConnectionBeamType
                        Case 1
                            Stub_From_Beam = True
                        Case 2
                            NF1.SecondaryBeam = lc.Beam
                            Stub_From_Beam = True
                            Stub_From_Beam_Struct = True
                        Case 3
                            NF1.SecondaryBeam = lc.Beam
                            Stub_From_Beam = True

                    End Select

                End If

                ' The bearing plate is looked up at the same strut end that Waleisn2 chose for the
                ' support force.
                Dim BP1 As SlopeStability2.BearingPlate
                If Waleisn2 = True Then
                    BP1 = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(BCs.BearingPlates, STRUT1.AttachedStartPlateTag)
                Else
                    BP1 = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(BCs.BearingPlates, STRUT1.AttachedEndPlateTag)
                End If

                ' Without a bearing plate, HasBasePlateResults stays False and lc.Label keeps this
                ' text; a plate found below sets both.
                CON.RES.HasBasePlateResults = False
                lc.Label = "Regular Beam at Base - no Moment Resistance"
                If BP1 IsNot Nothing Then
                    NF1.IsRigid = True
                    NF1.PlateMaterial.T = BP1.Thickness
                    NF1.PlateMaterial.B = BP1.Width
                    NF1.PlateMaterial.W = BP1.Btop
                    NF1.PlateMaterial.Fy = BCs.Steel(BP1.SteelMatIndex).Ft(0)
                    NF1.PlateMaterial.Weld = lc.BasePlateWeld
                    NF1.PlateMaterial.Weld = lc.BasePlateWeld
                    ' Fu is derived from the plate's Fy with the same BinaryResources ratio used
                    ' for the default Fy and Fu, then capped at the steel's E times another
                    ' BinaryResources factor.
                    NF1.PlateMaterial.Fu = NF1.PlateMaterial.Fy * BinaryResources.GetDouble(661) / BinaryResources.GetDouble(325)
                    NF1.PlateMaterial.Fu = Math.Min(NF1.PlateMaterial.Fu, BCs.Steel(BP1.SteelMatIndex).E * BinaryResources.GetDouble(3077))
                    CON.RES.HasBasePlateResults = True

                    lc.Label = "PL-PL-PL System: Be:" & Math.Round(BP1.Width, BCs.GeneralInfo.Alignment) & ",T1e:" & Math.Round(BP1.Btop, BCs.GeneralInfo.Alignment) & ",Te:" & Math.Round(BP1.Thickness, BCs.GeneralInfo.Alignment)


                End If
                ' BoltCount is fixed at 2, and CheckMode is the ULS value: 3 under a service code
                ' and 4 otherwise.
                Dim Input As New StiffenerDesignModule.StiffenerDesigner
                Input.BoltCount = 2
                Input.CheckMode = ULS

                ' CON.RES receives the forces before it is passed to CalculateConnection; Vx and
                ' Vy here are the PS shears multiplied by FS1. F_Normal, Vx, Vy and P_axial are
                ' set again after the call.
                CON.RES.F_Normal = PS.AxialForce
                CON.RES.Vx = PS.ShearX * FS1
                CON.RES.Vy = PS.ShearY * FS1
                CON.RES.P_axial = Px * FS1
                CON.RES.FS_LOADS = FS1
                CON.RES.Myy = 0
                Dim MomentValue As Double = 0

                ' A stub gets a moment equal to CON.RES.Vy times the stub distance: Vy 20 at a
                ' distance of 0.3 gives 6.
                If Stub_From_Beam = True Then
                    Dim D1 As Double = lc.ReturnDistanceForStub(BCs.GeneralInfo, STRUT1, BCs)
                    MomentValue = CON.RES.Vy * D1
                    PS.MomentY = MomentValue
                    CON.RES.Myy = MomentValue
                End If

                Input.CalculateConnection(NF1, CON.RES, PS, BCs.GeneralInfo)
                ' Stub checks run after the main calculation. The weld axial check runs only for
                ' ConnectionBeamType 2, and the member strength check runs for every stub; both
                ' use P_axial and the ULS mode.
                If Stub_From_Beam = True Then
                    If Stub_From_Beam_Struct = True Then
                        CalculateStubWeldAxialResistance(lc, CON.RES, BCs.GeneralInfo, ULS, CON.RES.P_axial)
                    End If
                    StubAxialMemberStrength(lc, STRUT1, BCs.GeneralInfo, CON.RES, CON.RES.P_axial, ULS, BCs)
                End If


                ' The force fields of CON.RES are rewritten from PS and Px after the call, so
                ' whatever CalculateConnection left in them is replaced. Vx and Vy now hold the PS
                ' shears without the FS1 multiplication applied before the call.
                CON.RES.F_Normal = PS.AxialForce
                CON.RES.Vx = PS.ShearX
                CON.RES.Vy = PS.ShearY
                PS.MomentY = MomentValue / FS1
                CON.RES.P_axial = Px * FS1

            End If
        End Sub
        ''' <summary>
        ''' Waler-to-waler counterpart of PerformCalculationsForStage. The connection sits at the
        ''' start of WALE1, or at its end when WALE1's end meets WALE2's start. The force from WALE2
        ''' is its axial force at the end touching WALE1, and the shear and moment come from WALE2
        ''' at the width R_effW from that end. No bearing plate or stub checks are made.
        ''' </summary>
        Public Shared Sub PerformCalculationsForStageWaler(ByRef i As Integer, ByRef lc As ConnectionLayout.SteelConnection, ByRef WALE1 As WalerAnalysis.Waler, ByRef WALE2 As WalerAnalysis.Waler, ByRef Waleisn2 As Boolean, ByRef CON As SteelConnectionDeepResults, ByRef Nodes As List(Of NodeTools.Node), ByRef Connectors As List(Of GeometryHelpers.NodeWithLayers), ByRef Perimeters As List(Of WallModel.WallPerimeter), ByRef FS1 As Double, ByRef Stagecount As Integer, ByRef ULS As Integer, ByRef BCs As CountryLookup.ProjectModel)
            Dim L_ToWalePlanNode As Double = 0
            Dim WALE1L As Double = WALE1.ReturnLength(Nodes, Connectors, Perimeters, BCs.Walers, False)
            ' ix is first found at the start of WALE1, and found again at its full length when
            ' WALE1's end meets WALE2's start.
            Dim ix As Integer = WALE1.Find_iAtX(L_ToWalePlanNode)

            If WALE1.WaleEndMatchesW2PlanNodesOnStart(WALE2) = True Then
                L_ToWalePlanNode = WALE1L
                ix = WALE1.Find_iAtX(L_ToWalePlanNode)
            End If

            If ix >= 0 Then
                Dim NF1 As New SteelConnection.ConnectionInput
                NF1.Compression = WALE1.Results.RES(i).PI(ix)
                NF1.Vy = Math.Max(Math.Abs(WALE1.Results.RES(i).VI(ix)), Math.Abs(WALE1.Results.RES(i).VJ(ix)))
                ' At the first element, the next element's shears are also considered, which
                ' requires WALE1's results to have at least two elements.
                If ix = 0 Then
                    NF1.Vy = Math.Max(NF1.Vy, Math.Max(Math.Abs(WALE1.Results.RES(i).VI(ix + 1)), Math.Abs(WALE1.Results.RES(i).VJ(ix + 1))))
                End If
                Dim PS As New BeamLoadFunctions.BeamLoad
                Dim Px As Double
                ' R_effW is WALE1's plan width divided by |cos AngHOR|: a width of 0.4 at AngHOR
                ' 60 gives 0.4 / 0.5 = 0.8.
                Dim R_effW As Double = WALE1.Return_MyPlanWidth(BCs.DesignLoads, BCs.Connectors2, WALE1.WL_Index, BCs, False)
                R_effW *= 1 / Math.Abs(Math.Cos(GeometryHelpers.ToRadians(lc.AngHOR)))


                Dim ff1 As Integer = 0
                Dim ff2 As Integer = 0
                Dim L2 As Double = WALE2.ReturnLength(Nodes, Connectors, Perimeters, BCs.Walers, False)
                ' With Waleisn2, Px is the larger of PI and PJ of WALE2's first element. ff1 is
                ' the element at R_effW from the start, and ff2 is the one before it, never below
                ' 0.
                If Waleisn2 = True Then
                    Px = WALE2.Results.RES(i).PI(0)
                    Px = Math.Max(Px, WALE2.Results.RES(i).PJ(0))

                    ff1 = WALE2.Find_iAtX(R_effW)
                    ff2 = Math.Max(0, ff1 - 1)
                Else
                    ' Otherwise, the last element supplies Px. ff1 is the element at R_effW from
                    ' the far end, falling back to the last element when none is found, and ff2 is
                    ' the next one, capped at the last.
                    Dim lastIndex As Integer = WALE2.Results.RES(i).PI.GetUpperBound(0)
                    Px = WALE2.Results.RES(i).PI(lastIndex)
                    Px = Math.Max(Px, WALE2.Results.RES(i).PJ(lastIndex))

                    ff1 = WALE2.Find_iAtX(L2 - R_effW)
                    If ff1 < 0 Then
                        ff1 = lastIndex
                    End If
                    ff2 = Math.Min(ff1 + 1, lastIndex)
                End If
                ' Find_iAtX can return -1 in the Waleisn2 branch, so ff1 is raised to 0 before
                ' indexing.
                ff1 = Math.Max(ff1, 0)
                ' Vd is the largest end-shear magnitude over elements ff1 and ff2.
                Dim Vu As Double = Math.Max(Math.Abs(WALE2.Results.RES(i).VI(ff1)), Math.Abs(WALE2.Results.RES(i).VJ(ff1)))
                Dim Vd As Double = Math.Max(Math.Abs(WALE2.Results.RES(i).VI(ff2)), Math.Abs(WALE2.Results.RES(i).VJ(ff2)))
                Vd = Math.Max(Vd, Vu)
                PS.ShearY = 0

                ' The axial part is as in the strut version; the WALE2 shear divided by |cos
                ' AngHOR| is added to ShearX. Px 100, AngHOR 0, Vd 30 and FS1 1 give axial 100 and
                ' ShearX 30.
                PS.AxialForce = System.Math.Abs(Math.Cos(GeometryHelpers.ToRadians(lc.AngHOR))) * Px * FS1
                PS.ShearX = System.Math.Abs(Math.Sin(GeometryHelpers.ToRadians(lc.AngHOR))) * Px * FS1
                PS.ShearX += Vd / System.Math.Abs(Math.Cos(GeometryHelpers.ToRadians(lc.AngHOR))) * FS1

                ' PS gets a moment only with lc.ConsiderMoment: the largest end-moment magnitude
                ' over ff1 and ff2, times FS1.
                If lc.ConsiderMoment = True Then
                    Dim M1 As Double = Math.Max(Math.Abs(WALE2.Results.RES(i).MI(ff1)), Math.Abs(WALE2.Results.RES(i).MJ(ff1)))
                    Dim M2 As Double = Math.Max(Math.Abs(WALE2.Results.RES(i).MI(ff2)), Math.Abs(WALE2.Results.RES(i).MJ(ff2)))
                    PS.MomentY = Math.Max(M2, M1) * FS1
                End If

                NF1.Welds.AddRange(SteelConnection.Weld.CloneList(lc.StrutWelds))

                NF1.Stiffeners.AddRange(SteelConnection.StiffenerPlate.CloneList(lc.Stiffeners))
                NF1.ThroatThickness = lc.BaseWeld

                NF1.HasWebStiffener = True
                NF1.PlateGap = lc.AngHOR
                ' SectionIndex follows WALE2's design load beam: 2 for a non-flat type 0 beam,
                ' otherwise 1.
                Dim M1test As WaleSectionModule.WaleSection = BCs.DesignLoads(WALE2.WL_Index)
                NF1.SectionIndex = 1
                NF1.PlateEdgeMode = 1

                NF1.ProfileIndex = Stagecount

                Select Case M1test.BM.Type
                    Case 0
                        If M1test.BM.IsFlat = False Then
                            NF1.SectionIndex = 2
                        End If
                End Select
                NF1.Nplates = CInt(lc.Stiffeners.Count / 2)
                NF1.PlateEdgeMode = 3
                NF1.Beam = BCs.DesignLoads(WALE1.WL_Index).BM

                If BCs.DesignLoads(WALE1.WL_Index).UseMultipleBeams = True Then
                    NF1.UseMultipleBeams = True
                    NF1.nBeams = BCs.DesignLoads(WALE1.WL_Index).nBeams
                    NF1.PlateThickness = BCs.DesignLoads(WALE1.WL_Index).Cclear
                End If

                ' The secondary beam is WALE2's beam, while Beam is WALE1's.
                NF1.SecondaryBeam = BCs.DesignLoads(WALE2.WL_Index).BM

                Dim Input As New StiffenerDesignModule.StiffenerDesigner
                Input.BoltCount = 2
                Input.CheckMode = ULS

                CON.RES.F_Normal = PS.AxialForce
                CON.RES.Vx = PS.ShearX * FS1
                CON.RES.Vy = PS.ShearY * FS1
                CON.RES.P_axial = Px * FS1
                CON.RES.FS_LOADS = FS1
                CON.RES.Myy = 0


                ' After the calculation, the force fields are rewritten from PS and Px, as in the
                ' strut version.
                Input.CalculateConnection(NF1, CON.RES, PS, BCs.GeneralInfo)
                CON.RES.F_Normal = PS.AxialForce
                CON.RES.Vx = PS.ShearX
                CON.RES.Vy = PS.ShearY
                CON.RES.P_axial = Px * FS1

            End If

        End Sub

        ''' <summary>
        ''' Lrange is Stub_L times a BinaryResources factor. F_weld is the designer's weld strength
        ''' over that length for the connector weld, and the check is |Px / F_weld|; a zero strength
        ''' gives Infinity, or NaN when Px is also 0. The shear strength is the plate shear over
        ''' Lrange scaled by a further BinaryResources factor, with lc.Beam's tw and Fy. The
        ''' parameter named Stagecount receives the ULS mode from the caller.
        ''' </summary>
        Public Shared Sub CalculateStubWeldAxialResistance(ByRef LC As ConnectionLayout.SteelConnection, ByRef RES As SteelConnection.ConnectionResults, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Stagecount As Integer, ByRef Px As Double)
            Dim Lrange As Double = LC.Stub_L * BinaryResources.GetDouble(15)
            Dim F_weld As Double
            F_weld = StiffenerDesignModule.StiffenerDesigner.WeldStrengthDesignAxialOrShear(Lrange, LC.ConnectorWeld, LC.WeldDesignation, GeneralInfo, Stagecount)

            RES.Stub_WeldResistanceProvided = F_weld
            RES.Stub_WeldResistanceStressCheck = Math.Abs(Px / F_weld)
            RES.Stub_AxialShearStrength = CDbl(StiffenerDesignModule.StiffenerDesigner.PlateShearStrength(Lrange * BinaryResources.GetDouble(17), LC.Beam.tw, LC.Beam.Fy, GeneralInfo, Stagecount))
            RES.Stub_AxialShearStrengthCheck = Math.Abs(Px / RES.Stub_AxialShearStrength)


        End Sub
        ''' <summary>
        ''' Estimates the connector weld needed by scaling the current one by
        ''' LC.ConnectorWeldStressCheckMax, then returns the first candidate strictly greater than
        ''' that need. Candidates run from WeldSizeFactor up to a BinaryResources maximum in
        ''' BinaryResources steps. With candidates 4, 6, 8, 10, a weld of 6 with check 1.5 needs 9
        ''' and gets 10, and a need of exactly 8 also gets 10. When the check is not positive, or no
        ''' candidate is large enough, a BinaryResources fallback is returned.
        ''' </summary>
        Public Shared Function OptimizeStubConnectorWeld(ByRef LC As ConnectionLayout.SteelConnection, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            Dim WELD_original As Double = WeldSizeFactor

            Dim WELD_original_MAX As Double = BinaryResources.GetDouble(234)
            Dim TOriginal As Double = BinaryResources.GetDouble(490)
            Dim ThisWeld As Double = LC.ConnectorWeld
            Dim MaxConnectorCheck As Double = LC.ConnectorWeldStressCheckMax

            If MaxConnectorCheck > 0 Then
                Dim NewValue As Double
                ' When UnitSystem is above 1, the current weld is converted with one converter
                ' before the scan, and the chosen size is converted with the reverse one on
                ' return.
                If GeneralInfo.UnitSystem > 1 Then
                    Dim D1 As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(GeneralInfo.UnitSystem, 1)
                    ThisWeld *= D1.Dx
                End If

                NewValue = ThisWeld * MaxConnectorCheck
                For WELD As Double = WELD_original To WELD_original_MAX Step TOriginal

                    If WELD > NewValue Then
                        NewValue = WELD
                        If GeneralInfo.UnitSystem > 1 Then
                            Dim D1 As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(1, GeneralInfo.UnitSystem)

                            NewValue *= D1.Dx
                        End If
                        Return NewValue
                    End If
                Next

                Return BinaryResources.GetDouble(3)

            Else
                Return BinaryResources.GetDouble(3)
            End If
        End Function
        ''' <summary>
        ''' Stores the stub's axial member strength and Pu over it, by connection beam type: type 0
        ''' gets a BinaryResources strength and a check of 0, type 1 a gusset plate, and types 2 and
        ''' 3 the stub beam. Any other type leaves both fields unchanged. The check keeps the sign
        ''' of Pu, unlike the stub weld checks, which take absolute values. IsASD decides from the
        ''' mode passed as Stagecount.
        ''' </summary>
        Public Shared Sub StubAxialMemberStrength(ByRef LC As ConnectionLayout.SteelConnection, ByRef STRUT As StrutHelpers.Strut, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef ConRES As SteelConnection.ConnectionResults, ByRef Pu As Double, ByRef Stagecount As Integer, ByRef BCs As CountryLookup.ProjectModel)
            Dim ASD As Boolean = StiffenerDesignModule.StiffenerDesigner.IsASD(Stagecount)

            Select Case LC.ConnectionBeamType

                Case 0
                    ConRES.Stub_AxialMemberStrength = BinaryResources.GetDouble(3)
                    ConRES.Stub_AxialMemberStressCheck = 0

                Case 1
                    ConRES.Stub_AxialMemberStrength = GussetPlateCompressiveStrength(LC, STRUT, GeneralInfo, ASD, BCs)
                    ConRES.Stub_AxialMemberStressCheck = Pu / ConRES.Stub_AxialMemberStrength

                Case 2, 3
                    ConRES.Stub_AxialMemberStrength = StubWbeamCompressiveStrength(LC, STRUT, GeneralInfo, ASD, BCs)
                    ConRES.Stub_AxialMemberStressCheck = Pu / ConRES.Stub_AxialMemberStrength

            End Select
        End Sub
        ''' <summary>
        ''' The effective plate width is the smaller of the stub depth and a spread width: stub
        ''' length 2·Stub_L times tan 30° plus the strut depth. Stub_L 0.2 with a strut depth of 0.3
        ''' gives 0.4 × 0.577 + 0.3 ≈ 0.53, so a 0.45-deep stub controls at 0.45. The strut depth is
        ''' bf instead of D for a non-flat type 2 section. The code record comes from one
        ''' BinaryResources index for ASD and another otherwise; all three lengths equal the stub
        ''' distance, with K for both factors.
        ''' </summary>
        Public Shared Function GussetPlateCompressiveStrength(ByRef LC As ConnectionLayout.SteelConnection, ByRef STRUT As StrutHelpers.Strut, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef ASD As Boolean, ByRef BCs As CountryLookup.ProjectModel) As Double
            Dim Code As SteelCodes.SteelCode
            If ASD Then
                Code = SteelCodes.CodeRecords(BinaryResources.GetInt(76))
            Else
                Code = SteelCodes.CodeRecords(BinaryResources.GetInt(75))
            End If
            Dim PlateWidth As Double
            Dim StubDepth As Double = LC.Beam.D
            Dim K As Double = BinaryResources.GetDouble(51)
            Dim SP As StrutFunctions.StrutSection = BCs.Corners(STRUT.SP_Index)
            Dim StrutDepth As Double = SP.BeamData.D
            Select Case SP.BeamData.Type
                Case 2
                    If Not SP.BeamData.IsFlat Then
                        StrutDepth = SP.BeamData.bf
                    End If
            End Select
            Dim StubLength As Double = LC.Stub_L * 2
            Dim SpreadAngle As Double = 30
            Dim WhitmoreWidth As Double = StubLength * Math.Tan(GeometryHelpers.ToRadians(SpreadAngle)) + StrutDepth
            PlateWidth = Math.Min(StubDepth, WhitmoreWidth)
            Dim Lb As Double = LC.ReturnDistanceForStub(GeneralInfo, STRUT, BCs)
            Dim Lengths As SteelBeamXml.BeamCheckData = Nothing
            Lengths.Lb = Lb
            Lengths.Ly = Lb
            Lengths.Lx = Lb
            Lengths.Kx = K
            Lengths.Ky = K
            Dim Checker As New SteelDesignChecks.BeamChecker
            Dim Fractions As New FormulaFormatting.FractionBuilder
            Dim Plate As SteelBeamXml.SteelBeamSection = SP.BeamData
            ' tw and Fy are written into the corner section's BeamData from the stub beam before
            ' the plate properties are set; E comes from the first steel material.
            SP.BeamData.tw = LC.Beam.tw
            SP.BeamData.Fy = LC.Beam.Fy
            Plate.E = BCs.Steel(0).E
            LC.SetPlateBeamProperties(Plate, PlateWidth, SP.BeamData.tw)
            Return CDbl(Checker.GussetPlatePu_AISC_360_16(Plate, Lengths, Code, GeneralInfo, ASD, Fractions))
        End Function
        ''' <summary>
        ''' Checks lc.Beam as a compression member over the stub distance, with the same code
        ''' selection and length factors as the gusset check and E from the first steel material.
        ''' </summary>
        Public Shared Function StubWbeamCompressiveStrength(ByRef LC As ConnectionLayout.SteelConnection, ByRef STRUT As StrutHelpers.Strut, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef ASD As Boolean, ByRef BCs As CountryLookup.ProjectModel) As Double
            Dim Code As SteelCodes.SteelCode
            If ASD Then
                Code = SteelCodes.CodeRecords(BinaryResources.GetInt(76))
            Else
                Code = SteelCodes.CodeRecords(BinaryResources.GetInt(75))
            End If
            Dim K As Double = BinaryResources.GetDouble(51)
            Dim Lb As Double = LC.ReturnDistanceForStub(GeneralInfo, STRUT, BCs)
            Dim Lengths As SteelBeamXml.BeamCheckData = Nothing
            Lengths.Lb = Lb
            Lengths.Ly = Lb
            Lengths.Lx = Lb
            Lengths.Kx = K
            Lengths.Ky = K
            Dim Checker As New SteelDesignChecks.BeamChecker
            Dim Fractions As New FormulaFormatting.FractionBuilder
            Dim StubBeam As SteelBeamXml.SteelBeamSection = LC.Beam
            StubBeam.E = BCs.Steel(0).E
            Return CDbl(Checker.Pu_AISC_360_16(StubBeam, Lengths, Code, GeneralInfo, ASD, Fractions))
        End Function
    End Class

    ''' <summary>
    ''' SteelConnectionDeepResults pairs a stage number with that stage's ConnectionResults. A
    ''' connection's RES list holds one per calculated stage, and ReturnBasedOnStageNumber finds
    ''' them.
    ''' </summary>
    Public Class SteelConnectionDeepResults
        Public StageNumber As Integer
        Public RES As New SteelConnection.ConnectionResults
        ''' <summary>
        ''' Linear search returning the first entry with the stage number, or Nothing when the list
        ''' is Nothing or has no such stage; callers must check for Nothing.
        ''' </summary>
        Public Overloads Shared Function ReturnBasedOnStageNumber(ByRef LCRES As List(Of SteelConnectionDeepResults), ByRef StageNumber As Integer) As SteelConnectionDeepResults
            If LCRES Is Nothing Then Return Nothing
            For Each CON As SteelConnectionDeepResults In LCRES
                If CON.StageNumber = StageNumber Then
                    Return CON
                End If
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Writes the stage and then the results nested under a fixed element name with ID "1", the
        ''' name ReadXML matches.
        ''' </summary>
        Public Sub WriteToXML(ByRef wn As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SteelConnectionDeepResults")

            wn.WriteStartElement(GENNAME)
            wn.WriteAttributeString("ID", ID)
            wn.WriteElementString("Stage", CStr(Me.StageNumber))

            RES.WriteToXML(wn, "1", "SteelConnectionResults")

            wn.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Stage is parsed with CInt, and the results element is read into the existing RES rather
        ''' than a new one.
        ''' </summary>
        Public Overloads Sub ReadXML(ByRef wn As System.Xml.XmlNodeList)
            For Each child As System.Xml.XmlNode In wn
                Select Case child.LocalName
                    Case "Stage"
                        Me.StageNumber = CInt(child.InnerText)
                    Case "SteelConnectionResults"
                        RES.readxml(child.ChildNodes)

                End Select
            Next
        End Sub

    End Class


End Module
