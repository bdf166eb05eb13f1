' Converts per-element pile results into global plan components and resamples those results
' between element arrays of different length. Two rotation routines turn moments, shears and
' horizontal reactions through planAngle, given in degrees: one works on the static result array,
' the other on one time step of the dynamic array. Three resampling routines walk a fractional
' index along a source element array and blend the two neighbouring elements linearly. They write
' either into the 3D arrays of the same StressPoint or into the element array of another
' StressPoint, and update the stored extreme values as they go. A last routine copies capacities
' to the 3D arrays by nearest element instead of blending.
Imports System.Math
Imports Microsoft.VisualBasic.CompilerServices
Imports DevExpress.XtraPrinting.Native.ExportOptionsPropertiesNames

Partial Module MOD_PyPile
    Partial Public Class PyPile


        ''' <summary>
        ''' Rotates each element's moments by +planAngle and its shears by -planAngle, writing only
        ''' the *_global fields and only reading the local ones. Example with planAngle = 90, where
        ''' cos is about zero and sin is one: MBOT_XX_global = -MBOT_YY and MBOT_YY_global =
        ''' MBOT_XX, while VBOT_XX_global = VBOT_YY and VBOT_YY_global = -VBOT_XX.
        ''' </summary>
        Public Sub updateGlobalStresses(ByRef stress As MOD_HelicalPileResults.StressPoint)
            Dim i As Integer

            Dim ddum As Double, edum As Double

            ' Only elements of PYpileRES are visited; an empty array with upper bound -1 skips the
            ' loop entirely.
            For i = 0 To stress.PYpileRES.GetUpperBound(0)  'Loop on the elements
                ' Dividing by 360 and multiplying by 2π turns degrees into radians, so 30 becomes
                ' about 0.5236. The pair must be reset at the top of every pass because the shear
                ' block below leaves edum holding the negated sine.
                ddum = Cos(planAngle / 360 * 2 * PI)
                edum = Sin(planAngle / 360 * 2 * PI)
                stress.PYpileRES(i).MBOT_XX_global = stress.PYpileRES(i).MBOT_XX * ddum - edum * stress.PYpileRES(i).MBOT_YY
                stress.PYpileRES(i).MTOP_XX_global = stress.PYpileRES(i).MTOP_XX * ddum - edum * stress.PYpileRES(i).MTOP_YY
                stress.PYpileRES(i).MBOT_YY_global = stress.PYpileRES(i).MBOT_XX * edum + ddum * stress.PYpileRES(i).MBOT_YY
                stress.PYpileRES(i).MTOP_YY_global = stress.PYpileRES(i).MTOP_XX * edum + ddum * stress.PYpileRES(i).MTOP_YY
                ' Shears use the opposite rotation sense. Since cos(-a) = cos a and sin(-a) = -sin
                ' a, VX_global = VX cos a + VY sin a.
                ddum = Cos(-planAngle / 360 * 2 * PI)
                edum = Sin(-planAngle / 360 * 2 * PI)
                stress.PYpileRES(i).VBOT_XX_global = stress.PYpileRES(i).VBOT_XX * ddum - edum * stress.PYpileRES(i).VBOT_YY
                stress.PYpileRES(i).VTOP_XX_global = stress.PYpileRES(i).VTOP_XX * ddum - edum * stress.PYpileRES(i).VTOP_YY
                ' Only edum takes the negated angle; ddum = cos a equals cos(-a), so these lines
                ' complete the same -planAngle rotation for the Y shear and the reactions.
                ddum = Cos(planAngle / 360 * 2 * PI)
                edum = Sin(-planAngle / 360 * 2 * PI)
                stress.PYpileRES(i).VBOT_YY_global = stress.PYpileRES(i).VBOT_XX * edum + ddum * stress.PYpileRES(i).VBOT_YY
                stress.PYpileRES(i).VTOP_YY_global = stress.PYpileRES(i).VTOP_XX * edum + ddum * stress.PYpileRES(i).VTOP_YY
                ' HReaction_YY enters with its sign flipped before the -planAngle rotation, so
                ' HReaction_XX_global works out to HX cos a - HY sin a and HReaction_YY_global to
                ' -HX sin a - HY cos a.
                stress.PYpileRES(i).HReaction_XX_global = stress.PYpileRES(i).HReaction_XX * ddum - edum * -stress.PYpileRES(i).HReaction_YY
                stress.PYpileRES(i).HReaction_YY_global = stress.PYpileRES(i).HReaction_XX * edum + ddum * -stress.PYpileRES(i).HReaction_YY

            Next i


        End Sub

        ''' <summary>
        ''' Applies the same rotation as updateGlobalStresses to the element array of time step t in
        ''' PYpileRESDyn. t is only read, and it must be a valid index of PYpileRESDyn.
        ''' </summary>
        Public Sub updateGlobalStressesDyna(ByRef t As Integer, ByRef stress As MOD_HelicalPileResults.StressPoint)
            Dim i As Integer

            Dim ddum As Double, edum As Double

            ' Each time step holds its own element array, so the loop bound comes from step t
            ' rather than from the static array.
            For i = 0 To stress.PYpileRESDyn(t).GetUpperBound(0)  'Loop on the elements
                ddum = Cos(planAngle / 360 * 2 * PI)
                edum = Sin(planAngle / 360 * 2 * PI)
                stress.PYpileRESDyn(t)(i).MBOT_XX_global = stress.PYpileRESDyn(t)(i).MBOT_XX * ddum - edum * stress.PYpileRESDyn(t)(i).MBOT_YY
                stress.PYpileRESDyn(t)(i).MTOP_XX_global = stress.PYpileRESDyn(t)(i).MTOP_XX * ddum - edum * stress.PYpileRESDyn(t)(i).MTOP_YY
                stress.PYpileRESDyn(t)(i).MBOT_YY_global = stress.PYpileRESDyn(t)(i).MBOT_XX * edum + ddum * stress.PYpileRESDyn(t)(i).MBOT_YY
                stress.PYpileRESDyn(t)(i).MTOP_YY_global = stress.PYpileRESDyn(t)(i).MTOP_XX * edum + ddum * stress.PYpileRESDyn(t)(i).MTOP_YY
                ddum = Cos(-planAngle / 360 * 2 * PI)
                edum = Sin(-planAngle / 360 * 2 * PI)
                stress.PYpileRESDyn(t)(i).VBOT_XX_global = stress.PYpileRESDyn(t)(i).VBOT_XX * ddum - edum * stress.PYpileRESDyn(t)(i).VBOT_YY
                stress.PYpileRESDyn(t)(i).VTOP_XX_global = stress.PYpileRESDyn(t)(i).VTOP_XX * ddum - edum * stress.PYpileRESDyn(t)(i).VTOP_YY
                ddum = Cos(planAngle / 360 * 2 * PI)
                edum = Sin(-planAngle / 360 * 2 * PI)
                stress.PYpileRESDyn(t)(i).VBOT_YY_global = stress.PYpileRESDyn(t)(i).VBOT_XX * edum + ddum * stress.PYpileRESDyn(t)(i).VBOT_YY
                stress.PYpileRESDyn(t)(i).VTOP_YY_global = stress.PYpileRESDyn(t)(i).VTOP_XX * edum + ddum * stress.PYpileRESDyn(t)(i).VTOP_YY
                stress.PYpileRESDyn(t)(i).HReaction_XX_global = stress.PYpileRESDyn(t)(i).HReaction_XX * ddum - edum * -stress.PYpileRESDyn(t)(i).HReaction_YY
                stress.PYpileRESDyn(t)(i).HReaction_YY_global = stress.PYpileRESDyn(t)(i).HReaction_XX * edum + ddum * -stress.PYpileRESDyn(t)(i).HReaction_YY

            Next i


        End Sub


        ''' <summary>
        ''' Recompute stresses if it has been assessed by another model (FEM)
        ''' </summary>
        ''' <param name="N">Number of discretized points of interpolation of stresses</param>
        ''' <param name="stress">Stress point</param>
        ''' <param name="xc">Optional helix centroid x coordinate </param>
        ''' <param name="yc">Optional helix centroid y coordinate </param>
        ''' <param name="zc">Optional helix centroid z coordinate </param>
        ''' <remarks></remarks>
        Public Sub InterpolateStresspointfromFEM(N As Integer,
        ByRef stress As MOD_HelicalPileResults.StressPoint,
                                        Optional ByRef xc As Double = 0,
                                         Optional ByRef yc As Double = 0,
                                         Optional ByRef zc As Double = 0)


            ' ReDim without Preserve replaces the four 3D arrays, so earlier 3D results are
            ' discarded. Every field not assigned below, such as global components and reactions,
            ' stays at its default. N must be at least 2, because every fraction below divides by
            ' N - 1.
            ReDim stress.X3D(N - 1)
            ReDim stress.Y3D(N - 1)
            ReDim stress.Z3D(N - 1)
            ReDim stress.PYpileRES3D(N - 1)

            ' The output points lie on the straight line between the first and last source
            ' coordinates, shifted by the optional centroid offsets; intermediate source
            ' coordinates are not consulted.
            Dim Stx0 As Double = stress.X(0) + xc
            Dim Stx1 As Double = stress.X(stress.X.GetUpperBound(0)) + xc
            Dim Stz0 As Double = stress.Z(0) + zc
            Dim Stz1 As Double = stress.Z(stress.Z.GetUpperBound(0)) + zc
            Dim Sty0 As Double = stress.Y(0) + yc
            Dim Sty1 As Double = stress.Y(stress.Y.GetUpperBound(0)) + yc

            ' Output point i sits at fraction i/(N-1) of the way from the first source point (0)
            ' to the last (1).
            For i = 0 To N - 1
                stress.X3D(i) = Stx0 + (Stx1 - Stx0) * i / (N - 1)
                stress.Z3D(i) = Stz0 + (Stz1 - Stz0) * i / (N - 1)
                stress.Y3D(i) = Sty0 + (Sty1 - Sty0) * i / (N - 1)

                ' sTief is a fractional position in PYpileRES scaled by the upper bound of X, so
                ' PYpileRES must have at least as many elements as X has points. Example: an X
                ' upper bound of 10 and N = 4 give, for i = 1, sTief = 3.333, ub = 4 and lb = 3.
                Dim sTief As Double = i / (N - 1) * stress.X.GetUpperBound(0)
                Dim ub As Integer = MATH.Ceiling(i / (N - 1) * stress.X.GetUpperBound(0))
                Dim lb As Integer = MATH.Floor(i / (N - 1) * stress.X.GetUpperBound(0))

                ' deltarE weights the lower element and deltarT the upper one, and the two sum to
                ' one. In the example above deltarE = 0.667 and deltarT = 0.333, so the result is
                ' 0.333·R(4) + 0.667·R(3).
                Dim deltarE As Double = ub - sTief
                Dim deltarT As Double = sTief - lb
                ' When sTief lands exactly on an element, both weights come out zero, so the lower
                ' weight is forced to one and that element is copied unchanged. i = 0 and i = N -
                ' 1 always take this path, copying the first and last elements.
                If ub = lb Then deltarE = 1.0#

                stress.PYpileRES3D(i).DX = deltarT * stress.PYpileRES(ub).DX + deltarE * stress.PYpileRES(lb).DX
                stress.PYpileRES3D(i).DY = deltarT * stress.PYpileRES(ub).DY + deltarE * stress.PYpileRES(lb).DY
                stress.PYpileRES3D(i).DZ = deltarT * stress.PYpileRES(ub).DZ + deltarE * stress.PYpileRES(lb).DZ

                stress.PYpileRES3D(i).MBOT_XX = deltarT * stress.PYpileRES(ub).MBOT_XX + deltarE * stress.PYpileRES(lb).MBOT_XX
                stress.PYpileRES3D(i).MTOP_XX = deltarT * stress.PYpileRES(ub).MTOP_XX + deltarE * stress.PYpileRES(lb).MTOP_XX

                stress.PYpileRES3D(i).MBOT_YY = deltarT * stress.PYpileRES(ub).MBOT_YY + deltarE * stress.PYpileRES(lb).MBOT_YY
                stress.PYpileRES3D(i).MTOP_YY = deltarT * stress.PYpileRES(ub).MTOP_YY + deltarE * stress.PYpileRES(lb).MTOP_YY

                stress.PYpileRES3D(i).VBOT_XX = deltarT * stress.PYpileRES(ub).VBOT_XX + deltarE * stress.PYpileRES(lb).VBOT_XX
                stress.PYpileRES3D(i).VTOP_XX = deltarT * stress.PYpileRES(ub).VTOP_XX + deltarE * stress.PYpileRES(lb).VTOP_XX

                stress.PYpileRES3D(i).VBOT_YY = deltarT * stress.PYpileRES(ub).VBOT_YY + deltarE * stress.PYpileRES(lb).VBOT_YY
                stress.PYpileRES3D(i).VTOP_YY = deltarT * stress.PYpileRES(ub).VTOP_YY + deltarE * stress.PYpileRES(lb).VTOP_YY

                stress.PYpileRES3D(i).Paxial = deltarT * stress.PYpileRES(ub).Paxial + deltarE * stress.PYpileRES(lb).Paxial
                stress.PYpileRES3D(i).PaxialBot = deltarT * stress.PYpileRES(ub).PaxialBot + deltarE * stress.PYpileRES(lb).PaxialBot


                'Atention. using the above formulation, we are not sure what is the value of the bending moment.
                'the warranty is that the upper bound of moment is well evaluted
                stress.Mxmax = Max(stress.Mxmax, Abs(stress.PYpileRES3D(i).MTOP_XX))
                ' The extremes are folded into values already held in stress and are not reset
                ' here, so a larger value from an earlier call survives. Only the TOP moments and
                ' shears take part; BOT values do not.
                stress.Mymax = Max(stress.Mymax, Abs(stress.PYpileRES3D(i).MTOP_YY))
                stress.Vxmax = Max(stress.Vxmax, Abs(stress.PYpileRES3D(i).VTOP_XX))
                stress.Vymax = Max(stress.Vymax, Abs(stress.PYpileRES3D(i).VTOP_YY))
                ' Horizontal displacements are compared as magnitudes, while DzMax and DzMin track
                ' the signed vertical displacement from above and below.
                stress.Dxmax = Max(stress.Dxmax, Abs(stress.PYpileRES3D(i).DX))
                stress.Dymax = Max(stress.Dymax, Abs(stress.PYpileRES3D(i).DY))
                stress.DzMax = Max(stress.DzMax, (stress.PYpileRES3D(i).DZ))
                stress.DzMin = Min(stress.DzMin, (stress.PYpileRES3D(i).DZ))

            Next i


        End Sub

        ''' <summary>
        ''' Resamples the element results of stressFEM onto as many elements as stress has X points,
        ''' overwriting moments, shears and axial forces in stress.PYpileRES in place. Displacements
        ''' and other fields of stress keep their values. stress.X needs at least two points,
        ''' because the fraction divides by their count minus one.
        ''' </summary>
        Public Sub InterpolateStresspointforFEM(ByRef stress As MOD_HelicalPileResults.StressPoint,
                                                ByRef stressFEM As MOD_HelicalPileResults.StressPoint,
                                         Optional ByRef xc As Double = 0,
                                         Optional ByRef yc As Double = 0,
                                         Optional ByRef zc As Double = 0)


            Dim sholdermakethepile As Double = stress.X.GetUpperBound(0) + 1
            For i = 0 To sholdermakethepile - 1
                ' The fraction runs along stressFEM's index range, so both end elements of the FEM
                ' result map onto the ends of stress. Example: with 11 points in stress and 16 in
                ' stressFEM, i = 3 gives sTief = 4.5, ub = 5 and lb = 4, and each neighbour gets
                ' weight 0.5. With 21 FEM points, i = 3 lands exactly on element 6.
                Dim sTief As Double = i / (sholdermakethepile - 1) * stressFEM.X.GetUpperBound(0)
                Dim ub As Integer = MATH.Ceiling(i / (sholdermakethepile - 1) * stressFEM.X.GetUpperBound(0))
                Dim lb As Integer = MATH.Floor(i / (sholdermakethepile - 1) * stressFEM.X.GetUpperBound(0))

                Dim deltarE As Double = ub - sTief
                Dim deltarT As Double = sTief - lb
                ' An exact hit would otherwise give zero weight on both sides, so the lower FEM
                ' element is copied whole.
                If ub = lb Then deltarE = 1.0#

                stress.PYpileRES(i).MBOT_XX = deltarT * stressFEM.PYpileRES(ub).MBOT_XX + deltarE * stressFEM.PYpileRES(lb).MBOT_XX
                stress.PYpileRES(i).MTOP_XX = deltarT * stressFEM.PYpileRES(ub).MTOP_XX + deltarE * stressFEM.PYpileRES(lb).MTOP_XX

                stress.PYpileRES(i).MBOT_YY = deltarT * stressFEM.PYpileRES(ub).MBOT_YY + deltarE * stressFEM.PYpileRES(lb).MBOT_YY
                stress.PYpileRES(i).MTOP_YY = deltarT * stressFEM.PYpileRES(ub).MTOP_YY + deltarE * stressFEM.PYpileRES(lb).MTOP_YY

                stress.PYpileRES(i).VBOT_XX = deltarT * stressFEM.PYpileRES(ub).VBOT_XX + deltarE * stressFEM.PYpileRES(lb).VBOT_XX
                stress.PYpileRES(i).VTOP_XX = deltarT * stressFEM.PYpileRES(ub).VTOP_XX + deltarE * stressFEM.PYpileRES(lb).VTOP_XX

                stress.PYpileRES(i).VBOT_YY = deltarT * stressFEM.PYpileRES(ub).VBOT_YY + deltarE * stressFEM.PYpileRES(lb).VBOT_YY
                stress.PYpileRES(i).VTOP_YY = deltarT * stressFEM.PYpileRES(ub).VTOP_YY + deltarE * stressFEM.PYpileRES(lb).VTOP_YY

                stress.PYpileRES(i).Paxial = deltarT * stressFEM.PYpileRES(ub).Paxial + deltarE * stressFEM.PYpileRES(lb).Paxial
                stress.PYpileRES(i).PaxialBot = deltarT * stressFEM.PYpileRES(ub).PaxialBot + deltarE * stressFEM.PYpileRES(lb).PaxialBot


                'Atention. using the above formulation, we are not sure what is the value of the bending moment.
                'the warranty is that the upper bound of moment is well evaluted
                stress.Mxmax = Max(stress.Mxmax, Abs(stress.PYpileRES(MATH.Round(i)).MTOP_XX))
                ' The running maxima read back the values just written to element i, using TOP
                ' values only, and keep any larger value already stored in stress.
                stress.Mymax = Max(stress.Mymax, Abs(stress.PYpileRES(MATH.Round(i)).MTOP_YY))
                stress.Vxmax = Max(stress.Vxmax, Abs(stress.PYpileRES(MATH.Round(i)).VTOP_XX))
                stress.Vymax = Max(stress.Vymax, Abs(stress.PYpileRES(MATH.Round(i)).VTOP_YY))

            Next i


        End Sub


        ''' <summary>
        ''' Recompute stresses if threedimensional stresses are a post process form the numerical solutions
        ''' In contrast the function InterpolateStresspoint is used to compute on-existiing results
        ''' that is p-y curves or FEM model
        ''' </summary>
        ''' <param name="N">Number of discretized points of interpolation of stresses</param>
        ''' <param name="stress">Stress point</param>
        ''' <param name="xc">Optional helix centroid x coordinate </param>
        ''' <param name="yc">Optional helix centroid y coordinate </param>
        ''' <param name="zc">Optional helix centroid z coordinate </param>
        ''' <remarks></remarks>
        Friend Sub InterpolateStresspointfor3D(N As Integer,
        ByRef stress As MOD_HelicalPileResults.StressPoint,
                                        Optional ByRef xc As Double = 0,
                                         Optional ByRef yc As Double = 0,
                                         Optional ByRef zc As Double = 0)


            ' Uses the same resampling scheme as InterpolateStresspointfromFEM. The 3D arrays are
            ' replaced, N must be at least 2, and fields not assigned below stay at their
            ' defaults.
            ReDim stress.X3D(N - 1)
            ReDim stress.Y3D(N - 1)
            ReDim stress.Z3D(N - 1)
            ReDim stress.PYpileRES3D(N - 1)

            ' The endpoints are shifted by the optional centroid, so the N output points fall on
            ' the straight segment between the offset first and last source coordinates.
            Dim Stx0 As Double = stress.X(0) + xc
            Dim Stx1 As Double = stress.X(stress.X.GetUpperBound(0)) + xc
            Dim Stz0 As Double = stress.Z(0) + zc
            Dim Stz1 As Double = stress.Z(stress.Z.GetUpperBound(0)) + zc
            Dim Sty0 As Double = stress.Y(0) + yc
            Dim Sty1 As Double = stress.Y(stress.Y.GetUpperBound(0)) + yc

            For i = 0 To N - 1
                stress.X3D(i) = Stx0 + (Stx1 - Stx0) * i / (N - 1)
                stress.Z3D(i) = Stz0 + (Stz1 - Stz0) * i / (N - 1)
                stress.Y3D(i) = Sty0 + (Sty1 - Sty0) * i / (N - 1)

                ' Example with an X upper bound of 6 and N = 5: i = 1 gives sTief = 1.5, so
                ' elements 1 and 2 are blended with weight 0.5 each, while i = 2 gives sTief = 3,
                ' an exact hit on element 3.
                Dim sTief As Double = i / (N - 1) * stress.X.GetUpperBound(0)
                Dim ub As Integer = MATH.Ceiling(i / (N - 1) * stress.X.GetUpperBound(0))
                Dim lb As Integer = MATH.Floor(i / (N - 1) * stress.X.GetUpperBound(0))

                Dim deltarE As Double = ub - sTief
                Dim deltarT As Double = sTief - lb
                ' Without this override an exact hit would yield zero, since ub - sTief and sTief
                ' - lb both vanish.
                If ub = lb Then deltarE = 1.0#

                stress.PYpileRES3D(i).DX = deltarT * stress.PYpileRES(ub).DX + deltarE * stress.PYpileRES(lb).DX
                stress.PYpileRES3D(i).DY = deltarT * stress.PYpileRES(ub).DY + deltarE * stress.PYpileRES(lb).DY
                stress.PYpileRES3D(i).DZ = deltarT * stress.PYpileRES(ub).DZ + deltarE * stress.PYpileRES(lb).DZ

                stress.PYpileRES3D(i).MBOT_XX = deltarT * stress.PYpileRES(ub).MBOT_XX + deltarE * stress.PYpileRES(lb).MBOT_XX
                stress.PYpileRES3D(i).MTOP_XX = deltarT * stress.PYpileRES(ub).MTOP_XX + deltarE * stress.PYpileRES(lb).MTOP_XX

                stress.PYpileRES3D(i).MBOT_YY = deltarT * stress.PYpileRES(ub).MBOT_YY + deltarE * stress.PYpileRES(lb).MBOT_YY
                stress.PYpileRES3D(i).MTOP_YY = deltarT * stress.PYpileRES(ub).MTOP_YY + deltarE * stress.PYpileRES(lb).MTOP_YY

                stress.PYpileRES3D(i).VBOT_XX = deltarT * stress.PYpileRES(ub).VBOT_XX + deltarE * stress.PYpileRES(lb).VBOT_XX
                stress.PYpileRES3D(i).VTOP_XX = deltarT * stress.PYpileRES(ub).VTOP_XX + deltarE * stress.PYpileRES(lb).VTOP_XX

                stress.PYpileRES3D(i).VBOT_YY = deltarT * stress.PYpileRES(ub).VBOT_YY + deltarE * stress.PYpileRES(lb).VBOT_YY
                stress.PYpileRES3D(i).VTOP_YY = deltarT * stress.PYpileRES(ub).VTOP_YY + deltarE * stress.PYpileRES(lb).VTOP_YY

                stress.PYpileRES3D(i).Paxial = deltarT * stress.PYpileRES(ub).Paxial + deltarE * stress.PYpileRES(lb).Paxial
                stress.PYpileRES3D(i).PaxialBot = deltarT * stress.PYpileRES(ub).PaxialBot + deltarE * stress.PYpileRES(lb).PaxialBot


                'In contrast with interpolatestresspoint(mesh) where the max values a found at stations of the mesh
                'in interpolatestresspoint3d the max values needs to be found in post-processing
                stress.Mxmax = Max(stress.Mxmax, Abs(stress.PYpileRES3D(i).MTOP_XX))
                ' As in the other routines, the extremes accumulate onto the values already in
                ' stress, using only TOP moments and shears.
                stress.Mymax = Max(stress.Mymax, Abs(stress.PYpileRES3D(i).MTOP_YY))
                stress.Vxmax = Max(stress.Vxmax, Abs(stress.PYpileRES3D(i).VTOP_XX))
                stress.Vymax = Max(stress.Vymax, Abs(stress.PYpileRES3D(i).VTOP_YY))
                stress.Dxmax = Max(stress.Dxmax, Abs(stress.PYpileRES3D(i).DX))
                stress.Dymax = Max(stress.Dymax, Abs(stress.PYpileRES3D(i).DY))
                ' DZ is compared with its sign, so DzMax and DzMin bound the vertical displacement
                ' from above and below separately.
                stress.DzMax = Max(stress.DzMax, (stress.PYpileRES3D(i).DZ))
                stress.DzMin = Min(stress.DzMin, (stress.PYpileRES3D(i).DZ))

            Next i


        End Sub

        ''' <summary>
        ''' Recompute stresses if threedimensional stresses are a post process form the numerical solutions
        ''' In contrast the function InterpolateStresspoint is used to compute on-existiing results
        ''' that is p-y curves or FEM model
        ''' </summary>
        ''' <param name="N">Number of discretized points of interpolation of stresses</param>
        ''' <param name="stress">Stress point</param>
        ''' <remarks></remarks>
        Public Shared Sub InterpolateStresspointfor3Dcapacities(N As Integer,
        ByRef stress As MOD_HelicalPileResults.StressPoint)


            ' Only the capacity fields are filled below; the coordinate arrays are only resized.
            ' Because the method is Shared, it works on stress alone, without instance state such
            ' as planAngle. N must be at least 2.
            ReDim stress.X3D(N - 1)
            ReDim stress.Y3D(N - 1)
            ReDim stress.Z3D(N - 1)
            ReDim stress.PYpileRES3D(N - 1)

            Dim Stx0 As Double = stress.X(0)
            Dim Stx1 As Double = stress.X(stress.X.GetUpperBound(0))
            Dim Stz0 As Double = stress.Z(0)
            Dim Stz1 As Double = stress.Z(stress.Z.GetUpperBound(0))

            For i = 0 To N - 1
                ' Capacities are not blended: each output point takes the nearest element by
                ' rounding its scaled index, and this index scales by PYpileRES rather than by X.
                ' Math.Round rounds halves to even, so with an upper bound of 10 and N = 5, i = 1
                ' maps 2.5 to element 2, while i = 3 maps 7.5 to element 8.
                Dim pointpimeelement As Integer = Math.Round(i * stress.PYpileRES.GetUpperBound(0) / (N - 1))
                stress.PYpileRES3D(i).McapXX = stress.PYpileRES(pointpimeelement).McapXX
                stress.PYpileRES3D(i).McapYY = stress.PYpileRES(pointpimeelement).McapYY
                stress.PYpileRES3D(i).VcapXX = stress.PYpileRES(pointpimeelement).VcapXX
                stress.PYpileRES3D(i).VcapYY = stress.PYpileRES(pointpimeelement).VcapYY

            Next i


        End Sub


    End Class


End Module
