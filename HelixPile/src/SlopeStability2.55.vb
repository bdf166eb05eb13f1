' Decides whether a weak-layer search should go ahead for one stage of a design section, and
' returns the answer as a Boolean. When DefaultFlag is off, or HasSoftLayers finds no soft layers,
' the answer comes straight from whether resource integer 1 is non-zero, and the user sees
' nothing. Otherwise the stage's search assumptions choose which MsgBox prompt to show, and the
' method returns True when the box result equals resource integer 17.
Partial Module SlopeStability2

    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' The ByRef parameters are only read here and passed on to HasSoftLayers and
        ''' ReturnSlopeSearchAssumptionsOnStage; this method assigns nothing back to them.
        ''' </summary>
        Public Shared Function AskForWeakLayerSearch(ByRef D As SummaryTableBuilder.DesignSection, ByRef stageNumber As Integer, ByRef soilParameters As CountryLookup.ProjectModel) As Boolean

            If Not DefaultFlag Then
                If BinaryResources.GetInt(1) <> 0 Then Return True Else Return False
            Else
                ' The soft-layer check runs only in the default path, and it decides whether the
                ' user is asked at all.
                Dim HasSoftOrWeakLayers As Boolean = HasSoftLayers(D, stageNumber, soilParameters)
                If Not HasSoftOrWeakLayers Then
                    ' With no soft layers found, the method gives the same fixed answer as the
                    ' non-default path.
                    If BinaryResources.GetInt(1) <> 0 Then Return True Else Return False
                Else

                    ' The options are read per stage, so different stages of one section can show
                    ' different prompts.
                    Dim options = D.ReturnSlopeSearchAssumptionsOnStage(stageNumber)
                    ' For a manual search there is one fixed prompt, with its style taken from
                    ' resource 81.
                    If options.AUTO_Use = False Then
                        If MsgBox(TextDecoder.Decode("", 63088), BinaryResources.GetInt(81), UnitConversions.AppTitle & TextDecoder.Decode("", 62912)) = BinaryResources.GetInt(17) Then Return True Else Return False

                    Else
                        If options.AUTO_MultiSurface = True Then

                            ' For a multi-surface automatic search, the multi-thread setting picks
                            ' one of two prompts, and only the multi-thread prompt uses style 332.
                            If options.AUTO_MultiThread = True Then
                                If MsgBox(TextDecoder.Decode("", 59493), BinaryResources.GetInt(332), UnitConversions.AppTitle & TextDecoder.Decode("", 62912)) = BinaryResources.GetInt(17) Then Return True Else Return False
                            Else
                                If MsgBox(TextDecoder.Decode("", 57805), BinaryResources.GetInt(81), UnitConversions.AppTitle & TextDecoder.Decode("", 62912)) = BinaryResources.GetInt(17) Then Return True Else Return False
                            End If
                        Else
                            ' Both strings start empty, and every branch of the Select below
                            ' overwrites them.
                            Dim searchtype As String = ""
                            Dim searchtype2 As String = ""
                            Select Case options.AutoSearchAlgorithm
                                Case 0
                                    searchtype = TextDecoder.Decode("", 57663)
                                    searchtype2 = TextDecoder.Decode("", 60420)
                                Case 1
                                    searchtype = TextDecoder.Decode("", 62861)
                                    searchtype2 = TextDecoder.Decode("", 57656)
                                Case 2
                                    searchtype = TextDecoder.Decode("", 59118)
                                    searchtype2 = TextDecoder.Decode("", 60807)
                                Case 3
                                    searchtype = TextDecoder.Decode("", 60083)
                                    searchtype2 = TextDecoder.Decode("", 58247)
                                Case 4
                                    searchtype = TextDecoder.Decode("", 58536)
                                    searchtype2 = TextDecoder.Decode("", 63280)
                                ' Any algorithm number outside 0 to 4, negatives included, gets
                                ' the fallback pair of texts.
                                Case Else
                                    searchtype = TextDecoder.Decode("", 60430)
                                    searchtype2 = TextDecoder.Decode("", 57721)
                            End Select
                            Dim SearchLayers As String = ""
                            ' When soft-layer exploration is on, SearchLayers stays empty and adds
                            ' nothing to the message.
                            If options.UseSoftLayerExploration = False Then SearchLayers = TextDecoder.Decode("", 62029)
                            ' Both the array length and each slot index come from resource
                            ' integers, so every index must fall inside that bound; a slot left
                            ' unset is Nothing, which String.Concat treats as empty.
                            Dim messageParts(BinaryResources.GetInt(17) - 1) As String
                            messageParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61446)
                            messageParts(BinaryResources.GetInt(0)) = searchtype
                            messageParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 59416)
                            messageParts(BinaryResources.GetInt(2)) = searchtype2
                            messageParts(BinaryResources.GetInt(15)) = SearchLayers
                            messageParts(BinaryResources.GetInt(16)) = TextDecoder.Decode("", 62920)
                            ' Unlike the other prompts, this one uses style 306 and a different
                            ' title suffix.
                            If MsgBox(String.Concat(messageParts), BinaryResources.GetInt(306), UnitConversions.AppTitle & TextDecoder.Decode("", 61715)) = BinaryResources.GetInt(17) Then Return True Else Return False
                        End If

                    End If
                End If
            End If

        End Function


    End Class
End Module
