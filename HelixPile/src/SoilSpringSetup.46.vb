' Adds strip-load increments to the at-rest arrays of a wall solver for stage s, sets spring
' pressures from stored stresses, and measures the slope of a stage surface.
' Elastic_VerticalStresses walks in strips along the left surface and then the right surface, asks
' EQVS_Stress for a value at each strip from the boring layers and soil unit weights, and spreads
' it to every node. The per-node sums are added into pt.AtRestT and pt.AtRestU.
' Set_WallStresses_AtRest multiplies AtRestV and ResultsRa by each spring's Ko, so it uses
' whatever those arrays hold when it is called. The two SingleStageSurfaceAlpha overloads return
' the chord angle of a surface, optionally cut at a given x, and report whether the points lie on
' that chord.
Partial Module SoilSpringSetup
    ''' <summary>
    ''' Works on every node from 0 to NodeCount. The left surface feeds pt.AtRestT and the right
    ''' surface feeds pt.AtRestU. Each surface is cut into strips of width eld, and each strip's
    ''' load is spread to each node with a closed-form expression in the node's vertical distance to
    ''' the surface and the strip position.
    ''' </summary>
    Public Sub Elastic_VerticalStresses(ByVal s As Integer,
                                   ByRef pt As WallAnalysis.WallSolver,
                                   ByVal Pw As BoringHelpers.Boring,
                                   ByRef newSoilLayer As StageListHelpers.StageSettings,
                                   ByRef nogluingPolygon As FlowBoundaryHelpers.FlowSettings,
                                   ByRef ns As Integer,
                                   ByRef grounds As List(Of EarthPressure.SoilLayer2),
                                   ByRef nw As ProjectInfoHelper.ProjectInfo2,
                                   ByRef d1ggl As WallAnalysis.RetainingWall, ByRef LanguageLib As CountryLookup.ProjectModel)

        Dim i As Integer
        Dim eld As Double
        Dim sigmavb As Double
        Dim dsigmav As Double
        Dim xsl As Double
        Dim dsigmahb As Double
        Dim dta As Double
        Dim dtxy As Double
        Dim ta As Double
        Dim sigmav1 As Double
        Dim phi As Double = BinaryResources.GetDouble(1)

        Dim n As Integer
        Dim delsigma1(), delsigma2() As Double
        Dim m As Integer
        n = pt.NodeCount()
        ' Both accumulators have n+1 slots, so the last node, index n, is included; both are
        ' preset to the same resource value before any strip is added.
        ReDim delsigma1(n), delsigma2(n)
        Dim pp = n
        For i = 0 To pp
            delsigma1(i) = BinaryResources.GetDouble(8)
            delsigma2(i) = BinaryResources.GetDouble(8)
        Next i
        'Đọc lớp đất dưới cùng
        m = newSoilLayer.LeftSurface.GetUpperBound(0)
        Dim sol = newSoilLayer.LeftSurface(m)
        ' Strip width is the average node spacing. With EL(0)=12, EL(NodeCount)=2 and NodeCount=20
        ' it is 0.5.
        eld = (pt.RES.EL(0) - pt.RES.EL(pt.NodeCount())) / pt.NodeCount()
        ' dta holds the previous strip's EQVS_Stress value, so the first strip pairs its value
        ' with this starting resource value.
        dta = BinaryResources.GetDouble(8)
        ' Walks from the last left-surface point back toward the first; with a positive eld the
        ' body runs only if the last point's X is not below the first's.
        For xsl = newSoilLayer.LeftSurface(m).X To newSoilLayer.LeftSurface(0).X Step -eld
            dtxy = EQVS_Stress(xsl, s, newSoilLayer, Pw, True, d1ggl, ns, grounds, nw, LanguageLib)
            ' Strip load: the previous and current EQVS_Stress values are added, multiplied by the
            ' strip width and divided by a resource value.
            ta = (dta + dtxy) * eld / BinaryResources.GetDouble(11)

            ' Position at which the surface height is read, measured from the wall's x back to xsl
            ' and shifted by part of a strip width.
            sigmavb = pt.RES.x - xsl + eld / BinaryResources.GetDouble(11)
            For i = 0 To n
                ' Math.Abs keeps the node-to-surface distance non-negative whether the node lies
                ' above or below the surface there.
                dsigmav = Math.Abs(pt.RES.EL(i) - SurfaceCalculations.Y_Surface(s, sigmavb, newSoilLayer, d1ggl, LanguageLib, False))
                sigmav1 = dsigmav ^ BinaryResources.GetDouble(11) + xsl ^ BinaryResources.GetDouble(11)
                ' The spreading expression is used only when the distance term exceeds the
                ' resource threshold and the strip load differs from the resource value; otherwise
                ' the node's increment is that resource value.
                If sigmav1 > BinaryResources.GetDouble(8) And ta <> BinaryResources.GetDouble(8) Then
                    dsigmahb = ta * dsigmav / (BinaryResources.GetDouble(397) * (BinaryResources.GetDouble(9) - phi) * sigmav1) * ((BinaryResources.GetDouble(43) - BinaryResources.GetDouble(11) * phi) / BinaryResources.GetDouble(11) - sigmavb ^ BinaryResources.GetDouble(11) / sigmav1)
                Else
                    dsigmahb = BinaryResources.GetDouble(8)
                End If
                ' Nodes at or above the last left-surface point's Y do not take the spread value.
                If pt.RES.EL(i) >= newSoilLayer.LeftSurface(m).Y Then dsigmahb = BinaryResources.GetDouble(8)


                ' Increments from all strips are summed per node first, so the solver is touched
                ' only once per node after the whole surface is walked.
                delsigma1(i) += dsigmahb
            Next i
            ' Carries this strip's value forward as the previous value for the next strip's load.
            dta = dtxy
        Next xsl

        ' AtRestT is added to rather than overwritten, so a second call for the same stage adds
        ' the increments again.
        For i = 0 To n
            pt.AtRestT(i, s) += delsigma1(i)
        Next i

        'Đọc lớp đất trên cùng
        m = newSoilLayer.RightSurface.GetUpperBound(0)
        sol = newSoilLayer.RightSurface(0)
        eld = (pt.RES.EL(0) - pt.RES.EL(pt.NodeCount())) / pt.NodeCount()
        dtxy = BinaryResources.GetDouble(8)
        dta = BinaryResources.GetDouble(8)
        ' Walks forward from the first right-surface point; it runs only when the last point's X
        ' is not below the first's.
        For xsl = newSoilLayer.RightSurface(0).X To newSoilLayer.RightSurface(m).X Step eld
            dtxy = EQVS_Stress(xsl, s, newSoilLayer, Pw, False, d1ggl, ns, grounds, nw, LanguageLib)
            ta = (dta + dtxy) * eld / BinaryResources.GetDouble(11)

            ' On the right side the offset is measured from the first right-surface point instead
            ' of the wall's x.
            sigmavb = xsl - newSoilLayer.RightSurface(0).X + eld / BinaryResources.GetDouble(11)
            For i = 0 To n
                dsigmav = Math.Abs(pt.RES.EL(i) - SurfaceCalculations.Y_Surface(s, sigmavb, newSoilLayer, d1ggl, LanguageLib, False))
                sigmav1 = dsigmav ^ BinaryResources.GetDouble(11) + xsl ^ BinaryResources.GetDouble(11)
                If sigmav1 > BinaryResources.GetDouble(8) And ta <> BinaryResources.GetDouble(8) Then
                    dsigmahb = ta * dsigmav / (BinaryResources.GetDouble(397) * (BinaryResources.GetDouble(9) - phi) * sigmav1) * ((BinaryResources.GetDouble(43) - BinaryResources.GetDouble(11) * phi) / BinaryResources.GetDouble(11) - sigmavb ^ BinaryResources.GetDouble(11) / sigmav1)
                Else
                    dsigmahb = BinaryResources.GetDouble(8)
                End If
                ' The right-side cutoff uses the first right-surface point's Y instead of the
                ' last.
                If pt.RES.EL(i) >= newSoilLayer.RightSurface(0).Y Then dsigmahb = BinaryResources.GetDouble(8)


                delsigma2(i) += dsigmahb
            Next i
            dta = dtxy
        Next xsl
        ' Right-side totals go into AtRestU, again added to the existing values.
        For i = 0 To n
            pt.AtRestU(i, s) += delsigma2(i)
        Next i

    End Sub
    ''' <summary>
    ''' Tính ứng suất
    ''' </summary>
    ''' <param name="pf"></param>
    ''' <param name="s"></param> 'số thứ tự đoạn thẳng nhỏ 
    ''' <param name="newSoilLayer"></param>
    ''' <param name="Pw"></param>
    ''' <param name="Option1"></param>
    ''' <param name="ns"></param>
    ''' <param name="grounds"></param>
    ''' <returns></returns>
    Function EQVS_Stress(ByVal pf As Double, ByVal s As Integer, ByRef newSoilLayer As StageListHelpers.StageSettings, ByRef Pw As BoringHelpers.Boring, ByVal Option1 As Boolean,
                         ByRef d1ggl As WallAnalysis.RetainingWall, ByVal ns As Integer, ByRef grounds As List(Of EarthPressure.SoilLayer2), ByRef nw As ProjectInfoHelper.ProjectInfo2,
                         ByRef LanguageLib As CountryLookup.ProjectModel) As Double

        ' Returns the soil weight between a reference elevation ytt and the surface height at pf,
        ' using a boring layer's total unit weight from grounds, divided by Yw.
        ' Elastic_VerticalStresses uses it directly as the strip value dtxy.
        Dim yW_at_x As Double
        Dim yLower As Double
        Dim n As Double
        Dim j As Integer
        Dim ytt As Double
        Dim m As Double
        Dim vtt As Integer
        Dim vt3 As Integer
        Dim stressYw As Double

        Dim Yw As Double = BinaryResources.GetDouble(86)    'Trọng lượng đơn vị của nước
        Select Case ns
            Case 1
                Yw = BinaryResources.GetDouble(86)
            Case BinaryResources.GetInt(3)
                Yw = BinaryResources.GetDouble(9)
        End Select
        Yw = BinaryResources.GetDouble(9) / nw.Gap
        '
        n = Pw.Nlayers()
        If Option1 = True Then
            m = newSoilLayer.LeftSurface.GetUpperBound(0)
            ' Left pass: ytt is the last left-surface point's Y, the same point whose Y sets the
            ' node cutoff in Elastic_VerticalStresses.
            ytt = newSoilLayer.LeftSurface(m).Y
            ' Surface height at pf, read through the same Y_Surface call used for the node
            ' distances.
            yW_at_x = SurfaceCalculations.Y_Surface(s, pf, newSoilLayer, d1ggl, LanguageLib, False)
        End If
        If Option1 = False Then
            m = BinaryResources.GetDouble(8)
            ' Right pass: ytt comes from the right-surface point at the index held in m.
            ytt = newSoilLayer.RightSurface(m).Y
            yW_at_x = SurfaceCalculations.Y_Surface(s, pf, newSoilLayer, d1ggl, LanguageLib, False)
        End If
        ' The layer search runs only when the boring has more layers than the resource threshold;
        ' otherwise both indexes are 1.
        If n > BinaryResources.GetDouble(9) Then
            vt3 = 1
            vtt = 1
            ' Scans from the bottom layer upward and keeps the first layer whose EL is at or above
            ' ytt. With layers 1 to 3 at EL 10, 6 and 2 and ytt = 7, layers 3 and 2 are rejected
            ' and vt3 = 1, provided the lower bound reaches 1.
            For j = n To BinaryResources.GetInt(3) Step -1
                If ytt <= Pw.Layers(j).EL Then
                    vt3 = j
                    Exit For
                End If
            Next j
            ' Same scan for the surface height at pf; vtt stays 1 if no layer qualifies.
            For j = n To BinaryResources.GetInt(3) Step -1
                If yW_at_x <= Pw.Layers(j).EL Then
                    vtt = j
                    Exit For
                End If
            Next j
        Else
            vtt = 1
            vt3 = 1
        End If
        'thêm ytt để tính ứng suất vùng bị tụt nước
        'vùng nước tác dụng lên tường chắn
        If yW_at_x <= ytt Then
            If vt3 > vtt Then
                yLower = ytt
                For j = vt3 To vtt - 1
                    stressYw = -(yLower - Pw.Layers(j + 1).EL) * grounds(Pw.Layers(j).SoilTypeIndex).UnitWeightTotal
                    yLower = Pw.Layers(j + 1).EL
                Next j
                stressYw -= (yLower - yW_at_x) * grounds(Pw.Layers(j).SoilTypeIndex).UnitWeightTotal
            Else
                ' The elevation difference is taken with layer vt3's unit weight and made negative
                ' because the surface at pf is at or below ytt. With ytt = 7, yW_at_x = 5 and a
                ' unit weight of 18, this gives -36 before the division.
                stressYw = -(ytt - yW_at_x) * grounds(Pw.Layers(vt3).SoilTypeIndex).UnitWeightTotal
            End If
        Else
            If vt3 > vtt Then
                yLower = yW_at_x
                For j = vt3 To vtt - 1
                    stressYw = (yLower - Pw.Layers(j + 1).EL) * grounds(Pw.Layers(j).SoilTypeIndex).UnitWeightTotal
                    yLower = Pw.Layers(j + 1).EL
                Next j
                stressYw += (yLower - ytt) * grounds(Pw.Layers(j).SoilTypeIndex).UnitWeightTotal
            Else
                ' Mirror case, with the surface at pf above ytt, giving a positive value.
                stressYw = (yW_at_x - ytt) * grounds(Pw.Layers(vt3).SoilTypeIndex).UnitWeightTotal
            End If
        End If

        Return stressYw / Yw
    End Function
    ''' <summary>
    ''' Thiết lập ứng xuất gốc
    ''' </summary>
    ''' <param name="s"></param>
    ''' <param name="PT"></param>
    ''' <param name="Option1"></param>
    Function Set_WallStresses_AtRest(ByVal s As Integer, ByRef PT As WallAnalysis.WallSolver, ByVal Option1 As Boolean, ByVal Option2 As Boolean) 'Option1=true => nằm ngang ; option2 = true=> thẳng đứng
        ' Both flags are checked on their own, so active springs, passive springs, both or neither
        ' may be set. The p values are overwritten, not accumulated.
        Dim n As Integer
        Dim i As Integer
        If Option1 = True Then
            n = PT.NodeCount()
            For i = 0 To n
                ' The A and B active springs share AtRestV(i, s) but each uses its own Ko, so the
                ' two sides can differ.
                PT.ActiveSpringsA(i).p(s) = PT.AtRestV(i, s) * PT.ActiveSpringsA(i).Ko(s)
                PT.ActiveSpringsB(i).p(s) = PT.AtRestV(i, s) * PT.ActiveSpringsB(i).Ko(s)
            Next
        End If
        '
        If Option2 = True Then
            n = PT.NodeCount()
            For i = 0 To n
                ' Passive springs read ResultsRa instead of AtRestV.
                PT.PassiveSpringsA(i).p(s) = PT.ResultsRa(i, s) * PT.PassiveSpringsA(i).Ko(s)
                PT.PassiveSpringsB(i).p(s) = PT.ResultsRa(i, s) * PT.PassiveSpringsB(i).Ko(s)
            Next
        End If
        '
    End Function
    ''' <summary>
    ''' Thiết lập mặt cắt cho phép trượt từng bậc/tầng cạnh nhau
    ''' </summary>
    ''' <param name="longitudinalAxis">Góc trượt</param>
    ''' <param name="surF">Đối tượng mặt cắt</param>
    ''' <param name="have">Có bề mặt</param>
    ''' <returns></returns>
    Public Function SingleStageSurfaceAlpha(ByRef longitudinalAxis As Double, ByRef surF As StageListHelpers.StageSettings,
                               ByVal have As Boolean) As Boolean
        ' Returns whether the surface points lie on the chord from the first point to the last,
        ' and writes that chord's angle in radians to longitudinalAxis. For example, left points
        ' (0,5),(2,3),(4,1) give Atan(4/4) ≈ 0.785.
        Dim xb() As Double, yb() As Double
        Dim pt1 As Double, pmax As Double
        Dim pdd As Integer
        Dim bw As Boolean
        pdd = BinaryResources.GetInt(2)
        ' A missing right surface forces the left branch, so have acts only as a preference.
        If surF.RightSurface Is Nothing Then have = True

        Try
            If have = True Then
                pmax = surF.LeftSurface.GetUpperBound(0)
                ' The left slope is first Y minus last Y over the absolute X span, so a surface
                ' that falls away from its first point gives a positive angle.
                longitudinalAxis = Math.Atan((surF.LeftSurface(0).Y - surF.LeftSurface(pmax).Y) / Math.Abs(surF.LeftSurface(pmax).X - surF.LeftSurface(0).X))
                ReDim xb(pmax), yb(pmax)
                For pt1 = BinaryResources.GetDouble(8) To pmax Step BinaryResources.GetDouble(9)
                    xb(pt1) = surF.LeftSurface(pt1).X
                    yb(pt1) = surF.LeftSurface(pt1).Y
                Next pt1
                ' The result decides both the return value and whether the computed angle is kept.
                bw = GeometryHelpers.PointsBelongToLine(surF.LeftSurface(0).X, surF.LeftSurface(0).Y,
                                       surF.LeftSurface(pmax).X, surF.LeftSurface(pmax).Y, xb, yb, pdd)

            Else
                pmax = surF.RightSurface.GetUpperBound(0)
                ' The right slope is last Y minus first Y, so a surface that rises away from its
                ' first point gives a positive angle.
                longitudinalAxis = Math.Atan((surF.RightSurface(pmax).Y - surF.RightSurface(0).Y) / Math.Abs(surF.RightSurface(pmax).X - surF.RightSurface(0).X))
                ReDim xb(pmax), yb(pmax)
                For pt1 = BinaryResources.GetDouble(8) To pmax Step BinaryResources.GetDouble(9)
                    xb(pt1) = surF.RightSurface(pt1).X
                    yb(pt1) = surF.RightSurface(pt1).Y
                Next pt1
                bw = GeometryHelpers.PointsBelongToLine(surF.RightSurface(0).X, surF.RightSurface(0).Y,
                                       surF.RightSurface(pmax).X, surF.RightSurface(pmax).Y, xb, yb, pdd)

            End If
        Catch ex As Exception

        End Try
        ' bw starts False and stays False if an exception was swallowed above, so a failure
        ' returns False with the angle reset, just like a surface that is not straight.
        If bw = False Then longitudinalAxis = BinaryResources.GetDouble(8)
        Return bw

    End Function
    ''' <param name="longitudinalAxis">Góc trượt</param>
    ''' <param name="surF">Đối tượng mặt cắt trượt</param>
    ''' <param name="have">Có bề mặt</param>
    ''' <param name="IndexOfxt">Chỉ mục xt</param>
    ''' <returns></returns>
    Public Function SingleStageSurfaceAlpha(ByRef longitudinalAxis As Double, ByRef surF As StageListHelpers.StageSettings,
                               ByVal have As Boolean, ByRef IndexOfxt As Double) As Boolean
        ' Works like the other overload, but first cuts the surface at x = IndexOfxt.
        ' Find_Path_surfaceY_at_x supplies the height nyt there and the segment index nvt.
        Dim xb() As Double, yb() As Double
        Dim pt1 As Integer, pmax As Integer
        Dim pdd As Integer
        Dim bw As Boolean
        Dim nxb() As Double, nyb() As Double
        Dim nvt As Integer
        Dim nyt As Double
        pdd = BinaryResources.GetInt(2)
        If surF.RightSurface Is Nothing Then have = True

        Try
            If have = True Then
                pmax = surF.LeftSurface.GetUpperBound(0)
                ReDim xb(pmax), yb(pmax)
                For pt1 = 0 To pmax
                    xb(pt1) = surF.LeftSurface(pt1).X
                    yb(pt1) = surF.LeftSurface(pt1).Y
                Next
                'Tìm vị trí tương ứng với xt
                Call GeometryHelpers.Find_Path_surfaceY_at_x(xb, yb, IndexOfxt, nyt, nvt)
                ' ReDim Preserve keeps points 0 to nvt, drops the points beyond them and adds one
                ' slot for the cut point. With nvt = 1 the list becomes points 0 and 1 plus
                ' (IndexOfxt, nyt).
                ReDim Preserve xb(nvt + 1), yb(nvt + 1)
                xb(nvt + 1) = IndexOfxt : yb(nvt + 1) = nyt
                pmax = xb.GetUpperBound(0)
                ' On the left the angle runs from the first point to the cut point, not to the
                ' original last point.
                longitudinalAxis = Math.Atan((yb(0) - yb(pmax)) / Math.Abs(xb(pmax) - xb(0)))
                bw = GeometryHelpers.PointsBelongToLine(surF.LeftSurface(0).X, surF.LeftSurface(0).Y,
                                       surF.LeftSurface(pmax).X, surF.LeftSurface(pmax).Y, xb, yb, pdd)
            Else
                pmax = surF.RightSurface.GetUpperBound(0)
                ReDim xb(pmax), yb(pmax)
                For pt1 = 0 To pmax
                    xb(pt1) = surF.RightSurface(pt1).X
                    yb(pt1) = surF.RightSurface(pt1).Y
                Next
                'Tìm vị trí tương ứng với xt
                Call GeometryHelpers.Find_Path_surfaceY_at_x(xb, yb, IndexOfxt, nyt, nvt)
                'xb -> nxb thêm giá trị xt
                Dim nma As Integer = pmax - nvt
                ReDim nxb(nma), nyb(nma)
                pmax = xb.GetUpperBound(0)
                For pt1 = pmax To nvt + 1 Step -1
                    nxb(pt1) = xb(pt1 - 1)
                    nyb(pt1) = yb(pt1 - 1)
                Next pt1
                ' The cut point starts the right-side list, so the angle runs from the cut toward
                ' the end of the right surface.
                nxb(0) = IndexOfxt : nyb(0) = nyt
                longitudinalAxis = Math.Atan((nyb(pmax) - nyb(0)) / Math.Abs(nxb(pmax) - nxb(0)))
                bw = GeometryHelpers.PointsBelongToLine(surF.RightSurface(0).X, surF.RightSurface(0).Y,
                                       surF.RightSurface(pmax).X, surF.RightSurface(pmax).Y, nxb, nyb, pdd)
            End If
        Catch ex As Exception
        End Try

        ' As in the other overload, an exception or a surface that is not straight leaves bw False
        ' and resets the angle.
        If bw = False Then longitudinalAxis = BinaryResources.GetDouble(8)
        Return bw

    End Function


End Module
