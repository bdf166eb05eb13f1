Partial Module WallAnalysis2
	''' <summary>
	''' For each stage index from 0 through GetNumberOfStages inclusive, this makes sure wall 0 has
	''' both ActiveSlopeXML and ActiveSlopeResXML. An existing object keeps its contents and only
	''' has IsCalculated cleared, so it will be recalculated. A missing one is replaced by new
	''' AnalysisSettings built from ProjectInfo. Because the upper bound is inclusive, Stages must
	''' hold GetNumberOfStages + 1 entries.
	''' </summary>
	Public Sub ActivePassiveAutoSearchResetCalc(ByRef a As SummaryTableBuilder.DesignSection)
		For j = 0 To a.GetNumberOfStages
			If (a.Walls(0).Stages(j).ActiveSlopeXML IsNot Nothing) Then
				a.Walls(0).Stages(j).ActiveSlopeXML.IsCalculated = False
			Else
				a.Walls(0).Stages(j).ActiveSlopeXML = New AnalysisSettings(a.ProjectInfo)
			End If
			If (a.Walls(0).Stages(j).ActiveSlopeResXML IsNot Nothing) Then
				a.Walls(0).Stages(j).ActiveSlopeResXML.IsCalculated = False
			Else
				a.Walls(0).Stages(j).ActiveSlopeResXML = New AnalysisSettings(a.ProjectInfo)
			End If
		Next
		' Walls(1) is reset only when UseRightWall is True. Otherwise its stages are not touched,
		' so Walls(1) need not exist.
		If (a.UseRightWall = True) Then
			For j = 0 To a.GetNumberOfStages
				If (a.Walls(1).Stages(j).ActiveSlopeXML IsNot Nothing) Then
					a.Walls(1).Stages(j).ActiveSlopeXML.IsCalculated = False
				Else
					a.Walls(1).Stages(j).ActiveSlopeXML = New AnalysisSettings(a.ProjectInfo)
				End If
				If (a.Walls(1).Stages(j).ActiveSlopeResXML IsNot Nothing) Then
					a.Walls(1).Stages(j).ActiveSlopeResXML.IsCalculated = False
				Else
					a.Walls(1).Stages(j).ActiveSlopeResXML = New AnalysisSettings(a.ProjectInfo)
				End If
			Next
		End If
	End Sub
	''' <summary>
	''' Replaces MyXML on every stage of every wall with a new FractionBuilder, discarding whatever
	''' it held. Both loops use inclusive upper bounds: walls 0..GetNumberOfWalls and stages
	''' 0..GetNumberOfStages. Unlike the reset above, no existing object is reused.
	''' </summary>
	Public Sub ResetXMLcalcsForDS(ByRef a As SummaryTableBuilder.DesignSection)
		For k = 0 To a.GetNumberOfWalls
			For j = 0 To a.GetNumberOfStages
				a.Walls(k).Stages(j).MyXML = New FormulaFormatting.FractionBuilder
			Next
		Next
	End Sub
	''' <summary>
	''' When UseRightWall is True, this copies each stage's EQ_ fields, SoilCode_ fields, tieback FS
	''' values, UseMultipleCodes and CodeOptions from wall 0 to every wall with index
	''' 1..GetNumberOfWalls. The copy is made stage by stage at the same stage index. MultCode goes
	''' through CloneList rather than a plain assignment.
	''' </summary>
	Public Sub CopyCodeCasesToRightWalls(ByRef a As SummaryTableBuilder.DesignSection)
		' The outer Try swallows any exception. A failure partway through therefore leaves earlier
		' walls and stages updated and later ones unchanged, with no error reported.
		Try
			If a.UseRightWall = True Then
				For k = 1 To a.GetNumberOfWalls
					Dim j As Integer
					For j = 0 To a.GetNumberOfStages
						a.Walls(k).Stages(j).EQ_Use = a.Walls(0).Stages(j).EQ_Use
						a.Walls(k).Stages(j).EQ_ax = a.Walls(0).Stages(j).EQ_ax
						a.Walls(k).Stages(j).EQ_ay = a.Walls(0).Stages(j).EQ_ay
						a.Walls(k).Stages(j).EQ_Method = a.Walls(0).Stages(j).EQ_Method
						a.Walls(k).Stages(j).EQ_WallIsRigid = a.Walls(0).Stages(j).EQ_WallIsRigid
						a.Walls(k).Stages(j).SoilCode_Case = a.Walls(0).Stages(j).SoilCode_Case
						a.Walls(k).Stages(j).SoilCode_Index = a.Walls(0).Stages(j).SoilCode_Index
						a.Walls(k).Stages(j).SoilCode_Use = a.Walls(0).Stages(j).SoilCode_Use
						a.Walls(k).Stages(j).UseMultipleCodes = a.Walls(0).Stages(j).UseMultipleCodes
						a.Walls(k).Stages(j).FS_TiebackGEO = a.Walls(0).Stages(j).FS_TiebackGEO
						a.Walls(k).Stages(j).FS_TiebackSTR = a.Walls(0).Stages(j).FS_TiebackSTR
						a.Walls(k).Stages(j).Use_UserTiebackGEOFS = a.Walls(0).Stages(j).Use_UserTiebackGEOFS
						a.Walls(k).Stages(j).CodeOptions = a.Walls(0).Stages(j).CodeOptions
						' A failure while cloning MultCode is swallowed for that stage only, and
						' that stage keeps its previous MultCode. The loop then goes on to the
						' remaining stages and walls.
						Try
							a.Walls(k).Stages(j).MultCode = StageListHelpers.SoilCodeEntry.CloneList(a.Walls(0).Stages(j).MultCode)
						Catch ex As Exception
						End Try
					Next
				Next
			End If
		Catch ex As Exception

		End Try
	End Sub
	''' <summary>
	''' Counts unsupported features, collects one message per problem, and returns the count. When
	''' the count is positive it writes the messages to PP and shows a warning box. There are three
	''' blocks, gated by UnitConversions flags: PrintPrecision, IsEnabled, and DataFileFound without
	''' PrintPrecision. The first two blocks return as soon as they find anything. If no block
	''' applies, the uninitialised Counter is returned as 0.
	''' </summary>
	Public Function ExamineVersionLimitations(ByRef a As SummaryTableBuilder.DesignSection, ByRef PP As TextBox, ByRef BoringData As CountryLookup.ProjectModel) As Integer
		Dim Counter As Integer
		Dim ErrorString As String
		If UnitConversions.PrintPrecision Then
			Counter = 0
			ErrorString = ""
			' Each wall whose MyWall.UseRT_Wall is False adds one to the count and a message
			' naming its index. For example, if walls 0 and 2 are flagged, Counter becomes 2.
			For i = 0 To a.GetNumberOfWalls
				If a.Walls(i).MyWall.UseRT_Wall = False Then
					Counter = Counter + 1
					ErrorString = ErrorString + vbCrLf + "An Active Wall exists on the right side (Wall Index: " & CStr(i) & ") and is not supported by the Deep Excavation (Web-Based Version)"
					ErrorString = ErrorString + vbCrLf
				End If
			Next
			Try
				' Count - 1 >= 0 is true as soon as Supports2 has any entry. Any exception raised
				' while reading Supports2 is swallowed, and nothing is counted.
				If a.Supports2.Count - 1 >= 0 Then
					Counter = Counter + 1
					ErrorString = ErrorString + vbCrLf + "More than 2 walls or buildings are not supported by the Deep Excavation (Web-Based Version)" + vbCrLf
				End If
			Catch ex As Exception

			End Try
			' Any problem found in this block ends the check here, so the later blocks are
			' skipped.
			If Counter > 0 Then
				UnitConversions.Update_TXTbox(PP, ErrorString)
				Beep()
				MsgBox(ErrorString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle + " Warning")
				Return Counter
			End If
		End If
		If UnitConversions.IsEnabled Then
			ErrorString = ""
			' ExamineLimitedVersion fills ErrorString by reference. When it returns True, the
			' function returns 1. That count is only reached when the first block found nothing.
			' Here only the message box is shown and PP is not updated.
			If (a.ExamineLimitedVersion(ErrorString) = True) Then
				Counter = Counter + 1
				MsgBox(ErrorString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle + " Warning")
				Return Counter
			End If
		End If
		If UnitConversions.DataFileFound And UnitConversions.PrintPrecision = False Then
			' The counter is reset so this block's total stands on its own.
			Counter = 0
			' More than one layer in the boring selected by BoringIndex counts as a problem. This
			' message is assigned rather than appended, so it starts the text.
			If BoringData.Borings(a.BoringIndex).Nlayers > 1 Then
				Counter = Counter + 1
				ErrorString = "A Soil Profile exists. The Deep Excavation (Web-Based Version) does not support the use of a Soil Profile."
			End If
			Try
				' Count - 1 > 1 means three or more entries. With that many entries, the check for
				' more than one entry further down also counts, adding a second message.
				If (a.Supports2.Count - 1) > 1 Then
					Counter = Counter + 1
					ErrorString = ErrorString + vbCrLf + "More than 1 wall (or building) is not supported by the Deep Excavation (Web-Based Version)." + vbCrLf
				End If
			Catch ex As Exception

			End Try
			If a.Auto_Redesign_Supports Then
				Counter = Counter + 1
				ErrorString = ErrorString + vbCrLf + "The Redesign Supports feature is not supported by the Deep Excavation (Web-Based Version)." + vbCrLf
			End If
			If a.AutoRedesignFlag = True Then
				Counter = Counter + 1
				ErrorString = ErrorString + vbCrLf + "Surcharge loading is not supported by the Deep Excavation (Web-Based Version)." + vbCrLf
			End If
			If a.AnalysisSettings.Use_Toe_FS Then
				Counter = Counter + 1
				ErrorString = ErrorString + vbCrLf + "Toe FS is not supported by the Deep Excavation (Web-Based Version)." + vbCrLf
			End If
			Try
				If (BoringData.FoundationElements.Count > 0) Then
					Counter = Counter + 1
					ErrorString = ErrorString + vbCrLf + "Obtaining Layers from the Borings tool is not supported with the Deep Excavation (Web-Based Version)" + vbCrLf
				End If
			Catch ex As Exception

			End Try
			Try
				For i = 0 To a.GetNumberOfStages
					If a.Walls(0).Stages(i).SoilCode_Use = True Then
						Counter = Counter + 1
						ErrorString = ErrorString + vbCrLf + "Sections are not supported by the Deep Excavation (Web-Based Version)." + vbCrLf
						' Exit Try leaves the whole Try block at the first stage with SoilCode_Use
						' set. It therefore counts once, but the UseRightWall test below is also
						' skipped in that case.
						Exit Try
					End If
				Next
				If a.UseRightWall Then
					Counter = Counter + 1
					ErrorString = ErrorString + vbCrLf + "Right side sections are not supported by the Deep Excavation (Web-Based Version)." + vbCrLf
				End If
			Catch ex As Exception

			End Try
			If a.STAT_Use Then
				Counter = Counter + 1
				ErrorString = ErrorString + vbCrLf + "Consolidation Analysis is not supported by the Deep Excavation (Web-Based Version)" + vbCrLf
			End If
			For i = 0 To a.GetNumberOfWalls
				' Every wall whose WallType equals the resource value adds one to the count, so
				' the same message can appear more than once.
				If a.Walls(i).MyWall.WallType = BinaryResources.GetInt(18) Then
					Counter = Counter + 1
					ErrorString = ErrorString + vbCrLf + "Hybrid Anchored CIP/CMC is not supported by the Deep Excavation (Web-Based Version)." + vbCrLf
				End If
			Next
			If a.Supports2.Count <> 0 Then
				If a.Supports2.Count > 1 Then
					Counter = Counter + 1
					ErrorString = ErrorString + vbCrLf + "Piles are not supported by the Deep Excavation (Web-Based Version)." + vbCrLf
				End If
			End If
			' The depth limit comes from the resource table, and a different entry is used when
			' ProjectInfo.UnitSystem is greater than 1.
			Dim ys As Double = BinaryResources.GetDouble(96)
			If a.ProjectInfo.UnitSystem > 1 Then ys = BinaryResources.GetDouble(60)
			Dim Max_Excav_Depth As Double = 0
			For i = 0 To a.GetNumberOfStages
				' A stage's depth is the absolute difference between the Y of the last LeftSurface
				' point and the Y of the first RightSurface point on wall 0. The largest value
				' over all stages is kept. For example, a last left Y of 0 and a first right Y of
				' -12 gives a depth of 12.
				Max_Excav_Depth = Math.Max(Max_Excav_Depth, Math.Abs(a.Walls(0).Stages(i).LeftSurface(a.Walls(0).Stages(i).LeftSurface.GetUpperBound(0)).Y - a.Walls(0).Stages(i).RightSurface(0).Y))
			Next
			If Max_Excav_Depth > ys Then
				Counter = Counter + 1
				' The limit is shown rounded to 3 decimals and followed by the project's length
				' unit.
				ErrorString = ErrorString + vbCrLf + "Excavation depth cannot exceed " + CStr(Math.Round(ys, 3)) + a.ProjectInfo.LengthUnit + " with the Deep Excavation (Web-Based Version)." + vbCrLf
			End If
			If Counter > 0 Then
				UnitConversions.Update_TXTbox(PP, ErrorString)
				Beep()
				MsgBox(ErrorString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle + " Warning")
			End If
		End If

		Return Counter

	End Function


	Public Sub LoadBtvrFlagFromFile()
		If My.Computer.FileSystem.FileExists(UnitConversions.ProjectFolder + "Exbtvrbycheck" + ".txt") Then
			UnitConversions.ApplyScaleFactor = True
		End If
	End Sub
	Public Sub LoadExtDmvrFlagFromFile()

		' Same pattern as above: the marker file's presence only ever turns UseEquivalentBoring
		' on.
		If My.Computer.FileSystem.FileExists(UnitConversions.ProjectFolder + "Exextdmvrbychk" + ".txt") Then
			UnitConversions.UseEquivalentBoring = True
		End If
	End Sub
	Public Sub LoadCnvrFlagFromFile()

		' Same pattern as above: the marker file's presence only ever turns UseNailMode on.
		If My.Computer.FileSystem.FileExists(UnitConversions.ProjectFolder + "ExC" + ".txt") Then
			UnitConversions.UseNailMode = True
		End If
	End Sub

	Partial Public Class ActiveSurfaceAnalyzer
		Inherits SlopeStability2.SlopeAnalysis

		Public ReferencePoint As GraphDrawing2.DataPoint
		Public IsSolutionFound As Boolean
		Public SearchBoundsValue As SlopeStability2.SlipPoint
		Public BaseDistance As Double
		Public EndPosition As Double
		Public IterationCount As Integer
		Public BestForceValue As Double
		Public AutoIncrement As Double
		Public CognitiveWeight As Double
		Public SearchLimits As SlopeStability2.SlopeSearchSettings
		Public BestForce As Double
		Public ActiveForce2 As Double
		Public CognitiveCoefficient As Double
		Public Cohesion4 As Double
		Public Boundary As SlopeStability2.SlopeAnalysis
		Public IsComplete As Boolean
		Public SideIndex As Integer
		Public SoilProfile As PathDetection.PathShape
		Public Is3D As Boolean
		Public Width3D As Double
		Public RC_Side As Double
		Public ApplyCorrection As Boolean
		Public CenterRadius As Double
		Public IncludeNailsInRes As Boolean
		''' <summary>
		''' The default of 1 equals AlgorithmAdaptive, while AlgorithmFixed is 0.
		''' </summary>
		Public InitialIncrementType As Integer = 1
		Public Const AlgorithmFixed As Integer = 0
		Public Const AlgorithmAdaptive As Integer = 1
		Public StepIncrement As Double = BinaryResources.GetDouble(50)
		''' <summary>
		''' The default of 0 equals AlgorithmGrid. AlgorithmBisection and AlgorithmRandom are the
		''' other listed values.
		''' </summary>
		Public SearchAlgorithm As Integer = 0
		Public Const AlgorithmGrid As Integer = 0
		Public Const AlgorithmBisection As Integer = 1
		Public Const AlgorithmRandom As Integer = 2
		Public ActiveSide As Integer = 1
		Public Const LayoutOne As Integer = 1
		Public Const LayoutTwo As Integer = 2
		Public Const LayoutThree As Integer = 3
		Public Const LayoutFour As Integer = 4
		Private _swarmSettings As SwarmSettings
		Private SwarmStatistics3 As SwarmStatistics2
		Private Particles As LayerSlice()
		Private BestSurface As SurfaceLineModule.SurfaceLine
		Private BestActiveForce As Double
		Private _random As Random
		''' <summary>
		''' One Random is created per analyzer with the default seed and then reused for later
		''' draws.
		''' </summary>
		Public Sub New()
			MyBase.New()
			_random = New Random
		End Sub
		''' <summary>
		''' This overload prepares the search before delegating. It loads the stage's user soil code
		''' into a reset SoilCodeSet and takes SearchLimits from designSection.Supports(0). It then
		''' applies AutoIncrement, IterationCount and CognitiveWeight and sets the out-of-plane
		''' limits. Finally it builds the ground surface arrays and calls the longer overload with
		''' useGroundArray True. Those public fields must therefore be set before this is called.
		''' </summary>
		Public Sub AnalyzeActiveSurfaceAutoIteration(ByRef stageIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef currentBoring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef SOE As SlopeStability2.SlopeAnalysis, ByRef PP As TextBox, ByRef mainform As HelixPile.FormMainNew, ByRef isBusy As Boolean, ByRef autoMode As Boolean, ByRef TooFewSearchLines As Boolean, ByVal DoInitialSearch As Boolean, ByRef log As FileUtilities.LogFile, ByRef refineSearch As Boolean, ByRef BoringData As CountryLookup.ProjectModel, ByRef iterationCounter As Integer)
			IsComplete = False
			BestForce = BinaryResources.GetDouble(8)
			Dim code As New SoilCodeDefaults.SoilCodeSet
			SoilCodeDefaults.Reset_SoilCode(code)
			Dim codeIndex As Integer = designSection.Return_CurrentUserSoilCode()
			designSection.Return_TempUserCode(stageIndex, codeIndex, code)
			SearchLimits = designSection.Supports(0)
			SearchLimits.AUTO_DXi = Me.AutoIncrement
			SearchLimits.AUTO_DYi = Me.AutoIncrement
			SearchLimits.AUTO_nP = Me.IterationCount
			' DeltaX is capped by CognitiveWeight only when the weight exceeds the resource
			' threshold. For example, with DeltaX 2 and weight 0.5, DeltaX becomes 0.5.
			If Me.CognitiveWeight > BinaryResources.GetDouble(8) Then
				SearchLimits.DeltaX = Math.Min(SearchLimits.DeltaX, Me.CognitiveWeight)
			End If
			SearchLimits.AUTO_MaxIter = BinaryResources.GetInt(1381)
			SetOutOfPlane3Dlimits(stageIndex, designSection.Walls(0).MyWall, designSection, SearchLimits, BoringData)

			' BottomElevation and CenterY are copied into locals first. The callee can change the
			' locals by reference without touching the inherited fields.
			Dim groundBottom As Double = Me.BottomElevation
			Dim centerHeight As Double = Me.CenterY
			Dim groundX() As Double = Nothing
			Dim groundY() As Double = Nothing
			SetGroundSurfaceArray(stageIndex, designSection, groundX, groundY, False)
			AnalyzeActiveSurfaceAutoIteration(stageIndex, designSection, code, currentBoring, soilLayers, SOE, PP, codeIndex, groundX, groundY, True, groundBottom, centerHeight, mainform, isBusy, autoMode, TooFewSearchLines, DoInitialSearch, log, refineSearch, BoringData, iterationCounter)
		End Sub
		''' <summary>
		''' The inherited DR_Side picks which end of the slip surface is searched. At zero or below,
		''' the left x ranges over BaseDistance..EndPosition and the right end is pinned to
		''' ReferencePoint.X. Otherwise the two roles are swapped. After enabling the automatic
		''' search with Type 1, it runs the full search, then copies this analyzer's state into SOE.
		''' </summary>
		Public Sub AnalyzeActiveSurfaceAutoIteration(ByRef stageIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef code As SoilCodeDefaults.SoilCodeSet, ByRef currentBoring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef SOE As SlopeStability2.SlopeAnalysis, ByRef PP As TextBox,
											  ByRef codeIndex As Integer,
											  ByRef groundX() As Double, ByRef groundY() As Double,
											  ByRef useGroundArray As Boolean, ByRef groundBottom As Double,
											  ByRef centerHeight As Double, ByRef mainform As HelixPile.FormMainNew, ByRef isBusy As Boolean, ByRef autoMode As Boolean, ByRef TooFewSearchLines As Boolean, ByRef DoInitialSearch As Boolean, ByRef log As FileUtilities.LogFile,
											  ByRef refineSearch As Boolean,
											  ByRef BoringData As CountryLookup.ProjectModel, ByRef iterationCounter As Integer)
			If DR_Side <= 0 Then
				SearchLimits.AUTO_XLmin = Me.BaseDistance
				SearchLimits.AUTO_XLmax = Me.EndPosition
				SearchLimits.AUTO_XRmax = ReferencePoint.X
				SearchLimits.AUTO_XRmin = ReferencePoint.X
			Else
				SearchLimits.AUTO_XLmax = ReferencePoint.X
				SearchLimits.AUTO_XLmin = ReferencePoint.X
				SearchLimits.AUTO_XRmin = Me.BaseDistance
				SearchLimits.AUTO_XRmax = Me.EndPosition
			End If
			SearchLimits.AUTO_Use = True
			SearchLimits.Type = 1
			Dim AUTOIterJob As New SurfaceLineModule.SurfaceLine
			' With DoInitialSearch, the full search receives the stage's first stored surface
			' line. Otherwise it receives a new empty SurfaceLine.
			If DoInitialSearch Then
				AnalyzeActiveSurfaceAutoIterationFull(stageIndex, designSection, code, DR_Side, currentBoring, soilLayers, iterationCounter, SOE, PP, codeIndex, designSection.UseCustomLineMode, groundX, groundY, useGroundArray, groundBottom, centerHeight, mainform, isBusy, autoMode, TooFewSearchLines, DoInitialSearch, designSection.Walls(0).Stages(stageIndex).SurfaceLines(0), log, refineSearch, BoringData, True, True)
			Else
				AnalyzeActiveSurfaceAutoIterationFull(stageIndex, designSection, code, DR_Side, currentBoring, soilLayers, iterationCounter, SOE, PP, codeIndex, designSection.UseCustomLineMode, groundX, groundY, useGroundArray, groundBottom, centerHeight, mainform, isBusy, autoMode, TooFewSearchLines, DoInitialSearch, AUTOIterJob, log, refineSearch, BoringData, True, True)
			End If
			' The copy runs after the search, so SOE receives the results of this run.
			Copy(Me, SOE)
		End Sub
	End Class

End Module
