Partial Module SoilSpringSetup

    ''' <summary>
    ''' Thin wrapper: moves the project model to the front and passes False as the final flag of
    ''' FEM_Solution_Fixed.
    ''' </summary>
    Public Sub FEM_Solution_WMATA(IDesign As Integer, ByRef L As WallAnalysis.WallSolver, ByRef S As StageListHelpers.StageSettings, ByRef ssoil As List(Of SoilReinforcement.Support), ByRef LPc As FlowBoundaryHelpers.AnalysisOptions, ByRef SC As BoringHelpers.Boring, iBermCond As Integer, iSHR As Integer, ByRef NL As Integer, lpassindex As Integer,
                         ByRef H As SummaryTableBuilder.DesignSection, ByRef FORCEsMAIN_WORKSPACE As SoilCodeDefaults.SoilCodeSet, ByRef NumEarthAnchor As Integer, ByRef Err_EXCAV_in_Struct As Boolean, ByRef delta As Double, ByRef fstr As String, ByRef suf As String,
                          ByRef isBerm As Boolean, ByRef exlo As FormulaFormatting.FractionBuilder, _gamw As Double, ByRef FastOF As List(Of EarthPressure.SoilLayer2), ByRef passive As WallAnalysis.RetainingWall, ByRef WMATA As CountryLookup.ProjectModel)

        'this is the FEM solver with error treatment for negative FS that we used, and PASS option
        FEM_Solution_Fixed(WMATA, IDesign, L, S, ssoil, LPc, SC, iBermCond, iSHR, NL, lpassindex, H, FORCEsMAIN_WORKSPACE, NumEarthAnchor, Err_EXCAV_in_Struct, delta, fstr, suf, isBerm, exlo, _gamw, FastOF, passive, False)

    End Sub


    Public Sub Recorrect_Fixed_FEM_M(ByRef BMEN() As Double, ByRef L As WallAnalysis.WallSolver, ByRef iSHR As Integer, ByRef NL As Integer, ByRef BMENtop As Double, ByRef BMENbot As Double)
        ' BOUNDARY CONDITION
        ' FROM LEVEL COL. TO TOP THE BENDING MOMENT IS PURElY ELASTIC
        Dim j As Integer
        ' Constant shift that forces BMEN(iSHR) to -BMENtop. For example, BMENtop=10 and
        ' BMEN(iSHR)=4 give a shift of -14, so BMEN(iSHR) becomes -10.
        Dim BMENCOR As Double = (-BMENtop - BMEN(iSHR))
        ' The shift also moves BMEN(NL), so the bottom correction below must be computed after
        ' this loop.
        For j = iSHR To NL
            BMEN(j) = BMEN(j) + BMENCOR
        Next
        ' FROM BOTTOM TILL LEVEL COL THE BENDING MOMENT IS LINEAR WITH VARIABLE STIFFNESS
        BMENCOR = (BMENbot - BMEN(NL))
        ' The weight is 1 at NL, so BMEN(NL) becomes BMENbot, and 0 at iSHR. The lower bound never
        ' goes below index 2.
        For j = NL To System.Math.Max(iSHR, 2) Step -1 ' RECORRECT FROM NL TO THE FIXED LEVEL IN THIS CASE WE CORRECT ONLY IN EXCAVATE SIDE I COMMENT LEVEL IN THE BERM SIDE
            ' When iSHR equals NL the denominator is zero, so the step is skipped.
            If iSHR <> NL Then BMEN(j) = BMEN(j) + BMENCOR * (L.RES.EL(iSHR) - L.RES.EL(j)) / (L.RES.EL(iSHR) - L.RES.EL(NL))
        Next

    End Sub

    Public Function FS_Toe_MULTI(iMode As Integer, ByRef L As WallAnalysis.WallSolver, ByRef S As StageListHelpers.StageSettings, iNL As Integer, iLpass As Integer, ByRef SPre() As Double, Hpass As Double,
                          ByRef unbalanceforce As Double, ByRef FMob As Double, ByRef FSP As Double, ByRef NotPredict As Boolean, ByRef xToe As Double,
                          ByRef ZToe As Double, ByRef ktow As Double, ByRef fstr As String, ByRef suf As String, ByRef isBerm As Boolean,
                          ByRef exlo As FormulaFormatting.FractionBuilder, ByRef IDES As Boolean, ByRef Ppassive As WallAnalysis.RetainingWall, ByRef FullUnloadOF As ProjectInfoHelper.ProjectInfo2, Optional EndOfPassSKINFAILURE As Double = 0) As Double

        Dim HpassUsed As Double = Hpass
        ' The lower of the two elevations is the one used.
        If Ppassive.UseElPass Then HpassUsed = System.Math.Min(HpassUsed, Ppassive.ELpass)

        If S.ax Then
            Return FS_Toe_MULTI_NETPRESSURES(iMode, L, S, iNL, iLpass, SPre, HpassUsed, unbalanceforce, FMob, FSP, NotPredict, xToe, ZToe, ktow, fstr, suf, isBerm, exlo, IDES, Ppassive, FullUnloadOF, EndOfPassSKINFAILURE)
        Else
            Return FS_Toe_MULTI_GROSSMETHOD(iMode, L, S, iNL, iLpass, SPre, HpassUsed, unbalanceforce, FMob, FSP, NotPredict, xToe, ZToe, ktow, fstr, suf, isBerm, exlo, IDES, Ppassive, FullUnloadOF, EndOfPassSKINFAILURE)
        End If

    End Function

End Module
