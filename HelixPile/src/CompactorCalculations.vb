''' <summary>
''' Works out the extra lateral pressure that compaction rollers put on a wall and adds it to the
''' wall solver's spring loads for one stage, and also stores roller and material records with text,
''' XML and tab-file input and output. The list overload of CalculateCompactorSurchargesRollerLoad
''' passes each included roller to the single-roller overload. That overload turns the roller into a
''' strip pressure and its two edges, then calls CalculateCompactorSurcharges.
''' CalculateCompactorSurcharges builds per-node values from ComputeSurchargeIntegral, qComp4511 and
''' Dsh_Prime_4513 and adds them to the stage's spring R values, so repeated calls add up.
''' RollerSegment.ToString and FromString use the same field order.
''' </summary>
Module CompactorCalculations
    Public Class SurchargeCalculator
        'Earth Surcharge due to compaction
        Public Shared Function qComp4511(ByRef Dsh As Double, ByRef Phi As Double, ByVal SigmaV As Double) As Double
            ' Math.Sin works in radians, so Phi is read as radians. For example, Phi = 0 gives (1
            ' − 0)·SigmaV + (60^0 − 1)·Dsh = SigmaV, with no share from Dsh.
            Return (1.0# - Math.Sin(Phi)) * SigmaV + ((60 ^ Math.Sin(Phi)) - 1.0#) * Dsh
        End Function
        ''' <summary>
        ''' xA and xB may come in either order because they are sorted into z1 ≤ z2. The result is
        ''' the same expression taken at z2 minus it taken at z1, scaled by q/(10·Depth). K enters
        ''' only as (1 − 8K).
        ''' </summary>
        Public Shared Function ComputeSurchargeIntegral(ByRef q As Double, ByRef K As Double, ByRef xA As Double, ByRef xB As Double, ByRef Depth As Double) As Double
            Dim Z As Double
            Dim z1 As Double = Math.Min(xA, xB)
            Dim z2 As Double = Math.Max(xA, xB)
            Dim ZZ As Double = Depth
            ' A depth of zero returns 0 before the division by ZZ, so the node at the surface
            ' elevation gets no integral.
            If ZZ = 0.0# Then
                Return 0.0#
            End If
            ' In VB, / is floating-point division, so 5 / 2 and 9 / 2 are the exponents 2.5 and
            ' 4.5, not integers.
            Z = q / (10.0# * ZZ) * (1.0# / (1.0# + (ZZ / z2) ^ 8) ^ (5 / 2) - (1.0# - 8.0# * K) / ((1.0# + (ZZ / z2) ^ 8) ^ (9 / 2) + ZZ / z2) - 1.0# / (1.0# + (ZZ / z1) ^ 8) ^ (5 / 2) + (1.0# - 8.0# * K) / ((1.0# + (ZZ / z1) ^ 8) ^ (9 / 2) + ZZ / z1))
            Return Z
        End Function
        Public Shared Function Dsh_Prime_4513(ByRef Phi As Double, ByRef DeltaSigma As Double) As Double
            ' Scales DeltaSigma by (1 − sin Phi)(60 − 60^sin Phi). For example, Phi = 0 gives
            ' 1·(60 − 1)·DeltaSigma = 59·DeltaSigma.
            Return (1.0# - Math.Sin(Phi)) * (60.0# - (60 ^ Math.Sin(Phi))) * DeltaSigma
        End Function
        'Same function for multiple rollers
        Public Shared Sub CalculateCompactorSurchargesRollerLoad(ByRef Rollers As List(Of RollerSegment), ByRef iStage As Integer, ByRef W As WallAnalysis.WallSolver, ByRef WW As StageListHelpers.StageSettings, ByRef iSide As Integer, ByRef Multiplier As Double)
            If Rollers.Count = 0 Then Exit Sub
            For i = 0 To Rollers.Count - 1
                ' Only rollers with Include set contribute. Each call adds into the same spring R
                ' values, so the rollers' effects are summed.
                If Rollers(i).Include Then
                    CalculateCompactorSurchargesRollerLoad(Rollers(i), iStage, W, WW, iSide, Multiplier)
                End If
            Next
        End Sub
        'Calculate the surcharges for roller load in kPa
        Public Shared Sub CalculateCompactorSurchargesRollerLoad(ByRef Roller As RollerSegment, ByRef iStage As Integer, ByRef W As WallAnalysis.WallSolver, ByRef WW As StageListHelpers.StageSettings, ByRef iSide As Integer, ByRef Multiplier As Double)
            ' Gives the load per unit width, so Width must not be zero. With the default metric
            ' values (Load 10, Width 6, StartPosition 2), q ≈ 1.667, xright = 8 and x = Max(2, 5)
            ' = 5.
            Dim q As Double = Roller.Load / Roller.Width
            Dim xright As Double = Roller.StartPosition + Roller.Width
            ' The left edge is clamped to at least 5.0, so a strip set to start closer than that
            ' is treated as starting at 5.
            Dim x As Double = Math.Max(Roller.StartPosition, 5.0)
            CalculateCompactorSurcharges(q, x, xright, iStage, W, WW, iSide, Multiplier)
        End Sub
        'vertical load in kPa, (eg 10), location x, and x right as per case made in describing the load case
        Public Shared Sub CalculateCompactorSurcharges(ByRef q As Double, ByRef x As Double, ByRef xRight As Double, ByRef iStage As Integer, ByRef W As WallAnalysis.WallSolver, ByRef WW As StageListHelpers.StageSettings, ByRef iSide As Integer, ByRef Multiplier As Double)
            Dim SideElev As Double = WW.ReturnSideElev(iSide)
            Dim ReferWallNumber As Integer
            ' Nothing is added when the elevation for this side is at or below WallBottomActive.
            If SideElev <= WW.WallBottomActive Then Exit Sub
            ReferWallNumber = WallDesign.Find_iAtEL(W.RES.EL, SideElev)
            ' Math.Max keeps the starting node index from going below zero.
            ReferWallNumber = Math.Max(ReferWallNumber, 0)
            Dim n As Integer = W.NodeCount()
            ' VB arrays declared with (n) have upper bound n, so each array holds nodes 0 to n,
            ' matching the loops.
            Dim Dsh1(n) As Double, Dsh2(n) As Double, Kh1(n) As Double, Kh2(n) As Double, Kp1(n) As Double, Kp2(n) As Double, Sigma_v(n) As Double
            Dim iMaxCasedEL As Double
            Dim Max_0 As Double
            Dim El_prev As Double
            For i = 0 To n
                Kh1(i) = W.PressureAu(i)
                Kh2(i) = W.PressureAv(i)
            Next
            ' When iSide is zero or less, the active springs and AtRestV supply the Kp values and
            ' vertical stress. Otherwise the passive springs and ResultsRa supply them.
            If iSide <= 0 Then
                For i = 0 To n
                    Kp1(i) = W.ActiveSpringsA(i).e(iStage)
                    Kp2(i) = W.ActiveSpringsB(i).e(iStage)
                    Sigma_v(i) = W.AtRestV(i, iStage)
                Next
            Else
                For i = 0 To n
                    Kp1(i) = W.PassiveSpringsA(i).e(iStage)
                    Kp2(i) = W.PassiveSpringsB(i).e(iStage)
                    Sigma_v(i) = W.ResultsRa(i, iStage)
                Next
            End If
            ' The first pass only finds the node where either raw integral is largest. Because the
            ' test is a strict >, the first node to reach a peak keeps it. Max_0 starts at 0, so
            ' if no value is positive, iMaxCasedEL stays 0.
            For i = ReferWallNumber To n
                ' El_prev is the depth of node i below SideElev. At the reference node it may be
                ' 0, which makes the integral return 0.
                El_prev = SideElev - W.RES.EL(i)
                Dsh1(i) = ComputeSurchargeIntegral(q, Kh1(i), x, xRight, El_prev)
                Dsh2(i) = ComputeSurchargeIntegral(q, Kh2(i), x, xRight, El_prev)
                If Dsh1(i) > Max_0 Then
                    iMaxCasedEL = i
                    Max_0 = Dsh1(i)
                End If
                If Dsh2(i) > Max_0 Then
                    iMaxCasedEL = i
                    Max_0 = Dsh2(i)
                End If

            Next
            For i = ReferWallNumber To n
                El_prev = SideElev - W.RES.EL(i)
                ' The second pass overwrites the raw integrals with qComp4511 results built from
                ' the node's Kp and vertical stress. Nodes above ReferWallNumber keep their
                ' initial 0.
                Dsh1(i) = qComp4511(ComputeSurchargeIntegral(q, Kh1(i), x, xRight, El_prev), Kp1(i), Sigma_v(i))
                Dsh2(i) = qComp4511(ComputeSurchargeIntegral(q, Kh2(i), x, xRight, El_prev), Kp2(i), Sigma_v(i))
            Next
            '5)potential failure outside the truncated zone
            Max_0 = Math.Max(Dsh1(CInt(iMaxCasedEL)), Dsh2(CInt(iMaxCasedEL)))
            ' From the reference node down to the peak, each value is clamped between 0 and
            ' Rankine_Kp(Kp, True)·Sigma_v. If iMaxCasedEL is below ReferWallNumber, this loop
            ' does not run.
            For i = ReferWallNumber To CInt(iMaxCasedEL)
                Dsh1(i) = Math.Min(Math.Max(Dsh1(i), 0.0#), EarthPressure.Rankine_Kp(Kp1(i), True) * Sigma_v(i))
                Dsh2(i) = Math.Min(Math.Max(Dsh2(i), 0.0#), EarthPressure.Rankine_Kp(Kp2(i), True) * Sigma_v(i))
            Next
            Dim Dshvap_Prime As Double, _sigma_v As Double
            ' This is the vertical stress at the peak node, the baseline for the increase used
            ' below it.
            _sigma_v = Sigma_v(CInt(iMaxCasedEL))
            For i = CInt(iMaxCasedEL) To n
                ' Only the rise in vertical stress below the peak counts, and it is floored at 0.
                ' At the peak node this is 0, so Dsh_Prime_4513 adds nothing and the value becomes
                ' Max(Max_0, (1 − sin Kp)·Sigma_v).
                Dshvap_Prime = Math.Max(Sigma_v(i) - _sigma_v, 0.0#)
                Dsh1(i) = Math.Max(Max_0 + Dsh_Prime_4513(Kp1(i), Dshvap_Prime), (1.0# - Math.Sin(Kp1(i))) * Sigma_v(i))
                Dsh2(i) = Math.Max(Max_0 + Dsh_Prime_4513(Kp2(i), Dshvap_Prime), (1.0# - Math.Sin(Kp2(i))) * Sigma_v(i))
            Next
            '6) subtract excess passive pressure zone
            For i = 0 To n
                ' The baseline (1 − sin Kp)·Sigma_v is taken off every node and the result floored
                ' at 0, so only the excess over that baseline is applied.
                Dsh1(i) = Math.Max(Dsh1(i) - ((1.0# - Math.Sin(Kp1(i))) * Sigma_v(i)), 0.0#)
                Dsh2(i) = Math.Max(Dsh2(i) - ((1.0# - Math.Sin(Kp2(i))) * Sigma_v(i)), 0.0#)
            Next
            ' Values are added to R with +=, not assigned, and scaled by Multiplier. Running this
            ' again for the same stage adds the surcharge a second time.
            If iSide <= 0 Then
                For i = ReferWallNumber To n
                    W.ActiveSpringsA(i).R(iStage) += Dsh1(i) * Multiplier
                    W.ActiveSpringsB(i).R(iStage) += Dsh2(i) * Multiplier
                Next
            Else
                For i = ReferWallNumber To n
                    W.PassiveSpringsA(i).R(iStage) += Dsh1(i) * Multiplier
                    W.PassiveSpringsB(i).R(iStage) += Dsh2(i) * Multiplier
                Next
            End If
        End Sub
    End Class
    ''' <summary>
    ''' Describes one roller strip by where it starts, how wide it is, its load and whether it takes
    ''' part in the calculation.
    ''' </summary>
    Public Class RollerSegment
        Public Number As Integer, Name As String, StartPosition As Double, Width As Double, Load As Double, Include As Boolean
        Public Sub New()

        End Sub
        ''' <summary>
        ''' If DEFAULTS is False, every field keeps its zero or Nothing value. For UnitSystem above
        ''' 1, a second set of defaults replaces the first. Above 2, those values are converted from
        ''' unit system 2 without rounding.
        ''' </summary>
        Public Sub New(ByRef DEFAULTS As Boolean, ByRef _U As ProjectInfoHelper.ProjectInfo2)
            If DEFAULTS Then
                Include = True
                StartPosition = 2.0
                Width = 6.0
                Load = 10.0
                If _U.UnitSystem > 1 Then
                    StartPosition = 1.0
                    Width = 19.7
                    Load = 15
                End If
                If _U.UnitSystem > 2 Then
                    Dim U As UnitConversions.UnitConversion
                    U = UnitConversions.DetermineUnitConvertor(2, _U.UnitSystem)
                    ModifyUnits(U, False)
                End If
            End If
        End Sub
        Public Overloads Function ToString(ByRef _LU As Double, ByRef SP As String) As String
            ' An empty Name is replaced by "[" and stored back in the field before the fields are
            ' joined with SP.
            If Name = "" Then Name = "["
            Return Name & SP & Number & SP & StartPosition & SP & Width & SP & Load & SP & Include & "]"
        End Function
        Public Sub FromString(ByRef BS As String, ByRef _LU As Double, ByRef ch As String, ByRef _iChar As Integer)
            ' Reads the fields in the order ToString writes them: the first five end at ch and
            ' Include ends at a carriage return. _iChar moves forward by reference, and each text
            ' is converted implicitly to the field's type.
            Name = UnitConversions.GetTextToCharNew(BS, _iChar, ch)
            Number = UnitConversions.GetTextToCharNew(BS, _iChar, ch)
            StartPosition = UnitConversions.GetTextToCharNew(BS, _iChar, ch)
            Width = UnitConversions.GetTextToCharNew(BS, _iChar, ch)
            Load = UnitConversions.GetTextToCharNew(BS, _iChar, ch)
            Include = UnitConversions.GetTextToCharNew(BS, _iChar, ControlChars.Cr)
        End Sub
        Public Shared Sub WriteXMLlist(ByRef X As System.Xml.XmlWriter, ByRef L As List(Of RollerSegment), ByRef T As String)
            ' Writes a container element named T with a Version attribute. Each roller's ID is its
            ' zero-based position, and a Nothing list gives an empty container.
            X.WriteStartElement(T)
            X.WriteAttributeString("Version", "1")
            If L Is Nothing = False Then
                Dim i As Integer = -1
                For Each o In L
                    i += 1
                    o.WriteToXML(X, i)
                Next
            End If
            X.WriteEndElement()
        End Sub
        Public Sub WriteToXML(ByRef X As System.Xml.XmlWriter, ByRef ID As String)
            X.WriteStartElement("Roller")
            X.WriteAttributeString("ID", ID)
            X.WriteElementString("Name", Name)
            X.WriteElementString("Number", Number)
            X.WriteElementString("StartPosition", StartPosition)
            X.WriteElementString("Width", Width)
            X.WriteElementString("Load", Load)
            X.WriteElementString("Include", Include)
            X.WriteEndElement()
        End Sub
        Public Shared Sub ReadXMLlist(ByRef X As System.Xml.XmlNodeList, ByRef L As List(Of RollerSegment))
            ' L is cleared first, so its earlier contents are replaced. Only child nodes named
            ' Roller become segments; other nodes are skipped.
            L.Clear()
            For KP0 As Integer = 0 To X.Count - 1
                Select Case X.Item(KP0).LocalName
                    Case "Roller"
                        Dim o As New RollerSegment
                        o.ReadFromXML(X.Item(KP0).ChildNodes)
                        L.Add(o)
                End Select
            Next
        End Sub
        Public Sub ReadFromXML(ByRef xl As System.Xml.XmlNodeList)
            ' A missing element leaves its field at the default, and unknown elements are ignored.
            ' CInt, CDbl and CBool throw on text they cannot parse.
            For kx As Integer = 0 To xl.Count - 1
                Select Case xl.Item(kx).LocalName
                    Case "Name"
                        Name = xl.Item(kx).InnerText
                    Case "Number"
                        Number = CInt(xl.Item(kx).InnerText)
                    Case "StartPosition"
                        StartPosition = CDbl(xl.Item(kx).InnerText)
                    Case "Width"
                        Width = CDbl(xl.Item(kx).InnerText)
                    Case "Load"
                        Load = CDbl(xl.Item(kx).InnerText)
                    Case "Include"
                        Include = CBool(xl.Item(kx).InnerText)
                End Select
            Next
        End Sub
        Public Sub CopyTo(ByRef R2 As RollerSegment)
            ' Because R2 is ByRef, a new instance created here is handed back to the caller.
            If R2 Is Nothing Then R2 = New RollerSegment
            R2.Name = Name
            R2.Number = Number
            R2.StartPosition = StartPosition
            R2.Width = Width
            R2.Load = Load
            R2.Include = Include
        End Sub
        Public Shared Sub CopyList(ByRef Source As List(Of RollerSegment), ByRef Target As List(Of RollerSegment))
            If Target Is Nothing Then Target = New List(Of RollerSegment)
            ' Target is emptied and filled with new copies, so later changes to items in one list
            ' do not affect the other list.
            Target.Clear()
            If Source.Count > 0 Then
                For i As Integer = 0 To Source.Count - 1
                    Dim y As New RollerSegment
                    Source(i).CopyTo(y)
                    Target.Add(y)
                Next
            End If
        End Sub
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, DoRound As Boolean)
            ' Lengths are scaled by U.L and the load by U.PoissonRatio. When rounding, lengths
            ' round to U.h places and the load to U.rF places.
            StartPosition *= U.L
            Width *= U.L
            Load *= U.PoissonRatio
            If DoRound Then
                StartPosition = Math.Round(StartPosition, U.h)
                Width = Math.Round(Width, U.h)
                Load = Math.Round(Load, U.rF)
            End If
        End Sub
        Public Shared Function RollerListToString(ByRef _Rollers As List(Of RollerSegment), ByRef _LU As Double, ByRef SP As String) As String
            Dim r As String = Nothing
            ' When _LU is below 6.5, nothing is written and the result is Nothing. Otherwise the
            ' text is "(", the last index, ",", each roller, then ")". Two rollers give "(1,"
            ' followed by two roller strings and ")"; an empty list gives "(-1,)".
            If _LU >= 6.5 Then
                Dim N1 As Integer = _Rollers.Count - 1
                r &= "("
                r &= CStr(N1) & ","
                If N1 >= 0 Then
                    For i = 0 To N1
                        r &= _Rollers(i).ToString(_LU, SP)
                    Next
                End If
                r &= ")"
            End If
            Return r
        End Function
        Public Shared Function RollerListFromString(ByRef BS As String, ByRef _iChar As Integer, ByRef _LU As Double, ByRef SP As String) As List(Of RollerSegment)
            Dim R As New List(Of RollerSegment), N1 As Integer = -1
            If _LU >= 6.5 Then
                ' Reads and discards one token up to a carriage return, then reads N1, the last
                ' index, so N1 + 1 rollers follow.
                UnitConversions.GetTextToCharNew(BS, _iChar, ControlChars.Cr)
                N1 = UnitConversions.GetTextToCharNew(BS, _iChar, ControlChars.Cr)
                If N1 >= 0 Then
                    For i = 0 To N1
                        Dim t As New RollerSegment
                        t.FromString(BS, _LU, SP, _iChar)
                        R.Add(t)
                    Next
                End If
                UnitConversions.GetTextToCharNew(BS, _iChar, ControlChars.Cr)
                ' The list comes back only when N1 is 0 or more. Otherwise, and whenever _LU is
                ' below 6.5, the result is Nothing, and in that second case _iChar does not move.
                If N1 >= 0 Then Return R
            End If
            Return Nothing
        End Function
    End Class
    ''' <summary>
    ''' Holds one named material row (depth, thickness, Poisson factor, modulus) loaded from a
    ''' tab-separated database file.
    ''' </summary>
    Public Class MaterialRecord
        Public Name As String, Depth As Double, Thickness As Double, PoissonFactor As Double, Modulus As Double
        Public Sub New()

        End Sub

        Public Shared Sub ReadFromStandardDatabase(ByRef L As List(Of MaterialRecord), ByRef _U As ProjectInfoHelper.ProjectInfo2)
            ReadFromDatabase(UnitConversions.ProjectFolder & "\EarthPressure—DatabaseFiles\lcc.csv", L, _U)
        End Sub
        Public Shared Sub ReadFromDatabase(ByRef FN As String, ByRef L As List(Of MaterialRecord), ByRef _U As ProjectInfoHelper.ProjectInfo2)
            ' The file uses the fixed number 403 and is closed before opening. Every exception is
            ' stored in ln and otherwise ignored, so a missing file or a bad row just stops
            ' reading, and records already added stay in L.
            Dim rl As Integer = 403, ln As Exception, s As String
            Try
                FileClose(rl)
            Catch ex As Exception
                ln = ex
            End Try
            Try
                FileOpen(rl, FN, OpenMode.Input)
                ' The first line is a header and is skipped.
                LineInput(rl)
                While Not EOF(rl)
                    s = LineInput(rl)
                    Dim SP() As String = s.Split(vbTab)
                    ' Rows with fewer than six tab-separated fields are skipped. Column 1 gives
                    ' the row's unit system, and column 3 is not read.
                    If SP.GetUpperBound(0) >= 5 Then
                        Dim K As New MaterialRecord
                        K.Name = SP(0)
                        Dim TType As Integer = CInt(SP(1))
                        K.Depth = CDbl(SP(2))
                        K.Thickness = CDbl(SP(4))
                        K.PoissonFactor = CDbl(SP(5))
                        K.Modulus = CDbl(SP(6))
                        ' A row is converted only when its unit system differs from the project's,
                        ' and it is not rounded.
                        If TType <> _U.UnitSystem Then
                            Dim UC As UnitConversions.UnitConversion
                            UC = UnitConversions.DetermineUnitConvertor(TType, _U.UnitSystem)
                            K.ModifyUnits(UC, False)
                        End If
                        L.Add(K)

                    End If
                End While
            Catch ex As Exception
                ln = ex
            End Try
            Try
                FileClose(rl)
            Catch ex As Exception
                ln = ex
            End Try
        End Sub
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            ' Depth scales by U.L, while thickness, modulus and Poisson factor all scale by
            ' U.PoissonRatio.
            Depth *= U.L
            Thickness *= U.PoissonRatio
            Modulus *= U.PoissonRatio
            PoissonFactor *= U.PoissonRatio
            If DoRound Then
                Depth = Math.Round(Depth, U.h)
                Thickness = Math.Round(Thickness, U.rF)
                Modulus = Math.Round(Modulus, U.rF)
                PoissonFactor = Math.Round(PoissonFactor, U.rF)
            End If
        End Sub
        ''' <summary>
        ''' Row 0 holds names and rows 1 to 4 hold thickness, depth, Poisson factor and modulus.
        ''' Column 0 holds the labels built from _U.Material and _U.Panel, and record i goes in
        ''' column i + 1.
        ''' </summary>
        Public Shared Function GenerateSummaryTable(ByRef List_of_LCC As List(Of MaterialRecord), ByRef _U As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim NCols As Integer = List_of_LCC.Count + 1
            Dim sp(4, NCols) As String
            Dim jj As Integer
            sp(0, jj) = "LCC"
            sp(1, jj) = "qya" & _U.Material & ""
            sp(2, jj) = "Pan" & _U.Panel & ""
            sp(3, jj) = "Ban" & _U.Material & ""
            sp(4, jj) = "MsO" & _U.Material & ""
            If List_of_LCC.Count > 0 Then
                For iDB As Integer = 0 To List_of_LCC.Count - 1
                    jj += 1
                    sp(0, jj) = List_of_LCC(iDB).Name
                    sp(1, jj) = CStr(List_of_LCC(iDB).Thickness)
                    sp(2, jj) = CStr(List_of_LCC(iDB).Depth)
                    sp(3, jj) = CStr(List_of_LCC(iDB).PoissonFactor)
                    sp(4, jj) = CStr(List_of_LCC(iDB).Modulus)
                Next
            End If
            Return sp
        End Function
    End Class
End Module
