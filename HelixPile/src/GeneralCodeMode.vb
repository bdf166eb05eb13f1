Partial Module SoilCodeDefaults
    Partial Public Class GeneralCodeMode
        ''' <summary>
        ''' Fields are public and are read or set directly by ExamineDSconsistentWithCodeMode,
        ''' SetCNCodeModeProp and SetSurchargeMethod below.
        ''' </summary>
        Public BaseStage As Integer
        Public Enabled As Boolean
        ''' <summary>
        ''' Index into SteelCodes.CodeRecords. A section passes the steel check only when both its
        ''' SteelCodeIndex and its MySteelCode equal this value.
        ''' </summary>
        Public SteelCodeIndex As Integer
        ''' <summary>
        ''' Index into SlabDesign.MaterialCodes that the section's ConcCodeIndex must equal.
        ''' </summary>
        Public ConcCodeIndex As Integer
        ''' <summary>
        ''' The consistency check reads this as an index into SteelCodes.CodeRecords and compares it
        ''' with the section's MySupportSteelCodeALL. MaxLength plays the same part against
        ''' MySupportSteelCodeULT.
        ''' </summary>
        Public MinLength As Integer
        Public MaxLength As Integer
        ''' <summary>
        ''' Index into SlabDesign.MaterialCodes. It is compared with the section's
        ''' MySupportConcCodeALL and also supplies the allowable long-term and short-term crack
        ''' widths.
        ''' </summary>
        Public CrackCodeIndex As Integer
        ''' <summary>
        ''' The consistency check reads this as a SlabDesign.MaterialCodes index and compares it
        ''' with the section's MySupportConcCodeULT.
        ''' </summary>
        Public Mode As Integer
        Public UseServiceConcreteCode As Boolean
        Public IsFlagU As Boolean
        Public IsFlagV As Boolean
        Public IsFlagW As Boolean
        Public ModeIndexX As Integer
        Public IsFlagY As Boolean
        Public IsFlagZ As Boolean
        Public IsFlagAB As Boolean
        Public IsFlagAC As Boolean
        Public ModeIndexAe As Integer
        ''' <summary>
        ''' When True, SetSurchargeMethod copies ModeIndexAg into the section's FootingCount. When
        ''' False, that count is left alone.
        ''' </summary>
        Public HasSurchargeMethod As Boolean
        Public ModeIndexAg As Integer
        Public IsFlagAI As Boolean
        Public ModeIndexAj As Integer
        Public IsFlagAK As Boolean
        Public IsFlagAM As Boolean
        Public IsFlagAO As Boolean

        ''' <summary>
        ''' The total number of "variables" contained within a GeneralCodeMode object.
        ''' </summary>
        ''' <remarks>This value must be re-entered manually after a new variable is added to a GeneralCodeMode object</remarks>
        Public Const CaseLimit As Int32 = 19

        ''' <summary>
        ''' Checks whether the code settings of the section are consistent with this code mode.
        ''' If they are not, the messages are appended to ErrorText and the function returns True.
        ''' </summary>
        Public Function ExamineDSconsistentWithCodeMode(ByRef ds As SummaryTableBuilder.DesignSection, ByRef ErrorText As String) As Boolean

            ' Becomes True at the first failed check and is never reset. Every check still runs,
            ' so all messages accumulate in ErrorText.
            Dim InternalError As Boolean = False
            ' Holds at most one pending message per group. When both checks of a group fail, the
            ' second assignment replaces the first, so the group appends one message, not two.
            Dim s As Object = Nothing


            ' Code-table names are looked up only when a check fails, and these lookups run
            ' outside the Try below. An out-of-range index therefore raises to the caller at that
            ' point.
            If ds.SteelCodeIndex <> SteelCodeIndex Then
                s = "Steel Code is not Consistent with: " & SteelCodes.CodeRecords(SteelCodeIndex).Name & "."
                ' A StageCount of 1 selects the alternative wording; the comparison itself is
                ' unchanged.
                If UnitConversions.StageCount = 1 Then s = "Steel code is inconsistent with: " & SteelCodes.CodeRecords(SteelCodeIndex).Name & "."
                InternalError = True
            End If
            If ds.MySteelCode <> SteelCodeIndex Then
                s = "Steel Code is not Consistent with: " & SteelCodes.CodeRecords(SteelCodeIndex).Name & "."
                If UnitConversions.StageCount = 1 Then s = "Steel code is inconsistent with:" & SteelCodes.CodeRecords(SteelCodeIndex).Name & "."
                InternalError = True
            End If
            ' Messages are joined onto ErrorText directly, with no separator between them.
            If s <> "" Then ErrorText &= s

            s = ""

            If ds.ConcCodeIndex <> ConcCodeIndex Then
                s = "Conc. Code is not Consistent with: " & SlabDesign.MaterialCodes(ConcCodeIndex).Name & "."
                If UnitConversions.StageCount = 1 Then s = "Concreate code is inconsistent with: " & SlabDesign.MaterialCodes(ConcCodeIndex).Name & "."
                InternalError = True
            End If
            If s <> "" Then ErrorText &= s

            s = ""


            If ds.MySupportConcCodeALL <> CrackCodeIndex Then
                s = "(Crack-Width) Conc. Code is not Consistent with: " & SlabDesign.MaterialCodes(CrackCodeIndex).Name & "."
                If UnitConversions.StageCount = 1 Then s = "(Crack-Width) Conc. Code is inconsistent with: " & SlabDesign.MaterialCodes(CrackCodeIndex).Name & "."
                InternalError = True
            End If
            If ds.MySupportConcCodeULT <> Mode Then
                s = "(Crack-Width) Conc. Code is not Consistent with: " & SlabDesign.MaterialCodes(Mode).Name & "."
                If UnitConversions.StageCount = 1 Then s = "(Crack-Width) Conc. Code is inconsistent with: " & SlabDesign.MaterialCodes(Mode).Name & "."
                InternalError = True
            End If
            If s <> "" Then ErrorText &= s


            s = ""
            If ds.MySupportSteelCodeALL <> MinLength Then
                s = "(Crack-Width) Steel Code is not Consistent with: " & SteelCodes.CodeRecords(MinLength).Name & "."
                If UnitConversions.StageCount = 1 Then s = "(Crack-Width) Steel code is inconsistent with: " & SteelCodes.CodeRecords(MinLength).Name & "."
                InternalError = True
            End If
            If ds.MySupportSteelCodeULT <> MaxLength Then
                s = "(Crack-Width) Steel Code is not Consistent with: " & SteelCodes.CodeRecords(MaxLength).Name & "."
                If UnitConversions.StageCount = 1 Then s = "(Crack-Width) Steel code is inconsistent with: " & SteelCodes.CodeRecords(MaxLength).Name & "."
                InternalError = True
            End If

            If s <> "" Then ErrorText &= s

            s = ""

            ' A mismatch of the service-concrete flag in either direction produces the same fixed
            ' message.
            If ds.UseServiceConcreteCodeIfApplicable <> UseServiceConcreteCode Then
                s = "CHECK: AXIAL COMPRESSION: CONCRETE SHAFT CHECKED ACCORDING TO NORMAL ENVIRONMENT"
                If UnitConversions.StageCount = 1 Then s = "Vertical axial force check: the shaft is checked according to the normal environment"
                InternalError = True
            End If
            If s <> "" Then ErrorText &= s

            ' Keeps the stage safety-factor message to at most one occurrence, even when several
            ' stages differ from ModeValueK.
            Dim stageReported As Boolean = False
            ' Any exception from the stage count, the crack-width lookups or stage access silently
            ' ends the remaining checks. InternalError keeps whatever it already held and is still
            ' returned.
            Try


                Dim numStages = ds.GetNumberOfStages()


                s = ""
                ' Allowable widths are compared by exact equality with the values of the material
                ' code at CrackCodeIndex.
                If ds.Crack_AllowWidth_LongTerm <> SlabDesign.MaterialCodes(CrackCodeIndex).Crack_AllowWidth_LongTerm Then
                    s = "Wrong site is for long-term crack width"
                    If UnitConversions.StageCount = 1 Then s = "Long term crack-width check limit does not meet the requirements for the selected site."
                    InternalError = True
                End If
                If s <> "" Then ErrorText &= s

                s = ""
                If ds.Crack_AllowWidth_ShortTerm <> SlabDesign.MaterialCodes(CrackCodeIndex).Crack_AllowWidth_ShortTerm Then
                    s = "Wrong site is for short-term crack width"
                    If UnitConversions.StageCount = 1 Then s = "Short term crack-width check limit does not meet the requirements for the selected site."
                    InternalError = True
                End If
                If s <> "" Then ErrorText &= s


                ' Stages are read from index 1 to numStages, so ds.Stages is used one-based. A
                ' count of zero skips the loop.
                For I = 1 To numStages
                    s = ""

                    ' And does not short-circuit, so FS_STR_Wall is read for every stage even
                    ' after the message has been reported.
                    If ds.Stages(I).FS_STR_Wall <> ModeValueK And Not stageReported Then
                        s = "STABILITY ANALYSIS IGNORED: SAFETY FACTOR SPECIFIED BY THE USER FOR STRENGTH LIMIT STATE: " & ModeValueK & "."
                        If UnitConversions.StageCount = 1 Then s = "STABILITY ANALYSIS IGNORED: SAFETY FACTOR SPECIFIED BY THE USER FOR STRENGTH LIMIT STATE: " & ModeValueK & "."
                        stageReported = True
                        InternalError = True
                    End If

                    If s <> "" Then ErrorText &= s

                Next
            Catch ex As Exception
            End Try

            ' True means at least one mismatch was found and its message was added to ErrorText.
            Return InternalError

        End Function

        ''' <summary>
        ''' Resets the given code mode to a fixed set of flags, indexes and values. Members not
        ''' assigned here keep their current values.
        ''' </summary>
        Private Sub SetCNCodeModeProp(ByRef codeMode As GeneralCodeMode)
            codeMode.IsFlagU = False
            codeMode.IsFlagV = True
            codeMode.IsFlagW = False
            codeMode.ModeIndexX = 15
            codeMode.ModeIndexAe = 15
            codeMode.IsFlagY = False
            codeMode.IsFlagAC = False
            codeMode.IsFlagZ = False
            codeMode.ModeValueAa = 1.1
            codeMode.IsFlagAB = False
            ' Entries is cleared before the two equations are added. It therefore always ends with
            ' exactly two entries, of types 0 and 3, whatever it held before.
            codeMode.Entries.Clear()
            Dim firstEntry As New EquationModule.Equation(1)
            firstEntry.EquationType = 0
            codeMode.Entries.Add(firstEntry)
            Dim secondEntry As New EquationModule.Equation(1)
            secondEntry.EquationType = 3
            codeMode.Entries.Add(secondEntry)
            ' With HasSurchargeMethod False, a later SetSurchargeMethod call leaves the section's
            ' FootingCount unchanged.
            codeMode.HasSurchargeMethod = False
            codeMode.ModeIndexAg = 0

            codeMode.ModeValueAh = 5
            codeMode.IsFlagAI = False
            codeMode.ModeIndexAj = 1
            codeMode.IsFlagAK = False
            codeMode.ModeValueAl = 5
            codeMode.IsFlagAM = False
            codeMode.ModeIndexAn = 2
            codeMode.IsFlagAO = False
        End Sub

        ''' <summary>
        ''' This is a project-level setting. It should be called only once (when creating a new project)
        ''' </summary>
        Public Sub SetOtherCodeSettings(ByRef codeMode As GeneralCodeMode, ByRef ProjSettings As SummaryTableBuilder.DesignSection)


            ' The four steps run in this fixed order on the same project settings. The surcharge
            ' step changes FootingCount only when HasSurchargeMethod is True.
            codeMode.SetSurchargeMethod(ProjSettings)
            codeMode.PassTBstiffnessMethod(ProjSettings)
            codeMode.PassPreferredWaterMethod(ProjSettings)
            codeMode.PassUndrainedState(ProjSettings)
        End Sub

        Public Sub SetSurchargeMethod(ByRef ProjSettings As SummaryTableBuilder.DesignSection)

            ' Example: with HasSurchargeMethod True and ModeIndexAg 2, FootingCount becomes 2.
            ' With the flag False, FootingCount keeps its value.
            If HasSurchargeMethod Then ProjSettings.FootingCount = ModeIndexAg

        End Sub


    End Class
End Module
