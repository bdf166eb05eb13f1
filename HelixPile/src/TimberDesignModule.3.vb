' Ranks a list of candidate timber sections for a pile or post and returns the list index of the
' one to use. AnalyzePost checks each candidate against the soldier load, with Offset and Spacing
' scaled by the candidate's weight relative to the current Post. For strength codes the resulting
' stress checks are then multiplied by MaterialFactor. Candidates that pass the stress-threshold
' tests are gathered with their areas and labels and sorted, and in report mode they are offered
' through a selection form.
Partial Module TimberDesignModule
    Partial Public Class DesignCalculator

#Region "Piles"

        Public Function Optimize(ByRef Pile_Or_PostList As List(Of TimberSectionLibrary.TimberSection), ByRef Post As TimberSectionLibrary.TimberSection, ByRef SoldierCalcPile As BeamLoadFunctions.BeamLoad, ByRef PostMEMB As SteelBeamXml.BeamCheckData, ByRef projectManagerUnit As ProjectInfoHelper.ProjectInfo2,
                                 ByRef CodefactorOrder As TimberDesignCode, ByRef MaterialFactor As Double, ByRef LocationOfProjectforCodeCheck As String,
                                 ByVal isReport As Boolean,
                                 ByVal computeEffectOfltionofInsertionDepth As Boolean, ByVal IsAbandoned As Boolean, ByRef ProjectMaterial() As MaterialRoutines.Material) As Integer
            ' The results array is sized to n, so indices 0 through n exist; the loop below starts
            ' at a resource-defined index rather than at zero.
            Dim n As Integer = Pile_Or_PostList.Count - BinaryResources.GetInt(0)
            Dim ThepostList() As SteelBeamXml.BeamCheckData
            ReDim ThepostList(n)
            ' The current Post's weight is the denominator of every scaling ratio; a zero weight
            ' gives an infinite or NaN ratio under Double division rather than an exception.
            Dim thisPilePostSoldierTotalWeight As Double = Post.GetWeight(ProjectMaterial, projectManagerUnit)

            For i As Integer = BinaryResources.GetInt(1) To n
                Dim TempSoldier = New BeamLoadFunctions.BeamLoad
                TempSoldier = SoldierCalcPile
                Dim report As New FormulaFormatting.FractionBuilder
                ' Load scales with the weight ratio: a candidate weighing 30 against a Post
                ' weighing 60 gives 0.5, so an Offset of 4 becomes 2; Spacing is scaled the same
                ' way on the next line.
                TempSoldier.Offset *= (Pile_Or_PostList(i).GetWeight(ProjectMaterial, projectManagerUnit) / thisPilePostSoldierTotalWeight)
                TempSoldier.Spacing *= (Pile_Or_PostList(i).GetWeight(ProjectMaterial, projectManagerUnit) / thisPilePostSoldierTotalWeight)
                ' Fills ThepostList(i) using the material at the candidate's TimbMatIndex; the
                ' report builder is new for each candidate and is not kept.
                AnalyzePost(Pile_Or_PostList(i), TempSoldier, ThepostList(i), projectManagerUnit, ProjectMaterial(Pile_Or_PostList(i).TimbMatIndex), CodefactorOrder,
                            computeEffectOfltionofInsertionDepth, IsAbandoned, report)
            Next i

            ' Service codes skip the material factor, so only strength codes have their stress
            ' checks scaled before screening.
            If Not CodefactorOrder.IsService Then
                For cc As Integer = BinaryResources.GetInt(1) To n
                    ThepostList(cc).StressCheck *= MaterialFactor
                Next cc
            End If

            ' posUnsafe counts collected candidates starting from -1, pos holds the list index of
            ' the smallest-area candidate, and minimumpilenum holds that area; pos stays -1 when
            ' nothing is collected.
            Dim posUnsafe As Integer = -1, pos As Integer = -1, minimumpilenum As Double
            Dim indexerOfpilesThatHaveFailed() As Integer, theStresscheckfailedpiles() As Double, thefailedpilesandName() As String
            Dim sortedNames() As String
            For this As Integer = BinaryResources.GetInt(1) To n
                ' A candidate is collected only when its StressCheck passes both
                ' resource-threshold tests.
                If If(Not (ThepostList(this).StressCheck <= BinaryResources.GetDouble(9)), 1, 0) = BinaryResources.GetInt(1) And ThepostList(this).StressCheck > BinaryResources.GetDouble(8) Then
                    posUnsafe += BinaryResources.GetInt(0)
                    ReDim Preserve indexerOfpilesThatHaveFailed(posUnsafe), theStresscheckfailedpiles(posUnsafe), thefailedpilesandName(posUnsafe)
                    ' The first collected candidate seeds the minimum area, so the comparison
                    ' below has a starting value.
                    If posUnsafe = 0 Then
                        minimumpilenum = Pile_Or_PostList(this).Area
                    End If

                    indexerOfpilesThatHaveFailed(posUnsafe) = this
                    ' This array holds the candidate's area, not its stress check, and it is what
                    ' the sort and the form receive.
                    theStresscheckfailedpiles(posUnsafe) = Pile_Or_PostList(this).Area
                    thefailedpilesandName(posUnsafe) = Pile_Or_PostList(this).Name & TextDecoder.Decode("", 61497) & CStr(Math.Round(ThepostList(this).StressCheck, BinaryResources.GetInt(2)))

                    Try
                        ' The <= test lets a later candidate of equal area replace an earlier one;
                        ' any exception here is swallowed and leaves pos unchanged.
                        If Pile_Or_PostList(this).Area <= minimumpilenum Then
                            minimumpilenum = Pile_Or_PostList(this).Area
                            pos = this
                        End If
                    Catch ex As Exception
                    End Try

                End If
            Next this

            ' Sorting runs only when a candidate was chosen, and it produces sortedNames for the
            ' form.
            If pos >= BinaryResources.GetInt(1) Then
                Dim pilestresstsecconut As Integer = BinaryResources.GetInt(21)
                SteelBeamXml.SortListRedesignList(theStresscheckfailedpiles, indexerOfpilesThatHaveFailed, thefailedpilesandName, pilestresstsecconut, projectManagerUnit, sortedNames, BinaryResources.GetInt(1) <> 0)
            End If

            If isReport Then
                If pos >= BinaryResources.GetInt(1) Then
                    Dim formagedeiteration As New HelixPile.FRM_OptimizeSlabsSelect(indexerOfpilesThatHaveFailed, theStresscheckfailedpiles, sortedNames, BinaryResources.GetInt(1), LocationOfProjectforCodeCheck)
                    ' The form's MyVAL indexes the collected-index array, so pos becomes the list
                    ' index of the user's pick.
                    pos = indexerOfpilesThatHaveFailed(formagedeiteration.MyVAL)
                Else
                    ' When nothing was chosen, report mode shows a message instead and pos is
                    ' returned unchanged.
                    MsgBox(TextDecoder.Decode("", 60899), CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 57852))
                End If
            End If

            Return pos

        End Function
#End Region


    End Class
End Module
