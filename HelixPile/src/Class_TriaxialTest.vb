Partial Module GeotacImporter
Partial Public Class TriaxialTest


#Region "Input"

#End Region

#Region "Output"

#End Region

    ''' <summary>
    ''' Fills a graph settings object for plotting one series against the reading index. It picks
    ''' the X-axis label from ValueType, sets the X limits from the first and last X values padded
    ''' by ValMin, and sets the Y limits from 0 up to a rounded-up peak of Ymin. Style settings are
    ''' applied only when Boolset is True. A False call changes only the labels and limits, and
    ''' leaves pens and flags as they were.
    ''' </summary>
    Sub SetDefault_StatisticsGraphSettings(ByVal Xval As Double(), ByVal Ymin As Double(), ByVal Ymax As Double(), ValMin As Double, ValMax As Double, ByRef GraphSettings As GraphDrawing2.GraphSettings, ByVal ValueType As Integer, ByVal Boolset As Boolean, ByVal unittype As Integer)

        Dim strXLabel As String
        ' ValueType 0 to 11 picks the label, and 7 and 8 give the same text. Every label from case
        ' 1 onward has StressUnit(unittype) appended. Any other ValueType leaves strXLabel
        ' unassigned, so XLabel is set to Nothing.
        Select Case ValueType
            Case 0 'TestTimeMin
                strXLabel = "Test Time (min)"
            Case 1 'AA
                strXLabel = "Log Time (AA)" & StressUnit(unittype)
            Case 2 'DCDT
                strXLabel = "Change in length (mm/DCDT)" & StressUnit(unittype)
            Case 3 'e1
                strXLabel = "Axial Displacement e1 (mm e1)" & StressUnit(unittype)
            Case 4 'uExcess
                strXLabel = "Excess Pore Pressure uExcess" & StressUnit(unittype)
            Case 5 'u
                strXLabel = "Pore Pressure Un" & StressUnit(unittype)
            Case 6 'AXIAL STRESS
                strXLabel = "Axial Stress σ1" & StressUnit(unittype)
            Case 7 '(e1) vs AXIAL STRESS
                strXLabel = "Axial Strain e1 (mm /mm)" & StressUnit(unittype)
            Case 8 '(e1) vs AXIAL STRESS
                strXLabel = "Axial Strain e1 (mm /mm)" & StressUnit(unittype)
            Case 9
                strXLabel = "Radial Stress σ3" & StressUnit(unittype)
            Case 10
                strXLabel = "p' kPa" & StressUnit(unittype)
            Case 11
                strXLabel = "q' kPa" & StressUnit(unittype)
        End Select

        GraphSettings.XLabel = strXLabel
        GraphSettings.YLabel = ""

        ' Xval and Ymin are read from index 1 upward. This matches the Get... arrays of this
        ' class, whose slot 0 stays at 0.
        Dim mm As Double, mm0 As Double, nn As Integer, vv0 As Double, vv As Double

        ' Each end of the X range is padded by ValMin. For example, Xval(1)=0, Xval(nn)=120 and
        ' ValMin=5 give Xmin -5 and Xmax 125. Xval needs at least two elements, or Xval(1) raises
        ' IndexOutOfRangeException.
        mm0 = Xval(1) - ValMin
        nn = Xval.GetUpperBound(0)
        mm = Xval(nn) + ValMin

        'FIND THE LARGEST VALUE OF DATA
        For i = 1 To nn
            ' vv0 starts at 0, so the peak never goes below 0. If all the data is negative, Ymax
            ' comes out as ValMax.
            vv0 = Math.Max(Ymin(i), vv0)
        Next
        ' The peak is rounded down to a multiple of ValMax and then one more step is added, so
        ' Ymax is always above the peak. For example, peak 37 with ValMax 10 gives Int(3.7)=3, so
        ' Ymax is 40. A peak of exactly 40 gives 50.
        vv = Int(vv0 / ValMax) * ValMax + ValMax
        ' The upper limit is capped at 88. For example, peak 95 with ValMax 10 gives 100, which
        ' becomes 88.
        vv = Math.Min(88, vv)

        Dim vv00 As Double
        ' The Y axis starts at zero whatever the data holds.
        vv00 = 0

        GraphSettings.Xmax = mm
        GraphSettings.Xmin = mm0

        GraphSettings.Ymax = vv
        GraphSettings.Ymin = vv00

        ' Style defaults. The comparisons evaluate as follows: grid on; legend, ticks, points and
        ' Enabled off. CBool(1) is True, so AutoScale and axis names are on.
        If Boolset Then

            GraphSettings.FramePen = New Pen(Color.Black)
            GraphSettings.AxisPen = New Pen(Color.Black)
            GraphSettings.FramePen.Width = PW(0)
            GraphSettings.AxisPen.Width = PW(0)
            GraphSettings.MinorGridPen = New Pen(Color.Gray)
            GraphSettings.ZeroLinePen = New Pen(Color.Gray)
            GraphSettings.MajorGridPen = New Pen(Color.LightGray)
            GraphSettings.TickPen = New Pen(Color.LightGray)

            GraphSettings.PlotWidth = 21
            GraphSettings.PlotHeight = 21

            GraphSettings.ShowGrid = (1 <> 0)

            GraphSettings.ShowLegend = (0 <> 0)

            GraphSettings.ShowTicks = (0 <> 0)
            GraphSettings.ShowPoints = (0 <> 0)
            GraphSettings.Enabled = (0 <> 0)
            GraphSettings.AutoScale = CBool(1)
            GraphSettings.ShowAxisNames = CBool(1)

            ' MinValue and Offset take mm2gf(10). MaxValue and Spacing take that value multiplied
            ' by PW(17).
            GraphSettings.MinValue = mm2gf(10)
            GraphSettings.Offset = mm2gf(10)
            GraphSettings.MaxValue = mm2gf(10) * PW(17)
            GraphSettings.Spacing = mm2gf(10) * PW(17)

        End If

    End Sub
    ''' <summary>
    ''' Returns an array of length Readings.Count. Indexes 1 to Count-1 take AxialStrain from
    ''' Readings(1) to Readings(Count-1). Index 0 stays 0, and Readings(0) is never read. For
    ''' example, 4 readings give {0, r1, r2, r3}. Empty Readings returns Nothing, so callers must
    ''' check before indexing.
    ''' </summary>
    Function GetAxialStrains() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).AxialStrain
        Next
        Return vals
    End Function


    ''' <summary>
    ''' Same layout as GetAxialStrains, for EffectiveStress1: slot 0 is 0, and empty Readings gives
    ''' Nothing.
    ''' </summary>
    Function GetEffectiveStress1s() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).EffectiveStress1
        Next
        Return vals
    End Function

    ''' <summary>
    ''' Same layout as GetAxialStrains, for EffectiveStress3.
    ''' </summary>
    Function GetEffectiveStress3s() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).EffectiveStress3
        Next
        Return vals
    End Function

    ''' <summary>
    ''' Same layout as GetAxialStrains, for Sigma1Total.
    ''' </summary>
    Function GetTotalStress1s() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).Sigma1Total
        Next
        Return vals
    End Function


    ''' <summary>
    ''' Same layout as GetAxialStrains, for Sigma3Total.
    ''' </summary>
    Function GetTotalStress3s() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).Sigma3Total
        Next
        Return vals
    End Function

    ''' <summary>
    ''' Same layout as GetAxialStrains, for each reading's DeviatorStress, not the class-level
    ''' DeviatorStress.
    ''' </summary>
    Function GetDeviatorStresses() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).DeviatorStress
        Next
        Return vals
    End Function

    ''' <summary>
    ''' Same layout as GetAxialStrains, for MeanStress.
    ''' </summary>
    Function GetMeanStresses() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).MeanStress
        Next
        Return vals
    End Function

    ''' <summary>
    ''' Same layout as GetAxialStrains, for TotalMeanStress.
    ''' </summary>
    Function GetTotalMeanStresses() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).TotalMeanStress
        Next
        Return vals
    End Function

    ''' <summary>
    ''' Same layout as GetAxialStrains. Inside the loop, Readings(i).OBLIQUITY is the reading's
    ''' member, not this function.
    ''' </summary>
    Function OBLIQUITY() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).OBLIQUITY
        Next
        Return vals
    End Function

    ''' <summary>
    ''' Same layout as GetAxialStrains, for PorePressure.
    ''' </summary>
    Function GetPoreStresses() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).PorePressure
        Next
        Return vals
    End Function

    ''' <summary>
    ''' Same layout as GetAxialStrains, for each reading's uExcess.
    ''' </summary>
    Function uExcess() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).uExcess
        Next
        Return vals
    End Function

    ''' <summary>
    ''' Same layout as GetAxialStrains, for TestTimeMin. The array can serve as Xval for
    ''' SetDefault_StatisticsGraphSettings, because both start at index 1.
    ''' </summary>
    Function TestTimeMin() As Double()
        If Readings.Count = 0 Then Return Nothing
        Dim nn0 As Integer
        nn0 = Readings.Count - 1
        Dim vals(nn0) As Double

        For i = 1 To nn0
            vals(i) = Readings(i).TestTimeMin
        Next
        Return vals
    End Function

    ''' <summary>
    ''' Scales test values in place by factors from nt. CohesionCoefficient scales the pressure
    ''' calibrations, the specimen stress, every reading's stresses and pore pressures, and the
    ''' failure values. D scales the DCDT and encoder calibrations, Diameter, Height, and each
    ''' reading's DCDT and PLATEN. L scales Depth. PoissonRatio scales the load-cell calibration and
    ''' LOAD. Area is scaled by CrossSectionArea. Because the values are multiplied in place, a
    ''' second call applies the factors again. AxialStrain, OBLIQUITY, TotalDeviatorStress,
    ''' eEncoder, the times and the READ_ values are never scaled.
    ''' </summary>
    Public Sub Convert_TestUnits(ByRef nt As UnitConversions.UnitConversion)

        CAL_CellPress *= nt.CohesionCoefficient 'kPa
        CAL_PorePress *= nt.CohesionCoefficient 'kPa

        CAL_DCDT *= nt.D
        CAL_LoadCell *= nt.PoissonRatio

        CAL_LoadFrameEncoder *= nt.D
        Depth *= nt.L
        Diameter *= nt.D
        Height *= nt.D

        SpecimenInitialStress *= nt.CohesionCoefficient
        For Each reading As TriaxialInstrumentReading In Readings

            reading.Area *= nt.CrossSectionArea
            reading.DCDT *= nt.D

            reading.LOAD *= nt.PoissonRatio
            reading.MeanStress *= nt.CohesionCoefficient

            reading.PLATEN *= nt.D

            reading.TotalMeanStress *= nt.CohesionCoefficient

            reading.DeviatorStress *= nt.CohesionCoefficient

            reading.EffectiveStress1 *= nt.CohesionCoefficient
            reading.Sigma1Total *= nt.CohesionCoefficient
            reading.EffectiveStress3 *= nt.CohesionCoefficient
            reading.Sigma3Total *= nt.CohesionCoefficient
            reading.PorePressure *= nt.CohesionCoefficient
            reading.uExcess *= nt.CohesionCoefficient
        Next

        Constants *= nt.CohesionCoefficient
        DeviatorStress *= nt.CohesionCoefficient
        EffectiveStress1AtFailure *= nt.CohesionCoefficient
        MajorTotalStressAtFailure *= nt.CohesionCoefficient
        EffectiveStress3AtFailure *= nt.CohesionCoefficient
        MinorTotalStressAtFailure *= nt.CohesionCoefficient
        ExcessPoreAtFailure *= nt.CohesionCoefficient
        PoreAtFailure *= nt.CohesionCoefficient

    End Sub
    ''' <summary>
    ''' Applies the same in-place scaling to the specimen stress, the readings and the failure
    ''' values. It leaves the calibration constants, Depth, Diameter, Height and each reading's LOAD
    ''' unchanged. Each reading's Area, DCDT and PLATEN are still scaled. Calling this after
    ''' Convert_TestUnits scales the shared fields twice.
    ''' </summary>
    Public Sub Convert_TestUnitsStress(ByRef nt As UnitConversions.UnitConversion)
        SpecimenInitialStress *= nt.CohesionCoefficient

        For Each reading As TriaxialInstrumentReading In Readings

            reading.Area *= nt.CrossSectionArea
            reading.DCDT *= nt.D

            reading.MeanStress *= nt.CohesionCoefficient

            reading.PLATEN *= nt.D

            reading.TotalMeanStress *= nt.CohesionCoefficient

            reading.DeviatorStress *= nt.CohesionCoefficient

            reading.EffectiveStress1 *= nt.CohesionCoefficient
            reading.Sigma1Total *= nt.CohesionCoefficient
            reading.EffectiveStress3 *= nt.CohesionCoefficient
            reading.Sigma3Total *= nt.CohesionCoefficient
            reading.PorePressure *= nt.CohesionCoefficient
            reading.uExcess *= nt.CohesionCoefficient
        Next

        Constants *= nt.CohesionCoefficient
        DeviatorStress *= nt.CohesionCoefficient
        EffectiveStress1AtFailure *= nt.CohesionCoefficient
        MajorTotalStressAtFailure *= nt.CohesionCoefficient
        EffectiveStress3AtFailure *= nt.CohesionCoefficient
        MinorTotalStressAtFailure *= nt.CohesionCoefficient
        ExcessPoreAtFailure *= nt.CohesionCoefficient
        PoreAtFailure *= nt.CohesionCoefficient

    End Sub
End Class
Partial Public Class TriaxialInstrumentReading

    ''' <summary>
    ''' Returns a new reading whose listed properties are set from this one. Any property left out
    ''' of the initializer keeps its default in the copy.
    ''' </summary>
    Function Clone() As TriaxialInstrumentReading
        Return New TriaxialInstrumentReading With {.TestTime = Me.TestTime, .TestTimeMin = Me.TestTimeMin, .DCDT = Me.DCDT, .LOAD = Me.LOAD, .PLATEN = Me.PLATEN, .EffectiveStress1 = Me.EffectiveStress1, .EffectiveStress3 = Me.EffectiveStress3, .Sigma1Total = Me.Sigma1Total, .Sigma3Total = Me.Sigma3Total, .TotalMeanStress = Me.TotalMeanStress, .TotalDeviatorStress = Me.TotalDeviatorStress, .MeanStress = Me.MeanStress, .DeviatorStress = Me.DeviatorStress, .PorePressure = Me.PorePressure, .uExcess = Me.uExcess, .AxialStrain = Me.AxialStrain, .eEncoder = Me.eEncoder, .Area = Me.Area, .OBLIQUITY = Me.OBLIQUITY, .READ_LOAD = Me.READ_LOAD, .READ_DCDT = Me.READ_DCDT, .READ_CELL = Me.READ_CELL, .READ_PORE = Me.READ_PORE, .READ_PLATTEN = Me.READ_PLATTEN}
    End Function

    ''' <summary>
    ''' Writes the reading as one element with local name iot in namespace ID, since the
    ''' two-argument WriteStartElement takes the local name first. Inside it goes one child per
    ''' value, under short tags: s1e for EffectiveStress1, pT for TotalMeanStress, q for
    ''' DeviatorStress, AA for Area. CStr formats with the current culture, so the decimal separator
    ''' follows the machine's settings. A reader must use the same tags and culture.
    ''' </summary>
    Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
        w.WriteStartElement("iot", ID)
        w.WriteElementString("TestTime", CStr(TestTime))
        w.WriteElementString("TestTimeMin", CStr(TestTimeMin))
        w.WriteElementString("DCDT", CStr(DCDT))
        w.WriteElementString("LOAD", CStr(LOAD))
        w.WriteElementString("PLATEN", CStr(PLATEN))
        w.WriteElementString("s1e", CStr(EffectiveStress1))
        w.WriteElementString("s3e", CStr(EffectiveStress3))
        w.WriteElementString("s1t", CStr(Sigma1Total))
        w.WriteElementString("s3t", CStr(Sigma3Total))
        w.WriteElementString("pT", CStr(TotalMeanStress))
        w.WriteElementString("qT", CStr(TotalDeviatorStress))
        w.WriteElementString("p", CStr(MeanStress))
        w.WriteElementString("q", CStr(DeviatorStress))
        w.WriteElementString("u", CStr(PorePressure))
        w.WriteElementString("uExcess", CStr(uExcess))
        w.WriteElementString("e1", CStr(AxialStrain))
        w.WriteElementString("eEncoder", CStr(eEncoder))
        w.WriteElementString("AA", CStr(Area))
        w.WriteElementString("OBLIQUITY", CStr(OBLIQUITY))
        w.WriteElementString("READ_LOAD", CStr(READ_LOAD))
        w.WriteElementString("READ_DCDT", CStr(READ_DCDT))
        w.WriteElementString("READ_CELL", CStr(READ_CELL))
        w.WriteElementString("READ_PORE", CStr(READ_PORE))
        w.WriteElementString("READ_PLATTEN", CStr(READ_PLATTEN))
        ' Closes the iot element, leaving the writer at the depth it had before the call.
        w.WriteEndElement()

    End Sub

End Class
End Module
