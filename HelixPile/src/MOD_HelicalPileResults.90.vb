Partial Module MOD_HelicalPileResults
    Partial Public Class HelicalPileResults

        ''' <summary>
        ''' Copies the results of stage MyN into R, the per-stage arrays that Redim_ResultsNstages
        ''' sizes, so that R draws and reports that stage as this pile does. R must have been sized
        ''' for MyN. The stage's stress points are copied through CopyStressPoint.
        ''' </summary>
        Public Sub CopyStageResults(ByRef R As HelicalPileResults, ByRef MyN As Integer)
            ' Transfers one stage of results from this pile into another HelicalPileResults object
            ' by assigning each per-stage array element at index MyN from Me to R. Only slot MyN
            ' is written, and R's other stages keep whatever they held. The assignments do not
            ' depend on each other; the stress points are handled last, through CopyStressPoint.
            ' Nothing is recalculated, so R ends up with exactly the values this pile stored for
            ' that stage.
            R.IsActive(MyN) = IsActive(MyN)
            ' An index past the end of any array in Me or R throws at that line, and R keeps the
            ' fields already written before it, so a failed call can leave a stage half copied.
            R.ResultsExist(MyN) = ResultsExist(MyN)
            R.MxALL(MyN) = MxALL(MyN) : R.MxULT(MyN) = MxULT(MyN) : R.MyALL(MyN) = MyALL(MyN) : R.MyULT(MyN) = MyULT(MyN)
            R.Fx(MyN) = Fx(MyN) : R.FxTension(MyN) = FxTension(MyN)
            R.LoadVx(MyN) = LoadVx(MyN) : R.LoadVy(MyN) = LoadVy(MyN) : R.LoadMxx(MyN) = LoadMxx(MyN) : R.LoadMyy(MyN) = LoadMyy(MyN)
            R.M(MyN) = M(MyN) : R.Flat(MyN) = Flat(MyN) : R.FS_ULT(MyN) = FS_ULT(MyN) : R.FS_GEO(MyN) = FS_GEO(MyN)
            R.Pall(MyN) = Pall(MyN) : R.Pult(MyN) = Pult(MyN)
            R.PallSTR(MyN) = PallSTR(MyN) : R.PultSTR(MyN) = PultSTR(MyN) : R.PallGEO(MyN) = PallGEO(MyN) : R.PultGEO(MyN) = PultGEO(MyN)
            R.PallGEOtension(MyN) = PallGEOtension(MyN) : R.PultGEOtension(MyN) = PultGEOtension(MyN)
            R.PallSTRtension(MyN) = PallSTRtension(MyN) : R.PultSTRtension(MyN) = PultSTRtension(MyN)
            R.PallTension(MyN) = PallTension(MyN) : R.PultTension(MyN) = PultTension(MyN)
            ' The overall check is copied as stored rather than rebuilt from the GEO and STR
            ' checks that follow, so it keeps its value even if those parts would give a different
            ' result.
            R.StressCheck(MyN) = StressCheck(MyN)
            R.StressCheckGEO(MyN) = StressCheckGEO(MyN) : R.StressCheckGEOcomp(MyN) = StressCheckGEOcomp(MyN) : R.StressCheckGEOtension(MyN) = StressCheckGEOtension(MyN)
            R.StressCheckSTR(MyN) = StressCheckSTR(MyN) : R.StressCheckSTRcomp(MyN) = StressCheckSTRcomp(MyN) : R.StressCheckSTRtension(MyN) = StressCheckSTRtension(MyN)
            R.CapSTRcalc(MyN) = CapSTRcalc(MyN) : R.CapGEOcalc(MyN) = CapGEOcalc(MyN)
            R.Tsteel(MyN) = Tsteel(MyN) : R.Tprotection(MyN) = Tprotection(MyN) : R.TlossSteel(MyN) = TlossSteel(MyN) : R.TlossProtect(MyN) = TlossProtect(MyN)
            R.FXshaftGEO(MyN) = FXshaftGEO(MyN) : R.FXshaftTensionGEO(MyN) = FXshaftTensionGEO(MyN) : R.FXshaftGEO_ULT(MyN) = FXshaftGEO_ULT(MyN)
            R.FXcylinderGEO(MyN) = FXcylinderGEO(MyN) : R.FXcylinderGEO_Tension(MyN) = FXcylinderGEO_Tension(MyN) : R.FXcylinderGEO_ULT(MyN) = FXcylinderGEO_ULT(MyN)
            R.FXindividualPlate(MyN) = FXindividualPlate(MyN) : R.FXindividualPlate_ULT(MyN) = FXindividualPlate_ULT(MyN)
            R.FXindividualPlateTension(MyN) = FXindividualPlateTension(MyN) : R.FXindividualPlateTension_ULT(MyN) = FXindividualPlateTension_ULT(MyN)
            R.FXcylinderMethod(MyN) = FXcylinderMethod(MyN) : R.FXcylinderMethod_ULT(MyN) = FXcylinderMethod_ULT(MyN)
            R.FXcylinderMethod_Tension(MyN) = FXcylinderMethod_Tension(MyN) : R.FXcylinderMethod_Tension_ULT(MyN) = FXcylinderMethod_Tension_ULT(MyN)
            R.FXshaftCylinderGEO(MyN) = FXshaftCylinderGEO(MyN) : R.FXshaftCylinderGEO_ULT(MyN) = FXshaftCylinderGEO_ULT(MyN) : R.FXshaftCylinderGEOtension(MyN) = FXshaftCylinderGEOtension(MyN)
            R.Lunbraced(MyN) = Lunbraced(MyN)
            R.PYresponse(MyN) = PYresponse(MyN)
            R.PYcriteria(MyN) = PYcriteria(MyN)
            R.LateralPY(MyN) = LateralPY(MyN) : R.LateralPY_YY(MyN) = LateralPY_YY(MyN)
            R.MyXML(MyN) = MyXML(MyN)
            ' CopyStressPoint takes the source first and the destination second, so swapping the
            ' arguments would overwrite this pile's stress points with R's.
            CopyStressPoint(StressPoints(MyN), R.StressPoints(MyN))
        End Sub

    End Class
End Module
