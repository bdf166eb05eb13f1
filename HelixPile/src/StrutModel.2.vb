Option Strict Off
Option Explicit On

Partial Module StrutModel

    Partial Public Class Strut

        ''' <summary>
        ''' Καταχώρηση τιμών στοιχείων τύπου Strut από γραμμή εντολής
        ''' </summary>
        ''' <param name="sEntry0">Γραμμή τιμών Strut </param>
        ''' <param name="Del">Χαρακτήρας οριοθέτησης τιμών</param>
        Sub FromString(ByRef sEntry0 As String, ByRef Del As String, ByRef Ver As Double, ByRef UnitEnd As Integer, ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2)

            'Όνομα διατομής
            Name = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            'Κατασκευαστής
            Manufacturer = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, vbTab)
            'Γεωμετρία Διατομής
            UnitEnd = StringToStrut(sEntry0, UnitEnd, MainStrutSection, Del, Ver)

            'Ενεργοποίηση γρύλου
            UseJack = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            'Έκταση ενεργής έκτασης γρύλου
            Lhydraulics = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            'Ενεργή επιφάνεια γρύλου
            Ahydraulics = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            'Μέτρο Ελαστικότητας υγρού
            Efluid = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            'Εξωτερική διάμετρος κυλίνδρου
            Dhydraulic = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            'Μέγιστο Μήκος γρύλου
            LHydraulicUnit = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            'Αριθμός ενεργών γρύλων
            NumberOfHydraulicUnits = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
            'Μετακίνηση τερματισμού προέντασης
            Lconnect = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
            'Συμμετρία αρχικών μεταβάσεων
            TransitionsAreSymmetrical = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
            'Αριθμός μεταβάτικων διατομών στο αριστερό τμήμα
            Dim NDL As Integer = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
            ' Left transitions are stored as an upper index, not a count. The list is emptied
            ' first so that reloading an existing Strut does not append to old entries, and a
            ' stored value of -1 leaves it empty.
            LeftTransitions.Clear()
            If NDL >= 0 Then
                Dim tbt As StrutTransition
                ' The loop runs from 0 to NDL inclusive, so a stored 2 reads three transitions.
                ' Each call moves UnitEnd past the fields it consumed, so the next read continues
                ' from there.
                For i As Integer = 0 To NDL
                    TransitionFromString(sEntry0, UnitEnd, tbt, Del, Ver)
                    LeftTransitions.Add(tbt)
                Next
            End If
            'Αριθμός μεταβάτικων διατομών στο δεξί τμήμα
            Dim NDR As Integer = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
            ' The right transitions use the same upper-index convention as the left side and are
            ' read straight after the last left transition.
            RightTransitions.Clear()
            If NDR >= 0 Then
                Dim tbt As StrutTransition
                For i As Integer = 0 To NDR
                    TransitionFromString(sEntry0, UnitEnd, tbt, Del, Ver)
                    RightTransitions.Add(tbt)
                Next
            End If
            ''Μεγέθη κατά EC3
            HasRatedStrength = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)

            ' The EC3 capacities follow the transitions in a fixed order, and FySteel is read with
            ' the overload that takes no delimiter.
            Pall = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            Pyield = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            FySteel = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)

            'Caps
            'Πλήθος υποβιομηχανικών προφίλ
            CapProfiles.Clear()
            ' Cap profiles exist only in data of version 4.00 or later. CapProfiles is cleared
            ' before this check, so older data leaves the list empty.
            If ((Ver >= 4.00)) Then
                Dim mCount As Integer = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
                If mCount >= 0 Then
                    Dim tcpr As New CapProfile
                    ' mCount is also an upper index, so a stored 0 reads one profile and -1 reads
                    ' none.
                    For i As Integer = 0 To mCount
                        CapProfileFromString(sEntry0, UnitEnd, Del, Ver, tcpr)
                        CapProfiles.Add(tcpr)
                    Next
                End If
            End If

            ' Version 6.30 added four plates and two connectors, which are read in exactly this
            ' order. Older data has none of these fields, so the plates are reset and no text is
            ' consumed.
            If ((Ver >= 6.30)) Then
                StrutPlateFromString(sEntry0, UnitEnd, StartPlate, Del, Ver)
                StrutPlateFromString(sEntry0, UnitEnd, EndPlate, Del, Ver)
                StrutPlateFromString(sEntry0, UnitEnd, StartStrutPlate, Del, Ver)
                StrutPlateFromString(sEntry0, UnitEnd, EndStrutPlate, Del, Ver)
                StrutConnectionFromString(sEntry0, UnitEnd, StartConnector, Del, Ver)
                StrutConnectionFromString(sEntry0, UnitEnd, EndConnector, Del, Ver)
            Else
                ResetStrutPlate(StartPlate)
                ResetStrutPlate(EndPlate)
                ResetStrutPlate(StartStrutPlate)
                ResetStrutPlate(EndStrutPlate)
            End If

            ' Before version 6.31 the jack type defaults to 0. The inner diameter is taken as 90%
            ' of the outer one, rounded to UnitSystem.Alignment decimals; for example, Dhydraulic
            ' 200 gives 180.
            If ((Ver >= 6.31)) Then
                JackType = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
                DhydInner = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
            Else
                JackType = 0
                DhydInner = Math.Round(Dhydraulic * 0.9, UnitSystem.Alignment)
            End If

            ' From version 4.16 the stroke limits and standard lengths are stored. NM here is a
            ' true count, so the loop runs 0 to NM-1, unlike the upper-index counts above.
            If ((Ver >= 4.16)) Then
                HYD_Lmax = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
                HYD_Lmin = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
                Dim NM As Integer = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
                StandardLengths.Clear()
                If NM >= 1 Then
                    Dim tLcr As Double
                    For i As Integer = 0 To NM - 1
                        tLcr = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
                        StandardLengths.Add(tLcr)
                    Next
                End If
            Else
                ' Older data derives the limits from LHydraulicUnit. For example, LHydraulicUnit 1
                ' gives HYD_Lmax 49.98 and HYD_Lmin 17.64.
                HYD_Lmax = Math.Round(LHydraulicUnit * 0.98 * 51, 3)
                HYD_Lmin = Math.Round(LHydraulicUnit * 0.98 * 18, 3)
            End If
            ' HYD_Lout is stored from version 6.32. Otherwise it is derived from HYD_Lmin, which
            ' both branches above have already set; for example, HYD_Lmin 17.64 gives 156 × 0.98 ×
            ' 17.64 = 2696.803 after rounding.
            If ((Ver >= 6.32)) Then
                HYD_Lout = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
            Else
                HYD_Lout = Math.Round(156 * 0.98 * HYD_Lmin, 3)
            End If

        End Sub
        ''' <summary>
        ''' The function's return variable starts as Nothing, which the &amp; operator treats as
        ''' empty text. The record is prefixed with the version and the unit-system code, each
        ''' followed by a tab, and then the Strut's own text is appended.
        ''' </summary>
        Function ToDataBaseString(ByRef Del As String, ByRef Ver As Double, ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2) As String
            ToDataBaseString = ToDataBaseString & (Ver) & vbTab
            ToDataBaseString = ToDataBaseString & (UnitSystem.UnitSystem) & vbTab
            ToDataBaseString = ToDataBaseString & ToString(Del, Ver)
        End Function
        Function TransitionToString(ByRef tBT As StrutTransition, ByRef Del As String, ByRef Ver As Double) As String

            ' The ID field is written only for version 6.33 and later. An empty ID is replaced
            ' with the placeholder, and because tBT is passed ByRef, the caller's transition is
            ' changed as well.
            If ((Ver >= 6.33)) Then
                If tBT.ID = "" Then tBT.ID = "no-id-set"
                TransitionToString = TransitionToString & (tBT.ID) & Del
            End If

            ' Fields are written in the same order that TransitionFromString reads them. Any
            ' change here must be mirrored there, or every later field is misread.
            TransitionToString = TransitionToString & tBT.ShapeType & Del
            TransitionToString = TransitionToString & tBT.Length & Del

            TransitionToString = TransitionToString & tBT.ConnectionFlangeEnd & Del
            TransitionToString = TransitionToString & tBT.ConnectionFlangeStart & Del
            TransitionToString = TransitionToString & tBT.tFlanges & Del

            TransitionToString = TransitionToString & tBT.Bstart & Del
            TransitionToString = TransitionToString & tBT.Bend & Del

            TransitionToString = TransitionToString & tBT.Dstart & Del
            TransitionToString = TransitionToString & tBT.Dend & Del
            TransitionToString = TransitionToString & tBT.WebThickness & Del

            TransitionToString = TransitionToString & tBT.HasStiffenersStart & Del
            TransitionToString = TransitionToString & tBT.HasStiffenersEnd & Del
            TransitionToString = TransitionToString & tBT.StiffennersConnect & Del
            TransitionToString = TransitionToString & tBT.Lstiff1 & Del
            TransitionToString = TransitionToString & tBT.Lstiff2 & Del
            TransitionToString = TransitionToString & tBT.Dstiff1 & Del
            TransitionToString = TransitionToString & tBT.Dstiff2 & Del
            TransitionToString = TransitionToString & tBT.Tstiff & Del
            TransitionToString = TransitionToString & tBT.Nstiffeners & Del
            TransitionToString = TransitionToString & tBT.Nitems & Del
            ' Offset closes the transition with a tab instead of Del, and the reader fetches it
            ' with the overload that takes no delimiter.
            TransitionToString = TransitionToString & (tBT.Offset) & vbTab
        End Function
        ''' <summary>
        ''' Reading shares UnitEnd with the calling FromString, so one misplaced field shifts every
        ''' field that follows, including the rest of the Strut record.
        ''' </summary>
        Sub TransitionFromString(ByRef sEntry0 As String, ByRef UnitEnd As Integer, ByRef tBT As StrutTransition, ByRef Del As String, ByRef Ver As Double)

            ' Data older than version 6.33 has no ID field. In that case the placeholder is
            ' assigned without consuming any text, which keeps the position aligned.
            If ((Ver >= 6.33)) Then
                tBT.ID = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            Else
                tBT.ID = ("no-id-set")
            End If

            tBT.ShapeType = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Length = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)

            tBT.ConnectionFlangeEnd = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.ConnectionFlangeStart = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.tFlanges = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)

            tBT.Bstart = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Bend = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)

            tBT.Dstart = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Dend = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.WebThickness = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)

            tBT.HasStiffenersStart = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.HasStiffenersEnd = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.StiffennersConnect = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Lstiff1 = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Lstiff2 = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Dstiff1 = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Dstiff2 = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Tstiff = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Nstiffeners = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Nitems = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd, Del)
            tBT.Offset = UnitConversions.GetTextToCharNew(sEntry0, UnitEnd)
        End Sub
        ''' <summary>
        ''' The transition is prefixed with the version and unit-system code in the same way
        ''' ToDataBaseString prefixes a whole Strut.
        ''' </summary>
        Function TransitionToDataBaseString(ByRef Del As String, ByRef Ver As Double, ByRef tBT As StrutTransition, ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2) As String
            TransitionToDataBaseString = TransitionToDataBaseString & (Ver) & vbTab
            TransitionToDataBaseString = TransitionToDataBaseString & (UnitSystem.UnitSystem) & vbTab
            TransitionToDataBaseString = TransitionToDataBaseString & TransitionToString(tBT, Del, Ver)
        End Function

        ''' <summary>
        ''' The list section is written as a header line, an upper-index count and then each Strut's
        ''' text. The count is Count-1, so an empty list writes -1 and the reader loops zero times.
        ''' </summary>
        Function ToString(ByRef Del As String, ByRef Ver As Double, ByRef FSC As List(Of Strut)) As String

            'Κεφαλή
            ToString = ToString & ("%%% List of Steel Caps ") & vbCrLf
            ' For example, three struts write MX = 2, and the reader's loop from 0 to 2 restores
            ' all three.
            Dim MX As Integer = FSC.Count - 1
            ToString = ToString & (MX) & ("    : Number of Sections") & vbTab & vbCrLf
            If MX >= 0 Then
                For i As Integer = 0 To MX
                    ToString = ToString & FSC(i).ToString(Del, Ver)
                Next
            End If
            ToString = ToString & vbCrLf
            'End Section

        End Function
        ''' <summary>
        ''' The list reader mirrors the writer in ToString. The first read discards the header text,
        ''' then MX+1 struts are each created with New Strut(False) and filled by the instance
        ''' FromString, which advances dFrom. The last read discards the text that closes the
        ''' section.
        ''' </summary>
        Sub FromString(ByRef s As String, ByRef d As String, ByRef ver As Double, ByRef dFrom As Integer, ByRef FSC As List(Of Strut), ByRef UnitSystem As ProjectInfoHelper.ProjectInfo2)
            Dim temp As String

            'Κεφαλή
            FSC.Clear()
            temp = UnitConversions.GetTextToCharNew(s, dFrom)

            Dim MX As Integer = UnitConversions.GetTextToCharNew(s, dFrom)
            If MX >= 0 Then
                Dim tbt As Strut
                For i As Integer = 0 To MX
                    ' A new Strut is created on each pass, so every list entry is a separate
                    ' object.
                    tbt = New Strut(False)
                    tbt.FromString(s, d, ver, dFrom, UnitSystem)
                    FSC.Add(tbt)
                Next
            End If
            temp = UnitConversions.GetTextToCharNew(s, dFrom)
            'End Section

        End Sub

        ''' <summary>
        ''' An empty name is written as "Unknown", and the caller's profile is renamed because cpr
        ''' is passed ByRef. The name and pin flags are separated by tabs, followed by the upper
        ''' index of Pressures.
        ''' </summary>
        Function CapProfileToString(ByRef Del As String, ByRef Ver As Double, ByRef cpr As CapProfile) As String

            If cpr.Name = "" Then cpr.Name = "Unknown"
            CapProfileToString = cpr.Name & vbTab
            CapProfileToString = CapProfileToString & cpr.IsEndPinned & vbTab
            CapProfileToString = CapProfileToString & cpr.IsStartPinned & vbTab
            ' NP is the upper bound of Pressures, so three pressures give 2 and write three pairs,
            ' while an empty array gives -1 and writes no pairs. Lengths is indexed with the same
            ' i, so it needs at least as many entries as Pressures.
            Dim NP = cpr.Pressures.GetUpperBound(0)
            CapProfileToString = CapProfileToString & (NP) & vbTab
            If NP >= 0 Then
                For i As Integer = 0 To NP
                    ' Within each pair, the pressure and the length are joined by Del, and the
                    ' pair ends with a tab.
                    CapProfileToString = CapProfileToString & cpr.Pressures(i) & Del & cpr.Lengths(i) & vbTab
                Next
            End If
        End Function

    End Class

End Module
