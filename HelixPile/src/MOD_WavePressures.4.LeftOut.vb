' Works out the wave pressure block on a pile for one stage and stores it in a result record,
' optionally scaled by a load factor. CalculateWavePressures reads the ground and water levels at
' the pile, picks an active side from the stage's wave settings, and asks WaterTypeDirectionLeft
' or WaterTypeDirectionRight whether that side gets high, retreating or no wave pressure. It then
' fills the record from the values computed by GenerateWavePressureBaseValues. Steps are logged to
' the formula builder as they happen.
Imports HelixPile.MOD_PileCapResults

Partial Module MOD_WavePressures

    Partial Public Class WaveAnalysisSettings

#Region "Properties"


#End Region


        ''' <summary>
        ''' Calculates wave pressures on the pile by the waves to the left and right based on the given stage settings.
        ''' </summary>
        ''' <param name="MyN">Stage number.</param>
        ''' <param name="DS">Design section containing all stage data and project information.</param>
        ''' <param name="P">Helical_Pile object containing pile data.</param>
        ''' <param name="MyXML">MyXML_Result object for storing XML output.</param>
        ''' <param name="Wres">WaveResult object for storing wave pressure results.</param>
        ''' <param name="AmplifyWavePressures">Indicates whether wave pressures are amplified.</param>
        ''' <param name="tempUserCode">Soil code used for the wave factor.</param>
        ''' <param name="UseStandardFactor">Indicates whether a standard factor is used.</param>
        ''' <param name="StandardFactor">Standard factor used for amplification.</param>
        Public Sub CalculateWavePressures(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef P As Helical_Pile, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef Wres As DeformationPlotHelpers.PileRecord, AmplifyWavePressures As Boolean, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, UseStandardFactor As Boolean, StandardFactor As Double)

            ' Without the quay module nothing runs and Wres keeps whatever values it already held.
            If EnableQuayModule Then

                ' MyN indexes DS.Stages directly, so it must be a valid key of that collection.
                Dim ST As StageListHelpers.StageSettings = DS.Stages(MyN)

                'Get general data
                Dim Input As New List(Of SlabReinforcement.SlabPoint)
                Input.Add(New SlabReinforcement.SlabPoint With {.X = P.X, .Y = P.Y, .Z = P.Z})
                ' Both sides share one ground level and one water level, both taken at the pile's
                ' X position.
                Dim ELGL As Double = ModMain.Y_Surface(MyN, Input(0).X, DS.Stages(MyN))
                Dim ELGR As Double = ELGL
                ' A pile whose Z is at or below the ground surface gets no wave pressure and no
                ' log output.
                If P.Z <= Math.Min(ELGR, ELGL) Then Exit Sub

                Dim ELwL As Double = MODwater.Y_water(MyN, DS.Stages(MyN).WaterData, Input(0).X, P.X)
                Dim ELwR As Double = ELwL

                'Show in xml
                With MyXML
                    .Add_SimpleText("Examine wave pressures for stage " & ST.Name)
                    ' Levels are rounded to three decimals only for display; the unrounded values
                    ' feed the calculation.
                    .Add_SimpleEqual("EL", "wL", Math.Round(ELwL, 3), DS.ProjectInfo.UnitL & " water level of left side")
                    .Add_SimpleEqual("EL", "wR", Math.Round(ELwR, 3), DS.ProjectInfo.UnitL & " water level of right side")
                End With

                'Assign active side
                Dim ActiveSideL As Boolean = False
                Dim ActiveSideR As Boolean = False
                ' At most one side is processed: Side 0, 1 or 3 selects the left, Side 2 the
                ' right, and any other value selects neither. Because of this, the shared fields
                ' Spacing, Height, Depth, Radius and Thickness are written by one branch at most.
                Select Case ST.WaveSettings.Side
                    Case 0, 1, 3 : ActiveSideL = True
                    Case 2 : ActiveSideR = True
                End Select

                If ActiveSideL Then
                    ' The wave type comes from this object's Side and WaveType settings, not from
                    ' ST.WaveSettings, so the two can disagree.
                    Dim TypeL As Integer = WaterTypeDirectionLeft(ST)

                    ' Skipping type 0 avoids computing base values and writing any pressure fields
                    ' for an inactive side.
                    If TypeL <> 0 Then

                        'Get wave pressure data
                        Dim wpELTOP As Double
                        Dim wpELMAX As Double
                        Dim wpELBOT As Double
                        Dim wpP1MAX As Double
                        Dim wpP2BASE As Double

                        Dim wpP1MAXLow As Double
                        Dim wpELMAXLow As Double
                        Dim wpP2BASELow As Double

                        Dim pressure_left As Double
                        Dim pressure_leftBaseIfUplift As Double

                        ' The -1 argument marks the left direction; every wp* and pressure_* local
                        ' is an output filled by this call.
                        GenerateWavePressureBaseValues(MyN, DS, P, ELwL, ELGL, MyXML, -1, wpELTOP, wpELMAX, wpELBOT, wpP1MAX, wpP2BASE, wpP1MAXLow, wpELMAXLow, Me.DesignMethod, wpP2BASELow, pressure_left, pressure_leftBaseIfUplift)

                        Select Case TypeL
                            Case -1 'Low wave pressures

                                If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Apply retreating wave pressures on left side")

                                'Set data
                                Wres.Spacing = wpELMAXLow
                                Wres.Height = wpELBOT
                                Wres.Depth = ELwL

                                ' Retreating pressures are stored with the opposite sign to the
                                ' high-wave case. For example, a low maximum of 12 is stored as
                                ' Radius = -12.
                                Wres.Radius = -wpP1MAXLow
                                Wres.Thickness = -wpP2BASELow
                                ' The base value keeps its computed sign only when uplift is
                                ' assumed; otherwise it is negated.
                                If LowWaveBaseAssumeUplift = False Then pressure_leftBaseIfUplift *= -1
                                Wres.Scale = pressure_leftBaseIfUplift

                            ' Type 0 is already excluded by the check above, so this case is never
                            ' reached here.
                            Case 0 'No influence
                            Case 1 'High wave pressures

                                If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Apply high wave pressures on left side")

                                'Set data
                                Wres.Spacing = wpELMAX
                                Wres.Height = wpELBOT
                                ' High waves extend up to the crest elevation wpELTOP, whereas
                                ' retreating waves stop at the still water level.
                                Wres.Depth = wpELTOP

                                Wres.Radius = wpP1MAX
                                Wres.Thickness = wpP2BASE

                                ' The left side writes its base pressure to Scale, while the right
                                ' side writes its base pressure to Bias.
                                Wres.Scale = pressure_left
                        End Select
                    End If
                End If

                If ActiveSideR Then
                    Dim TypeR As Integer = WaterTypeDirectionRight(ST)
                    If TypeR <> 0 Then

                        'Get wave pressure data
                        Dim wpELTOP As Double
                        Dim wpELMAX As Double
                        Dim wpELBOT As Double
                        Dim wpP1MAX As Double
                        Dim wpP2BASE As Double

                        Dim wpP1MAXLow As Double
                        Dim wpELMAXLow As Double
                        Dim wpP2BASELow As Double

                        Dim pressure_right As Double
                        Dim pressure_rightBaseIfUplift As Double

                        ' This mirrors the left branch, with direction 1 and the right-side
                        ' levels.
                        GenerateWavePressureBaseValues(MyN, DS, P, ELwR, ELGR, MyXML, 1, wpELTOP, wpELMAX, wpELBOT, wpP1MAX, wpP2BASE, wpP1MAXLow, wpELMAXLow, Me.DesignMethod, wpP2BASELow, pressure_right, pressure_rightBaseIfUplift)

                        Select Case TypeR
                            Case -1 'Low wave pressures

                                If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Apply retreating wave pressures on right side")

                                'Set data
                                Wres.Spacing = wpELMAXLow
                                Wres.Height = wpELBOT
                                ' ELwL is used here, but ELwR was set equal to it earlier, so the
                                ' value is the same.
                                Wres.Depth = ELwL

                                Wres.Radius = -wpP1MAXLow
                                Wres.Thickness = -wpP2BASELow

                                If LowWaveBaseAssumeUplift = False Then pressure_rightBaseIfUplift *= -1
                                Wres.Bias = pressure_rightBaseIfUplift
                            Case 0 'No influence
                            Case 1 'High wave pressures
                                If MyXML IsNot Nothing Then MyXML.Add_SimpleText("Apply high wave pressures on right side")

                                'Set data
                                Wres.Spacing = wpELMAX
                                Wres.Height = wpELBOT
                                Wres.Depth = wpELTOP

                                Wres.Radius = wpP1MAX
                                Wres.Thickness = wpP2BASE

                                Wres.Bias = pressure_right
                        End Select
                    End If
                End If

                'Consider amplification factor
                If AmplifyWavePressures Then
                    ' The factor is read from the first load case only.
                    Dim mult As Double = tempUserCode.Cases(0).ReturnWaveFactorUnfavorable(False, True)
                    Dim mult_extra As Double = mult
                    ' Dividing by StandardFactor gives the extra factor beyond the standard one.
                    ' For example, a wave factor of 1.5 with a standard factor of 1.25 gives 1.2.
                    If UseStandardFactor Then
                        mult *= 1 / StandardFactor
                        mult_extra *= 1 / StandardFactor
                    End If
                    If MyXML IsNot Nothing Then MyXML.Add_SimpleEqual("LF", "wave.pressures", Math.Round(mult, 3), " multiplier for waver pressures")
                    ' Only the pressure values are scaled; the elevations in Spacing, Height and
                    ' Depth stay unchanged.
                    Wres.Radius *= mult
                    Wres.Thickness *= mult
                    Wres.Scale *= mult_extra
                    Wres.Bias *= mult_extra
                End If

            End If
        End Sub

