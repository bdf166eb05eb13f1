''' <summary>
''' A modal picker for pipe sections. It fills a grid from the project's CSV table, converting
''' lengths and strengths when a row's unit code differs from the project's, and then shows itself.
''' The constructor blocks in ShowDialog until OK or Cancel hides the form. If OK was pressed, it
''' builds a section from the grid's current row, with area, inertia, moduli and radii computed from
''' diameter and thickness, and hands it back through RetVals. GetVALS is the shared flag that tells
''' the constructor which button ended the dialog.
''' </summary>
Public Class FRM_DuctileIronPiles

    ''' <summary>
    ''' Starts False and is set True only by the OK handler, so Cancel or closing the window leaves
    ''' the caller's RetVals untouched.
    ''' </summary>
    Public GetVALS As Boolean = False

    Friend Sub New(ByRef RetVals As SteelBeamXml.SteelBeamSection)

        InitializeComponent()

        UpdateDataGrid(PilesGrid, CountryLookup.Project3D.GeneralInfo)

        ' Both buttons Hide rather than close the form, so ShowDialog returns while the grid and
        ' its selection remain readable.
        Me.ShowDialog()


        If GetVALS Then
            'Return Vals
            RetVals = GridRowToBeam(PilesGrid.CurrentRow.Index, PilesGrid, CountryLookup.Project3D.GeneralInfo)
        End If


    End Sub

    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click

        ' Requiring a current row here lets the constructor read CurrentRow.Index without a
        ' further Nothing check.
        If PilesGrid.CurrentRow IsNot Nothing AndAlso PilesGrid.CurrentRow.Index >= 0 Then
            GetVALS = True
            Me.Hide()
        End If
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    Private Sub UpdateDataGrid(ByRef DataGRD As DataGridView, ByRef GenDATA As ProjectInfoHelper.ProjectInfo2)

        Dim TabFullPath As String = UnitConversions.ProjectFolder + "Pvc_DUCTILE_TABLES.CSV"

        If My.Computer.FileSystem.FileExists(TabFullPath) Then
            ' A fixed channel number is used, so any handle still open on it is closed first, and
            ' errors from that close are ignored.
            Dim file As Integer = 375
            Try
                FileClose(file)
            Catch ex As Exception
            End Try
            FileOpen(file, TabFullPath, OpenMode.Input)

            ' The first line is discarded as a header.
            LineInput(file)

            Dim Row As Integer = -1
            Do While Not EOF(file)
                Dim StrLINE As String = LineInput(file)
                Dim vals() As String = StrLINE.Split(CChar(","))
                If Not vals Is Nothing Then
                    ' Lines with four or fewer fields are skipped and do not advance Row, so Row
                    ' stays equal to the index of the grid row added below.
                    If vals.GetUpperBound(0) > 3 Then
                        Row += 1
                        Dim PipeUnit As Integer = CInt(vals(2))
                        Dim OD As Double = CDbl(vals(3))
                        Dim THK As Double = CDbl(vals(4))
                        Dim Fy As Double = CDbl(vals(5))
                        Dim E As Double = CDbl(vals(6))

                        ' Column 2 carries the row's unit code. For example, if Dx were 25.4, an
                        ' OD of 10 would become 254 before rounding to j digits.
                        If PipeUnit <> GenDATA.UnitSystem Then

                            Dim ConVals As UnitConversions.UnitConversion
                            ConVals = New UnitConversions.UnitConversion

                            ConVals = UnitConversions.DetermineUnitConvertor(2, GenDATA.UnitSystem)

                            OD = OD * ConVals.Dx
                            THK = THK * ConVals.Dx
                            Fy = Fy * ConVals.DensityFactor
                            E = E * ConVals.DensityFactor

                            OD = Math.Round(OD, ConVals.j)
                            THK = Math.Round(THK, ConVals.j)
                            E = Math.Round(E, ConVals.ModulusDigits)
                            Fy = Math.Round(Fy, ConVals.ModulusDigits)

                        End If

                        ' Columns 0 and 1 keep the CSV text as is, while columns 2 to 5 get the
                        ' possibly converted numbers.
                        DataGRD.Rows.Add()
                        DataGRD(0, Row).Value = vals(0)
                        DataGRD(1, Row).Value = vals(1)
                        DataGRD(2, Row).Value = OD
                        DataGRD(3, Row).Value = THK
                        DataGRD(4, Row).Value = Fy
                        DataGRD(5, Row).Value = E

                    End If
                End If
            Loop
            Try
                FileClose(file)
            Catch ex As Exception
            End Try

            ' Each header gets the project's unit label appended: Solvent for the modulus and
            ' yield columns, Finish for diameter and thickness.
            ModulusColumn.HeaderText = ModulusColumn.HeaderText + " (" + GenDATA.Solvent + ")"
            DiameterColumn.HeaderText = DiameterColumn.HeaderText + " (" + GenDATA.Finish + ")"
            ThicknessColumn.HeaderText = ThicknessColumn.HeaderText + " (" + GenDATA.Finish + ")"
            YieldColumn.HeaderText = YieldColumn.HeaderText + " (" + GenDATA.Solvent + ")"

        End If

    End Sub

    Private Function GridRowToBeam(ByRef RowNo As Integer,
                                   ByRef DataGRD As DataGridView, ByRef GenDATA As ProjectInfoHelper.ProjectInfo2) As SteelBeamXml.SteelBeamSection
        Dim PipeELe As SteelBeamXml.SteelBeamSection
        PipeELe = New SteelBeamXml.SteelBeamSection

        PipeELe.Name = DataGRD(0, RowNo).Value
        PipeELe.DES = PipeELe.Name
        ' A pipe is symmetric, so every y-axis property below copies its x-axis value.
        PipeELe.Type = 1
        PipeELe.D = DataGRD(2, RowNo).Value
        PipeELe.T = DataGRD(3, RowNo).Value
        PipeELe.tP = PipeELe.T  ' PIPE
        PipeELe.A = StrutFunctions.PipeA(PipeELe.D, PipeELe.T, GenDATA.Precision)
        PipeELe.Fy = DataGRD(4, RowNo).Value
        PipeELe.E = DataGRD(5, RowNo).Value
        PipeELe.Ixx = StrutFunctions.PipeI(PipeELe.D, PipeELe.T, GenDATA.Rounding)
        PipeELe.Iyy = PipeELe.Ixx
        PipeELe.Sxx = StrutFunctions.PipeSxx(PipeELe.D, PipeELe.T, GenDATA.Decimals)
        PipeELe.Syy = PipeELe.Sxx
        PipeELe.Zxx = StrutFunctions.PipeZ(PipeELe.D, PipeELe.T, GenDATA.Decimals)
        PipeELe.Zyy = PipeELe.Zxx
        PipeELe.J = StrutFunctions.PipeJ(PipeELe.D, PipeELe.tP, GenDATA.Alignment)
        ' The radius of gyration is sqrt(Ixx / A). Because rY equals rX, rT works out to rX times
        ' the square root of 2, for example 2 gives about 2.83.
        PipeELe.rX = Math.Sqrt(PipeELe.Ixx / PipeELe.A)
        PipeELe.rY = PipeELe.rX
        PipeELe.rT = Math.Sqrt(PipeELe.rX ^ 2 + PipeELe.rY ^ 2)

        ' Cw is taken as J scaled by 1.3.
        PipeELe.Cw = PipeELe.J * (1 + 0.30)

        Return PipeELe

    End Function

End Class
