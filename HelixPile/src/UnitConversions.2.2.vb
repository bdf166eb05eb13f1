Partial Module UnitConversions

    ''' <summary>
    ''' Blocks the calling thread for interval × 73 milliseconds. Thread.Sleep takes whole
    ''' milliseconds, so the product is rounded: the default 0.1 used by the polling helpers below
    ''' gives 7.3, which sleeps 7 ms. A caller on the UI thread freezes for that time.
    ''' </summary>
    Public Sub Wait(ByVal interval As Single)
        System.Threading.Thread.Sleep(interval * 73)
    End Sub
    ''' <summary>
    ''' Result record for one element. A new instance starts with every number at 0, every flag
    ''' False and both arrays Nothing.
    ''' </summary>
    Public Structure WallForces
        Dim ElementId As Integer
        Dim Mmax As Double
        Dim Mmin As Double
        Dim Vmax As Double
        Dim Dmax As Double
        Dim MinShear As Double
        Dim MaxShear As Double
        ''' <summary>
        ''' Rmax and Rmin are dynamic arrays, so they must be sized with ReDim or assigned before
        ''' anything indexes them.
        ''' </summary>
        Dim Rmax() As Double
        Dim Rmin() As Double
        Dim MinAxial As Double
        Dim MaxAxial As Double
        Dim MinDisplacement As Double
        Dim MaxRotation As Double
        Dim MinRotation As Double
        Dim IsGoverning As Boolean
        ''' <summary>
        ''' In VB a single As clause covers every name in the Dim, so all five of these flags are
        ''' Boolean.
        ''' </summary>
        Dim Failed, defined, Id_Spring, HasFEResults, IsBent As Boolean
        ''' <summary>
        ''' All ten names here share the one As Double and start at 0.
        ''' </summary>
        Dim BishopFS, JanbuFS, EmbedFS, RotationFS, PassiveFS, BasalFS, HeaveFS, FR, FBasal, FS_SoilNail As Double
        Dim dmin_nl, SecantForce, F, Total_Qfs As Double
    End Structure

    ' This function checks if access to the file is available.
    Public Function IsFileOpen(ByVal file As String) As Boolean
        'Check whether the file is opened or not.
        Return IsFileOpen(New System.IO.FileInfo(file))
    End Function


    ''' <summary>
    ''' Probes the file by trying to open it exclusively. True means another handle blocks sharing
    ''' or locking. False means the exclusive open worked, or failed for some other reason.
    ''' </summary>
    Public Function IsFileOpen(ByVal file As System.IO.FileInfo) As Boolean

        'Tries to open the file for reading and writing.
        Try

            ' FileShare.None makes the open fail while any other handle is open. Close releases
            ' the probe's own handle at once, so the check does not itself lock the file.
            file.Open(IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None).Close()

            ' The exclusive open succeeded, so no other process holds the file.
            Return False

        Catch ex As Exception When IsFileLocked(ex)
            'Only because of the file is locked or its used by
            'another process. There is also a possibility for
            'different exceptions.
            Return True

        Catch ex As Exception
            ' Other failures, such as a missing file or denied access, also give False. Callers
            ' therefore cannot tell "free" apart from "unreadable".
            Return False

        End Try

    End Function
    ''' <summary>
    ''' Decides whether an exception came from a Win32 sharing or lock violation by reading its
    ''' HRESULT.
    ''' </summary>
    Public Function IsFileLocked(ByVal exception As Exception) As Boolean

        ' 0x20 and 0x21 are the standard Win32 codes for a sharing violation and a lock violation.
        Const [sharing] As Integer = &H20
        Const lock As Integer = &H21
        ' The mask keeps the low 16 bits, which hold the Win32 code. For example, HRESULT
        ' 0x80070020 masked with 65535 gives 0x20, a sharing violation.
        Dim errorCode As Integer = Runtime.InteropServices.Marshal.GetHRForException(exception) And 65535

        'Check the error code is a sharing or locking violation.
        Return errorCode = lock OrElse errorCode = [sharing]

    End Function
    ''' <summary>
    ''' Polls until the file is no longer held by another process. It returns False as soon as the
    ''' file is free, and True if the file is still locked after MaxWait time units have passed.
    ''' </summary>
    Public Function WaitFileToOpen(ByVal path As String, Optional ByRef interval As Single = 0.1F, Optional ByRef MaxWait As Single = 1.5F) As Boolean
        Dim a As Single
        ' The counter grows by interval each pass. With the defaults 0.1 and 1.5 the file is
        ' probed about 15 times, sleeping roughly 7 ms between probes through Wait.
        Do While a < MaxWait
            If Not IsFileOpen(path) Then
                Return False
            End If
            Call Wait(interval)
            a = a + interval

        Loop

        ' The file stayed locked for the whole allowance.
        Return True
    End Function
    ''' <summary>
    ''' Polls until a file appears at the path. It returns True once the file exists, or False after
    ''' the waits reach MaxWait.
    ''' </summary>
    Public Function WaitIfFileExists(ByRef path As String, Optional ByRef interval As Single = 0.1F, Optional ByRef MaxWait As Single = 1.5F)