#Region "Special cases"

        ''' <summary>
        ''' Returns the wave type on the left side: -1 = retreating, 1 = high, 0 = inactive.
        ''' </summary>
        ''' <param name="ST">The stage to which to apply.</param>
        Public Function WaterTypeDirectionLeft(ByRef ST As StageListHelpers.StageSettings) As Integer
            ' Returns 1 for high, -1 for retreating and 0 for inactive. When Side is 0, the left
            ' side is high if DR_Side is zero or negative and retreating otherwise, always the
            ' opposite of the right side.
            Select Case Side
                Case 0 : Return If(ST.DR_Side <= 0, 1, -1)
                Case 1
                    ' A WaveType other than 0 or 1 drops out of the inner Select and reaches the
                    ' final Return 0.
                    Select Case WaveType
                        Case 0 : Return -1 'Retreating
                        Case 1 : Return 1 'High
                    End Select
                Case 2 : Return 0 'Always left is non-active
                Case 3
                    ' Side 3 reads WaveTypeLeft, the same setting WaterTypeDirectionRight uses for
                    ' this case.
                    Select Case WaveTypeLeft
                        Case 0
                            Return -1 'Retreating
                        Case 1
                            Return 1 'High
                    End Select
            End Select
            Return 0 'Inactive
        End Function

        ''' <summary>
        ''' Returns the wave type on the right side: -1 = retreating, 1 = high, 0 = inactive.
        ''' </summary>
        ''' <param name="ST">The current stage.</param>
        Public Function WaterTypeDirectionRight(ByVal ST As StageListHelpers.StageSettings) As Integer
            ' This mirrors WaterTypeDirectionLeft. For example, with Side 0 and DR_Side = -1, the
            ' right side returns -1 while the left side returns 1.
            Select Case Side
                Case 0 : Return If(ST.DR_Side <= 0, -1, 1)
                Case 1 : Return 0 'Always right is non-active
                Case 2
                    Select Case WaveType
                        Case 0 : Return -1 'Retreating
                        Case 1 : Return 1 'High
                    End Select
                Case 3
                    ' When Side is 3, both directions read WaveTypeLeft, so both return the same
                    ' type.
                    Select Case WaveTypeLeft
                        Case 0
                            Return -1 'Retreating
                        Case 1
                            Return 1 'High
                    End Select
            End Select
            ' Any Side outside 0 to 3, or an unmatched wave type, ends up here as inactive.
            Return 0 'Inactive
        End Function

#End Region
    End Class


End Module
