Partial Module SectionAnalysis

    Partial Public Class SectionState

        ' The strains, stresses and forces of the concrete slices, bars and steel shapes for one
        ' strain plane, as the section's integration (IntegrateDetermineResultantForce,
        ' IntegrateMoments) reads them: a slice's Style.Strain/Stress/Force, a bar's Shift
        ' (strain), Elongation (stress), Width (yield stress) and Height (force). Strain varies
        ' linearly from strainA at nodeA to strainB at nodeB across lines at angle + the slices'
        ' turn (BinaryResources.GetDouble(12)); the plastic state has strain e0 on one side of the
        ' line through the plastic origin and es on the other. Compression is negative.

        Sub GenerateStrainAtConcreteSlice(ByRef pSlice As Polygon, ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef sliceAngle As Double)
            pSlice.Style.Strain = ReturnStrainAtNode(pSlice.Centroid, nodeA, sliceAngle, nodeB, strainA, strainB)
        End Sub

        Sub GenerateStrainAtConcreteSlicePlastic(ByRef pSlice As Polygon, ByRef e0 As Double, ByRef es As Double, ByRef aLineP As sNodeCl, ByRef bLineP As sNodeCl, ByRef sliceAngle As Double, ByRef PlasticOriginPoint As sNodeCl)
            pSlice.Style.Strain = ReturnStrainAtNodePlastic(pSlice.Centroid, bLineP, sliceAngle, aLineP, e0, es, PlasticOriginPoint)
        End Sub

        Sub CalculateAllRebarStressesAndStrains(ByRef steel As MaterialRoutines.Material, ByRef concrete As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef angle As Double, ByRef blockA As Double, ByRef blockB As Double, ByRef delta As Integer)
            Dim rebarAngle As Double = angle + BinaryResources.GetDouble(12)
            Dim strain0 As Double = strainA, strain1 As Double = strainB
            Dim lineA As sNodeCl = nodeA, lineB As sNodeCl = nodeB
            SetRebarResults(Rebars, steel, code, Function(bar As RebarPoint) ReturnStrainAtRebar(bar, lineA, rebarAngle, lineB, strain0, strain1))
            SetRebarResults(SecondaryRebars, steel, code, Function(bar As RebarPoint) ReturnStrainAtRebar(bar, lineA, rebarAngle, lineB, strain0, strain1))
        End Sub

        Sub CalculateAllRebarStressesAndStrainsPlastic(ByRef sMat As MaterialRoutines.Material, ByRef cMat As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef e0 As Double, ByRef es As Double, ByRef aLineP As sNodeCl, ByRef bLineP As sNodeCl, ByRef angle As Double, ByRef blockBeta As Double, ByRef blockAlpha As Double, ByRef calculationType As Integer, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef PlasticOriginPoint As sNodeCl)
            Dim rebarAngle As Double = angle + BinaryResources.GetDouble(12)
            Dim strain0 As Double = e0, strain1 As Double = es
            Dim origin As sNodeCl = PlasticOriginPoint, lineA As sNodeCl = aLineP, lineB As sNodeCl = bLineP
            SetRebarResults(Rebars, sMat, code, Function(bar As RebarPoint) ReturnStrainAtRebarPlastic(bar, lineB, rebarAngle, lineA, strain0, strain1, origin))
            SetRebarResults(SecondaryRebars, sMat, code, Function(bar As RebarPoint) ReturnStrainAtRebarPlastic(bar, lineB, rebarAngle, lineA, strain0, strain1, origin))
        End Sub

        ''' <summary>
        ''' GFRP bars: the laminate carries tension only (Return_GFRPStressAtStrain gives no stress
        ''' for a compressive strain), at the strength that loadPercent gives.
        ''' </summary>
        Sub CalculateAllRebarStressesAndStrainsGFRP(ByRef laminate As MaterialLibrary.Laminate, ByRef concrete As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef angle As Double, ByRef blockA As Double, ByRef blockB As Double, ByRef calculationType As Integer, ByRef loadPercent As Double)
            If Rebars Is Nothing Then Exit Sub
            Dim rebarAngle As Double = angle + BinaryResources.GetDouble(12)
            Dim full As Double = 1
            Dim gGamma As Double = CountryLookup.GeneralInfo().ac
            For i = 0 To Rebars.GetUpperBound(0)
                Dim strain As Double = ReturnStrainAtRebar(Rebars(i), nodeA, rebarAngle, nodeB, strainA, strainB)
                Rebars(i).Shift = strain
                Rebars(i).Width = laminate.GetFy(loadPercent)
                Rebars(i).Elongation = Return_GFRPStressAtStrain(strain, full, laminate, angle, loadPercent)
                Rebars(i).Height = Rebars(i).NodeMaterial.SteelArea * Rebars(i).Elongation * gGamma
            Next
        End Sub

        ''' <summary>Strain, stress and force of each piece of a steel shape in the section.</summary>
        Sub CalculatePolySliceSteelStressStrain(ByRef pSlice As Polygon, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef strainA As Double, ByRef strainB As Double, ByRef nodeA As sNodeCl, ByRef nodeB As sNodeCl, ByRef angle As Double)
            pSlice.Style.Strain = ReturnStrainAtNode(pSlice.Centroid, nodeA, angle + BinaryResources.GetDouble(12), nodeB, strainA, strainB)
            SetSteelSliceResult(pSlice, steel, code)
        End Sub

        Sub CalculatePolySliceSteelStressStrainPlastic(ByRef pSlice As Polygon, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByRef e0 As Double, ByRef es As Double, ByRef aLineP As sNodeCl, ByRef bLineP As sNodeCl, ByRef angle As Double, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef PlasticOriginPoint As sNodeCl)
            pSlice.Style.Strain = ReturnStrainAtNodePlastic(pSlice.Centroid, bLineP, angle + BinaryResources.GetDouble(12), aLineP, e0, es, PlasticOriginPoint)
            SetSteelSliceResult(pSlice, steel, code)
        End Sub

        Private Sub SetSteelSliceResult(ByRef pSlice As Polygon, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode)
            pSlice.Style.Stress = Return_SteelStressAtStrain(pSlice.Style.Strain, code.gSteel, steel, SteelHardeningRatio(steel))
            pSlice.Style.Force = pSlice.area * pSlice.Style.Stress * CountryLookup.GeneralInfo().ac
        End Sub

        Private Sub SetRebarResults(ByRef bars() As RebarPoint, ByRef steel As MaterialRoutines.Material, ByRef code As ConcreteCodeDefaults.ConcreteCode, ByVal strainAt As Func(Of RebarPoint, Double))
            If bars Is Nothing Then Exit Sub
            Dim gGamma As Double = CountryLookup.GeneralInfo().ac
            Dim ratio As Double = SteelHardeningRatio(steel)
            For i = 0 To bars.GetUpperBound(0)
                Dim strain As Double = strainAt(bars(i))
                bars(i).Shift = strain
                bars(i).Width = steel.BaseStrength
                bars(i).Elongation = Return_SteelStressAtStrain(strain, code.gSteel, steel, ratio)
                bars(i).Height = bars(i).NodeMaterial.SteelArea * bars(i).Elongation * gGamma
            Next
        End Sub

        ''' <summary>Ultimate over yield strength of a steel (1, no hardening, where it has none).</summary>
        Private Function SteelHardeningRatio(ByRef steel As MaterialRoutines.Material) As Double
            If steel.UltimateStresses Is Nothing OrElse steel.UltimateStresses.Length = 0 OrElse steel.BaseStrength <= 0 Then Return 1
            Return Math.Max(steel.UltimateStresses(0) / steel.BaseStrength, 1)
        End Function

        ''' <summary>
        ''' The label of the section: its bar count, the total bar area and the names of its
        ''' concrete and bar steel.
        ''' </summary>
        Function ReturnSectionInfo(ByRef BarCount As Integer, ByRef Concretes() As MaterialRoutines.Material, ByRef Steels() As MaterialRoutines.Material, ByRef Info As ProjectInfoHelper.ProjectInfo2) As String
            Dim nBars As Integer = If(Rebars Is Nothing, 0, Rebars.Length) + If(SecondaryRebars Is Nothing, 0, SecondaryRebars.Length)
            Dim Text As String = nBars & " bars, As = " & Math.Round(ReturnReinforcementBarTotalArea(), 4)
            If Concretes IsNot Nothing AndAlso ConcMatIndex >= 0 AndAlso ConcMatIndex <= Concretes.GetUpperBound(0) Then Text &= ", " & Concretes(ConcMatIndex).Name
            If Steels IsNot Nothing AndAlso RebarMatIndex >= 0 AndAlso RebarMatIndex <= Steels.GetUpperBound(0) Then Text &= ", " & Steels(RebarMatIndex).Name
            Return Text
        End Function

        Function ReturnSectionInfo(ByRef BarCount As Integer, ByRef Project As CountryLookup.ProjectModel) As String
            Return ReturnSectionInfo(BarCount, Project.Concrete, Project.RebarSteel, Project.GeneralInfo)
        End Function

        ''' <summary>Places the bars of the section's own reinforcement lines and circles.</summary>
        Sub SetBarsFromUserLines(ByRef mysection As SectionModule.ConcreteSection, ByRef IsVertical As Boolean, ByRef VertRebarVertCount As Integer)
            For Each layer As SectionModule.ReinforcementLayer In mysection.UserRebars
                If layer.IsCircular Then
                    Add_CircularReinforcement(layer, layer.Bar.Name)
                Else
                    Add_ReinforcementLine(layer, layer.Bar.Name)
                End If
            Next
            VertRebarVertCount = If(Rebars Is Nothing, 0, Rebars.Length)
        End Sub

        ''' <summary>Places the tendons of the section's prestress lines, of the prestress bar kind.</summary>
        Sub SetBarsFromPrestressedUserLines(ByRef mysection As SectionModule.ConcreteSection, ByRef IsVertical As Boolean, ByRef VertRebarVertCount As Integer, ByRef Project As CountryLookup.ProjectModel)
            Dim Tendon As RebarUnits.UnitEntry = Project.RebarUnitEntries(mysection.Prestress.PrestressBarIndex)
            For Each layer As SectionModule.ReinforcementLayer In mysection.Prestress.Layers
                If layer.IsCircular Then
                    Add_PrestressedCircularReinforcement(layer, layer.Bar.Name, Tendon)
                Else
                    Add_PrestressedReinforcementLine(layer, layer.Bar.Name, Tendon)
                End If
            Next
        End Sub
    End Class

End Module
