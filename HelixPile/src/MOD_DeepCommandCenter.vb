''' <summary>
''' Routes edits made through Apply forms into design sections, through one shared module-level
''' instance. Each water routine does the same steps. It finds the section returned by GetMyDSparent
''' and can widen the target from one stage to every stage after asking the user. It then writes one
''' water flag across that stage range and resets the section's calculated state. Finally it repeats
''' the write and reset on every other section linked back to the edited index. The single-section
''' overloads do the actual writes, so the array overloads only choose sections and ranges. Surface
''' surcharges follow a separate path: a new surcharge is appended, filled for every stage, fitted
''' to the section and then activated.
''' </summary>
Friend Module MOD_DeepCommandCenter


''' <summary> The Command Center handles Apply Forms </summary>
Public DeepCommandCenter As New DeepCommandCenters

    Public Class DeepCommandCenters
        ''' <summary>
        ''' Shared by every instance and False until set elsewhere; no routine in this class reads
        ''' or changes it.
        ''' </summary>
        Public Shared ReadyForCommand As Boolean = False '<-- flag for command center to start reacting.


        ''' <summary>
        ''' All arguments are ByRef, so the caller sees the widened range in iST1/iST2 and the
        ''' stored choice in OptApplyToAllStages. When all stages are not chosen, iST1/iST2 keep the
        ''' values the caller gave them.
        ''' </summary>
        Sub AskApplyToAllStages(ByRef OptAskApplyToAllStages As Boolean, ByRef OptApplyToAllStages As Boolean,
                                ByRef iST As Integer, ByRef iST1 As Integer, ByRef iST2 As Integer, ByRef nST1 As Integer)

            If OptAskApplyToAllStages Then
                ' When the stage count is zero or below, no prompt is shown and the single-stage
                ' range stays.
                If nST1 <= 0 Then Exit Sub
                If MsgBox("Would you like to apply the same wall conditions for all stages?",
                      MsgBoxStyle.YesNo, ModMain.MyProgName & ":  Warning?") = vbYes Then
                    ' Example: nST1 = 5 and a Yes answer give stages 0 through 5 inclusive, since
                    ' callers loop To iST2.
                    iST1 = 0
                    iST2 = nST1
                    OptApplyToAllStages = True
                Else
                    OptApplyToAllStages = False
                End If
            Else
                ' Without a prompt, a choice already stored as True still widens the range to
                ' 0..nST1.
                If OptApplyToAllStages Then
                    iST1 = 0
                    iST2 = nST1
                End If
            End If


        End Sub


