' Builds the soil code set a stage works with, picks the active user code, copies settings from a
' linked design section, lowers the model bottom below the deepest pile reach, recomputes pile
' loads, shares footing strip maxima among sibling sections and drives OpenSees finite-element
' runs. Return_TempUserCode fills a caller-owned SoilCodeSet from either one chosen code column or
' one multiple-code entry, then rescales its resistances by the consequence PhiFactor. Both FEM
' runners follow the same order: import, mesh, construct, record into the per-section folder
' FEM\DS<index>\, then run.
Imports RenveVo

Imports HelixPile.MOD_3D_Project

Module MOD_DesignSection

    Partial Public Class DesignSection

        'Consequence factors


        Public Sub Return_TempUserCode(ByRef i As Integer, ByRef SoilCodeIndex1 As Integer, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet)

            ' Resets the cases and seeds case 0 with a clone of the first default column's first
            ' case. When neither branch below applies, the consequence scaling further down works
            ' on this default case.
            tempUserCode.ResetCases(0)
            tempUserCode.Cases(0) = SoilCodeDefaults.Columns(0).Cases(0).Clone()
            'check if using a soil code 
            If Me.Stages(i).SoilCode_Use = True And Me.Stages(i).UseMultipleCodes = False Then
                tempUserCode.Name = SoilCodeDefaults.Columns(Stages(i).SoilCode_Index).Name
                tempUserCode.IsActive6 = SoilCodeDefaults.Columns(Stages(i).SoilCode_Index).IsActive6

                tempUserCode.Cases(0) = SoilCodeDefaults.Columns(Me.Stages(i).SoilCode_Index).Cases(Me.Stages(i).SoilCode_Case)
                tempUserCode.HasGeneralCodeMode = SoilCodeDefaults.Columns(Me.Stages(i).SoilCode_Index).HasGeneralCodeMode
                tempUserCode.GeneralCodeMode = SoilCodeDefaults.Columns(Me.Stages(i).SoilCode_Index).GeneralCodeMode
                ' Pile resistance cases are cloned one by one into the cleared list. An exception
                ' ends the copy silently and leaves only the entries added so far.
                Try
                    tempUserCode.PileResistanceCases.Clear()
                    For Each S In SoilCodeDefaults.Columns(Me.Stages(i).SoilCode_Index).PileResistanceCases
                        tempUserCode.PileResistanceCases.Add(S.Clone())
                    Next
                Catch ex As Exception

                End Try


                Try
                    tempUserCode.Reinforcements.Clear()
                    ' Each reinforcement gets a fresh PileResistanceFactor, and the source entry
                    ' copies its values into it with CopyTo, so index j stays aligned between
                    ' source and target.
                    For j = 0 To SoilCodeDefaults.Columns(Me.Stages(i).SoilCode_Index).Reinforcements.Count - 1
                        tempUserCode.Reinforcements.Add(New SoilCodeDefaults.PileResistanceFactor)
                        SoilCodeDefaults.Columns(Stages(i).SoilCode_Index).Reinforcements(j).CopyTo(tempUserCode.Reinforcements(j))
                    Next
                Catch ex As Exception

                End Try
                ' ConsequenceIndex selects an entry from this factors list at the end of the
                ' method.
                tempUserCode.Factors = SoilCodeDefaults.AdditionalLoad.CloneList(SoilCodeDefaults.Columns(Stages(i).SoilCode_Index).Factors)
                'check if we are using multiple codes
            ElseIf Me.Stages(i).UseMultipleCodes = True And Stages(i).Mult_Codes(SoilCodeIndex1) = True Then
                tempUserCode.Cases(0) = SoilCodeDefaults.ColumnList(SoilCodeIndex1).Cases(0).Clone
                tempUserCode.IsActive6 = SoilCodeDefaults.ColumnList(SoilCodeIndex1).IsActive6
                tempUserCode.HasGeneralCodeMode = SoilCodeDefaults.ColumnList(SoilCodeIndex1).HasGeneralCodeMode
                tempUserCode.GeneralCodeMode = SoilCodeDefaults.ColumnList(SoilCodeIndex1).GeneralCodeMode
                Try
                    ' F_LPfavor is forced to 1 on the cloned case. Because this sits inside the
                    ' Try, a failure here also skips the name and resistance-case copies.
                    tempUserCode.Cases(0).F_LPfavor = 1
                    Dim imax1 As Integer = SoilCodeDefaults.ColumnList(SoilCodeIndex1).PileResistanceCases.Count - 1
                    tempUserCode.Name = SoilCodeDefaults.ColumnList(SoilCodeIndex1).Name
                    tempUserCode.PileResistanceCases.Clear()
                    For k = 0 To imax1
                        tempUserCode.PileResistanceCases.Add(SoilCodeDefaults.ColumnList(SoilCodeIndex1).PileResistanceCases(k).Clone)
                    Next
                Catch ex As Exception
                End Try

                Try
                    Dim imax0 As Integer = SoilCodeDefaults.ColumnList(SoilCodeIndex1).Reinforcements.Count - 1
                    tempUserCode.Reinforcements.Clear()
                    For k = 0 To imax0
                        tempUserCode.Reinforcements.Add(New SoilCodeDefaults.PileResistanceFactor)
                        SoilCodeDefaults.ColumnList(SoilCodeIndex1).Reinforcements(k).CopyTo(tempUserCode.Reinforcements(k))
                    Next
                Catch ex As Exception
                End Try
                tempUserCode.Factors = SoilCodeDefaults.AdditionalLoad.CloneList(SoilCodeDefaults.ColumnList(SoilCodeIndex1).Factors)
            End If
            ' The consequence adjustment runs only when ConsequenceIndex is 0 or more (it defaults
            ' to -1) and falls inside the factors list. Example: with PhiFactor c = 1.1, c goes to
            ' the phi adjustment of the case and to the reinforcement adjustment, and 1/c ≈ 0.909
            ' goes to MultiplyListByFactors for the pile resistance cases.
            If Me.ConsequenceIndex >= 0 Then
                If tempUserCode.Factors Is Nothing = False Then
                    If Me.ConsequenceIndex <= tempUserCode.Factors.Count - 1 Then
                        Dim c As Double
                        c = tempUserCode.Factors(Me.ConsequenceIndex).PhiFactor
                        SoilCodeDefaults.SoilCodeCaseAdjustPHIresistances(tempUserCode.Cases(0), c)
                        SoilCodeDefaults.PileResistanceFactors.MultiplyListByFactors(tempUserCode.PileResistanceCases, 1 / c)
                        SoilCodeDefaults.PileResistanceFactor.AdjustListFactors(tempUserCode.Reinforcements, c)
                    End If
                End If

            End If
        End Sub

        Public Function Return_CurrentUserSoilCode() As Integer
            ' Returns 0 when multiple codes are off, when no entry has UseCode set, or when
            ' reading Stages(0) throws. Only stage 0 is examined.
            Dim tempCodeIndex As Integer = 0
            Try
                If Me.Stages(0).UseMultipleCodes Then
                    ' The first MultCode entry with UseCode set wins; any later entries are
                    ' ignored.
                    For i = 0 To Me.Stages(0).MultCode.Count - 1
                        If Me.Stages(0).MultCode(i).UseCode = True Then
                            tempCodeIndex = Me.Stages(0).MultCode(i).UserCodeIndex
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try

            Return tempCodeIndex
        End Function
        Public Function Return_UserCodeIndex() As Integer
            Dim tempCodeIndex As Integer = 0
            ' Gives the same result as Return_CurrentUserSoilCode.
            tempCodeIndex = Me.Return_CurrentUserSoilCode
            Return tempCodeIndex
        End Function

        Public Sub PassFromLinkedDesignSection(ByRef DSindex As Integer)
            Try
                ' Copies from the linked section only when linking is on and LinkIndex differs
                ' from the caller's DSindex. Any exception during the copy is swallowed.
                If Me.LinkToDesignSection = True Then
                    If Me.LinkIndex <> DSindex Then
                        Copy_DesignSection(MOD_3D_Project.Project3D.DesignSections(Me.LinkIndex), Me, True, True, True, True, True, True, False, False, False, False)
                    End If
                End If
            Catch

            End Try
        End Sub

        Public Sub AdjustModelBottom()
            Dim tempBottom As Double
            Dim increment As Double

            ' The candidate starts one increment above the current bottom. The check at the end
            ' lets ProjectInfo.Bottom only move down, so with no supports the bottom stays
            ' unchanged.
            tempBottom = Me.ProjectInfo.Bottom
            increment = 5  'use 5 m minimum increment

            tempBottom += increment

            If Me.ProjectInfo.UnitSystem > 1 Then
                increment = 2
            End If

            ' A pile's lowest reach is Z minus MaxDepth times the sine of its angle in degrees.
            ' Example: Z = 0, MaxDepth = 20 and angle 90 give -20; Int(-20/5)*5 = -20, then one
            ' increment down gives -25. Int floors toward minus infinity, so -22 becomes
            ' Int(-4.4)*5 = -25 and then -30.
            For Each HP In Me.Supports
                tempBottom = Math.Min(HP.MyPile.Z - Me.Stages(0).HelicalSettings.MaxDepth * Math.Sin(HP.MyPile.Angle * Math.PI / 180), tempBottom)
                'round tempbottom to 5 increment
                tempBottom = Int(tempBottom / increment) * increment
                tempBottom -= increment 'always dig one deeper


            Next

            ' ProjectInfo and MyInfo are lowered together so that both hold the same bottom.
            If tempBottom < Me.ProjectInfo.Bottom Then
                Me.ProjectInfo.Bottom = tempBottom
                Me.MyInfo.Bottom = tempBottom

            End If
        End Sub





        Public Sub CalculateAllLoads()
            'calculate load groups for all piles
            For Each S In Me.Supports
                ' Each pile recomputes its load groups for all stages against this section.
                S.MyLoads.CalculateAllLoadsAllStages(Me)
            Next
        End Sub

        ''' <summary>
        ''' Identifies all other design sections that share the same parent section. Returns an integer list of design section indexes.
        ''' </summary>
        ''' <param name="MyDSindex">Integer design section index</param>
        ''' <param name="DS">Array of design sections (pass Project3D.DesignSections)</param>
        ''' <returns>A list of integers corresponding to similar linked design section indexes</returns>
        Public Function GetListOfLinkedDesignSections(ByRef MyDSindex As Integer, ByRef DS() As MOD_DesignSection.DesignSection) As List(Of Integer)
            Dim L As New List(Of Integer)
            ' Siblings are the sections whose GetMyDSparent result equals this section's. The
            ' section itself is skipped, and an empty list is returned when no other section
            ' shares the parent.
            Dim ParentIndex As Integer = MOD_DesignSection.GetMyDSparent(DS, MyDSindex)
            For i = 0 To DS.GetUpperBound(0)
                If i <> MyDSindex Then
                    If MOD_DesignSection.GetMyDSparent(DS, i) = ParentIndex Then
                        L.Add(i)
                    End If
                End If
            Next
            Return L
        End Function

        Public Sub SetFootingStripGlobal(ByRef DSindex As Integer, ByRef P3 As Project3D_Deep)
            Dim L As List(Of Integer) = Me.GetListOfLinkedDesignSections(DSindex, P3.DesignSections)

            ' Only calculated siblings with the same footing count are used. Footings are paired
            ' by position, so footing fn here takes the strip maxima from footing fn in the
            ' sibling.
            If L.Count > 0 Then
                For Each D In L
                    If P3.DesignSections(D).IsCalculated Then
                        If P3.DesignSections(D).Footings.Count = Me.Footings.Count Then
                            For fn = 0 To Me.Footings.Count - 1
                                Me.Footings(fn).PassMatchSlabStripGlobalMax(P3.DesignSections(D).Footings(fn))
                            Next
                        End If
                    End If
                Next
            End If
        End Sub

        Public Function UseFE() As Boolean
            ' ModelType 1 selects the finite-element route; any other value returns False.
            If Me.ModelType = 1 Then
                Return True
            Else
                Return False
            End If
        End Function

        'FEM single helical pile

        Public Sub runFEManalysisSinglePile(ByRef DSindex As Integer)
            ' The model is imported, meshed and then constructed before recording. The folder
            ' OpenSeesDIR\FEM\DS<index>\ is created if it does not exist. The run call names the
            ' same folder with forward slashes, relative to OpenSeesDIR, with base name
            ' FEManalysis.
            ImportModelinSystematicFEMSingle()
            Me.systematicFEMmodel.GenerateMesh()
            'build the model in OpenSees
            Me.systematicFEMmodel.ConstructModel()
            'run model and store in folder
            If My.Computer.FileSystem.DirectoryExists(OpenSeesDIR & "FEM\DS" & DSindex & "\") = False Then
                My.Computer.FileSystem.CreateDirectory(OpenSeesDIR & "FEM\DS" & DSindex & "\")
            End If
            Me.systematicFEMmodel.RecordModelOPENSEES(OpenSeesDIR & "FEM\DS" & DSindex & "\", "FEManalysis")
            Me.systematicFEMmodel.runAnalysisOPENSEES(OpenSeesDIR, "FEM/DS" & DSindex & "/FEManalysis")
        End Sub
        'FEM single pile group
        Public Sub runFEManalysisSinglePilegroup(ByRef DSindex As Integer)
            ' Same pipeline as the single-pile run; only the import step differs, bringing in a
            ' pile group.
            ImportModelinSystematicFEMsinglepilegroup()
            Me.systematicFEMmodel.GenerateMesh()
            'build the model in OpenSees
            Me.systematicFEMmodel.ConstructModel()
            'run model and store in folder
            If My.Computer.FileSystem.DirectoryExists(OpenSeesDIR & "FEM\DS" & DSindex & "\") = False Then
                My.Computer.FileSystem.CreateDirectory(OpenSeesDIR & "FEM\DS" & DSindex & "\")
            End If
            Me.systematicFEMmodel.RecordModelOPENSEES(OpenSeesDIR & "FEM\DS" & DSindex & "\", "FEManalysis")
            Me.systematicFEMmodel.runAnalysisOPENSEES(OpenSeesDIR, "FEM/DS" & DSindex & "/FEManalysis")
        End Sub

    End Class


End Module
