Partial Module WarningChecks

    ''' <summary>
    ''' For each beam with a positive Beams count, walks every stage slot r from 0 to the upper
    ''' bound of IsActive and adds one warning whenever StressCheck(r) is above the limit read from
    ''' BinaryResources.GetDouble(9). Each new warning copies the standard warning at index
    ''' BinaryResources.GetInt(1089), then gets an extra phrase appended to Recommend and ValueRec
    ''' set to "1". The caller's warnings list grows in place. The Try wraps both loops, so an
    ''' exception ends the scan for all remaining beams and stages, but keeps the warnings already
    ''' added.
    ''' </summary>
    Sub Warnings_WaleBeams(ByRef section As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem))
        ' An empty beam list returns at once, before GetNumberOfStages is called.
        If section.Beams.Count = 0 Then
            Exit Sub
        Else
            Try
                Dim e As Double
                Dim stitle As String
                Dim dess As String
                Dim st As Integer
                Dim r As Integer
                Dim v As Integer
                section.GetNumberOfStages()
                For v = 0 To section.Beams.Count - 1
                    ' The index r comes from IsActive's bounds but is also used to read
                    ' StressCheck, so StressCheck needs at least as many entries as IsActive. A
                    ' shorter StressCheck throws here, and the silent Catch then stops the whole
                    ' scan.
                    For r = 0 To section.Beams(v).IsActive.GetUpperBound(0)
                        If section.Beams(v).StressCheck(r) > BinaryResources.GetDouble(9) Then
                            dess = String.Empty
                            stitle = String.Empty
                            ' The title joins the rounded Z position, the panel text and the
                            ' rounded X position with no separator after "Wale Beam". For example,
                            ' PositionZ 2.34567, Panel "P1" and PositionX 10.0 give "Wale
                            ' Beam2.346P1 at x= 10".
                            stitle = "Wale Beam" & Math.Round(section.Beams(v).PositionZ, 3) & section.ProjectInfo.Panel & " at x= " & Math.Round(section.Beams(v).PositionX, 3)
                            stitle = stitle & " and support level Index= " & section.Beams(v).Supportindex
                            st = BinaryResources.GetInt(1089)
                            ' Rounding comes before Abs, so a stress of -1.23456 becomes -1.235
                            ' and then 1.235. Because the value parameter is a String, this Double
                            ' reaches AddFromStandardWarning as text such as "1.235".
                            e = Math.Abs(Math.Round(section.Beams(v).StressCheck(r), 3))
                            ' Beam index v goes into Index and stage r into StageNo, which tie the
                            ' warning back to this beam and stage. dess is String.Empty here, so
                            ' Subject stays equal to the template's Subject, while the title is
                            ' appended to Description.
                            Call standardWarnings(st).AddFromStandardWarning(warnings, standardWarnings(st), sectionIndex, section.Beams(v).Wallindex, r, v, stitle, e, dess)
                            ' This relies on AddFromStandardWarning adding its item at the end of
                            ' the list, so the last element is the warning just created.
                            warnings(warnings.Count - 1).Recommend &= Messages.Message.MessagesEnglish.GetPhraseEnglish(PhraseEnum.ph5510)
                            ' ValueRec is a String field, so the integer 1 is stored as "1". This
                            ' replaces the limit text copied from the template.
                            warnings(warnings.Count - 1).ValueRec = 1
                        End If
                    Next r
                Next v

            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Looks through Supports2 for the first support whose Type is in Types and whose absolute
    ''' angle is steeper than the limit angle from BinaryResources.GetDouble(195). If one is found,
    ''' a single section-level warning is added that carries that support's angle. Only the first
    ''' match is reported, because the loop exits at once.
    ''' </summary>
    Sub Warnings_SupportWallAxial(ByRef section As SummaryTableBuilder.DesignSection, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef sectionIndex As Integer)
        'Warnings of Support Wall Axial Stress
        Dim wf As Boolean = False
        ' The accepted support types are 0, the value of BinaryResources.GetInt(18), and 5.
        Dim Types As New List(Of Integer)
        Types.Add(0)
        Types.Add(BinaryResources.GetInt(18))
        Types.Add(5)
        Dim xonia As Double = 0.0
        Try
            Dim ourcot As Double = BinaryResources.GetDouble(195)
            ' The limit is compared as a tangent. For example, a 60° limit gives about 1.732, and
            ' a support at -70° gives tan 70° ≈ 2.747, which is flagged. Angles whose absolute
            ' value is between 90° and 180° give a negative tangent, so they never pass this test.
            Dim ctg1 As Double = Math.Tan(GeometryHelpers.ToRadians(ourcot))
            For Each TheSupportWallElement As SoilReinforcement.Support In section.Supports2
                If Types.Contains(TheSupportWallElement.Type) Then
                    If Math.Tan(Math.Abs(GeometryHelpers.ToRadians(TheSupportWallElement.Angle))) > ctg1 Then
                        ' The signed angle is kept, so a support at -70° is reported as -70, not
                        ' 70.
                        xonia = TheSupportWallElement.Angle
                        wf = True
                        Exit For
                    End If
                End If
            Next TheSupportWallElement
            If wf Then
                Warnings_SupportWallAxialIncline(section, sectionIndex, warnings, standardWarnings, section.ProjectInfo, xonia)
            End If
        Catch ex As Exception
            ' An exception here, for example from reading Supports2 or the resources, leaves
            ' without adding any warning.
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Adds one warning copied from the standard warning at index BinaryResources.GetInt(461). It
    ''' passes -1 for wall, stage and item index, so the warning is not tied to any particular wall,
    ''' stage or element. The same phrase is appended to both Description and Subject. Value becomes
    ''' the angle rounded to three places plus a degree sign, for example -70.12345 gives
    ''' "-70.123°". projectInfo is accepted but not read.
    ''' </summary>
    Sub Warnings_SupportWallAxialIncline(ByRef section As SummaryTableBuilder.DesignSection, ByRef sectionIndex As Integer, ByRef warnings As List(Of WarningItem), ByRef standardWarnings As List(Of WarningItem), ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef angle As Double)
        Try
            Dim Warning_Id As Integer = BinaryResources.GetInt(461)
            Dim stitle As String = Nothing
            stitle = Messages.Message.MessagesEnglish.GetPhraseEnglish(PhraseEnum.ph5516) '"Warnings of Support Wall Axial Stress "
            Call standardWarnings(Warning_Id).AddFromStandardWarning(warnings, standardWarnings(Warning_Id), sectionIndex, -1, -1, -1, stitle, Math.Round(angle, 3) & "°", stitle)
        Catch ex As Exception
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Runs only while the analysis check is enabled and UnitConversions.AnalysisWarningCount is
    ''' above zero. It sets StageCount to 2 on every section flagged IsCalculated and clears
    ''' project.AllSectionsReset. If an FE model with an IsCalculated array exists, it passes that
    ''' array and 0.0 to GeometryHelpers.ArraySetVal.
    ''' </summary>
    Public Sub CheckZalreRelStabilityChecks502(ByRef project As CountryLookup.ProjectModel)
        If UnitConversions.AnalysisCheckEnabled AndAlso UnitConversions.AnalysisWarningCount > 0 Then
            Dim ds As Integer
            Dim df As SummaryTableBuilder.DesignSection()
            df = project.DesignSections
            For ds = 0 To df.Length - 1
                Dim w As SummaryTableBuilder.DesignSection
                w = df(ds)
                If w.IsCalculated Then w.StageCount = 2
            Next ds
            project.AllSectionsReset = False
            ' "Is Nothing = False" is the same test as IsNot Nothing. Both nested checks are
            ' needed, because FeModel and its IsCalculated array may each be missing.
            If project.FeModel Is Nothing = False Then
                If project.FeModel.IsCalculated Is Nothing = False Then GeometryHelpers.ArraySetVal(project.FeModel.IsCalculated, 0.0)
            End If
        End If
    End Sub

    Partial Public Class WarningItem
        ''' <summary>
        ''' The identifier that FollowAction switches on to choose a corrective action. It stays -1
        ''' until it is loaded or copied from a standard warning.
        ''' </summary>
        Public BaseID As Integer = -1
        Public [Type] As Integer = -1
        Public Name As String = ""
        Public Subject As String = ""
        Public SubjectType As Double = 0.0
        Public AnalysisType As Integer = 0
        Public Description As String = ""
        Public Recommend As String = ""
        Public ActionDirection As Double = 0.0
        ''' <summary>
        ''' The 1-based unit system in which ValueRec is written. ModifyUnit converts only when it
        ''' is 1 or more and differs from the target system.
        ''' </summary>
        Public MyU As Integer = 0
        ''' <summary>
        ''' A numeric limit or recommended value held as text. ModifyUnit rescales it,
        ''' CompareToValue parses it as the threshold, and FollowAction parses it with CDbl or CInt
        ''' and writes it into the model.
        ''' </summary>
        Public ValueRec As String = ""
        Public UnitType As String = ""
        ''' <summary>
        ''' Chooses which comparison CompareToValue applies between a measured value and the limit.
        ''' </summary>
        Public Comparison As String = ""
        Public ActionLauches As String = ""
        ''' <summary>
        ''' DSindex selects the design section and WLindex the wall. Warnings that apply to the
        ''' whole section carry -1 in WLindex.
        ''' </summary>
        Public DSindex As Integer = 0
        Public WLindex As Integer = 0
        ''' <summary>
        ''' The index of the element the warning is about. Depending on BaseID, FollowAction uses it
        ''' for a soil layer, tieback or support, and Warnings_WaleBeams stores a beam index in it.
        ''' </summary>
        Public Index As Integer
        Public StageNo As Integer = 0
        ''' <summary>
        ''' The measured value as display text, as opposed to ValueRec, which holds the limit.
        ''' </summary>
        Public Value As String = ""
        Public Critical As Boolean = False
        Public Vital As Boolean
        ''' <summary>
        ''' Set by FollowAction once a value-writing action has been applied. AddFromStandardWarning
        ''' does not copy it, so new warnings start unresolved.
        ''' </summary>
        Public IsResolved As Boolean = False

        ''' <summary>
        ''' Rebuilds the warning list from a text file under the project folder. The suffix added to
        ''' the path depends on whether fileKind is 1. The first line is skipped, every later line
        ''' becomes one WarningItem, and all items are then converted to unitSystem. warnings is
        ''' replaced even if reading fails, so on error the caller gets an empty or partly filled
        ''' list. The file number comes from BinaryResources.GetInt(415).
        ''' </summary>
        Public Shared Sub LoadWarnings(ByRef fileKind As Integer, ByRef warnings As List(Of WarningItem), ByRef unitSystem As Integer, ByRef conversions As UnitConversions.UnitConversion())
            Dim path As String = UnitConversions.ProjectFolder & ""
            warnings = New List(Of WarningItem)
            If fileKind = 1 Then
                path &= ""
            Else
                path &= ""
            End If
            Dim i As Integer
            Dim lineCount As Integer
            Dim fileNumber As Integer = BinaryResources.GetInt(415)
            Dim lines() As String
            Try
                Try
                    ' Closes the same file number first, in case an earlier call left it open. The
                    ' error raised when it is not open is ignored.
                    FileClose(fileNumber)
                Catch ex As Exception
                End Try
                FileOpen(fileNumber, path, OpenMode.Input)
                ' lineCount holds the last array index, so an empty file leaves it at -1 and no
                ' items are created.
                lineCount = -1
                Do While Not EOF(fileNumber)
                    lineCount = lineCount + 1
                    ReDim Preserve lines(lineCount)
                    lines(lineCount) = LineInput(fileNumber) & ""
                Loop
                ' Parsing starts at index 1, so lines(0) is never turned into a warning. For
                ' example, a four-line file gives lineCount 3 and three warnings.
                For i = 1 To lineCount
                    Dim item As New WarningItem
                    item.GetWarningFromLine(lines(i), item)
                    warnings.Add(item)
                Next i
                ' Unit conversion runs only when every line has been read and added without an
                ' exception.
                MofifyUnitsForAll(warnings, unitSystem, conversions)
            Catch ex As Exception
            End Try
            ' This second close runs on both the success and the failure path, so the file number
            ' is released either way.
            Try
                FileClose(fileNumber)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Cuts a line into thirteen fields, in this order: BaseID, Subject, SubjectType,
        ''' AnalysisType, Description, Recommend, ActionDirection, MyU, ValueRec, UnitType,
        ''' Comparison, ActionLauches and Vital. Each field ends at the next occurrence of
        ''' separator, and start then moves past the field plus one character. If any Substring or
        ''' conversion fails, parsing stops silently. Fields already set keep their values, and
        ''' later fields keep their defaults. The results go into the item argument.
        ''' </summary>
        Private Sub GetWarningFromLine(ByRef line As String, ByRef item As WarningItem)
            Dim start As Integer
            Dim pos As Integer
            Dim part As String
            Dim separator As String = ""
            Try
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.BaseID = CInt(part)
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.Subject = part
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.SubjectType = CDbl(part)
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.AnalysisType = CInt(part)
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.Description = part
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.Recommend = part
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.ActionDirection = CDbl(part)
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.MyU = CInt(part)
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                Dim decimalText As String = ""
                ' part is handed to Smart_DecimalStringReplace before being stored, and whatever
                ' that call leaves in part becomes ValueRec.
                UnitConversions.Smart_DecimalStringReplace(part, decimalText)
                item.ValueRec = part
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.UnitType = part
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.Comparison = part
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                item.ActionLauches = part
                start = start + part.Length + 1
                pos = line.IndexOf(separator, start)
                part = line.Substring(start, pos - start)
                ' CBool accepts "True"/"False" text or numeric text, where any nonzero number
                ' gives True.
                item.Vital = CBool(part)
                start = start + part.Length + 1
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Rescales ValueRec from system MyU to unitSystem. It multiplies by the ratio of the two
        ''' systems' factors for the quantity named in UnitType, then rounds to that quantity's
        ''' digit count. Both system numbers are 1-based, but conversions is indexed from 0, hence
        ''' the -1. For example, with a source Dx of 1 and a target Dx of 0.5, the factor is 2, so
        ''' "3.5" becomes "7".
        ''' </summary>
        Public Sub ModifyUnit(ByRef item As WarningItem, ByRef unitSystem As Integer, ByRef conversions As UnitConversions.UnitConversion())
            Dim factor As Double
            Dim digits As Integer
            If item.MyU >= 1 AndAlso item.MyU <> unitSystem Then
                Dim value As Double
                ' UnitType is upper-cased, so the match ignores case. If no Case matches, factor
                ' and digits keep their zero defaults and ValueRec becomes "0".
                Select Case item.UnitType.ToUpper()
                    Case ""
                        factor = conversions(item.MyU - 1).Dx / conversions(unitSystem - 1).Dx
                        digits = conversions(unitSystem - 1).j
                    Case ""
                        factor = conversions(item.MyU - 1).SectionModulus / conversions(unitSystem - 1).SectionModulus
                        digits = conversions(unitSystem - 1).o
                    Case ""
                        factor = conversions(item.MyU - 1).Gravity / conversions(unitSystem - 1).Gravity
                        digits = conversions(unitSystem - 1).i
                    Case ""
                        factor = conversions(item.MyU - 1).L / conversions(unitSystem - 1).L
                        ' Values in this branch are always rounded to one decimal place, unlike
                        ' the other branches, which take their digits from the target system.
                        digits = 1
                End Select
                ' Non-numeric ValueRec throws at this point. ModifyUnit has no handler, so the
                ' exception reaches MofifyUnitsForAll.
                item.ValueRec = CStr(CDbl(item.ValueRec) * factor)
                value = CDbl(item.ValueRec)
                item.ValueRec = CStr(Math.Round(value, digits))
            End If
        End Sub

        ''' <summary>
        ''' Converts each warning in list order. The first exception stops all later conversions,
        ''' while earlier items stay converted.
        ''' </summary>
        Public Shared Sub MofifyUnitsForAll(ByRef warnings As List(Of WarningItem), ByRef unitSystem As Integer, ByRef conversions As UnitConversions.UnitConversion())
            Try
                Dim i As Integer
                For i = 0 To warnings.Count - 1
                    warnings(i).ModifyUnit(warnings(i), unitSystem, conversions)
                Next i
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Returns True when value stands in the relation named by Comparison to the number in
        ''' ValueRec. It returns False when Comparison matches no Case or when ValueRec cannot be
        ''' parsed, since the CDbl error is caught. The equality branch compares Doubles exactly.
        ''' </summary>
        Public Function CompareToValue(ByRef item As WarningItem, ByRef value As Double) As Boolean
            Dim result As Boolean = False
            Try
                Select Case item.Comparison
                    Case ""
                        If value < CDbl(item.ValueRec) Then
                            result = True
                        End If
                    Case ""
                        If value = CDbl(item.ValueRec) Then
                            result = True
                        End If
                    Case ""
                        If value > CDbl(item.ValueRec) Then
                            result = True
                        End If
                End Select
            Catch ex As Exception
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Works like the two-argument overload, but an enabled factorOption supplies the limit in
        ''' place of ValueRec. For example, with factorOption enabled at 1.3 and a less-than
        ''' comparison, value 1.2 gives True whatever ValueRec holds. When the option is off,
        ''' non-numeric ValueRec gives False without raising an error.
        ''' </summary>
        Public Function CompareToValue(ByRef item As WarningItem, ByRef value As Double, ByRef factorOption As SoilCodeDefaults.FsOption) As Boolean
            Dim result As Boolean = False
            Try
                Dim limit As Double
                If factorOption.Enabled Then
                    limit = factorOption.Value
                Else
                    If Not IsNumeric(item.ValueRec) Then
                        Return result
                    End If
                    limit = CDbl(item.ValueRec)
                End If
                Select Case item.Comparison
                    Case ""
                        If value < limit Then
                            result = True
                        End If
                    Case ""
                        If value = limit Then
                            result = True
                        End If
                    Case ""
                        If value > limit Then
                            result = True
                        End If
                End Select
            Catch ex As Exception
            End Try
            Return result
        End Function

        ''' <summary>
        ''' Appends a new WarningItem that copies the template's fields. Description and Subject get
        ''' the two suffixes joined directly with no separator, and the new item also records where
        ''' it applies (section, wall, stage, element) and the measured value text. Callers rely on
        ''' the new item being the last element and then adjust it there.
        ''' </summary>
        Public Sub AddFromStandardWarning(ByRef warnings As List(Of WarningItem), ByRef standard As WarningItem, ByRef dsIndex As Integer, ByRef wlIndex As Integer, ByRef stageNo As Integer, ByRef itemIndex As Integer, ByRef descriptionSuffix As String, ByRef value As String, ByRef subjectSuffix As String)
            Dim last As Integer = -1
            If warnings IsNot Nothing Then
                last = warnings.Count - 1
            End If
            ' last ends up as the old Count, which is the index the following Add gives to the new
            ' item.
            last = last + 1
            warnings.Add(New WarningItem)
            warnings(last).Description = standard.Description.ToString()
            warnings(last).AnalysisType = standard.AnalysisType
            warnings(last).ActionLauches = standard.ActionLauches
            warnings(last).ActionDirection = standard.ActionDirection
            warnings(last).BaseID = standard.BaseID
            warnings(last).Comparison = standard.Comparison
            warnings(last).Critical = standard.Critical
            warnings(last).Description = standard.Description & descriptionSuffix
            warnings(last).MyU = standard.MyU
            warnings(last).Name = standard.Name
            warnings(last).Recommend = standard.Recommend
            warnings(last).UnitType = standard.UnitType
            warnings(last).Subject = standard.Subject & subjectSuffix
            warnings(last).SubjectType = standard.SubjectType
            warnings(last).Type = standard.Type
            warnings(last).DSindex = dsIndex
            warnings(last).WLindex = wlIndex
            warnings(last).StageNo = stageNo
            warnings(last).Index = itemIndex
            ' The limit text is copied as is. For templates loaded through LoadWarnings, it is
            ' already in the target unit system.
            warnings(last).ValueRec = standard.ValueRec
            warnings(last).Value = value
            warnings(last).Vital = standard.Vital
        End Sub

        ''' <summary>
        ''' Same copy as the other overload, but an enabled factorOption replaces the copied
        ''' ValueRec with its own value as text, for example 1.5 becomes "1.5". This matches the
        ''' limit that the CompareToValue overload with factorOption tests against.
        ''' </summary>
        Public Sub AddFromStandardWarning(ByRef warnings As List(Of WarningItem), ByRef standard As WarningItem, ByRef dsIndex As Integer, ByRef wlIndex As Integer, ByRef stageNo As Integer, ByRef itemIndex As Integer, ByRef descriptionSuffix As String, ByRef value As String, ByRef subjectSuffix As String, ByRef factorOption As SoilCodeDefaults.FsOption)
            Dim last As Integer = -1
            warnings.Add(New WarningItem)
            ' Here the index is taken after the Add, so it always points at the item just
            ' appended.
            last = warnings.Count - 1
            warnings(last).Description = standard.Description.ToString()
            warnings(last).AnalysisType = standard.AnalysisType
            warnings(last).ActionLauches = standard.ActionLauches
            warnings(last).ActionDirection = standard.ActionDirection
            warnings(last).BaseID = standard.BaseID
            warnings(last).Comparison = standard.Comparison
            warnings(last).Critical = standard.Critical
            warnings(last).Description = standard.Description & descriptionSuffix
            warnings(last).MyU = standard.MyU
            warnings(last).Name = standard.Name
            warnings(last).Recommend = standard.Recommend
            warnings(last).UnitType = standard.UnitType
            warnings(last).Subject = standard.Subject & subjectSuffix
            warnings(last).SubjectType = standard.SubjectType
            warnings(last).Type = standard.Type
            warnings(last).DSindex = dsIndex
            warnings(last).WLindex = wlIndex
            warnings(last).StageNo = stageNo
            warnings(last).Index = itemIndex
            warnings(last).ValueRec = standard.ValueRec
            If factorOption.Enabled Then
                warnings(last).ValueRec = CStr(factorOption.Value)
            End If
            warnings(last).Value = value
            warnings(last).Vital = standard.Vital
        End Sub
    End Class

End Module
