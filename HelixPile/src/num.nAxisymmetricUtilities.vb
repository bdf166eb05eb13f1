' Computes the seismic pore-pressure increment acting on one side of a wall at a pervious boundary
' and writes it node by node into the wall solver's earthquake arrays. The caller picks the wall
' column wX and the side. The ground surface on that side fixes a water-table node igw. The side's
' profile value at the last node minus its value at igw, times the absolute horizontal coefficient
' and the reduced unit weight, gives one pressure DU2. That pressure is spread over the nodes,
' floored, signed by side and summarised into GWS, and when md is set each step is also written to
' ec_.
Partial Module SeismicCalculations


    Partial Public Class EquilibriumSolver

        ''' <summary>
        ''' All parameters are ByRef. Only B's earthquake arrays, GWS's EQ_ fields and the ec_
        ''' report are written to; the other arguments are only read.
        ''' </summary>
        Public Shared Sub CALC_EQ_Wood_Pervious(ByRef wX As Integer, ByRef side As Integer, ByRef B As WallAnalysis.WallSolver, ByRef GWS As StageListHelpers.StageSettings, ByRef u As FlowBoundaryHelpers.FlowSettings, ByRef ut As ProjectInfoHelper.ProjectInfo2, ByRef md As Boolean, ByRef ec_ As FormulaFormatting.FractionBuilder)

            Dim i As Integer
            Dim lay As Integer = B.NodeCount
            Dim layCount As Integer
            Dim igw As Integer
            Dim ZGWT As Double
            Dim HeadGWT As Double
            Dim HeadGWM As Double
            Dim headRef As Double
            Dim ZGWL As Double
            Dim dum2(), dum1(), dum3() As Double
            Dim ax, az, hwhole, DU2, GAMW, WPN As Double
            Dim aseep As Double
            Dim ZGWL_S As Double

            ' md gates every report call in the method, so with md False only the numeric results
            ' are produced.
            If md = True Then ec_.Add_SimpleText("")
            GWS.GetLeftRightWaterElev(HeadGWT, HeadGWM, B)
            ZGWL = B.ReturnBottom
            ZGWL_S = ZGWL
            layCount = B.NodeCount
            If GWS.EQ_Hexc = True Then
                lay = layCount
                If md = True Then ec_.Add_SimpleText("PERVIOUS BOUNDARY: h_hydrostatic=" & Math.Round(B.RES.EL(lay), BinaryResources.GetInt(2)) & ut.Panel)

            End If

            ' ReDim leaves every element at zero, which the accumulation loop below relies on as
            ' its starting value.
            ReDim dum1(B.NodeCount)
            ReDim dum2(B.NodeCount)
            ReDim dum3(B.NodeCount)

            ' Taking the absolute value drops the sign of the horizontal coefficient. The
            ' direction is applied later, from side alone.
            ax = Math.Abs(GWS.EQ_ax)
            az = GWS.EQ_az

            hwhole = ax / (BinaryResources.GetDouble(9) - az)
            GAMW = BinaryResources.GetDouble(9)
            ' The effective unit weight is reduced by the vertical coefficient az before it scales
            ' the pressure.
            GAMW = BinaryResources.GetDouble(9) - az

            If side = -1 Then

                WPN = GWS.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))
                ' On the left side the surface is sampled at the wall's own X coordinate. igw is
                ' the node at that elevation, clamped so it never falls below the resource lower
                ' index.
                ZGWT = SurfaceCalculations.Y_SurfaceNoWalls(B.XCoordinate, GWS)
                igw = B.Find_iAtEL(ZGWT)
                igw = Math.Max(igw, BinaryResources.GetInt(1))
                ' aseep is the left-side at-rest profile difference between the last node and the
                ' water-table node.
                aseep = B.AtRestV(lay, wX) - B.AtRestV(igw, wX)
                If md = True Then
                    ec_.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, "hu = ", Math.Round(B.AtRestV(lay, wX), BinaryResources.GetInt(2)), ut.Grade)
                    ec_.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63044) & Math.Round(ZGWT, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59367), Math.Round(B.AtRestV(igw, wX), BinaryResources.GetInt(2)), ut.Grade)
                End If
                ' Example: aseep 8, ax 0.2 and GAMW 9 give DU2 = 8 × 0.2 × 9 = 14.4.
                DU2 = ((aseep * ax * GAMW))
                headRef = HeadGWT

            ElseIf side = BinaryResources.GetInt(0) Then
                ' The right side samples the surface one wall width further on (X + W) and uses
                ' the ResultsRa profile instead of AtRestV.
                ZGWT = SurfaceCalculations.Y_SurfaceNoWalls(B.XCoordinate + B.RES.W, GWS)
                igw = B.Find_iAtEL(ZGWT)
                igw = Math.Max(igw, BinaryResources.GetInt(1))
                aseep = B.ResultsRa(lay, wX) - B.ResultsRa(igw, wX)

                If md = True Then
                    ec_.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, "hu = ", Math.Round(B.ResultsRa(lay, wX), BinaryResources.GetInt(2)), ut.Grade)
                    ec_.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63044) & Math.Round(ZGWT, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59367), Math.Round(B.ResultsRa(igw, wX), BinaryResources.GetInt(2)), ut.Grade)
                End If
                DU2 = ((aseep * ax * GAMW))
                headRef = HeadGWM

            End If


            If md Then
                ' qr collects the parameter lines that Add_GenericEquations shows beside the
                ' expression u = γ*i*d.
                Dim qr$() = New String(BinaryResources.GetInt(15) - 1) {}
                qr(BinaryResources.GetInt(1)) = ec_.Return_OneParameter("HWT = " & GeometryHelpers.ConfigTextFour, "hu = ", "")
                qr(BinaryResources.GetInt(0)) = ec_.Return_OneParameter(TextDecoder.Decode("", 58699) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 63354) & Math.Round(ZGWT, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 59367), "")
                qr(BinaryResources.GetInt(3)) = ec_.Return_OneParameter("Slope", " ax = ", "")
                qr(BinaryResources.GetInt(2)) = ec_.Return_OneParameter("i", " EL=", "")
                ec_.Add_GenericEquations("Pervious Boundary", "u =γ*i*d", qr, Math.Round(DU2, BinaryResources.GetInt(2)), ut.Grade & " for kpa")
            End If

            Dim headTop As Double = Math.Max(headRef - B.RES.EL(lay), BinaryResources.GetDouble(8))
            Dim ztBot As Double = Math.Max(ZGWL_S - ZGWL, BinaryResources.GetDouble(8))
            Dim d_ As Double = BinaryResources.GetDouble(9)

            ' The same DU2 is added at each node in the loop range, so the increment is uniform
            ' below the water table rather than growing with depth.
            dum2(igw) = DU2
            For i = igw + BinaryResources.GetInt(0) To lay
                dum1(i) = dum1(i) + DU2
                dum2(i) = dum2(i) + DU2
            Next

            ' The last entry of dum2 and the first entry of dum1 are pinned to the floor constant
            ' before the clamp pass.
            dum2(lay) = BinaryResources.GetDouble(8)
            dum1(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
            ' The clamp keeps every stored value at or above the GetDouble(8) constant.
            For i = BinaryResources.GetInt(1) To lay
                dum1(i) = Math.Max(dum1(i), BinaryResources.GetDouble(8))
                dum2(i) = Math.Max(dum2(i), BinaryResources.GetDouble(8))
            Next
            If lay < B.NodeCount Then
                For i = lay + BinaryResources.GetInt(0) To B.NodeCount
                    dum1(i) = BinaryResources.GetDouble(8)
                    dum2(i) = BinaryResources.GetDouble(8)
                Next
            End If

            'PERVIOUS BOUNDARY: Calc of pressure points
            If side = BinaryResources.GetInt(0) Then
                ' On the side matching GetInt(0), the pressures are stored negated so that they
                ' act in the opposite direction to the other side.
                For i = BinaryResources.GetInt(1) To lay
                    B.EarthquakeAc(i, wX) = -dum1(i)
                    B.EarthquakeAd(i, wX) = -dum2(i)
                Next
            Else
                For i = BinaryResources.GetInt(1) To lay
                    B.EarthquakeAc(i, wX) = dum1(i)
                    B.EarthquakeAd(i, wX) = dum2(i)
                Next
            End If

            ' With EQ_Hexc set, the Ad value at the last node is reset to the floor constant, and
            ' any entries beyond lay are cleared.
            If GWS.EQ_Hexc = True Then
                B.EarthquakeAd(lay, wX) = BinaryResources.GetDouble(8)
                For i = lay + BinaryResources.GetInt(0) To B.NodeCount
                    If i <= B.NodeCount Then
                        B.EarthquakeAc(i, wX) = BinaryResources.GetDouble(8)
                        B.EarthquakeAd(i, wX) = BinaryResources.GetDouble(8)
                    End If
                Next

            End If
            ' EQ_Ubot is read back from EarthquakeAc at the last node, so this block must run
            ' after the arrays have been filled.
            Try
                GWS.EQ_Ztop = Math.Round(ZGWT, BinaryResources.GetInt(2))
                GWS.EQ_Zbot = Math.Round(B.RES.EL(lay), BinaryResources.GetInt(2))
                GWS.EQ_Utop = Math.Round(DU2, BinaryResources.GetInt(2))
                GWS.EQ_Ubot = Math.Round(B.EarthquakeAc(lay, wX), BinaryResources.GetInt(2))

            Catch ex As Exception
            End Try
            ' The report reads the rounded GWS values just stored, not the raw locals.
            If md = True Then
                ec_.Add_SimpleEqual("u_bot = ", TextDecoder.Decode("", 60370), Math.Round(GWS.EQ_Utop, BinaryResources.GetInt(2)), ut.Grade & TextDecoder.Decode("", 58580))
                ec_.Add_SimpleEqual(TextDecoder.Decode("", 60735), TextDecoder.Decode("", 60370), Math.Round(GWS.EQ_Ztop, BinaryResources.GetInt(2)), ut.Panel & TextDecoder.Decode("", 60236))
                ec_.Add_SimpleEqual("u_bot = ", TextDecoder.Decode("", 58766), Math.Round(GWS.EQ_Ubot, BinaryResources.GetInt(2)), ut.Grade & TextDecoder.Decode("", 59295))
                ec_.Add_SimpleEqual(TextDecoder.Decode("", 60735), TextDecoder.Decode("", 58766), Math.Round(GWS.EQ_Zbot, BinaryResources.GetInt(2)), ut.Panel & TextDecoder.Decode("", 61461))
            End If


        End Sub


    End Class

End Module
