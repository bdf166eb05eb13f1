Partial Module SeismicCalculations

    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' The shared table supplies the unit suffixes appended to the echo lines of the logging
        ''' overload of KEFF_R_SHI.
        ''' </summary>
        Private Shared ReadOnly ip As New IpStringTable

        ''' <summary>
        ''' The result is the surface angle at one wall face. With iCase of zero or less, the x is
        ''' the wall's left edge RES.x and Slide is True; otherwise the x is RES.x + RES.W and Slide
        ''' stays False. The values computed before the branch do not enter the returned angle.
        ''' </summary>
        Public Shared Function Seismic_ReturnAverageKaAngle(ByRef ia As Integer, ByRef stageSettings As StageListHelpers.StageSettings, ByRef aRes As WallAnalysis.WallSolver, ByVal iCase As Integer) As Object


            Dim nMaxDistBelow As Double = Math.Max(Math.Abs(SurfaceCalculations.Y_SurfaceNoWalls(aRes.ForceAg, stageSettings) - (aRes.RES.Top - aRes.RES.L)), BinaryResources.GetDouble(16))
            Dim ySt As Double = aRes.RES.Top
            Dim kNorm As Double = aRes.RES.L
            Dim kTang As Double
            Dim iLayer As Integer = aRes.RES.Nd

            If iCase <= 0 Then
                kTang = aRes.ActiveSpringsA(iLayer).e(ia)
            Else
                kTang = aRes.PassiveSpringsA(iLayer).e(ia)
            End If
            Dim Denom As Double = kTang / 2
            Dim xat As Double
            Dim Slide As Boolean
            If iCase <= 0 Then
                Slide = True
                xat = aRes.RES.x
            Else
                xat = aRes.RES.x + aRes.RES.W
            End If

            Return SurfaceCalculations.SurfaceAngle_AtX(ia, stageSettings, Slide, xat, CountryLookup.Project3D)

        End Function

        ''' <summary>
        ''' The angle is sampled at a point offset from the ground on one side. The offset is the
        ''' height step between the last left-surface point and the first right-surface point,
        ''' floored at a resource minimum, times the tangent of an angle reduced by half the
        ''' spring's e value at the lower of the two surface elevations.
        ''' </summary>
        Public Shared Function Seismic_ReturnAverageKaAngle(ByRef ia As Integer, ByRef stageSettings As StageListHelpers.StageSettings, ByRef aRes As WallAnalysis.WallSolver, ByVal iCase As Integer,
                                                            ByRef Pnts As WallAnalysis.RetainingWall, ByRef project As CountryLookup.ProjectModel) As Object

            Dim NHeight2 As Double = stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(0)).Y - stageSettings.RightSurface(0).Y
            NHeight2 = Math.Abs(NHeight2)
            NHeight2 = Math.Max(NHeight2, BinaryResources.GetDouble(16))
            Dim Ynorm As Double = Math.Min(stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(0)).Y, stageSettings.RightSurface(0).Y)
            Dim kNorm As Double
            Dim iLayer As Integer = WallDesign.Find_iAtEL(aRes, Ynorm)
            If iCase <= 0 Then
                kNorm = aRes.ActiveSpringsA(iLayer).e(ia)
            Else
                kNorm = aRes.PassiveSpringsA(iLayer).e(ia)
            End If
            Dim AngTang As Double = BinaryResources.GetDouble(231) - kNorm / 2
            Dim xat As Double
            Dim Slide As Boolean
            If iCase <= 0 Then
                Slide = True
                ' For the active case, the point moves left of the left surface's last point;
                ' otherwise it moves right of the right surface's first point. Example: height 4
                ' and tangent 0.5 give an offset of 2, so a last-point X of 10 gives xat 8.
                xat = stageSettings.LeftSurface(stageSettings.LeftSurface.GetUpperBound(0)).X - NHeight2 * Math.Tan(AngTang)
            Else
                xat = stageSettings.RightSurface(0).X + NHeight2 * Math.Tan(AngTang)
            End If

            Return SurfaceCalculations.SurfaceAngle_AtX(ia, Pnts, stageSettings, Slide, xat, project)

        End Function
        ''' <summary>
        ''' Teta is atan(C1/(1−Z)). A value is computed only when Teta is below ThetaYesters, and
        ''' then Slide is True. If both angles are exactly zero, the function returns 1 with Slide
        ''' True; any other case exits with the Double default 0.
        ''' </summary>
        Public Shared Function KAE_R_SHI(ByRef ThetaYesters As Double, ByRef qp As Double, ByRef C1 As Double, ByRef Z As Double, ByRef Exposure As Double, ByRef Slide As Boolean) As Double
            Slide = False
            Try

                Dim Teta As Double = Math.Atan(C1 / (1 - Z))

                If Teta < ThetaYesters Then
                    Slide = True
                Else
                    If Teta = 0 And ThetaYesters = 0 Then Slide = True : Return 1
                    Exit Function
                End If

                ' DiffRad scales Exposure by (1−Z). A negative radicand in t1 yields NaN rather
                ' than an exception, so NaN can be returned.
                Dim DiffRad As Double = (1 - Z) * Exposure
                Dim t1 As Double = 2 / Math.Cos(ThetaYesters) * Math.Sqrt((Math.Tan(ThetaYesters) + qp / DiffRad) ^ 2 - (Math.Tan(Teta)) ^ 2)
                Dim t2 As Double = (1 + (Math.Sin(ThetaYesters)) ^ 2) / (Math.Cos(ThetaYesters)) ^ 2 + qp * 2 * Math.Tan(ThetaYesters) / DiffRad
                Return (t2 - t1)

            Catch ex As Exception

            End Try

        End Function
        ''' <summary>
        ''' This is t2−t1 as in KAE_R_SHI but without the Teta gate, minus t3. t3 equals the same
        ''' t2−t1 expression evaluated with Z and C1 both zero whenever tan(ThetaYesters) +
        ''' qp/Exposure is non-negative. Slide is always returned False.
        ''' </summary>
        Public Shared Function KEFF_R_SHI(ByRef ThetaYesters As Double, ByRef qp As Double, ByRef C1 As Double, ByRef Z As Double, ByRef Exposure As Double, ByRef Slide As Boolean) As Double
            Slide = False
            Dim t1, t2, t3 As Double

            Try

                Dim Teta As Double = Math.Atan(C1 / (1 - Z))

                Dim DiffRad As Double = (1 - Z) * Exposure
                t1 = 2 / Math.Cos(ThetaYesters) * Math.Sqrt((Math.Tan(ThetaYesters) + qp / DiffRad) ^ 2 - (Math.Tan(Teta)) ^ 2)
                t2 = (1 + (Math.Sin(ThetaYesters)) ^ 2) / (Math.Cos(ThetaYesters)) ^ 2 + qp * 2 * Math.Tan(ThetaYesters) / DiffRad - t1
                t3 = (1 + (Math.Sin(ThetaYesters)) ^ 2) / (Math.Cos(ThetaYesters)) ^ 2 + qp * 2 * Math.Tan(ThetaYesters) / Exposure - 2 * (Math.Tan(ThetaYesters) + qp / Exposure) / Math.Cos(ThetaYesters)
                Return t2 - t3
            Catch ex As Exception

            End Try

        End Function
        ''' <summary>
        ''' This overload computes the same t2−t3 as the one above and appends each intermediate to
        ''' CurrentBlock after the Prnt prefix, with the angles converted to degrees by 180/π. The
        ''' seismic routine passes F, C, aX, aY and SV in that order, so Teta there is
        ''' atan(aX/(1−aY)).
        ''' </summary>
        Public Shared Function KEFF_R_SHI(ByRef ThetaYesters As Double, ByRef qp As Double, ByRef C1 As Double, ByRef Z As Double, ByRef Exposure As Double, ByRef Slide As Boolean,
                                          ByRef CurrentBlock As String, ByRef Prnt As String, ByRef iL As ProjectInfoHelper.ProjectInfo2) As Double
            Slide = False
            Dim t1, t2, t3, t4 As Double

            Try

                Dim Teta As Double = Math.Atan(C1 / (1 - Z))

                Dim DiffRad As Double = (1 - Z) * Exposure
                t1 = 2 / Math.Cos(ThetaYesters) * Math.Sqrt((Math.Tan(ThetaYesters) + qp / DiffRad) ^ 2 - (Math.Tan(Teta)) ^ 2)
                t2 = (1 + (Math.Sin(ThetaYesters)) ^ 2) / (Math.Cos(ThetaYesters)) ^ 2 + qp * 2 * Math.Tan(ThetaYesters) / DiffRad - t1
                CurrentBlock &= Prnt & "Teta=" & Math.Round((Teta * 180) / Math.PI, 2) & ip._degree
                CurrentBlock &= Prnt & "ThetaYesters=" & Math.Round((ThetaYesters * 180) / Math.PI, 2) & ip._degree & "Q=" & Math.Round(qp, 3) & iL.Grade & ip._m2
                CurrentBlock &= Prnt & "d=" & Math.Round(Z, 3) & ip._m & "l=" & Math.Round(Exposure, 3) & iL.Grade & ip._m & "DenomP=" & Math.Round(DiffRad, 3) & iL.Grade & ip._m2
                CurrentBlock &= Prnt & "t1=" & Math.Round(t1, 3) & ip._m2
                CurrentBlock &= Prnt & "t2=" & Math.Round(t2, 4) & ip._m2_
                ' The echo lines for Teta through t2 are already in CurrentBlock before t3 is
                ' computed, so an exception from here on leaves them in place and returns 0.
                t3 = (1 + (Math.Sin(ThetaYesters)) ^ 2) / (Math.Cos(ThetaYesters)) ^ 2 + 2 * qp * Math.Tan(ThetaYesters) / Exposure - 2 * (Math.Tan(ThetaYesters) + qp / Exposure) / Math.Cos(ThetaYesters)
                CurrentBlock &= Prnt & "t3=" & Math.Round(t3, 3) & ip._m2
                t4 = t2 - t3
                CurrentBlock &= Prnt & "t4=" & Math.Round(t4, 4) & ip._m2

                Return t4

            Catch ex As Exception

            End Try

        End Function


    End Class
End Module
