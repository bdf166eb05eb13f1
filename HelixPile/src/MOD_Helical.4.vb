' Draws one helical plate's result on a pile sketch, and holds the helical anchor's shaft, plate
' and material definition. DrawResult and ReturnDrawCoordinates place the plate the same way: as a
' line through its centre, projected by the pile angle and the drawing scales. DrawResult then
' hangs a row of leader arrows off that line, with a length equal to the plate's stress or force
' times SCLR. Helical_Anchor supplies defaults, deep copies, unit conversion and the plate count.
' The two UsedHelicals overloads gather the pile indices of helical bearing piles across design
' sections.
Partial Module MOD_Helical
    ' Which helical pile results the drawings show (the reports set them for their sketch and restore them).
    Public Show_ResultControling, Show_ResultCylinder, Show_ResultPlates, Show_ResultTension As Boolean
    Partial Public Class HelicPlateResults

        ''' <summary>
        ''' MyN selects the entry of CAPGEO, CAPGEO_TENS and nQ to show. RTYPE 0 draws the plate
        ''' stress and RTYPE 1 draws the plate force; any other RTYPE draws nothing.
        ''' </summary>
        Public Sub DrawResult(ByRef MyN As Integer, ByRef g As Graphics, ByRef H As Helical_Pile, Xo As Integer, Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByVal MyPen As Pen, ByRef SCLR As Double, ByRef RTYPE As Integer, ByRef OptShowInTension As Boolean, ByRef OptPlaceTextAtBottom As Boolean, ByRef MyFont As Font)
            ' A runtime error jumps to L0, so a failure returns quietly and leaves whatever was
            ' already drawn on g.
            On Error GoTo L0
            Dim Dx1, Dy1, DH As Double

            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale
            ' Dx1 and Dy1 are half the projected plate extent in pixels: the pitch and diameter,
            ' converted by ConvDX and scaled, rotated by the pile angle. At angle 0, Dx1 is
            ' 0.5*ScaleY*Pitch*ConvDX and Dy1 is 0.5*ScaleX*D*ConvDX.
            Dx1 = 0.5 * ScaleY * Pitch * MyI.ConvDX * Math.Cos(H.Angle * Math.PI / 180) + 0.5 * ScaleX * D * MyI.ConvDX * Math.Sin(H.Angle * Math.PI / 180)
            Dy1 = 0.5 * ScaleY * Pitch * MyI.ConvDX * Math.Sin(H.Angle * Math.PI / 180) + 0.5 * ScaleX * D * MyI.ConvDX * Math.Cos(H.Angle * Math.PI / 180)
            DH = Math.Max(2, ScaleX * T * MyI.ConvDX)

            ' Plate centre in pixels: X is measured from the view's left edge and Z downward from
            ' its top, because screen y grows downward.
            Dim ZZ As Integer = Xo + (X - MyI.Left) * ScaleX
            Dim YY As Integer = Yo + (MyI.Top - Z) * ScaleY
            ' Ends of the plate line. ReturnDrawCoordinates repeats this geometry, so a change
            ' here must be made there too to keep both in step.
            Dim x1 As Integer = ZZ - Dx1
            Dim y1 As Integer = YY - Dy1
            Dim x2 As Integer = ZZ + Dx1
            Dim y2 As Integer = YY + Dy1

            Dim q, M As Double
            Dim NA As Integer = 5
            Select Case RTYPE
                Case 0
                    'adherence
                    If Ah > 0 Then
                        If OptShowInTension = False Then
                            q = CAPGEO(MyN) / Ah
                        Else
                            q = CAPGEO_TENS(MyN) / Ah
                        End If

                    Else
                        q = 0
                    End If
                    ' M is the leader length in pixels; for example, q = 20 with SCLR = 1.5 gives
                    ' 30 px.
                    M = q * SCLR

                    ' The pile angle is negated for screen coordinates, and its tangent is scaled
                    ' by YScale/XScale so the arrows stay square to the plate under unequal
                    ' scales. Atan only returns -90 to 90 degrees, so angles past 90 get pi added
                    ' to land in the right quadrant.
                    Dim AA = -H.Angle * Math.PI / 180
                    AA = Math.Atan(Math.Tan(AA) * MyG.YScale / MyG.XScale)
                    If H.Angle > 90 Then AA += Math.PI

                    Dim AA_DIsPLAY = AA

                    ' Tension results act the other way, so the arrows are turned half a turn.
                    If OptShowInTension = True Then AA_DIsPLAY += Math.PI
                    ' This gives about one arrow per 10 pixels of horizontal plate span: Dx1 = 40
                    ' spans 80 px, so NA = 8, and arrows go at both ends plus 7 interior points.
                    NA = Dx1 * 2 / 10

                    'Draw Helic grid
                    DrawLeader(g, x1, y1, M, AA_DIsPLAY, 3, 0, " ", MyPen, MyFont, False)
                    ' With fewer than two divisions only the two end arrows are drawn.
                    If NA > 1 Then
                        Dim XX1, YY1 As Double
                        For i As Integer = 1 To NA - 1
                            XX1 = x1 + 2 * Dx1 * i / NA
                            YY1 = y1 + 2 * Dy1 * i / NA
                            DrawLeader(g, XX1, YY1, M, AA_DIsPLAY, 3, 0, " ", MyPen, MyFont, False)
                        Next i
                    End If
                    DrawLeader(g, x2, y2, M, AA_DIsPLAY, 3, 0, " ", MyPen, MyFont, False)
                    ' The closing line joins the two plate ends, each shifted M pixels against the
                    ' arrow direction.
                    x1 = ZZ - Dx1 - M * Math.Cos(AA_DIsPLAY)
                    y1 = YY - Dy1 - M * Math.Sin(AA_DIsPLAY)
                    x2 = ZZ + Dx1 - M * Math.Cos(AA_DIsPLAY)
                    y2 = YY + Dy1 - M * Math.Sin(AA_DIsPLAY)
                    g.DrawLine(MyPen, x1, y1, x2, y2)
                    Dim MyStr As String

                    ' The compression label adds the bearing factor nQ(MyN) and gives the force
                    ' rounded to the project's force digits.
                    If OptShowInTension = False Then
                        MyStr = "q= " & Math.Round(q, 2) & MOD_3D_Project.GeneralInfo.UnitS & ", Nq= " & Math.Round(nQ(MyN), 2) & ", " +
                      "F= " & Math.Round(CAPGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF


                        'Tip Stress
                        If OptPlaceTextAtBottom = True Then
                            ZZ = ZZ - g.MeasureString(MyStr, MyFontLarge, 200).Width / 2
                            YY = YY + 5 + M

                            MyStr = "qTip= " & Math.Round(q, 2) & MOD_3D_Project.GeneralInfo.UnitS & ", " +
                          "Ftip= " & Math.Round(CAPGEO(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF

                            g.DrawString(MyStr, MyFont, Brushes.Black, ZZ, YY)
                        Else
                            g.DrawString(MyStr, MyFont, Brushes.Black, ZZ + Dx1, YY + Dy1)
                        End If

                    Else
                        ' The tension label sits at x2,y2, which by now is the shifted lower end
                        ' of the closing line.
                        MyStr = "q= " & Math.Round(q, 2) & MOD_3D_Project.GeneralInfo.UnitS & ", " +
                          "F= " & Math.Round(CAPGEO_TENS(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF
                        g.DrawString(MyStr, MyFont, Brushes.Black, x2, y2)

                    End If

                ' Case 1 shows the force itself, so SCLR here scales force to pixels rather than
                ' stress to pixels.
                Case 1
                    q = CAPGEO(MyN)

                    ' Ah still gates the value: a plate with no area shows zero force.
                    If Ah > 0 Then
                        If OptShowInTension = False Then
                            q = CAPGEO(MyN)
                        Else
                            q = CAPGEO_TENS(MyN)
                        End If

                    Else
                        q = 0
                    End If
                    M = q * SCLR

                    ' Same scale correction as case 0, but without the past-90 turn or the tension
                    ' flip. The arrows therefore keep one direction whichever capacity is shown.
                    Dim AA = -H.Angle * Math.PI / 180
                    AA = Math.Atan(Math.Tan(AA) * MyG.YScale / MyG.XScale)

                    NA = Dx1 * 2 / 10

                    'Draw Helic grid
                    DrawLeader(g, x1, y1, M, AA, 3, 0, " ", MyPen, MyFont, False)
                    If NA > 1 Then
                        Dim XX1, YY1 As Double
                        For i As Integer = 1 To NA - 1
                            XX1 = x1 + 2 * Dx1 * i / NA
                            YY1 = y1 + 2 * Dy1 * i / NA
                            DrawLeader(g, XX1, YY1, M, AA, 3, 0, " ", MyPen, MyFont, False)
                        Next i
                    End If
                    DrawLeader(g, x2, y2, M, AA, 3, 0, " ", MyPen, MyFont, False)
                    x1 = ZZ - Dx1 - M * Math.Cos(AA)
                    y1 = YY - Dy1 - M * Math.Sin(AA)
                    x2 = ZZ + Dx1 - M * Math.Cos(AA)
                    y2 = YY + Dy1 - M * Math.Sin(AA)
                    g.DrawLine(MyPen, x1, y1, x2, y2)
                    Dim MyStr As String

                    ' The force label is drawn in red at the plate's lower end.
                    MyStr = "F= " & Math.Round(q, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & MOD_3D_Project.GeneralInfo.UnitF
                    g.DrawString(MyStr, MyFont, Brushes.Red, ZZ + Dx1, YY + Dy1)

            End Select

L0:
        End Sub

        ''' <summary>
        ''' Computes, without drawing, the same plate end points DrawResult uses, and returns them
        ''' through P1 and P2.
        ''' </summary>
        Public Sub ReturnDrawCoordinates(ByRef MyN As Integer, ByRef H As Helical_Pile, Xo As Integer, Yo As Integer, ByRef MyG As GraphDrawing2.GraphSettings, MyI As ProjectInfoHelper.ProjectInfo2, ByVal MyPen As Pen, ByRef P1 As PointF, ByRef P2 As PointF)
            Dim Dx1, Dy1, DH As Double

            Dim ScaleX As Double = MyG.XScale
            Dim ScaleY As Double = MyG.YScale
            Dx1 = 0.5 * ScaleY * Pitch * MyI.ConvDX * Math.Cos(H.Angle * Math.PI / 180) + 0.5 * ScaleX * D * MyI.ConvDX * Math.Sin(H.Angle * Math.PI / 180)
            Dy1 = 0.5 * ScaleY * Pitch * MyI.ConvDX * Math.Sin(H.Angle * Math.PI / 180) + 0.5 * ScaleX * D * MyI.ConvDX * Math.Cos(H.Angle * Math.PI / 180)
            DH = Math.Max(2, ScaleX * T * MyI.ConvDX)

            Dim ZZ As Integer = Xo + (X - MyI.Left) * ScaleX
            Dim YY As Integer = Yo + (MyI.Top - Z) * ScaleY
            P1.X = ZZ - Dx1
            P1.Y = YY - Dy1

            P2.X = ZZ + Dx1
            P2.Y = YY + Dy1

        End Sub
        ''' <summary>
        ''' (OCR - 1) times V_SVE times the plate area. With OCR 1.5, V_SVE 100 and Ah 2 this gives
        ''' 0.5*100*2 = 100; an OCR of 1 or less gives 0.
        ''' </summary>
        Public Function ReturnNetPastPressure(ByRef MyN As Integer) As Double
            Return Math.Max(MySL(MyN).OCR - 1, 0) * V_SVE(MyN) * Ah
        End Function

    End Class


    Partial Public Class Helical_Anchor
        Public Name As String
        Public MAN As String
        Public TEL As String
        Public WEB As String
        ''' <summary>
        ''' Dp is the shaft diameter: PerimeterUser defaults to pi times it, and ModifyUnits scales
        ''' Dp, Tp and r by the diameter factor.
        ''' </summary>
        Public Dp As Double
        Public Tp As Double
        Public A As Double
        Public I As Double
        Public Sxx As Double
        Public Zxx As Double
        Public Sxy As Double
        Public r As Double
        Public J As Double
        Public Ty As Double
        Public Tplastic As Double
        ''' <summary>
        ''' When True, GetNumberOfPlates counts the MyPlates array; when False, it uses Nhelix.
        ''' </summary>
        Public UseDifferentPlates As Boolean
        Public MyPlates() As Helical_Plate
        Public Nhelix As Integer
        Public InitialOffset As Double
        Public Fy As Double                                         'Yield strenght of shaft
        Public Fu As Double                                         'Ultimate strength of shaft
        Public E As Double                                          'Elastic modulus of shaft
        Public Fc As Double                                         'Compression strength of grout column
        Public Ec As Double
        Public QuT As Double
        Public Qshaft As Double
        ''' <summary>
        ''' kT is per length: ModifyUnits scales it by 1/U.L, and Estimate_Kt gives a value from the
        ''' shaft diameter.
        ''' </summary>
        Public kT As Double
        Public TorqueRating As Double
        Public HasMechanicalConnection As Boolean
        Public QyMechanical As Double

        ''' <summary>
        ''' Set from Dp only in the constructor, so a later change to Dp does not update it.
        ''' </summary>
        Public PerimeterUser As Double
        Public SectionType As Integer
        Public HasExternalPipe As Boolean
        Public ExternalPipe As Pipe_Properties
        Public Const SectionType_PIPE As Integer = 0
        Public Const SectionType_SS As Integer = 1
        Public Const SectionType_HollowSquare As Integer = 2
        ' the section codes above under the names the stiffness and 3D drawing routines use
        Public Enum SectionTypeENUM
            PIPE = SectionType_PIPE
            SOLID = SectionType_SS
            CHANNEL = SectionType_HollowSquare
        End Enum
        ''' <summary>
        ''' A third set of names for the same three codes; every name maps to the same SectionType
        ''' value.
        ''' </summary>
        Public Enum enumSectionType
            Pipe = SectionType_PIPE
            RollInside = SectionType_SS
            RollOutside = SectionType_HollowSquare
        End Enum
        '#Region "Constructors"
        Public HelicalPlateConfigs As New List(Of HelicalPlateConfiguration)
        Public PlateShape As Integer = 0
        Public HasExternalRC As Boolean = False
        Public RC As New ConcreteSection(1)
        Public DetailedSection As New SectionAnalysis.SectionState
        Public DetailedSectionYY As New SectionAnalysis.SectionState
        Public HasFins As Boolean
        ''' <summary>
        ''' ModifyUnits converts only the fin Offset, using the length factor.
        ''' </summary>
        Public MyFin As New PileFinModule.PileFinArrangement
        ''' <summary>
        ''' Defaults: a pipe shaft with Dp 2.375 and Tp 0.5, one plate slot, and a default external
        ''' concrete section.
        ''' </summary>
        Public Sub New()
            Name = "Helical"
            MAN = " "
            TEL = " "
            WEB = " "
            Dp = 2.375
            Tp = 1 / 2

            SectionType = Helical_Anchor.SectionType_PIPE
            ReDim MyPlates(0)


            UseDifferentPlates = False

            Fy = 60
            QuT = 40.0#
            Qshaft = 50.0#
            kT = 10
            TorqueRating = 4.0#
            HasMechanicalConnection = False
            QyMechanical = 0.0#

            ' Pi * 2.375 gives about 7.46 as the default perimeter.
            PerimeterUser = Dp * Math.PI
            ' The default concrete section is round, 24 across: its area is pi*24^2/4, about
            ' 452.4, and PipeI is given a thickness of half the height.
            RC = New ConcreteSection(1)
            RC.Height = 24
            RC.Area = Math.PI * (RC.Height ^ 2) / 4
            RC.MomentOfInertiaX = PipeI(RC.Height, RC.Height / 2, 4)
            RC.Name = "CIDH"
            RC.ConcMatIndex = 0
            RC.RebarMatIndex = 0
            RC.nLbot = 6
            RC.nLtop = 6
            RC.Type = 4
        End Sub
        ''' <summary>
        ''' With UseDifferentPlates and MyPlates bounded 0 to 2, the result is 3; otherwise it
        ''' returns Nhelix whatever the array holds.
        ''' </summary>
        Public Function GetNumberOfPlates() As Integer
            If UseDifferentPlates = True Then
                Return MyPlates.GetUpperBound(0) + 1
            Else
                Return Nhelix
            End If
        End Function

        '#End Region

        Public Function Copy(ByVal H1 As Helical_Anchor, ByRef H2 As Helical_Anchor)
            H2.Name = H1.Name
            H2.MAN = H1.MAN
            H2.TEL = H1.TEL
            H2.WEB = H1.WEB
            H2.Dp = H1.Dp
            H2.Tp = H1.Tp
            H2.A = H1.A
            H2.I = H1.I
            H2.Sxx = H1.Sxx
            H2.Sxy = H1.Sxy
            H2.Zxx = H1.Zxx
            H2.r = H1.r
            H2.J = H1.J
            H2.Ty = H1.Ty
            H2.Tplastic = H1.Tplastic
            H2.UseDifferentPlates = H1.UseDifferentPlates

            H2.Nhelix = H1.Nhelix
            H2.InitialOffset = H1.InitialOffset
            H2.Fy = H1.Fy
            H2.Fu = H1.Fu
            H2.E = H1.E
            H2.QuT = H1.QuT
            H2.Qshaft = H1.Qshaft
            H2.kT = H1.kT
            H2.TorqueRating = H1.TorqueRating
            H2.SectionType = H1.SectionType

            H2.Fc = H1.Fc
            H2.Ec = H1.Ec
            H2.HasMechanicalConnection = H1.HasMechanicalConnection
            H2.QyMechanical = H1.QyMechanical
            H2.PerimeterUser = H1.PerimeterUser
            H2.HasExternalPipe = H1.HasExternalPipe
            H2.ExternalPipe = H1.ExternalPipe
            H2.PlateShape = H1.PlateShape

            Dim k, imax As Integer
            imax = H1.MyPlates.GetUpperBound(0)
            ' Every slot is then replaced by a new plate filled by CopyTo from the matching H1
            ' plate.
            ReDim Preserve H2.MyPlates(imax)
            For k = 0 To imax
                H2.MyPlates(k) = New Helical_Plate
                H1.MyPlates(k).CopyTo(H2.MyPlates(k))
            Next

            H2.HelicalPlateConfigs.Clear()
            If H1.HelicalPlateConfigs.Count > 0 Then
                For k = 0 To H1.HelicalPlateConfigs.Count - 1
                    ' Each configuration is built in the current project unit system and then
                    ' filled from H1's.
                    Dim HP As New HelicalPlateConfiguration(MOD_3D_Project.GeneralInfo.UnitSystem)
                    H1.HelicalPlateConfigs(k).CopyTo(HP)
                    H2.HelicalPlateConfigs.Add(HP)
                Next
            End If

            H2.HasExternalRC = H1.HasExternalRC
            H1.RC.Copy(H2.RC)
            H2.HasFins = H1.HasFins
            H2.MyFin = H1.MyFin.Clone()

        End Function
        ''' <summary>
        ''' Copies an anchor array: a Nothing source yields Nothing, otherwise each slot gets a new
        ''' anchor filled by the instance Copy.
        ''' </summary>
        Public Shared Function Copy(ByRef H1() As Helical_Anchor, ByRef H2() As Helical_Anchor)
            Try
                If H1 Is Nothing Then
                    H2 = Nothing
                Else
                    Dim imax = H1.GetUpperBound(0)
                    ReDim H2(imax)
                    For k As Integer = 0 To imax
                        H2(k) = New Helical_Anchor
                        H1(k).Copy(H1(k), H2(k))
                    Next
                End If
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Returns the fraction of plate thickness left after corrosion. Th 0.5 with a loss of 0.1
        ''' gives 0.8; a loss of Th or more gives 0, and no loss gives 1.
        ''' </summary>
        Public Function AdjustPlateSTR_ForCorrosionLoss(ByRef myN As Integer, ByRef H As HelicalPileResults, ByRef HPL As Helical_Plate) As Double
            Dim Adjust_Thickness As Double = 1
            If H.TlossSteel(myN) > 0 Then
                Adjust_Thickness = (HPL.Th - H.TlossSteel(myN)) / HPL.Th
            End If
            Return Math.Max(0, Adjust_Thickness)

        End Function

        ''' <summary>
        ''' 16.243*D^-0.561 applies in unit system 1. For other systems the diameter is first
        ''' converted into system 1's units, and the result is divided by the length ratio C. In
        ''' system 1, D = 2.875 gives about 8.98.
        ''' </summary>
        Public Function Estimate_Kt(ByRef Dshaft As Double, ByRef MyU As Integer) As Double
            Dim D As Double = Dshaft
            Dim C As Double = 1
            If MyU <> 1 Then
                D = D * UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx
                C = UnitConvert(0).L / UnitConvert(MyU - 1).L
            End If
            Return 16.243 * (D ^ -0.561) * (1 / C)
        End Function

        ''' <summary>
        ''' Multiplies each value by U's factor for its kind: diameter-like by Dx, forces by
        ''' PoissonRatio, strengths by DensityFactor, moduli by E. Every call converts again, so it
        ''' must run once per change of units.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            Dp *= U.Dx
            Tp *= U.Dx
            A *= U.CrossSectionArea
            I *= U.SecondMoment
            Sxx *= U.EnergyFactor
            Sxy *= U.EnergyFactor
            Zxx *= U.EnergyFactor
            r *= U.Dx
            J *= U.SecondMoment
            Ty *= U.Moment
            Tplastic *= U.Moment
            InitialOffset *= U.L
            Fy *= U.DensityFactor
            Fu *= U.DensityFactor
            Fc *= U.DensityFactor
            QuT *= U.PoissonRatio
            Qshaft *= U.PoissonRatio
            QyMechanical *= U.PoissonRatio
            E *= U.E
            Ec *= U.E
            kT *= 1 / U.L
            TorqueRating *= U.Moment
            PerimeterUser *= U.Dx

            ' The external pipe is converted whether or not HasExternalPipe is set, so its values
            ' stay in the same units as the shaft.
            ExternalPipe.Dp *= U.Dx
            ExternalPipe.Tp *= U.Dx
            ExternalPipe.A *= U.CrossSectionArea
            ExternalPipe.I *= U.SecondMoment
            ExternalPipe.Sxx *= U.EnergyFactor
            ExternalPipe.Zxx *= U.EnergyFactor
            ExternalPipe.r *= U.Dx
            ExternalPipe.J *= U.SecondMoment

            If DoRound = True Then
                Dp = Math.Round(Dp, U.j)
                Tp = Math.Round(Tp, U.j)
                A = Math.Round(A, U.m)
                I = Math.Round(I, U.r + 3)
                Sxx = Math.Round(Sxx, U.Code11)
                Sxy = Math.Round(Sxy, U.Code11)
                Zxx = Math.Round(Zxx, U.Code11)
                r = Math.Round(r, U.j)
                J = Math.Round(J, U.r + 3)
                Ty = Math.Round(Ty, U.q)
                Tplastic = Math.Round(Tplastic, U.q)
                InitialOffset = Math.Round(InitialOffset, U.h)
                Fy = Math.Round(Fy, U.n)
                Fc = Math.Round(Fc, U.n)
                Fu = Math.Round(Fu, U.n)
                QuT = Math.Round(QuT, U.rF)
                Qshaft = Math.Round(Qshaft, U.rF)
                QyMechanical = Math.Round(QyMechanical, U.rF)
                E = Math.Round(E, U.n)
                Ec = Math.Round(Ec, U.n)

                TorqueRating = Math.Round(TorqueRating, U.rF)
                PerimeterUser = Math.Round(PerimeterUser, U.j)

                ExternalPipe.Dp = Math.Round(ExternalPipe.Dp, U.j)
                ExternalPipe.Tp = Math.Round(ExternalPipe.Tp, U.j)
                ExternalPipe.A = Math.Round(ExternalPipe.A, U.m)
                ExternalPipe.I = Math.Round(ExternalPipe.I, U.r)
                ExternalPipe.Sxx = Math.Round(ExternalPipe.Sxx, U.Code11)
                ExternalPipe.Zxx = Math.Round(ExternalPipe.Zxx, U.Code11)
                ExternalPipe.r = Math.Round(ExternalPipe.r, U.j)
                ExternalPipe.J = Math.Round(ExternalPipe.J, U.r)
            End If

            ' Each plate converts itself; the loop relies on every slot in MyPlates holding a
            ' plate.
            For k As Integer = 0 To MyPlates.GetUpperBound(0)
                MyPlates(k).ModifyUnits(U, DoRound)
            Next

            If HelicalPlateConfigs.Count > 0 Then
                For k As Integer = 0 To HelicalPlateConfigs.Count - 1
                    HelicalPlateConfigs(k).ModifyUnits(U, DoRound, MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Next
            End If
            If MyFin IsNot Nothing Then
                MyFin.Offset *= U.L
                If DoRound = True Then MyFin.Offset = Math.Round(MyFin.Offset, U.h)
            End If

        End Sub
        ''' <summary>
        ''' Appends, to whatever Iused already holds, the indices of helical bearing piles from
        ''' every section. When any are found, it then removes duplicates and -1 entries.
        ''' </summary>
        Public Function UsedHelicals(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef Iused() As Integer) As Boolean
            Dim N As Integer = DS.GetUpperBound(0)
            Dim k As Integer
            Dim IsFound As Boolean

            For k = 0 To DS.GetUpperBound(0)
                If UsedHelicals(DS(k), Iused) = True Then
                    IsFound = True
                End If
            Next
            If IsFound = True Then
                Array_removeDuplicates(Iused)
                ' Walks backward so each removal shifts only entries that were already checked.
                For k = Iused.GetUpperBound(0) To 0 Step -1
                    If Iused(k) = -1 Then
                        Array_RemoveItem(Iused, k)
                    End If
                Next k

            End If
            Return IsFound
        End Function
        Public Function UsedHelicals(ByRef DS As SummaryTableBuilder.DesignSection, ByRef Iused() As Integer) As Boolean
            Dim C1 As Integer
            Dim IsFound As Boolean
            ' Returns False for a section with no anchor list, leaving Iused untouched.
            If DS.Anchors3 Is Nothing Then Return 0
            ' A Nothing list starts the counter at -1, so the first index found goes in slot 0.
            If Iused Is Nothing Then
                C1 = -1
            Else
                C1 = Iused.GetUpperBound(0)
            End If
            For k As Integer = 0 To DS.Anchors3.Count - 1
                ' Type 0 is Helical_Type.Pile, so anchors of type 1 are skipped even when helical.
                If DS.Anchors3(k).MyPile.Type = 0 And DS.Anchors3(k).IsHelical() = True Then
                    C1 += 1
                    ReDim Preserve Iused(C1)
                    Iused(C1) = DS.Anchors3(k).MyPile.Index
                    IsFound = True

                End If
            Next
            Return IsFound
        End Function

    End Class

    ' Helical_Anchor.SectionType codes: None is the plain round pipe (SectionType_PIPE), whose
    ' perimeter is pi times the diameter; the other shapes carry a user perimeter.
    Public Enum SectionTypes
        None = Helical_Anchor.SectionType_PIPE
    End Enum
    ' Helical_Pile.GeneralType under the name the installation torque sweep gives it: 1, the type the
    ' PileAnalyzer twin of that sweep sets on its copy of the pile.
    Public Enum HelicalPileType As Integer
        Micropile_CasingInTension = 1
    End Enum
    ' Helical_Pile.Type: 0 a bearing pile (the heel block pile, the helicals UsedHelicals lists),
    ' 1 an anchor (the inclined pile support the wall's support command adds).
    Public Enum Helical_Type As Integer
        Pile = 0
        Anchor = 1
    End Enum

End Module
