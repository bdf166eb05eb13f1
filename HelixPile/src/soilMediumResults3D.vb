''' <summary>
''' Saves the soil Meduim stresses for every mesh element
''' </summary>
''' <remarks>Stress in soil medium 3D / Tension positive</remarks>
Public Class soilMediumResults3D


    ''' <summary>
    ''' Extremes of the nodal displacement components and of the displacement magnitude. getDuMinMax
    ''' fills them, and getminValue and getmaxValue return them for indices 6 to 8 and 15.
    ''' </summary>
    Public Dxmax As Double
    Public Dxmin As Double
    Public Dymax As Double
    Public Dymin As Double
    Public Dzmax As Double
    Public Dzmin As Double
    Public UnormMax As Double
    Public UnormMin As Double

    ''' <summary>
    ''' Extremes of the six stress components, filled by getStressMinMax and returned for indices 0
    ''' to 5. Tension is positive, so a larger value means more tension.
    ''' </summary>
    Public sxxmax As Double
    Public sxxmin As Double
    Public syymax As Double
    Public syymin As Double
    Public szzmax As Double
    Public szzmin As Double
    Public txymax As Double
    Public txymin As Double
    Public txzmax As Double
    Public txzmin As Double
    Public tyzmax As Double
    Public tyzmin As Double

    ''' <summary>
    ''' Extremes of the steady-state and excess pore pressure, returned for indices 9 and 10.
    ''' </summary>
    Public PsteadyMax As Double
    Public PsteadyMin As Double
    Public PexcessMax As Double
    Public PexcessMin As Double

    Public HeadMax As Double
    Public HeadMin As Double

    Public qabsMax As Double
    Public qabsMin As Double

    Public qxMax As Double
    Public qxMin As Double
    Public qyMax As Double
    Public qyMin As Double

    ''' <summary>
    ''' Per-node displacement lists, read at matching positions. clearStress does not resize or zero
    ''' them, so whatever fills them must keep them at least as long as the node list.
    ''' </summary>
    Public Dx As New List(Of Double)
    Public Dy As New List(Of Double)
    Public Dz As New List(Of Double)

    ''' <summary>
    ''' Per-node result lists, indexed by position in the soil node list. clearStress sizes them to
    ''' the node count, and SmoothingStresses accumulates into them and then divides.
    ''' </summary>
    Public sxx As New List(Of Double)
    Public syy As New List(Of Double)
    Public szz As New List(Of Double)
    Public txy As New List(Of Double)
    Public txz As New List(Of Double)
    Public tyz As New List(Of Double)

    Public Psteadystate As New List(Of Double)
    Public Pexcess As New List(Of Double)
    Public Head As New List(Of Double)
    Public qabs As New List(Of Double)
    Public qx As New List(Of Double)
    Public qy As New List(Of Double)

    ''' <summary>
    ''' Per-node failure ratio with its display range. getStressMinMax overwrites that range with
    ''' fixed values.
    ''' </summary>
    Public failureRatio As New List(Of Double)
    Public FailureRatioMax As Double
    Public FailureRatioMin As Double

    Public lodeAngle As New List(Of Double)
    Public lodeAngleMax As Double
    Public lodeAngleMin As Double

    ''' <summary>
    ''' Scans each displacement list and stores its extremes in the fields above. It must run after
    ''' the displacement lists are filled and before getminValue or getmaxValue is read for indices
    ''' 6 to 8 or 15.
    ''' </summary>
    Public Sub getDuMinMax()

        Dxmax = 1
        Dxmin = 1
        For i As Integer = 1 To Dx.Count - 1

            Dxmax = Math.Max(Dxmax, Dx(i))
            Dxmin = Math.Min(Dxmin, Dx(i))
        Next

        Dymax = 1
        Dymin = 1
        For i As Integer = 1 To Dy.Count - 1

            Dymax = Math.Max(Dymax, Dy(i))
            Dymin = Math.Min(Dymin, Dy(i))
        Next

        Dzmax = 1
        Dzmin = 1
        For i As Integer = 1 To Dz.Count - 1

            Dzmax = Math.Max(Dzmax, Dz(i))
            Dzmin = Math.Min(Dzmin, Dz(i))
        Next

        ' The magnitude reads Dx, Dy and Dz at the same index, so Dx and Dy must be at least as
        ' long as Dz. For example, Dx = 3, Dy = 4, Dz = 0 gives 5.
        UnormMax = 1
        UnormMin = 0
        For i As Integer = 1 To Dz.Count - 1

            UnormMax = Math.Max(UnormMax, Math.Sqrt(Dx(i) ^ 2 + Dy(i) ^ 2 + Dz(i) ^ 2))
            UnormMin = Math.Min(UnormMin, Math.Sqrt(Dx(i) ^ 2 + Dy(i) ^ 2 + Dz(i) ^ 2))
        Next
    End Sub

    ''' <summary>
    ''' Scans each smoothed nodal result list and stores its extremes. Call it after
    ''' SmoothingStresses so the ranges reflect averaged nodal values.
    ''' </summary>
    Public Sub getStressMinMax()


        sxxmax = 1
        sxxmin = 1
        For i As Integer = 1 To sxx.Count - 1

            sxxmax = Math.Max(sxxmax, sxx(i))
            sxxmin = Math.Min(sxxmin, sxx(i))
        Next

        syymax = 1
        syymin = 1
        For i As Integer = 1 To syy.Count - 1

            syymax = Math.Max(syymax, syy(i))
            syymin = Math.Min(syymin, syy(i))
        Next

        szzmax = 1
        szzmin = 1
        For i As Integer = 1 To szz.Count - 1

            szzmax = Math.Max(szzmax, szz(i))
            szzmin = Math.Min(szzmin, szz(i))
        Next

        txymax = 1
        txymin = 1
        For i As Integer = 1 To txy.Count - 1

            txymax = Math.Max(txymax, txy(i))
            txymin = Math.Min(txymin, txy(i))
        Next

        txzmax = 1
        txzmin = 1
        For i As Integer = 1 To txz.Count - 1

            txzmax = Math.Max(txzmax, txz(i))
            txzmin = Math.Min(txzmin, txz(i))
        Next

        tyzmax = 1
        tyzmin = 1
        For i As Integer = 1 To tyz.Count - 1

            tyzmax = Math.Max(tyzmax, tyz(i))
            tyzmin = Math.Min(tyzmin, tyz(i))
        Next

        PsteadyMax = 1
        PsteadyMin = 1
        For i As Integer = 1 To Psteadystate.Count - 1

            PsteadyMax = Math.Max(PsteadyMax, Psteadystate(i))
            PsteadyMin = Math.Min(PsteadyMin, Psteadystate(i))
        Next

        PexcessMax = 1
        PexcessMin = 1
        For i As Integer = 1 To Pexcess.Count - 1

            PexcessMax = Math.Max(PexcessMax, Pexcess(i))
            PexcessMin = Math.Min(PexcessMin, Pexcess(i))
        Next

        HeadMax = 1
        HeadMin = 1
        For i As Integer = 1 To Head.Count - 1

            HeadMax = Math.Max(HeadMax, Head(i))
            HeadMin = Math.Min(HeadMin, Head(i))
        Next

        qabsMax = 1
        qabsMin = 1
        For i As Integer = 1 To qabs.Count - 1

            qabsMax = Math.Max(qabsMax, qabs(i))
            qabsMin = Math.Min(qabsMin, qabs(i))
        Next

        qxMax = 1
        qxMin = 1
        For i As Integer = 1 To qx.Count - 1

            qxMax = Math.Max(qxMax, qx(i))
            qxMin = Math.Min(qxMin, qx(i))
        Next

        qyMax = 1
        qyMin = 1
        For i As Integer = 1 To qy.Count - 1

            qyMax = Math.Max(qyMax, qy(i))
            qyMin = Math.Min(qyMin, qy(i))
        Next

        'Failure Ratio
        lodeAngleMax = 1
        lodeAngleMin = 1
        For i As Integer = 1 To lodeAngle.Count - 1

            lodeAngleMax = Math.Max(lodeAngleMax, lodeAngle(i))
            lodeAngleMin = Math.Min(lodeAngleMin, lodeAngle(i))
        Next

        ' The extremes found here are replaced right after, so index 16 always reports a range of
        ' 0 to 1.1 whatever the data holds.
        FailureRatioMax = 1
        FailureRatioMin = 1
        For i As Integer = 1 To failureRatio.Count - 1

            FailureRatioMax = Math.Max(FailureRatioMax, failureRatio(i))
            FailureRatioMin = Math.Min(FailureRatioMin, failureRatio(i))
        Next
        'hardcoding these values
        FailureRatioMax = 1.1
        FailureRatioMin = 0.0

    End Sub


    ''' <summary>
    ''' Empties the fourteen nodal result lists and refills each with Nnodes zeros. This gives
    ''' SmoothingStresses zeroed slots to sum element contributions into. Nnodes = 0 leaves all of
    ''' them empty.
    ''' </summary>
    Public Sub clearStress(ByRef Nnodes As Integer)

        sxx.Clear()
        syy.Clear()
        szz.Clear()
        txy.Clear()
        tyz.Clear()
        txz.Clear()
        Psteadystate.Clear()
        Head.Clear()
        Pexcess.Clear()
        qabs.Clear()
        qx.Clear()
        qy.Clear()
        failureRatio.Clear()
        lodeAngle.Clear()

        ' Adding one entry per node keeps every list the same length, so indexing by node position
        ' in SmoothingStresses stays in range.
        For i As Integer = 1 To Nnodes
            sxx.Add(0.0)
            syy.Add(0.0)
            szz.Add(0.0)
            txy.Add(0.0)
            tyz.Add(0.0)
            txz.Add(0.0)
            Psteadystate.Add(0.0)
            Head.Add(0.0)
            failureRatio.Add(0.0)
            lodeAngle.Add(0.0)
            Pexcess.Add(0.0)
            qabs.Add(0.0)
            qx.Add(0.0)
            qy.Add(0.0)
        Next

    End Sub
    ''' <summary>
    ''' The linear tetrahedra of the 3D soil-pile model (one stress point each, node ids from 1 in list
    ''' order): each element's stresses go to its four corners, averaged over the elements sharing a node.
    ''' </summary>
    Public Sub SmoothingStresses(ByRef soilnodes As List(Of FEnode3D), ByRef soilElements As List(Of FElinearTetrahedral3D))
        ' Zeroing first means each call starts fresh, so results from a previous call are not
        ' added again.
        clearStress(soilnodes.Count)
        ' Nneighbours has one counter per node. The array is passed to each element, which can
        ' raise the count for its corners, and the final division uses those counts.
        Dim Nneighbours(soilnodes.Count - 1) As Integer
        For Each e In soilElements
            e.UpdateStresses(Me, Nneighbours)
        Next
        For i As Integer = 0 To soilnodes.Count - 1
            ' A node with one element already holds that element's value, so it needs no division.
            ' A node with zero elements keeps its zero. For example, sums of 3, 6 and 9 from three
            ' elements become 18 / 3 = 6.
            If Nneighbours(i) > 1 Then
                sxx(i) /= Nneighbours(i) : syy(i) /= Nneighbours(i) : szz(i) /= Nneighbours(i)
                txy(i) /= Nneighbours(i) : tyz(i) /= Nneighbours(i) : txz(i) /= Nneighbours(i)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Stage-aware overload for quadratic tetrahedra. It does not call clearStress, so the result
    ''' lists must already hold at least one entry per node before the call. Only elements active in
    ''' stage stg contribute.
    ''' </summary>
    Public Sub SmoothingStresses(ByRef soilnodes As List(Of FEnode3D), ByRef soilElements As List(Of FEquadTetrahedral3D), ByRef stg As Integer, ByRef updateSteadyWater As Boolean)

        'Nneighbours
        Dim Nneighbours(soilnodes.Count - 1) As Integer

        ' Inactive elements are skipped, so they add nothing to any node sum or neighbour count.
        For i As Integer = 1 To soilElements.Count - 1
            If soilElements(i).Active(stg) = True Then
                soilElements(i).UpdateStresses(Me, Nneighbours, updateSteadyWater)
            Else
            End If
        Next

        For i As Integer = 1 To soilnodes.Count - 1
            ' Division is limited to nodes active in the stage with more than one contributing
            ' element. Other nodes keep their summed or single-element values.
            If soilnodes(i).Active(stg) = True And Nneighbours(i) > 1 Then

                sxx(i) /= Nneighbours(i)
                syy(i) /= Nneighbours(i)
                szz(i) /= Nneighbours(i)

                txy(i) /= Nneighbours(i)
                txz(i) /= Nneighbours(i)
                tyz(i) /= Nneighbours(i)


                ' Steady-state pressure and head are averaged only when updateSteadyWater is set.
                ' This matches the flag passed to UpdateStresses above, so values not updated in
                ' this pass are not divided again.
                If updateSteadyWater = True Then
                    Psteadystate(i) /= Nneighbours(i)
                    Head(i) /= Nneighbours(i)
                Else

                End If

                ' Excess pressure, failure ratio and Lode angle are averaged on every qualifying
                ' node. The qabs, qx and qy lists are left as accumulated.
                Pexcess(i) /= Nneighbours(i)
                failureRatio(i) /= Nneighbours(i)
                lodeAngle(i) /= Nneighbours(i)

            Else
                'do not smooth nodes with only one element
            End If

        Next




    End Sub

    ''' <summary>
    ''' Returns a display label, a String typed as Object, for a result index. The label is built
    ''' from the result's symbol and the model's unit text in brackets. The indices are meant to
    ''' line up with those of getminValue and getmaxValue.
    ''' </summary>
    Friend Function getDesctiption(ByRef resultIndex As Integer, ByRef model As CountryLookup.ProjectModel) As Object


        ' Indices 0 to 5 are the stress components with the Solvent unit, 6 to 8 are displacements
        ' with the length unit, and 9 to 14 are fluid results. Index 17 and any other unlisted
        ' index fall through to the last cases.
        Select Case resultIndex
            Case 0 : Return ChrW(963) + ChrW(8339) + ChrW(8339) + " [" & model.GeneralInfo.Solvent & "]"
            Case 1 : Return ChrW(963) + ChrW(8340) + ChrW(8340) + " [" & model.GeneralInfo.Solvent & "]"
            Case 2 : Return ChrW(963) + ChrW(8341) + ChrW(8341) + " [" & model.GeneralInfo.Solvent & "]"

            Case 3 : Return ChrW(964) + ChrW(8339) + ChrW(8340) + " [" & model.GeneralInfo.Solvent & "]"
            Case 4 : Return ChrW(964) + ChrW(8339) + ChrW(8341) + " [" & model.GeneralInfo.Solvent & "]"
            Case 5 : Return ChrW(964) + ChrW(8340) + ChrW(8341) + " [" & model.GeneralInfo.Solvent & "]"

            Case 6 : Return "Dx" + " [" & model.GeneralInfo.LengthUnit & "]"
            Case 7 : Return "Dz" + " [" & model.GeneralInfo.LengthUnit & "]"
            Case 8 : Return "Dy" + " [" & model.GeneralInfo.LengthUnit & "]"

            Case 9 : Return "Steady p Water pressure [" & model.GeneralInfo.Solvent & "]" 'Fluid pressure 
            Case 10 : Return "Pexcess Fluid pressure" + " [" & model.GeneralInfo.Solvent & "]"
            Case 11 : Return "qtotabs" + " [" & model.GeneralInfo.pressureUnitchar & "]" 'Darcys velocity 

            Case 12 : Return "qx" + " [" & model.GeneralInfo.pressureUnitchar & "]" 'Darcys velocity 
            Case 13 : Return "qy" + " [" & model.GeneralInfo.pressureUnitchar & "]" 'Darcys velocity 
            Case 14 : Return "Head" + " [" & model.GeneralInfo.pressureUnitchar & "]"

            Case 15 : Return "(Dx^2 + Dy^2)^0.5" + " [" & model.GeneralInfo.LengthUnit & "]"
            Case 16 : Return "Failure ratio"
            Case 17 : Return "Lode angle"

            Case Else : Return ""
        End Select


    End Function


    ''' <summary>
    ''' Returns the stored minimum for a result index, using the same numbering as getDesctiption.
    ''' The value is whatever the last getDuMinMax or getStressMinMax call left, so call those
    ''' first.
    ''' </summary>
    Public Function getminValue(ByRef soilFEMresults As Integer)

        Select Case soilFEMresults
            Case 0 : Return sxxmin
            Case 1 : Return syymin
            Case 2 : Return szzmin

            Case 3 : Return txymin
            Case 4 : Return txzmin
            Case 5 : Return tyzmin

            Case 6 : Return Dxmin
            Case 7 : Return Dymin
            Case 8 : Return Dzmin

            Case 9 : Return PsteadyMin
            Case 10 : Return PexcessMin
            Case 11 : Return qabsMin

            Case 12 : Return qxMin
            Case 13 : Return qyMin
            Case 14 : Return HeadMin

            Case 15 : Return UnormMin
            Case 16 : Return FailureRatioMin
            Case 17 : Return lodeAngleMin

            ' An unknown index yields 1, not an error, so callers get a finite placeholder range.
            Case Else : Return 1
        End Select
    End Function

    ''' <summary>
    ''' Returns the stored maximum for a result index, mirroring getminValue case for case. An
    ''' unknown index likewise yields 1.
    ''' </summary>
    Public Function getmaxValue(ByRef soilFEMresults As Integer)

        Select Case soilFEMresults
            Case 0 : Return sxxmax
            Case 1 : Return syymax
            Case 2 : Return szzmax

            Case 3 : Return txymax
            Case 4 : Return txzmax
            Case 5 : Return tyzmax

            Case 6 : Return Dxmax
            Case 7 : Return Dymax
            Case 8 : Return Dzmax

            Case 9 : Return PsteadyMax
            Case 10 : Return PexcessMax
            Case 11 : Return qabsMax

            Case 12 : Return qxMax
            Case 13 : Return qyMax
            Case 14 : Return HeadMax

            Case 15 : Return UnormMax
            Case 16 : Return FailureRatioMax
            Case 17 : Return lodeAngleMax

            Case Else : Return 1
        End Select
    End Function


End Class
