Imports System.Math

Partial Friend Module CptAnalysis
    Partial Public Class CptSounding
        Public Name As String
        Public Number_of_Samples As Integer
        Public Units As String
        Public alpha As Double
        Public CoordinateX As Double
        Public ExplorationTypeCPT As Integer

        ''' <summary>
        ''' Returns False when either depth has no matching log point. It also exits early,
        ''' returning False and leaving m_PHI unchanged, when the start or end point's SBTn is not
        ''' above zero. Otherwise it averages MeanPhi over every point from the start index to the
        ''' end index inclusive, overrides some points with 30, then applies the F_Fr and phreatic
        ''' corrections in that order.
        ''' </summary>
        Public Function FindAveragePHI(ByRef StartDepth As Double, ByRef EndDepth As Double, ByRef m_PHI As Double, ByRef Corrected_ForFoundationBelowPhreaticSurface As Boolean, ByRef ProbabDist_Results As SoilCodeDefaults.SoilCodeSet, ByRef SType As Integer) As Boolean
            Dim StartIND As Integer = FindIndexAtDepth(StartDepth)
            Dim EndIND As Integer = FindIndexAtDepth(EndDepth)
            If StartIND < 0 Or EndIND < 0 Then
                Return False
            Else
                ' In VB, (SBTn > 0) is a Boolean, and comparing it with 0 is true only when it is
                ' False, so this exits when SBTn is zero or negative at either end.
                If LogPoints(StartIND).SBTn > 0 = 0 Or LogPoints(EndIND).SBTn > 0 = 0 Then Exit Function
                Dim ArrOff = EndIND - StartIND
                Dim indCounter As Integer = -1
                ' VB array bounds are upper bounds, so this holds ArrOff + 1 elements, one for
                ' each index visited by the inclusive loop below.
                Dim arr = New Double(ArrOff) {}
                For i = StartIND To EndIND
                    indCounter += 1
                    arr(indCounter) = LogPoints(i).MeanPhi
                    ' When the point's general soil type equals FieldCodeOneAlt and SType is
                    ' positive, the point's MeanPhi is replaced by the fixed value 30 before
                    ' averaging.
                    If LogPoints(i).ReturnGeneralSoilType(LogPoints(i).SBTn) = FieldCodeOneAlt AndAlso SType > 0 Then
                        arr(indCounter) = 30
                    End If
                Next
                m_PHI = GeometryHelpers.Array_FindAverage(arr, -1)
                If ProbabDist_Results.Cases(0).F_Fr <> 1 Then 'Correct for value in samples being corrected for FR=1
                    ' Divides tan(phi) by F_Fr rather than dividing phi itself, converting degrees
                    ' to radians and back. For example, 30° with F_Fr = 1.2 gives tan 0.5774 / 1.2
                    ' = 0.4811, which is about 25.7°.
                    m_PHI = Atan(Tan(m_PHI * PI / 180) / ProbabDist_Results.Cases(0).F_Fr) * 180 / PI
                End If
                ' Applied after the F_Fr correction. For example, 25.7° becomes 25.7 / 0.83 ≈
                ' 31.0°.
                If Corrected_ForFoundationBelowPhreaticSurface Then m_PHI = m_PHI * (1 / 0.83)
                Return True
            End If
        End Function
        ''' <summary>
        ''' Uses the same index lookup, SBTn exit and inclusive averaging as FindAveragePHI, but
        ''' over MeanSu. A point of type FieldCodeOneAlt is forced to 30 only when SType is 0, the
        ''' opposite test to the friction-angle version.
        ''' </summary>
        Public Function FindAverageSU(ByRef StartDepth As Double, ByRef EndDepth As Double, ByRef m_Su As Double, ByRef ProbabDist_Results As SoilCodeDefaults.SoilCodeSet, ByRef SType As Integer) As Boolean
            Dim StartIND As Integer = FindIndexAtDepth(StartDepth)
            Dim EndIND As Integer = FindIndexAtDepth(EndDepth)
            If StartIND < 0 Or EndIND < 0 Then
                Return False
            Else
                If LogPoints(StartIND).SBTn > 0 = 0 Or LogPoints(EndIND).SBTn > 0 = 0 Then Exit Function
                Dim ArrOff = EndIND - StartIND
                Dim indCounter As Integer = -1
                Dim arr = New Double(ArrOff) {}
                For i = StartIND To EndIND
                    indCounter += 1
                    arr(indCounter) = LogPoints(i).MeanSu
                    If LogPoints(i).ReturnGeneralSoilType(LogPoints(i).SBTn) = FieldCodeOneAlt AndAlso SType = 0 Then
                        arr(indCounter) = 30
                    End If
                Next
                m_Su = GeometryHelpers.Array_FindAverage(arr, -1)
                If ProbabDist_Results.Cases(0).F_Su <> 1 Then  'Correct for value in samples being corrected for FR=1
                    ' Unlike the angle case, Su is divided directly by F_Su. For example, 60 with
                    ' F_Su = 1.5 gives 40.
                    m_Su = m_Su / ProbabDist_Results.Cases(0).F_Su
                End If
                Return True
            End If
        End Function
        ''' <summary>
        ''' Averages MeanEs over the inclusive index range, with no soil-type override and no
        ''' correction factor. Failure and early exit behave as in FindAveragePHI.
        ''' </summary>
        Public Function FindAverageE(ByRef StartDepth As Double, ByRef EndDepth As Double, ByRef m_E As Double) As Boolean
            Dim StartIND As Integer = FindIndexAtDepth(StartDepth)
            Dim EndIND As Integer = FindIndexAtDepth(EndDepth)
            If StartIND < 0 Or EndIND < 0 Then
                Return False
            Else
                If LogPoints(StartIND).SBTn > 0 = 0 Or LogPoints(EndIND).SBTn > 0 = 0 Then Exit Function
                Dim ArrOff = EndIND - StartIND
                Dim indCounter As Integer = -1
                Dim arr = New Double(ArrOff) {}
                For i = StartIND To EndIND
                    indCounter += 1
                    arr(indCounter) = LogPoints(i).MeanEs
                Next
                m_E = GeometryHelpers.Array_FindAverage(arr, -1)
                Return True
            End If
        End Function
        ''' <summary>
        ''' Same range handling as FindAverageE, but returns the smallest Correlations.Qt in the
        ''' range instead of the mean.
        ''' </summary>
        Public Function Findlow_qt(ByRef StartDepth As Double, ByRef EndDepth As Double, ByRef m_qt As Double) As Boolean
            Dim StartIND As Integer = FindIndexAtDepth(StartDepth)
            Dim EndIND As Integer = FindIndexAtDepth(EndDepth)
            If StartIND < 0 Or EndIND < 0 Then
                Return False
            Else
                If LogPoints(StartIND).SBTn > 0 = 0 Or LogPoints(EndIND).SBTn > 0 = 0 Then Exit Function
                Dim ArrOff = EndIND - StartIND
                Dim indCounter As Integer = -1
                Dim arr = New Double(ArrOff) {}
                For i = StartIND To EndIND
                    indCounter += 1
                    arr(indCounter) = LogPoints(i).Correlations.Qt
                Next
                m_qt = GeometryHelpers.Array_FindMin(arr)
                Return True
            End If
        End Function
        ''' <summary>
        ''' Mean of Correlations.Qt over the inclusive index range. It pairs with Findlow_qt, which
        ''' takes the minimum over the same range.
        ''' </summary>
        Public Function Findaverage_qt(ByRef StartDepth As Double, ByRef EndDepth As Double, ByRef m_qt As Double) As Boolean
            Dim StartIND As Integer = FindIndexAtDepth(StartDepth)
            Dim EndIND As Integer = FindIndexAtDepth(EndDepth)
            If StartIND < 0 Or EndIND < 0 Then
                Return False
            Else
                If LogPoints(StartIND).SBTn > 0 = 0 Or LogPoints(EndIND).SBTn > 0 = 0 Then Exit Function
                Dim ArrOff = EndIND - StartIND
                Dim indCounter As Integer = -1
                Dim arr = New Double(ArrOff) {}
                For i = StartIND To EndIND
                    indCounter += 1
                    arr(indCounter) = LogPoints(i).Correlations.Qt
                Next
                m_qt = GeometryHelpers.Array_FindAverage(arr, -1)
                Return True
            End If
        End Function
        ''' <summary>
        ''' Writes header values and then one child per log point, passing the array index as each
        ''' sample's ID so that ReadFromXML can put it back in the same slot. Numeric values are
        ''' turned into text by VB's implicit conversion, so reading them back with CDbl depends on
        ''' a matching culture.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As Xml.XmlWriter, ByRef ID As String)
            ' Number_of_Samples is stored as the array's upper bound, one less than the point
            ' count, because ReadFromXML passes it straight to ReDim.
            Number_of_Samples = LogPoints.GetUpperBound(0)
            x.WriteStartElement("CPT")
            x.WriteAttributeString("ID", ID)
            x.WriteElementString("CPTName", Name)
            Number_of_Samples = LogPoints.GetUpperBound(0)
            x.WriteElementString("Number_of_Samples", Number_of_Samples)
            x.WriteElementString("Test_Depth", Test_Depth)
            x.WriteElementString("WaterDepth", WaterDepth)
            x.WriteElementString("Units", Units)
            x.WriteElementString("n_KT", BearingCapacityFactor)
            x.WriteElementString("alpha", alpha)
            x.WriteElementString("Maxfs", Maxfs)
            x.WriteElementString("Maxqt", MaxConeResistance)
            x.WriteElementString("MaxPorePressure", MaxU)
            x.WriteElementString("MinPorePressure", MinU)
            x.WriteElementString("ExplorationTypeCPT", ExplorationTypeCPT)
            ' Number_of_Samples must be written before Samples, because the reader sizes the array
            ' from it when it meets the Samples element.
            x.WriteStartElement("Samples")
            For i = 0 To LogPoints.GetUpperBound(0)
                LogPoints(i).WriteToXML(x, i)
            Next i
            x.WriteEndElement()
            x.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Fills fields from whichever child elements are present, in document order. Unknown
        ''' elements are ignored, and missing ones leave the current values untouched.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)
            For Each xNode As Xml.XmlNode In xL.ChildNodes
                Select Case xNode.LocalName
                    Case "CPTName"
                        Name = xNode.InnerText
                    Case "Number_of_Samples"
                        Number_of_Samples = CInt(xNode.InnerText)
                    Case "Test_Depth"
                        Test_Depth = CDbl(xNode.InnerText)
                    Case "WaterDepth"
                        WaterDepth = CDbl(xNode.InnerText)
                    Case "Units"
                        Units = xNode.InnerText
                    Case "n_KT"
                        BearingCapacityFactor = CDbl(xNode.InnerText)
                    Case "alpha"
                        alpha = CDbl(xNode.InnerText)
                    Case "Maxfs"
                        Maxfs = CDbl(xNode.InnerText)
                    Case "Maxqt"
                        MaxConeResistance = CDbl(xNode.InnerText)
                    Case "MaxPorePressure"
                        MaxU = CDbl(xNode.InnerText)
                    Case "MinPorePressure"
                        MinU = CDbl(xNode.InnerText)
                    Case "ExplorationTypeCPT"
                        ExplorationTypeCPT = CInt(xNode.InnerText)
                    Case "Samples"
                        ' Relies on Number_of_Samples having been read earlier. Otherwise the
                        ' array is sized from its current value, and any sample ID above that
                        ' bound throws.
                        ReDim LogPoints(Number_of_Samples)
                        For Each xN2 As Xml.XmlNode In xNode.ChildNodes
                            ' Each sample's ID attribute chooses its slot. Slots with no matching
                            ' sample stay Nothing.
                            Dim cntr As Integer = CInt(xN2.Attributes("ID").InnerText)
                            LogPoints(cntr) = New SoilLayer2
                            LogPoints(cntr).ReadFromXML(xN2)
                        Next
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Copies C1 into C2 field by field, ignoring Me. Log points are rebuilt as new SoilLayer2
        ''' objects, so the two soundings share no point objects. Nothing entries stay Nothing, and
        ''' a source with no array leaves C2.LogPoints as Nothing.
        ''' </summary>
        Public Sub Copy(ByVal C1 As CptSounding, ByRef C2 As CptSounding)
            C2.Name = C1.Name
            C2.Number_of_Samples = C1.Number_of_Samples
            C2.Units = C1.Units
            C2.alpha = C1.alpha
            C2.CoordinateX = C1.CoordinateX
            C2.CoordinateY = C1.CoordinateY
            C2.CoordinateZ = C1.CoordinateZ
            C2.Latitude = C1.Latitude
            C2.Longitude = C1.Longitude
            C2.ExplorationTypeCPT = C1.ExplorationTypeCPT
            C2.Test_Depth = C1.Test_Depth
            C2.WaterDepth = C1.WaterDepth
            C2.BearingCapacityFactor = C1.BearingCapacityFactor
            C2.MaxConeResistance = C1.MaxConeResistance
            C2.Maxfs = C1.Maxfs
            C2.MaxU = C1.MaxU
            C2.MinU = C1.MinU
            C2.HasGeoReference = C1.HasGeoReference
            C2.LogPoints = Nothing
            If C1.LogPoints IsNot Nothing Then
                ReDim C2.LogPoints(C1.LogPoints.GetUpperBound(0))
                For i As Integer = 0 To C1.LogPoints.GetUpperBound(0)
                    If C1.LogPoints(i) IsNot Nothing Then
                        C2.LogPoints(i) = New SoilLayer2
                        C1.LogPoints(i).Copy(C1.LogPoints(i), C2.LogPoints(i))
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Target is created if it is Nothing and cleared otherwise, so it never keeps old entries.
        ''' A Nothing Source leaves it empty.
        ''' </summary>
        Public Sub copyCPTlogs(ByRef Source As List(Of CptSounding), ByRef Target As List(Of CptSounding))
            If Target Is Nothing Then Target = New List(Of CptSounding) Else Target.Clear()
            If Source Is Nothing Then Exit Sub
            For Each C1 As CptSounding In Source
                Dim C2 As New CptSounding
                Copy(C1, C2)
                Target.Add(C2)
            Next
        End Sub
        ''' <summary>
        ''' Reads an open file number with the VB file functions, acting as a small state machine.
        ''' NAME and TOTAL DEPTH lines set header fields. A DEPTH line is followed by a units line
        ''' and a column-header line, which fix the column layout. Each following line of 80 or more
        ''' characters becomes one log point, until a shorter line ends the data block. Units are
        ''' converted once, after the whole file is read.
        ''' </summary>
        Public Sub ImportAcsDrillingRecord(ByRef sr As Integer, ByRef US As ProjectInfoHelper.ProjectInfo2)
            Dim s2 As String
            Dim Cntr As Integer = -1
            Dim StrtCols As List(Of Integer) = New List(Of Integer)
            Dim EndCols As List(Of Integer) = New List(Of Integer)
            Dim ReadingData As Boolean
            Dim uStress, uDepth, uu As String
            Dim SplitRes As List(Of String)
            Dim Allel As String = ""

            Do While EOF(sr) = False
                s2 = LineInput(sr)
                If ReadingData Then
                    ' Any line shorter than 80 characters stops data reading. A later DEPTH line
                    ' switches it back on.
                    If s2.Length < 80 Then
                        ReadingData = False
                    Else
                        AddCPTlogPoint()
                        ' The newly appended point is the last element, so the upper bound is its
                        ' index.
                        Cntr = LogPoints.GetUpperBound(0)
                        SplitRes = New List(Of String)
                        SplitRes = SplitStringWithCols(s2, StrtCols, EndCols)
                        ReadACDSample(SplitRes, LogPoints(Cntr))
                        ' The file gives only each row's depth, stored as EndDepth. Each interval
                        ' therefore starts where the previous one ended, and the first point keeps
                        ' its default StartDepth.
                        If Cntr > 0 Then
                            LogPoints(Cntr).StartDepth = LogPoints(Cntr - 1).EndDepth
                        End If
                    End If
                ElseIf s2.StartsWith("NAME:") Then
                    Dim lg = s2.Split(Chr(34)) 'Split with "
                    ' The name is the text after the last double quote, with leading spaces
                    ' removed. A line without quotes keeps the whole line.
                    Me.Name = lg(lg.GetUpperBound(0)).TrimStart(Chr(32)) 'Trim empty space
                ElseIf s2.StartsWith("TOTAL DEPTH") Then
                    ' Takes 21 characters starting one character after where TOTAL DEPTH begins.
                    Dim numbers As String = s2.Substring(s2.IndexOf("TOTAL DEPTH") + 1, 21)
                    numbers = numbers.Replace("TO SURFACE", "")
                    ' Each single character that converts to Integer is appended to Allel in
                    ' order, and characters that fail are dropped by the empty Catch. This
                    ' includes the out-of-range read when i equals Length. For example, "12.5"
                    ' yields "125".
                    For i = 0 To numbers.Length
                        Try
                            Dim NumberOut As Integer = numbers.Substring(i, 1)
                            Allel = Allel & NumberOut
                        Catch ex As Exception
                        End Try
                    Next
                    If Allel.Length > 0 Then
                        Me.WaterDepth = CDbl(Allel)
                    End If
                ElseIf s2.StartsWith("DEPTH") Then   'Read Units
                    s2 = LineInput(sr)
                    Dim unitTokens = s2.Split(Chr(32))
                    Dim p1 As Integer
                    Dim p2 As Integer
                    ' Scans backward so that removing an empty token, left by repeated spaces,
                    ' does not shift tokens not yet visited.
                    For lN As Integer = unitTokens.Length - 1 To 0 Step -1
                        If unitTokens(lN) = "" Then
                            GeometryHelpers.Array_RemoveItem(unitTokens, lN)
                        End If
                    Next
                    ' After compaction, tokens 0, 1 and 17 give the depth, cone-resistance and
                    ' pore-pressure units. The line must therefore hold at least 18 non-empty
                    ' tokens.
                    unitTokens(0) = unitTokens(0).Replace("TO SURFACE", "")
                    uDepth = unitTokens(0)
                    unitTokens(1) = unitTokens(1).Replace("TO SURFACE", "")
                    uStress = unitTokens(1)
                    unitTokens(17) = unitTokens(17).Replace("TO SURFACE", "")
                    uu = unitTokens(17)
                    s2 = LineInput(sr)
                    s2 = s2.TrimStart(Chr(32))
                    ' The header line is split on single spaces, so each token's length and
                    ' position define one fixed-width column.
                    Dim s4() As String = s2.Split(Chr(32)) 'Split with space

                    p1 = 0
                    p2 = 1
                    ' Column i runs from StrtCols(i) up to, but not including, EndCols(i). For
                    ' example, tokens "DEPTH" and "QC" give columns 0–6 and 7–9, because the first
                    ' end starts from p2 = 1.
                    For i = 0 To s4.GetUpperBound(0)
                        StrtCols.Add(p1)
                        p2 = p2 + s4(i).Length
                        EndCols.Add(p2)
                        p2 = p2 + 1
                        p1 = p2
                    Next
                    ReadingData = True
                End If
            Loop
            ' Converts every point read so far, using the unit strings taken from the last DEPTH
            ' block.
            HandleACSUnits(uStress, uDepth, uu, US)

        End Sub
        ''' <summary>
        ''' Maps the file's unit strings to codes, then converts depths, cone resistance, sleeve
        ''' friction and pore pressure in place. Only UnitSystem 80 changes the target codes,
        ''' setting all of them to 0. Cases 81 to 84 keep the defaults of 1 for length and 80 for
        ''' stress.
        ''' </summary>
        Private Sub HandleACSUnits(ByRef Sacs As String, ByRef Dacs As String, ByRef uacs As String, ByRef US As ProjectInfoHelper.ProjectInfo2)
            Dim LengtSacs = ReturnUnitLength(Dacs)
            Dim StressSacs = ReturnUnitStress(Sacs)
            ' Sleeve friction is converted from the cone-resistance unit, because ReadACDSample
            ' derives it from cone resistance.
            Dim LengtSacs2 = StressSacs
            Dim Pacs As Integer = ReturnUnitStress(uacs)

            Dim UnitLength As Integer = 1
            Dim UnitStressOut As Integer = 80
            Dim UnitStressOutPpressure As Integer
            Dim UnitStress As Integer = 80
            Select Case US.UnitSystem
                Case 80
                    UnitLength = 0
                    UnitStressOut = 0
                    UnitStress = 0
                Case 81

                Case 82

                Case 83

                Case 84

            End Select
            UnitStressOutPpressure = UnitStressOut
            For i = 0 To LogPoints.GetUpperBound(0)
                LogPoints(i).StartDepth = ConvertLength(LogPoints(i).StartDepth, LengtSacs, UnitLength)
                LogPoints(i).EndDepth = ConvertLength(LogPoints(i).EndDepth, LengtSacs, UnitLength)
                LogPoints(i).Correlations.ConeResistance = ConvertPressure(LogPoints(i).Correlations.ConeResistance, StressSacs, UnitStressOut)
                LogPoints(i).Correlations.SleeveFriction = ConvertPressure(LogPoints(i).Correlations.SleeveFriction, LengtSacs2, UnitStressOutPpressure)
                LogPoints(i).Correlations.PoreWaterPressure = ConvertPressure(LogPoints(i).Correlations.PoreWaterPressure, Pacs, UnitStress)
            Next

        End Sub
        ''' <summary>
        ''' Needs at least 19 columns: depth at 0, cone resistance at 1, pore pressure at 17 and
        ''' friction ratio in percent at 18. Sleeve friction is derived, so qc = 5 with Rf = 2 gives
        ''' 5 × 2 / 100 = 0.1.
        ''' </summary>
        Private Sub ReadACDSample(ByRef s As List(Of String), ByRef CurSample As SoilLayer2)
            CurSample.EndDepth = CDbl(s(0))
            CurSample.Correlations.ConeResistance = CDbl(s(1))
            CurSample.Correlations.PoreWaterPressure = CDbl(s(17))
            Dim Rf As Double = CDbl(s(18))
            CurSample.Correlations.SleeveFriction = CurSample.Correlations.ConeResistance * Rf / 100
        End Sub
        ''' <summary>
        ''' Cuts one substring per header column. A line shorter than a column's end makes Substring
        ''' throw, and that exception is not caught here.
        ''' </summary>
        Private Function SplitStringWithCols(ByRef s2 As String, ByRef StrtCols As List(Of Integer), ByRef EndCols As List(Of Integer)) As List(Of String)
            Dim res As List(Of String) = New List(Of String)
            Dim s1 As String
            For i = 0 To StrtCols.Count - 1
                s1 = s2.Substring(StrtCols(i), EndCols(i) - StrtCols(i))
                res.Add(s1)
            Next
            Return res
        End Function
    End Class
End Module
