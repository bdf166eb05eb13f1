Partial Module WallDesign
    ''' <summary>
    ''' Checks whether the soil between two secant-wall piles can carry load as an arch, storing
    ''' per-stage ratios in Solver.RES and writing each intermediate value to Log when one is given.
    ''' An angle saa comes from the spacing and width, adjusted by SecantWall_MultiplePilesOffset
    ''' when several empty piles are set. A clear distance y follows, then three points whose fitted
    ''' R0 and Zc, together with a second radius, give the inner and outer radii of a curved
    ''' section. Material limits and a bending strength MFoot are computed once. The stage loop
    ''' turns each stage's peak lateral pressure into a straight-span ratio and a curved-arch
    ''' fibre-stress ratio.
    ''' </summary>
    Public Sub SecantPile_Wall_CheckArching(ByRef Wall As Wall, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef Solver As WallAnalysis.WallSolver, ByRef Log As FileUtilities.LogFile, ByRef Model As CountryLookup.ProjectModel, ByRef Stage As Integer)
        Dim z0 As Double, z1 As Double, z2 As Double, z3 As Double, z4 As Double, z5 As Double, Zc As Double, Yc As Double, R0 As Double
        Dim Rmin As Double, R2 As Double
        Dim y As Double
        Dim saa As Double
        Dim msg0 As String = "Check arching (IP-348-4)..."
        msg0 += vbCrLf
        msg0 += "a = arcsin(s/W)... "

        ' Angle saa comes from half the spacing over the width: with S = 2 and Width = 2,
        ' Acos(0.5) gives about 1.047 rad. If S is more than twice Width the argument exceeds 1
        ' and Math.Acos returns NaN, which then spreads into every value built from saa.
        saa = Math.Acos(Wall.S * 0.5 / Wall.Width)

        y = Wall.S
        ' The offset branch needs both the multiple-empty-pile flag and more than one empty pile;
        ' VB's And evaluates both operands.
        If Wall.Secant_MultipleEmptyPiles And Wall.Secant_NemptyPiles > 1 Then
            Dim x As Double
            ' Only the offset handed back through x is used; the spacing the function returns is
            ' dropped. The function leaves x at 0 for empty-pile counts it does not handle, which
            ' sends control to the saa = 0 branch below.
            SecantWall_MultiplePilesOffset(Wall, Wall.S, x)
            msg0 += "Secant wall with empty piles=" & Wall.Secant_NemptyPiles & ". "
            msg0 += "Calculate offset for supporting pile near empty piles: X=" & Math.Round(x, 3) & designSection.ProjectInfo.pan & vbCrLf
            If x > 0 Then
                ' A positive offset narrows the angle: with Width = 2 and x = 0.5, Acos(0.75) is
                ' about 0.723 rad.
                saa = Math.Acos((Wall.Width - x) / Wall.Width)
                msg0 += "New alpha=arcsin(W-x/W) = " & Math.Round((saa * 180 / Math.PI), 2) & " rad." & vbCrLf
            Else
                ' With saa at 0, Sin(saa) is 0, so VFoot and MFoot below are 0, and so is the
                ' reinforced-case end depth z3.
                saa = 0
                msg0 += "New alpha is too small, we suppose 2 <= alpha (the value used for checking of arching)." & vbCrLf
            End If
        Else
            msg0 += "arcsin(s/W) = " & Math.Round(saa * 180 / Math.PI, 2) & " rad." & vbCrLf
        End If

        If Log IsNot Nothing Then Log.WriteMSG(msg0)

        ' Clear distance y starts at S and loses one of three amounts. For an unreinforced single
        ' beam it is the flange width scaled by ProjectInfo.x. For a double channel it is flange
        ' plus ChannelOffset, scaled the same way. When reinforcement is used it is the full
        ' Width. For example, S = 3, bf = 0.5 and x = 1 give y = 2.5.
        If Wall.UseReinforcement = False Then
            If Wall.UseDoubleChannel = False Then
                y -= Wall.Beam.bf * designSection.ProjectInfo.x
                msg0 = "then the clear distance between flanges (A) is... " & vbCrLf & "A = "
                msg0 += Math.Round(Wall.S, 3) & "-" & Math.Round(Wall.Beam.bf, 3) & designSection.ProjectInfo.d & "*" & Math.Round(designSection.ProjectInfo.x, 5) & " = " & Math.Round(y, 3) & designSection.ProjectInfo.pan
            Else
                y -= (Wall.Beam.bf + Wall.ChannelOffset) * designSection.ProjectInfo.x
                msg0 = "then the clear distance between flanges (A) is... " & vbCrLf & "A = "
                msg0 += Math.Round(Wall.S, 3) & "-" & Math.Round(Wall.Beam.bf, 3) & "-2*" & Math.Round(Wall.ChannelOffset, 3) & " " & designSection.ProjectInfo.d & "*" & Math.Round(designSection.ProjectInfo.x, 5) & " = " & Math.Round(y, 3) & designSection.ProjectInfo.pan
            End If
        Else
            msg0 = "the clear distance between flanges (A) is..." & vbCrLf & "A = "
            y -= Wall.Width
            msg0 += Math.Round(Wall.S, 3) & "-" & Math.Round(Wall.Width, 3) & " = " & Math.Round(y, 3) & designSection.ProjectInfo.pan
        End If

        If Log IsNot Nothing Then Log.WriteMSG(msg0)

        ' Three horizontal positions span the clear distance symmetrically about 0: for y = 2.5
        ' they are -1.25, 0 and 1.25. y is also stored in Solver.RES.ClearDistance.
        z0 = -y / 2
        z1 = 0
        z2 = y / 2
        Solver.RES.ClearDistance = y

        If Wall.UseReinforcement = False Then
            ' Unreinforced walls put both end points at depth -D/2 scaled by ProjectInfo.x and the
            ' middle point at half that depth, so D = 2 and x = 1 give -1 at the ends and -0.5 in
            ' the middle.
            z3 = -Wall.Beam.D / 2 * designSection.ProjectInfo.x
            z4 = 0
            z5 = z3
            z4 = z3 / 2
            If Log IsNot Nothing Then Log.WriteMSG("Points to account arc moment...")
            msg0 = "Zc=" & Math.Round(z0, 3) & designSection.ProjectInfo.pan & " " & vbTab & "Yc=" & Math.Round(z3, 3) & designSection.ProjectInfo.pan & vbCrLf
            msg0 += "Z1=" & Math.Round(z0, 3) & designSection.ProjectInfo.pan & " " & vbTab & "Y1=" & Math.Round(z4, 3) & designSection.ProjectInfo.pan & vbCrLf
            msg0 += "Z2=" & Math.Round(z0, 3) & designSection.ProjectInfo.pan & " " & vbTab & "Y2=" & Math.Round(z5, 3) & designSection.ProjectInfo.pan
            If Log IsNot Nothing Then Log.WriteMSG(msg0)
        Else
            ' Reinforced walls take the end depth from the width and angle instead: Width = 2 and
            ' saa = 1.047 give -0.866 times x, with the middle point again at half that depth.
            z3 = -Wall.Width * 0.5 * Math.Sin(saa) * designSection.ProjectInfo.x
            z4 = 0
            z5 = z3
            z4 = z3 / 2
            If Log IsNot Nothing Then Log.WriteMSG("Points to account arc moment...")
            msg0 = "Zc=" & Math.Round(z0, 3) & designSection.ProjectInfo.pan & " " & vbTab & "Yc=" & Math.Round(z3, 3) & designSection.ProjectInfo.pan & vbCrLf
            msg0 += "Z1=" & Math.Round(z0, 3) & designSection.ProjectInfo.pan & " " & vbTab & "Y1=" & Math.Round(z4, 3) & designSection.ProjectInfo.pan & vbCrLf
            msg0 += "Z2=" & Math.Round(z0, 3) & designSection.ProjectInfo.pan & " " & vbTab & "Y2=" & Math.Round(z5, 3) & designSection.ProjectInfo.pan
            If Log IsNot Nothing Then Log.WriteMSG(msg0)
        End If

        ' The points (z0, z3), (z1, z4) and (z2, z5) go to the helper, which fills Zc, Yc and R0
        ' through its last three arguments. Yc is then forced to 0, so the later distance formulas
        ' measure from the point (0, R0).
        GeometryHelpers.Circle_FindRadiusAndCenterFrom3Points(z0, z3, z1, z4, z2, z5, Zc, Yc, R0)
        Yc = 0

        msg0 = "Radius to account compressive arching = R0=" & Math.Round(R0, 3) & designSection.ProjectInfo.pan & "  (Center at:" & Math.Round(Zc, 3) & designSection.ProjectInfo.pan
        If Log IsNot Nothing Then Log.WriteMSG(msg0)

        If Wall.UseReinforcement Then
            ' r0 is the distance from (z0, D/2 scaled by x) to (0, R0); z0 = -1.25, a scaled half
            ' diameter of 1 and R0 = 3 give Sqrt(1.5625 + 4), about 2.358.
            Rmin = Math.Sqrt((z0 - Yc) ^ 2 + (Wall.Beam.D / 2 * designSection.ProjectInfo.x - R0) ^ 2)
            msg0 = "Radius to account arching within only soil (from pile edge) = r0=" & Math.Round(Rmin, 3) & designSection.ProjectInfo.pan
        Else
            Rmin = Math.Sqrt((z0 - Yc) ^ 2 + (Wall.Beam.D / 2 * designSection.ProjectInfo.x - R0) ^ 2)
            msg0 = "Radius to account arching within only soil (from pile edge) = r0=" & Math.Round(Rmin, 3) & designSection.ProjectInfo.pan
        End If
        If Log IsNot Nothing Then Log.WriteMSG(msg0)

        Dim z6 As Double, y6 As Double
        ' (z6, y6) lies at radius Width/2 and angle saa from the origin; R2 is its distance from
        ' (0, R0), and the smaller of r0 and R2 becomes the outer radius Rmin.
        z6 = Wall.Width * 0.5 * Math.Cos(saa)
        y6 = Wall.Width * 0.5 * Math.Sin(saa)
        R2 = Math.Sqrt((z6 - Yc) ^ 2 + (y6 - R0) ^ 2)
        msg0 += " - R2=" & Math.Round(R2, 3) & designSection.ProjectInfo.pan

        Rmin = Math.Min(R2, Rmin)
        msg0 += "R = min(R1, R2)= " & Math.Round(Rmin, 3) & designSection.ProjectInfo.pan
        If Log IsNot Nothing Then Log.WriteMSG(msg0)

        Dim dR As Double, v1 As Double, d As Double, d3 As Double, le As Double, eOut As Double, eIn As Double
        ' Curved section between inner radius Zc and outer radius Rmin: dR is the thickness, v1
        ' the mean radius, d the neutral-axis radius dR/ln(Rmin/Zc), d3 its offset from the mean,
        ' and eOut, eIn the fibre distances. Rmin = 3 and Zc = 2 give dR = 1, v1 = 2.5, d ≈ 2.466,
        ' d3 ≈ 0.034, eOut ≈ 0.534 and eIn ≈ 0.466. Math.Log gives NaN for a negative ratio, and
        ' equal radii make d 0/0, which is NaN.
        dR = Rmin - Zc
        v1 = (Rmin + Zc) / 2
        d = dR / Math.Log(Rmin / Zc)
        d3 = v1 - d
        ' The thickness doubles as the per-unit-length area le that divides the direct force in
        ' the fibre stresses.
        le = dR
        eOut = Rmin - d
        eIn = d - Zc

        msg0 = "Arch thickness dR = " & Math.Round(dR, 3) & designSection.ProjectInfo.pan & vbCrLf
        msg0 += "Mean radius = " & Math.Round(v1, 3) & designSection.ProjectInfo.pan & vbCrLf
        msg0 += "Radius to neutral axis = " & Math.Round(d, 3) & designSection.ProjectInfo.pan & vbCrLf
        msg0 += "Eccentricity = " & Math.Round(d3, 3) & designSection.ProjectInfo.pan & vbCrLf
        msg0 += "Distance to outer edge = " & Math.Round(eOut, 3) & designSection.ProjectInfo.pan & vbCrLf
        msg0 += "Distance to inner edge = " & Math.Round(eIn, 3) & designSection.ProjectInfo.pan
        If Log IsNot Nothing Then Log.WriteMSG(msg0)

        ' Angle is measured for the right end point (z2, z5) about (0, R0). Pdir is later divided
        ' by Cos(Angle), so an angle near 90° makes it very large.
        Dim Angle As Double = GeometryHelpers.FindAnglefromX(z2, z5, Yc, R0)

        ' c is the tension limit: the allowable compression factor times Fc times FcTP, divided by
        ' a fixed constant. qo, without FcTP or the divisor, is the compression limit. Each stage
        ' picks between them by the sign of FSt.
        Dim c As Double = SlabDesign.MaterialCodes(designSection.ConcCodeIndex).AllowCompression * Model.Concrete(Wall.ConcMatIndex).Fc * Model.Concrete(Wall.ConcMatIndex).FcTP / 145.04

        Dim qo As Double = SlabDesign.MaterialCodes(designSection.ConcCodeIndex).AllowCompression * Model.Concrete(Wall.ConcMatIndex).Fc

        msg0 = "concrete capisity is " & Math.Round(SlabDesign.MaterialCodes(designSection.ConcCodeIndex).AllowCompression, 3) & "*" & Math.Round(Model.Concrete(Wall.ConcMatIndex).Fc, 3) & " = " & Math.Round(qo, 3) & designSection.ProjectInfo.m & vbCrLf

        msg0 += "Tension strength of the abandoned secant pile wall should be checked to predict how much load can be transferred across the arch to supporting pile." & vbCrLf & "f'c * FcTp * " & Math.Round(SlabDesign.MaterialCodes(designSection.ConcCodeIndex).AllowCompression, 3) & "*" & Math.Round(Model.Concrete(Wall.ConcMatIndex).Fc, 3) & "*" & Math.Round(Model.Concrete(Wall.ConcMatIndex).FcTP, 3) & " = " & Math.Round(c, 3) & designSection.ProjectInfo.m & vbCrLf

        If Log IsNot Nothing Then Log.WriteMSG(msg0)
        ' tmp is the ACI 318 shear strength from SlabDesign for Wall.Fc with the fixed 400
        ' argument; it acts as H in the bending strength MFoot.
        Dim tmp As Double = SlabDesign.ShearStrengthAci318(0, Wall.Fc, 400, designSection.ProjectInfo.UnitSystem, designSection.ProjectInfo, True, True)

        msg0 = "Assume that equivalent plastic hinge of concrete pile can be created within 0.5 of diameter D, H=" & Math.Round(tmp, 3) & designSection.ProjectInfo.b & "/" & designSection.ProjectInfo.d & " (H= 400mm (16 in) per ACI Committee 318 (2005), and within D."
        If Log IsNot Nothing Then Log.WriteMSG(msg0)

        Dim VFoot As Double, MFoot As Double
        ' VFoot reduces to Width times Sin(saa), e.g. 2 × 0.866 = 1.732. MFoot is 2 × VFoot × tmp
        ' × z², a single value shared by every stage.
        VFoot = 0.5 * Wall.Width * Math.Sin(saa) * 2
        MFoot = 2 * VFoot * designSection.ProjectInfo.z * tmp * designSection.ProjectInfo.z

        msg0 = "Excess force=" & Math.Round(VFoot, 3) & designSection.ProjectInfo.pan & vbCrLf
        msg0 += "F=2*(W/2)*sin(a). "
        msg0 += "Cut from 1" & designSection.ProjectInfo.pan & " of wall, H in " & designSection.ProjectInfo.d & ". "
        msg0 += "Bending strength is " & Math.Round(VFoot, 3) & "*" & Math.Round(tmp, 4) & "*" & Math.Round(designSection.ProjectInfo.z, 7) & "*z*2 = " & Math.Round(MFoot, 3) & designSection.ProjectInfo.b & "/" & designSection.ProjectInfo.pan

        If Log IsNot Nothing Then Log.WriteMSG(msg0)

        ' Stages run from 0 through GetNumberOfStages inclusive, and only those flagged in
        ' Solver.ActiveFlags are checked. Each writes slot i of the Solver.RES arrays, so those
        ' arrays and ActiveFlags need that many entries.
        For i As Integer = 0 To designSection.GetNumberOfStages()
            If Solver.ActiveFlags(i) Then
                msg0 = "Results for stage No." & i & vbCrLf
                ' The stage safety factor from ReturnWallFS_STR is adjusted by
                ' SPTCarchingStructuralFS and then multiplies both utilisation ratios below.
                Dim Verification_Struct_FS As Double = designSection.ReturnWallFS_STR(i)
                Verification_Struct_FS = designSection.SPTCarchingStructuralFS(Verification_Struct_FS, i)
                Dim FoS As Boolean = designSection.LimitSPTClaggingCheckElevation()

                ' Peak pressure p for the stage, optionally limited to nodes at or above the
                ' returned elevation; if no node qualifies, the overload returns 0. Stage selects
                ' the wall in designSection.Walls and i selects its stage.
                Dim tmp1 As Double = FindMaxTotalLateralStress(Solver, i, FoS, designSection.LimitSPTClaggingCheckReturnElevation(designSection.Walls(Stage).Stages(i)))
                Solver.RES.pw4Eff(i) = tmp1
                ' Straight-span ratio: pw4 = y × p and UR = pw4 / MFoot × FS. For example, y =
                ' 2.5, p = 2, MFoot = 10 and FS = 1.5 give pw4 = 5 and UR = 0.75.
                Solver.RES.pw4(i) = y * tmp1
                Solver.RES.VConcrete(i) = MFoot
                Solver.RES.UR(i) = Solver.RES.pw4(i) / Solver.RES.VConcrete(i) * Verification_Struct_FS
                ' Appends to the stage header built above, so the header and this block go out in
                ' one write.
                msg0 += "Concrete safety factor excluding arching..." & vbCrLf & "p=" & Math.Round(tmp1, 3) & designSection.ProjectInfo.c & vbCrLf
                msg0 += "pw=S*p=" & Math.Round(y, 3) & designSection.ProjectInfo.pan & "*" & Math.Round(tmp1, 3) & designSection.ProjectInfo.c & " = " & Math.Round(Solver.RES.pw4(i), 3) & designSection.ProjectInfo.b & "/" & designSection.ProjectInfo.pan & vbCrLf
                msg0 += "SF=" & Math.Round(Solver.RES.pw4(i), 3) & "/" & Math.Round(Solver.RES.VConcrete(i), 3) & " = " & Math.Round(Solver.RES.UR(i), 3) & vbCrLf

                If Log IsNot Nothing Then Log.WriteMSG(msg0)

                Dim P4 As Double 'pw4 - with account arching
                ' P4 is the arch moment p·y² over a fixed constant, and Pdir is the thrust p·y/2
                ' divided by Cos(Angle); p = 2, y = 2.5 and Angle = 0 give Pdir = 2.5.
                P4 = tmp1 * y ^ 2 / 165.15
                Dim Pdir As Double
                Pdir = tmp1 * y * 0.5 / Math.Cos(Angle)
                Solver.RES.pw4d(i) = P4
                Solver.RES.VDirector(i) = Pdir
                msg0 = "pw4 with account arching = " & Math.Round(tmp1, 3) & "*" & Math.Round(y, 3) & "^2/k = " & Math.Round(Solver.RES.pw4d(i), 3) & designSection.ProjectInfo.r & "/" & designSection.ProjectInfo.pan & vbCrLf
                msg0 += "force in directors on deep excavation is..." & vbCrLf & "pdir=p*S*s/cos(Angle)=" & Math.Round(tmp1, 3) & "*" & Math.Round(y, 3) & "*" & Math.Round(Angle * 180 / Math.PI, 2) & " = " & Math.Round(Solver.RES.VDirector(i), 3) & designSection.ProjectInfo.b & "/" & designSection.ProjectInfo.pan & vbCrLf

                If Log IsNot Nothing Then Log.WriteMSG(msg0)
                'factors of safety
                Dim FSr As Double
                Dim FSb As Double

                ' These are the outer and inner fibre stresses of the curved section. Each is a
                ' moment term P4·e/(le·d3·r), with the outer fibre at Rmin and the inner at Zc,
                ' plus the direct term Pdir/le. The moment term is subtracted at the outer fibre
                ' and added at the inner, so a negative FSr marks tension there. Both are then
                ' scaled by the same factor built from ProjectInfo.z, s and t.
                FSr = -P4 * eOut / (le * d3 * Rmin) + Pdir / le
                FSb = P4 * eIn / (le * d3 * Zc) + Pdir / le
                FSb *= 180 / (designSection.ProjectInfo.z ^ 2 * designSection.ProjectInfo.s * designSection.ProjectInfo.t)

                FSr *= 180 / (designSection.ProjectInfo.z ^ 2 * designSection.ProjectInfo.s * designSection.ProjectInfo.t)

                msg0 = "FSt=" & Math.Round(FSr, 5) & designSection.ProjectInfo.m & vbCrLf
                msg0 += ", FSb=" & Math.Round(FSb, 5) & designSection.ProjectInfo.m & vbCrLf

                If Log IsNot Nothing Then Log.WriteMSG(msg0)

                Solver.RES.FSb(i) = FSb
                Solver.RES.FSt(i) = FSr

                ' A non-negative FSt means no tension, so the outer-fibre limit is the compression
                ' value qo; otherwise it is the tension limit c. The inner fibre is always
                ' compared with qo.
                If Solver.RES.FSt(i) >= 0 Then
                    Solver.RES.VConcreteLim(i) = qo
                    msg0 = "Concrete is provided as P<0 that is FSt>0 (no tension) then validate from compressive strength Fc=" & Math.Round(qo, 3) & vbCrLf
                Else
                    Solver.RES.VConcreteLim(i) = c
                    msg0 = "Concrete strength FcTp = " & Math.Round(c, 3) & vbCrLf
                End If
                Solver.RES.VConcreteComp(i) = qo
                ' UR_Arch takes the worse of the two fibre ratios times FS: FSb = 300, qo = 1000,
                ' FSr = -20, c = 50 and FS = 1.5 give max(0.3, 0.4) × 1.5 = 0.6.
                Solver.RES.UR_Arch(i) = Math.Max(FSb / Solver.RES.VConcreteComp(i), Math.Abs(FSr) / Solver.RES.VConcreteLim(i)) * Verification_Struct_FS
                msg0 += ", finally concrete FS=max(FSbot/Vconcrete,FStop/VConcreteLimit)=" & Math.Round(Solver.RES.UR_Arch(i), 3) & vbCrLf
                If Log IsNot Nothing Then Log.WriteMSG(msg0)
            End If
        Next
        ' A blank line closes this check's section in the log.
        msg0 = ""
        msg0 += vbCrLf
        If Log IsNot Nothing Then Log.WriteMSG(msg0)
    End Sub

End Module
