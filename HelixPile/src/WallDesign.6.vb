Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Math
Imports MathNet.Numerics

Partial Module WallDesign

    Public Function SecantWall_MultiplePilesOffset(ByRef wall As Wall, ByRef Df_primo As Double, ByRef offset_out As Double) As Double
        '--------------------------------------------------------------------
        'Data una parete e identificata la condizione al contorno relativa
        'al numero di pali vuoti, calcola l'offset e l'interasse dei pistoni.
        '--------------------------------------------------------------------

        Dim offset As Double
        Dim interasse As Double
        ' Only two counts of empty piles are handled; for any other count, offset and interasse
        ' keep their default of 0, so 0 is returned and offset_out is set to 0.
        Select Case wall.Secant_NemptyPiles

            Case BinaryResources.GetInt(3)
                If wall.Secant_EmptyPile_Different = True Then
                    ' Df_primo is only used when the empty pile has its own size; otherwise the
                    ' spacing and offset come from wall.S alone.
                    offset = (BinaryResources.GetDouble(11) * wall.Secant_EmptyPile_Size + wall.Width - Df_primo) / BinaryResources.GetDouble(43)
                    ' Spacing is derived from the offset just computed, so the offset has to be
                    ' worked out first.
                    interasse = wall.Secant_EmptyPile_Size / BinaryResources.GetDouble(11) - offset / BinaryResources.GetDouble(11)

                Else
                    offset = (wall.Width * BinaryResources.GetDouble(43) - wall.S) / BinaryResources.GetDouble(43)
                    interasse = wall.S / BinaryResources.GetDouble(92)
                End If

            Case BinaryResources.GetInt(2)
                If wall.Secant_EmptyPile_Different = True Then
                    offset = (BinaryResources.GetDouble(43) * wall.Secant_EmptyPile_Size + wall.Width - Df_primo) / BinaryResources.GetDouble(15)
                    ' Spacing is derived from the offset just computed, so the offset has to be
                    ' worked out first.
                    interasse = wall.Secant_EmptyPile_Size - offset
                Else
                    offset = (BinaryResources.GetDouble(15) * wall.Width - wall.S) / BinaryResources.GetDouble(15)
                    interasse = wall.S / BinaryResources.GetDouble(15)
                End If
        End Select
        ' The offset is handed back through the ByRef argument, while the spacing is the
        ' function's return value.
        offset_out = offset
        Return interasse

    End Function
    Public Function SecantWall_Area(ByRef r As Double, ByRef interasse As Double, ByRef l As Double, ByRef npistoni As Integer) As Double
        '----------------------------------------------------------------------------------------------------
        '----------------------------------------------------------------------------------------
        ' FUNZIONE 2.4       Area di acciaio contenuta all'interno di una metà parete
        '
        ' Tipo Variabile: Function
        'Input:
        'r              Raggio del pistone           Tipo di variabile: Double
        'interasse      Interasse tra pistoni        Tipo di variabile: Double
        'l              Discriminante                Tipo di variabile: Double
        'npistoni       Numero di pistoni            Tipo di variabile: intero
        ' 
        'Organizzazione del calcolo:
        '
        'Caso 1: l - r <= interasse*n            <-->    c'è intersezione 
        'Caso 2: l - r > interasse*n             <-->    non c'è intersezione
        Dim risultato As Double

        ' Overlap areas are subtracted only in this branch; when l - r exceeds the span of all
        ' pistons, the circle terms stand alone.
        If l - r <= (interasse * npistoni) Then

            risultato = BinaryResources.GetDouble(10) * Pow(r, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15) + npistoni * BinaryResources.GetDouble(10) * Pow(interasse, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15)

            '-------------------------------------
            Dim Alfa As Double = (r + ((npistoni) * interasse) - l) / (npistoni + BinaryResources.GetInt(0))


            '---------------------------
            risultato = risultato - BinaryResources.GetDouble(11) * GeometryHelpers.Area_InteresectionCircles(r, interasse, BinaryResources.GetDouble(17) * (r + interasse) - Alfa)


            '--------------------
            risultato -= (npistoni - BinaryResources.GetInt(0)) * GeometryHelpers.Area_InteresectionCircles(interasse, interasse, interasse - Alfa)
            '-------------------------------------------------------
        Else

            ' Same expression as the circle terms in the overlapping branch; change both together.
            risultato = BinaryResources.GetDouble(10) * Pow(r, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15) + npistoni * BinaryResources.GetDouble(10) * Pow(interasse, BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15)


        End If
        Return risultato
    End Function


    Public Function FindMaxTotalLateralStress(ByRef [type] As WallAnalysis.WallSolver) As Double
        '----------------------------------------------------------------------------------------
        '2.4.3.3 - FUNZIONE         Calcola lo stress laterale totale massimo
        '
        '   Tipo Variabile: Function
        'Output
        '   -   maxTotSigma         massimo stress laterale totale     (DOUBLE)
        '-----------------------------------------------------------------------------------------
        Dim maxTotSigma As Double

        ' With no stages in ActiveFlags the result is 0, and because the running maximum starts at
        ' 0, negative stage values never bring it below 0.
        For i As Integer = BinaryResources.GetInt(1) To [type].ActiveFlags.GetUpperBound(BinaryResources.GetInt(1))
            maxTotSigma = Math.Max(maxTotSigma, FindMaxTotalLateralStress([type], i, BinaryResources.GetInt(1) <> 0, BinaryResources.GetDouble(8)))
        Next

        Return maxTotSigma

    End Function

    Public Function FindMaxTotalLateralStress(ByRef [type] As WallAnalysis.WallSolver, ByVal stage As Integer, ByVal limitToElevation As Boolean, ByVal elevation As Double) As Double
        ' The largest lateral pressure on the wall at one stage; with limitToElevation only the
        ' nodes at or above the elevation (the excavation level or active wall bottom) count.
        Dim maxTotSigma As Double
        Dim found As Boolean = False

        For j As Integer = 0 To [type].RES.EL.GetUpperBound(0)
            If limitToElevation AndAlso [type].RES.EL(j) < elevation Then Continue For
            If Not found OrElse [type].RES.Pressure(j, stage) > maxTotSigma Then
                maxTotSigma = [type].RES.Pressure(j, stage)
                found = True
            End If
        Next

        Return maxTotSigma

    End Function


End Module