#Region "Water Conditions (Apply graphically and through forms)"

        ''' <summary>
        ''' The write goes to the section found by GetMyDSparent, which need not be DS(DSindex),
        ''' while linked sections are matched on LinkIndex = DSindex. Example: iST = 2 with five
        ''' stages and a No answer changes only stage 2 of each affected section.
        ''' </summary>
        Public Sub ApplyWaterTidalConditions(ByRef DS As SummaryTableBuilder.DesignSection(), ByRef DSindex As Integer, ByRef MyChoice As Boolean,
                                         ByRef iST As Integer, OptAskApplyToAllStages As Boolean)


            ' Both bounds start at the current stage, so without a prompt or after a No answer
            ' only that stage is written.
            Dim iST1 As Integer = iST
            Dim iST2 As Integer = iST

            Dim jDS As Integer = GetMyDSparent(DS, DSindex)
            Dim MySTNum As Integer = DS(jDS).GetNumberOfStages()

            ' OptApplyToAllStages is a fresh False local, so the user is asked on every call and
            ' no answer carries over to the next one.
            If OptAskApplyToAllStages And MySTNum > 0 Then
                Dim OptApplyToAllStages As Boolean = False
                AskApplyToAllStages(OptAskApplyToAllStages, OptApplyToAllStages, iST, iST1, iST2, MySTNum)
            End If

            ApplyWaterTidalConditions(DS(jDS), MyChoice, iST1, iST2)

            ' Each changed section is reset right after its flags are written, here and again for
            ' each linked section below.
            MOD_DesignSection.ResetCalculatedDesignSection(DS(jDS), False)


            ' Every other section linking to DSindex gets the same choice over the same stage
            ' range, so each must have stages up to index iST2.
            For iDS As Integer = 0 To DS.GetUpperBound(0)
                If iDS = jDS Then Continue For
                If DS(iDS).LinkToDesignSection Then
                    If DS(iDS).LinkIndex = DSindex Then
                        ApplyWaterTidalConditions(DS(iDS), MyChoice, iST1, iST2)
                        MOD_DesignSection.ResetCalculatedDesignSection(DS(iDS), False)
                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Sets WaterData.UseDrainage to MyChoice on stages MyN1 through MyN2 inclusive; when MyN1
        ''' &gt; MyN2 nothing changes.
        ''' </summary>
        Public Sub ApplyWaterTidalConditions(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyChoice As Boolean,
                                        ByRef MyN1 As Integer, ByRef MyN2 As Integer)

            For i As Integer = MyN1 To MyN2
                DS.Stages(i).WaterData.UseDrainage = MyChoice
            Next

        End Sub


        ''' <summary>
        ''' Same flow as ApplyWaterTidalConditions, but the flag written is UseInitialHead.
        ''' </summary>
        Public Sub ApplyWaveFloodingConditions(ByRef DS As SummaryTableBuilder.DesignSection(), ByRef DSindex As Integer, ByRef MyChoice As Boolean,
                                         ByRef iST As Integer, OptAskApplyToAllStages As Boolean)

            Dim iST1 As Integer = iST
            Dim iST2 As Integer = iST

            Dim jDS As Integer = GetMyDSparent(DS, DSindex)
            Dim MySTNum As Integer = DS(jDS).GetNumberOfStages()

            If OptAskApplyToAllStages And MySTNum > 0 Then
                Dim OptApplyToAllStages As Boolean = False
                AskApplyToAllStages(OptAskApplyToAllStages, OptApplyToAllStages, iST, iST1, iST2, MySTNum)
            End If

            ApplyWaveFloodingConditions(DS(jDS), MyChoice, iST1, iST2)

            MOD_DesignSection.ResetCalculatedDesignSection(DS(jDS), False)

            For iDS As Integer = 0 To DS.GetUpperBound(0)
                If iDS = jDS Then Continue For
                If DS(iDS).LinkToDesignSection Then
                    If DS(iDS).LinkIndex = DSindex Then
                        ApplyWaveFloodingConditions(DS(iDS), MyChoice, iST1, iST2)
                        MOD_DesignSection.ResetCalculatedDesignSection(DS(iDS), False)
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Writes UseInitialHead on stages MyN1 through MyN2 inclusive.
        ''' </summary>
        Public Sub ApplyWaveFloodingConditions(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyChoice As Boolean,
                                        ByRef MyN1 As Integer, ByRef MyN2 As Integer)

            For i As Integer = MyN1 To MyN2
                DS.Stages(i).WaterData.UseInitialHead = MyChoice
            Next
        End Sub


        ''' <summary>
        ''' Same flow again, writing UseBoundaryCondition.
        ''' </summary>
        Public Sub ApplyFlowFloodingConditions(ByRef DS As SummaryTableBuilder.DesignSection(), ByRef DSindex As Integer, ByRef MyChoice As Boolean,
                                         ByRef iST As Integer, OptAskApplyToAllStages As Boolean)


            Dim iST1 As Integer = iST
            Dim iST2 As Integer = iST

            Dim jDS As Integer = GetMyDSparent(DS, DSindex)
            Dim MySTNum As Integer = DS(jDS).GetNumberOfStages()

            If OptAskApplyToAllStages And MySTNum > 0 Then
                Dim OptApplyToAllStages As Boolean = False
                AskApplyToAllStages(OptAskApplyToAllStages, OptApplyToAllStages, iST, iST1, iST2, MySTNum)
            End If

            ApplyFlowFloodingConditions(DS(jDS), MyChoice, iST1, iST2)

            MOD_DesignSection.ResetCalculatedDesignSection(DS(jDS), False)


            For iDS As Integer = 0 To DS.GetUpperBound(0)
                If iDS = jDS Then Continue For
                If DS(iDS).LinkToDesignSection Then
                    If DS(iDS).LinkIndex = DSindex Then
                        ApplyFlowFloodingConditions(DS(iDS), MyChoice, iST1, iST2)
                        MOD_DesignSection.ResetCalculatedDesignSection(DS(iDS), False)
                    End If
                End If
            Next

        End Sub

        ''' <summary>
        ''' Writes UseBoundaryCondition on stages MyN1 through MyN2 inclusive.
        ''' </summary>
        Public Sub ApplyFlowFloodingConditions(ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyChoice As Boolean,
                                        ByRef MyN1 As Integer, ByRef MyN2 As Integer)

            For i As Integer = MyN1 To MyN2
                DS.Stages(i).WaterData.UseBoundaryCondition = MyChoice
            Next
        End Sub

#End Region


#Region "Surface Surcharges"

        ''' <summary>
        ''' Adds straight to DS(DS_Index), with no parent lookup and no linked-section pass, unlike
        ''' the water routines.
        ''' </summary>
        Public Sub AddNewSurfaceSurchargeWithForm(ByRef DS As SummaryTableBuilder.DesignSection(), DS_Index As Integer,
                                                MyX1 As Double, MyY1 As Double, MyX2 As Double, MyY2 As Double,
                                                MyQz As Double, MyQx As Double, ByRef StageCur As Integer,
                                                Optional LaunchForm As Boolean = False)
            AddNewSurfaceSurcharge(DS(DS_Index).Surcharges, MyX1, MyY1, MyX2, MyY2, MyQz, MyQx, DS(DS_Index), StageCur)

            If LaunchForm Then
                ' The new surcharge is the last list entry, so Count - 1 is its index; the edit
                ' form is built with that index, the current stage and the section index.
                Dim NewID As Integer = DS(DS_Index).Surcharges.Count - 1
                Dim ff As New FRM_EditSurfaceLoad(NewID, StageCur, DS_Index)
            End If
        End Sub

        ''' <summary> Add a new Surface Surcharge to the List. </summary>
        Sub AddNewSurfaceSurcharge(ByRef MySUR As List(Of SurchargeCalculations.Surcharge),
                               MyX1 As Double, MyY1 As Double, MyX2 As Double, MyY2 As Double,
                               MyQz As Double, MyQx As Double, ByRef DS As SummaryTableBuilder.DesignSection, ByRef StageCur As Integer)


            ' Refreshes Nstages from the section first, so the per-stage surcharge data is sized
            ' to the present stage count.
            DS.Nstages = DS.GetNumberOfStages()
            Dim nStages As Integer = DS.Nstages

            Dim i As Integer
            'Create a new surcharge on list
            MySUR.Add(New SurchargeCalculations.Surcharge)
            i = MySUR.Count - 1
            ' The name is set to the surcharge's list index.
            MySUR(i).Name = i

            ' Orders the x bounds so that X1 <= X2; for example, 10 and 4 are stored as X1 = 4 and
            ' X2 = 10.
            If MyX1 > MyX2 Then
                Dim SWP As Double = MyX2
                MyX2 = MyX1
                MyX1 = SWP
            End If

            MySUR(i).Type = 1
            MySUR(i).X1 = MyX1
            MySUR(i).X2 = MyX2
            MySUR(i).IsSurface = True
            MySUR(i).IsElastic = True
            MySUR(i).IsOnWall = False
            MySUR(i).KeepBehindWall = False
            'Since this is a surface surcharge there is no need to have separation between the loads at top and base at a given stage.
            'Just use the high Qz loads. 
            MySUR(i).RedimPreserveStages(nStages)
            Dim j As Integer
            ' Fills indices 0 through nStages inclusive, that is nStages + 1 entries, with equal
            ' loads at both ends. Every stage starts inactive, and switching it on is left to
            ' ActivateSurcharge.
            For j = 0 To nStages
                MySUR(i).Stages(j).qX1 = MyQx
                MySUR(i).Stages(j).qX2 = MyQx
                MySUR(i).Stages(j).qZ1 = MyQz
                MySUR(i).Stages(j).qZ2 = MyQz
                MySUR(i).Stages(j).IsActive = False
            Next

            'Adjust the surface surcharge points
            Call SummaryTableBuilder.AdjustSurfaceSurcharge(MySUR(i), DS.Stages, DS)

            ' Activation runs only after AdjustSurfaceSurcharge has fitted the points, and
            ' receives StageCur and nStages.
            Call MOD_DesignSection.ActivateSurcharge(MySUR(i), True, StageCur, nStages)


        End Sub

#End Region


    End Class


End Module
