Module MOD_WallResults

    ''' <summary>
    ''' All arrays are public, so callers write into them directly after sizing. RES holds the
    ''' elevations (EL), the stage lists (iExc, iSUR) and the beam forces. Nd, Find_iAtEL and every
    ''' integral here read RES.EL, so it must be filled before any of them is used.
    ''' </summary>
    Public Class WallResults
        ''' <summary>
        ''' CalculateTotalForceXY multiplies the per-length thrusts by S, and per-unit-length
        ''' envelopes divide by S; an S of zero therefore yields Infinity or NaN in those envelopes.
        ''' </summary>
        Public S As Double
        Public Sact As Double
        Public Spass As Double
        Public Swater As Double
        ''' <summary>
        ''' Holds one flag per stage. RedimWallResults resizes it with Preserve, so flags already
        ''' set survive for the stages that still exist.
        ''' </summary>
        Public BaseWallIsActive() As Boolean

        Public iPass As Integer

        ''' <summary>
        ''' Indexed [node, stage]. CopyTo copies it cell by cell together with the beam results.
        ''' </summary>
        Public EI(,) As Double

        Public BMSTL_Check As SteelBeamXml.BeamCheckData
        Public RT_Istem As Integer
        ''' <summary> For eatch node i bending stiffness [kN.m] </summary>
        Public WI(,) As Double
        Public WJ(,) As Double
        Public WIL(,) As Double
        Public WJL(,) As Double
        Public TpresI(,) As Double
        Public TpresJ(,) As Double
        Public QpresI(,) As Double
        Public QpresJ(,) As Double
        Public ArchPressI(,) As Double
        Public ArchPressJ(,) As Double
        ''' <summary>
        ''' TotalStressAtNode adds WpresL at the node itself, with no I/J split.
        ''' </summary>
        Public WpresL(,) As Double
        Public WpresR(,) As Double
        Public HTL(,) As Double
        Public HTR(,) As Double
        Public Wnet(,) As Double
        Public SvTL(,) As Double
        Public SvTR(,) As Double
        Public SvL(,) As Double
        Public SvR(,) As Double
        'THREE 3rd INDEX CORRESPOND TO : [Time0 , Time1Static (imposed displ), Time2Dynamic (imposed displ] 
        Public Sur(,,) As Double
        'water Forces
        Public uWaveL(,) As Double
        Public uWaveR(,) As Double
        Public uFlowL(,) As Double
        Public uFlowR(,) As Double
        'SEISMIC Pressure
        Public EQI(,) As Double
        Public EQJ(,) As Double
        ''' <summary>
        ''' EarthquakeLinearPressureThrust and TotalStressAtNode always add each w-suffixed array to
        ''' its plain partner, so each pair acts as one seismic pressure.
        ''' </summary>
        Public EQIw(,) As Double
        Public EQJw(,) As Double
        Public DXmax As Double
        Public DXmin As Double
        Public iST_DXmax As Integer
        Public iST_DXmin As Integer
        Public SpLI() As SoilMath.SoilData2
        Public SpLJ() As SoilMath.SoilData2
        Public SpRI() As SoilMath.SoilData2
        Public SpRJ() As SoilMath.SoilData2
        Public EIeff(,) As Double
        Public dx(,) As Double, dz(,) As Double, dxSlave(,) As Double '//1 st index Nd goes from top tobottom exc goes from first to last
        Public an(,) As Double
        ''' <summary>
        ''' Only RedimPreserveEnvelopeResults resizes these, and it keeps the values already stored.
        ''' </summary>
        Public DXenvP() As Double, DXenvN() As Double

        Public nPoissonI() As Double
        Public nPoissonJ() As Double
        Public BL() As Double, BR() As Double
        Public DXenvPglobal() As Double
        Public DXenvNglobal() As Double
        Public iHydL(,) As Double
        Public iHydR(,) As Double
        ''' <summary>
        ''' Indexed [node, stage]. RedimCapacityAndStressCheckResults clears and resizes the GEO
        ''' arrays but leaves their _DES partners as they are.
        ''' </summary>
        Public PaxialCapCompressionGEO(,) As Double, PaxialCapCompressionGEO_DES(,) As Double
        Public PaxialCapTensionGEO(,) As Double, PaxialCapTensionGEO_DES(,) As Double
        Public PaxialBearingCap() As Double, PaxialBearingCap_DES() As Double, PdesignComp(,) As Double, PdesignTension(,) As Double

        ''' <summary>
        ''' RedimWallResults sizes these per-stage arrays to the stage bound.
        ''' </summary>
        Public PileCapIsCalculated() As Boolean
        Public PileCap_Comp() As Double, PileCap_Tension() As Double
        Public PileCap_CompMIN As Double, PileCap_TensionMIN As Double
        Public PileCap_CompGlobal As Double, PileCap_TensionGlobal As Double

        Public RAT_PileComp() As Double, RAT_PileTension() As Double
        Public RAT_PileCompENV As Double, RAT_PileTensionENV As Double
        Public RAT_PileCompGlobal As Double, RAT_PileTensionGlobal As Double

        ''' <summary>
        ''' Holds one envelope per stage. RedimWallResults puts a new instance in every slot, which
        ''' discards the earlier envelopes.
        ''' </summary>
        Public TotalApparentEnv() As ApparentPressureEnvelope
        Public ConcreteLaggingMinMaxR As ConcreteLagging_MinMaxReinforcement

        Public FEMinterTleft(,) As Double, FEMinterNleft(,) As Double, FEMinterTright(,) As Double, FEMinterNright(,) As Double
        Public pu_wave_baseL() As Double, pu_wave_baseR() As Double
        Public q_overtop() As Double
        Public overTopEQ() As Integer
        ''' <summary>
        ''' RedimWallResults clears these lists rather than replacing them. References to them held
        ''' elsewhere stay valid but lose their contents.
        ''' </summary>
        Public MSE_HasLines As New List(Of Integer)
        Public MSE_BackLine As New List(Of SectionGeometry.RtLine)
        Public MSE_BaseLine As New List(Of SectionGeometry.RtLine)
        Public MSE_HasLinesBearing As New List(Of Integer)
        Public MSE_BackLine_Bearing As New List(Of SectionGeometry.RtLine)
        Public MSE_BaseLine_Bearing As New List(Of SectionGeometry.RtLine)
        ''' <summary>
        ''' Loop flag shared by Smooth_SPLI_l and Smooth_SPRI_R; while it is True they repeat their
        ''' smoothing pass. Initialising a Boolean to Nothing gives False.
        ''' </summary>
        Public SmoothingBoolean As Boolean = Nothing
        ''' <summary>
        ''' Created with the instance. CopyTo writes into the target's own RES, so the two objects
        ''' never share one.
        ''' </summary>
        Public RES As New WallBeamResults


        ''' <summary>
        ''' Sizes every grid as [0..nD, 0..n], so nD is the node upper bound and n the stage upper
        ''' bound; CopyTo passes the stage bound first. Plain ReDim discards old values, and only
        ''' BaseWallIsActive keeps its contents. Each node's four spring records get stage arrays
        ''' sized to n, and every stage slot gets a new ApparentPressureEnvelope. Run it before
        ''' writing the results of a new analysis.
        ''' </summary>
        Sub RedimWallResults(ByRef n As Integer, ByRef nD As Integer)
            RES.RedimResults(n, nD)
            ReDim EI(0 To nD, 0 To n)
            ReDim Preserve EI(0 To nD, 0 To n)
            ReDim Preserve BaseWallIsActive(0 To n)
            ' RedimCapacityAndStressCheckResults sizes this array again, so the Redim that runs
            ' last decides its shape and clears its contents.
            ReDim RES.DoNotUseBaseWall(0 To nD, 0 To n)
            ReDim TpresI(0 To nD, 0 To n), TpresJ(0 To nD, 0 To n), WpresL(0 To nD, 0 To n), WpresR(0 To nD, 0 To n)
            ReDim uWaveL(0 To nD, 0 To n), uWaveR(0 To nD, 0 To n), uFlowL(0 To nD, 0 To n), uFlowR(0 To nD, 0 To n)

            ReDim QpresI(0 To nD, 0 To n), QpresJ(0 To nD, 0 To n)
            ReDim ArchPressI(0 To nD, 0 To n), ArchPressJ(0 To nD, 0 To n)

            ReDim SvL(0 To nD, 0 To n), SvR(0 To nD, 0 To n), SvTL(0 To nD, 0 To n), SvTR(0 To nD, 0 To n)
            ReDim HTL(0 To nD, 0 To n), HTR(0 To nD, 0 To n), an(0 To nD, 0 To n), EIeff(0 To nD, 0 To n)

            ReDim EQI(0 To nD, 0 To n), EQJ(0 To nD, 0 To n), EQIw(0 To nD, 0 To n), EQJw(0 To nD, 0 To n)

            ReDim WI(0 To nD, 0 To n), WJ(0 To nD, 0 To n), WIL(0 To nD, 0 To n), WJL(0 To nD, 0 To n), Wnet(0 To nD, 0 To n)

            ReDim nPoissonI(0 To nD), nPoissonJ(0 To nD), BL(0 To nD), BR(0 To nD)

            ReDim SpLI(0 To nD), SpLJ(0 To nD), SpRI(0 To nD), SpRJ(0 To nD)

            ' Each spring record needs its per-stage arrays sized to n before any stage value is
            ' written into it.
            For i As Integer = 0 To nD
                MOD_DeepCalculator.Redim_SoilSpringStages(SpLI(i), n)
                MOD_DeepCalculator.Redim_SoilSpringStages(SpLJ(i), n)
                MOD_DeepCalculator.Redim_SoilSpringStages(SpRI(i), n)
                MOD_DeepCalculator.Redim_SoilSpringStages(SpRJ(i), n)
            Next

            ' Resizing here clears an, HTL, HTR, WpresL, WpresR and EIeff again, so nothing may
            ' write to them between the earlier sizing and this step.
            ReDim dx(0 To nD, 0 To n), dz(0 To nD, 0 To n), dxSlave(0 To nD, 0 To n), an(0 To nD, 0 To n)
            ReDim HTL(0 To nD, 0 To n), HTR(0 To nD, 0 To n), WpresL(0 To nD, 0 To n), WpresR(0 To nD, 0 To n), iHydL(0 To nD, 0 To n), iHydR(0 To nD, 0 To n), EIeff(0 To nD, 0 To n)

            ReDim PaxialCapCompressionGEO(0 To nD, 0 To n), PaxialCapCompressionGEO_DES(0 To nD, 0 To n), PaxialCapTensionGEO(0 To nD, 0 To n), PaxialCapTensionGEO_DES(0 To nD, 0 To n)
            ReDim PaxialBearingCap(0 To n), PaxialBearingCap_DES(0 To n), PdesignComp(0 To nD, 0 To n), PdesignTension(0 To nD, 0 To n)
            ReDim PileCapIsCalculated(0 To n), PileCap_Comp(0 To n), PileCap_Tension(0 To n)
            ReDim RAT_PileComp(0 To n), RAT_PileTension(0 To n)
            '''TOTAL APPARENT PRESSURE ENVELOPE
            ReDim TotalApparentEnv(0 To n)
            For i As Integer = 0 To n
                TotalApparentEnv(i) = New ApparentPressureEnvelope
            Next
            ReDim FEMinterTleft(0 To nD, 0 To n), FEMinterNleft(0 To nD, 0 To n), FEMinterTright(0 To nD, 0 To n), FEMinterNright(0 To nD, 0 To n)
            ReDim pu_wave_baseL(0 To n), pu_wave_baseR(0 To n), q_overtop(0 To n), overTopEQ(0 To n)
            MSE_HasLines.Clear()
            MSE_BackLine.Clear()
            MSE_BaseLine.Clear()
            MSE_HasLinesBearing.Clear()
            MSE_BackLine_Bearing.Clear()
            MSE_BaseLine_Bearing.Clear()
        End Sub

        ''' <summary>
        ''' Resizes the Poisson arrays and the seismic grids to [0..n1, 0..nST] and discards their
        ''' old values. Only the spring records at index n1 get their IsActive arrays resized, so n1
        ''' must already be a valid index of all four spring arrays.
        ''' </summary>
        Sub RedimPoissonEtc(ByRef n1 As Integer, ByRef nST As Integer)
            ReDim nPoissonI(0 To n1), nPoissonJ(0 To n1)
            ReDim SpLI(n1).IsActive(0 To nST), SpLJ(n1).IsActive(0 To nST), SpRI(n1).IsActive(0 To nST), SpRJ(n1).IsActive(0 To nST)
            '////////EQstuff
            ReDim EQI(0 To n1, 0 To nST), EQJ(0 To n1, 0 To nST)
            ReDim EQIw(0 To n1, 0 To nST), EQJw(0 To n1, 0 To nST)
        End Sub

        ''' <summary>
        ''' Replaces RES.MyXML with a new [0..nD, 0..n] grid and puts a fresh FractionBuilder in
        ''' every cell. Later code can therefore use any cell without creating it first.
        ''' </summary>
        Sub Reset_Wall_XMLresults(ByRef nD As Integer, ByRef n As Integer)
            RES.MyXML = New FormulaFormatting.FractionBuilder(0 To nD, 0 To n) {}
            For i As Integer = 0 To nD
                For j As Integer = 0 To n
                    RES.MyXML(i, j) = New FormulaFormatting.FractionBuilder
                Next
            Next
        End Sub
        ''' <summary>
        ''' ReDim Preserve keeps the existing envelope values and changes only the upper bound to n.
        ''' Slots added by growing start at zero.
        ''' </summary>
        Sub RedimPreserveEnvelopeResults(ByRef n As Integer)

            ReDim Preserve RES.MenvN(0 To n), RES.MenvP(0 To n)
            ReDim Preserve RES.VIenvN(0 To n), RES.VJenvN(0 To n)
            ReDim Preserve RES.VIenvP(0 To n), RES.VJenvP(0 To n)
            ReDim Preserve DXenvP(0 To n), DXenvN(0 To n)
        End Sub

        ''' <summary>
        ''' Clears and sizes the capacity and stress-check grids as [0..n, 0..nStages], so n here is
        ''' the node upper bound. RES.P is kept unless OptResetAxial is True. The cracking arrays
        ''' take their first bound from Nd(), which reads RES.EL, so RES.EL must be sized first.
        ''' </summary>
        Sub RedimCapacityAndStressCheckResults(ByRef n As Integer, ByRef nStages As Integer, OptResetAxial As Boolean)
            ReDim RES.DoNotUseBaseWall(0 To n, 0 To nStages)
            ReDim RES.MultL(0 To n, 0 To nStages), RES.MultR(0 To n, 0 To nStages)
            ReDim RES.VultL(0 To n, 0 To nStages), RES.VultR(0 To n, 0 To nStages)
            If OptResetAxial Then ReDim RES.P(0 To n, 0 To nStages)
            ReDim PaxialCapCompressionGEO(0 To n, 0 To nStages)
            ReDim PaxialCapTensionGEO(0 To n, 0 To nStages)
            ReDim PaxialBearingCap(0 To nStages)
            ReDim RES.StressCheck(0 To n, 0 To nStages), RES.StressCheckV(0 To n, 0 To nStages), RES.StressCheckM(0 To n, 0 To nStages)
            ReDim RES.STRmaxMST(0 To nStages), RES.STRmaxVST(0 To nStages)
            'CRACKING
            ReDim RES.FIC(0 To Nd, 0 To nStages), RES.FIS(0 To Nd, 0 To nStages)

        End Sub

        ''' <summary>
        ''' Returns the node upper bound from RES.EL; with RES.EL unset the call raises a
        ''' NullReferenceException. Nd returns the same value.
        ''' </summary>
        Function GetNd() As Integer
            Return RES.EL.GetUpperBound(0)
        End Function
        Function Nd() As Integer
            Return RES.EL.GetUpperBound(0)
        End Function

        Function Top() As Double
            Return RES.Top
        End Function

        Function x() As Double
            Return RES.x
        End Function
        Function y() As Double
            Return RES.y
        End Function

        Function w() As Double
            Return RES.W
        End Function

        Function L() As Double

            Return RES.L
        End Function

        ''' <summary>
        ''' Bottom elevation is Top − L; for example, Top 10 and L 12 give −2.
        ''' </summary>
        Function ReturnBottom() As Double
            ReturnBottom = RES.Top - RES.L
        End Function

        ''' <summary>
        ''' Expects RES.EL ordered from top to bottom. It finds the first segment whose ends bracket
        ''' ELtemp and returns the nearer node, or the upper node on a tie. With EL = 10, 9, 8 and
        ''' ELtemp 8.6, segment 1 matches with distances 0.4 and 0.6, so 1 is returned; ELtemp 8.3
        ''' returns 2. An elevation above EL(0) or below the last node returns −1.
        ''' </summary>
        Function Find_iAtEL(ByVal ELtemp As Double) As Integer
            Dim DELmin As Double, DELmax As Double, iAtEL As Integer
            iAtEL = -1
            'FINDS INDEX i CLOSER TO ELtemp
            For i As Integer = 0 To RES.EL.GetUpperBound(0) - 1
                If ELtemp <= RES.EL(i) And ELtemp >= RES.EL(i + 1) Then
                    DELmin = RES.EL(i) - ELtemp
                    DELmax = ELtemp - RES.EL(i + 1)
                    If DELmin <= DELmax Then
                        iAtEL = i
                        Exit For
                    Else
                        iAtEL = i + 1
                        Exit For
                    End If
                End If
            Next
            Return iAtEL
        End Function

        ''' <summary>
        ''' Scans stages iST1 to iST2, where a negative bound means the first or last stage column
        ''' of RES.M. For each node it keeps the largest and smallest of −M·Fs. Both arrays restart
        ''' at zero, so Mpos never drops below 0 and Mneg never rises above 0. Example with Fs 1: M
        ''' values of 5 and −3 at a node give −5 and 3, so Mpos = 3 and Mneg = −5. With
        ''' OptSetUltimate, Fs comes from DS.Stages(iST).FS_STR_Wall, so DS must cover every scanned
        ''' stage.
        ''' </summary>
        Sub SetEnvelopeMoments(ByRef iST1 As Integer, ByRef iST2 As Integer, ByRef Mneg() As Double, ByRef Mpos() As Double, OptPerUnitLength As Boolean, ByRef OptSetUltimate As Boolean, ByRef DS As SummaryTableBuilder.DesignSection)
            Dim Fs As Double
            Dim iStart As Integer = 0, iFinish As Integer = RES.M.GetUpperBound(1)
            If iST2 >= 0 Then iFinish = iST2
            If iST1 >= 0 Then iStart = iST1
            Dim iDimEL As Integer = RES.M.GetUpperBound(0)
            ' ReDim on these ByRef parameters replaces the caller's arrays, so their old contents
            ' are lost.
            ReDim Mneg(0 To iDimEL)
            ReDim Mpos(0 To iDimEL)
            For iST As Integer = iStart To iFinish
                Fs = 1.0#
                If OptSetUltimate Then Fs = DS.Stages(iST).FS_STR_Wall
                For iElev As Integer = 0 To iDimEL
                    Mpos(iElev) = Math.Max(Mpos(iElev), -RES.M(iElev, iST) * Fs)
                    Mneg(iElev) = Math.Min(Mneg(iElev), -RES.M(iElev, iST) * Fs)
                Next
            Next


            ' The division by S happens after the envelope is built, so it scales the final
            ' extremes.
            If OptPerUnitLength Then
                For iElev As Integer = 0 To iDimEL
                    Mpos(iElev) *= 1.0# / S
                    Mneg(iElev) *= 1.0# / S
                Next
            End If
        End Sub
        ''' <summary>
        ''' Uses the same stage-range rules as SetEnvelopeMoments. It keeps, per node, the largest
        ''' absolute shear from both the I-end and J-end values of every scanned stage. The array
        ''' restarts at zero, so the result is never negative. Node and stage bounds come from
        ''' RES.M, so RES.VI and RES.VJ must be at least that large.
        ''' </summary>
        Sub SetEnvelopeShears(ByRef iST1 As Integer, ByRef iST2 As Integer, ByRef Vshear() As Double, OptPerUnitLength As Boolean, ByRef OptSetUltimate As Boolean, ByRef DS As SummaryTableBuilder.DesignSection)
            Dim Fs As Double
            Dim iStart As Integer = 0, iFinish As Integer = RES.M.GetUpperBound(1)
            If iST2 >= 0 Then iFinish = iST2
            If iST1 >= 0 Then iStart = iST1
            Dim iDimEL As Integer = RES.M.GetUpperBound(0)
            ReDim Vshear(0 To iDimEL)

            For iST As Integer = iStart To iFinish
                Fs = 1.0#
                If OptSetUltimate Then Fs = DS.Stages(iST).FS_STR_Wall
                For iElev As Integer = 0 To iDimEL
                    Vshear(iElev) = Math.Max(Vshear(iElev), Math.Abs(RES.VI(iElev, iST)))
                    Vshear(iElev) = Math.Max(Vshear(iElev), Math.Abs(RES.VJ(iElev, iST)))
                Next
            Next
            If OptPerUnitLength Then
                For iElev As Integer = 0 To iDimEL
                    Vshear(iElev) *= 1 / S
                Next
            End If


        End Sub
        ''' <summary>
        ''' Builds a four-column string table. Row 0 holds headers with units from MyI. Row k+1
        ''' holds node k's elevation to three decimals, the two moment envelopes rounded by
        ''' MyI.RoundM, and the shear envelope rounded by MyI.RoundF. With RES.EL unset, only the
        ''' header row is returned.
        ''' </summary>
        Function GenerateEnvelopeCustomTable(ByRef iST1 As Integer, ByRef iST2 As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2, OptPerUnitL As Boolean, OptGenUltimate As Boolean, ByRef DS As SummaryTableBuilder.DesignSection) As String(,)
            Dim Myelements As Integer = -1
            If RES.EL IsNot Nothing Then Myelements = RES.EL.GetUpperBound(0)
            Dim iTotRows As Integer = 1 + Myelements
            Dim str_PerL As String
            ' When OptPerUnitL is False, the suffix stays unassigned and the headers show the unit
            ' alone.
            If OptPerUnitL Then str_PerL = "/" & MyI.UnitL
            Dim MyStr(0 To 3, 0 To iTotRows) As String
            MyStr(0, 0) = "Elevation (" & MyI.UnitL & ")"
            MyStr(1, 0) = "Neg. Moment (" & MyI.UnitM & str_PerL & ")"
            MyStr(2, 0) = "Pos. Moment (" & MyI.UnitM & str_PerL & ")"
            MyStr(3, 0) = "Shear (" & MyI.UnitF & str_PerL & ")"

            If Myelements >= 0 Then

                Dim MinEnvM() As Double = New Double(0 To Myelements) {}
                Dim MaxEnvM() As Double = New Double(0 To Myelements) {}
                Dim V() As Double = New Double(0 To Myelements) {}
                Dim iRES As Integer
                ' MaxEnvM goes into the Mneg parameter and MinEnvM into Mpos. Column 1 therefore
                ' receives the negative envelope and column 2 the positive one, matching the
                ' header text.
                SetEnvelopeMoments(iST1, iST2, MaxEnvM, MinEnvM, OptPerUnitL, OptGenUltimate, DS)
                SetEnvelopeShears(iST1, iST2, V, OptPerUnitL, OptGenUltimate, DS)
                For iElev As Integer = 0 To Myelements
                    iRES = iElev + 1
                    MyStr(0, iRES) = Math.Round(RES.EL(iElev), 3)
                    MyStr(1, iRES) = Math.Round(MaxEnvM(iElev), MyI.RoundM)
                    MyStr(2, iRES) = Math.Round(MinEnvM(iElev), MyI.RoundM)
                    MyStr(3, iRES) = Math.Round(V(iElev), MyI.RoundF)
                Next
            End If
            Return MyStr
        End Function

        ''' <summary>
        ''' Walks the segments from the bottom up. For the first one whose elevations bracket myEL,
        ''' it passes both ends and their column-MyN values of r to Find_VALinBetweenX. If no
        ''' segment brackets myEL, the unassigned Val, which is zero, is returned.
        ''' </summary>
        Function FindValAtEL(ByRef MyN As Integer, ByRef r(,) As Double, ByRef myEL As Double) As Double
            Dim Val As Double
            For i As Integer = GetNd() To 1 Step -1
                If myEL >= RES.EL(i) And myEL <= RES.EL(i - 1) Then
                    Return Find_VALinBetweenX(myEL, RES.EL(i), r(i, MyN), RES.EL(i - 1), r(i - 1, MyN))
                End If
            Next
            Return Val
        End Function

        ''' <summary>
        ''' Shared function. It integrates column MyN of val by the trapezoid rule over every
        ''' segment whose upper node is at or above ELcut, and each such segment counts in full.
        ''' Each trapezoid splits into a rectangle of the top value, centred at mid-length, and a
        ''' triangle of the difference, centred a third of the length above the lower node. Example:
        ''' EL 10 to 8, ELcut 8, values 0 and 6 give force 6 and moment 6·0.667 = 4, so ELave =
        ''' 8.667.
        ''' </summary>
        Shared Function ForceAndLocation(ByRef val(,) As Double, ByRef EL() As Double, ByRef MyN As Integer, ByRef ELcut As Double, ByRef ELave As Double) As Double
            ' A missing array returns zero and leaves ELave unchanged.
            If val Is Nothing Then Return 0.0#
            Dim Fs As Double, f1 As Double, f2 As Double, Len As Double, m1 As Double
            For i As Integer = 0 To val.GetUpperBound(0) - 1
                If EL(i) >= ELcut Then
                    Len = EL(i) - EL(i + 1)
                    Fs += Len * (val(i, MyN) + val(i + 1, MyN)) * 0.5

                    f1 = val(i, MyN) * Len
                    f2 = 0.5 * (val(i + 1, MyN) - val(i, MyN)) * Len
                    m1 += f1 * (0.5 * Len + EL(i + 1) - ELcut) + f2 * (Len / 3.0 + EL(i + 1) - ELcut)
                End If
            Next
            ' When the resultant is zero, ELave keeps whatever value the caller passed in.
            If Fs <> 0 Then
                ELave = ELcut + m1 / Fs
            End If
            Return Fs
        End Function
        ''' <summary>
        ''' Copies selected groups into W2 in a fixed order: scalars always, then coordinates, RES,
        ''' beam results, pressures, springs and finally BL/BR. The results group calls
        ''' W2.RedimWallResults, which clears all of W2's grids, so it must precede the pressure and
        ''' spring copies. Without that group, pressures are written into W2's existing arrays,
        ''' which must already match this wall's node and stage bounds. A failure in the results or
        ''' pressures group stops that group where it failed and shows a message box.
        ''' </summary>
        Sub CopyTo(ByRef W2 As WallResults, ByRef DoCopyResults As Boolean, ByRef DoCopyCoordinates As Boolean, ByRef DoCopyPressures As Boolean, ByRef DoCopySprings As Boolean)
            W2.RES.x = RES.x
            W2.S = S
            W2.Spass = Spass
            W2.Sact = Sact
            W2.BMSTL_Check = BMSTL_Check


            If DoCopyCoordinates Then
                W2.RES.Top = RES.Top
                W2.RES.x = RES.x
                W2.RES.y = RES.y
                W2.RES.L = RES.L
                W2.iPass = iPass
            End If

            ' RES.CopyTo receives the results and coordinates flags. The loops below then also
            ' write into W2.RES cell by cell.
            RES.CopyTo(W2.RES, DoCopyResults, DoCopyCoordinates)

            ''' copy min element X
            If DoCopyResults Then
                Dim i_RES As Integer, i_stage As Integer, MyN As Integer, MyE As Integer

                Try
                    MyN = Nd()
                    MyE = RES.iExc.GetUpperBound(0)
                    W2.Swater = Swater
                    ' Passes the stage bound first and the node bound second, matching
                    ' RedimWallResults. This call also empties W2's MSE lists and replaces its
                    ' envelopes.
                    W2.RedimWallResults(MyE, MyN)
                    For i_RES = 0 To MyN
                        W2.RES.EL(i_RES) = RES.EL(i_RES)
                    Next
                    For i_stage = 0 To MyE
                        W2.RES.iExc(i_stage) = RES.iExc(i_stage)
                        W2.RES.iSUR(i_stage) = RES.iSUR(i_stage)
                    Next
                    For i_RES = 0 To MyN
                        W2.RES.MenvP(i_RES) = RES.MenvP(i_RES)
                        W2.RES.MenvN(i_RES) = RES.MenvN(i_RES)
                        W2.RES.Mcrack(i_RES) = RES.Mcrack(i_RES)
                        For i_stage = 0 To MyE
                            W2.RES.DoNotUseBaseWall(i_RES, i_stage) = RES.DoNotUseBaseWall(i_RES, i_stage)
                            W2.RES.P(i_RES, i_stage) = RES.P(i_RES, i_stage)
                            W2.RES.M(i_RES, i_stage) = RES.M(i_RES, i_stage)
                            W2.RES.VI(i_RES, i_stage) = RES.VI(i_RES, i_stage)
                            W2.RES.VJ(i_RES, i_stage) = RES.VJ(i_RES, i_stage)
                            W2.dx(i_RES, i_stage) = dx(i_RES, i_stage)
                            W2.dz(i_RES, i_stage) = dz(i_RES, i_stage)
                            W2.an(i_RES, i_stage) = an(i_RES, i_stage)
                            W2.EI(i_RES, i_stage) = EI(i_RES, i_stage)
                            W2.WIL(i_RES, i_stage) = WIL(i_RES, i_stage)
                            W2.WJL(i_RES, i_stage) = WJL(i_RES, i_stage)
                            W2.WI(i_RES, i_stage) = WI(i_RES, i_stage)
                            W2.WJ(i_RES, i_stage) = WJ(i_RES, i_stage)
                            W2.RES.MultL(i_RES, i_stage) = RES.MultL(i_RES, i_stage)
                            W2.RES.MultR(i_RES, i_stage) = RES.MultR(i_RES, i_stage)
                            W2.RES.VultL(i_RES, i_stage) = RES.VultL(i_RES, i_stage)
                            W2.RES.VultR(i_RES, i_stage) = RES.VultR(i_RES, i_stage)
                            W2.EIeff(i_RES, i_stage) = EIeff(i_RES, i_stage)
                        Next
                    Next
                    W2.RES.MmaxP = RES.MmaxP
                    W2.RES.MmaxN = RES.MmaxN
                    W2.RES.iMaxP = RES.iMaxP
                    W2.RES.iMaxN = RES.iMaxN


                Catch ex As Exception
                    MsgBox(ex.ToString, , "ERROR COPYING WALL RESULTS")
                End Try
            End If

            ''COPY SOIL PRESSURES ETC
            If DoCopyPressures Then
                ' The node bound comes from this wall's Nd() and the stage bound from RES.iExc, so
                ' W2's pressure grids must be at least that large.
                Dim MyE As Integer = RES.iExc.GetUpperBound(0)
                Dim i_node As Integer, stage As Integer
                Try
                    For i_node = 0 To Nd()
                        W2.nPoissonI(i_node) = nPoissonI(i_node)
                        W2.nPoissonJ(i_node) = nPoissonJ(i_node)
                        For stage = 0 To MyE
                            W2.TpresI(i_node, stage) = TpresI(i_node, stage)
                            W2.TpresJ(i_node, stage) = TpresJ(i_node, stage)
                            W2.ArchPressI(i_node, stage) = ArchPressI(i_node, stage)
                            W2.ArchPressJ(i_node, stage) = ArchPressJ(i_node, stage)
                            W2.QpresI(i_node, stage) = QpresI(i_node, stage)
                            W2.QpresJ(i_node, stage) = QpresJ(i_node, stage)
                            W2.WpresL(i_node, stage) = WpresL(i_node, stage)
                            W2.WpresR(i_node, stage) = WpresR(i_node, stage)
                            W2.HTL(i_node, stage) = HTL(i_node, stage)
                            W2.HTR(i_node, stage) = HTR(i_node, stage)
                            W2.SvTL(i_node, stage) = SvTL(i_node, stage)
                            W2.SvTR(i_node, stage) = SvTR(i_node, stage)
                            W2.SvL(i_node, stage) = SvL(i_node, stage)
                            W2.SvR(i_node, stage) = SvR(i_node, stage)
                            W2.Wnet(i_node, stage) = Wnet(i_node, stage)
                            W2.EQI(i_node, stage) = EQI(i_node, stage)
                            W2.EQJ(i_node, stage) = EQJ(i_node, stage)
                        Next
                    Next
                Catch ex As Exception
                    MsgBox(ex.ToString, , "ERROR COPYING WALL PRESSURES")
                End Try
            End If
            ' W2's spring arrays grow with Preserve to this wall's node count. Each record's stage
            ' arrays are then sized to the stage bound before any value is written.
            If DoCopySprings Then
                ReDim Preserve W2.SpLI(0 To Nd()), W2.SpLJ(0 To Nd()), W2.SpRI(0 To Nd()), W2.SpRJ(0 To Nd())

                Dim MyE As Integer = RES.iExc.GetUpperBound(0)
                Dim i_node As Integer, stage As Integer
                For i_node = 0 To Nd()
                    MOD_DeepCalculator.Redim_SoilSpringStages(W2.SpLI(i_node), MyE)
                    MOD_DeepCalculator.Redim_SoilSpringStages(W2.SpLJ(i_node), MyE)
                    MOD_DeepCalculator.Redim_SoilSpringStages(W2.SpRI(i_node), MyE)
                    MOD_DeepCalculator.Redim_SoilSpringStages(W2.SpRJ(i_node), MyE)
                    For stage = 0 To MyE
                        W2.SpLI(i_node).R(stage) = SpLI(i_node).R(stage)
                        W2.SpLJ(i_node).R(stage) = SpLJ(i_node).R(stage)
                        W2.SpRI(i_node).R(stage) = SpRI(i_node).R(stage)
                        W2.SpRJ(i_node).R(stage) = SpRJ(i_node).R(stage)
                        'Sp matrix
                        W2.SpLI(i_node).Sp(stage) = SpLI(i_node).Sp(stage)
                        W2.SpLJ(i_node).Sp(stage) = SpLJ(i_node).Sp(stage)
                        W2.SpRI(i_node).Sp(stage) = SpRI(i_node).Sp(stage)
                        W2.SpRJ(i_node).Sp(stage) = SpRJ(i_node).Sp(stage)
                        'copy booleans
                        Array_Copy(SpLI(i_node).IsActive, W2.SpLI(i_node).IsActive, -1)
                        Array_Copy(SpLJ(i_node).IsActive, W2.SpLJ(i_node).IsActive, -1)
                        Array_Copy(SpRI(i_node).IsActive, W2.SpRI(i_node).IsActive, -1)
                        Array_Copy(SpRJ(i_node).IsActive, W2.SpRJ(i_node).IsActive, -1)
                        'copy Fr
                        Array_Copy(SpLI(i_node).Fr, W2.SpLI(i_node).Fr, -1)
                        Array_Copy(SpLJ(i_node).Fr, W2.SpLJ(i_node).Fr, -1)
                        Array_Copy(SpRI(i_node).Fr, W2.SpRI(i_node).Fr, -1)
                        Array_Copy(SpRJ(i_node).Fr, W2.SpRJ(i_node).Fr, -1)
                        'copy c cohesion
                        Array_Copy(SpLI(i_node).c, W2.SpLI(i_node).c, -1)
                        Array_Copy(SpLJ(i_node).c, W2.SpLJ(i_node).c, -1)
                        Array_Copy(SpRI(i_node).c, W2.SpRI(i_node).c, -1)
                        Array_Copy(SpRJ(i_node).c, W2.SpRJ(i_node).c, -1)
                    Next
                Next
            End If
            ' BL and BR are copied whatever the flags say. With BL unset, the method ends here and
            ' W2.RT_Istem keeps its old value. Any exception in this block is ignored.
            Try
                If BL Is Nothing Then Exit Sub
                Dim MyN As Integer, MyE As Integer
                Dim i_RES As Integer
                MyN = BL.GetUpperBound(0)
                MyE = RES.iExc.GetUpperBound(0)
                ReDim W2.BL(0 To MyN)
                For i_RES = 0 To MyN
                    W2.BL(i_RES) = BL(i_RES)
                Next
                MyN = BR.GetUpperBound(0)
                ReDim W2.BR(0 To MyN)
                For i_RES = 0 To MyN
                    W2.BR(i_RES) = BR(i_RES)
                Next
                W2.RT_Istem = RT_Istem
            Catch ex As Exception
            End Try
        End Sub

        Sub MultiplySoilReaction(ByRef MyN As Integer, ByRef i1 As Integer, ByRef i2 As Integer, ByRef MySide As Integer, ByRef m As Double)
            If MySide <= 0 Then
                For i As Integer = i1 To i2 - 1
                    SpLJ(i).R(MyN) *= m
                Next
                For i As Integer = i1 + 1 To i2
                    SpLI(i).R(MyN) *= m
                Next
                If i1 = 0 Then SpLI(i1).R(MyN) *= m
                If i2 = Nd() Then SpLJ(i2).R(MyN) *= m

            Else
                For i As Integer = i1 To i2 - 1
                    SpRJ(i).R(MyN) *= m
                Next
                For i As Integer = i1 + 1 To i2
                    SpRI(i).R(MyN) *= m
                Next
                If i1 = 0 Then SpRI(i1).R(MyN) *= m
                If i2 = Nd() Then SpRJ(i2).R(MyN) *= m
            End If

        End Sub
        ''''//Soil Springs
        ''' <summary> Returns Integral of R*Sa</summary>
        Function ActiveLinearPressureThrust(ByRef MyN As Integer, ByRef i1 As Integer, ByRef i2 As Integer, ByRef MySide As Integer) As Double
            Dim myA As Double = 0
            '// x sta sinistra 0
            If MySide <= 0 Then
                For i As Integer = i1 To i2 - 1
                    myA += (RES.EL(i) - RES.EL(i + 1)) * 0.5 * Math.Abs(SpLJ(i).Sa(MyN) * SpLJ(i).IsActive(MyN) + SpLI(i + 1).Sa(MyN) * SpLI(i + 1).IsActive(MyN))
                Next

            Else
                For i As Integer = i1 To i2 - 1
                    myA += (RES.EL(i) - RES.EL(i + 1)) * 0.5 * Math.Abs(SpRJ(i).Sa(MyN) * SpRJ(i).IsActive(MyN) + SpRI(i + 1).Sa(MyN) * SpRI(i + 1).IsActive(MyN))
                Next
            End If
            Return myA
        End Function
        ''' <summary> Returns Integral of R*Sp</summary>
        Function PassiveLinearPressureThrust(ByRef MyN As Integer, ByRef i1 As Integer, ByRef i2 As Integer, ByRef MySide As Integer) As Double
            ' Same integration as ActiveLinearPressureThrust, applied to the passive pressure Sp.
            Dim myP As Double = 0

            If MySide <= 0 Then
                For i As Integer = i1 To i2 - 1
                    myP += (RES.EL(i) - RES.EL(i + 1)) * 0.5 * Math.Abs(SpLJ(i).Sp(MyN) * SpLJ(i).IsActive(MyN) + SpLI(i + 1).Sp(MyN) * SpLI(i + 1).IsActive(MyN))
                Next
            Else
                For i As Integer = i1 To i2 - 1
                    myP += (RES.EL(i) - RES.EL(i + 1)) * 0.5 * Math.Abs(SpRJ(i).Sp(MyN) * SpRJ(i).IsActive(MyN) + SpRI(i + 1).Sp(MyN) * SpRI(i + 1).IsActive(MyN))
                Next
            End If
            Return myP
        End Function
        ''' <summary> Returns Integral of R*So(at rest)</summary>
        Function AtRestLinearPressureThrust(ByRef MyN As Integer, ByRef i1 As Integer, ByRef i2 As Integer, ByRef MySide As Integer) As Double
            ' Same integration using the at-rest pressure So; CalculateTotalForceXY calls this for
            ' the left side.
            Dim F As Double = 0

            If MySide <= 0 Then
                For i As Integer = i1 To i2 - 1
                    F += (RES.EL(i) - RES.EL(i + 1)) * 0.5 * Math.Abs(SpLJ(i).So(MyN) * SpLJ(i).IsActive(MyN) + SpLI(i + 1).So(MyN) * SpLI(i + 1).IsActive(MyN))
                Next
            Else
                For i As Integer = i1 To i2 - 1
                    F += (RES.EL(i) - RES.EL(i + 1)) * 0.5 * Math.Abs(SpRJ(i).So(MyN) * SpRJ(i).IsActive(MyN) + SpRI(i + 1).So(MyN) * SpRI(i + 1).IsActive(MyN))
                Next
            End If
            Return F
        End Function


        ''' <summary>
        ''' Trapezoid integral of one side's water pressure over segments i1 to i2−1. Water has no
        ''' I/J split and no activity flag, so the values at nodes i and i+1 are used directly.
        ''' </summary>
        Function WaterLinearPressureThrust(ByRef MyN As Integer, ByRef i1 As Integer, ByRef i2 As Integer, ByRef MySide As Integer) As Double
            Dim Fw As Double = 0
            If MySide <= 0 Then
                For i As Integer = i1 To i2 - 1
                    Fw += (RES.EL(i) - RES.EL(i + 1)) * 0.5 * Math.Abs(WpresL(i, MyN) + WpresL(i + 1, MyN))
                Next
            Else
                For i As Integer = i1 To i2 - 1
                    Fw += (RES.EL(i) - RES.EL(i + 1)) * 0.5 * Math.Abs(WpresR(i, MyN) + WpresR(i + 1, MyN))
                Next
            End If
            Return Fw
        End Function

        ''' <summary>
        ''' Integrates surcharge pressure with QpresJ at the top of each segment and QpresI at its
        ''' bottom. It takes no side argument.
        ''' </summary>
        Function SurchargeLinearPressureThrust(ByRef MyN As Integer, ByRef i1 As Integer, ByRef i2 As Integer) As Double
            Dim Fq As Double = 0
            For i As Integer = i1 To i2 - 1
                Fq += (RES.EL(i) - RES.EL(i + 1)) * 0.5 * Math.Abs(QpresJ(i, MyN) + QpresI(i + 1, MyN))
            Next
            Return Fq
        End Function

        Function EarthquakeLinearPressureThrust(ByRef MyN As Integer, ByRef i1 As Integer, ByRef i2 As Integer) As Double
            Dim FEq As Double = 0
            For i As Integer = i1 To i2 - 1
                FEq += (RES.EL(i) - RES.EL(i + 1)) * 0.5 * Math.Abs(EQI(i, MyN) + EQIw(i, MyN) + EQI(i + 1, MyN) + EQIw(i + 1, MyN))
            Next
            Return FEq
        End Function

        ''' <summary>
        ''' Length-weighted mean of ElasticModulus over active segments i1 to i2−1; each segment's
        ''' layer is looked up in MySL through SoilIndex at stage MyN. ExposedH returns the total
        ''' active length. Example: active lengths 1 and 3 with moduli 10 and 30 give (10 + 90) / 4
        ''' = 25 and ExposedH 4. With no active segment, both results are 0.
        ''' </summary>
        Function AverageEval(ByRef MyN As Integer, ByRef i1 As Integer, ByRef i2 As Integer, ByRef MySide As Integer, ByRef MySL As List(Of EarthPressure.SoilLayer2), ByRef ExposedH As Double) As Double
            Dim SumVal As Double = 0.0#, DY As Double = 0.0#
            If MySide <= 0 Then
                For i As Integer = i1 To i2 - 1
                    If SpLJ(i).IsActive(MyN) Then
                        SumVal += (RES.EL(i) - RES.EL(i + 1)) * MySL(SpLJ(i).SoilIndex(MyN)).ElasticModulus
                        DY += RES.EL(i) - RES.EL(i + 1)
                    End If
                Next
            Else
                For i As Integer = i1 To i2 - 1
                    If SpLJ(i).IsActive(MyN) Then
                        SumVal += (RES.EL(i) - RES.EL(i + 1)) * MySL(SpRJ(i).SoilIndex(MyN)).ElasticModulus
                        DY += RES.EL(i) - RES.EL(i + 1)
                    End If
                Next
            End If
            If DY > 0.0# Then SumVal *= 1.0# / DY
            ExposedH = DY
            Return SumVal
        End Function

        ''' <summary>
        ''' Same weighted mean, of ElasticModulus·EurRatio. The loop includes segment i2 and reads
        ''' RES.EL(i2 + 1), so i2 must be below the last node. It returns no length.
        ''' </summary>
        Function AverageEur(ByRef MyN As Integer, ByRef i1 As Integer, ByRef i2 As Integer, ByRef MySide As Integer, ByRef MySL As List(Of EarthPressure.SoilLayer2)) As Double
            Dim SumVal As Double = 0.0#, DY As Double = 0.0#
            If MySide <= 0 Then
                For i As Integer = i1 To i2
                    If SpLJ(i).IsActive(MyN) Then
                        SumVal += (RES.EL(i) - RES.EL(i + 1)) * MySL(SpLJ(i).SoilIndex(MyN)).ElasticModulus * MySL(SpLJ(i).SoilIndex(MyN)).EurRatio
                        DY += RES.EL(i) - RES.EL(i + 1)
                    End If
                Next
            Else
                For i As Integer = i1 To i2
                    If SpLJ(i).IsActive(MyN) Then
                        SumVal += (RES.EL(i) - RES.EL(i + 1)) * MySL(SpRJ(i).SoilIndex(MyN)).ElasticModulus * MySL(SpRJ(i).SoilIndex(MyN)).EurRatio
                        DY += RES.EL(i) - RES.EL(i + 1)
                    End If
                Next
            End If
            If DY > 0.0# Then SumVal *= 1.0# / DY
            Return SumVal
        End Function

        ''' <summary>
        ''' Smooths the left I-end active pressures Sa at stage MyN and mirrors each changed value
        ''' to the matching left J record. Without bounds, the range runs from the first to the last
        ''' node with positive Sa; with bounds it is I1 to I2. RemoveextremeValues clamps upward
        ''' jumps. Otherwise, three-point smoothing passes repeat until a detection pass finds no
        ''' spike.
        ''' </summary>
        Sub Smooth_SPLI_l(ByRef MyN As Integer, Optional I1 As Integer = -1, Optional I2 As Integer = -1, Optional RemoveextremeValues As Boolean = False, Optional errorparameter As Double = 1.0#)
            SmoothingBoolean = True

            Dim Imin As Integer = -1, Imax As Integer = 0
            Dim AVG As Double = 0.0#
            If I1 = -1 And I2 = -1 Then
                For j As Integer = 0 To SpLI.Length - 1
                    ' Non-positive values between the first and last positive node are left out of
                    ' the sum.
                    If (Imin = -1) And (SpLI(j).Sa(MyN) > 0.0#) Then
                        Imin = j
                        AVG += SpLI(j).Sa(MyN)
                    ElseIf Imin > -1 And SpLI(j).Sa(MyN) > 0.0# Then
                        Imax = j
                        AVG += SpLI(j).Sa(MyN)
                    End If
                Next
            Else
                For j As Integer = I1 To I2
                    AVG += SpLI(j).Sa(MyN)
                Next
                Imin = I1
                Imax = I2
            End If

            ' The sum is divided by Imax − Imin, not by the node count. Example: positive Sa
            ' values 10, 20 and 30 at nodes 2 to 4 give 60 / 2 = 30.
            AVG /= (Imax - Imin)
            If RemoveextremeValues Then

                For j As Integer = Imin + 1 To Imax - 1

                    If j > 0 Then
                        ' A node is clamped when it exceeds the previous node by more than
                        ' AVG·errorparameter, and it is set to AVG·errorparameter itself. Example:
                        ' AVG 10, errorparameter 1, previous 5 and current 20, which exceeds 15,
                        ' so the node becomes 10.
                        If SpLI(j).Sa(MyN) > (AVG * errorparameter + SpLI(j - 1).Sa(MyN)) Then
                            Dim temp1 As Boolean = True
                            While temp1
                                If SpLI(j).Sa(MyN) > (AVG * errorparameter + SpLI(j - 1).Sa(MyN)) Then
                                    SpLI(j).Sa(MyN) = AVG * errorparameter
                                Else
                                    temp1 = False
                                End If
                            End While
                            SpLJ(j).Sa(MyN) = SpLI(j).Sa(MyN)
                        End If
                    End If
                Next
            Else
' Each repeat starts with the flag cleared; only the spike test below can set it again.
hell_1:         SmoothingBoolean = False
                For i As Integer = Imin + 2 To Imax - 2
                    If i > 1 Then
                        ' A spike is a node that differs from each neighbour by more than twice
                        ' the neighbours' own difference. Finding one sets the flag, so the whole
                        ' pass repeats. The test runs before this pass's smoothing.
                        If Math.Abs(SpLI(i).Sa(MyN) - SpLI(i - 1).Sa(MyN)) > Math.Abs(SpLI(i + 1).Sa(MyN) - SpLI(i - 1).Sa(MyN)) * 2.0# And Math.Abs(SpLI(i).Sa(MyN) - SpLI(i + 1).Sa(MyN)) > Math.Abs(SpLI(i + 1).Sa(MyN) - SpLI(i - 1).Sa(MyN)) * 2.0# Then
                            SmoothingBoolean = True
                        End If
                    End If
                Next
                ' Nodes are processed in increasing order, so a value smoothed in one triple feeds
                ' the next. ExponentialSmoothing returns the outer values unchanged, and all three
                ' values are mirrored to SpLJ.
                For i As Integer = Imin + 1 To Imax - 1
                    If i > 1 Then
                        Dim MyVal As List(Of Double) = ExponentialSmoothing(SpLI(i - 1).Sa(MyN), SpLI(i).Sa(MyN), SpLI(i + 1).Sa(MyN))
                        SpLI(i - 1).Sa(MyN) = MyVal(0)
                        SpLI(i).Sa(MyN) = MyVal(1)
                        SpLI(i + 1).Sa(MyN) = MyVal(2)
                        SpLJ(i).Sa(MyN) = SpLI(i).Sa(MyN)
                        SpLJ(i - 1).Sa(MyN) = SpLI(i - 1).Sa(MyN)
                        SpLJ(i + 1).Sa(MyN) = SpLI(i + 1).Sa(MyN)
                    End If

                Next
            End If
            ' SmoothingBoolean is set True on entry and only the smoothing branch clears it. After
            ' the extreme-value branch, this jump therefore runs the smoothing passes as well.
            If SmoothingBoolean Then GoTo hell_1
        End Sub

        ''' <summary>
        ''' Right-side counterpart of Smooth_SPLI_l: the same steps on SpRI, with values mirrored to
        ''' SpRJ, using the shared SmoothingBoolean flag.
        ''' </summary>
        Sub Smooth_SPRI_R(ByRef MyN As Integer, Optional I1 As Integer = -1, Optional I2 As Integer = -1, Optional RemoveextremeValues As Boolean = False, Optional errorparameter As Double = 1.0#)
            SmoothingBoolean = True

            Dim Imin As Integer = -1, Imax As Integer = 0
            Dim AVG As Double = 0.0#
            If I1 = -1 And I2 = -1 Then
                For j As Integer = 0 To SpRI.Length - 1
                    If (Imin = -1) And (SpRI(j).Sa(MyN) > 0.0#) Then
                        Imin = j
                        AVG += SpRI(j).Sa(MyN)
                    ElseIf Imin > -1 And SpRI(j).Sa(MyN) > 0.0# Then
                        Imax = j
                        AVG += SpRI(j).Sa(MyN)
                    End If
                Next
            Else
                For j As Integer = I1 To I2
                    AVG += SpRI(j).Sa(MyN)
                Next
                Imin = I1
                Imax = I2
            End If

            AVG /= (Imax - Imin)
            If RemoveextremeValues Then

                For j As Integer = Imin + 1 To Imax - 1

                    If j > 0 Then
                        If SpRI(j).Sa(MyN) > (AVG * errorparameter + SpRI(j - 1).Sa(MyN)) Then
                            Dim temp1 As Boolean = True
                            While temp1
                                If SpRI(j).Sa(MyN) > (AVG * errorparameter + SpRI(j - 1).Sa(MyN)) Then
                                    SpRI(j).Sa(MyN) = AVG * errorparameter
                                Else
                                    temp1 = False
                                End If
                            End While
                            SpRJ(j).Sa(MyN) = SpRI(j).Sa(MyN)
                        End If

                    End If
                Next
            Else
hell_2:         SmoothingBoolean = False
                For i As Integer = Imin + 2 To Imax - 2
                    If i > 1 Then
                        If Math.Abs(SpRI(i).Sa(MyN) - SpRI(i - 1).Sa(MyN)) > Math.Abs(SpRI(i + 1).Sa(MyN) - SpRI(i - 1).Sa(MyN)) * 2.0# And Math.Abs(SpRI(i).Sa(MyN) - SpRI(i + 1).Sa(MyN)) > Math.Abs(SpRI(i + 1).Sa(MyN) - SpRI(i - 1).Sa(MyN)) * 2.0# Then
                            SmoothingBoolean = True
                        End If

                    End If
                Next
                For i As Integer = Imin + 1 To Imax - 1
                    If i > 1 Then

                        Dim MyVal As List(Of Double) = ExponentialSmoothing(SpRI(i - 1).Sa(MyN), SpRI(i).Sa(MyN), SpRI(i + 1).Sa(MyN))
                        SpRI(i - 1).Sa(MyN) = MyVal(0)
                        SpRI(i).Sa(MyN) = MyVal(1)
                        SpRI(i + 1).Sa(MyN) = MyVal(2)
                        SpRJ(i).Sa(MyN) = SpRI(i).Sa(MyN)
                        SpRJ(i - 1).Sa(MyN) = SpRI(i - 1).Sa(MyN)
                        SpRJ(i + 1).Sa(MyN) = SpRI(i + 1).Sa(MyN)
                    End If
                Next
            End If
            ' As on the left side, the flag left True by the entry line also sends the
            ' extreme-value path into the smoothing loop.
            If SmoothingBoolean Then GoTo hell_2
        End Sub

        ''' <summary>
        ''' Keeps the outer values and sets the middle to their plain average; Sp2 is not read.
        ''' Example: 4 and 10 give 4, 7, 10.
        ''' </summary>
        Function SmoothingDiference2(ByRef Sp1 As Double, ByRef Sp2 As Double, ByRef Sp3 As Double)
            Dim MyVal As New List(Of Double)
            MyVal.Add(Sp1)
            MyVal.Add((Sp1 + Sp3) / 2)
            MyVal.Add(Sp3)
            Return MyVal
        End Function

        ''' <summary>
        ''' Keeps the outer values and replaces the middle with a 70/30 mix weighted toward the
        ''' larger neighbour; Sp2 is not read. Example: 4 and 10 give 0.3·4 + 0.7·10 = 8.2, and
        ''' equal neighbours give that same value. Declared without a return type, so it returns
        ''' Object and callers convert the result to List(Of Double).
        ''' </summary>
        Function ExponentialSmoothing(ByRef Sp1 As Double, ByRef Sp2 As Double, ByRef Sp3 As Double)
            Dim MyVal As New List(Of Double)
            MyVal.Add(Sp1)
            If Sp1 > Sp3 Then
                MyVal.Add((Sp1 * 0.7 + Sp3 * 0.3))
            ElseIf Sp1 < Sp3 Then
                MyVal.Add((Sp1 * 0.3 + Sp3 * 0.7))
            Else
                MyVal.Add((Sp1 * 0.5 + Sp3 * 0.5))
            End If
            MyVal.Add(Sp3)
            Return MyVal
        End Function

        ''' <summary>
        ''' Cosine of the angle between RES.xAxisRAD and the reference angle: 1 when they are
        ''' aligned, −1 when opposite.
        ''' </summary>
        Function GlobalAxisXdirection(ByRef AngREFrad As Double) As Double
            GlobalAxisXdirection = Math.Cos(RES.xAxisRAD - AngREFrad)
        End Function
        ''' <summary>
        ''' Reduces that cosine to its sign, a drawing scale of 1 or −1. It returns 0 only when the
        ''' cosine is exactly zero.
        ''' </summary>
        Function DrawScaleSimple(ByRef AngREFrad As Double) As Double
            Dim m As Double = GlobalAxisXdirection(AngREFrad)
            If m > 0.0# Then
                Return 1.0#
            ElseIf m < 0.0# Then
                Return -1.0#
            Else
                Return 0.0#
            End If
        End Function


        ''' <summary>
        ''' Trapezoid integral of left wave pressure plus left flow pressure over every segment; the
        ''' right-side arrays are not read.
        ''' </summary>
        Function WaveAndFloodForcesLineLoad(ByRef MyN As Integer) As Double
            Dim F As Double
            For i As Integer = 0 To RES.EL.GetUpperBound(0) - 1
                F += (0.5 * (uWaveL(i, MyN) + uWaveL(i + 1, MyN))) * (RES.EL(i) - RES.EL(i + 1))
                F += 0.5 * (uFlowL(i, MyN) + uFlowL(i + 1, MyN)) * (RES.EL(i) - RES.EL(i + 1))
            Next
            Return F
        End Function

        ''' <summary>
        ''' Returns the elevation of the resultant of left wave plus flow pressure, measured up from
        ''' the bottom node y0. Each segment splits into a rectangle of the top value at mid-length
        ''' and a triangle of the difference placed two thirds of the length above the lower node.
        ''' Example: EL 10 to 8 with top 0 and bottom 6 gives F 6 and moment 8, so the result is
        ''' 9.333. If the force or the moment is zero, y0 is returned.
        ''' </summary>
        Function WaveFloodForceMomentCenter(ByRef MyN As Integer) As Double
            Dim F As Double, f1 As Double, f2 As Double, m1 As Double
            Dim i As Integer = RES.EL.GetUpperBound(0)
            Dim y0 As Double = RES.EL(i)
            WaveFloodForceMomentCenter = y0
            For i = 0 To RES.EL.GetUpperBound(0) - 1
                Dim f1i As Double = (uWaveL(i, MyN) + uFlowL(i, MyN))
                Dim f2i As Double = (uWaveL(i + 1, MyN) + uFlowL(i + 1, MyN))
                F += 0.5 * (f1i + f2i) * (RES.EL(i) - RES.EL(i + 1))
                f1 = (f1i * (RES.EL(i) - RES.EL(i + 1))) * (0.5 * (RES.EL(i) - RES.EL(i + 1)) + RES.EL(i + 1) - y0)
                f2 = (0.5 * (f2i - f1i) * (RES.EL(i) - RES.EL(i + 1))) * (2.0 * (RES.EL(i) - RES.EL(i + 1)) / 3.0 + RES.EL(i + 1) - y0)
                m1 += f1 + f2
            Next
            If F <> 0.0# And m1 <> 0.0# Then
                WaveFloodForceMomentCenter = m1
                WaveFloodForceMomentCenter /= F
                WaveFloodForceMomentCenter += y0
            End If
        End Function

        ''' <summary>
        ''' Sums the pressures at node i, stage MyN: optional left wave and flow, the I-end or J-end
        ''' seismic and surcharge values, one soil pressure, and left water pressure.
        ''' SOIL_PRESSURE_TYPE −1 adds no soil, 1 adds at-rest So, and any other value adds active
        ''' Sa. Soil values come from the left spring records only.
        ''' </summary>
        Function TotalStressAtNode(ByRef i As Integer, ByRef MyN As Integer, ByVal IsInode As Boolean, ByVal IncludeWaveB As Boolean, ByVal SOIL_PRESSURE_TYPE As Integer) As Double
            Dim Fs As Double
            If IncludeWaveB Then
                Fs += (uWaveL(i, MyN) + uFlowL(i, MyN))
            End If
            If IsInode Then
                Fs += EQI(i, MyN) + EQIw(i, MyN) + QpresI(i, MyN)
                Select Case SOIL_PRESSURE_TYPE
                    Case -1
                    Case 1
                        Fs += SpLI(i).So(MyN)
                    Case Else
                        Fs += SpLI(i).Sa(MyN)
                End Select
            Else
                Fs += EQJ(i, MyN) + EQJw(i, MyN) + QpresJ(i, MyN)
                Select Case SOIL_PRESSURE_TYPE
                    Case -1
                    Case 1
                        Fs += SpLJ(i).So(MyN)
                    Case Else
                        Fs += SpLJ(i).Sa(MyN)
                End Select
            End If
            Fs += WpresL(i, MyN)
            Return Fs
        End Function


        ''' <summary>
        ''' Same moment-centre computation as WaveFloodForceMomentCenter. Here each segment's top
        ''' value is the J-end total at node i and its bottom value the I-end total at node i+1,
        ''' both from TotalStressAtNode. It returns the bottom elevation when the force or the
        ''' moment is zero.
        ''' </summary>
        Function TotalForceMomentCenter(ByRef MyN As Integer, ByVal IncludeWaveB As Boolean, ByVal SOIL_PRESSURE_TYPE As Integer) As Double
            Dim F As Double, f1 As Double, f2 As Double, m1 As Double
            Dim i As Integer = RES.EL.GetUpperBound(0)
            Dim y0 As Double = RES.EL(i)

            TotalForceMomentCenter = y0
            For i = 0 To RES.EL.GetUpperBound(0) - 1
                Dim f1i As Double = TotalStressAtNode(i, MyN, False, IncludeWaveB, SOIL_PRESSURE_TYPE)
                Dim f2i As Double = TotalStressAtNode(i + 1, MyN, True, IncludeWaveB, SOIL_PRESSURE_TYPE)
                F += 0.5 * (f1i + f2i) * (RES.EL(i) - RES.EL(i + 1))
                f1 = (f1i * (RES.EL(i) - RES.EL(i + 1))) * (0.5 * (RES.EL(i) - RES.EL(i + 1)) + RES.EL(i + 1) - y0)
                f2 = (0.5 * (f2i - f1i) * (RES.EL(i) - RES.EL(i + 1))) * (2.0 * (RES.EL(i) - RES.EL(i + 1)) / 3.0 + RES.EL(i + 1) - y0)
                m1 += f1 + f2
            Next
            If F <> 0.0# And m1 <> 0.0# Then
                TotalForceMomentCenter = m1
                TotalForceMomentCenter /= F
                TotalForceMomentCenter += y0
            End If
        End Function

        ''' <summary>
        ''' Adds left at-rest soil, left water, surcharge, seismic and left wave/flow thrusts over
        ''' the whole wall, each multiplied by S. It resolves the total along RES.xAxisRAD as X =
        ''' F·cos and Y = F·sin; for example, F 100 at 90° gives X ≈ 0 and Y = 100. It returns
        ''' Nothing when RES.EL is unset or the total is zero or negative.
        ''' </summary>
        Function CalculateTotalForceXY(ByRef MyN As Integer, ByVal TYPE_SOIL_PRESSURE As Integer) As NodeTools.NODE
            If RES.EL Is Nothing Then Return Nothing
            Dim F, wA, wQ, wEq, wWave, F1, F2 As Double
            Dim EL As Integer
            EL = RES.EL.GetUpperBound(0)
            'SEISMIC LOADS AND PRESSURE ARE RESULTED AS EQI & EQJ
            F = AtRestLinearPressureThrust(MyN, 0, EL, -1) * S
            wA = WaterLinearPressureThrust(MyN, 0, EL, -1) * S
            wQ = SurchargeLinearPressureThrust(MyN, 0, EL) * S
            wEq = EarthquakeLinearPressureThrust(MyN, 0, EL) * S
            wWave = WaveAndFloodForcesLineLoad(MyN) * S
            F += (wA + wQ + wEq + wWave)
            If F <= 0 Then Return Nothing
            Dim teta As Double
            teta = RES.xAxisRAD
            F1 = Math.Cos(teta)
            F2 = Math.Sin(teta)
            Return New NodeTools.NODE With {.X = F * F1, .Y = F * F2}
        End Function

    End Class

End Module
