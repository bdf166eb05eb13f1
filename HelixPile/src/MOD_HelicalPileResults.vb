''' <summary>
''' Holds the result records of a pile analysis and turns them into string tables, graph curves and
''' critical values. The structures carry per-point soil and pile values (StressPoint,
''' PYpileResult), load-displacement curves (PYresponse, grouped per settlement criterion in
''' PYresponseList) and lateral push-over points (LateralPilePushOverResult, grouped per stage in
''' LateralPileStagePYresults). HelicalPileResults keeps one slot per stage in parallel arrays.
''' Redim_ResultsNstages sizes and clears them, callers fill them, and then the Determine and
''' UpdateLateral methods reduce them to critical stages and reported values. The Generate methods
''' write everything into string grids indexed (column, row), whose first two rows are headings and
''' units. The upper bound of IsActive is the stage count that many loops use, so the other
''' per-stage arrays must be at least that long.
''' </summary>
Module MOD_HelicalPileResults


    ''' <summary>
    ''' Copies every per-point array through GeometryHelpers.Array_Copy. Arrays of results, lists and
    ''' HasExternalCasing are assigned, so source and destination then share the same array or list
    ''' object. MyXML is not copied. destination must stay ByRef because StressPoint is a structure.
    ''' </summary>
    Public Sub CopyStressPoint(ByRef source As StressPoint, ByRef destination As StressPoint)
        ' The arrays are copied in declaration order. Only fields named in this routine reach
        ' destination, so a field added to StressPoint must also be added here or it will silently
        ' keep its old value in the copy.
        GeometryHelpers.Array_Copy(source.Z, destination.Z)
        GeometryHelpers.Array_Copy(source.X, destination.X)
        GeometryHelpers.Array_Copy(source.Y, destination.Y)
        GeometryHelpers.Array_Copy(source.SVeff, destination.SVeff)
        GeometryHelpers.Array_Copy(source.SHeff, destination.SHeff)
        GeometryHelpers.Array_Copy(source.KhLat, destination.KhLat)
        GeometryHelpers.Array_Copy(source.SVtot, destination.SVtot)
        GeometryHelpers.Array_Copy(source.U, destination.U)
        GeometryHelpers.Array_Copy(source.fr, destination.fr)
        GeometryHelpers.Array_Copy(source.q, destination.q)
        GeometryHelpers.Array_Copy(source.c, destination.c)
        GeometryHelpers.Array_Copy(source.tf_shaft, destination.tf_shaft)
        GeometryHelpers.Array_Copy(source.tf_down, destination.tf_down)
        GeometryHelpers.Array_Copy(source.PdownDrag, destination.PdownDrag)
        GeometryHelpers.Array_Copy(source.dyGlobal, destination.dyGlobal)
        GeometryHelpers.Array_Copy(source.tf_shaftForTorque, destination.tf_shaftForTorque)
        GeometryHelpers.Array_Copy(source.D_Shaft, destination.D_Shaft)
        GeometryHelpers.Array_Copy(source.D_FINS, destination.D_FINS)

        GeometryHelpers.Array_Copy(source.tf_cylinder, destination.tf_cylinder)
        GeometryHelpers.Array_Copy(source.D_Cylinder, destination.D_Cylinder)
        GeometryHelpers.Array_Copy(source.xWidth, destination.xWidth)
        GeometryHelpers.Array_Copy(source.yWidth, destination.yWidth)
        GeometryHelpers.Array_Copy(source.OCR, destination.OCR)

        GeometryHelpers.Array_Copy(source.MySurfaceAng, destination.MySurfaceAng)
        GeometryHelpers.Array_Copy(source.KaLat, destination.KaLat)
        GeometryHelpers.Array_Copy(source.KpLat, destination.KpLat)
        GeometryHelpers.Array_Copy(source.N60, destination.N60)
        GeometryHelpers.Array_Copy(source.N60_NotDepthCorrected, destination.N60_NotDepthCorrected)
        GeometryHelpers.Array_Copy(source.Nspt, destination.Nspt)
        GeometryHelpers.Array_Copy(source.N10, destination.N10)
        GeometryHelpers.Array_Copy(source.Vpile, destination.Vpile)
        GeometryHelpers.Array_Copy(source.Omega, destination.Omega)
        GeometryHelpers.Array_Copy(source.NHsectionID, destination.NHsectionID)
        GeometryHelpers.Array_Copy(source.percentageL, destination.percentageL)
        GeometryHelpers.Array_Copy(source.Lid, destination.Lid)
        GeometryHelpers.Array_Copy(source.PER, destination.PER)
        GeometryHelpers.Array_Copy(source.X3D, destination.X3D)
        GeometryHelpers.Array_Copy(source.Y3D, destination.Y3D)
        GeometryHelpers.Array_Copy(source.Z3D, destination.Z3D)
        GeometryHelpers.Array_Copy(source.dz_soil, destination.dz_soil)
        GeometryHelpers.Array_Copy(source.uWaveX, destination.uWaveX)
        GeometryHelpers.Array_Copy(source.uWaveY, destination.uWaveY)
        GeometryHelpers.Array_Copy(source.uFlowX, destination.uFlowX)
        GeometryHelpers.Array_Copy(source.uFlowY, destination.uFlowY)

        ' From here on, the values are plain assignments. The scalar maxima are copied by value
        ' because Double is a value type. The reference-type fields (arrays of structures and List
        ' objects) are assigned as references, as the summary above notes.
        destination.PYpileRES = source.PYpileRES
        destination.PYpileRESDyn = source.PYpileRESDyn
        destination.AxialSpring = source.AxialSpring
        destination.AxialSpringTension = source.AxialSpringTension
        destination.PYpileSTR = source.PYpileSTR
        destination.PYpileRES3D = source.PYpileRES3D
        destination.FRADIAL = source.FRADIAL
        destination.Vxmax = source.Vxmax
        destination.Vymax = source.Vymax
        destination.Mxmax = source.Mxmax
        destination.Mymax = source.Mymax
        destination.Dxmax = source.Dxmax
        destination.Dymax = source.Dymax
        destination.DzMax = source.DzMax
        destination.DzMin = source.DzMin
        destination.HasExternalCasing = source.HasExternalCasing
        ' Each soil layer is cloned through Clone(False). When source.SL is Nothing or has no
        ' elements, nothing is done here, so destination keeps whatever SL array it held before
        ' the call rather than being cleared.
        If source.SL IsNot Nothing Then
            Dim iUB As Integer = source.SL.GetUpperBound(0)
            If iUB >= 0 Then
                ' The destination array is reallocated to the source length before filling. With
                ' iUB = 4, for example, it becomes a fresh five-element array and any longer
                ' previous array is dropped.
                ReDim destination.SL(iUB)
                For i = 0 To iUB
                    destination.SL(i) = source.SL(i).Clone(False)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies a load-displacement curve by passing its P and y arrays through Array_Copy. POS is
    ''' not copied, so P2 keeps its own POS value.
    ''' </summary>
    Public Sub CopyPYresponse(ByRef P1 As PYresponse, ByRef P2 As PYresponse)
        GeometryHelpers.Array_Copy(P1.P, P2.P)
        GeometryHelpers.Array_Copy(P1.y, P2.y)
        ' The name is only overwritten when the source has one. A source with an empty name, or
        ' Nothing (which VB compares as equal to ""), leaves P2 with its existing Name.
        If P1.Name <> "" Then P2.Name = P1.Name
    End Sub
    ''' <summary>
    ''' Copies P1 into P2, scales every displacement of P2 by ymult, and then replaces an all-zero
    ''' load curve with a minimal two-point curve. ymult is passed ByRef but is only read. Example:
    ''' P = {0, 40, 60}, y = {0, 2, 4}, ymult = 0.5 gives P2.y = {0, 1, 2}, with P unchanged.
    ''' </summary>
    Public Sub CopyPYresponseAndMultY(ByRef P1 As PYresponse, ByRef P2 As PYresponse, ByRef ymult As Double)
        ' The copy must come first, because the scaling below works on P2 and would otherwise
        ' scale whatever P2 held before.
        CopyPYresponse(P1, P2)
        ' Only y is scaled. Loads stay as copied, so the curve is stretched or squeezed along the
        ' displacement axis alone.
        If P2.y IsNot Nothing Then
            For i = 0 To P2.y.GetUpperBound(0)
                P2.y(i) *= ymult
            Next
        End If

        ' The zero-load test loops over P2.P under the y-not-Nothing guard, so P2.P is expected to
        ' be allocated whenever P2.y is. The test stops at the first nonzero load.
        If P2.y IsNot Nothing Then
            Dim zeroP = True
            For i = 0 To P2.P.GetUpperBound(0)
                If P2.P(i) <> 0 Then
                    zeroP = False
                    Exit For
                End If
            Next

            ' When every load is exactly zero, both arrays are rebuilt as two points, (y=0, P=0)
            ' and (y=1, P=0.001). Any earlier length and any scaled y values are discarded. For
            ' example, P = {0, 0, 0} with y = {0, 1, 2} ends as P = {0, 0.001} and y = {0, 1}.
            If zeroP Then
                ReDim P2.P(1)
                ReDim P2.y(1)
                P2.P(0) = 0
                P2.y(0) = 0
                P2.P(1) = 0.001
                P2.y(1) = 1
            End If
        End If
    End Sub
    ''' <summary>
    ''' Holds the values of one stage at each analysis point along the pile. Most arrays are
    ''' parallel and indexed by point. The table methods read Z, X, the stress arrays, D_Shaft and
    ''' the others up to the upper bound of SL. Every per-point array used there must therefore be
    ''' at least as long as SL.
    ''' </summary>
    Public Structure StressPoint
        Dim Z() As Double
        Dim X() As Double
        Dim Y() As Double
        Dim SVeff() As Double
        Dim SHeff() As Double
        Dim KhLat() As Double
        Dim SVtot() As Double
        Dim U() As Double
        Dim fr() As Double
        Dim q() As Double
        Dim c() As Double

        Dim tf_shaft() As Double
        Dim tf_down() As Double 'shaft friction for uplift or down drag
        Dim PdownDrag() As Double
        Dim dyGlobal() As Double

        'Used for helical pile strength
        Dim tf_shaftForTorque() As Double
        Dim D_Shaft() As Double
        Dim D_FINS() As Double


        Dim tf_cylinder() As Double
        Dim D_Cylinder() As Double
        Dim xWidth() As Double 'piecewise width the cylinder is responsible for
        Dim yWidth() As Double

        ''' <summary>
        ''' The upper bound of SL sets the number of data rows in the stress-point tables. Its
        ''' PYmodel, kReese, e50, Krm, RQD and RockQu values feed the lateral parameter table.
        ''' CopyStressPoint clones each layer rather than sharing them.
        ''' </summary>
        Dim SL() As EarthPressure.SoilLayer2
        Dim OCR() As Double

        ''' <summary>
        ''' Per-point lateral member results, indexed like Z. Element 0 is the point from which
        ''' FindPointIndexFromTop measures distance. The lateral critical, report and summary
        ''' methods read element 0 as the stage's reported displacement and force.
        ''' </summary>
        Dim PYpileRES() As PYpileResult
        ''' <summary>
        ''' Held as a List of arrays, so CopyStressPoint's assignment makes source and destination
        ''' refer to the same List object.
        ''' </summary>
        Dim PYpileRESDyn As List(Of PYpileResult())
        Dim AxialSpring() As PYresponse
        Dim AxialSpringTension() As PYresponse
        ''' <summary>
        ''' Like PYpileRESDyn, this List is shared by reference after CopyStressPoint rather than
        ''' duplicated.
        ''' </summary>
        Dim PYpileSTR As List(Of PYresponse)
        Dim MySurfaceAng() As Double 'used for lateral spring with depth normal to surface

        Dim KaLat() As Double
        Dim KpLat() As Double
        Dim N60() As Double
        Dim N60_NotDepthCorrected() As Double 'not dephth corrected
        Dim Nspt() As Double
        Dim N10() As Double

        ''' <summary>
        ''' MyXML is the one array field that CopyStressPoint leaves untouched, so a copied
        ''' StressPoint keeps its own formatting builders.
        ''' </summary>
        Dim MyXML() As FormulaFormatting.FractionBuilder

        Dim Vpile() As Double 'Volume based on perimeter alpha * area of Cylinder/unit length
        Dim Omega() As Double
        Dim NHsectionID() As Integer
        Dim percentageL() As Double 'percentage of L inside the full steel or construction...used for checks
        Dim Lid() As Integer 'Lid
        Dim PER() As Double
        Dim HasExternalCasing() As Boolean 'see if the steel section has an external casing for corrosion protection
        Dim PYpileRES3D() As PYpileResult
        ''' <summary>
        ''' The eight scalar maxima (V, M, Dx, Dy, Dz) are copied by value in CopyStressPoint,
        ''' unlike the reference-type fields beside them.
        ''' </summary>
        Dim Vxmax As Double
        Dim Vymax As Double
        Dim Mxmax As Double
        Dim Mymax As Double

        Dim Dxmax As Double
        Dim Dymax As Double
        Dim DzMax As Double
        Dim DzMin As Double

        Dim X3D() As Double
        Dim Y3D() As Double
        Dim Z3D() As Double

        Dim dz_soil() As Double

        Dim uWaveX() As Double
        Dim uWaveY() As Double
        Dim uFlowX() As Double
        Dim uFlowY() As Double

        Dim FRADIAL() As PYresponse

    End Structure
    ''' <summary>
    ''' Defines a load-displacement curve as parallel arrays P (load) and y (displacement).
    ''' FindForceAtY and ReturnPatY interpolate P at a given y. ReturnPatY treats the last y as the
    ''' end of the curve, so y is expected to rise along the array. GenerateSummaryPYdata reads y at
    ''' every index of P, so the two arrays must have equal length.
    ''' </summary>
    Public Structure PYresponse
        Dim P() As Double
        Dim y() As Double
        ''' <summary>
        ''' POS is not carried over by CopyPYresponse, unlike P, y and a nonempty Name.
        ''' </summary>
        Dim POS As Double
        Dim Name As String
    End Structure

    ''' <summary>
    ''' Groups one stage's settlement-criterion results. PY, HasPult, Pult, yUlt, Pall and yAll are
    ''' indexed by criterion and sized in Redim_ResultsNstages to the criteria table. The GEO
    ''' scalars are single values per stage: GenerateSummaryPYresponse reports a stage only when
    ''' PultGEO is above zero.
    ''' </summary>
    Public Structure PYresponseList
        Dim PY() As PYresponse
        Dim HasPult() As Boolean
        Dim Pult() As Double
        Dim yUlt() As Double
        Dim Pall() As Double
        Dim yAll() As Double
        Dim PallGEO As Double
        Dim yALLGEO As Double
        Dim PultGEO As Double
        Dim yUltGEO As Double
    End Structure

    ''' <summary>
    ''' Holds one stage's lateral push-over curve plus the values reported from it. PY has one
    ''' element per assumed displacement (see Redim_LateralStageResults). DXreport, Mreport and
    ''' FXreport are written by the UpdateLateralReported and UpdateLateralCritical methods.
    ''' </summary>
    Public Structure LateralPileStagePYresults
        Dim PY() As LateralPilePushOverResult
        ''' <summary>
        ''' DXisReported is not set or read by any method of HelicalPileResults; it only travels
        ''' with the structure.
        ''' </summary>
        Dim DXisReported As Boolean
        Dim DXreport As Double
        Dim Mreport As Double
        Dim FXreport As Double
    End Structure
    ''' <summary>
    ''' Holds one push-over point: displacement DX, maximum moment M and lateral force Fx. The same
    ''' shape is reused for LateralCritical, LateralCritical_YY and LateralCritical_COMB. In those
    ''' fields the YY version stores DY and the YY force in the DX and Fx members.
    ''' </summary>
    Public Structure LateralPilePushOverResult

        Dim DX As Double
        Dim M As Double
        Dim Fx As Double
    End Structure

    Public Structure LateralPYmult
        Dim D As Double
        Dim P As Double
        Dim y As Double
    End Structure

    Public Structure FootingPileSummary
        Dim Vxmax As Double
        Dim Vymax As Double
        Dim Mxmax As Double
        Dim Mymax As Double
        Dim MxMaxCap As Double
        Dim MyMaxCap As Double
        Dim Dxmax As Double
        Dim Dymax As Double
        Dim Dzmax As Double
        Dim Dzmin As Double
        Dim Pmin As Double
        Dim Pmax As Double
        Dim Mmax As Double
        Dim Vmax As Double
        Dim Dmax As Double

        Dim MmaxCAP As Double
        Dim Cap_MmaxXX As Double
        Dim Cap_MmaxYY As Double
        Dim Cap_MminXX As Double
        Dim Cap_MminYY As Double
        Dim Cap_VminXX As Double
        Dim Cap_VminYY As Double

        Dim Cap_VmaxXX As Double
        Dim Cap_VmaxYY As Double
        Dim Cap_DxMax As Double
        Dim Cap_DxMin As Double
        Dim Cap_DyMax As Double
        Dim Cap_DyMin As Double
        Dim Cap_DzMax As Double
        Dim Cap_DzMin As Double
        Dim Cap_Dmax As Double

        Dim Cap_RGEO_DES As Double
        Dim CAP_RGEO_ULT As Double
        Dim Cap_RGEO_DES_TENS As Double
        Dim Cap_RGEO_ULT_TENS As Double


        Dim Cap_RDES_COMP As Double
        Dim Cap_RDES_TENS As Double
        Dim Cap_RULT_COMP As Double
        Dim Cap_RULT_TENS As Double
        Dim Freactions As Double

    End Structure
    ''' <summary>
    ''' Holds the member forces, displacements and capacity data at one analysis point. XX and YY
    ''' are the two lateral directions. SetCombinedStressPointResults fills the _COMB fields, DxMax
    ''' and HReaction_COMB as vector magnitudes of the XX and YY pairs.
    ''' </summary>
    Public Structure PYpileResult
        Dim MTOP_XX As Double
        Dim MBOT_XX As Double
        Dim VTOP_XX As Double
        Dim VBOT_XX As Double

        Dim MTOP_YY As Double
        Dim MBOT_YY As Double
        Dim VTOP_YY As Double
        Dim VBOT_YY As Double

        Dim MTOP_XX_global As Double
        Dim MBOT_XX_global As Double
        Dim VTOP_XX_global As Double
        Dim VBOT_XX_global As Double

        Dim MTOP_YY_global As Double
        Dim MBOT_YY_global As Double
        Dim VTOP_YY_global As Double
        Dim VBOT_YY_global As Double

        ''' <summary>
        ''' The _COMB values are not set where XX and YY results are written. They are only valid
        ''' after SetCombinedStressPointResults has run.
        ''' </summary>
        Dim MTOP_COMB As Double
        Dim MBOT_COMB As Double
        Dim VTOP_COMB As Double
        Dim VBOT_COMB As Double

        Dim DX As Double
        Dim DY As Double
        Dim DZ As Double

        ''' <summary>
        ''' DxMax is overwritten by SetCombinedStressPointResults with sqrt(DX² + DY²), so it is the
        ''' combined lateral displacement rather than a maximum over points.
        ''' </summary>
        Dim DxMax As Double
        Dim DxEigen() As Double
        Dim DyEigen() As Double
        Dim DzEigen() As Double

        Dim RX As Double
        Dim RY As Double
        Dim RZ As Double

        Dim HReaction_XX As Double
        Dim HReaction_YY As Double
        Dim HReaction_XX_global As Double
        Dim HReaction_YY_global As Double
        Dim HReaction_COMB As Double
        Dim FReaction_XX As Double
        Dim FReaction_YY As Double

        'Cap data
        Dim SECTION_TYPE As Integer
        Dim Paxial As Double
        Dim PaxialBot As Double
        Dim McapXX As Double
        Dim McapYY As Double
        Dim VcapTOP As Double
        Dim VcapBOT As Double
        Dim VcapTOPYY As Double
        Dim VcapBOTYY As Double
        Dim VcapXX As Double
        Dim VcapYY As Double
        Dim Pcap As Double
        Dim StressCheck As Double
        Dim StressCheckP As Double
        Dim StressCheckM As Double
        Dim StressCheckV As Double
        Dim EI As Double
        Dim THETA As Double
        Dim Fradial As Double
        Dim FradialCAP As Double
    End Structure
    ''' <summary>
    ''' Holds every result of one pile, one slot per stage in parallel arrays. Redim_ResultsNstages
    ''' must run first, because the other methods index these arrays by stage number and loop to the
    ''' upper bound of IsActive. Lateral results live in StressPoints(stage).PYpileRES and
    ''' LateralPY/LateralPY_YY. The critical values derived from them are stored back into fields of
    ''' this class for later reporting.
    ''' </summary>
    Public Class HelicalPileResults

        Public Fx() As Double 'final proportioned load with geometry
        Public FxTension() As Double
        Public LoadVx() As Double
        Public LoadVy() As Double
        Public LoadMxx() As Double
        Public LoadMyy() As Double
        ''' <summary>
        ''' The upper bound of IsActive is the stage count that many loops here run to. Only this
        ''' array can survive Redim_ResultsNstages, when RedimPreserveActive is True.
        ''' </summary>
        Public IsActive() As Boolean
        ''' <summary>
        ''' The curve methods require both ResultsExist and IsActive to be True for a stage. They
        ''' combine the two with And, which evaluates both sides, so both arrays must cover every
        ''' stage index.
        ''' </summary>
        Public ResultsExist() As Boolean
        Public Flat() As Double
        Public M() As Double
        Public MxALL() As Double
        Public MxULT() As Double
        Public MyALL() As Double
        Public MyULT() As Double
        Public StressCheck() As Double
        Public StressCheckGEO() As Double
        Public StressCheckGEOcomp() As Double
        Public StressCheckGEOtension() As Double


        Public StressCheckSTR() As Double
        Public StressCheckSTRcomp() As Double
        Public StressCheckSTRtension() As Double
        ''' <summary>
        ''' The stage-maximum ratios are plain fields. StressCheckMaxSTR is raised by
        ''' DetermineCriticalStructuralCheck and read by DetermineCriticalLoadsAndStages and
        ''' SupportStressColor.
        ''' </summary>
        Public StressCheckMax As Double
        Public StressCheckMaxSTR As Double
        Public StressCheckMaxGEO As Double
        Public StressCheckMaxGEOcomp As Double
        Public StressCheckMaxGEOtension As Double

        Public Pall() As Double
        Public Pult() As Double

        Public PallSTR() As Double
        Public PallGEO() As Double
        Public PultSTR() As Double
        Public PultGEO() As Double
        Public PallGEOtension() As Double
        Public PultGEOtension() As Double
        Public PallSTRtension() As Double
        Public PultSTRtension() As Double


        Public PallTension() As Double
        Public PultTension() As Double


        ''' <summary>
        ''' STRmax is the largest of the critical compression ratio, the critical tension ratio and
        ''' StressCheckMaxSTR, set by DetermineCriticalLoadsAndStages.
        ''' </summary>
        Public STRmax As Double
        Public Rmax As Double
        Public Rmin As Double

        Public RmaxGlobal As Double
        Public RminGlobal As Double
        Public StressCheckMaxGlobal As Double
        Public StressCheckMaxSTRGlobal As Double
        Public StressCheckMaxGEOGlobal As Double

        Public iSTmaxCHK As Integer
        Public iSTmaxSTR As Integer
        Public iSTmaxGEO As Integer
        Public iSTmaxGEOtension As Integer
        Public iSTmaxGEOcomp As Integer

        Public FS_ULT() As Double

        Public FS_GEO() As Double
        Public CapGEOcalc() As String
        Public CapSTRcalc() As String

        Public Tsteel() As Double 'time to loss of metal for Stage (corrosion)
        Public Tprotection() As Double 'time until there is a loss of protective layer
        Public TlossProtect() As Double
        Public TlossSteel() As Double

        Public MyPlates() As MOD_Helical.HelicPlateResults
        ''' <summary>
        ''' One StressPoint per stage, indexed like IsActive. Several lateral methods read
        ''' StressPoints(0) for geometry, or StressPoints(0).PYpileRES(0) as their starting value,
        ''' so stage 0 must hold results.
        ''' </summary>
        Public StressPoints() As StressPoint

        'For each loading case these are the axial load on each component
        Public FXshaftGEO() As Double

        Public FXshaftTensionGEO() As Double
        Public FXshaftGEO_ULT() As Double
        Public FXcylinderGEO() As Double
        Public FXcylinderGEO_Tension() As Double
        Public FXcylinderGEO_ULT() As Double
        Public FXindividualPlate() As Double
        Public FXindividualPlate_ULT() As Double
        Public FXindividualPlateTension() As Double
        Public FXindividualPlateTension_ULT() As Double
        Public FXcylinderMethod() As Double
        Public FXcylinderMethod_ULT() As Double
        Public FXcylinderMethod_Tension() As Double
        Public FXcylinderMethod_Tension_ULT() As Double

        ''' <summary>
        ''' Redim_ResultsNstages replaces this instance and sizes its stages. Any reference held
        ''' elsewhere to the old tip-plate object therefore stops tracking this pile.
        ''' </summary>
        Public MyTipPlate As New MOD_Helical.HelicPlateResults
        Public FXshaftCylinderGEO() As Double
        Public FXshaftCylinderGEO_ULT() As Double
        Public FXshaftCylinderGEOtension() As Double

        Public Lunbraced() As Double 'perimeter unbraced for axial load for YIELD

        ''' <summary>
        ''' The five depth arrays (FdepthCOMP, FdepthTEN, their _ULT versions and Zdepth) are
        ''' parallel by depth index. They are cleared together by EraseDepthResults and grown
        ''' together by RedimPreserveDepthResults.
        ''' </summary>
        Public FdepthCOMP() As Double
        Public FdepthTEN() As Double
        Public FdepthCOMP_ULT() As Double 'anchor or pile
        Public FdepthTEN_ULT() As Double  'anchor or pile
        Public Zdepth() As Double

        Public PYresponse() As PYresponse

        Public PYcriteria() As PYresponseList
        ''' <summary>
        ''' TorqueIsCalculated decides whether GenerateTorqueInstallationTable reads Ztorque at all.
        ''' Ztorque holds depths and TtorqueCalc the matching torques at the same index.
        ''' </summary>
        Public TorqueIsCalculated As Boolean
        Public Ztorque() As Double
        Public TtorqueCalc() As Double
        Public TorqueRequired As Double


        Public MyXML() As FormulaFormatting.FractionBuilder


        ''' <summary>
        ''' Push-over curves per stage, one set for each lateral direction. These arrays are sized
        ''' in Redim_ResultsNstages, while each stage's PY array is sized separately by
        ''' Redim_LateralStageResults.
        ''' </summary>
        Public LateralPY() As LateralPileStagePYresults
        Public LateralPY_YY() As LateralPileStagePYresults

        ''' <summary>
        ''' The critical lateral results across stages. They are written by the
        ''' UpdateLateralCritical and UpdateLateralReported methods and hold absolute values, apart
        ''' from the stage-0 seed displacement.
        ''' </summary>
        Public LateralCritical As LateralPilePushOverResult
        Public LateralCritical_YY As LateralPilePushOverResult
        Public LateralCritical_COMB As LateralPilePushOverResult

        Public FmaxComp As Double
        Public RmaxComp As Double
        Public FmaxTension As Double
        Public RmaxTension As Double

        Public RATmaxTension As Double
        Public RATmaxCompression As Double
        Public iCritComp As Integer
        Public iCritTen As Integer
        Public RmaxComp_PY As Double
        Public YmaxComp_PY As Double
        Public RallComp_PY As Double
        Public YallComp_PY As Double
        ''' <summary>
        ''' CalculationState is 2 when STRmax reaches 1 or more and 1 otherwise, as set by
        ''' DetermineCriticalLoadsAndStages.
        ''' </summary>
        Public CalculationState As Integer

        ''' <summary>
        ''' These four load series are recreated empty at the end of every Redim_ResultsNstages
        ''' call.
        ''' </summary>
        Public Px_Group As New LoadAnalysis.LoadSeries
        Public Py_Group As New LoadAnalysis.LoadSeries
        Public Pz_Group As New LoadAnalysis.LoadSeries
        Public Pz_Bearing_Group As New LoadAnalysis.LoadSeries

        Public soilMeshResults As New List(Of DeformationPlotHelpers.PileGraphicsData)
        Public PYlateralSprings() As PYresponse

        ''' <summary>
        ''' Adds one stage's lateral force versus displacement curve to the picker, labelled with
        ''' the stage number. The ResultsExist check sits outside the Try, so MyN must be a valid
        ''' stage index. Any failure while reading LatR or adding the curve is swallowed and simply
        ''' leaves the picker without that curve.
        ''' </summary>
        Public Sub UpdateCorrelationControlPYlateral(ByRef LatR As LateralPileStagePYresults, ByRef CVP_PY As correlationControl.CorrelationValuePicker, ByRef MyN As Integer)
            If Not ResultsExist(MyN) Then Exit Sub

            Try
                ' A stage whose push-over array was never sized (Nothing) adds no curve. The two
                ' local arrays are built point by point, with displacement on x and force on y.
                If LatR.PY IsNot Nothing Then
                    Dim PYx = LatR.PY.GetUpperBound(0)
                    Dim Px(PYx) As Double
                    Dim DX(PYx) As Double
                    For i = 0 To PYx
                        Px(i) = LatR.PY(i).Fx
                        DX(i) = LatR.PY(i).DX
                    Next
                    Dim GC As New correlationControl.GraphCurve("P-Dx (stage " & MyN & ")", System.Drawing.Color.Black, DX, Px)
                    CVP_PY.addCurve(GC, True)
                    CVP_PY.showPanel(False)
                End If
            Catch ex As Exception

            End Try
        End Sub
        ''' <summary>
        ''' Sets the axis titles for the chosen direction, then adds one force versus displacement
        ''' curve for each stage that has results and is active. PyCount gives each curve a marker
        ''' symbol. It goes 1, 2, …, 11, then resets to 0 after 11 is assigned, so the next curve
        ''' gets 1 again and symbols cycle through 1 to 11.
        ''' </summary>
        Public Sub UpdateCorrelationControlPYlateralAllStages(ByRef CVP_PY As correlationControl.CorrelationValuePicker, OptShowYY As Boolean)
            Dim PyCount As Integer = 0
            If OptShowYY Then
                CVP_PY.XAxisTitle = "Lateral displacement y-y" & " (" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                CVP_PY.YAxisTitle = "Lateral load Fy" & " (" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                For ST As Integer = 0 To IsActive.GetUpperBound(0)
                    ' Exceptions are caught per stage, so one stage with bad data drops only its
                    ' own curve and the loop carries on with the next stage.
                    If ResultsExist(ST) And IsActive(ST) Then

                        Try
                            If LateralPY_YY(ST).PY IsNot Nothing Then
                                Dim PYx = LateralPY_YY(ST).PY.GetUpperBound(0)
                                Dim Px(PYx) As Double
                                Dim DX(PYx) As Double
                                For i = 0 To PYx
                                    Px(i) = LateralPY_YY(ST).PY(i).Fx
                                    DX(i) = LateralPY_YY(ST).PY(i).DX
                                Next
                                Dim GC As New correlationControl.GraphCurve("P-Dy (stage " & ST & ")", System.Drawing.Color.Black, DX, Px)
                                PyCount += 1
                                GC.Symbol = PyCount
                                CVP_PY.addCurve(GC, True)
                                CVP_PY.showPanel(False)
                                ' The reset happens after the symbol is assigned. With PyCount at
                                ' 10, the next curve gets 11 and the counter drops to 0.
                                If PyCount > 10 Then PyCount = 0
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                Next
            Else
                CVP_PY.XAxisTitle = "Lateral displacement x-x" & " (" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                CVP_PY.YAxisTitle = "Lateral load Fx" & " (" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                For ST As Integer = 0 To IsActive.GetUpperBound(0)
                    If ResultsExist(ST) And IsActive(ST) Then

                        Try
                            If LateralPY(ST).PY IsNot Nothing Then
                                Dim PYx = LateralPY(ST).PY.GetUpperBound(0)
                                Dim Px(PYx) As Double
                                Dim DX(PYx) As Double
                                For i = 0 To PYx
                                    Px(i) = LateralPY(ST).PY(i).Fx
                                    DX(i) = LateralPY(ST).PY(i).DX
                                Next
                                Dim GC As New correlationControl.GraphCurve("P-Dx (stage " & ST & ")", System.Drawing.Color.Black, DX, Px)
                                PyCount += 1
                                GC.Symbol = PyCount
                                CVP_PY.addCurve(GC, True)
                                CVP_PY.showPanel(False)
                                If PyCount > 10 Then PyCount = 0
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Works like UpdateCorrelationControlPYlateralAllStages, but plots each stage's maximum
        ''' moment M against displacement, with the same 1 to 11 symbol cycle.
        ''' </summary>
        Public Sub UpdateCorrelationControlMYlateralAllStages(ByRef CVP_PY As correlationControl.CorrelationValuePicker, ByRef OptShowYY As Boolean)
            Dim PyCount As Integer = 0
            If OptShowYY Then
                CVP_PY.XAxisTitle = "Lateral displacement y-y" & " (" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                CVP_PY.YAxisTitle = "Maximum moment My" & " (" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                For ST As Integer = 0 To IsActive.GetUpperBound(0)
                    If ResultsExist(ST) And IsActive(ST) Then

                        Try
                            If LateralPY_YY(ST).PY IsNot Nothing Then
                                Dim PYx = LateralPY_YY(ST).PY.GetUpperBound(0)
                                Dim Mx(PYx) As Double
                                Dim DX(PYx) As Double
                                For i = 0 To PYx
                                    Mx(i) = LateralPY_YY(ST).PY(i).M
                                    DX(i) = LateralPY_YY(ST).PY(i).DX
                                Next
                                Dim GC As New correlationControl.GraphCurve("M-Dy (stage " & ST & ")", System.Drawing.Color.Black, DX, Mx)
                                PyCount += 1
                                GC.Symbol = PyCount
                                CVP_PY.addCurve(GC, True)
                                CVP_PY.showPanel(False)
                                If PyCount > 10 Then PyCount = 0
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                Next
            Else
                CVP_PY.XAxisTitle = "Lateral displacement x-x" & " (" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                CVP_PY.YAxisTitle = "Maximum moment Mx" & " (" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                For ST As Integer = 0 To IsActive.GetUpperBound(0)
                    If ResultsExist(ST) And IsActive(ST) Then

                        Try
                            If LateralPY(ST).PY IsNot Nothing Then
                                Dim PYx = LateralPY(ST).PY.GetUpperBound(0)
                                Dim Mx(PYx) As Double
                                Dim DX(PYx) As Double
                                For i = 0 To PYx
                                    Mx(i) = LateralPY(ST).PY(i).M
                                    DX(i) = LateralPY(ST).PY(i).DX
                                Next
                                Dim GC As New correlationControl.GraphCurve("M-Dx (stage " & ST & ")", System.Drawing.Color.Black, DX, Mx)
                                PyCount += 1
                                GC.Symbol = PyCount
                                CVP_PY.addCurve(GC, True)
                                CVP_PY.showPanel(False)
                                If PyCount > 10 Then PyCount = 0
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Plots maximum moment against lateral force for each active stage with results. Here the
        ''' local array named DX holds the push-over Fx values, which go on the x axis, while M goes
        ''' on y.
        ''' </summary>
        Public Sub UpdateCorrelationControlPMlateralAllStages(ByRef CVP_PY As correlationControl.CorrelationValuePicker, ByRef OptShowYY As Boolean)
            Dim PyCount As Integer = 0
            If OptShowYY Then
                CVP_PY.XAxisTitle = "Lateral load Fy" & " (" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                CVP_PY.YAxisTitle = "Max. moment My" & " (" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                For ST As Integer = 0 To IsActive.GetUpperBound(0)
                    If ResultsExist(ST) And IsActive(ST) Then

                        Try
                            If LateralPY_YY(ST).PY IsNot Nothing Then
                                Dim PYx = LateralPY_YY(ST).PY.GetUpperBound(0)
                                Dim Mx(PYx) As Double
                                Dim DX(PYx) As Double
                                For i = 0 To PYx
                                    Mx(i) = LateralPY_YY(ST).PY(i).M
                                    DX(i) = LateralPY_YY(ST).PY(i).Fx
                                Next
                                Dim GC As New correlationControl.GraphCurve("Py-My (stage " & ST & ")", System.Drawing.Color.Black, DX, Mx)
                                PyCount += 1
                                GC.Symbol = PyCount
                                CVP_PY.addCurve(GC, True)
                                CVP_PY.showPanel(False)
                                If PyCount > 10 Then PyCount = 0
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                Next
            Else
                CVP_PY.XAxisTitle = "Lateral load Fx" & " (" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                CVP_PY.YAxisTitle = "Max. moment Mx" & " (" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                For ST As Integer = 0 To IsActive.GetUpperBound(0)
                    If ResultsExist(ST) And IsActive(ST) Then

                        Try
                            If LateralPY(ST).PY IsNot Nothing Then
                                Dim PYx = LateralPY(ST).PY.GetUpperBound(0)
                                Dim Mx(PYx) As Double
                                Dim DX(PYx) As Double
                                For i = 0 To PYx
                                    Mx(i) = LateralPY(ST).PY(i).M
                                    DX(i) = LateralPY(ST).PY(i).Fx
                                Next
                                Dim GC As New correlationControl.GraphCurve("Px-Mx (stage " & ST & ")", System.Drawing.Color.Black, DX, Mx)
                                PyCount += 1
                                GC.Symbol = PyCount
                                CVP_PY.addCurve(GC, True)
                                CVP_PY.showPanel(False)
                                If PyCount > 10 Then PyCount = 0
                            End If
                        Catch ex As Exception

                        End Try

                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Resizes and clears every per-stage array to hold stages 0 to nST, so nST is an upper
        ''' bound and not a count. For example, nST = 3 gives four stages. Stored results are lost,
        ''' except IsActive when RedimPreserveActive is True. Plate results are rebuilt only when
        ''' nPlates is zero or more.
        ''' </summary>
        Public Sub Redim_ResultsNstages(ByVal nST As Integer, ByVal RedimPreserveActive As Boolean, ByRef nPlates As Integer)
            Dim i As Integer
            Dim iUB As Integer
            iUB = nST
            ' Preserving IsActive keeps each stage's on/off flag when stages are added or removed.
            ' Without preserving, every stage starts as False.
            If RedimPreserveActive Then
                ReDim Preserve IsActive(nST)
            Else
                ReDim IsActive(nST)
            End If

            ' A plain ReDim discards the old contents, so every result array below restarts at
            ' zero, False or Nothing.
            ReDim MxALL(iUB), MxULT(iUB), MyALL(iUB), MyULT(iUB), Fx(iUB), FxTension(iUB), LoadVx(iUB), LoadVy(iUB), LoadMxx(iUB), LoadMyy(iUB), M(iUB), Flat(iUB), FS_ULT(iUB), FS_GEO(iUB)

            ReDim Pall(iUB), Pult(iUB), PallSTR(iUB), PallGEO(iUB), PallGEOtension(iUB), PultSTR(iUB), PultGEO(iUB), PultGEOtension(iUB)
            ReDim PallGEO(iUB), PultSTR(iUB), PultSTRtension(iUB), PallSTRtension(iUB), PallTension(iUB), PultTension(iUB)
            ReDim ResultsExist(iUB)

            ReDim StressCheckGEO(iUB), StressCheckGEOcomp(iUB), StressCheckGEOtension(iUB), StressCheckSTR(iUB), StressCheckSTRcomp(iUB), StressCheckSTRtension(iUB), StressCheck(iUB), StressCheckGEO(iUB)
            ReDim CapSTRcalc(iUB), CapGEOcalc(iUB)
            ReDim Tsteel(iUB), Tprotection(iUB), TlossSteel(iUB), TlossProtect(iUB)
            ' New StressPoint entries have all their arrays set to Nothing. Callers must fill them
            ' before any table or lateral method reads Z, SL or PYpileRES.
            ReDim StressPoints(iUB)
            ReDim FXshaftGEO(iUB), FXshaftTensionGEO(iUB), FXshaftGEO_ULT(iUB), FXcylinderGEO(iUB), FXcylinderGEO_Tension(iUB), FXcylinderGEO_ULT(iUB),
                FXindividualPlate(iUB), FXindividualPlate_ULT(iUB), FXindividualPlateTension(iUB), FXindividualPlateTension_ULT(iUB),
                FXcylinderMethod(iUB), FXcylinderMethod_ULT(iUB), FXcylinderMethod_Tension(iUB), FXcylinderMethod_Tension_ULT(iUB)

            ReDim FXshaftCylinderGEO(iUB), FXshaftCylinderGEO_ULT(iUB), FXshaftCylinderGEOtension(iUB)
            ReDim Lunbraced(iUB)

            ReDim PYresponse(iUB)

            ' Each stage gets its own new FractionBuilder so later per-stage text does not share
            ' one object.
            ReDim MyXML(iUB)
            For i = 0 To iUB
                MyXML(i) = New FormulaFormatting.FractionBuilder
            Next
            MyTipPlate = New MOD_Helical.HelicPlateResults
            MyTipPlate.RedimStages(iUB)
            ' With nPlates below zero, MyPlates is left exactly as it was, including its old stage
            ' count.
            If nPlates >= 0 Then
                ReDim MyPlates(nPlates)
                For i = 0 To nPlates
                    MyPlates(i) = New MOD_Helical.HelicPlateResults
                    MyPlates(i).RedimStages(iUB)
                Next
            End If


            ' ReDim of a structure array gives fresh PYresponseList values, whose member arrays
            ' are all Nothing until the loop below sizes them.
            ReDim PYcriteria(iUB)
            ReDim LateralPY(iUB)
            ReDim LateralPY_YY(iUB)

            For i = 0 To iUB
                PYcriteria(i).PY = Nothing
                ' Each stage's criterion arrays get one slot per entry in
                ' CodeTables.PileSettlementCriteria. When that table is Nothing, the arrays stay
                ' Nothing and GenerateSummaryTablePYcriteria would fail on them.
                If CodeTables.PileSettlementCriteria IsNot Nothing Then
                    Dim iPB As Integer = CodeTables.PileSettlementCriteria.GetUpperBound(0)
                    ReDim PYcriteria(i).PY(iPB)
                    ReDim PYcriteria(i).Pall(iPB)
                    ReDim PYcriteria(i).Pult(iPB)
                    ReDim PYcriteria(i).HasPult(iPB)
                    ReDim PYcriteria(i).yAll(iPB)
                    ReDim PYcriteria(i).yUlt(iPB)
                End If

            Next


            Pz_Group = New LoadAnalysis.LoadSeries
            Py_Group = New LoadAnalysis.LoadSeries
            Px_Group = New LoadAnalysis.LoadSeries
            Pz_Bearing_Group = New LoadAnalysis.LoadSeries
        End Sub


        ''' <summary>
        ''' Sizes one stage's push-over array to the number of assumed lateral displacements, so
        ''' point i pairs with H.LateralAssume.DX(i). Any previous points are discarded first.
        ''' </summary>
        Public Sub Redim_LateralStageResults(ByRef LYres As LateralPileStagePYresults, ByRef H As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            LYres.PY = Nothing
            ' Without assumed displacements, PY stays Nothing, which the curve methods and
            ' GenerateLateralPY_PushOverTable treat as "no push-over results".
            If H.LateralAssume.DX IsNot Nothing Then
                Dim iUB As Integer = H.LateralAssume.DX.GetUpperBound(0)
                ReDim LYres.PY(iUB)
            End If
        End Sub
        ''' <summary>
        ''' Finds the stage with the highest geotechnical tension ratio and the one with the highest
        ''' compression ratio, and keeps their capacity and load. It then sets STRmax and
        ''' CalculationState. All stages are scanned, whatever their IsActive flag.
        ''' </summary>
        Public Sub DetermineCriticalLoadsAndStages()
            Dim STRmaxGeneral As Double = 0.0


            FmaxComp = 0.0
            RmaxComp = 0.0
            FmaxTension = 0.0
            RmaxTension = 0.0

            RATmaxCompression = 0.0
            RATmaxTension = 0.0

            STRmaxGeneral = 0.0

            iCritComp = 0
            iCritTen = 0
            ' RmaxComp_PY is reset to -1 while the other results restart at 0. YmaxComp_PY,
            ' RallComp_PY and YallComp_PY are not otherwise set in this class.
            RmaxComp_PY = -1
            YmaxComp_PY = 0
            STRmax = 0.0 'maximum STR FROM THIS FUNCTION

            For i = 0 To IsActive.GetUpperBound(0)

                ' With >=, a tie moves the critical stage to the later index. If every ratio is 0,
                ' the last stage is chosen. For example, tension ratios {0.4, 0.7, 0.7} give
                ' iCritTen = 2.
                If StressCheckGEOtension(i) >= RATmaxTension Then
                    iCritTen = i
                    RATmaxTension = StressCheckGEOtension(i)
                    RmaxTension = PallGEOtension(i)
                    ' Only negative (tension) loads count. FxTension = -50 gives FmaxTension = 50,
                    ' while FxTension = +20 gives 0.
                    FmaxTension = Math.Abs(Math.Min(FxTension(i), 0))

                End If

                ' Compression works the same way, but FmaxComp is taken as Fx(i) with its sign
                ' unchanged.
                If StressCheckGEOcomp(i) >= RATmaxCompression Then
                    iCritComp = i
                    RATmaxCompression = StressCheckGEOcomp(i)
                    RmaxComp = PallGEO(i)
                    FmaxComp = Fx(i)
                End If

                ' This compares against the class field StressCheckMaxSTR, not a per-stage value,
                ' so every pass through the loop yields the same number.
                STRmaxGeneral = Math.Max(STRmaxGeneral, StressCheckMaxSTR)


            Next

            ' Example: compression ratio 0.8, tension ratio 0.3 and StressCheckMaxSTR 1.05 give
            ' STRmax = 1.05, so CalculationState becomes 2.
            STRmax = Math.Max(RATmaxCompression, RATmaxTension)
            STRmax = Math.Max(STRmax, STRmaxGeneral)
            STRmax = Math.Max(STRmax, StressCheckMaxSTR)
            If STRmax >= 1 Then
                CalculationState = 2
            Else
                CalculationState = 1
            End If

        End Sub
        ''' <summary>
        ''' Raises StressCheckMaxSTR to this stage's structural ratio when the stage is active. The
        ''' field only grows here, so it acts as a running maximum over all calls until something
        ''' else resets it.
        ''' </summary>
        Public Sub DetermineCriticalStructuralCheck(ByRef MyN As Integer)
            If IsActive(MyN) Then
                StressCheckMaxSTR = Math.Max(StressCheckMaxSTR, StressCheckSTR(MyN))
            End If

        End Sub
        ''' <summary>
        ''' Compares one stage's compression and tension geotechnical ratios. Equal ratios count as
        ''' tension, so the result is True when both are 0.
        ''' </summary>
        Public Function CriticalStageIsTension(ByRef MyN As Integer) As Boolean
            If StressCheckGEOcomp(MyN) > StressCheckGEOtension(MyN) Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Returns the index of the first stage holding the highest value in StressCheckGEO. It
        ''' uses strict &gt;, starting from 0, so ties keep the earlier stage and an array with no
        ''' positive value returns 0. Example: {0, 0.5, 0.5} returns 1.
        ''' </summary>
        Public Function DetermineCriticalCompressionStage() As Integer

            DetermineCriticalCompressionStage = 0
            Dim STmax As Double
            For i = 0 To StressCheckGEO.GetUpperBound(0)
                If StressCheckGEO(i) > STmax Then
                    DetermineCriticalCompressionStage = i
                    STmax = Math.Max(STmax, StressCheckGEO(i))
                End If
            Next

        End Function
        ''' <summary>
        ''' Scans StressCheckGEOtension, with the loop bound taken from StressCheckGEO; both are
        ''' sized to the same length in Redim_ResultsNstages. Ties keep the earlier stage, and no
        ''' positive ratio returns 0.
        ''' </summary>
        Public Function DetermineCriticalTensionStage() As Integer

            DetermineCriticalTensionStage = 0
            Dim STmax As Double
            For i = 0 To StressCheckGEO.GetUpperBound(0)
                If StressCheckGEOtension(i) > STmax Then
                    DetermineCriticalTensionStage = i
                    STmax = Math.Max(STmax, StressCheckGEOtension(i))
                End If
            Next

        End Function


        ''' <summary>
        ''' Interpolates the push-over force at a given displacement by unpacking the points into
        ''' parallel DX and Fx arrays for Find_VALatX. It returns 0 when PY is Nothing or when
        ''' Find_VALatX reports that no value was found.
        ''' </summary>
        Public Shared Function FindLateralForceAtDX(ByRef PY() As LateralPilePushOverResult, ByRef myDX As Double) As Double

            If PY Is Nothing Then Return 0
            Dim iUB As Integer = PY.GetUpperBound(0)
            Dim Fx(iUB) As Double
            Dim DX(iUB) As Double
            For i = 0 To iUB
                Fx(i) = PY(i).Fx
                DX(i) = PY(i).DX
            Next
            Dim V As Double
            Dim ii As Integer = 0
            If Find_VALatX(DX, Fx, myDX, V, ii) Then Return V
            Return 0
        End Function
        ''' <summary>
        ''' Interpolates a load-displacement curve's load at displacement myDX. It returns 0 when
        ''' the curve has no loads or the lookup reports failure.
        ''' </summary>
        Public Shared Function FindForceAtY(ByRef PY As PYresponse, ByRef myDX As Double) As Double

            If PY.P Is Nothing Then Return 0
            Dim V As Double
            Dim ii As Integer = 0
            If Find_VALatX(PY.y, PY.P, myDX, V, ii) Then Return V
            Return 0
        End Function
        ''' <summary>
        ''' Returns the largest absolute XX moment, top or bottom, over all points of the stage. The
        ''' function value starts at 0, so an all-zero stage returns 0. PYpileRES must be allocated,
        ''' because Nothing has no upper bound to read.
        ''' </summary>
        Public Function GetMaxAbsMoment(ByRef MyN As Integer) As Double
            For i = 0 To StressPoints(MyN).PYpileRES.GetUpperBound(0)
                GetMaxAbsMoment = Math.Max(GetMaxAbsMoment, Math.Abs(StressPoints(MyN).PYpileRES(i).MTOP_XX))
                GetMaxAbsMoment = Math.Max(GetMaxAbsMoment, Math.Abs(StressPoints(MyN).PYpileRES(i).MBOT_XX))
            Next


        End Function
        ''' <summary>
        ''' Same scan as GetMaxAbsMoment, applied to the absolute XX shears at the top and bottom of
        ''' each point.
        ''' </summary>
        Public Function GetMaxAbsShear(ByRef MyN As Integer) As Double
            For i = 0 To StressPoints(MyN).PYpileRES.GetUpperBound(0)
                GetMaxAbsShear = Math.Max(GetMaxAbsShear, Math.Abs(StressPoints(MyN).PYpileRES(i).VTOP_XX))
                GetMaxAbsShear = Math.Max(GetMaxAbsShear, Math.Abs(StressPoints(MyN).PYpileRES(i).VBOT_XX))
            Next


        End Function
        ''' <summary>
        ''' Builds the capacity-versus-depth grid: depth, design and ultimate compression, and
        ''' design and ultimate tension. Helical piles get a sixth column of estimated torque. S is
        ''' set to Nothing first and stays Nothing when there are no depth results.
        ''' </summary>
        Public Sub GenerateDepthCapacityTable(ByRef S(,) As String, ByRef SP As MOD_Helical.Helical_Pile)
            S = Nothing
            Dim TempT As Double
            If Zdepth Is Nothing Then Exit Sub
            Dim iUB As Integer = Zdepth.GetUpperBound(0)
            ' Two extra rows hold the headings and the units. For example, ten depths (upper bound
            ' 9) give row indices 0 to 11.
            iUB += 2
            If SP.IsHelical Then
                ReDim S(5, iUB)
            Else
                ReDim S(4, iUB)
            End If
            Dim c As Integer = 0
            S(0, c) = "Z"
            S(0, c + 1) = "(" & MOD_3D_Project.GeneralInfo.UnitL & ")"
            S(1, c) = "Q.Comp.Des"
            S(1, c + 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
            S(2, c) = "Q.Comp.Ult"
            S(2, c + 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"

            S(3, c) = "Q.Tension.Des"
            S(3, c + 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
            S(4, c) = "Q.Tension.Ult"
            S(4, c + 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"

            If SP.IsHelical Then
                S(5, c) = "Est. Torque"
                S(5, c + 1) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                For i = 0 To Zdepth.GetUpperBound(0)
                    c = i + 2
                    S(0, c) = Math.Round(Zdepth(i), 3)
                    S(1, c) = Math.Round(FdepthCOMP(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    S(2, c) = Math.Round(FdepthCOMP_ULT(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                    S(3, c) = Math.Round(FdepthTEN(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    S(4, c) = Math.Round(FdepthTEN_ULT(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    ' The torque is interpolated from the separate Ztorque/TtorqueCalc curve at
                    ' each capacity depth. A depth outside what Find_VALatX can resolve shows
                    ' "N/A" instead of a number.
                    If Find_VALatX(Ztorque, TtorqueCalc, Zdepth(i), TempT, 0) Then
                        S(5, c) = Math.Round(TempT, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                    Else
                        S(5, c) = "N/A"
                    End If
                Next
            Else
                For i = 0 To Zdepth.GetUpperBound(0)
                    c = i + 2
                    S(0, c) = Math.Round(Zdepth(i), 3)
                    S(1, c) = Math.Round(FdepthCOMP(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    S(2, c) = Math.Round(FdepthCOMP_ULT(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                    S(3, c) = Math.Round(FdepthTEN(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    S(4, c) = Math.Round(FdepthTEN_ULT(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)

                Next
            End If

        End Sub
        ''' <summary>
        ''' Builds the soil-stress table for one stage, with one row per soil layer of SP.SL.
        ''' Helical piles get columns 0 to 13, with torque friction and cylinder values. Other piles
        ''' get columns 0 to 15, with OCR, Kh, Omega, Vpile and perimeter.
        ''' </summary>
        Public Sub GenerateStressPointTable(ByRef SP As StressPoint, ByRef S(,) As String, ByRef OptIncludeHeaders As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef HP As MOD_Helical.Helical_Pile)
            S = Nothing
            Dim nT As Integer
            Dim iStart As Integer = 0
            ' nT = -1 marks "no layers". With headings the grid still gets its two header rows
            ' (nRows = 1). Without headings nRows stays -1 and S remains Nothing.
            If SP.SL Is Nothing Then nT = -1 Else nT = SP.SL.GetUpperBound(0)
            Dim nRows As Integer = nT
            ' iStart shifts data rows below the headings. For example, nT = 4 with headings gives
            ' nRows = 6, so data fills rows 2 to 6.
            If OptIncludeHeaders Then iStart = 2
            nRows += iStart
            Dim c As Integer
            If HP.IsHelical Then
                If nRows >= 0 Then ReDim S(13, nRows)
                If OptIncludeHeaders Then
                    c = 0
                    S(0, c) = "El."
                    S(1, c) = "X"
                    S(2, c) = GREEK_Sigma & "v.eff"
                    S(3, c) = GREEK_Sigma & "h.eff"

                    S(4, c) = GREEK_Sigma & "v.tot"
                    S(5, c) = "Water u"
                    S(6, c) = GREEK_PHI
                    S(7, c) = "Bond q"
                    S(8, c) = "c"
                    S(9, c) = "t.shaft"
                    S(10, c) = "t.shaftTorque"
                    S(11, c) = "D_Shaft"
                    S(12, c) = "t.cylinder"
                    S(13, c) = "D_Cylinder"

                    c += 1
                    S(0, c) = "(" & MyI.UnitL & ")"
                    S(1, c) = "(" & MyI.UnitL & ")"
                    S(2, c) = "(" & MyI.UnitS & ")"
                    S(3, c) = "(" & MyI.UnitS & ")"
                    S(4, c) = "(" & MyI.UnitS & ")"
                    S(5, c) = "(" & MyI.UnitS & ")"
                    S(6, c) = "(deg)"
                    S(7, c) = "(" & MyI.UnitQ & ")"
                    S(8, c) = "(" & MyI.UnitS & ")"
                    S(9, c) = "(" & MyI.UnitS & ")"
                    S(10, c) = "(" & MyI.UnitS & ")"
                    S(11, c) = "(" & MyI.UnitD & ")"
                    S(12, c) = "(" & MyI.UnitS & ")"
                    S(13, c) = "(" & MyI.UnitD & ")"
                End If
            Else
                If nRows >= 0 Then ReDim S(15, nRows)
                If OptIncludeHeaders Then
                    c = 0
                    S(0, c) = "El."
                    S(1, c) = "X"
                    S(2, c) = GREEK_Sigma & "v.eff"
                    S(3, c) = GREEK_Sigma & "h.eff"

                    S(4, c) = GREEK_Sigma & "v.tot"
                    S(5, c) = "Water u"
                    S(6, c) = GREEK_PHI
                    S(7, c) = "OCR"
                    S(8, c) = "Kh"
                    S(9, c) = "Bond q"
                    S(10, c) = "c"
                    S(11, c) = GREEK_omega & ".pile"
                    S(12, c) = "V.pile"
                    S(13, c) = "t.shaft"
                    S(14, c) = "D_Shaft"
                    S(15, c) = "Perimeter"

                    c += 1
                    S(0, c) = "(" & MyI.UnitL & ")"
                    S(1, c) = "(" & MyI.UnitL & ")"
                    S(2, c) = "(" & MyI.UnitS & ")"
                    S(3, c) = "(" & MyI.UnitS & ")"
                    S(4, c) = "(" & MyI.UnitS & ")"
                    S(5, c) = "(" & MyI.UnitS & ")"
                    S(6, c) = "(deg)"
                    S(7, c) = " "
                    S(8, c) = " "
                    S(9, c) = "(" & MyI.UnitQ & ")"
                    S(10, c) = "(" & MyI.UnitS & ")"
                    S(11, c) = "(deg)"
                    S(12, c) = "(" & MyI.UnitL & "3/" & MyI.UnitL & ")"
                    S(13, c) = "(" & MyI.UnitS & ")"
                    S(14, c) = "(" & MyI.UnitD & ")"
                    S(15, c) = "(" & MyI.UnitL & ")"
                End If
            End If

            ' The data loop reads every point array at index 0 to nT, so Z, X, the stresses and
            ' the other arrays used must be at least as long as SL.
            If nT >= 0 Then
                If HP.IsHelical Then
                    For i = 0 To nT
                        c = i + iStart
                        S(0, c) = Math.Round(SP.Z(i), 3)
                        S(1, c) = Math.Round(SP.X(i), 3)
                        S(2, c) = Math.Round(SP.SVeff(i), 3)
                        S(3, c) = Math.Round(SP.SHeff(i), 3)
                        S(4, c) = Math.Round(SP.SVtot(i), 3)
                        S(5, c) = Math.Round(SP.U(i), 3)
                        S(6, c) = Math.Round(SP.fr(i), 3)
                        S(7, c) = Math.Round(SP.q(i), 3)
                        S(8, c) = Math.Round(SP.c(i), 3)
                        S(9, c) = Math.Round(SP.tf_shaft(i), 3)
                        S(10, c) = Math.Round(SP.tf_shaftForTorque(i), 3)
                        S(11, c) = Math.Round(SP.D_Shaft(i), MyI.RoundDX)
                        S(12, c) = Math.Round(SP.tf_cylinder(i), 3)
                        S(13, c) = Math.Round(SP.D_Cylinder(i), MyI.RoundDX)
                    Next
                Else
                    For i = 0 To nT
                        c = i + iStart
                        S(0, c) = Math.Round(SP.Z(i), 3)
                        S(1, c) = Math.Round(SP.X(i), 3)
                        S(2, c) = Math.Round(SP.SVeff(i), 3)
                        S(3, c) = Math.Round(SP.SHeff(i), 3)
                        S(4, c) = Math.Round(SP.SVtot(i), 3)
                        S(5, c) = Math.Round(SP.U(i), 3)
                        S(6, c) = Math.Round(SP.fr(i), 3)
                        S(7, c) = Math.Round(SP.OCR(i), 3)
                        S(8, c) = Math.Round(SP.KhLat(i), 3)
                        S(9, c) = Math.Round(SP.q(i), 3)
                        S(10, c) = Math.Round(SP.c(i), 3)
                        S(11, c) = Math.Round(SP.Omega(i), 3)
                        ' Vpile gets two more decimal places than the displacement rounding
                        ' setting, since it is shown as a volume per length.
                        S(12, c) = Math.Round(SP.Vpile(i), MyI.RoundDX + 2)
                        S(13, c) = Math.Round(SP.tf_shaft(i), 3)
                        S(14, c) = Math.Round(SP.D_Shaft(i), MyI.RoundDX)
                        S(15, c) = Math.Round(SP.PER(i), 3)
                    Next
                End If



            End If
        End Sub
        ''' <summary>
        ''' Builds the lateral soil-parameter table for one stage, one row per soil layer. Which
        ''' parameter cells are filled depends on each layer's PYmodel. Sizing and header logic
        ''' follow GenerateStressPointTable, with ten columns.
        ''' </summary>
        Public Sub GenerateStressPointTableLateral(ByRef SP As StressPoint, ByRef S(,) As String, ByRef OptIncludeHeaders As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            S = Nothing
            Dim nT As Integer
            Dim iStart As Integer = 0
            If SP.SL Is Nothing Then nT = -1 Else nT = SP.SL.GetUpperBound(0)
            Dim nRows As Integer = nT
            If OptIncludeHeaders Then iStart = 2
            nRows += iStart
            Dim c As Integer

            If nRows >= 0 Then ReDim S(9, nRows)
            If OptIncludeHeaders Then
                c = 0
                S(0, c) = "El."
                S(1, c) = "X"
                S(2, c) = "Model"
                S(3, c) = "Ka"
                S(4, c) = "Kp"
                S(5, c) = "Kreese"
                S(6, c) = "e50"
                S(7, c) = "Krm"
                S(8, c) = "RQD"
                S(9, c) = "Qu"

                c += 1
                S(0, c) = "(" & MyI.UnitL & ")"
                S(1, c) = "(" & MyI.UnitL & ")"
                S(2, c) = "Model"
                S(3, c) = " "
                S(4, c) = " "
                S(5, c) = " "
                S(6, c) = "(" & MyI.UnitFSUB & ")"
                S(7, c) = "Krm"
                S(8, c) = "(%)"
                S(9, c) = "(" & MyI.UnitS & ")"


            End If

            If nT >= 0 Then
                Dim mName As String
                For i = 0 To nT
                    c = i + iStart
                    S(0, c) = Math.Round(SP.Z(i), 3)
                    S(1, c) = Math.Round(SP.X(i), 3)
                    Dim U1 As Boolean = False
                    Dim U2 As Boolean = False
                    Dim U3 As Boolean = False

                    ' Models 0 to 2 fill Ka, Kp and kReese; models 3, 4 and 6 fill e50; model 5
                    ' fills Krm, RQD and RockQu. Any other value leaves all three flags False, so
                    ' those cells are blank. mName then keeps the previous row's text, or Nothing
                    ' on the first row.
                    Select Case SP.SL(i).PYmodel
                        Case 0
                            mName = "Sand API"
                            U1 = True
                        Case 1
                            mName = "Sand Reese"
                            U1 = True
                        Case 2
                            mName = "Silt Reese"
                            U1 = True
                        Case 6
                            mName = "Soft clay"
                            U2 = True
                        Case 3
                            mName = "Stiff clay NW"
                            U2 = True
                        Case 4
                            mName = "Stiff clay FW"
                            U2 = True
                        Case 5
                            mName = "Weak rock"
                            U3 = True
                    End Select
                    S(2, c) = mName
                    If U1 Then
                        S(3, c) = Math.Round(SP.KaLat(i), 3)
                        S(4, c) = Math.Round(SP.KpLat(i), 3)
                        S(5, c) = Math.Round(SP.SL(i).kReese, 3)
                    Else
                        S(3, c) = " "
                        S(4, c) = " "
                        S(5, c) = " "
                    End If
                    If U2 Then
                        S(6, c) = Math.Round(SP.SL(i).e50, 3)
                    Else
                        S(6, c) = " "
                    End If


                    If U3 Then
                        S(7, c) = Math.Round(SP.SL(i).Krm, 6)
                        S(8, c) = Math.Round(SP.SL(i).RQD, 2)
                        S(9, c) = Math.Round(SP.SL(i).RockQu, 3)
                    Else
                        S(7, c) = " "
                        S(8, c) = " "
                        S(9, c) = " "
                    End If

                Next

            End If
        End Sub


        Public Sub GenerateLateralAnalysisPointResultsTable(ByRef SP As StressPoint, ByRef S(,) As String, ByRef OptIncludeHeaders As Boolean, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyN As Integer)
            S = Nothing
            Dim nT As Integer
            Dim iStart As Integer = 0
            If SP.SL Is Nothing Then nT = -1 Else nT = SP.SL.GetUpperBound(0)
            Dim nRows As Integer = nT
            If OptIncludeHeaders Then iStart = 2
            nRows += iStart
            Dim c As Integer
            ' Builds the lateral results grid for one stage from SP.PYpileRES, with XX values
            ' only. PYpileRES and D_Shaft must be at least as long as SL. A zero D_Shaft makes the
            ' spring pressure column a division by zero.
            If nRows >= 0 Then ReDim S(10, nRows)
            If OptIncludeHeaders Then
                c = 0
                S(0, c) = "El."
                S(1, c) = "X"
                S(2, c) = GREEK_DELTA & ".hor"
                S(3, c) = "Moment"
                S(4, c) = "Shear"
                S(5, c) = "Slope"
                S(6, c) = GREEK_Sigma & ".v"
                S(7, c) = "EI"
                S(8, c) = "Spring R"
                S(9, c) = "Spring Pres."
                S(10, c) = "Soil Dist. Load"


                c += 1
                S(0, c) = "(" & MyI.UnitL & ")"
                S(1, c) = "(" & MyI.UnitL & ")"
                S(2, c) = "(" & MyI.UnitD & ")"
                S(3, c) = "(" & MyI.UnitM & ")"
                S(4, c) = "(" & MyI.UnitF & ")"
                S(5, c) = "(rad)"
                S(6, c) = "(" & MyI.UnitS & ")"
                S(7, c) = "(" & MyI.UnitF & " " & MyI.UnitD & "^2)"
                S(8, c) = "(" & MyI.UnitF & ")"
                S(9, c) = "(" & MyI.UnitS & ")"
                S(10, c) = "(" & MyI.UnitF & "/" & MyI.UnitL & ")"

            End If

            If nT >= 0 Then

                For i = 0 To nT
                    c = i + iStart
                    S(0, c) = Math.Round(SP.Z(i), 3)
                    S(1, c) = Math.Round(SP.X(i), 3)
                    S(2, c) = Math.Round(SP.PYpileRES(i).DX, MyI.RoundDX)
                    S(3, c) = Math.Round(SP.PYpileRES(i).MBOT_XX, MyI.RoundM)
                    S(4, c) = Math.Round(SP.PYpileRES(i).VBOT_XX, MyI.RoundF)
                    S(5, c) = Math.Round(SP.PYpileRES(i).THETA, 7)
                    S(6, c) = Math.Round(SP.SVtot(i), MyI.RoundF)
                    ' EI is multiplied by ConvLD squared before rounding, presumably to match the
                    ' F·D² units written in the header row.
                    S(7, c) = Math.Round(SP.PYpileRES(i).EI * (MyI.ConvLD ^ 2), MyI.RoundDX)

                    S(8, c) = Math.Round(SP.PYpileRES(i).HReaction_XX, MyI.RoundF)
                    S(9, c) = Math.Round(SP.PYpileRES(i).FReaction_XX / SP.D_Shaft(i), MyI.RoundF + 1) ' force in kN intesntiy in kN/m2
                    S(10, c) = Math.Round(SP.PYpileRES(i).FReaction_XX, MyI.RoundF + 1) ' intensity in kN

                Next

            End If

        End Sub

        ''' <summary>
        ''' Draws the estimated installation torque against elevation as a small graph beside the
        ''' main pile graph. Optionally it adds a vertical line at the anchor's |Ty|. Any runtime
        ''' error jumps to L0, so a failure in the torque curve still lets the capacity line be
        ''' attempted.
        ''' </summary>
        Public Sub DrawTorqueGraph(ByRef MyN As Integer, ByRef g As System.Drawing.Graphics, MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef OptShowCAP As Boolean, ByRef AddYtitle As Integer, ByRef AddXoffset As Integer, ByRef SP As MOD_PileClass.Pile)

            Dim MyGrdPrms As GraphDrawing2.GraphSettings
            Dim Xmin As Double
            'Draw grid
            On Error GoTo L0

            ' The axis maximum starts from the largest calculated torque; an error here, such as
            ' TtorqueCalc being Nothing, jumps straight to L0.
            Dim Xmax As Double = GeometryHelpers.Array_FindMax(TtorqueCalc)
            ' The axis must also reach the anchor's |Ty|, because the capacity line drawn at the end
            ' sits at |Ty| and would otherwise fall off the graph.
            Xmax = Math.Max(Xmax, Math.Abs(ModMain.HelicalAnchors(SP.MyPile.Index).Ty))
            MyGrdPrms.Xmax = Xmax
            MyGrdPrms.Xmin = 0
            MyGrdPrms.MinValue = 10
            MyGrdPrms.MaxValue = 5


            ' UnitSystem 1 uses a minor step of 10 and a major step of 2. UnitSystem 2 and above
            ' uses 50 and 10. Any other value keeps the defaults of 10 and 5 set above.
            Select Case MyInfo.UnitSystem
                Case 1
                    Xmin = 0
                    MyGrdPrms.MinValue = 10
                    MyGrdPrms.MaxValue = 2
                Case Is >= 2
                    Xmin = 0
                    MyGrdPrms.MinValue = 50
                    MyGrdPrms.MaxValue = 10

            End Select

            ' Rounds the axis maximum up to a whole major step. Example with the defaults: Xmax =
            ' 37 gives Int(37/5)·5 = 35, which is below 37, so the maximum becomes 40.
            MyGrdPrms.Xmax = Int(Xmax / MyGrdPrms.MaxValue) * MyGrdPrms.MaxValue

            If MyGrdPrms.Xmax < Xmax Then MyGrdPrms.Xmax += MyGrdPrms.MaxValue
            ' The axis spans at least two minor steps, so a tiny torque such as 3 still gets an
            ' axis to 20 with the default steps.
            MyGrdPrms.Xmax = Math.Max(MyGrdPrms.Xmax, 2 * MyGrdPrms.MinValue)


            ' Doubles both steps until the range holds at most five minor steps. Example: Xmax =
            ' 130 with steps 10/5 gives 130/10 = 13. The steps become 20/10 and the local Xmax
            ' becomes 140; 140/20 = 7, so they become 40/20 and Xmax 160; 160/40 = 4 ends the
            ' loop. Only the steps carry out of the loop, because MyGrdPrms.Xmax was set before
            ' it.
            Do While (Xmax - Xmin) / MyGrdPrms.MinValue > 5
                MyGrdPrms.MinValue *= 2
                MyGrdPrms.MaxValue *= 2
                If -Int(Math.Abs(Xmin / MyGrdPrms.MinValue)) * MyGrdPrms.MinValue <> Xmin Then
                    Xmin = -Int(Math.Abs(Xmin / MyGrdPrms.MinValue)) * MyGrdPrms.MinValue - MyGrdPrms.MinValue
                Else
                    Xmin = -Int(Math.Abs(Xmin / MyGrdPrms.MinValue)) * MyGrdPrms.MinValue
                End If

                If Int(Xmax / MyGrdPrms.MinValue) * MyGrdPrms.MinValue <> Xmax Then
                    Xmax = Int(Xmax / MyGrdPrms.MinValue) * MyGrdPrms.MinValue + MyGrdPrms.MinValue
                Else
                    Xmax = Int(Xmax / MyGrdPrms.MinValue) * MyGrdPrms.MinValue
                End If
            Loop

            MyGrdPrms.Xmax = Math.Max(MyGrdPrms.Xmax, MyGrdPrms.MinValue)

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            MyGrdPrms.FramePen = New Pen(Color.Black) : MyGrdPrms.FramePen.Width = 1

            MyGrdPrms.ShowGrid = False
            MyGrdPrms.MinorGridPen = New Pen(Color.DarkGray) : MyGrdPrms.MinorGridPen.Width = 1
            MyGrdPrms.ZeroLinePen = New Pen(Color.LightGray) : MyGrdPrms.ZeroLinePen.Width = 1
            MyGrdPrms.MajorGridPen = New Pen(Color.LightGray) : MyGrdPrms.MajorGridPen.Width = 1
            MyGrdPrms.TickPen = New Pen(Color.DarkGray) : MyGrdPrms.TickPen.Width = 1
            MyGrdPrms.SelectedIndex = 3
            MyGrdPrms.ShowLegend = True
            MyGrdPrms.PlotWidth = 8
            MyGrdPrms.PlotHeight = 10
            MyGrdPrms.ShowPoints = True
            MyGrdPrms.Enabled = True
            MyGrdPrms.ShowFill = True
            MyGrdPrms.ShowBorder = True
            MyGrdPrms.AutoScale = False
            MyGrdPrms.Visible = False
            MyGrdPrms.AbsoluteLabels = True
            MyGrdPrms.ShowAxisNames = False
            MyGrdPrms.DrawCurve = True
            MyGrdPrms.XLabel = "Torque (EST)" & MyInfo.UnitM

            ' The vertical scale and Y range come from the main graph, so torque points line up
            ' with the same elevations as the pile drawing.
            MyGrdPrms.YScale = SCLy
            MyGrdPrms.ShowGrid = False
            MyGrdPrms.ReverseXAxis = False
            MyGrdPrms.Ymax = MyGS.Ymax
            MyGrdPrms.Ymin = MyGS.Ymin
            MyGrdPrms.HasCustomPosition = True
            Dim zeroX As Integer
            ' The small graph's left edge is placed in pixels. It sits 30 pixels, the graph width
            ' and any extra offset to the left of the main graph's right limit.
            zeroX = Xo + (DS.ProjectInfo.Right - MyGS.Xmin) * MyGS.XScale - 30
            zeroX -= MyWidth + AddXoffset

            ' The graph origin is placed at the pile-head elevation SP.Z, measured down from the
            ' project's top elevation at SCLy pixels per unit.
            Dim zeroY As Integer = Yo + (MyInfo.Top - SP.Z) * SCLy
            MyGrdPrms.CustomPosition.X = zeroX
            MyGrdPrms.CustomPosition.Y = zeroY

            Dim FmainX As Double
            ' FmainX converts the small graph's pixel origin back into main-graph x units for the
            ' results tracker.
            FmainX = MyGS.Xmin + (zeroX - Xo) / MyGS.XScale

            ' XScale is pixels per torque unit. Example: a width of 120 pixels over a 0–40 axis
            ' gives 3 pixels per unit.
            MyGrdPrms.XScale = MyWidth / (MyGrdPrms.Xmax - MyGrdPrms.Xmin)
            DrawXAxis(g, zeroX, zeroY - 20 - AddYtitle, MyGrdPrms, MyFontTitle, MyFont)
            Dim iUB As Integer = Ztorque.GetUpperBound(0)
            Dim Zelev(iUB) As Double
            For i = 0 To iUB
                ' Torque depths are measured along the pile and converted to elevation with the
                ' sine of the pile angle in degrees. Example: SP.Z = 100 and Ztorque = 3 give 97
                ' at 90° and 98.5 at 30°.
                Zelev(i) = SP.Z - Ztorque(i) * Math.Sin(SP.Angle * Math.PI / 180)
            Next

            ' Torque goes on the horizontal axis and elevation on the vertical one, using the
            ' positioning computed above.
            Draw_NewSingleArrayGraph(g, TtorqueCalc, Zelev, 1, MyGrdPrms, ModMain.DrawResultsSettings(39), MyGrdPrms.XScale, zeroX, Xo, Yo, False, "", 2, Brushes.LightBlue, False, MyGrdPrms, 2, MyFont)

            MOD_PileResultsTracker.PileResultsTracking.SetFromTorque(MyN, SP, MyGS, FmainX, Xo, Yo, MyGrdPrms)
L0:
            ' If an error occurred before Zelev was allocated, it is still Nothing and the
            ' capacity line is skipped.
            If OptShowCAP AndAlso Zelev IsNot Nothing Then
                Dim iCapUB As Integer = 1
                Dim X(iCapUB) As Double
                Dim Y(iCapUB) As Double

                ' The capacity line runs from the pile head to the deepest torque elevation at a
                ' constant |Ty|. Arrays are passed as (Y, X) so that |Ty| lands on the torque axis
                ' and draws a vertical line.
                X(0) = SP.Z
                X(1) = Zelev(iUB)

                Y(0) = Math.Abs(ModMain.HelicalAnchors(SP.MyPile.Index).Ty)
                Y(1) = Y(0)

                Draw_NewSingleArrayGraph(g, Y, X, 1, MyGrdPrms, ModMain.DrawResultsSettings(40), MyGrdPrms.XScale, zeroX, Xo, Yo, False, "", 2, Brushes.LightBlue, False, MyGrdPrms, 2, MyFont)

            End If
        End Sub

        ''' <summary>
        ''' Builds the installation torque table, with depth and estimated torque per Ztorque point.
        ''' Design and ultimate compression capacity columns are added when depth results exist.
        ''' With no calculated torque, the grid holds only the two header rows.
        ''' </summary>
        Public Sub GenerateTorqueInstallationTable(ByRef S(,) As String)
            Dim iUB As Integer
            If TorqueIsCalculated = False Then
                iUB = -1
            Else
                iUB = Ztorque.GetUpperBound(0)
            End If
            Dim nT As Integer = iUB + 2
            Dim c As Integer
            Dim optPU As Boolean
            If Zdepth IsNot Nothing Then
                ReDim S(3, nT)
                optPU = True
            Else
                ReDim S(1, nT)
            End If

            c = 0
            S(0, c) = "Depth"
            S(1, c) = "Est. Torque"
            c = 1
            S(0, c) = "(" & MOD_3D_Project.GeneralInfo.UnitL & ")"
            S(1, c) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"
            If optPU Then
                c = 0
                S(2, c) = "Design Comp. Capacity"
                S(3, c) = "Ultimate Comp. Capacity"
                c = 1
                S(2, c) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                S(3, c) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
            End If

            If iUB >= 0 Then
                For i = 0 To iUB
                    c = 2 + i
                    S(0, c) = Math.Round(Ztorque(i), 3)
                    S(1, c) = Math.Round(TtorqueCalc(i), MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                    ' The capacity columns read FdepthCOMP at the torque index, so the
                    ' depth-result arrays must be at least as long as Ztorque for this to line up.
                    If optPU Then
                        S(2, c) = Math.Round(FdepthCOMP(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                        S(3, c) = Math.Round(FdepthCOMP_ULT(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    End If
                Next

            End If

        End Sub

        ''' <summary>
        ''' Returns the load on a load-displacement curve at displacement y. Beyond the last
        ''' displacement the last load is returned, so the curve is held flat past its end. Example:
        ''' y = {0, 5, 10}, P = {0, 40, 60} gives 60 for y = 12. The curve must have at least one
        ''' point.
        ''' </summary>
        Public Function ReturnPatY(ByRef PY As PYresponse, ByRef y As Double) As Double
            Dim V As Double
            Dim myY As Double = PY.y(PY.y.GetUpperBound(0))
            If y <= myY Then
                ' The success flag of Find_VALatX is ignored here, so a failed lookup returns 0.
                Find_VALatX(PY.y, PY.P, y, V, 0)
            Else
                V = PY.P(PY.P.GetUpperBound(0))
            End If
            Return V
        End Function
        ''' <summary>
        ''' Chooses a color for a stage from one of its check ratios. Type picks the check: 0
        ''' overall, 1 structural, 2 geotechnical. StressResultB picks the stage value, the running
        ''' maximum, or the global maximum. The ratio is then mapped through
        ''' ModMain.interpolatedColor.
        ''' </summary>
        Public Function SupportStressColor(ByRef MyN As Integer, ByRef Type As Integer, ByRef StressResultB As Integer) As Color
            Dim C As Color
            Dim MyStress As Double
            Try
                Select Case Type
                    Case 0
                        Select Case StressResultB 'typeCHK
                            Case 0
                                MyStress = StressCheck(MyN)
                            Case 1 'current stage
                                MyStress = StressCheckMax
                            Case 2 'ALL stages
                                MyStress = StressCheckMaxGlobal
                        End Select
                    Case 1 'str
                        Select Case StressResultB 'typeCHK
                            Case 0
                                MyStress = StressCheckSTR(MyN)
                            Case 1 'current stage
                                MyStress = StressCheckMaxSTR
                            Case 2 'ALL stages
                                MyStress = StressCheckMaxSTRGlobal
                        End Select
                    Case 2 'GEO
                        Select Case StressResultB 'typeCHK
                            Case 0
                                MyStress = StressCheckGEO(MyN)
                            Case 1 'current stage
                                MyStress = StressCheckMaxGEO
                            Case 2 'ALL stages
                                MyStress = StressCheckMaxGEOGlobal
                        End Select
                End Select

                ' An unmatched Type or StressResultB leaves MyStress at 0, so the color for 0 is
                ' returned.
                C = ModMain.interpolatedColor(MyStress)
            Catch ex As Exception

            End Try
            ' If anything inside the Try throws, such as an out-of-range MyN, the color is the
            ' default Color value, Color.Empty.
            Return C
        End Function
        ''' <summary>
        ''' Clears the five parallel depth arrays together, so a later RedimPreserveDepthResults
        ''' call starts from empty arrays.
        ''' </summary>
        Public Sub EraseDepthResults()
            FdepthCOMP = Nothing
            FdepthCOMP_ULT = Nothing
            FdepthTEN = Nothing
            FdepthTEN_ULT = Nothing
            Zdepth = Nothing
        End Sub
        ''' <summary>
        ''' Grows all five depth arrays to upper bound i while keeping the values already stored.
        ''' Results can therefore be appended one depth at a time, and the arrays stay the same
        ''' length.
        ''' </summary>
        Public Sub RedimPreserveDepthResults(ByRef i As Integer)
            ReDim Preserve FdepthCOMP(i), FdepthCOMP_ULT(i), FdepthTEN(i), FdepthTEN_ULT(i), Zdepth(i)
        End Sub
        ''' <summary>
        ''' Returns the largest shaft diameter over the points of stage 0 only, starting from 0.
        ''' </summary>
        Public Function GetNHpileDmax() As Double
            For i = 0 To StressPoints(0).D_Shaft.GetUpperBound(0)
                GetNHpileDmax = Math.Max(GetNHpileDmax, StressPoints(0).D_Shaft(i))
            Next
        End Function
        ''' <summary>
        ''' Builds one summary row per stage with the stage name, head fixity, cyclic loading, pile
        ''' section response, and the XX and YY head force, displacement and maximum moment.
        ''' DS.Stages must cover every stage index of IsActive.
        ''' </summary>
        Public Sub GenerateLateralPY_ResultTable(ByRef S(,) As String, ByRef DS As SummaryTableBuilder.DesignSection)
            Dim i As Integer
            Dim iUB As Integer = IsActive.GetUpperBound(0) + 2
            ReDim S(9, iUB)
            S(0, 0) = "Stage"
            S(0, 1) = "Name"

            S(1, 0) = "Top Of"
            S(1, 1) = "pile"

            S(2, 0) = "Cyclic"
            S(2, 1) = "Conditions"


            S(3, 0) = "Pile section"
            S(3, 1) = "Response"

            S(4, 0) = "Lat. Force Fx"
            S(4, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"

            S(5, 0) = GREEK_DELTA & ".x"
            S(5, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"
            S(6, 0) = "Mx.max"
            S(6, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"
            S(7, 0) = "Lat. Force Fy"
            S(7, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
            S(8, 0) = GREEK_DELTA & ".y"
            S(8, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"

            S(9, 0) = "My.max"
            S(9, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"
            Dim TempD As Double
            Dim MyS As String
            For ST = 0 To IsActive.GetUpperBound(0)
                i = ST + 2
                S(0, i) = DS.Stages(ST).Name
                MyS = "Free"
                If DS.Stages(ST).GeneralInfo.LateralAssume.HeadIsFixedForRotation Then MyS = "Fixed"
                S(1, i) = MyS

                MyS = "No"
                If DS.Stages(ST).GeneralInfo.LateralAssume.IsCyclicLoading Then MyS = DS.Stages(ST).GeneralInfo.LateralAssume.NoCycles & " cycles"
                S(2, i) = MyS
                MyS = "Elastic"
                If DS.Stages(ST).GeneralInfo.LateralAssume.NonLinearPile Then MyS = "Nonlinear"
                S(3, i) = MyS
                ' Head force and displacement come from point 0 of PYpileRES. The maximum moments
                ' come from scanning all points with ReturnMaxLatMoment and ReturnMaxLatMomentYY.
                S(4, i) = Math.Round(StressPoints(ST).PYpileRES(0).VBOT_XX, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                S(5, i) = Math.Round(StressPoints(ST).PYpileRES(0).DX, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                TempD = ReturnMaxLatMoment(ST)
                S(6, i) = Math.Round(TempD, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                S(7, i) = Math.Round(StressPoints(ST).PYpileRES(0).VBOT_YY, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                S(8, i) = Math.Round(StressPoints(ST).PYpileRES(0).DY, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                TempD = ReturnMaxLatMomentYY(ST)
                S(9, i) = Math.Round(TempD, MOD_3D_Project.Project3D.GeneralInfo.RoundM)

            Next
        End Sub
        ''' <summary>
        ''' Writes one stage's push-over points as rows of point number, displacement, force and
        ''' maximum moment. When PY is Nothing, S is left as passed in rather than cleared.
        ''' </summary>
        Public Sub GenerateLateralPY_PushOverTable(ByRef S(,) As String, ByRef LatR As LateralPileStagePYresults)


            If LatR.PY IsNot Nothing Then
                Dim ITB As Integer = LatR.PY.GetUpperBound(0)
                Dim Pu(ITB), DX(ITB), M(ITB) As Double
                For i = 0 To ITB
                    Pu(i) = LatR.PY(i).Fx
                    DX(i) = LatR.PY(i).DX
                    M(i) = LatR.PY(i).M
                Next

                Dim c As Integer
                ' There are four columns and two header rows, so five push-over points give row
                ' indices 0 to 6.
                ReDim S(3, ITB + 2)
                S(0, 0) = "Point"
                S(0, 1) = " "
                S(1, 0) = "Dx"
                S(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                S(2, 0) = "Lat. Force"
                S(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                S(3, 0) = "Max. Moment"
                S(3, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"

                For i = 0 To ITB
                    c = i + 2
                    S(0, c) = i
                    S(1, c) = Math.Round(DX(i), MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    S(2, c) = Math.Round(Pu(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    S(3, c) = Math.Round(M(i), MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                Next
            End If


        End Sub
        ''' <summary>
        ''' Writes per-node XX and YY moments, shears, displacements, reactions and EI for one
        ''' result set. C starts at 0 as its default value for the header row. Elevation and x are
        ''' read from StressPoints(0), so P must line up point by point with stage 0.
        ''' </summary>
        Public Sub GenerateLateralResultTableForSingleLoad(ByRef S(,) As String, ByRef P() As PYpileResult)

            Dim iUB As Integer
            Dim C As Integer
            If P IsNot Nothing Then
                iUB = P.GetUpperBound(0)
                ReDim S(16, iUB + 2)
                S(0, C) = "Node"
                S(1, C) = "El."
                S(2, C) = "x"
                S(3, C) = "Mtop.xx"
                S(4, C) = "Mbot.xx"
                S(5, C) = "Vtop.xx"
                S(6, C) = "Vbot.xx"
                S(7, C) = GREEK_DELTA & "x"
                S(8, C) = "Rxx"

                S(9, C) = "Mtop.yy"
                S(10, C) = "Mbot.yy"
                S(11, C) = "Vtop.yy"
                S(12, C) = "Vbot.yy"
                S(13, C) = GREEK_DELTA & "y"
                S(14, C) = "Ryy"


                S(15, C) = "EI"
                S(16, C) = "k"
                C = 1
                S(0, C) = "No."
                S(1, C) = "(" & MOD_3D_Project.GeneralInfo.UnitL & ")"
                S(2, C) = "(" & MOD_3D_Project.GeneralInfo.UnitL & ")"
                S(3, C) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                S(4, C) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                S(5, C) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                S(6, C) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                S(7, C) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                S(8, C) = "(" & MOD_3D_Project.GeneralInfo.UnitF & "/" & MOD_3D_Project.GeneralInfo.UnitL & ")"

                S(9, C) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                S(10, C) = "(" & MOD_3D_Project.GeneralInfo.UnitM & ")"
                S(11, C) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                S(12, C) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
                S(13, C) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                S(14, C) = "(" & MOD_3D_Project.GeneralInfo.UnitF & "/" & MOD_3D_Project.GeneralInfo.UnitL & ")"

                S(15, C) = "(" & MOD_3D_Project.GeneralInfo.UnitE & "*" & MOD_3D_Project.GeneralInfo.UnitI & ")"
                S(16, C) = "(" & 1 & "*" & MOD_3D_Project.GeneralInfo.UnitL & ")"

                ' C is incremented before each data row, continuing from the units row at 1, so
                ' node i lands in row i + 2.
                For i = 0 To iUB
                    C += 1
                    S(0, C) = i
                    S(1, C) = Math.Round(StressPoints(0).Z(i), 3)
                    S(2, C) = Math.Round(StressPoints(0).X(i), 3)
                    S(3, C) = Math.Round(P(i).MTOP_XX, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                    S(4, C) = Math.Round(P(i).MBOT_XX, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                    S(5, C) = Math.Round(P(i).VTOP_XX, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)
                    S(6, C) = Math.Round(P(i).VBOT_XX, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)
                    S(7, C) = Math.Round(P(i).DX, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    S(8, C) = Math.Round(P(i).HReaction_XX, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)

                    S(9, C) = Math.Round(P(i).MTOP_YY, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                    S(10, C) = Math.Round(P(i).MBOT_YY, MOD_3D_Project.Project3D.GeneralInfo.RoundM)
                    S(11, C) = Math.Round(P(i).VTOP_YY, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)
                    S(12, C) = Math.Round(P(i).VBOT_YY, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)
                    S(13, C) = Math.Round(P(i).DY, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    S(14, C) = Math.Round(P(i).HReaction_YY, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)

                    S(15, C) = Math.Round(P(i).EI, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 1)
                    ' Column 16, headed "k", holds THETA as an unrounded number.
                    S(16, C) = P(i).THETA
                Next
            End If


        End Sub

        ''' <summary>
        ''' Returns the largest absolute XX moment, top or bottom, over all points of the stage. On
        ''' any error, such as PYpileRES being Nothing, it returns the maximum found so far, which
        ''' is 0 if no point was read.
        ''' </summary>
        Public Function ReturnMaxLatMoment(ByRef MyN As Integer) As Double
            On Error GoTo L0


            For i = 0 To StressPoints(MyN).PYpileRES.GetUpperBound(0)
                ReturnMaxLatMoment = Math.Max(ReturnMaxLatMoment, Math.Abs(StressPoints(MyN).PYpileRES(i).MBOT_XX))
                ReturnMaxLatMoment = Math.Max(ReturnMaxLatMoment, Math.Abs(StressPoints(MyN).PYpileRES(i).MTOP_XX))
            Next
L0:
        End Function
        ''' <summary>
        ''' Same as ReturnMaxLatMoment, applied to the YY moments.
        ''' </summary>
        Public Function ReturnMaxLatMomentYY(ByRef MyN As Integer) As Double
            On Error GoTo L0

            For i = 0 To StressPoints(MyN).PYpileRES.GetUpperBound(0)
                ReturnMaxLatMomentYY = Math.Max(ReturnMaxLatMomentYY, Math.Abs(StressPoints(MyN).PYpileRES(i).MBOT_YY))
                ReturnMaxLatMomentYY = Math.Max(ReturnMaxLatMomentYY, Math.Abs(StressPoints(MyN).PYpileRES(i).MTOP_YY))
            Next
L0:
        End Function
        ''' <summary>
        ''' Combines the XX and YY moments at each end of each point as a vector magnitude and
        ''' returns the largest. Example: MBOT_XX = 3 and MBOT_YY = 4 give 5. Errors return the
        ''' maximum reached so far.
        ''' </summary>
        Public Function ReturnMaxLatMomentComb(ByRef MyN As Integer) As Double
            On Error GoTo L0

            For i = 0 To StressPoints(MyN).PYpileRES.GetUpperBound(0)
                ReturnMaxLatMomentComb = Math.Max(ReturnMaxLatMomentComb, Math.Sqrt(Math.Pow(StressPoints(MyN).PYpileRES(i).MBOT_YY, 2) + Math.Pow(StressPoints(MyN).PYpileRES(i).MBOT_XX, 2)))
                ReturnMaxLatMomentComb = Math.Max(ReturnMaxLatMomentComb, Math.Sqrt(Math.Pow(StressPoints(MyN).PYpileRES(i).MTOP_YY, 2) + Math.Pow(StressPoints(MyN).PYpileRES(i).MTOP_XX, 2)))
            Next
L0:
        End Function

        ''' <summary>
        ''' Refreshes the critical lateral results in both directions, then the combined ones. It
        ''' uses the per-stage head values and not the report-at-displacement mode of the
        ''' UpdateLateralReported methods.
        ''' </summary>
        Public Sub UpdateAlllateralReported(ByRef DS As SummaryTableBuilder.DesignSection, ByRef IgnorePushOver As Boolean)
            UpdateLateralCriticalDX(DS, IgnorePushOver)
            UpdateLateralCriticalDY(DS, IgnorePushOver)
            UpdateLateralCriticalDcomb()

        End Sub
        ''' <summary>
        ''' Sets the reported XX lateral values for all stages. In push-over mode (AnalysisType 1)
        ''' with reporting at a chosen displacement, force and moment are interpolated on each
        ''' stage's absolute push-over curve at LA.DXreport. Otherwise it defers to
        ''' UpdateLateralCriticalDX.
        ''' </summary>
        Public Sub UpdateLateralReportedDX(ByRef LA As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef DS As SummaryTableBuilder.DesignSection, ByRef IgnorePushOver As Boolean)

            If LA.AnalysisType = 1 And LA.ReportAtDXlevel Then
                Dim M1(), F1(), DX1() As Double
                ' Stage 0 seeds the critical values at DXreport. PassPushOverResultsToArrays
                ' reallocates M1, F1 and DX1 on every call, so the same locals are reused for each
                ' stage.
                PassPushOverResultsToArrays(LateralPY(0), M1, F1, DX1, True)
                Find_VALatX(DX1, F1, LA.DXreport, LateralCritical.Fx, 0)
                Find_VALatX(DX1, M1, LA.DXreport, LateralCritical.M, 0)
                LateralCritical.DX = LA.DXreport
                LateralPY(0).FXreport = LateralCritical.Fx
                LateralPY(0).Mreport = LateralCritical.M
                LateralPY(0).DXreport = LateralCritical.DX
                Dim TempD As Double
                If IsActive.GetUpperBound(0) <= 0 Then Exit Sub
                For i = 1 To IsActive.GetUpperBound(0)
                    PassPushOverResultsToArrays(LateralPY(i), M1, F1, DX1, True)
                    Find_VALatX(DX1, F1, LA.DXreport, TempD, 0)
                    LateralPY(i).FXreport = TempD
                    Find_VALatX(DX1, F1, LA.DXreport, LateralPY(i).FXreport, 0)
                    Find_VALatX(DX1, M1, LA.DXreport, LateralPY(i).Mreport, 0)
                    ' The critical result keeps the stage with the smaller interpolated force,
                    ' together with that stage's moment, while DX stays at DXreport. Example: 120
                    ' at stage 0 and 95 at stage 1 make 95 critical.
                    If TempD < LateralCritical.Fx Then
                        Find_VALatX(DX1, M1, LA.DXreport, LateralCritical.M, 0)
                        LateralCritical.Fx = TempD
                    End If
                Next

            Else
                UpdateLateralCriticalDX(DS, IgnorePushOver)
            End If

        End Sub

        ''' <summary>
        ''' Picks the critical XX lateral result from each stage's head values and records every
        ''' stage's reported values. Stage 0 seeds the result. Later stages replace it when they
        ''' have a larger absolute force, or when the comparison is by displacement, a larger
        ''' absolute displacement.
        ''' </summary>
        Public Sub UpdateLateralCriticalDX(ByRef DS As SummaryTableBuilder.DesignSection, ByRef IgnorePushOver As Boolean)
            ' The stage-0 seed displacement is stored with its sign, while every later replacement
            ' and reported displacement is absolute.
            LateralCritical.DX = StressPoints(0).PYpileRES(0).DX
            LateralCritical.Fx = Math.Abs(StressPoints(0).PYpileRES(0).VBOT_XX)
            LateralCritical.M = ReturnMaxLatMoment(0)
            LateralPY(0).FXreport = LateralCritical.Fx
            LateralPY(0).Mreport = LateralCritical.M
            LateralPY(0).DXreport = LateralCritical.DX

            ' With only one stage (upper bound 0), the stage-0 values are final.
            If IsActive.GetUpperBound(0) <= 0 Then Exit Sub

            For i = 1 To IsActive.GetUpperBound(0)
                If IgnorePushOver Then

                    If Math.Abs(LateralCritical.Fx) < Math.Abs(StressPoints(i).PYpileRES(0).VBOT_XX) Then
                        LateralCritical.DX = Math.Abs(StressPoints(i).PYpileRES(0).DX)
                        LateralCritical.Fx = Math.Abs(StressPoints(i).PYpileRES(0).VBOT_XX)
                        LateralCritical.M = ReturnMaxLatMoment(i)
                    End If
                Else
                    ' Without IgnorePushOver, each stage's own analysis type picks the measure:
                    ' type 0 compares displacement, type 1 compares force. Other types never
                    ' replace the critical result. Example: stage 0 with DX 8 and Fx 40, then a
                    ' type 0 stage with DX 12 and Fx 35, makes 12 and 35 critical.
                    Select Case DS.Stages(i).GeneralInfo.LateralAssume.AnalysisType
                        Case 0
                            If Math.Abs(LateralCritical.DX) < Math.Abs(StressPoints(i).PYpileRES(0).DX) Then
                                LateralCritical.DX = Math.Abs(StressPoints(i).PYpileRES(0).DX)
                                LateralCritical.Fx = Math.Abs(StressPoints(i).PYpileRES(0).VBOT_XX)
                                LateralCritical.M = ReturnMaxLatMoment(i)
                            End If
                        Case 1
                            If Math.Abs(LateralCritical.Fx) < Math.Abs(StressPoints(i).PYpileRES(0).VBOT_XX) Then
                                LateralCritical.DX = Math.Abs(StressPoints(i).PYpileRES(0).DX)
                                LateralCritical.Fx = Math.Abs(StressPoints(i).PYpileRES(0).VBOT_XX)
                                LateralCritical.M = ReturnMaxLatMoment(i)
                            End If
                    End Select

                End If

                ' Each stage's reported values are written whether or not it became critical,
                ' always as absolute head values.
                LateralPY(i).FXreport = Math.Abs(StressPoints(i).PYpileRES(0).VBOT_XX)
                LateralPY(i).Mreport = ReturnMaxLatMoment(i)
                LateralPY(i).DXreport = Math.Abs(StressPoints(i).PYpileRES(0).DX)
            Next

        End Sub
        ''' <summary>
        ''' Mirrors UpdateLateralReportedDX for the YY direction, using the LateralPY_YY curves and
        ''' storing results in LateralCritical_YY.
        ''' </summary>
        Public Sub UpdateLateralReportedDY(ByRef LA As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions, ByRef DS As SummaryTableBuilder.DesignSection, ByRef IgnorePushOver As Boolean)
            If LA.AnalysisType = 1 And LA.ReportAtDXlevel Then
                Dim M1(), F1(), DX1() As Double
                PassPushOverResultsToArrays(LateralPY_YY(0), M1, F1, DX1, True)
                Find_VALatX(DX1, F1, LA.DXreport, LateralCritical_YY.Fx, 0)
                Find_VALatX(DX1, M1, LA.DXreport, LateralCritical_YY.M, 0)
                LateralCritical_YY.DX = LA.DXreport
                LateralPY_YY(0).FXreport = LateralCritical_YY.Fx
                LateralPY_YY(0).Mreport = LateralCritical_YY.M
                LateralPY_YY(0).DXreport = LateralCritical_YY.DX
                Dim TempD As Double
                If IsActive.GetUpperBound(0) <= 0 Then Exit Sub
                For i = 1 To IsActive.GetUpperBound(0)
                    PassPushOverResultsToArrays(LateralPY_YY(i), M1, F1, DX1, True)
                    Find_VALatX(DX1, F1, LA.DXreport, TempD, 0)
                    LateralPY_YY(i).FXreport = TempD
                    Find_VALatX(DX1, F1, LA.DXreport, LateralPY_YY(i).FXreport, 0)
                    Find_VALatX(DX1, M1, LA.DXreport, LateralPY_YY(i).Mreport, 0)
                    If TempD < LateralCritical_YY.Fx Then
                        Find_VALatX(DX1, M1, LA.DXreport, LateralCritical_YY.M, 0)
                        LateralCritical_YY.Fx = TempD
                    End If
                Next

            Else
                UpdateLateralCriticalDY(DS, IgnorePushOver)
            End If
        End Sub
        ''' <summary>
        ''' Mirrors UpdateLateralCriticalDX for the YY direction. DY and VBOT_YY are stored in the
        ''' DX and Fx members of LateralCritical_YY and LateralPY_YY.
        ''' </summary>
        Public Sub UpdateLateralCriticalDY(ByRef DS As SummaryTableBuilder.DesignSection, ByRef IgnorePushOver As Boolean)
            LateralCritical_YY.DX = StressPoints(0).PYpileRES(0).DY
            LateralCritical_YY.Fx = Math.Abs(StressPoints(0).PYpileRES(0).VBOT_YY)
            LateralCritical_YY.M = ReturnMaxLatMomentYY(0)
            LateralPY_YY(0).FXreport = LateralCritical_YY.Fx
            LateralPY_YY(0).Mreport = LateralCritical_YY.M
            LateralPY_YY(0).DXreport = LateralCritical_YY.DX

            If IsActive.GetUpperBound(0) <= 0 Then Exit Sub

            For i = 1 To IsActive.GetUpperBound(0)
                If IgnorePushOver Then

                    If Math.Abs(LateralCritical_YY.Fx) < Math.Abs(StressPoints(i).PYpileRES(0).VBOT_YY) Then
                        LateralCritical_YY.DX = Math.Abs(StressPoints(i).PYpileRES(0).DY)
                        LateralCritical_YY.Fx = Math.Abs(StressPoints(i).PYpileRES(0).VBOT_YY)
                        LateralCritical_YY.M = ReturnMaxLatMomentYY(i)
                    End If
                Else
                    Select Case DS.Stages(i).GeneralInfo.LateralAssume.AnalysisType
                        Case 0
                            If Math.Abs(LateralCritical_YY.DX) < Math.Abs(StressPoints(i).PYpileRES(0).DY) Then
                                LateralCritical_YY.DX = Math.Abs(StressPoints(i).PYpileRES(0).DY)
                                LateralCritical_YY.Fx = Math.Abs(StressPoints(i).PYpileRES(0).VBOT_YY)
                                LateralCritical_YY.M = ReturnMaxLatMomentYY(i)
                            End If
                        Case 1
                            If Math.Abs(LateralCritical_YY.Fx) < Math.Abs(StressPoints(i).PYpileRES(0).VBOT_YY) Then
                                LateralCritical_YY.DX = Math.Abs(StressPoints(i).PYpileRES(0).DY)
                                LateralCritical_YY.Fx = Math.Abs(StressPoints(i).PYpileRES(0).VBOT_YY)
                                LateralCritical_YY.M = ReturnMaxLatMomentYY(i)
                            End If
                    End Select

                End If

                LateralPY_YY(i).FXreport = Math.Abs(StressPoints(i).PYpileRES(0).VBOT_YY)
                LateralPY_YY(i).Mreport = ReturnMaxLatMomentYY(i)
                LateralPY_YY(i).DXreport = Math.Abs(StressPoints(i).PYpileRES(0).DY)
            Next
        End Sub
        ''' <summary>
        ''' In push-over mode with reporting at a chosen displacement, the combined values are left
        ''' as they were. Otherwise they are recomputed from the stage head results.
        ''' </summary>
        Public Sub UpdateLateralReportedCombined(ByRef LA As MOD_HelicalPileAnalysisSettings.LateralPileAnalysisAssumptions)
            If LA.AnalysisType = 1 And LA.ReportAtDXlevel Then
                Exit Sub
            End If

            UpdateLateralCriticalDcomb()


        End Sub
        ''' <summary>
        ''' Computes combined displacement, force and moment as vector magnitudes of the XX and YY
        ''' head values. Each is maximised over stages on its own, so the three results may come
        ''' from different stages. Example: DX = 3 and DY = 4 give a combined DX of 5.
        ''' </summary>
        Public Sub UpdateLateralCriticalDcomb()
            LateralCritical_COMB.DX = Math.Sqrt(Math.Pow(StressPoints(0).PYpileRES(0).DX, 2) + Math.Pow(StressPoints(0).PYpileRES(0).DY, 2))
            LateralCritical_COMB.Fx = Math.Sqrt(Math.Pow(StressPoints(0).PYpileRES(0).VBOT_YY, 2) + Math.Pow(StressPoints(0).PYpileRES(0).VBOT_XX, 2))
            LateralCritical_COMB.M = ReturnMaxLatMomentComb(0)
            If IsActive.GetUpperBound(0) <= 0 Then Exit Sub

            For i = 1 To IsActive.GetUpperBound(0)
                LateralCritical_COMB.DX = Math.Max(LateralCritical_COMB.DX, Math.Sqrt(Math.Pow(StressPoints(i).PYpileRES(0).DX, 2) + Math.Pow(StressPoints(i).PYpileRES(0).DY, 2)))
                LateralCritical_COMB.Fx = Math.Max(LateralCritical_COMB.Fx, Math.Sqrt(Math.Pow(StressPoints(i).PYpileRES(0).VBOT_YY, 2) + Math.Pow(StressPoints(i).PYpileRES(0).VBOT_XX, 2)))
                LateralCritical_COMB.M = Math.Max(LateralCritical_COMB.M, ReturnMaxLatMomentComb(i))
            Next

        End Sub
        ''' <summary>
        ''' Unpacks a push-over curve into new moment, force and displacement arrays of the same
        ''' length, optionally as absolute values. LatR.PY must be allocated, since its upper bound
        ''' is read directly.
        ''' </summary>
        Public Sub PassPushOverResultsToArrays(ByRef LatR As LateralPileStagePYresults, ByRef Mtemp() As Double, ByRef Ftemp() As Double, ByRef DXtemp() As Double, ByVal OptForceABS As Boolean)
            Dim iCount As Integer = LatR.PY.GetUpperBound(0)
            ReDim Mtemp(iCount), Ftemp(iCount), DXtemp(iCount)
            If OptForceABS Then
                For i = 0 To iCount
                    Mtemp(i) = Math.Abs(LatR.PY(i).M)
                    DXtemp(i) = Math.Abs(LatR.PY(i).DX)
                    Ftemp(i) = Math.Abs(LatR.PY(i).Fx)
                Next
            Else
                For i = 0 To iCount
                    Mtemp(i) = LatR.PY(i).M
                    DXtemp(i) = LatR.PY(i).DX
                    Ftemp(i) = LatR.PY(i).Fx
                Next
            End If
        End Sub
        ''' <summary>
        ''' Builds a table of ultimate and design capacity with their settlements per stage, read
        ''' from the pile at Supports(iH) rather than from this instance. Nstages is used as the
        ''' last stage index. S stays Nothing unless at least one stage has a PallGEO above zero.
        ''' </summary>
        Public Sub GenerateSummaryPYresponse(ByRef S(,) As String, ByRef Supports As List(Of MOD_PileClass.Pile), ByRef iH As Integer, ByRef Nstages As Integer)
            S = Nothing
            Dim iUB As Integer = Nstages
            Dim HasResults As Boolean

            If Supports(iH).MyRes.PYcriteria IsNot Nothing Then
                Dim PBUB As Integer = Supports(iH).MyRes.PYcriteria.GetUpperBound(0)
                For i As Integer = 0 To PBUB
                    If Supports(iH).MyRes.PYcriteria(i).PallGEO > 0 Then
                        HasResults = True
                        Exit For
                    End If
                Next
            End If

            If HasResults Then
                ReDim S(4, iUB + 2)
                S(0, 0) = "Stage"
                S(0, 1) = "Name"

                S(1, 0) = "Ult. capacity"
                S(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"


                S(2, 0) = "Settlement @ult. cap."
                S(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"

                S(3, 0) = "Design capacity"
                S(3, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"

                S(4, 0) = "Settlement @des. cap."
                S(4, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"
                Dim c As Integer
                For i As Integer = 0 To iUB
                    c = i + 2
                    S(0, c) = "Stage " & i
                    ' A stage reports its four values only when PultGEO is above zero; otherwise
                    ' every data column of its row shows "N/A".
                    If Supports(iH).MyRes.PYcriteria(i).PultGEO > 0 Then
                        S(1, c) = Math.Round(Supports(iH).MyRes.PYcriteria(i).PultGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                        S(2, c) = Math.Round(Supports(iH).MyRes.PYcriteria(i).yUltGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                        S(3, c) = Math.Round(Supports(iH).MyRes.PYcriteria(i).PallGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                        S(4, c) = Math.Round(Supports(iH).MyRes.PYcriteria(i).yALLGEO, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)
                    Else
                        For ii = 1 To S.GetUpperBound(0)
                            S(ii, c) = "N/A"
                        Next

                    End If


                Next


            End If
        End Sub
        ''' <summary>
        ''' Writes a load-displacement curve as rows of point number, load and settlement. With no
        ''' loads, the grid still gets its two header rows. y must be at least as long as P.
        ''' </summary>
        Public Sub GenerateSummaryPYdata(ByRef S(,) As String, ByRef PY As PYresponse)

            Dim iUB As Integer
            If PY.P Is Nothing Then
                iUB = -1
            Else
                iUB = PY.P.GetUpperBound(0)
            End If
            ReDim S(2, iUB + 2)
            S(0, 0) = "Point"
            S(0, 1) = " "
            S(1, 0) = "Load P"
            S(1, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitF & ")"
            S(2, 0) = "Settlement y"
            S(2, 1) = "(" & MOD_3D_Project.GeneralInfo.UnitD & ")"
            If iUB >= 0 Then
                Dim c As Integer
                For i = 0 To iUB
                    c = i + 2
                    S(0, c) = i
                    S(1, c) = Math.Round(PY.P(i), MOD_3D_Project.Project3D.GeneralInfo.RoundF)
                    S(2, c) = Math.Round(PY.y(i), MOD_3D_Project.Project3D.GeneralInfo.RoundDX)

                Next


            End If
        End Sub
        ''' <summary>
        ''' Builds a per-stage table of results for each active settlement criterion. Ultimate
        ''' criteria take four columns (Pult, Yult, Pdes, Ydes), other active criteria one "N/A"
        ''' column, and inactive ones none. Example: active ultimate, inactive and active
        ''' non-ultimate give j = 5, so the columns run 0 to 5.
        ''' </summary>
        Public Sub GenerateSummaryTablePYcriteria(ByRef S(,) As String, ByRef PS() As FailureCriteria.CriterionSettings, ByRef DS As SummaryTableBuilder.DesignSection)
            S = Nothing

            If PS IsNot Nothing Then
                Dim PBUB As Integer = PS.GetUpperBound(0)
                Dim j As Integer
                j = 0
                For i = 0 To PBUB
                    If PS(i).IsActive Then
                        If PS(i).IsUltimateCriterion Then
                            j += 4
                        Else
                            j += 1
                        End If

                    End If
                Next
                ' The row count follows PYcriteria, so DS.Stages must have at least as many
                ' entries.
                Dim iUB As Integer = PYcriteria.GetUpperBound(0)
                ' S was just set to Nothing, so Preserve has nothing to keep and this acts as a
                ' plain allocation.
                ReDim Preserve S(j, iUB + 2)
                S(0, 0) = "Stage"
                S(0, 1) = "Name"
                j = 0
                For i = 0 To PBUB
                    If PS(i).IsActive Then
                        If PS(i).IsUltimateCriterion Then

                            j += 1
                            S(j, 0) = PS(i).Name
                            S(j, 1) = "Pult (" & DS.ProjectInfo.UnitF & ")"
                            j += 1
                            S(j, 0) = PS(i).Name
                            S(j, 1) = "Yult (" & DS.ProjectInfo.UnitD & ")"
                            j += 1
                            S(j, 0) = PS(i).Name
                            S(j, 1) = "Pdes (" & DS.ProjectInfo.UnitF & ")"

                            j += 1
                            S(j, 0) = PS(i).Name
                            S(j, 1) = "Ydes (" & DS.ProjectInfo.UnitD & ")"
                        Else

                            j += 1
                            S(j, 0) = PS(i).Name
                            S(j, 1) = "P method"
                        End If

                    End If
                Next


                Dim c As Integer
                For ii = 0 To iUB
                    c = ii + 2
                    S(0, c) = DS.Stages(ii).Name
                    j = 0
                    For i = 0 To PBUB
                        If PS(i).IsActive Then
                            If PS(i).IsUltimateCriterion Then

                                j += 1
                                ' The criterion index i reads PYcriteria(ii).Pult(i), so PS must
                                ' list criteria in the same order and number as the table used to
                                ' size these arrays in Redim_ResultsNstages.
                                S(j, c) = Math.Round(PYcriteria(ii).Pult(i), DS.ProjectInfo.RoundF)
                                j += 1
                                S(j, c) = Math.Round(PYcriteria(ii).yUlt(i), DS.ProjectInfo.RoundDX)
                                j += 1
                                S(j, c) = Math.Round(PYcriteria(ii).Pall(i), DS.ProjectInfo.RoundF)
                                j += 1
                                S(j, c) = Math.Round(PYcriteria(ii).yAll(i), DS.ProjectInfo.RoundDX)
                            Else
                                j += 1
                                S(j, c) = "N/A"
                            End If

                        End If
                    Next
                Next


            End If
        End Sub

        ''' <summary>
        ''' Fills the combined fields of every point of every stage as vector magnitudes of the XX
        ''' and YY values. Example: DX = 3 and DY = 4 give DxMax = 5. Stages whose PYpileRES is
        ''' Nothing are skipped.
        ''' </summary>
        Public Sub SetCombinedStressPointResults()

            If StressPoints Is Nothing Then Exit Sub
            Dim SPBUB As Integer = StressPoints.GetUpperBound(0)
            For i As Integer = 0 To SPBUB

                If StressPoints(i).PYpileRES IsNot Nothing Then
                    Dim PYUB As Integer = StressPoints(i).PYpileRES.GetUpperBound(0)
                    For iPY As Integer = 0 To PYUB
                        ' The assignments go directly into array elements, so the stored
                        ' structures change in place. Copying an element into a local variable
                        ' first would only update the copy.
                        StressPoints(i).PYpileRES(iPY).DxMax = Math.Sqrt(Math.Pow(StressPoints(i).PYpileRES(iPY).DX, 2) + Math.Pow(StressPoints(i).PYpileRES(iPY).DY, 2))
                        StressPoints(i).PYpileRES(iPY).MBOT_COMB = Math.Sqrt(Math.Pow(StressPoints(i).PYpileRES(iPY).MBOT_XX, 2) + Math.Pow(StressPoints(i).PYpileRES(iPY).MBOT_YY, 2))
                        StressPoints(i).PYpileRES(iPY).MTOP_COMB = Math.Sqrt(Math.Pow(StressPoints(i).PYpileRES(iPY).MTOP_XX, 2) + Math.Pow(StressPoints(i).PYpileRES(iPY).MTOP_YY, 2))
                        StressPoints(i).PYpileRES(iPY).VTOP_COMB = Math.Sqrt(Math.Pow(StressPoints(i).PYpileRES(iPY).VTOP_XX, 2) + Math.Pow(StressPoints(i).PYpileRES(iPY).VTOP_YY, 2))
                        StressPoints(i).PYpileRES(iPY).VBOT_COMB = Math.Sqrt(Math.Pow(StressPoints(i).PYpileRES(iPY).VBOT_XX, 2) + Math.Pow(StressPoints(i).PYpileRES(iPY).VBOT_YY, 2))
                        StressPoints(i).PYpileRES(iPY).HReaction_COMB = Math.Sqrt(Math.Pow(StressPoints(i).PYpileRES(iPY).HReaction_XX, 2) + Math.Pow(StressPoints(i).PYpileRES(iPY).HReaction_YY, 2))
                    Next
                End If

            Next
        End Sub

        ''' <summary>
        ''' Returns the point just before the first point with positive effective vertical stress,
        ''' clamped at 0. Example: SVeff = {0, 0, 12, 20} returns 1. It returns 0 when no point has
        ''' positive stress.
        ''' </summary>
        Public Function FindPointIndexAtGround(ByRef MyN As Integer) As Integer
            For i As Integer = 0 To StressPoints(MyN).SVeff.GetUpperBound(0)
                If StressPoints(MyN).SVeff(i) > 0 Then Return Math.Max(i - 1, 0)
            Next
            Return 0
        End Function
        Public Function FindPointIndexFromTop(ByRef MyN As Integer, ByRef L As Double) As Integer
            If StressPoints Is Nothing Then Return -1
            If StressPoints(MyN).Z Is Nothing Then Return -1
            Dim iUB As Integer = StressPoints(MyN).Z.GetUpperBound(0)
            If iUB < 0 Then Return -1
            Dim D(iUB) As Double
            For i = 0 To iUB
                D(i) = Math.Sqrt(Math.Pow(StressPoints(MyN).X(0) - StressPoints(MyN).X(i), 2) + Math.Pow(StressPoints(MyN).Y(0) - StressPoints(MyN).Y(i), 2) + Math.Pow(StressPoints(MyN).Z(0) - StressPoints(MyN).Z(i), 2))
                ' With L at or below 0, point 0 already satisfies the test and 0 is returned. X
                ' and Y must be at least as long as Z.
                If D(i) >= L Then Return i

            Next
            Return -1
        End Function
    End Class

End Module
