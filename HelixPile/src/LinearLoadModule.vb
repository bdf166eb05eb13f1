''' <summary>
''' Defines staged linear loads along a segment, with per-stage intensities at its start and end
''' held in a list of StageLinearLoadParameters. The getters clamp a requested stage to the last one
''' present and, under IsSameAllStages, take values from stage 0. CalculateStageLoad multiplies a
''' raw value by a factor picked from a soil code case according to load Type and sign. Stage edits
''' keep at least one stage and copy the previous stage into added ones. Loads are written to and
''' read from XML, and copies are made field by field, so stages are never shared between loads.
''' </summary>
Module LinearLoadModule


    Public Class LinearLoad

        Public Name As String
        Public IsPermanent As Boolean
        ''' <summary>
        ''' Selects the factor pair in CalculateStageLoad; values 0 to 26 each have a case, and any
        ''' other value gives a factor of 0.
        ''' </summary>
        Public Type As Integer
        Public ForceType As Integer

        ''' <summary>
        ''' Named values for Type; CalculateStageLoad handles Type by number and covers more values
        ''' than these six.
        ''' </summary>
        Public Const TypeDeadLoad As Integer = 0
        Public Const TypeLiveLoad As Integer = 1
        Public Const TypeSeismic As Integer = 2
        Public Const TypeCreep As Integer = 3
        Public Const TypeDrag As Integer = 4
        Public Const TypeWind As Integer = 5

        Public LoadIsULT As Boolean
        ''' <summary>
        ''' When True, the getters take stage 0's values for every stage, but the requested stage's
        ''' own IsActive flag still decides whether the load is zero.
        ''' </summary>
        Public IsSameAllStages As Boolean

        Public StartX As Double
        Public EndX As Double
        Public StartY As Double
        Public EndY As Double
        Public StartZ As Double
        Public EndZ As Double

        ''' <summary>
        ''' Index i holds stage i. The getters tolerate an empty list by returning 0 or False.
        ''' </summary>
        Public Stages As New List(Of StageLinearLoadParameters)

        Public Tolerance As Double = 0
        ''' <summary>
        ''' If True the load is dynamic excitation type
        ''' </summary>
        Public isDynamicExcitation As Boolean = False

        ''' <summary>
        ''' The excitation multiplier id.
        ''' </summary>
        Public excitationMultiplierId As Integer = 0

        ''' <summary>
        ''' Starts with one active stage with zero values, so a new load acts in every stage until
        ''' edited.
        ''' </summary>
        Sub New()
            Name = ("")
            IsSameAllStages = True
            Stages.Add(New StageLinearLoadParameters)
            StartY = 0
            EndY = 0
            ForceType = 0
            Stages(0).IsActive = True
        End Sub

        ''' <summary>
        ''' Creates nstages + 1 active stages, indices 0 to nstages; nstages = 2 gives three stages.
        ''' </summary>
        Sub New(ByVal nstages As Integer)
            Name = ("")
            IsSameAllStages = True
            For i = 0 To nstages
                Stages.Add(New StageLinearLoadParameters)
                Stages(i).IsActive = True
            Next
            StartY = 0
            EndY = 0
            StartZ = 0
            EndZ = 0
            ForceType = 0
        End Sub

        ''' <summary>
        ''' Builds a new list of independent clones; the source list and its loads are left
        ''' unchanged.
        ''' </summary>
        Public Shared Function CloneList(ByRef SList As List(Of LinearLoad)) As List(Of LinearLoad)

            Dim newlist As New List(Of LinearLoad)

            For Each Load In SList
                newlist.Add(Load.Clone)
            Next

            Return newlist

        End Function

        ''' <summary>
        ''' L2 is replaced with a new LinearLoad, so the caller's variable ends up pointing at a
        ''' fresh copy, and any object it held before is left as it was. The constructor's default
        ''' stage is cleared before this load's stages are copied one by one.
        ''' </summary>
        Public Sub Copy(ByRef L2 As LinearLoad)
            L2 = New LinearLoad

            L2.Name = Me.Name
            L2.IsPermanent = Me.IsPermanent
            L2.LoadIsULT = Me.LoadIsULT
            L2.IsSameAllStages = Me.IsSameAllStages
            L2.Type = Me.Type
            L2.ForceType = Me.ForceType

            L2.StartX = Me.StartX
            L2.EndX = Me.EndX
            L2.StartY = Me.StartY
            L2.EndY = Me.EndY
            L2.StartZ = Me.StartZ
            L2.EndZ = Me.EndZ

            L2.Stages.Clear()
            For Each stage In Me.Stages
                Dim tmps As New StageLinearLoadParameters
                ' StageLinearLoadParameters.Copy replaces tmps with a new object, so the instance
                ' created just above is discarded by the copy.
                stage.Copy(tmps)
                L2.Stages.Add(tmps)
            Next
            L2.isDynamicExcitation = Me.isDynamicExcitation
            L2.excitationMultiplierId = Me.excitationMultiplierId

        End Sub

        ''' <summary>
        ''' The same field-by-field copy as Copy, but returned rather than written into a ByRef
        ''' argument.
        ''' </summary>
        Public Function Clone() As LinearLoad


            Dim L2 As New LinearLoad

            L2.Name = Me.Name
            L2.IsPermanent = Me.IsPermanent
            L2.LoadIsULT = Me.LoadIsULT
            L2.IsSameAllStages = Me.IsSameAllStages
            L2.Type = Me.Type
            L2.ForceType = Me.ForceType

            L2.StartX = Me.StartX
            L2.EndX = Me.EndX
            L2.StartY = Me.StartY
            L2.EndY = Me.EndY
            L2.StartZ = Me.StartZ
            L2.EndZ = Me.EndZ

            L2.Stages.Clear()
            For Each stage In Me.Stages
                Dim tmps As New StageLinearLoadParameters
                stage.Copy(tmps)
                L2.Stages.Add(tmps)
            Next
            L2.isDynamicExcitation = Me.isDynamicExcitation
            L2.excitationMultiplierId = Me.excitationMultiplierId
            Return L2

        End Function

        ''' <summary>
        ''' Appends an active zero-valued stage. When an earlier stage exists, the new stage is then
        ''' overwritten with a copy of the previous last stage; for example, with two stages, the
        ''' new third one becomes a copy of stage 1.
        ''' </summary>
        Public Sub AddStage()
            Dim stg As New StageLinearLoadParameters
            stg.IsActive = True
            stg.StartValue = 0
            stg.EndValue = 0
            Stages.Add(stg)


            If Me.Stages.Count > 1 Then

                Dim oldindx As Integer = Me.Stages.Count - 2
                Dim newindx As Integer = oldindx + 1
                CopyStage(oldindx, newindx)
            End If
        End Sub

        ''' <summary>
        ''' Never removes the last remaining stage. When more than one stage exists, num must be a
        ''' valid index, or RemoveAt throws.
        ''' </summary>
        Public Sub DeleteStage(ByRef num As Integer)
            If Stages.Count > 1 Then
                Stages.RemoveAt(num)
            End If
        End Sub

        ''' <summary>
        ''' Stages(newindx) is passed ByRef, and VB writes the new object created by Copy back into
        ''' the list. The target slot therefore gets a separate copy of the old stage rather than a
        ''' shared reference.
        ''' </summary>
        Public Sub CopyStage(ByRef oldindx As Integer, ByRef newindx As Integer)
            Stages(oldindx).Copy(Stages(newindx))
        End Sub

        ''' <summary>
        ''' Clamps Stage to the last index and returns 0 if that stage is inactive. Otherwise it
        ''' returns the start value of that stage, or of stage 0 when IsSameAllStages is True. With
        ''' three stages, Stage = 7 reads stage 2's flag; if that stage is active and values are
        ''' shared, stage 0's StartValue is returned.
        ''' </summary>
        Public Function GetStartLoad(ByRef Stage As Integer) As Double

            If Stages.Count = 0 Then Return 0

            Dim stg As Integer = Math.Min(Stages.Count - 1, Stage)

            If Stages(stg).IsActive = False Then Return 0
            If IsSameAllStages = True Then stg = 0

            Return Me.Stages(stg).StartValue

        End Function

        ''' <summary>
        ''' Follows the same rules as GetStartLoad but returns EndValue.
        ''' </summary>
        Public Function GetEndLoad(ByRef Stage As Integer) As Double

            If Stages.Count = 0 Then Return 0

            Dim stg As Integer = Math.Min(Stages.Count - 1, Stage)

            If Stages(stg).IsActive = False Then Return 0
            If IsSameAllStages = True Then stg = 0

            Return Me.Stages(stg).EndValue

        End Function

        ''' <summary>
        ''' Returns the area of the load trapezoid: the segment's length in the X-Y plane times the
        ''' mean of the start and end values. From (0,0) to (3,4) with values 2 and 4, L = 5 and the
        ''' total is 5 × 0.5 × 6 = 15. The Z coordinates do not enter.
        ''' </summary>
        Public Function GetTotalLoad(ByRef Stage As Integer) As Double
            Dim xx As Double = Me.GetStartLoad(Stage)
            Dim x As Double = Me.GetEndLoad(Stage)
            Dim L As Double = Math.Sqrt((EndX - StartX) ^ 2 + (EndY - StartY) ^ 2)
            Return L * 0.5 * (xx + x)
        End Function

        ''' <summary>
        ''' Factors the start value using only the first case of the code set; version chooses which
        ''' factor of the pair applies, as in CalculateStageLoad.
        ''' </summary>
        Public Function ReturnDesignLoadQ1(ByRef STAGE As Integer, ByRef ver As SoilCodeDefaults.SoilCodeSet, ByRef version As Integer) As Double
            Dim L1 As Double = GetStartLoad(STAGE)
            L1 = CalculateStageLoad(L1, ver.Cases(0), version)
            Return L1
        End Function

        ''' <summary>
        ''' End-value counterpart of ReturnDesignLoadQ1, also using only the first case.
        ''' </summary>
        Public Function ReturnDesignLoadQ2(ByRef STAGE As Integer, ByRef ver As SoilCodeDefaults.SoilCodeSet, ByRef version As Integer) As Double
            Dim L2 As Double = GetEndLoad(STAGE)
            L2 = CalculateStageLoad(L2, ver.Cases(0), version)
            Return L2
        End Function

        ''' <summary>
        ''' Clamps like the getters but reads the clamped stage's own flag even when IsSameAllStages
        ''' is True.
        ''' </summary>
        Public Function IsActive(ByRef Stage As Integer) As Boolean
            If Stages.Count = 0 Then Return False

            Dim stg As Integer = Math.Min(Stages.Count - 1, Stage)
            Return Stages(stg).IsActive

        End Function

        ''' <summary>
        ''' IDs count only non-Nothing loads from 0, so they stay contiguous; the Count attribute is
        ''' written with an empty value.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef ID As String, ByRef L As List(Of LinearLoad))

            w.WriteStartElement(ID)
            w.WriteAttributeString("Count", "")
            Dim i As Integer = -1
            For Each LL In L
                If Not LL Is Nothing Then
                    i += 1
                    LL.WriteToXml(w, i)
                End If
            Next

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' L is replaced with a new list, so a list object shared elsewhere by the caller is not
        ''' emptied; only children named Load are read.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef x As Xml.XmlNodeList, ByRef L As List(Of LinearLoad))
            L = New List(Of LinearLoad)
            L.Clear()

            For Each xl2 As Xml.XmlNode In x
                Select Case xl2.LocalName
                    Case "Load"
                        Dim LL As New LinearLoad

                        LL.ReadFromXML(xl2)
                        L.Add(LL)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Scalars are written as text by implicit conversion, followed by one child element per
        ''' stage with its list position as ID.
        ''' </summary>
        Public Sub WriteToXml(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("Load")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("Name", Name)
            w.WriteElementString("IsPermanent", IsPermanent)
            w.WriteElementString("Type", Type)
            w.WriteElementString("ForceType", ForceType)
            w.WriteElementString("x1", StartX)
            w.WriteElementString("x2", EndX)
            w.WriteElementString("y1", StartY)
            w.WriteElementString("y2", EndY)
            w.WriteElementString("z1", StartZ)
            w.WriteElementString("z2", EndZ)
            w.WriteElementString("LoadIsULT", LoadIsULT)
            w.WriteElementString("IsSameAllStages", IsSameAllStages)
            w.WriteElementString("isDynamicExcitation", isDynamicExcitation)
            w.WriteElementString("excitationMultiplierId", excitationMultiplierId)
            Dim i As Integer = -1
            For Each Stage In Stages
                i += 1
                Stage.WriteToXML(w, i)
            Next
            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Clears the stages first, so the constructor's default stage is dropped; if there are no
        ''' Stage children, the list stays empty and the getters then return 0. Values come from
        ''' InnerText by implicit conversion, which uses the current culture.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x2 As Xml.XmlNode)
            Stages.Clear()
            For Each xl2 As Xml.XmlNode In x2.ChildNodes
                Select Case xl2.LocalName
                    Case "Name"
                        Name = xl2.InnerText
                    Case "IsPermanent"
                        IsPermanent = xl2.InnerText
                    Case "Type"
                        Type = xl2.InnerText
                    Case "LoadIsULT"
                        LoadIsULT = xl2.InnerText
                    Case "IsSameAllStages"
                        IsSameAllStages = xl2.InnerText
                    Case "ForceType"
                        ForceType = xl2.InnerText
                    Case "x1"
                        StartX = xl2.InnerText
                    Case "x2"
                        EndX = xl2.InnerText
                    Case "y1"
                        StartY = xl2.InnerText
                    Case "y2"
                        EndY = xl2.InnerText
                    Case "z1"
                        StartZ = xl2.InnerText
                    Case "z2"
                        EndZ = xl2.InnerText
                    Case "isDynamicExcitation"
                        isDynamicExcitation = xl2.InnerText
                    Case "excitationMultiplierId"
                        excitationMultiplierId = xl2.InnerText
                    ' Each Stage child is appended in document order, so stage indices follow the
                    ' order of the elements.
                    Case "Stage"

                        Dim tmp As New StageLinearLoadParameters
                        tmp.ReadFromXML(xl2)
                        Stages.Add(tmp)

                End Select
            Next

        End Sub

        ''' <summary>
        ''' Picks a pair of factors for the load Type from the code case, then multiplies RawLoad by
        ''' one of them. Without the extended definitions, Type 2 pairs F_EQ with 0. With them, each
        ''' Type has its own ValMax and ValMin entry, except Type 20, which uses F_LV and F_LVfavor.
        ''' A Type outside 0 to 26 leaves both factors at 0, so the result is 0.
        ''' </summary>
        Public Function CalculateStageLoad(ByRef RawLoad As Double, ByRef versn As SoilCodeDefaults.SoilCodeCase, ByRef version As Integer) As Double
            Dim LoadAMax As Double = 0
            Dim LoadAMin As Double = 0
            If versn.UseExtendedAASHTOdefinitions = False Then
                ' In this branch, Types 0 and 3 to 11 use the F_LP pair, and Types 1 and 12 to 26
                ' use the F_LV pair.
                Select Case Type
                    Case 0
                        LoadAMax = versn.F_LP
                        LoadAMin = versn.F_LPfavor
                    Case 1
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 2
                        LoadAMax = versn.F_EQ
                        LoadAMin = 0
                    Case 3
                        LoadAMax = versn.F_LP
                        LoadAMin = versn.F_LPfavor
                    Case 4
                        LoadAMax = versn.F_LP
                        LoadAMin = versn.F_LPfavor
                    Case 5
                        LoadAMax = versn.F_LP
                        LoadAMin = versn.F_LPfavor
                    Case 6
                        LoadAMax = versn.F_LP
                        LoadAMin = versn.F_LPfavor
                    Case 7
                        LoadAMax = versn.F_LP
                        LoadAMin = versn.F_LPfavor
                    Case 8
                        LoadAMax = versn.F_LP
                        LoadAMin = versn.F_LPfavor
                    Case 9
                        LoadAMax = versn.F_LP
                        LoadAMin = versn.F_LPfavor
                    Case 10
                        LoadAMax = versn.F_LP
                        LoadAMin = versn.F_LPfavor
                    Case 11
                        LoadAMax = versn.F_LP
                        LoadAMin = versn.F_LPfavor
                    Case 12
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 13
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 14
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 15
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 16
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 17
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 18
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 19
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 20
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 21
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 22
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 23
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 24
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 25
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 26
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                End Select
            Else
                Select Case Type
                    Case 0
                        LoadAMax = versn.FS_DeadLoad.ValMax
                        LoadAMin = versn.FS_DeadLoad.ValMin
                    Case 1
                        LoadAMax = versn.FS_LiveLoad.ValMax
                        LoadAMin = versn.FS_LiveLoad.ValMin
                    Case 2
                        LoadAMax = versn.FS_EQ.ValMax
                        LoadAMin = versn.FS_EQ.ValMin
                    Case 3
                        LoadAMax = versn.FS_CR.ValMax
                        LoadAMin = versn.FS_CR.ValMin
                    Case 4
                        LoadAMax = versn.FS_DW.ValMax
                        LoadAMin = versn.FS_DW.ValMin
                    Case 5
                        LoadAMax = versn.FS_DDRAG.ValMax
                        LoadAMin = versn.FS_DDRAG.ValMin
                    Case 6
                        LoadAMax = versn.FS_EH.ValMax
                        LoadAMin = versn.FS_EH.ValMin
                    Case 7
                        LoadAMax = versn.FS_EL.ValMax
                        LoadAMin = versn.FS_EL.ValMin
                    Case 8
                        LoadAMax = versn.FS_ES.ValMax
                        LoadAMin = versn.FS_ES.ValMin
                    Case 9
                        LoadAMax = versn.FS_EV.ValMax
                        LoadAMin = versn.FS_EV.ValMin
                    Case 10
                        LoadAMax = versn.FS_PS.ValMax
                        LoadAMin = versn.FS_PS.ValMin
                    Case 11
                        LoadAMax = versn.FS_SH.ValMax
                        LoadAMin = versn.FS_SH.ValMin
                    Case 12
                        LoadAMax = versn.FS_BR.ValMax
                        LoadAMin = versn.FS_BR.ValMin
                    Case 13
                        LoadAMax = versn.FS_CE.ValMax
                        LoadAMin = versn.FS_CE.ValMin
                    Case 14
                        LoadAMax = versn.FS_CT.ValMax
                        LoadAMin = versn.FS_CT.ValMin
                    Case 15
                        LoadAMax = versn.FS_CV.ValMax
                        LoadAMin = versn.FS_CV.ValMin
                    Case 16
                        LoadAMax = versn.FS_FR.ValMax
                        LoadAMin = versn.FS_FR.ValMin
                    Case 17
                        LoadAMax = versn.FS_Other.ValMax
                        LoadAMin = versn.FS_Other.ValMin
                    Case 18
                        LoadAMax = versn.FS_IM.ValMax
                        LoadAMin = versn.FS_IM.ValMin
                    Case 19
                        LoadAMax = versn.FS_LS.ValMax
                        LoadAMin = versn.FS_LS.ValMin
                    Case 20
                        LoadAMax = versn.F_LV
                        LoadAMin = versn.F_LVfavor
                    Case 21
                        LoadAMax = versn.FS_SE.ValMax
                        LoadAMin = versn.FS_SE.ValMin
                    Case 22
                        LoadAMax = versn.FS_TG.ValMax
                        LoadAMin = versn.FS_TG.ValMin
                    Case 23
                        LoadAMax = versn.FS_TU.ValMax
                        LoadAMin = versn.FS_TU.ValMin
                    Case 24
                        LoadAMax = versn.FS_WA.ValMax
                        LoadAMin = versn.FS_WA.ValMin
                    Case 25
                        LoadAMax = versn.FS_WL.ValMax
                        LoadAMin = versn.FS_WL.ValMin
                    Case 26
                        LoadAMax = versn.FS_WS.ValMax
                        LoadAMin = versn.FS_WS.ValMin
                End Select
            End If

            Dim factor As Double = 0

            ' For version > 0, a non-negative load takes LoadAMax and a negative one takes
            ' LoadAMin; otherwise the choice is reversed. For example, with RawLoad = 10, Type 1
            ' and no extended definitions, version 1 gives 10 × F_LV and version 0 gives 10 ×
            ' F_LVfavor.
            If version > 0 Then
                If RawLoad >= 0 Then factor = LoadAMax Else factor = LoadAMin
            Else
                If RawLoad < 0 Then factor = LoadAMax Else factor = LoadAMin

            End If

            Return RawLoad * factor

        End Function

        ''' <summary>
        ''' Returns the segment's two end points in x_out and y_out, index 0 for the start and 1 for
        ''' the end. They are passed through Move_Coordinates with the footing centre and then
        ''' rotated about that centre by FT.THETA converted to radians. Both arrays are reallocated,
        ''' so any arrays passed in are replaced.
        ''' </summary>
        Public Sub GetLinePTS(ByRef x_out() As Double, ByRef y_out() As Double, ByRef FT As FootingModule.Footing)
            Dim n As Integer = 1
            ReDim x_out(n)
            ReDim y_out(n)

            x_out(0) = Me.StartX
            y_out(0) = Me.StartY
            x_out(1) = Me.EndX
            y_out(1) = Me.EndY

            Move_Coordinates(x_out, y_out, FT.CenterX, FT.CenterY)
            Rotate_CoordinatesMult(x_out, y_out, FT.CenterX, FT.CenterY, ToRadians(FT.THETA))

        End Sub

        ''' <summary>
        ''' Scales the X and Y coordinates by U.L and each stage's values through that stage's own
        ''' ModifyUnits; StartZ and EndZ are left as they are.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Me.StartX *= U.L
            Me.StartY *= U.L
            Me.EndX *= U.L
            Me.EndY *= U.L
            For Each l In Me.Stages
                l.ModifyUnits(U, DoRound)
            Next
        End Sub

        ''' <summary>
        ''' Applies only to per-stage loads: it resizes Stages so that its last index equals
        ''' NumOfStages. Removal runs from the top down so each RemoveAt index is still valid; for
        ''' example, five stages with NumOfStages = 2 removes indices 4 and 3. Growth goes through
        ''' AddStage, so each new stage copies the previous last one.
        ''' </summary>
        Public Sub AdjustForNumberOfStages(ByRef NumOfStages As Integer)
            If Me.IsSameAllStages = False Then
                Dim NStagesOfLoad As Integer = Me.Stages.Count - 1

                If NStagesOfLoad > NumOfStages Then
                    For i = NStagesOfLoad To NumOfStages + 1 Step -1
                        Me.Stages.RemoveAt(i)
                    Next
                ElseIf NStagesOfLoad < NumOfStages Then
                    For i = NStagesOfLoad + 1 To NumOfStages
                        Me.AddStage()
                    Next
                End If
            End If

        End Sub

        ''' <summary>
        ''' Grows the stage list through AdjustForNumberOfStages when NumOfStages is beyond the last
        ''' index, then sets the flag for stages st through NumOfStages inclusive.
        ''' </summary>
        Public Sub SetActive(ByVal act As Boolean, ByVal st As Integer, ByVal NumOfStages As Integer)
            Dim NStagesOfLoad As Integer = Me.Stages.Count - 1
            If NumOfStages > NStagesOfLoad Then
                AdjustForNumberOfStages(NumOfStages)
            End If
            For i = st To NumOfStages
                Me.Stages(i).IsActive = act
            Next

        End Sub

    End Class

    ''' <summary>
    ''' Values of one stage of a linear load: whether it acts and its intensity at the segment's
    ''' start and end.
    ''' </summary>
    Public Class StageLinearLoadParameters

        Public IsActive As Boolean

        Public StartValue As Double
        Public EndValue As Double

        Sub New()

        End Sub

        ''' <summary>
        ''' Writes one stage element with its list position as ID and its values as text by implicit
        ''' conversion.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            ' <StageLinearLoadParameters ID="1">
            '  <q1 >8</q1>
            '<q2 >0</q2>
            '<IsActive >false</IsActive>
            '</StageLinearLoadParameters>
            w.WriteStartElement("StageLinearLoadParameters")
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("q1", StartValue)
            w.WriteElementString("q2", EndValue)
            w.WriteElementString("IsActive", IsActive)
            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' S2 is replaced by a new object before the fields are set, so the caller's variable
        ''' receives a fresh copy and the object it held before is not modified.
        ''' </summary>
        Public Sub Copy(ByRef S2 As StageLinearLoadParameters)
            S2 = New StageLinearLoadParameters
            S2.IsActive = IsActive
            S2.StartValue = Me.StartValue
            S2.EndValue = Me.EndValue


        End Sub

        ''' <summary>
        ''' Fields whose elements are missing keep their current values, and a new stage starts
        ''' inactive with zeros.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x2 As Xml.XmlNode)

            For Each xl2 As Xml.XmlNode In x2.ChildNodes
                Select Case xl2.LocalName



                    Case "q1"
                        Me.StartValue = xl2.InnerText
                    Case "q2"
                        Me.EndValue = xl2.InnerText
                    Case "IsActive"
                        IsActive = xl2.InnerText


                End Select
            Next

        End Sub

        ''' <summary>
        ''' Multiplies both values by u.SectionModulus and, when DoRound is set, rounds them to u.o
        ''' decimal places.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            StartValue *= u.SectionModulus
            EndValue *= u.SectionModulus

            If DoRound Then
                Me.StartValue = Math.Round(Me.StartValue, u.o)
                Me.EndValue = Math.Round(Me.EndValue, u.o)
            End If


        End Sub

    End Class


End Module
