' Loads one soil layer's summary values from the child elements of an XML node into SoilLayer2's
' fields, then rescales some of them from the import units into the project's local units.
' ReadFromXML fills depth bounds, mean and standard deviation pairs, stress values and
' Correlations entries. ConvertUnitsFromImportToLocal changes those same fields in place, so it
' only affects imported data when called after reading. Calling it twice converts the current
' values again from the import codes. Unit codes come from BinaryResources.GetInt and the
' arithmetic from CptSounding.
Partial Module CptAnalysis

    Partial Public Class SoilLayer2


        ''' <summary>
        ''' Walks each direct child of xL and sets the field matched by its name. Elements with
        ''' other names are skipped, fields with no matching element keep their previous values, and
        ''' a repeated name leaves the last value. CDbl and CInt parse with the current culture and
        ''' throw on non-numeric text, and fields set before that element stay changed.
        ''' </summary>
        Sub ReadFromXML(ByRef xL As Xml.XmlNode)


            For Each xN As Xml.XmlNode In xL.ChildNodes

                ' LocalName drops any namespace prefix, so a prefixed element such as x:MeanQt
                ' still matches MeanQt.
                Select Case xN.LocalName
                    Case "StartDepth"
                        StartDepth = CDbl(xN.InnerText)
                    Case "EndDepth"
                        EndDepth = CDbl(xN.InnerText)
                    Case "MeanQt"
                        MeanQt = CDbl(xN.InnerText)
                    Case "StdDevQt"
                        StdDevQt = CDbl(xN.InnerText)
                    Case "MeanFriction"
                        MeanFriction = CDbl(xN.InnerText)
                    Case "StdDevFriction"
                        StdDevFriction = CDbl(xN.InnerText)
                    Case "MeanIc"
                        MeanIc = CDbl(xN.InnerText)
                    Case "SBTn"
                        ' CInt rounds fractional text to the nearest even integer rather than
                        ' truncating, so "2.5" gives 2.
                        SBTn = CInt(xN.InnerText)
                    Case "SBTnDescription"
                        SBTnDescription = xN.InnerText
                    Case "MeanKsbt"
                        MeanKsbt = CDbl(xN.InnerText)
                    Case "StdDevKsbt"
                        StdDevKsbt = CDbl(xN.InnerText)
                    Case "MeanN60"
                        MeanN60 = CDbl(xN.InnerText)
                    Case "StdDevN60"
                        StdDevN60 = CDbl(xN.InnerText)
                    Case "MeanEs"
                        MeanEs = CDbl(xN.InnerText)
                    Case "StdDevEs"
                        StdDevEs = CDbl(xN.InnerText)
                    Case "MeanDr"
                        MeanDr = CDbl(xN.InnerText)
                    Case "StdDevDr"
                        StdDevDr = CDbl(xN.InnerText)
                    Case "MeanPhi"
                        MeanPhi = CDbl(xN.InnerText)
                    Case "StdDevPhi"
                        StdDevPhi = CDbl(xN.InnerText)
                    Case "MeanM"
                        MeanM = CDbl(xN.InnerText)
                    Case "StdDevM"
                        StdDevM = CDbl(xN.InnerText)
                    Case "MeanG0"
                        MeanG0 = CDbl(xN.InnerText)
                    Case "StdDevG0"
                        StdDevG0 = CDbl(xN.InnerText)
                    Case "MeanSu"
                        MeanSu = CDbl(xN.InnerText)
                    Case "StdDevSu"
                        StdDevSu = CDbl(xN.InnerText)
                    Case "MeanSuRatio"
                        MeanSuRatio = CDbl(xN.InnerText)
                    Case "StdDevSuRatio"
                        StdDevSuRatio = CDbl(xN.InnerText)
                    Case "MeanOCR"
                        MeanOCR = CDbl(xN.InnerText)
                    Case "StdDevOCR"
                        StdDevOCR = CDbl(xN.InnerText)
                    Case "MeanGamma"
                        MeanGamma = CDbl(xN.InnerText)
                    Case "StdDevGamma"
                        StdDevGamma = CDbl(xN.InnerText)
                    Case "Ko"
                        Ko = CDbl(xN.InnerText)
                    Case "SVt"
                        SVt = CDbl(xN.InnerText)
                    Case "Ustatic"
                        Ustatic = CDbl(xN.InnerText)
                    Case "SVeffect"
                        SVeffect = CDbl(xN.InnerText)
                    ' The single-letter names and St store into Correlations members rather than
                    ' into the layer's own fields.
                    Case "a"
                        Correlations.ConeResistance = CDbl(xN.InnerText)
                    Case "b"
                        Correlations.SleeveFriction = CDbl(xN.InnerText)
                    Case "c"
                        Correlations.Qt = CDbl(xN.InnerText)
                    Case "d"
                        Correlations.PoreWaterPressure = CDbl(xN.InnerText)
                    Case "e"
                        Correlations.FrictionRatio = CDbl(xN.InnerText)
                    Case "f"
                        Correlations.NormalizedQt = CDbl(xN.InnerText)
                    Case "g"
                        Correlations.SampleDepth = CDbl(xN.InnerText)
                    Case "h"
                        Correlations.TotalStress = CDbl(xN.InnerText)
                    Case "i"
                        Correlations.EffectiveStress = CDbl(xN.InnerText)
                    Case "j"
                        Correlations.FrictionRatioPercent = CDbl(xN.InnerText)
                    Case "St"
                        Correlations.SoilSensitivity = CDbl(xN.InnerText)
                    Case "k"
                        Correlations.SoilBehaviorIndex = CDbl(xN.InnerText)
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Converts in place from the import unit codes in the arguments to local codes chosen by
        ''' the project's unit system. Length starts as GetInt(0) and soil and gamma as GetInt(3).
        ''' When AProject.UnitSystem equals GetInt(3), all three become GetInt(1). AProject is only
        ''' read.
        ''' </summary>
        Sub ConvertUnitsFromImportToLocal(AUnitsLength As Integer, AUnitsSoil As Integer, ASVUnits As Integer, AGammaUnits As Integer, ByRef AProject As ProjectInfoHelper.ProjectInfo2)
            Dim LUnitsLength As Integer = BinaryResources.GetInt(0)
            Dim LUnitsSoil As Integer = BinaryResources.GetInt(3)
            Dim LUnitsSV As Integer
            Dim LUnitsGamma As Integer = BinaryResources.GetInt(3)
            Select Case AProject.UnitSystem
                Case BinaryResources.GetInt(3)
                    LUnitsLength = BinaryResources.GetInt(1)
                    LUnitsSoil = BinaryResources.GetInt(1)
                    LUnitsGamma = BinaryResources.GetInt(1)
            End Select
            ' Assigned after the Select so that sleeve friction targets the same local code as the
            ' soil pressures, whichever branch ran.
            LUnitsSV = LUnitsSoil
            ' Both depth bounds use the same pair of codes, so StartDepth and EndDepth stay in one
            ' unit.
            StartDepth = CptSounding.ConvertLength(StartDepth, AUnitsLength, LUnitsLength)
            EndDepth = CptSounding.ConvertLength(EndDepth, AUnitsLength, LUnitsLength)
            ' Qt and cone resistance use the soil code pair. Sleeve friction uses ASVUnits and
            ' pore water pressure uses AGammaUnits, so each source code must describe the value it
            ' is paired with. The other Correlations entries and the mean, standard deviation and
            ' stress fields keep the units they were read in.
            Correlations.Qt = CptSounding.ConvertPressure(Correlations.Qt, AUnitsSoil, LUnitsSoil)
            Correlations.ConeResistance = CptSounding.ConvertPressure(Correlations.ConeResistance, AUnitsSoil, LUnitsSoil)
            Correlations.SleeveFriction = CptSounding.ConvertPressure(Correlations.SleeveFriction, ASVUnits, LUnitsSV)
            Correlations.PoreWaterPressure = CptSounding.ConvertPressure(Correlations.PoreWaterPressure, AGammaUnits, LUnitsGamma)
        End Sub
    End Class
End Module
