Imports Elegant.Ui.Ribbon
Imports DevExpress.Utils.Menu
Imports Elegant.Ui

Imports OpenTK
Imports Newtonsoft.Json
Imports System.Runtime.CompilerServices
Imports GMap.NET.MapProviders

Partial Module WaveAnalysisModule
    Partial Public Class WaveAnalysisSettings
        ''' <summary>
        ''' Const members are implicitly Shared in Visual Basic, so these are read through the class
        ''' name and take Integer type from their literals.
        ''' </summary>
        Public Const ModeTwo = 2, ModeThree = 3, ModeFour = 4
        Public Const ModeSix = 6
        ''' <summary>
        ''' Return Mood Degree
        ''' </summary> 
        Public Function PROVERBS_METHOD(ByRef Location As Integer, ByRef Stages As SummaryTableBuilder.DesignSection, ByRef Footing As FootingModule.Footing, ByRef MinY_Cross As Double, ByRef MaxY_Cross As Double, ByRef Figure As FormulaFormatting.FractionBuilder, ByRef SoilDegree As Integer, ByRef PList As List(Of SlabReinforcement.SlabPoint)) As Integer

            ' Picks a result code from thresholds on A = BermW / Z1 and B = Hs1 / Z1, and in one
            ' branch on C = DeltaX / N1. Each intermediate value goes to Figure first, so the
            ' report reads in calculation order. Location must be a valid index into
            ' Stages.Stages.
            Dim L2 As StageListHelpers.StageSettings = Stages.Stages(Location)
            Dim y_bed As Double = SurfaceCalculations.Y_SurfaceNoWalls(Footing.CenterX, L2)
            Dim AtHeight As Double, AtWigth As Double, AtSpase As Double
            ' Returns -1 before anything reaches Figure when MinY_Cross lies less than the index-8
            ' limit above the bed level under the footing centre.
            If MinY_Cross - y_bed < BinaryResources.GetDouble(8) Then
                Return -1
            End If
            GeometryHelpers.ToRadians(BETA)

            Figure.Add_SimpleText(TextDecoder.Decode("ادامه در جداول تجربی به شرح زیر عمل می شود", 63368))
            ' The cross position comes from the point at index GetInt(1). When SoilDegree exceeds
            ' that same value, it comes instead from the point GetInt(0) back from the end, so
            ' PList must hold enough points for either lookup.
            Dim x_cross As Double = PList(BinaryResources.GetInt(1)).X
            If SoilDegree > BinaryResources.GetInt(1) Then
                x_cross = PList(PList.Count - BinaryResources.GetInt(0)).X
            End If
            Dim Hs1 As Double = Hsi
            ' AtHeight, AtWigth and AtSpase are declared without values and read only after this
            ' call. DeltaX and Z1 therefore use whatever this call leaves in them, or the Double
            ' default 0 if it sets none.
            Dim BermW As Double = Return_BermHeightAndBaseWidth(L2, SoilDegree, AtHeight, AtWigth, AtSpase, Stages.ProjectInfo, Location, x_cross)
            ' With AtSpase 1.5 and AtHeight 2.5, DeltaX is the index-17 factor times 4.
            Dim DeltaX As Double = BinaryResources.GetDouble(17) * (AtSpase + AtHeight)
            ' AtWigth serves as the horizontal position where the general surface of this stage is
            ' sampled, and Z1 is MinY_Cross measured above that surface.
            Dim Z1 As Double = MinY_Cross - SurfaceCalculations.Y_SurfaceGeneral(Location, AtWigth, Stages)

            ' Rounding to GetInt(2) digits is for display only; the ratios below use the unrounded
            ' values.
            Figure.Add_SimpleEqual(TextDecoder.Decode("Z1", 62466), TextDecoder.Decode("=", 57841), Math.Round(Z1, BinaryResources.GetInt(2)), Stages.ProjectInfo.pan & TextDecoder.Decode("متر", 61377))

            Figure.Add_SimpleEqual(TextDecoder.Decode("Hb", 62466), TextDecoder.Decode("=", 57567), Math.Round(BermW, BinaryResources.GetInt(2)), Stages.ProjectInfo.pan & TextDecoder.Decode("متر", 57892))

            Figure.Add_SimpleEqual(TextDecoder.Decode("Hs1", 63568), TextDecoder.Decode("=", 61170), Math.Round(Hs1, BinaryResources.GetInt(2)), Stages.ProjectInfo.pan & TextDecoder.Decode("متر", 59905))

            Figure.Add_SimpleEqual(TextDecoder.Decode("ΔH", 57567), TextDecoder.Decode("=", 60941), Math.Round(AtSpase, BinaryResources.GetInt(2)), Stages.ProjectInfo.pan & TextDecoder.Decode("متر", 60995))

            Figure.Add_SimpleEqual(TextDecoder.Decode("ΔY", 57567), TextDecoder.Decode("=", 63460), Math.Round(AtSpase, BinaryResources.GetInt(2)), Stages.ProjectInfo.pan & TextDecoder.Decode("متر", 62124))

            Figure.Add_FractionTwoByOne(TextDecoder.Decode("ΔY", 57567), TextDecoder.Decode("", 57520), TextDecoder.Decode("ΔH", 57567), TextDecoder.Decode("+", 60941), "", TextDecoder.Decode("t", 61617), TextDecoder.Decode("(7.5 H", 63460), "", TextDecoder.Decode("+", 59578), "",
                                         "", Math.Round(DeltaX, BinaryResources.GetInt(2)), Stages.ProjectInfo.pan & TextDecoder.Decode("متر", 57804))

            ' Double division turns a Z1 of 0 into an infinite or NaN ratio instead of an
            ' exception. For example, BermW 3, Hs1 1.2 and Z1 6 give A 0.5 and B 0.2.
            Dim A As Double = BermW / Z1
            Dim B As Double = Hs1 / Z1


            Figure.Add_FractionSimple(TextDecoder.Decode("Hb", 62466), TextDecoder.Decode("/", 61132), "", TextDecoder.Decode("Z", 62466), TextDecoder.Decode("", 57567), "", "", TextDecoder.Decode("", 62466), TextDecoder.Decode("", 57841), "", "", Math.Round(A, BinaryResources.GetInt(2)), "")

            Figure.Add_FractionSimple(TextDecoder.Decode("Hs1", 63568), TextDecoder.Decode("/", 59300), "", TextDecoder.Decode("Z", 62466), TextDecoder.Decode("", 61170), "", "", TextDecoder.Decode("", 62466), TextDecoder.Decode("", 57841), "", "", Math.Round(B, BinaryResources.GetInt(2)), "")
            ' ResultDegree and ResultDegree2 read the same index, so they hold the same code.
            Dim ResultDegree As Integer = BinaryResources.GetInt(18), ResultDegree2 As Integer = BinaryResources.GetInt(18), ResultDegree3 As Integer = BinaryResources.GetInt(19), ResultDegree4 As Integer = BinaryResources.GetInt(25)
            ' At or under the index-5 limit only B decides, and no wave length is computed on this
            ' path.
            If A <= BinaryResources.GetDouble(5) Then
                If B < BinaryResources.GetDouble(103) Then
                    Figure.Add_SimpleText(TextDecoder.Decode("بنابراین", 57831))
                    Return ResultDegree
                Else
                    Figure.Add_SimpleText(TextDecoder.Decode("بنابراین", 58500))
                    Return ResultDegree3
                End If
            Else
                Figure.Add_SimpleText(TextDecoder.Decode("طول مسیر نفوذ موج بزرگ از  ۱۰ متر است و می بایست پس از حداقل پایداری 
 برطبق مرجع[۲] از طریق جدول ۲۳ تعداد پایه های شمع کوبیده شده جهت برآورد فشار موج 
  بدست آید", 59864))
                ' A at or above the index-247 limit ends with -1. Below it, N1 is computed and A
                ' is then split at the index-111 limit.
                If A >= BinaryResources.GetDouble(247) Then
                    Figure.Add_SimpleText(TextDecoder.Decode("بنابراین", 57490))
                    Return -1
                Else
                    ' N1 feeds only C, but this call runs on every path from here and receives
                    ' Figure, so anything it adds comes before the classification text.
                    Dim N1 As Double = ReturnWaveLength(WaveLengthMethod, Stages.ProjectInfo, Figure)
                    If A < BinaryResources.GetDouble(111) Then
                        Figure.Add_SimpleText(TextDecoder.Decode("در نتیجه", 59776))

                        ' The ElseIf below turns the negated comparison into 1 or 0 and compares
                        ' that with GetInt(1). And evaluates both sides, so the branch needs that
                        ' match and also B under the index-111 limit.
                        If B < BinaryResources.GetDouble(82) Then
                            Figure.Add_SimpleText(TextDecoder.Decode("پس درجه یک قابل قبول است.", 62416))
                            Return ResultDegree
                        ElseIf If(Not (B >= BinaryResources.GetDouble(82)), 1, 0) = BinaryResources.GetInt(1) And B < BinaryResources.GetDouble(111) Then
                            Figure.Add_SimpleText(TextDecoder.Decode("پس درجه سه قابل قبول است.", 58624))
                            Return ResultDegree3
                        Else
                            Figure.Add_SimpleText(TextDecoder.Decode("پس دستگاهی قابل قبول نیست.", 61540))
                            Return -1
                        End If
                    Else
                        Figure.Add_SimpleText(TextDecoder.Decode("چون", 62416))

                        If B < BinaryResources.GetDouble(82) Then
                            Figure.Add_SimpleText(TextDecoder.Decode("درجه دو قابل قبول است، زیرا", 62596))
                            Return ResultDegree2
                        ElseIf If(Not (B >= BinaryResources.GetDouble(82)), 1, 0) = BinaryResources.GetInt(1) And B < BinaryResources.GetDouble(111) Then
                            ' DeltaX 12 and N1 48 give C 0.25, which the index-469 and index-22
                            ' limits place into ResultDegree2, ResultDegree3 or ResultDegree4.
                            Dim C As Double = DeltaX / N1

                            Figure.Add_FractionSimple(TextDecoder.Decode("L", 57567), TextDecoder.Decode("=", 63536), "", TextDecoder.Decode("Δx", 57567), TextDecoder.Decode("", 57520), "", "", TextDecoder.Decode("", 63405), TextDecoder.Decode("", 57541), "", "", Math.Round(C, BinaryResources.GetInt(2)), TextDecoder.Decode("متر", 59838))
                            If C <= BinaryResources.GetDouble(469) Then
                                Figure.Add_SimpleText(TextDecoder.Decode("پس درجه دو قابل قبول است.", 58851))
                                Return ResultDegree2
                            ElseIf C > BinaryResources.GetDouble(469) And If(Not (C <= BinaryResources.GetDouble(22)), 1, 0) = BinaryResources.GetInt(1) Then
                                Figure.Add_SimpleText(TextDecoder.Decode("پس درجه سه قابل قبول است.", 61159))
                                Return ResultDegree3
                            ElseIf C > BinaryResources.GetDouble(22) Then
                                Figure.Add_SimpleText(TextDecoder.Decode("پس دستگاهی قابل قبول نیست.", 60109))
                                Return ResultDegree4
                            End If

                        ElseIf B >= BinaryResources.GetDouble(111) Then
                            Figure.Add_SimpleText(TextDecoder.Decode("پس دستگاهی قابل قبول نیست.", 59933))

                            Return ResultDegree4
                        End If
                    End If
                End If
            End If
            ' Nothing converts to 0 for this Integer return; it is reached only when no branch
            ' above has returned.
            Return Nothing
        End Function
    End Class

End Module
