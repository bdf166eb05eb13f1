Partial Module SoilReinforcement
Partial Public Class Support

    '-----------------------
    '--RESULTS-------------------

    Public Function SlabStiffnessChangeForSubgradeReactionSprings(ByRef SlabHQ As ConcreteSection, ByRef Pressure As Double, ByRef YP As Double, ByRef Un As ProjectInfoHelper.ProjectInfo2, Optional ByRef TextOutput As String = "", Optional ByRef HeaderSpace As String = "") As Double

        Dim SlabInertia As Double
        SlabInertia = SlabHQ.Return_Ixx(False, Un) * SlabHQ.ElasticModulus * Un.Spacing / Spacing
        ' TextOutput is ByRef and is assigned here with =, not &=, so any text the caller passed
        ' in is replaced. Every report line then starts with HeaderSpace.
        TextOutput = HeaderSpace & "End Moment Checks." & vbCrLf
        TextOutput &= HeaderSpace & "ISlab = " & Math.Round(SlabInertia, Un.Rounding) & Un.Primer & " using 'WISLAB' (slab width of " & Un.Panel & vbCrLf

        ' tB and MB feed Sr. Sr divides MB by tB raised to the exponent at resource index 43,
        ' times SlabInertia, then multiplies by another resource constant. A zero Pressure,
        ' Un.Scale or slab stiffness makes the divisor zero, and Double arithmetic then yields
        ' Infinity or NaN rather than an exception.
        Dim tB As Double = Pressure * Un.Scale
        Dim MB As Double = YP * Un.Span
        Dim Sr As Double = MB / (tB ^ BinaryResources.GetDouble(43) * SlabInertia) * BinaryResources.GetDouble(232)
        ' The Math.Round calls in these report lines shape only the text. Sr and the returned
        ' Mfactor keep full precision.
        TextOutput &= HeaderSpace & "tB = " & Math.Round(tB, Un.Alignment) & Un.Finish & vbCrLf
        TextOutput &= HeaderSpace & "MB = " & Math.Round(Un.Span, 4) & " * " & Math.Round(YP, 3) & Un.Material & " using 'WISLAB' (slab width of " & Un.Panel & ") = " & Math.Round(Un.Span, 4) & " * " & Math.Round(MB, 4) & vbCrLf
        TextOutput &= HeaderSpace & "Sr = " & Math.Round(Sr, 5) & vbCrLf
        ' Mfactor is a straight-line function of Sr, with its slope and intercept read from
        ' BinaryResources.
        Dim Mfactor As Double = BinaryResources.GetDouble(233) * Sr + BinaryResources.GetDouble(9)
        TextOutput &= HeaderSpace & "Mfactor = " & Math.Round(Mfactor, 4) & vbCrLf
        Return Mfactor
    End Function


    Public Function ReturnBaseSubgradeModulus(ByRef Stage As Integer, ByRef ProjInfo As SummaryTableBuilder.DesignSection, ByRef Mats As List(Of EarthPressure.SoilLayer2), ByRef AllSoils() As ConcreteSection, ByRef Borings As List(Of BoringHelpers.Boring), ByRef Model As ProjectModel) As Double
        ' tLfree only sizes the averaging window below. With UseCustomUnbraced it is capped at LuV
        ' times a resource factor. Xstart still uses the uncapped Lfree field.
        Dim tLfree As Double = Lfree
        If UseCustomUnbraced Then
            tLfree = Math.Min(tLfree, LuV * BinaryResources.GetDouble(11))
        End If


        Dim k1 As Double = BaseSubgradeReaction
        ' Only when BaseSubgradeReaction equals the value at resource index 9 is it replaced by a
        ' soil-averaged modulus. Any other stored value is returned unchanged.
        If BaseSubgradeReaction = BinaryResources.GetDouble(9) Then
            'Average baseSubgradeModulus
            Dim Xstart As Double = BaseOffset + Math.Cos(GeometryHelpers.ToRadians(Angle)) * Lfree / BinaryResources.GetDouble(11)
            Dim SubgradeBaseLength As Double = tLfree * BinaryResources.GetDouble(234)
            Dim tFS As Double = BinaryResources.GetDouble(9)
            ' A UnitSystem above zero selects the value at resource 17. Zero or a negative value
            ' keeps the one at resource 9.
            If ProjInfo.ProjectInfo.UnitSystem > 0 Then tFS = BinaryResources.GetDouble(17)
            k1 = ProjInfo.ReturnAverageSubgradeModulus(Stage, Xstart, SubgradeBaseLength, tFS, Mats, AllSoils, Borings, Model)
        End If
        Return k1
    End Function

    Public Function BaseSlabDyWithEndMoments(ByRef y As Double, ByRef Lfree As Double, ByRef ML As Double, ByRef MR As Double, ByRef Stiffness As Double, ByRef Un As ProjectInfoHelper.ProjectInfo2) As Double
        ' Both terms share one shape, M*L*x*(c1-(x/L)^p)/(c2*Stiffness), with x measured from
        ' opposite ends. MR pairs with the distance from BaseOffset, and ML pairs with the
        ' distance from BaseOffset+Lfree. At y = BaseOffset, kRslab is 0, so kR is 0, and kL
        ' equals Lfree. The Lfree parameter shadows the class field.
        Dim kRslab As Double = y - BaseOffset
        Dim kR As Double = MR * Lfree * kRslab * (BinaryResources.GetDouble(9) - (kRslab / Lfree) ^ BinaryResources.GetDouble(11)) / (BinaryResources.GetDouble(92) * Stiffness)
        Dim kL As Double = BaseOffset + Lfree - y
        Dim kL1 As Double = ML * Lfree * kL * (BinaryResources.GetDouble(9) - (kL / Lfree) ^ BinaryResources.GetDouble(11)) / (BinaryResources.GetDouble(92) * Stiffness)
        ' The summed value is converted with Un.Scale raised to the same resource exponent (index
        ' 43) that tB uses.
        Return (kR + kL1) * Un.Scale ^ BinaryResources.GetDouble(43)
    End Function

    Public Function NL_SlabStiffness(ByRef SlabHQ As ConcreteSection, ByRef Un As ProjectInfoHelper.ProjectInfo2) As Double
        Dim tSlabStiffness As Double
        ' This is the same EI-per-spacing product as in
        ' SlabStiffnessChangeForSubgradeReactionSprings.
        tSlabStiffness = SlabHQ.Return_Ixx(False, Un) * SlabHQ.ElasticModulus * Un.Spacing / Spacing
        ' MomentEffective reduces the stiffness proportionally, but only when it is above the
        ' resource-8 threshold. Otherwise the full stiffness is returned.
        If MomentEffective > BinaryResources.GetDouble(8) Then
            tSlabStiffness = tSlabStiffness * MomentEffective / BinaryResources.GetDouble(88)
        End If
        Return tSlabStiffness
    End Function

    Public Sub SetBaseSlabDisplacementsAllStages(ByRef SlabF As ConcreteSection, ByRef Proj As SummaryTableBuilder.DesignSection, ByRef Mats As List(Of EarthPressure.SoilLayer2), ByRef AllSoils() As ConcreteSection, ByRef Model As ProjectModel)
        ' Stiffness, tBaseK and WeightPerLength are computed once and shared by every stage.
        Dim tFixedEndBaseSlabStiffness As Double = NL_SlabStiffness(SlabF, Proj.ProjectInfo)
        Dim tBaseK As Double
        tBaseK = Lfree
        Dim SubgradeModulus As Double
        Dim WeightPerLength As Double = SlabF.GetWeight(Proj.ProjectInfo, Model.Concrete, Model.StructuralMaterials, Model.Steel, Model.RebarSteel) / Spacing

        ' SubgradeModulus is overwritten for each active stage, so after this loop it holds the
        ' value of the highest-indexed active stage. That single value is then used for every
        ' stage below. If no stage is active it stays 0, and the second loop does nothing.
        For i = 0 To IsActive.GetUpperBound(0)
            If IsActive(i) Then
                SubgradeModulus = ReturnBaseSubgradeModulus(i, Proj, Mats, AllSoils, Model.Borings, Model)
            End If
        Next

        For i = 0 To IsActive.GetUpperBound(0)
            ' Plain And evaluates both arrays, so TreatSlabAsPlug must be at least as long as
            ' IsActive. ResizeStageInput keeps the two the same length.
            If IsActive(i) And TreatSlabAsPlug(i) Then
                ' The order matters. Pressures read the r.Rotation values written by the
                ' displacement step. The weight is added last because
                ' SetBaseSlabReactionPressuresStage overwrites r.Load.
                SetBaseSlabDisplacementsStage(ConnectionModel, ConnectionModel.RES(i), tFixedEndBaseSlabStiffness, LeftMoments(i), RightMoments(i), tBaseK, Proj.ProjectInfo)
                SetBaseSlabReactionPressuresStage(ConnectionModel, ConnectionModel.RES(i), SubgradeModulus, Proj.ProjectInfo)
                ' This is one uniform value: slab weight per spacing, plus the stage's live load,
                ' minus AuxValue11. It is added to every load point.
                Dim WeightForce As Double = WeightPerLength + LiveLoads(i) - AuxValue11(i)
                AddValueToBaseReaction(ConnectionModel.RES(i), WeightForce)

            End If
        Next
    End Sub

    Public Sub SetBaseSlabDisplacementsStage(ByRef LE As ProfileData, ByRef r As ProfileModel.StageResult, ByRef tFixedEndBaseSlabStiffness As Double, ByRef ML As Double, ByRef MR As Double, ByRef Lfree As Double, ByRef Un As ProjectInfoHelper.ProjectInfo2)
        ' Values are written into r.Rotation at each X coordinate of LE. r.Rotation must have at
        ' least as many entries as LE.XCoordinates.
        For j = 0 To LE.XCoordinates.GetUpperBound(0)
            r.Rotation(j) = BaseSlabDyWithEndMoments(LE.XCoordinates(j), Lfree, ML, MR, tFixedEndBaseSlabStiffness, Un)
        Next
    End Sub

    Public Sub SetBaseSlabReactionPressuresStage(ByRef LE As ProfileData, ByRef r As ProfileModel.StageResult, ByRef SubgradeModulus As Double, ByRef Un As ProjectInfoHelper.ProjectInfo2)
        For j = 0 To LE.XCoordinates.GetUpperBound(0)
            ' Values below the resource-8 floor are raised to it before being multiplied by
            ' SubgradeModulus and Un.Span, so the load never comes from a value below that floor.
            r.Load(j) = Math.Max(r.Rotation(j), BinaryResources.GetDouble(8)) * SubgradeModulus * Un.Span
        Next
    End Sub

    Public Sub AddValueToBaseReaction(ByRef r As ProfileModel.StageResult, ByRef wP As Double)
        ' The loop runs over r.Load's own bounds, so every stored entry is shifted by wP.
        For j = 0 To r.Load.GetUpperBound(0)
            r.Load(j) += wP
        Next
    End Sub

    ' Per stage: S0, the factor of the reinforcement's length floor (MSE_OptimizeReinfLength
    ' takes S0 * Lfix), and the spring that stands for the support, whose least reaction the
    ' forces below the excavation side take. No file sets them: they keep the type's default.
    Public S0() As Double
    Public SpringAtStage() As StageSpring
    Public Class StageSpring
        Public MinReaction As Double
    End Class

    ''' <summary>
    ''' Stages is the upper bound, not the count. For example, Stages = 3 gives indices 0 to 3.
    ''' Preserve keeps existing entries, and new ones take the element type's default.
    ''' </summary>
    Public Sub ResizeStageInput(ByRef Stages As Integer)

        ReDim Preserve AutoLength(Stages)
        ReDim Preserve AxialForces(Stages)
        ReDim Preserve FxBasic(Stages)
        ReDim Preserve Depth(Stages)
        ReDim Preserve DisplacementsEnd(Stages)
        ReDim Preserve FxST(Stages)
        ReDim Preserve FxEND(Stages)
        ReDim Preserve Prestress(Stages)
        ReDim Preserve IsActive(Stages)
        ReDim Preserve IsFixedatEnd(Stages)
        ReDim Preserve IsFixedatWall(Stages)
        ReDim Preserve IsPrestressed(Stages)
        ReDim Preserve Pall(Stages)
        ReDim Preserve Pthermal(Stages)
        ReDim Preserve PallGEO(Stages)
        ReDim Preserve PallSTR(Stages)
        ReDim Preserve Prestress(Stages)
        ReDim Preserve Pult(Stages)
        ReDim Preserve PultGEO(Stages)
        ReDim Preserve PultSTR(Stages)
        ReDim Preserve ResultsExist(Stages)
        ReDim Preserve StressCheck(Stages)
        ReDim Preserve LiveLoads(Stages)
        ReDim Preserve ThermalE(Stages)
        ReDim Preserve TreatSlabAsPlug(Stages)
        ReDim Preserve PaccidentH(Stages)
        ReDim Preserve PaccidentY(Stages)
        ReDim Preserve Temperature(Stages)

        ReDim Preserve AuxValue13(Stages)
        ReDim Preserve AuxValue12(Stages)
        ReDim Preserve S0(Stages)
        ReDim Preserve SpringAtStage(Stages)
        ' New SpringAtStage slots are filled with fresh StageSpring objects so no index holds
        ' Nothing. Existing objects are kept.
        For iSpring As Integer = 0 To Stages
            If SpringAtStage(iSpring) Is Nothing Then SpringAtStage(iSpring) = New StageSpring
        Next

        ' SoilReinfStageParam is brought to Stages+1 items. An empty list gets fresh defaults, and
        ' a long list is trimmed from the end. A short list is padded, each time cloning whatever
        ' item is last at that moment.
        If SoilReinfStageParam.Count = 0 Then
            For kk = 0 To Stages
                SoilReinfStageParam.Add(New ReinforcementParameters)
            Next
        ElseIf Stages < SoilReinfStageParam.Count - 1 Then
            ' Removal runs from the highest index down, so each index stays valid after the one
            ' above it is removed.
            For i = SoilReinfStageParam.Count - 1 To Stages + 1 Step -1
                SoilReinfStageParam.RemoveAt(i)
            Next
        ElseIf Stages > SoilReinfStageParam.Count - 1 Then
            For i = SoilReinfStageParam.Count To Stages
                SoilReinfStageParam.Add(SoilReinfStageParam(SoilReinfStageParam.Count - 1).Clone)
            Next
        End If


    End Sub


    ''' <summary>
    ''' Without an As clause this function returns Object holding a Boolean. It is True as soon as
    ''' any stage has TreatSlabAsPlug set.
    ''' </summary>
    Public Function FEsimulateAsbase()
        For i = 0 To TreatSlabAsPlug.GetUpperBound(0)
            If TreatSlabAsPlug(i) Then Return True
        Next
        Return False
    End Function
    Public Shared Sub WriteXMLlist(ByRef writer As System.Xml.XmlWriter, ByRef List As List(Of Support), ByRef Name As String)
        writer.WriteStartElement(Name)
        writer.WriteAttributeString("", "")
        ' k starts at -1 and is passed to every item's WriteToXML along with an empty string.
        Dim k As Integer = -1
        For Each ci As Support In List
            ci.WriteToXML(writer, k, "")
        Next
        writer.WriteEndElement()
    End Sub

End Class

End Module