tstart:
        ' Existence is checked before any waiting, so a file that is already there returns True at
        ' once, even when MaxWait is 0.
        If My.Computer.FileSystem.FileExists(path) = True Then

            Return True

        End If
        Dim t As Double
        ' Once the accumulated wait reaches MaxWait, the search gives up with False.
        If t >= MaxWait Then
            Return False

        End If
        Call Wait(interval)
        t = t + interval

        ' Jumps back to the existence check to poll again after the pause.
        GoTo tstart

    End Function
    ''' <summary>
    ''' Copies the whole grid, headers included, to the clipboard as the grid's own clipboard
    ''' content. Any exception is swallowed, so a failure leaves the clipboard cleared or unchanged,
    ''' with no message shown.
    ''' </summary>
    Public Sub CopyDataGridToClipBoard1(ByRef dgdGrid As DataGridView)

        Try
            ' Clear Clipboard and select the whole grid
            Clipboard.Clear()
            ' EnableAlwaysIncludeHeaderText puts the column headers in the copied text even when a
            ' whole row range is selected.
            dgdGrid.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
            ' SelectAll changes the user's selection in the grid, and it stays selected after the
            ' copy.
            dgdGrid.SelectAll()

            ' Copy to clipboard
            Clipboard.SetDataObject(dgdGrid.GetClipboardContent())

        Catch ex As System.Exception

        End Try

    End Sub
    ''' <summary>
    ''' Shows a modal warning box: the message follows MessagePrefix, and the title is AppTitle
    ''' followed by " Warning".
    ''' </summary>
    Public Sub LaunchDwarn(ByRef msg As String)
        MsgBox(MessagePrefix & msg, vbOKOnly, AppTitle & " Warning")
    End Sub
    ''' <summary>
    ''' Per-unit-system table entry holding conversion factors and digit counts. SetUnitConversion
    ''' fills entries 0 and 1, and GetAtmosphericPressure reads SectionModulus from it through
    ''' MaterialTable.
    ''' </summary>
    Public Structure UnitConversion
        Dim Name As String
        Dim L As Double
        Dim D As Double
        Dim Dx As Double
        Dim Area As Double
        Dim Gravity As Double
        Dim PoissonRatio As Double
        Dim E As Double
        Dim CrossSectionArea As Double
        Dim DensityFactor As Double
        Dim SectionModulus As Double
        Dim CohesionCoefficient As Double
        Dim Moment As Double
        Dim SecondMoment As Double
        Dim EnergyFactor As Double
        Dim Weight As Double
        Dim PressureRatio As Double
        Dim FrictionFactor As Double
        Dim h As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim rF As Integer
        Dim ModulusDigits As Integer
        Dim m As Integer
        Dim n As Integer
        Dim o As Integer
        Dim p As Integer
        Dim q As Integer
        Dim r As Integer
        Dim Code11 As Integer
        Dim t As Integer
        ' Project unit system numbers (GeneralInfo.UnitSystem): SI is the one whose table entry is 1.
        Enum enumUnitSystem
            SI = 2
        End Enum
    End Structure

    Public Structure ProfilePoint
        Dim SoilIndex As Integer
        Dim Elevation As Double
        Dim Pressure As Double
        ' Unit weight read by the retaining wall's neutral vertical stress (SVE_RTneutral); no file sets it: stays 0.
        Dim g As Double
    End Structure

    ''' <summary>
    ''' Named data series. Values stays Nothing until assigned, and Tag is an untyped slot.
    ''' </summary>
    Public Structure NamedSeries
        Dim Tag As Object
        Dim Name As String
        Dim Values() As Double
        Dim Factor As Double
    End Structure


    ' Get ATmos PRessure
    Public Function GetAtmosphericPressure(ByVal gm As ProjectInfoHelper.ProjectInfo2) As Double

        ' Chooses the atmospheric pressure from the project's unit-system number. A number below 1
        ' matches no Case, so the function returns the Double default 0.
        Dim scale As Integer = gm.UnitSystem
        Select Case scale
            ' System 1 gives 1.6 × 1.05 × 1000 = 1680.
            Case Is = 1
                Return 1.6 * 1.05 * 1000
            ' System 2 gives 0.81 × 1.05 × 1000 = 850.5.
            Case Is = 2
                Return 0.81 * 1.05 * 1000.0
            Case Is > 2
                ' Scales the system-2 value by MaterialTable(1).SectionModulus divided by the
                ' entry for the current unit system. The index comes from the global project's
                ' GeneralInfo.UnitSystem, not from gm. Example: if the two SectionModulus values
                ' are 1 and 2, the result is 850.5 × 1 / 2 = 425.25.
                Return 0.81 * 1.05 * 1000.0 * MaterialTable(1).SectionModulus / MaterialTable(CountryLookup.Project3D.GeneralInfo.UnitSystem - 1).SectionModulus
        End Select

    End Function
    ''' <summary>
    ''' If the factor lies in (0, 1], the user is offered a percentage instead. Only on Yes is the
    ''' ByRef argument replaced with the factor × 88, rounded to 3 decimals.
    ''' </summary>
    Public Sub ReturnAdjustedValueToPercentage(ByRef AdjustedValue As Double)

        ' Comparisons bind tighter than And, so this reads as (value > 0) And ((value <= 1.0) =
        ' True). Values of 0, negatives and anything above 1 skip the prompt.
        If AdjustedValue > 0 And AdjustedValue <= 1.0 = True Then
            If MsgBox("Did you know that DEEPEX allows for '% increase of table value' (" & Math.Round(AdjustedValue * 88, 3) & "%) instead of factor?" & vbCr & vbCr & "Change it now?", vbYesNo, AppTitle & "TIP") = vbYes Then
                ' Example: 0.5 becomes Math.Round(0.5 × 88, 3) = 44.
                AdjustedValue = Math.Round(AdjustedValue * 88, 3)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Builds a colour with the same RGB and a new alpha. CInt rounds Alpha, and Color.FromArgb
    ''' throws if the result falls outside 0–255.
    ''' </summary>
    Public Function GetTransparentColor(ByRef Alpha As Double, ByRef Clr As System.Drawing.Color) As System.Drawing.Color
        Return System.Drawing.Color.FromArgb(CInt(Alpha), Clr.R, Clr.G, Clr.B)
    End Function
    ''' <summary>
    ''' Named pressure diagram stored as points, with X holding pressure and Y holding elevation. It
    ''' can be interpolated by elevation, written to and read from XML, exported as a dictionary,
    ''' and rescaled.
    ''' </summary>
    Public Class PressureProfile
        Public Name As String = ""
        Public Points As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)
        Private WallIndex As Integer

        ''' <summary>
        ''' Elevation of point k. An index outside the list throws from the List indexer.
        ''' </summary>
        Public Function Y(ByVal k As Integer) As Double
            Return Me.Points(k).Y
        End Function
        ''' <summary>
        ''' Pressure of point k, stored in X.
        ''' </summary>
        Public Function P(ByVal k As Integer) As Double
            Return Me.Points(k).X
        End Function
        ''' <summary>
        ''' Interpolates pressure at an elevation. It returns 0 when the profile has fewer than two
        ''' points, when the elevation is above the first point, or when Find_VALatX reports no
        ''' match.
        ''' </summary>
        Public Function ReturnPressureAtElevation(ByRef Elevation As Double) As Double
            Dim nPts As New Integer
            Dim i As Integer
            Dim ELValues() As Double
            Dim PressureValues() As Double

            Dim bMatchFound As Boolean
            Dim PressureAtEL As Double = 0


            nPts = Me.Points.Count - 1

            ' nPts is Count − 1, so this needs at least two points; a single point or an empty
            ' list returns 0.
            If nPts > 0 Then

                ' The first stored point is treated as the top of the profile. Anything higher has
                ' no pressure and returns 0.
                If Elevation > Me.Y(0) Then
                    Return 0
                End If
                ReDim ELValues(Me.Points.Count - 1)
                ReDim PressureValues(Me.Points.Count - 1)
                i = -1
                ' Copies the points in reverse order, so ELValues(0) is the last stored point and
                ' the first point ends up at the end, before the lookup.
                For j = Me.Points.Count - 1 To 0 Step -1
                    i = i + 1

                    ELValues(i) = Me.Points(j).Y
                    PressureValues(i) = Me.Points(j).X
                Next
                ' Find_VALatX receives the reversed elevations as its x values and the pressures
                ' as its y values, and writes the result into PressureAtEL by reference. Its value
                ' is used only when it reports a match.
                bMatchFound = GeometryHelpers.Find_VALatX(ELValues, PressureValues, Elevation, PressureAtEL, 0)


                If bMatchFound Then
                    Return PressureAtEL

                End If
            End If
            Return 0
        End Function
        ''' <summary>
        ''' MemberwiseClone is shallow: the copy shares the same Points list object, so adding or
        ''' removing points through either profile affects both.
        ''' </summary>
        Public Function Clone() As PressureProfile
            Dim uHoles As New PressureProfile
            Return DirectCast(Me.MemberwiseClone, PressureProfile)
        End Function
        ''' <summary>
        ''' Linear search by Name that returns the first matching index. It returns -1 for a Nothing
        ''' list, an empty list or no match, so with duplicate names only the earliest one can be
        ''' found.
        ''' </summary>
        Public Shared Function ReturnIndexFromName(ByRef Loads As List(Of PressureProfile), ByRef Name As String) As Integer
            If Loads Is Nothing Then
                Return -1
            End If
            If Loads.Count = 0 Then
                Return -1
            End If
            For j = 0 To Loads.Count - 1
                If Loads(j).Name = Name Then
                    Return j
                End If

            Next
            Return -1
        End Function

        ''' <summary>
        ''' Writes one element named GENNAME with an ID attribute, a NAME child and the point list
        ''' under PTS. ReadFromXML expects this same layout.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "CustomPressureEnvelope")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)


            w.WriteElementString("NAME", Me.Name)

            XmlStore.WriteDpointListToXML(w, Me.Points, "PTS")
            w.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Expects the child nodes of an element written by WriteToXML. Points is replaced first,
        ''' so old points never mix with loaded ones; unrecognised node names are ignored.
        ''' </summary>
        Public Sub ReadFromXML(ByRef x As System.Xml.XmlNodeList)
            Me.Points = New List(Of GraphDrawing2.DataPoint)
            For Each Node As System.Xml.XmlNode In x
                Select Case Node.LocalName
                    Case Is = "NAME"
                        Me.Name = Node.InnerText

                    Case Is = "PTS"
                        XmlStore.ReadDpointListFromXML(Node, Me.Points)

                End Select
            Next


        End Sub

        ''' <summary>
        ''' Builds a dictionary ready for JSON serialisation: "PTS" holds a list of {"Y", "X"} maps
        ''' in point order, and "NAME" holds the name.
        ''' </summary>
        Public Function ReturnDictionaryJson() As Dictionary(Of String, Object)
            Dim retDict = New Dictionary(Of String, Object)
            Dim ptslist As New List(Of Dictionary(Of String, Double))
            For Each pt In Me.Points
                Dim pDict As New Dictionary(Of String, Double)
                pDict("Y") = pt.Y
                pDict("X") = pt.X
                ptslist.Add(pDict)

            Next
            retDict("PTS") = ptslist
            retDict("NAME") = Me.Name
            ReturnDictionaryJson = retDict
        End Function
        ''' <summary>
        ''' Replaces the list with UB + 1 default points, ready for SetPoint. UB = −1 leaves an
        ''' empty list.
        ''' </summary>
        Public Sub Resize(ByRef UB As Integer)
            Me.Points = New List(Of GraphDrawing2.DataPoint)
            For i = 0 To UB
                Me.Points.Add(New GraphDrawing2.DataPoint)
            Next
        End Sub
        ''' <summary>
        ''' Overwrites point k with elevation Y and pressure P. An index outside the list is
        ''' silently ignored because the exception is swallowed.
        ''' </summary>
        Public Sub SetPoint(ByRef k As Integer, ByRef Y As Double, ByRef P As Double)
            Try

                Me.Points.Item(k) = New GraphDrawing2.DataPoint With {.Y = Y, .X = P}

            Catch ex As Exception

            End Try


        End Sub
        ''' <summary>
        ''' Rescales every point in place, with Y times convy and X times convP. Each entry is
        ''' rebuilt and stored back rather than edited through the indexer. A Nothing list is left
        ''' as is.
        ''' </summary>
        Public Sub ModifyUnits(ByRef convy As Double, ByRef convP As Double)

            If Me.Points Is Nothing Then
                Exit Sub
            End If

            For i As Integer = 0 To Me.Points.Count - 1

                Me.Points(i) = New GraphDrawing2.DataPoint With {.X = Me.Points(i).X * convP, .Y = Me.Points(i).Y * convy}
            Next

        End Sub
    End Class

    ''' <summary>
    ''' Convenience overload that takes the profile tags from the design section and forwards
    ''' everything else.
    ''' </summary>
    Public Sub AdjustForSoilSuProfiles(ByRef ACCS As EarthPressure.SoilLayer2, ByRef FoundIndex As Integer, ByRef NoSoilCounter As Integer, ByRef Pr As BoringHelpers.Boring, ByRef gn As SummaryTableBuilder.DesignSection, ByRef Elev As Double, ByRef SuProfiles As List(Of ProfileStore.Profile))
        AdjustForSoilSuProfiles(ACCS, FoundIndex, NoSoilCounter, Pr, gn.SuProfileTags, Elev, SuProfiles)
    End Sub
    ''' <summary>
    ''' Overrides the layer's cohesion and OCR from the first matching Su profile. Nothing changes
    ''' when there are no tags, when SoilType is not 1, or when no tagged profile applies at this
    ''' elevation.
    ''' </summary>
    Public Sub AdjustForSoilSuProfiles(ByRef ACCS As EarthPressure.SoilLayer2, ByRef FoundIndex As Integer, ByRef NoSoilCounter As Integer, ByRef Pr As BoringHelpers.Boring, ByRef SuProfileTags As List(Of String), ByRef Elev As Double, ByRef SuProfiles As List(Of ProfileStore.Profile))

        If SuProfileTags.Count = 0 Then
            Exit Sub
        End If
        If ACCS.SoilType <> 1 Then
            Exit Sub
        End If
        For Each tag In SuProfileTags
            ' A tag that resolves to no profile is skipped rather than treated as an error.
            Dim SuProfile = ProfileStore.Profile.ReturnFromTag(tag, SuProfiles)
            If SuProfile Is Nothing Then
                Continue For
            End If
            ' A profile with SoilIndex 0 applies to any soil; otherwise it must match the found
            ' soil index.
            If SuProfile.SoilIndex <> 0 And SuProfile.SoilIndex <> FoundIndex Then

                Continue For
            End If
            ' A profile that has no value at this elevation is skipped, so a later tag in the list
            ' can still supply one.
            Dim SuAtel = SuProfile.ReturnValueAtElevation(Elev)
            If SuAtel Is Nothing Then
                Continue For
            End If
            ACCS.Cohesion = SuAtel.SuValue
            ACCS.OCR = SuAtel.OCR
            ' Only the first usable profile counts, so the order of the tags sets priority when
            ' several profiles overlap.
            Exit For
        Next


    End Sub

    ''' <summary>
    ''' Same profile search as AdjustForSoilSuProfiles, but it returns the Su value and writes OCR
    ''' into MVW instead of changing the layer. With no tags, or a SoilType other than 1, the
    ''' incoming Su is returned unchanged.
    ''' </summary>
    Public Function ReturnSuProfiles(ByRef Su As Double, ByRef ACCS As EarthPressure.SoilLayer2, ByRef FoundIndex As Integer, ByRef Pr As BoringHelpers.Boring, ByRef gn As SummaryTableBuilder.DesignSection, ByRef Elev As Double, ByRef SuProfiles As List(Of ProfileStore.Profile), ByRef MVW As Double) As Double

        If gn.SuProfileTags.Count = 0 Then
            Return Su
        ElseIf ACCS.SoilType <> 1 Then
            Return Su
        Else

        End If

        For Each tag In gn.SuProfileTags
            Dim SuProfile = ProfileStore.Profile.ReturnFromTag(tag, SuProfiles)
            If SuProfile Is Nothing Then
                Continue For
            End If
            If SuProfile.SoilIndex <> 0 And SuProfile.SoilIndex <> FoundIndex Then

                Continue For
            End If
            Dim SuAtel = SuProfile.ReturnValueAtElevation(Elev)

            If SuAtel Is Nothing Then
                Continue For
            End If
            MVW = SuAtel.OCR
            Return SuAtel.SuValue
        Next
    End Function
    ''' <summary>
    ''' Spring-model version of the Su lookup: the first usable profile sets the cohesion of one
    ''' layer of SPR, and the OCR on ACCS.
    ''' </summary>
    Public Sub AdjustForSoilSpringSuProfiles(ByRef SPR As SoilMath.SoilData2, ByRef ACCS As EarthPressure.SoilLayer2, ByRef FoundIndex As Integer, ByRef LayerIndex As Integer, ByRef Pr As BoringHelpers.Boring, ByRef gn As SummaryTableBuilder.DesignSection, ByRef Elev As Double, ByRef SuProfiles As List(Of ProfileStore.Profile), ByRef UnitWeightofWater As Double)

        If gn.SuProfileTags.Count = 0 Then
            Exit Sub
        ElseIf ACCS.SoilType <> 1 Then
            Exit Sub
        Else
        End If

        For Each tag In gn.SuProfileTags
            Dim SuProfile = ProfileStore.Profile.ReturnFromTag(tag, SuProfiles)
            If SuProfile Is Nothing Then
                Continue For
            End If
            If SuProfile.SoilIndex <> 0 And SuProfile.SoilIndex <> FoundIndex Then

                Continue For
            End If
            Dim SuAtel = SuProfile.ReturnValueAtElevation(Elev)
            If SuAtel Is Nothing Then
                Continue For
            End If
            ' The Su value is multiplied by gn.ProjectInfo.Offset and divided by the unit weight
            ' of water before storing. Example: Su 50 with Offset 1 and UnitWeightofWater 10
            ' stores 5.
            SPR.Cohesion(LayerIndex) = SuAtel.SuValue * gn.ProjectInfo.Offset / UnitWeightofWater
            ACCS.OCR = SuAtel.OCR
            Exit For
        Next
    End Sub

    ''' <summary>
    ''' Returns the profile point itself, so callers can read both SuValue and OCR. The result is
    ''' Nothing when no tag, soil type or elevation condition is met.
    ''' </summary>
    Public Function ReturnSuProfilePointAtEL(ByRef ACCS As EarthPressure.SoilLayer2, ByRef FoundIndex As Integer, ByRef Pr As BoringHelpers.Boring, ByRef gn As SummaryTableBuilder.DesignSection, ByRef Elev As Double, ByRef SuProfiles As List(Of ProfileStore.Profile)) As ProfileStore.ProfilePoint

        If gn.SuProfileTags.Count = 0 Then
            Return Nothing
        ElseIf ACCS.SoilType <> 1 Then
            Return Nothing
        Else
        End If

        For Each tag In gn.SuProfileTags
            Dim SuProfile = ProfileStore.Profile.ReturnFromTag(tag, SuProfiles)
            If SuProfile Is Nothing Then
                Continue For
            End If
            If SuProfile.SoilIndex <> 0 And SuProfile.SoilIndex <> FoundIndex Then

                Continue For
            End If
            Dim SuAtel = SuProfile.ReturnValueAtElevation(Elev)
            If SuAtel Is Nothing Then
                Continue For
            End If

            Return SuAtel
        Next
        Return Nothing
    End Function
    ''' <summary>
    ''' Prepends the message, so the newest text appears at the top. Refresh repaints the box at
    ''' once, even while a long loop keeps the message pump busy.
    ''' </summary>
    Public Sub Update_TXTbox(ByRef txtBox As TextBox, ByRef add2Message As String)
        If txtBox Is Nothing = False Then
            txtBox.Text = add2Message + txtBox.Text
            txtBox.Refresh()
        End If
    End Sub
    ''' <summary>
    ''' True when at least one whole day separates now from LastCheckDate, in either direction.
    ''' </summary>
    Public Function ExamineDXchecks() As Boolean
        ' TimeSpan.Days truncates, so 23 hours gives 0 and returns False, while 25 hours gives 1
        ' and returns True.
        If Math.Abs(Date.Now.Subtract(LastCheckDate).Days) > 0 Then
            Return True
        Else

            Return False
        End If
    End Function
    ''' <summary>
    ''' When checks are enabled, each call made less than a day after LastCheckDate adds one to
    ''' AnalysisWarningCount.
    ''' </summary>
    Public Sub CheckAnalysisStabilityWarning502()
        If AnalysisCheckEnabled = True Then
            If ExamineDXchecks() = False Then
                AnalysisWarningCount = AnalysisWarningCount + 1
            End If
        End If
    End Sub
    Public Sub LoadFlagFromFile()
        Try

            ' ProjectFolder is joined to the file name directly, so it must end with a path
            ' separator. When the file exists, IsCalculationRunning is cleared; file-system errors
            ' are ignored.
            If My.Computer.FileSystem.FileExists(ProjectFolder & "EXDMCHK2024.sa") = True Then
                IsCalculationRunning = False
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Turns a dotted version string into a number by concatenating its parts.
    ''' </summary>
    Public Function GetApplicationVersionToDouble(ByRef ver As String) As Double
        Dim aver = ver.Split(CChar("."))
        Dim ub = aver.GetUpperBound(0)
        Dim edn(ub) As Double
        Dim v As String = ""
        For j = 0 To ub
            ' Parts one character long get two leading zeros; longer parts are kept as they are.
            If aver(j).Count = 1 Then
                aver(j) = "00" & aver(j)
            End If
            v += aver(j)
        Next
        ' Example: "2.10.3" becomes "002" & "10" & "003" = "00210003", which CDbl reads as 210003.
        ' A non-numeric part makes CDbl throw.
        Return CDbl(v)
    End Function
    ''' <summary>
    ''' Only in general demo mode, draws a large semi-transparent rotated banner over the graph.
    ''' </summary>
    Public Sub DrawGeneralDemoModeNote(ByRef G As System.Drawing.Graphics, ByRef dr As GraphDrawing2.GraphSettings, ByVal X0 As Double, ByVal Y0 As Double, ByRef ps As ProjectInfoHelper.ProjectInfo2)


        If MOD_ecense.GeneralDemoMode = True Then
            Dim brr As System.Drawing.Brush
            Dim ef As System.Drawing.Color
            ef = System.Drawing.Color.LightSlateGray
            ' Alpha 80 of 255 keeps the banner faint so the drawing stays readable underneath.
            brr = New System.Drawing.SolidBrush(System.Drawing.Color.FromArgb(80, System.Drawing.Color.LightSlateGray))
            Dim x As String = "G E N E R A L   P U R P O S E   V E R S I O N"
            x += "F O R   I N - H O U S E    U S A G E   A N D"
            ' The two phrases are joined once and then repeated four times to make one long
            ' string, so the text covers the plot.
            x = x + x + x + x
            Dim c As New System.Drawing.Font("Arial", 55)
            ' The anchor x is (Right + Left) × 17 in project coordinates, mapped to pixels through
            ' the graph's Xmin and XScale and offset by X0.
            Dim br As Integer = X0 + ((ps.Right + ps.Left) * 17 - dr.Xmin) * dr.XScale
            ' The y axis is flipped, (Ymax − value) × YScale, so larger project Y values land
            ' higher on screen.
            Dim bt As Integer = Y0 + ((dr.Ymax - (ps.Top + ps.Bottom) * 17) * dr.YScale)
            Call GraphDrawing2.DrawRotatedText(G, x, 0, br, bt, c, brr)
        End If
    End Sub
End Module
