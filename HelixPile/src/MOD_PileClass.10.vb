' Builds 3D render data for a hollow square pile segment, either undeformed or displaced by
' analysis results. It also holds a 2D path helper and a load reset routine. Both segment builders
' ask DrawSection3Dhsquare for one cross-section at a time and copy its vertex, color and index
' lists into flat arrays in order. As a result, each section's indices refer to vertices appended
' before or with it. The first section is requested with offset 0 and no side faces, and each
' later one gets the running vertex offset and side faces joining it to the section before.
' ResetLoad rebuilds the pile's load set as a single live load.
Imports System.Drawing.Imaging
Imports System.Text.Json.Serialization
Imports System.Windows.Forms
Imports DeepEx
Imports DeepEx.Utilities
Imports MOD_Viscosity
Imports OfficeOpenXml

Partial Module MOD_PileClass


    Partial Public Class Pile


        ''' <summary>
        ''' Draws the undeformed segment between Li and Lf below the head point (xc, yc, zc) as two
        ''' sections, at zc - Li and zc - Lf. Each section is turned about the head point to follow
        ''' the pile's inclination and, when inclined, its plan direction.
        ''' </summary>
        Function FunDrawRec(ByVal B, ByVal th, ByVal color, ByVal xc, ByVal yc, ByVal zc, ByVal Li, ByVal Lf, ByVal wireoffset)
            Dim Myobj As New GraphicsObjectint
            Dim Npar As Integer = 2
            Dim Ntot As Integer = 36
            Dim NtotIndices As Integer = 16
            Dim NtotSideIndices As Integer = 32
            Dim NtotWireIndices As Integer = 16
            Dim NtotWireSideIndices As Integer = 8
            ' Each section contributes 36 floats. The face index array holds 16 per section plus
            ' 32 per joined pair, so with Npar = 2 InD has 64 entries and INDW has 2*16 + 8 = 40.
            Dim V(Npar * Ntot - 1) As Single
            Dim V2(Npar * Ntot - 1) As Single
            Dim C(Npar * Ntot - 1) As Single
            Dim InD(Npar * NtotIndices + (Npar - 1) * NtotSideIndices - 1) As Integer
            Dim CW(Npar * Ntot - 1) As Single
            Dim INDW(Npar * NtotWireIndices + (Npar - 1) * NtotWireSideIndices - 1) As Integer

            Dim ic As Integer
            Dim jc As Integer

            Dim Count As Integer = 0
            Dim count3 As Integer = 0
            Dim indcount As Integer = 0
            Dim indcountW As Integer = 0


            Dim X_val As Double = xc
            Dim Y_val As Double = yc
            ' The section starts straight below the head point, and the rotations below swing it
            ' about that point, so Li and Lf stay measured along the pile axis.
            Dim Z_val As Double = zc - Li


            ' An Angle of 90 means vertical and skips the turn. For Angle = 75 the angle passed is
            ' -((75 - 90) / 360) * 2π, about +0.262 rad, which is 15 degrees.
            If MyPile.Angle <> 90 Then
                rotatePoint(X_val, Y_val, Z_val, xc, yc, zc, 0, -((MyPile.Angle - 90) / 360) * 2 * Math.PI, 0)
            End If
            ' Plan direction only matters for an inclined pile. AnglePlan = 90 passes π/2 as the
            ' third rotation.
            If MyPile.AnglePlan <> 0 And MyPile.Angle <> 90 Then
                rotatePoint(X_val, Y_val, Z_val, xc, yc, zc, 0, 0, (MyPile.AnglePlan) / 360 * 2 * Math.PI)
            End If

            ' The first section gets vertex offset 0 and False, so no side faces are generated for
            ' it.
            Dim Mysect As SectionGraphicsStorage = DrawSection3Dhsquare(B, th, X_val, Y_val, Z_val, 0, False, 0, 0, 0, wireoffset, 0)
            Myobj.renderingStyle = Mysect.renderingstyle

            ' Section and wire vertices share one counter, so V and V2 stay index-aligned. The
            ' first section fills entries 0 to 35.
            For jc = 0 To Mysect.Sectionvertices.Count - 1
                V(Count) = Mysect.Sectionvertices(jc)
                V2(Count) = Mysect.Wirevertices(jc)
                Count += 1
                C(count3) = Mysect.Sectioncolors(jc)
                count3 += 1
            Next

            For jc = 0 To Mysect.Sectionindices.Count - 1
                InD(indcount) = Mysect.Sectionindices(jc)
                indcount += 1
            Next
            ' The first section's wire outline closes the start end of the wireframe.
            For jc = 0 To Mysect.Wireindices.Count - 1
                INDW(indcountW) = Mysect.Wireindices(jc)
                indcountW += 1
            Next

            For ic = 1 To Npar - 1

                X_val = xc
                Y_val = yc
                Z_val = zc - Lf

                If MyPile.Angle <> 90 Then
                    rotatePoint(X_val, Y_val, Z_val, xc, yc, zc, 0, -((MyPile.Angle - 90) / 360) * 2 * Math.PI, 0)
                End If

                If MyPile.AnglePlan <> 0 And MyPile.Angle <> 90 Then
                    rotatePoint(X_val, Y_val, Z_val, xc, yc, zc, 0, 0, (MyPile.AnglePlan) / 360 * 2 * Math.PI)
                End If

                ' Ntot / 3 + Ntot / 3 * (ic - 1) is the count of vertices (3 floats each) already
                ' stored: 12 for ic = 1 and 24 for ic = 2. This offset makes the new section's
                ' indices and side faces point past the previous section's vertices.
                Mysect = DrawSection3Dhsquare(B, th, X_val, Y_val, Z_val, Ntot / 3 + Ntot / 3 * (ic - 1), True, 0, 0, 0, wireoffset, 0)
                For jc = 0 To Mysect.Sectionvertices.Count - 1
                    V(Count) = Mysect.Sectionvertices(jc)
                    V2(Count) = Mysect.Wirevertices(jc)
                    Count += 1
                    C(count3) = Mysect.Sectioncolors(jc)
                    count3 += 1
                Next

                For jc = 0 To Mysect.Sectionindices.Count - 1
                    InD(indcount) = Mysect.Sectionindices(jc)
                    indcount += 1
                Next
                For jc = 0 To Mysect.SideIndices.Count - 1
                    InD(indcount) = Mysect.SideIndices(jc)
                    indcount += 1
                Next
                ' Only the last section's outline is added, giving outlines at both ends. Sections
                ' in between add only their longitudinal wire edges.
                If ic = Npar - 1 Then
                    For jc = 0 To Mysect.wireindices.Count - 1
                        INDW(indcountW) = Mysect.wireindices(jc)
                        indcountW += 1
                    Next
                End If

                For jc = 0 To Mysect.WireSideIndices.Count - 1
                    INDW(indcountW) = Mysect.WireSideIndices(jc)
                    indcountW += 1
                Next
            Next
            With Myobj
                .vertices = V
                .wirevertices = V2
                .colors = C
                .indices = InD
                .wirecolors = CW
                .Wireindices = INDW
            End With
            Return Myobj
        End Function


        ''' <summary>
        ''' Draws the segment as deformed in stage istg. Every stress point whose straight-line
        ''' distance from (xc, yc, zc) lies within [Li, Lf] becomes one section, placed at its point
        ''' plus scale times its displacement and turned by scale times its rotations.
        ''' </summary>
        Function FunDrawRecDeformed(ByVal istg, ByVal scale, ByVal B, ByVal th, ByVal color, ByVal xc, ByVal yc, ByVal zc, ByVal Li, ByVal Lf, ByVal wireoffset)
            Dim Listaind As New List(Of Integer)
            Dim count2 As Integer
            For count2 = 0 To MyRes.StressPoints(istg).X3D.Count - 1
                Dim DL = Math.Sqrt((MyRes.StressPoints(istg).X3D(count2) - xc) ^ 2 + (MyRes.StressPoints(istg).Y3D(count2) - yc) ^ 2 + (MyRes.StressPoints(istg).Z3D(count2) - zc) ^ 2)
                ' Distances and bounds are rounded to 7 decimals so points lying exactly on Li or
                ' Lf are kept despite floating-point noise. Points keep the list's own order,
                ' which sets the order in which sections are joined.
                If Math.Round(DL, 7) >= Math.Round(Li, 7) And Math.Round(DL, 7) <= Math.Round(Lf, 7) Then
                    Listaind.Add(count2)
                End If
            Next


            Dim Myobj As New GraphicsObjectint
            ' The section count equals the number of points in range. At least one is needed,
            ' because the first section is read from Listaind(0).
            Dim Npar As Integer = Listaind.Count
            Dim Ntot As Integer = 36
            Dim NtotIndices As Integer = 16
            Dim NtotSideIndices As Integer = 32
            Dim NtotWireIndices As Integer = 16
            Dim NtotWireSideIndices As Integer = 8
            Dim V(Npar * Ntot - 1) As Single
            Dim V2(Npar * Ntot - 1) As Single
            Dim C(Npar * Ntot - 1) As Single
            Dim InD(Npar * NtotIndices + (Npar - 1) * NtotSideIndices - 1) As Integer
            Dim CW(Npar * Ntot - 1) As Single
            Dim INDW(Npar * NtotWireIndices + (Npar - 1) * NtotWireSideIndices - 1) As Integer

            Dim ic As Integer
            Dim jc As Integer

            Dim Count As Integer = 0
            Dim count3 As Integer = 0
            Dim indcount As Integer = 0
            Dim indcountw As Integer = 0


            Dim x1 As Double
            Dim yv As Double
            Dim z As Double

            x1 = MyRes.StressPoints(istg).PYpileRES3D(Listaind(0)).dx
            yv = MyRes.StressPoints(istg).PYpileRES3D(Listaind(0)).dy
            z = MyRes.StressPoints(istg).PYpileRES3D(Listaind(0)).dz


            ' Displacements are turned about the origin, so only their direction changes. The
            ' inclination angle here has the opposite sign to the one FunDrawRec uses for
            ' positions, and no plan rotation is applied.
            If Angle() <> 90 Then
                rotatePoint(x1, yv, z, 0, 0, 0, 0, (((MyPile.Angle - 90) / 360) * 2 * Math.PI), 0)

            End If

            ' Example: a point at X3D = 1.0 with dx = 0.002 and scale = 100 is drawn at 1.2, so
            ' scale exaggerates displacement for display.
            Dim X_val As Double = MyRes.StressPoints(istg).X3D(Listaind(0)) + scale * x1
            Dim Y_val As Double = MyRes.StressPoints(istg).Y3D(Listaind(0)) + scale * yv
            Dim Z_val As Double = MyRes.StressPoints(istg).Z3D(Listaind(0)) + scale * z

            ' Rotations are magnified by the same scale, so the section tilt matches the
            ' exaggerated displacement.
            Dim XRot As Double = scale * MyRes.StressPoints(istg).PYpileRES3D(Listaind(0)).rx
            Dim YRot As Double = scale * MyRes.StressPoints(istg).PYpileRES3D(Listaind(0)).ry
            Dim ZRot As Double = scale * MyRes.StressPoints(istg).PYpileRES3D(Listaind(0)).rz

            Dim Mysect As SectionGraphicsStorage = DrawSection3Dhsquare(B, th, X_val, Y_val, Z_val, 0, False, XRot, YRot, ZRot, wireoffset, 0)
            Myobj.renderingStyle = Mysect.renderingstyle

            For jc = 0 To Mysect.Sectionvertices.Count - 1
                V(Count) = Mysect.Sectionvertices(jc)
                V2(Count) = Mysect.Wirevertices(jc)
                Count += 1
                C(count3) = (Mysect.Sectioncolors(jc))
                count3 += 1
            Next

            For jc = 0 To Mysect.Sectionindices.Count - 1
                InD(indcount) = Mysect.Sectionindices(jc)
                indcount += 1
            Next
            For jc = 0 To Mysect.Wireindices.Count - 1
                INDW(indcountw) = Mysect.Wireindices(jc)
                indcountw += 1
            Next

            For ic = 1 To Npar - 1

                x1 = MyRes.StressPoints(istg).PYpileRES3D(Listaind(ic)).dx
                yv = MyRes.StressPoints(istg).PYpileRES3D(Listaind(ic)).dy
                z = MyRes.StressPoints(istg).PYpileRES3D(Listaind(ic)).dz

                If Angle() <> 90 Then
                    rotatePoint(x1, yv, z, 0, 0, 0, 0, (((MyPile.Angle - 90) / 360) * 2 * Math.PI), 0)

                End If

                X_val = MyRes.StressPoints(istg).X3D(Listaind(ic)) + scale * x1
                Y_val = MyRes.StressPoints(istg).Y3D(Listaind(ic)) + scale * yv
                Z_val = MyRes.StressPoints(istg).Z3D(Listaind(ic)) + scale * z

                XRot = scale * MyRes.StressPoints(istg).PYpileRES3D(Listaind(ic)).rx
                YRot = scale * MyRes.StressPoints(istg).PYpileRES3D(Listaind(ic)).ry
                ZRot = scale * MyRes.StressPoints(istg).PYpileRES3D(Listaind(ic)).rz

                ' Same vertex offset rule as in FunDrawRec: 12 vertices for each earlier section.
                Mysect = DrawSection3Dhsquare(B, th, X_val, Y_val, Z_val, Ntot / 3 + Ntot / 3 * (ic - 1), True, XRot, YRot, ZRot, wireoffset, 0)
                For jc = 0 To Mysect.Sectionvertices.Count - 1
                    V(Count) = Mysect.Sectionvertices(jc)
                    V2(Count) = Mysect.Wirevertices(jc)
                    Count += 1
                    C(count3) = (Mysect.Sectioncolors(jc))
                    count3 += 1
                Next

                For jc = 0 To Mysect.Sectionindices.Count - 1
                    InD(indcount) = Mysect.Sectionindices(jc)
                    indcount += 1
                Next
                For jc = 0 To Mysect.SideIndices.Count - 1
                    InD(indcount) = Mysect.SideIndices(jc)
                    indcount += 1
                Next
                If ic = Npar - 1 Then
                    For jc = 0 To Mysect.Wireindices.Count - 1
                        INDW(indcountw) = Mysect.Wireindices(jc)
                        indcountw += 1
                    Next
                End If
                For jc = 0 To Mysect.WireSideIndices.Count - 1
                    INDW(indcountw) = Mysect.WireSideIndices(jc)
                    indcountw += 1
                Next
            Next
            With Myobj
                .vertices = V
                .wirevertices = V2
                .colors = C
                .indices = InD
                .wirecolors = CW
                .Wireindices = INDW
            End With
            Return Myobj
        End Function

        ''' <summary>
        ''' Converts slab points to pixel coordinates and returns them as one open polyline, with
        ''' each point joined to the next.
        ''' </summary>
        Shared Function GenerateGraphicsPathFromNode3D(ByRef v As List(Of SlabReinforcement.SlabPoint), ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings) As System.Drawing.Drawing2D.GraphicsPath
            Dim P As New System.Drawing.Drawing2D.GraphicsPath
            Dim Points(v.Count - 1) As Point
            Dim count As Integer
            For count = 0 To v.Count - 1
                Points(count).X = CInt(Xo + (v(count).X - MyG.Xmin) * MyG.XScale)
                ' Y is measured down from Ymax because screen Y grows downward. Example: Xo = 10,
                ' Xmin = 0, XScale = 2, x = 5 gives 20, and Yo = 10, Ymax = 8, YScale = 2, y = 3
                ' gives 20. CInt rounds halves to the even integer.
                Points(count).Y = CInt(Yo + (MyG.Ymax - v(count).Y) * MyG.YScale)
            Next
            P.AddLines(Points)
            Return P
        End Function
        ''' <summary>
        ''' Discards all existing loads and builds one live load over nST stages. Fmax and FmaxX act
        ''' in stage 0, and a nonzero FmaxTension adds a pulling case in stage 1.
        ''' </summary>
        Public Sub ResetLoad(ByRef nST As Integer, ByRef Fmax As Double, ByRef FmaxX As Double, ByRef FmaxTension As Double)
            MyLoads.MyLoads = New List(Of BasicLoad)
            MyLoads.MyLoads.Add(New BasicLoad)
            MyLoads.MyLoads(0) = New BasicLoad
            MyLoads.MyLoads(0).ResetStages(nST)

            ' Result storage is resized to the same stage count so it matches the new load.
            MyLoads.ResizeResults(nST)
            MyLoads.MyLoads(0).IsSameAllStages = True
            MyLoads.MyLoads(0).Type = 1
            MyLoads.MyLoads(0).VAL(0).FZ = Fmax

            MyLoads.Name = "General"
            MyLoads.MyLoads(0).Name = "Live load"
            MyLoads.X = 0
            ' The load is placed at X = 0 and at the pile's own Z.
            MyLoads.Z = Z()
            MyLoads.MyLoads(0).VAL(0).FX = FmaxX
            If FmaxTension <> 0 Then

                ' Abs then negation makes the stage 1 vertical force negative whatever sign
                ' FmaxTension has, so 50 and -50 both give -50. This step needs VAL to have at
                ' least two entries.
                MyLoads.MyLoads(0).VAL(1).FZ = -Math.Abs(FmaxTension)
                MyLoads.MyLoads(0).VAL(1).FX = FmaxX

            End If

            ' Runs to nST inclusive, so it marks nST + 1 entries and relies on ResetStages(nST)
            ' having sized VAL to at least that.
            For count As Integer = 0 To nST
                MyLoads.MyLoads(0).VAL(count).IsActive = True
            Next

        End Sub

    End Class

End Module
