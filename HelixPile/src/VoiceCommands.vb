Imports System.Text.RegularExpressions

''' <summary>
''' Holds the types that match input text against command phrases and choice words, and that gather
''' the matches as integer reason codes.
''' </summary>
Module VoiceCommands
    ''' <summary>
    ''' Module fields, so each one holds a single value shared by every caller.
    ''' </summary>
    Public EnableLogging As Boolean = True
    Public DefaultPhrase As String = ""
    Public EnableTracing As Boolean = False
    ''' <summary>
    ''' Starts as Nothing, unlike DefaultPhrase, which starts as an empty string.
    ''' </summary>
    Public FallbackPhrase As String

    ''' <summary>
    ''' Plain holder of a description text and an integer unit type, with no behaviour of its own.
    ''' </summary>
    Public Class ActionDescriptor
        Public Describe As String
        Public UnitType As Integer
    End Class
    ''' <summary>
    ''' One command. Phrases are the texts matched against input, SpokenForms are the alternative
    ''' wordings that ReturnSpokenActionString picks from, and Choices are sub-options that each
    ''' carry a reason code. Examples is filled by GenerateExamples, and Category is the integer
    ''' passed to the constructor.
    ''' </summary>
    Public Class CommandSet
        Public Phrases As List(Of String)
        Public SpokenForms As List(Of String)
        Public Examples As List(Of String)
        Public Category As Integer
        Public Choices As List(Of ChoiceOption)
        ''' <summary>
        ''' Named constants whose values equal their names, from -3 to 11.
        ''' </summary>
        Public Const NegativeThree As Integer = -3
        Public Const NegativeTwo As Integer = -2
        Public Const NegativeOne As Integer = -1
        Public Const Zero As Integer = 0
        Public Const One As Integer = 1
        Public Const Two As Integer = 2
        Public Const Three As Integer = 3
        Public Const Four As Integer = 4
        Public Const Five As Integer = 5
        Public Const Six As Integer = 6
        Public Const Seven As Integer = 7
        Public Const Eight As Integer = 8
        Public Const Nine As Integer = 9
        Public Const Ten As Integer = 10
        Public Const Eleven As Integer = 11
        ''' <summary>
        ''' Every constructor creates all four lists, so none is Nothing after construction. This
        ''' overload leaves Category at 0.
        ''' </summary>
        Public Sub New()
            Phrases = New List(Of String)
            Examples = New List(Of String)
            SpokenForms = New List(Of String)
            Choices = New List(Of ChoiceOption)
        End Sub
        ''' <summary>
        ''' Copies the array element by element, so later changes to STRs do not reach Phrases. An
        ''' empty array leaves Phrases empty, but ReturnSpokenActionString and GenerateExamples need
        ''' Phrases(0).
        ''' </summary>
        Public Sub New(ByRef STRs() As String, ByRef TypeIn As Integer)
            Phrases = New List(Of String)
            Examples = New List(Of String)
            SpokenForms = New List(Of String)
            Choices = New List(Of ChoiceOption)
            For i As Integer = 0 To STRs.GetUpperBound(0)
                Me.Phrases.Add(STRs(i))
            Next
            Me.Category = TypeIn
        End Sub
        ''' <summary>
        ''' Same as the two-argument form, and also fills SpokenForms from SpekenSTRs in order.
        ''' </summary>
        Public Sub New(ByRef STRs() As String, ByRef TypeIn As Integer, ByRef SpekenSTRs() As String)
            Phrases = New List(Of String)
            Examples = New List(Of String)
            SpokenForms = New List(Of String)
            Choices = New List(Of ChoiceOption)
            For i As Integer = 0 To STRs.GetUpperBound(0)
                Me.Phrases.Add(STRs(i))
            Next
            For i As Integer = 0 To SpekenSTRs.GetUpperBound(0)
                Me.SpokenForms.Add(SpekenSTRs(i))
            Next
            Me.Category = TypeIn
        End Sub
        ''' <summary>
        ''' Makes new Phrases and Choices lists with the same entries, so adding or removing entries
        ''' in the clone leaves the original alone. The ChoiceOption objects themselves are shared.
        ''' SpokenForms and Examples start empty in the clone.
        ''' </summary>
        Public Function Clone() As CommandSet
            Dim NewStruc As New CommandSet
            NewStruc.Phrases.AddRange(Me.Phrases)
            NewStruc.Category = Me.Category
            NewStruc.Choices.AddRange(Me.Choices)
            Return NewStruc
        End Function
        ''' <summary>
        ''' Choices are tried in the order they are added, so the order of calls sets the matching
        ''' order.
        ''' </summary>
        Public Sub AddChoice(ByRef input() As String, ByVal type As Integer)
            Dim ChoiceCls As New ChoiceOption(input, type)
            Me.Choices.Add(ChoiceCls)
        End Sub
        ''' <summary>
        ''' For each spoken form in turn, accepts it if it starts with the lowercased index, or with
        ''' the index minus its last character. Otherwise falls back to Phrases(0). Example: with
        ''' the forms "strut support" and "anchor" and the index "Struts", the first form fails on
        ''' "struts" but starts with "strut", so it is returned. StartsWith is case-sensitive here,
        ''' so only lowercase forms can match.
        ''' </summary>
        Public Function ReturnSpokenActionString(ByRef index As String) As String
            Dim output As String = Me.Phrases(0)
            If Me.SpokenForms.Count > 0 Then
                For i As Integer = 0 To Me.SpokenForms.Count - 1
                    If Me.SpokenForms(i).StartsWith(index.ToLower) Then
                        output = Me.SpokenForms(i)
                        Exit For
                    ElseIf Me.SpokenForms(i).StartsWith(index.ToLower.Substring(0, index.Length - 1)) Then
                        output = Me.SpokenForms(i)
                        Exit For
                    End If
                Next
            End If
            Return output
        End Function
        ''' <summary>
        ''' Substring test, not a whole-word one, so "restage" contains the phrase "stage". An empty
        ''' phrase matches any input.
        ''' </summary>
        Public Function MyCommandMatchPhrase(ByRef ContainedWord As String) As Boolean
            Dim foundRes As Boolean
            If Me.Phrases.Count > 0 Then
                For i As Integer = 0 To Me.Phrases.Count - 1
                    If ContainedWord.ToLower.Contains(Me.Phrases(i).ToLower) Then
                        foundRes = True
                        Exit For
                    End If
                Next
            End If
            Return foundRes
        End Function
        ''' <summary>
        ''' Adds the names and reason codes of matching choices to Res and reports whether anything
        ''' applied. If the raw text is given, a whole-word pass over it runs first. An exact-token
        ''' pass over InputStrings then skips codes the first pass added. Afterwards a Viscous code
        ''' can bring in Impact, and Impact adds a "taking ..." name taken from the raw text. Res
        ''' and InputStrings are both changed in place.
        ''' </summary>
        Public Function AppendVoiceCommandActionResultForReasonChoices(ByRef InputStrings As List(Of String), ByRef Res As ReasonData, Optional ByRef UnslittedLowerCase As String = "") As Boolean
            Dim OutputRes As Boolean
            Dim AddedCodes As New List(Of Integer)
            If Me.Choices.Count > 0 Then
                If UnslittedLowerCase <> "" Then
                    Dim line0 As String = UnslittedLowerCase.ToLower
                    ' With the keyword removed first, its own words cannot match a choice.
                    line0 = line0.Replace("reason option", "")
                    ' The loop bound is read once, but the body replaces InputStrings with the
                    ' tab-split text, so the count can change during the loop. Math.Min keeps the
                    ' index in range. Split always returns at least one element, so Count - 1
                    ' never goes negative.
                    For i As Integer = 0 To InputStrings.Count - 1
                        For k As Integer = 0 To Me.Choices.Count - 1
                            For ii As Integer = 0 To Me.Choices(k).Describe.Count - 1
                                If ContainsWholeWord(line0, Me.Choices(k).Describe(ii)) Then
                                    Res.Names.Add(Me.Choices(k).ReturnSpokenActionString(InputStrings(Math.Min(i, InputStrings.Count - 1))))
                                    Dim ActType As Integer = Me.Choices(k).ReasonCode
                                    ' Example: if the last two tokens are "spt" and "Blows", the
                                    ' exact-name code is replaced by the SPT code. The test
                                    ' ignores case through ToUpper and needs at least two tokens.
                                    If ActType = DataModels.VoiceCommandChoice_ExactReasonNameProvided Then
                                        If InputStrings.Count > 1 Then
                                            Dim cnt As Integer = InputStrings.Count - 1
                                            If InputStrings(cnt - 1).ToUpper = "SPT" And InputStrings(cnt).ToUpper = "BLOWS" Then
                                                ActType = DataModels.VoiceCommandChoice_SPTWasEntered
                                            End If
                                        End If
                                    End If
                                    Res.SupportCodes.Add(ActType)
                                    AddedCodes.Add(ActType)
                                    line0 = line0.Replace("reason option" & Me.Choices(k).Describe(ii).ToLower, "")
                                    ' InputStrings is refilled from the remaining text split on
                                    ' tabs, and the caller's list comes back in this form.
                                    Dim lineSpl() As String = line0.Split(vbTab)
                                    InputStrings.Clear()
                                    InputStrings.AddRange(lineSpl)
                                    OutputRes = True
                                End If
                            Next
                        Next
                    Next
                End If
                ' Describe.Contains compares whole entries with case, so a token matches only when
                ' its lowercase form equals a Describe entry exactly. AddedCodes blocks codes from
                ' the whole-word pass, but codes added in this pass are not recorded in it.
                For i As Integer = 0 To InputStrings.Count - 1
                    For k As Integer = 0 To Me.Choices.Count - 1
                        If Me.Choices(k).Describe.Contains(InputStrings(i).ToLower) Then
                            If Not AddedCodes.Contains(Me.Choices(k).ReasonCode) Then
                                Res.Names.Add(Me.Choices(k).ReturnSpokenActionString(InputStrings(i)))
                                Res.SupportCodes.Add(Me.Choices(k).ReasonCode)
                                OutputRes = True
                            End If

                        End If
                    Next
                Next
            Else
                ' A command with no choices always counts as applied, and Res is left untouched
                ' before the checks below.
                OutputRes = True
            End If
            If OutputRes Then
                ' When Viscous is present without Impact, Impact is added only if the raw text
                ' contains "viscous" or "rapid". This runs only when something applied.
                If Res.SupportCodes.Contains(DataModels.VoiceCommandChoice_Viscous) Then
                    OutputRes = True
                    If Not Res.SupportCodes.Contains(DataModels.VoiceCommandChoice_Impact) Then
                        If UnslittedLowerCase.Contains("viscous") Or UnslittedLowerCase.Contains("rapid") Then
                            Res.SupportCodes.Add(DataModels.VoiceCommandChoice_Impact)
                        End If
                    End If
                    If Res.SupportCodes.Contains(DataModels.VoiceCommandChoice_Impact) Then
                        OutputRes = True
                        ' The last piece after splitting at "taking" gets "taking" back in front.
                        ' If it contains "second", everything before that word is dropped, "taking
                        ' " is put back in front, and the result becomes an extra name. If it has
                        ' no "second", nothing is added.
                        Dim spltd() As String = GeometryHelpers.SplitStringIntoArray(UnslittedLowerCase, "taking")
                        If spltd IsNot Nothing Then
                            Dim lastsplt As String = "taking" & spltd(spltd.GetUpperBound(0))
                            Dim spltInd As Integer = lastsplt.IndexOf("second")
                            If spltInd >= 0 Then
                                lastsplt = lastsplt.Substring(spltInd, lastsplt.Length - spltInd)
                                lastsplt = "taking " & lastsplt
                                Res.Names.Add(lastsplt)
                            End If
                        End If

                    End If
                End If
            End If
            Return OutputRes
        End Function
        ''' <summary>
        ''' Escapes regex metacharacters in word and requires a word boundary on each side, ignoring
        ''' case. Example: "clay" matches "soft clay layer" but not "clayey". \b needs a word
        ''' character beside it, so a word that starts or ends with punctuation matches differently.
        ''' Null or empty arguments return False.
        ''' </summary>
        Public Function ContainsWholeWord(ByVal source As String, ByVal word As String) As Boolean
            If String.IsNullOrEmpty(source) OrElse String.IsNullOrEmpty(word) Then
                Return False
            End If
            Dim pattern As String = "\b" & Regex.Escape(word) & "\b"
            Return Regex.IsMatch(source, pattern, RegexOptions.IgnoreCase) ' use RegexOptions.None for case-sensitive
        End Function

        ''' <summary>
        ''' Builds "phrase word" for every Describe word of every choice, always using Phrases(0).
        ''' It appends each time, so calling it twice repeats the examples.
        ''' </summary>
        Public Sub GenerateExamples()
            If Me.Choices.Count > 0 Then
                For i As Integer = 0 To Me.Choices.Count - 1
                    For k As Integer = 0 To Me.Choices(i).Describe.Count - 1
                        Me.Examples.Add(Me.Phrases(0) & " " & Me.Choices(i).Describe(k))
                    Next
                Next
            End If
        End Sub
        ''' <summary>
        ''' Tries every phrase against every choice word and returns the first choice whose phrase
        ''' and word, joined by one space, equal the input ignoring case. Example: the phrase
        ''' "reason" and the word "clay" match "Reason Clay" but not "reason  clay" or "reason clay
        ''' soft". Returns Nothing when none matches.
        ''' </summary>
        Public Function ReturnExactReasonChoice(ByRef line0 As String) As ChoiceOption
            Dim line1 As String = line0.ToUpper
            Dim LongANDShort As String = ""
            For i As Integer = 0 To Me.Phrases.Count - 1
                For k As Integer = 0 To Me.Choices.Count - 1
                    For ii As Integer = 0 To Me.Choices(k).Describe.Count - 1
                        LongANDShort = Me.Phrases(i).ToUpper
                        LongANDShort = LongANDShort & " " & Me.Choices(k).Describe(ii).ToUpper
                        If line1 = LongANDShort Then
                            Return Me.Choices(k)
                        End If
                    Next
                Next
            Next

            Return Nothing
        End Function
    End Class
    ''' <summary>
    ''' A sub-option of a command: the words that select it and the integer code it adds to
    ''' ReasonData.SupportCodes.
    ''' </summary>
    Public Class ChoiceOption
        Public Describe As List(Of String)
        Public ReasonCode As Integer
        Public Sub New()
            Describe = New List(Of String)
        End Sub
        ''' <summary>
        ''' Copies the words in order. Describe(0) becomes the fallback of ReturnSpokenActionString,
        ''' which therefore needs at least one word.
        ''' </summary>
        Public Sub New(ByRef input() As String, ByVal type As Integer)
            Describe = New List(Of String)
            For i As Integer = 0 To input.GetUpperBound(0)
                Me.Describe.Add(input(i))
            Next
            Me.ReasonCode = type
        End Sub
        ''' <summary>
        ''' Returns the first entry that starts with the lowercased index, otherwise Describe(0).
        ''' Example: for "sandy clay" and "sand" with the index "Sand", "sandy clay" is returned
        ''' because it is checked first. Unlike the CommandSet version, there is no retry with the
        ''' last character dropped.
        ''' </summary>
        Public Function ReturnSpokenActionString(ByRef index As String) As String
            Dim output As String = Me.Describe(0)
            For i As Integer = 0 To Me.Describe.Count - 1

                If Me.Describe(i).StartsWith(index.ToLower) Then
                    output = Me.Describe(i)
                    Exit For
                End If

            Next
            Return output
        End Function
    End Class
    ''' <summary>
    ''' Collects the result of matching one input. Names holds texts and SupportCodes holds the
    ''' codes that the Has and Get methods below inspect. The other lists are only created here.
    ''' </summary>
    Public Class ReasonData
        Public Names As List(Of String)
        Public SupportCodes As List(Of Integer)
        Public OrderNumbers As List(Of Integer)
        Public NumericValues As List(Of Double)
        Public Tags As List(Of String)
        Public Flags As List(Of Integer)
        Public Sub New()
            Names = New List(Of String)
            SupportCodes = New List(Of Integer)
            OrderNumbers = New List(Of Integer)
            NumericValues = New List(Of Double)
            Tags = New List(Of String)
            Flags = New List(Of Integer)
        End Sub
        ''' <summary>
        ''' Appends ", " after every name, so "clay" and "soft" give "clay, soft, ". With no names
        ''' the result is Nothing, which VB treats as an empty string in concatenation.
        ''' </summary>
        Public Function SynthesizeDescriptionString() As String
            Dim output As String
            If Me.Names.Count > 0 Then
                For i As Integer = 0 To Me.Names.Count - 1
                    output &= Me.Names(i) & ", "
                Next
            End If
            Return output
        End Function
        ''' <summary>
        ''' Joins the strings of the items in cluster only. This instance's own Names are included
        ''' only if it is itself in the list. An empty cluster gives Nothing.
        ''' </summary>
        Public Function SynthesizeDescriptionString(ByRef cluster As List(Of ReasonData)) As String
            Dim output As String
            If cluster.Count > 0 Then
                For i As Integer = 0 To cluster.Count - 1
                    output &= cluster(i).SynthesizeDescriptionString
                Next
            End If
            Return output
        End Function
        ''' <summary>
        ''' True if at least one value is not NaN. An empty list gives False.
        ''' </summary>
        Public Function HasValidNumber() As Boolean
            Dim Output As Boolean = False
            If Me.NumericValues.Count > 0 Then
                For i As Integer = 0 To Me.NumericValues.Count - 1
                    If Not Double.IsNaN(Me.NumericValues(i)) Then
                        Output = True
                    End If
                Next
            End If
            Return Output
        End Function
        ''' <summary>
        ''' Returns the first non-NaN value in list order, or 0 when there is none, so a 0 result is
        ''' ambiguous without HasValidNumber. Example: NaN, 2.5, 4 gives 2.5.
        ''' </summary>
        Public Function ReturnFirstValidNumber() As Double
            Dim Output As Double
            For i As Integer = 0 To Me.NumericValues.Count - 1
                If Not Double.IsNaN(Me.NumericValues(i)) Then
                    Output = Me.NumericValues(i)
                    Exit For
                End If
            Next
            Return Output
        End Function
        Public Function IsValidNumber(ByRef index As Integer) As Boolean
            Dim Output As Boolean
            If Double.IsNaN(Me.NumericValues(index)) Then
                Output = True
            End If
            Return Output
        End Function
        ''' <summary>
        ''' Support, anchor, strut or wale beam. Stage is tested separately by HasStage.
        ''' </summary>
        Public Function HasSupportItems() As Boolean
            Dim Output As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Support) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Anchor) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Strut) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_WaleBeam) Then
                Output = True
            End If
            Return Output
        End Function
        Public Function HasStage() As Boolean
            Dim Output As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Stage) Then
                Output = True
            End If
            Return Output
        End Function
        Public Function HasGravityWall() As Boolean
            Dim Output As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_GravityWall) Then
                Output = True
            End If
            Return Output
        End Function
        Public Function HasRightWall() As Boolean
            Dim OurRet As Boolean
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_RightWall) Then
                OurRet = True
            End If
            Return OurRet
        End Function
        ''' <summary>
        ''' The right-wall code also counts as a wall here.
        ''' </summary>
        Public Function HasWalls() As Boolean
            Dim OurRet As Boolean
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Wall) Then
                OurRet = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_RightWall) Then
                OurRet = True
            End If
            Return OurRet
        End Function
        ''' <summary>
        ''' True for the left side, the right side or both sides.
        ''' </summary>
        Public Function HasSide() As Boolean
            Dim Output As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_LeftSide) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_RightSide) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_BothSides) Then
                Output = True
            End If
            Return Output
        End Function
        ''' <summary>
        ''' True for either the up or the down code.
        ''' </summary>
        Public Function HasUpDown() As Boolean
            Dim Output As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Up) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Down) Then
                Output = True
            End If
            Return Output
        End Function
        ''' <summary>
        ''' Drops words that ReturnOrderNumber does not know, so the result can be shorter than the
        ''' input. Example: "Second", "blows", "tenth" give 2 and 10.
        ''' </summary>
        Public Function ReturnOrderNumberList(ByRef inList As List(Of String)) As List(Of Integer)
            Dim OurRes As New List(Of Integer)
            For i As Integer = 0 To inList.Count - 1
                Dim ExO As Integer = Me.ReturnOrderNumber(inList(i))
                If ExO >= 0 Then
                    OurRes.Add(ExO)
                End If
            Next
            Return OurRes
        End Function
        ''' <summary>
        ''' Ignores case but needs an exact word, so surrounding spaces or any other text give -1.
        ''' </summary>
        Public Function ReturnOrderNumber(ByRef inStr As String) As Integer
            Dim Ourdefault As Integer = -1
            Dim LCS As String = inStr.ToLower
            Select Case LCS
                Case "first"
                    Ourdefault = 1
                Case "third"
                    Ourdefault = 3
                Case "second"
                    Ourdefault = 2
                Case "fifth"
                    Ourdefault = 5
                Case "sixth"
                    Ourdefault = 6
                Case "seventh"
                    Ourdefault = 7
                Case "eighth"
                    Ourdefault = 8
                Case "ninth"
                    Ourdefault = 9
                Case "tenth"
                    Ourdefault = 10
                Case "eleventh"
                    Ourdefault = 11
                Case "twelfth"
                    Ourdefault = 12
                Case "thirteenth"
                    Ourdefault = 13
            End Select
            Return Ourdefault
        End Function
        ''' <summary>
        ''' True for any support item, any wall, or the adjacency, general surcharge, soil or stone
        ''' column code.
        ''' </summary>
        Public Function HasEditableItem() As Boolean
            Dim Output As Boolean = False
            If Me.HasSupportItems Then
                Output = True
            End If
            If Me.HasWalls Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Ajacency) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_GeneralSurcharge) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Soil) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_StoneColumn) Then
                Output = True
            End If
            Return Output
        End Function
        Public Function ReturnEditableItemList() As List(Of Integer)
            Dim OurRes As List(Of Integer)
            Dim ResultList As New List(Of Integer)
            If Me.ReturnSupportType > 0 Then
                ResultList.Add(DataModels.VoiceCmd_Support)
            End If
            If Me.HasWalls Then
                ResultList.Add(DataModels.VoiceCmd_Wall)
            End If
            If Me.HasGeneralSurcharge Then
                ResultList.Add(DataModels.VoiceCmd_Wall)
            End If
            Return OurRes
        End Function
        ''' <summary>
        ''' Each later check overwrites the earlier ones. When several codes are present, the
        ''' priority is wale beam (5), stage (2), strut (3), anchor (1), then support (0), and -1
        ''' means none. Example: anchor and stage together give 2.
        ''' </summary>
        Public Function ReturnSupportType() As Integer
            Dim OurRes As Integer = -1
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Support) Then
                OurRes = 0
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Anchor) Then
                OurRes = 1
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Strut) Then
                OurRes = 3
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Stage) Then
                OurRes = 2
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_WaleBeam) Then
                OurRes = 5
            End If
            Return OurRes
        End Function
        ''' <summary>
        ''' True for the general, live or dead surcharge codes.
        ''' </summary>
        Public Function HasGeneralSurcharge() As Boolean
            Dim Output As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_GeneralSurcharge) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_SurchargeLive) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_SurchargeDead) Then
                Output = True
            End If
            Return Output
        End Function
        ''' <summary>
        ''' Any listed soil code counts, and so does any exact rock type through HasRockExactType.
        ''' </summary>
        Public Function HasSoilTypeItem() As Boolean
            Dim Output As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_GravelClean) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_GravelDirty) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_SandClean) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_SandDirty) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Silt) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Clay) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Caliche) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_FillOverride) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Rock) Then
                Output = True
            End If
            If Me.HasRockExactType Then
                Output = True
            End If
            Return Output
        End Function
        ''' <summary>
        ''' The last matching check wins, so an exact rock type gives 6 over everything, then plain
        ''' rock gives 0, and so on back up the list. Example: clay and rock together give 0. With
        ''' no soil code the result is also 0.
        ''' </summary>
        Public Function ReturnGeneralSoilType() As Integer
            Dim Output As Integer
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_GravelClean) Then
                Output = 1
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_GravelDirty) Then
                Output = 0
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_SandClean) Then
                Output = 3
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_SandDirty) Then
                Output = 3
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Silt) Then
                Output = 2
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Clay) Then
                Output = 1
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Caliche) Then
                Output = 6
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_FillOverride) Then
                Output = 5
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Rock) Then
                Output = 0
            End If
            If Me.HasRockExactType Then
                Output = 6
            End If
            Return Output
        End Function
        ''' <summary>
        ''' True for any of the five clay characterization codes.
        ''' </summary>
        Public Function HasClayTypeCharacterization() As Boolean
            Dim Output As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_STC) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_VeryAlt) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_FissureAlt) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_BonniePlastAlt) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_SilverPlastAlt) Then
                Output = True
            End If
            Return Output
        End Function
        ''' <summary>
        ''' True for any of the five sand characterization codes.
        ''' </summary>
        Public Function HasSandTypeCharacterization() As Boolean
            Dim outYes As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_CollapsibleAlt) Then
                outYes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_SatPenAlt) Then
                outYes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_ClimbingSandAlt) Then
                outYes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_ahoaSandAlt) Then
                outYes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_VolcanicAlt) Then
                outYes = True
            End If
            Return outYes
        End Function
        Public Function GetSandCharacterization() As Integer
            Dim t1 As Boolean = Me.SupportCodes.Contains(DataModels.VoiceCmd_CollapsibleAlt)
            Dim t2 As Boolean = Me.SupportCodes.Contains(DataModels.VoiceCmd_SatPenAlt)
            Dim t3 As Boolean = Me.SupportCodes.Contains(DataModels.VoiceCmd_ClimbingSandAlt)
            Dim t4 As Boolean = Me.SupportCodes.Contains(DataModels.VoiceCmd_ahoaSandAlt)
            Dim t5 As Boolean = Me.SupportCodes.Contains(DataModels.VoiceCmd_VolcanicAlt)
        End Function
        ''' <summary>
        ''' True for the general cohesive code or any of the three consolidation codes.
        ''' </summary>
        Public Function HasCohesiveCharacterization() As Boolean
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_CohestiveCharacterization) Then
                Return True
            ElseIf Me.SupportCodes.Contains(DataModels.VoiceCmd_NormallyConsolidated) Then
                Return True
            ElseIf Me.SupportCodes.Contains(DataModels.VoiceCmd_LightlyOverConsolidated) Then
                Return True
            ElseIf Me.SupportCodes.Contains(DataModels.VoiceCmd_HeavilyOverConsolidated) Then
                Return True
            End If
            Return False
        End Function
        ''' <summary>
        ''' Checks in the order normally, lightly, then heavily consolidated, and the general
        ''' cohesive code last, so a specific consolidation wins over the general one. Returns 0
        ''' when none is present.
        ''' </summary>
        Public Function GetCohesiveCharacterization() As Integer
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_NormallyConsolidated) Then
                Return DataModels.VoiceCmd_NormallyConsolidated
            ElseIf Me.SupportCodes.Contains(DataModels.VoiceCmd_LightlyOverConsolidated) Then
                Return DataModels.VoiceCmd_LightlyOverConsolidated
            ElseIf Me.SupportCodes.Contains(DataModels.VoiceCmd_HeavilyOverConsolidated) Then
                Return DataModels.VoiceCmd_HeavilyOverConsolidated
            ElseIf Me.SupportCodes.Contains(DataModels.VoiceCmd_CohestiveCharacterization) Then
                Return DataModels.VoiceCmd_CohestiveCharacterization
            End If
            Return 0
        End Function
        ''' <summary>
        ''' Starts from the very-alt code, so it always returns a code even when none is present.
        ''' Later checks overwrite earlier ones, so the silver-plast code has top priority.
        ''' </summary>
        Public Function GetClayCharacterization() As Integer
            Dim retClayChar As Integer = DataModels.VoiceCmd_VeryAlt
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_STC) Then
                retClayChar = DataModels.VoiceCmd_STC
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_VeryAlt) Then
                retClayChar = DataModels.VoiceCmd_VeryAlt
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_FissureAlt) Then
                retClayChar = DataModels.VoiceCmd_FissureAlt
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_BonniePlastAlt) Then
                retClayChar = DataModels.VoiceCmd_BonniePlastAlt
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_SilverPlastAlt) Then
                retClayChar = DataModels.VoiceCmd_SilverPlastAlt
            End If
            Return retClayChar
        End Function
        ''' <summary>
        ''' True for harder stone or any of the five rock kinds listed.
        ''' </summary>
        Public Function HasRockTypeCharacterization() As Boolean
            Dim Output As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_HarderStone) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_RockLimestone) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_RockSandstone) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_RockMudStone) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_RockVolcanic) Then
                Output = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_QTZWacke) Then
                Output = True
            End If
            Return Output
        End Function
        ''' <summary>
        ''' Returns the first code in SupportCodes order, not the smallest, whose value lies between
        ''' the limestone and QTZ wacke codes inclusive. Any code numbered in that range counts.
        ''' Falls back to the rock sandstone code.
        ''' </summary>
        Public Function GetFirstRockType() As Integer
            For Each xx In Me.SupportCodes
                If xx >= DataModels.VoiceCmd_RockLimestone AndAlso xx <= DataModels.VoiceCmd_QTZWacke Then
                    Return xx
                End If
            Next
            Return DataModels.VoiceCmd_RockSandstone
        End Function
        ''' <summary>
        ''' Tests every exact rock code with no early exit. Any one present makes the result True.
        ''' </summary>
        Public Function HasRockExactType() As Boolean
            Dim outRes As Boolean = False
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_SentRock) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Chalk) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Dolomite) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Shale) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Rhyolite) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Marble) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Gneiss) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Schist) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Granite) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_CherterKnife) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Amphol) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_HornBlende) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Bascalt) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Andesite) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Schestz) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Conglomerate) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_AndesiteBasalt) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Gabbro) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Dacite) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Obsidian) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Pumace) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Siltstone) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Travertine) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Tuff) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Metasomilite) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Metatraciteandesite) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Graywacke) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Phyllite) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Slate) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Sandstone) Then
                outRes = True
            End If
            If Me.SupportCodes.Contains(DataModels.VoiceCmd_Rockcomposition) Then
                outRes = True
            End If
            Return outRes
        End Function
        ''' <summary>
        ''' Same first-in-list range test as GetFirstRockType, over the range from the sent-rock
        ''' code to the rock-composition code, with the rock-composition code as the fallback.
        ''' </summary>
        Public Function GetFirstRockExactType() As Integer
            For Each xx In Me.SupportCodes
                If xx >= DataModels.VoiceCmd_SentRock AndAlso xx <= DataModels.VoiceCmd_Rockcomposition Then
                    Return xx
                End If
            Next
            Return DataModels.VoiceCmd_Rockcomposition
        End Function
        ''' <summary>
        ''' Guards against SupportCodes being set to Nothing after construction, then tests
        ''' membership.
        ''' </summary>
        Public Function HasReasonChoice(ByRef index As Integer) As Boolean
            If Me.SupportCodes Is Nothing Then
                Return False
            ElseIf Me.SupportCodes.Contains(index) Then
                Return True
            Else
                Return False
            End If
        End Function
    End Class
    ''' <summary>
    ''' A numbered choice with a weight and a text. NaN marks a weight that was never set.
    ''' </summary>
    Public Class ChoiceEntry
        Public Id As Integer
        Public Weight As Double = Double.NaN
        Public Text As String = ""

        ''' <summary>
        ''' Linear search that returns the first entry with the given Id. Returns Nothing for a
        ''' Nothing list or when no entry matches, and later duplicates are never returned.
        ''' </summary>
        Public Shared Function ReturnFromChoice(ByRef inLst As List(Of ChoiceEntry), ByRef indexAction As Integer) As ChoiceEntry
            If inLst Is Nothing Then
                Return Nothing
            End If
            For Each xx In inLst
                If xx.Id = indexAction Then
                    Return xx
                End If
            Next
            Return Nothing
        End Function
    End Class
End Module
