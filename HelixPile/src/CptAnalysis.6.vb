' Holds per-layer CPT statistics for SoilLayer2 and moves them between instances and a delimited
' text form. Copy transfers the depth, SBTn and mean/standard-deviation values from one layer into
' another. ToString writes the fields in a fixed order, joined by the caller's separator.
' FromString reads them back in that same order from a shared Position in a larger text, so the
' two field lists must stay in step. A second group of stress values and Correlations entries is
' written and read only when the Version argument reaches a threshold from BinaryResources, so
' both sides have to be given the same version.
Partial Module CptAnalysis

    Partial Public Class SoilLayer2

        ''' <summary>
        ''' Copies depths, color, SBTn data and every mean/standard-deviation pair from C1 into C2.
        ''' Ko, SVt, Ustatic, SVeffect and Correlations are not assigned, so C2 keeps its own values
        ''' for those. C2 must already refer to an instance, because the code sets its members
        ''' rather than creating a new object.
        ''' </summary>
        Public Sub Copy(ByVal C1 As SoilLayer2, ByRef C2 As SoilLayer2)
            C2.StartDepth = C1.StartDepth
            C2.EndDepth = C1.EndDepth
            C2.Color = C1.Color
            C2.MeanQt = C1.MeanQt
            C2.MeanFriction = C1.MeanFriction
            C2.StdDevQt = C1.StdDevQt
            C2.StdDevFriction = C1.StdDevFriction
            C2.MeanIc = C1.MeanIc
            C2.SBTn = C1.SBTn
            C2.SBTnDescription = C1.SBTnDescription
            C2.MeanKsbt = C1.MeanKsbt
            C2.StdDevKsbt = C1.StdDevKsbt
            C2.MeanN60 = C1.MeanN60
            C2.StdDevN60 = C1.StdDevN60
            C2.MeanEs = C1.MeanEs
            C2.StdDevEs = C1.StdDevEs
            C2.MeanDr = C1.MeanDr
            C2.StdDevDr = C1.StdDevDr
            C2.MeanPhi = C1.MeanPhi
            C2.StdDevPhi = C1.StdDevPhi
            C2.MeanM = C1.MeanM
            C2.StdDevM = C1.StdDevM
            C2.MeanG0 = C1.MeanG0
            C2.StdDevG0 = C1.StdDevG0
            C2.MeanSu = C1.MeanSu
            C2.StdDevSu = C1.StdDevSu
            C2.MeanSuRatio = C1.MeanSuRatio
            C2.StdDevSuRatio = C1.StdDevSuRatio
            C2.MeanOCR = C1.MeanOCR
            C2.StdDevOCR = C1.StdDevOCR
            C2.MeanGamma = C1.MeanGamma
            C2.StdDevGamma = C1.StdDevGamma
        End Sub

        ''' <summary>
        ''' Builds the text in the function's return variable, which starts as Nothing and
        ''' concatenates as an empty string. The order here is the record layout that FromString
        ''' reads, with EndDepth written before StartDepth. Moving or adding a field therefore means
        ''' changing both methods the same way. Numbers become text through the implicit conversion
        ''' of the &amp; operator.
        ''' </summary>
        Public Function ToString(ByRef Separator As String, ByRef Version As Double) As String
            ToString = ToString & EndDepth & Separator
            ToString = ToString & Color & Separator
            ToString = ToString & MeanDr & Separator
            ToString = ToString & MeanEs & Separator
            ToString = ToString & MeanFriction & Separator
            ToString = ToString & MeanG0 & Separator
            ToString = ToString & MeanGamma & Separator
            ToString = ToString & MeanIc & Separator
            ToString = ToString & MeanKsbt & Separator
            ToString = ToString & MeanM & Separator
            ToString = ToString & MeanN60 & Separator
            ToString = ToString & MeanOCR & Separator
            ToString = ToString & MeanPhi & Separator
            ToString = ToString & MeanQt & Separator
            ToString = ToString & MeanSu & Separator
            ToString = ToString & MeanSuRatio & Separator
            ToString = ToString & SBTn & Separator
            ' An empty description is replaced on the layer itself, not only in the output, so
            ' after this call the object no longer holds an empty SBTnDescription.
            If SBTnDescription = "" Then
                SBTnDescription = TextDecoder.Decode("", 62466)
            End If
            ToString = ToString & SBTnDescription & Separator
            ToString = ToString & StartDepth & Separator
            ToString = ToString & StdDevDr & Separator
            ToString = ToString & StdDevEs & Separator
            ToString = ToString & StdDevFriction & Separator
            ToString = ToString & StdDevG0 & Separator
            ToString = ToString & StdDevGamma & Separator
            ToString = ToString & StdDevKsbt & Separator
            ToString = ToString & StdDevM & Separator
            ToString = ToString & StdDevN60 & Separator
            ToString = ToString & StdDevOCR & Separator
            ToString = ToString & StdDevPhi & Separator
            ToString = ToString & StdDevQt & Separator
            ToString = ToString & StdDevSu & Separator
            ' The last base field is followed by a decoded string instead of Separator, closing
            ' the first group. FromString reads this field up to a character taken from
            ' BinaryResources.GetInt(24), and the two endings have to line up for parsing to
            ' continue at the right place.
            ToString = ToString & StdDevSuRatio & TextDecoder.Decode("", 61546)
            ' The stress values and Correlations fields are appended only when Version is at or
            ' above the threshold, so a record written with a lower version holds just the base
            ' group.
            If Version >= BinaryResources.GetDouble(4152) Then
                ToString = ToString & Ko & Separator
                ToString = ToString & SVt & Separator
                ToString = ToString & Ustatic & Separator
                ' SVeffect closes the stress group with the same decoded ending as the base group,
                ' after which the twelve Correlations values follow.
                ToString = ToString & SVeffect & TextDecoder.Decode("", 61546)
                ToString = ToString & Correlations.EffectiveStress & Separator
                ToString = ToString & Correlations.TotalStress & Separator
                ToString = ToString & Correlations.FrictionRatioPercent & Separator
                ToString = ToString & Correlations.SleeveFriction & Separator
                ToString = ToString & Correlations.SoilBehaviorIndex & Separator
                ToString = ToString & Correlations.ConeResistance & Separator
                ToString = ToString & Correlations.Qt & Separator
                ToString = ToString & Correlations.NormalizedQt & Separator
                ToString = ToString & Correlations.SampleDepth & Separator
                ToString = ToString & Correlations.FrictionRatio & Separator
                ToString = ToString & Correlations.SoilSensitivity & Separator
                ' PoreWaterPressure ends the record with the group ending rather than Separator.
                ToString = ToString & Correlations.PoreWaterPressure & TextDecoder.Decode("", 61546)
            End If

        End Function

        ''' <summary>
        ''' Fills this layer from Text, starting at Position. Position is passed by reference into
        ''' every read so the reads can work through the record field by field, and the caller's
        ''' variable is what a following read would start from. Separator and Version need to be the
        ''' ones ToString was given when the text was written.
        ''' </summary>
        Public Sub FromString(ByRef Text As String, ByRef Position As Integer, ByRef Separator As String, ByRef Version As Double)
            ' The order of these reads is the layout ToString writes, and a read out of order
            ' would shift every later value into the wrong field.
            EndDepth = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            Color = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanDr = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanEs = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanFriction = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanG0 = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanGamma = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanIc = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanKsbt = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanM = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanN60 = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanOCR = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanPhi = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanQt = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanSu = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MeanSuRatio = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            SBTn = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            SBTnDescription = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StartDepth = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevDr = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevEs = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevFriction = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevG0 = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevGamma = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevKsbt = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevM = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevN60 = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevOCR = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevPhi = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevQt = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            StdDevSu = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            ' The base group ends at the character from BinaryResources.GetInt(24) rather than at
            ' Separator, which has to line up with the ending ToString writes after StdDevSuRatio.
            StdDevSuRatio = UnitConversions.GetTextToCharNew(Text, Position, ChrW(BinaryResources.GetInt(24)))
            ' Only records written with Version at or above the same threshold contain the extra
            ' group. For lower versions, Ko, SVt, Ustatic, SVeffect and Correlations keep whatever
            ' values they had before the call.
            If Version >= BinaryResources.GetDouble(4152) Then
                Ko = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                SVt = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Ustatic = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                ' SVeffect is read up to the group-ending character, mirroring the writer, which
                ' closes the stress group after this value.
                SVeffect = UnitConversions.GetTextToCharNew(Text, Position, ChrW(BinaryResources.GetInt(24)))
                ' The twelve Correlations values follow in the same order ToString emits them,
                ' starting with EffectiveStress.
                Correlations.EffectiveStress = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Correlations.TotalStress = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Correlations.FrictionRatioPercent = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Correlations.SleeveFriction = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Correlations.SoilBehaviorIndex = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Correlations.ConeResistance = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Correlations.Qt = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Correlations.NormalizedQt = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Correlations.SampleDepth = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Correlations.FrictionRatio = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                Correlations.SoilSensitivity = UnitConversions.GetTextToCharNew(Text, Position, Separator)
                ' The last Correlations value is read up to the group-ending character, as the
                ' writer closes the record after PoreWaterPressure.
                Correlations.PoreWaterPressure = UnitConversions.GetTextToCharNew(Text, Position, ChrW(BinaryResources.GetInt(24)))
            End If

        End Sub

    End Class

End Module
