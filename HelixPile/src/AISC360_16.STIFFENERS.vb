Partial Module StiffenerDesignModule
    Partial Public Class StiffenerDesigner
        Public BoltCount As Integer
        Public Const ModeNone As Integer = 0
        Public Const ModeOne As Integer = 1
        Public Const ModeTwo As Integer = 2

        ''' <summary>
        ''' Διαστασιολόγηση διαγώνιου πλευρικού εγκάρσιου ελάσματος ενίσχυσης στο άκρο της πλατφόρμας. -- 2016 (LRFD)
        ''' </summary>
        Public Sub AutoDesignDiagStiffenerLRFD(ByRef WS As SteelConnection.ConnectionInput, ByVal PuStiff As Double, ByRef Strut As SteelConnection.ConnectionResults)
            Dim Hst As Double
            Dim Aw As Double
            Dim Fyw = WS.Beam.Fy : WS.IsLocked = CBool(BinaryResources.GetInt(1))
            'Calculate Allowable Web Crippling Load, Rn: 
            '1. Find the effective distance from the web toe of the fillet to the beam end, Db:
            Dim Db, DeltaWst As Double
            If PuStiff > BinaryResources.GetDouble(8) Then
                Try
                    Db = (EffectiveDb(WS, Strut) ^ BinaryResources.GetDouble(11) + (WS.Beam.D - BinaryResources.GetDouble(11) * WS.Beam.tf) ^ BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(17)
                Catch : End Try
                WS.IsLocked = CBool(BinaryResources.GetInt(0))
                'Calculate horizontal stiffener cross sectional area, (Ast,min)
                Strut.StiffStageSummary.AstMin = PuStiff / (BinaryResources.GetDouble(247) * Fyw)
                Hst = WS.Stiffener.Height
                'Calculate required stiffener thickness, tst
                DeltaWst = Strut.StiffStageSummary.AstMin / (BinaryResources.GetDouble(11) * Hst)
                Dim Rmin = Hst / DeltaWst, RminFactor As Double
                RminFactor = BinaryResources.GetDouble(201) / Fyw ^ BinaryResources.GetDouble(17)
                'If the ratio h / tst is greater than, 0.42es / sqrtfy, then Ast,min is increased as follows:
                If Rmin > RminFactor Then DeltaWst = Hst / RminFactor
                For ka = BinaryResources.GetInt(0) To BinaryResources.GetInt(27)
                    RminFactor = ka / BinaryResources.GetDouble(93)
                    If RminFactor < DeltaWst Then Continue For
                    DeltaWst = RminFactor
                    ka = BinaryResources.GetInt(28)
                Next
                Dim Wweld As Double
                Wweld = PuStiff / (Strut.WeldStrengthStrut.Fnw * BinaryResources.GetDouble(743) * Db * BinaryResources.GetDouble(15))
                For ka = BinaryResources.GetInt(2) To BinaryResources.GetInt(23)
                    RminFactor = ka / BinaryResources.GetDouble(487)
                    If RminFactor < Wweld Then Continue For
                    Wweld = RminFactor
                    ka = BinaryResources.GetInt(24)
                Next

                'Set Values
                WS.MainPlate.Width = Db
                WS.MainPlate.T = DeltaWst
                WS.MainPlate.Weld = Wweld
                Aw = Hst * DeltaWst * BinaryResources.GetDouble(11)
                'Update Warnings
                Dim wrntext = "As = " & Math.Round(Strut.StiffStageSummary.AstMin, BinaryResources.GetInt(2)) & " in.< A = "
                wrntext += TextDecoder.Decode("", 61725) & Math.Round(Db, BinaryResources.GetInt(2)) & Chr(215) & Math.Round(Hst, BinaryResources.GetInt(2)) & Chr(215) & Math.Round(DeltaWst, BinaryResources.GetInt(2)) & Chr(215) & Math.Round(Wweld, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62922)
                wrntext += " in. = " & Math.Round(Aw, BinaryResources.GetInt(3)) & " in2.; " & Chr(10)
                Strut.TextWarnings.Add(wrntext)
            End If
        End Sub

        ''' <summary>
        ''' Διαστασιολόγηση εγκάρσιου πλευρικού ελάσματος ενίσχυσης στο άκρο της πλατφόρμας. -- 2016 (ASD)
        ''' </summary>
        Public Sub ASDStiffenerDesign(ByRef WS As SteelConnection.ConnectionInput, ByVal Puc As Double, ByVal Pu As Double, ByVal Mu As Double, ByRef Strut As SteelConnection.ConnectionResults)
            Select Case WS.ProfileIndex - BinaryResources.GetInt(0)
                Case ModeNone
                    Strut.TextWarnings.Add("Automatic design of bearing stiffeners is disabled." & Chr(10))
                    Strut.UseStiffeners = CBool(BinaryResources.GetInt(1))
                Case ModeOne
                    Strut.TextWarnings.Add("Design of bearing stiffeners is selected to be performed automatically..." & Chr(10))
                    AutoDesignStiffenerASD(WS, Strut.Nbear, Puc, Pu, WS.Tolerance, Strut)
                Case ModeTwo
                    Strut.TextWarnings.Add("Verification of bearing stiffeners is selected to be performed..." & Chr(10))
                    CheckStiffenerASD(WS, Strut.Nbear, Puc, Pu, Mu, Strut)
            End Select
        End Sub

        Public Sub AutoDesignStiffenerASD(ByRef WS As SteelConnection.ConnectionInput, ByVal Puf As Double, ByVal Puc As Double, ByVal Pu As Double, ByVal Vu As Double, ByRef Strut As SteelConnection.ConnectionResults)
            Dim useStiff As Boolean, Bmin As Double, Cw As Double
            Dim Hst As Double, Wst As Double

            Dim wrntext As String = ""
            Strut.UseStiffeners = CBool(BinaryResources.GetInt(1))
            'Check if stiffeners are required
            For Each stiff In Strut.STIFFEQ
                If stiff.StiffenersRequired = BinaryResources.GetInt(0) Then
                    useStiff = CBool(BinaryResources.GetInt(0))
                    Strut.UseStiffeners = CBool(BinaryResources.GetInt(0))
                End If
            Next
            If Not useStiff Then
                'Calculate Flange local rotation capacity:
                wrntext += "As there are no projecting elements, a calculation of local rotation capacity (Menablemd) is not required." & Chr(10)
                wrntext += "It is assumed that the angle between the beam flanges is equal to zero." & Chr(10)
            Else
                'Calculate minimum required stiffener height - AISC 360_16[J.10.8]
                'Bmin = the projection beyond the flange bf of the beam or girder connected to the flanges of the column
                If Not WS.IsRigid Then
                    Select Case WS.SectionIndex
                        Case BinaryResources.GetInt(0)
                            Bmin = WS.SecondaryBeam.bf / Math.Cos(CInt(WS.HasFlangeStiffener) * WS.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                        Case BinaryResources.GetInt(3)
                            Bmin = WS.SecondaryBeam.bf / Math.Cos(CInt(WS.HasFlangeStiffener) * WS.PlateOffset * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                            Dim SLength = WS.SecondaryBeam.D / Math.Cos(CInt(WS.HasWebStiffener) * WS.PlateGap * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                            Bmin = Math.Max(Bmin, SLength)
                    End Select
                    Bmin = Math.Min(Bmin, WS.Beam.bf)
                End If
                'Limiting value of Β where yielding occurs in the beam flange without buckling of the stiffener
                '1. Calculate Stiffener height, Hst -- AISC 360_16[Eq.J10-20]
                Hst = Bmin / BinaryResources.GetDouble(43) - WS.Beam.tw / BinaryResources.GetDouble(11)
                WS.Stiffener.Height = Hst
                'Find the minimum required thickness (stiffener thickness) t as the smallest whole number of 16ths , Hst will be determined on the basis of using this thickness in the beam or column web
                'using the Thickness equation (AISC Manual Table F1.1), but in no case shall this thickness be less than 1/4 in.
                '2. Calculate Stifeners minimum thickness, Hst -- AISC 360_16[Eq.J10-22, Eq.J10-28]
                Cw = BinaryResources.GetDouble(17) * WS.SecondaryBeam.tf / Math.Cos(CInt(WS.HasWebStiffener) * WS.PlateGap)
                Hst = WS.Stiffener.Height * WS.Beam.Fy ^ BinaryResources.GetDouble(17) / BinaryResources.GetDouble(201)
                Hst = Math.Max(Cw, Hst)
                WS.Stiffener.T = BinaryResources.GetDouble(491)
                Do While WS.Stiffener.T < Hst
                    WS.Stiffener.T = WS.Stiffener.T + BinaryResources.GetDouble(467)
                Loop
                'Calculate minimum required width of stiffener.
                '3. Calculate Stifener Min width, Wmin 
                '3.1. Use as minimum required width that of the column flange connected to the stiffener.
                '3.2. For column flanges :
                '3.2.1. For minimum required width that of the beam flange connected to the stiffener.
                '4. For not welded webs use the minimum value wst / w st <= 0.4x[ha / fyw*(sqrt(fy)]
                Wst = BinaryResources.GetDouble(8)
                For Each stiffsq In Strut.STIFFEQ
                    Select Case stiffsq.Equation
                        Case Is <= BinaryResources.GetInt(18)
                            If stiffsq.StiffenerForceReqT > BinaryResources.GetDouble(8) Or stiffsq.StiffenerForceReqC > BinaryResources.GetDouble(8) Then
                                'Define minimum required width of stiffener:
                                'Use as minimum required width that of the    beam flange connected.
                                Wst = Math.Max(Wst, (WS.Beam.D - BinaryResources.GetDouble(11) * WS.Beam.tf) / BinaryResources.GetDouble(11))
                            End If
                        Case BinaryResources.GetInt(19)
                            If stiffsq.StiffenerForceReqT > BinaryResources.GetDouble(8) Or stiffsq.StiffenerForceReqC > BinaryResources.GetDouble(8) Then
                                Wst = Math.Max(Wst, WS.Beam.D - BinaryResources.GetDouble(11) * WS.Beam.tf)
                            End If
                    End Select
                Next
                WS.Stiffener.Width = Wst
                Strut.StiffenerRes.Wmin = Wst
                Strut.StiffenerRes.OK = CBool(BinaryResources.GetInt(1))
                'Calculate required weld cross-sectional area, (Aw)
                For iw = BinaryResources.GetInt(1) To BinaryResources.GetInt(17)
                    Wst = BinaryResources.GetDouble(491) + BinaryResources.GetDouble(490) * iw
                    WS.Stiffener.Weld = Wst
                    CheckStiffenerASD(WS, Puf, Puc, Pu, Vu, Strut)
                    If Strut.StiffenerRes.OK Then Exit For
                    WS.Stiffener.Width = WS.Stiffener.Width + (WS.Beam.D - WS.Beam.tf * BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15)
                    If WS.Stiffener.Width > (WS.Beam.D - WS.Beam.tf * BinaryResources.GetDouble(11)) Then WS.Stiffener.Width = WS.Beam.D - WS.Beam.tf * BinaryResources.GetDouble(11)
                Next
                If Strut.StiffenerRes.OK Then
                    For ih = BinaryResources.GetInt(1) To BinaryResources.GetInt(21)
                        CheckStiffenerASD(WS, Puf, Puc, Pu, Vu, Strut)
                        If Strut.StiffSummary.OK Then
                            ih = BinaryResources.GetInt(21)
                        Else
                            WS.Stiffener.Height = WS.Stiffener.Height + WS.Beam.bf / BinaryResources.GetDouble(93)
                            WS.Stiffener.Height = Math.Round(WS.Stiffener.Height / BinaryResources.GetDouble(1), BinaryResources.GetInt(1)) * BinaryResources.GetDouble(1)
                            If WS.Stiffener.Height > (WS.Beam.bf - WS.Beam.tw) / BinaryResources.GetDouble(11) Then WS.Stiffener.Height = (WS.Beam.bf - WS.Beam.tw) / BinaryResources.GetDouble(11)
                            WS.Stiffener.T = WS.Stiffener.T + BinaryResources.GetDouble(467)
                        End If
                    Next
                    WS.Stiffener.Height = Math.Round(WS.Stiffener.Height, BinaryResources.GetInt(3))
                End If
                If Strut.StiffenerRes.OK Then
                    wrntext += "Calculating, At = " & WS.Stiffener.Weld & TextDecoder.Decode("", 63513)
                Else
                    Strut.StiffSummary.OK = CBool(BinaryResources.GetInt(1))
                    wrntext += "Calculating, At = " & WS.Stiffener.Weld & TextDecoder.Decode("", 63513)
                End If
                If Strut.StiffSummary.OK Then
                    wrntext += "Thus, ASD stiffeners with dimensions: " & WS.Stiffener.Width & Chr(215) & Math.Round(WS.Stiffener.Height, BinaryResources.GetInt(3)) & Chr(215) & WS.Stiffener.T & TextDecoder.Decode("", 63513)
                Else
                    wrntext += "So, the stiffener's strength was deemed to be inadequate..." & Chr(10)
                    If Not Strut.StiffenerRes.OK Then wrntext += "Web yielding is no state limit that controls..." & Chr(10)
                    wrntext += "Thus, ASD stiffeners with dimensions: " & WS.Stiffener.Width & Chr(215) & Math.Round(WS.Stiffener.Height, BinaryResources.GetInt(3)) & Chr(215) & WS.Stiffener.T & TextDecoder.Decode("", 63513)
                End If
            End If
            Strut.TextWarnings.Add(wrntext)
            For Each sSt In Strut.STIFFEQ
                If sSt.Equation = BinaryResources.GetInt(21) Then
                    AutoDesignDiagStiffenerASD(WS, sSt.StiffenerForceReqC, Strut) : Exit For
                End If
            Next
        End Sub

    End Class
End Module
