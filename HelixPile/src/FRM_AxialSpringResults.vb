' Modal dialog that shows, for one design section and stage, the results of the section's first
' anchor in three table-and-chart pairs: axial springs, lateral p-y curves and plates. The
' constructor fills the design-section combo, sets the unit-labelled axis titles, selects the
' requested section and stage, and then blocks in ShowDialog. Changing the section refills the
' stage combo and selects stage 0. Changing the stage refills the tables and redraws the spring
' chart. Clicking a grid redraws its chart with only the rows ticked in column 0, and every curve
' builder draws its colour and marker from two counters shared by all three charts. Ctrl+C on the
' lateral chart, or the Copy button, puts the ticked lateral curves on the clipboard as
' tab-separated text.
Partial Public Class FRM_AxialSpringResults


    ''' <summary>
    ''' Curve counter shared by every curve builder. It starts at -1 and is incremented before use,
    ''' so the first curve gets 0. It sets the red component (times 26) and the marker symbol, and
    ''' it goes back to 0 right after it reaches 22. It is never reset by clearing a chart, so a
    ''' curve's style depends on how many curves were drawn before it on any chart.
    ''' </summary>
    Private SEL_GRAPH_index As Integer = -1
    ''' <summary>
    ''' Second shared counter, also incremented before use. It sets the green component (times 5)
    ''' and the blue component, and it goes back to 0 once it passes 54.
    ''' </summary>
    Private seed2 As Integer
    ''' <summary>
    ''' Set by KeyDown on the lateral chart for the Shift or Control keys and cleared by KeyUp or by
    ''' the clipboard export. A C key press while it is set starts the export.
    ''' </summary>
    Public control_pressed As Boolean = False


    ''' <summary>
    ''' Inizializza il form dei risultati delle molle assiali
    ''' </summary>
    ''' <param name="nD1"></param>
    ''' <param name="MyN"></param>
    ''' <remarks></remarks>
    Sub New(ByRef nD1 As Integer, ByRef MyN As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AddHandler StageBox.SelectedIndexChanged, AddressOf CBX_Stage_SelectedIndexChanged

        ' Column 3 shows the soil layer's elastic modulus and column 4 the last P value of the
        ' spring curve, so the headers take their unit labels from the project's general info.
        ResultsGrid.Columns(3).HeaderText = "Youngs [" & CountryLookup.GeneralInfo().l & "]"
        ResultsGrid.Columns(4).HeaderText = "Raw Load [" & CountryLookup.GeneralInfo().b & "]"
        ' The section combo must be filled before its SelectedIndex is set below, so nD1 must be a
        ' valid index into Project3D.DesignSections.
        UpdateDS(CountryLookup.Project3D.DesignSections)

        ' With the axial-on-X box unticked, settlements run down the vertical axis, so the axis is
        ' reversed to put larger settlements lower. CHK_AxialOnX_Click flips this setting together
        ' with the titles.
        StageChart.GraphControl.GraphPane.YAxis.Scale.IsReverse = True

        StageChart.GraphControl.GraphPane.XAxis.Title.Text = "Spring Safety Factor FS [" & CountryLookup.GeneralInfo().b & "]"
        StageChart.GraphControl.GraphPane.YAxis.Title.Text = "Settlements Z [" & CountryLookup.GeneralInfo().d & "]"

        LateralChart.GraphControl.GraphPane.XAxis.Title.Text = "Spring Safety Factor FS [" & CountryLookup.GeneralInfo().pan & "]"
        LateralChart.GraphControl.GraphPane.YAxis.Title.Text = "Settlements Z [" & CountryLookup.GeneralInfo().b & "]"

        ' Setting the index fires CBX_DES_SelectedIndexChanged. That handler refills StageBox and
        ' selects stage 0, which already fills the tables once.
        DesignSectionBox.SelectedIndex = nD1
        ' Selecting MyN fires the stage handler again, so the tables and the spring chart show the
        ' requested stage. MyN must be less than the number of stages in section nD1.
        StageBox.SelectedIndex = MyN


        ' ShowDialog runs inside the constructor, so New returns only after the user closes the
        ' dialog.
        ShowDialog()

    End Sub

    ''' <summary>
    ''' Aggiorna la griglia dati delle molle assiali (per progressione)
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="MyTable"></param>
    ''' <remarks></remarks>
    Private Sub UpdateDGV_PY(ByRef a As MOD_HelicalPileResults.StressPoint, ByRef MyTable As DataGridView)

        MyTable.Rows.Clear()

        ' Row i of the grid matches index i of Z, SL and AxialSpring. UpdateMyGraph depends on
        ' this when it reads the tick in row k to decide whether to plot spring k.
        If a.AxialSpring Is Nothing = False AndAlso
           a.AxialSpring.Count >= 0 Then
            For i = 0 To a.AxialSpring.Count - 1
                ResultsGrid.Rows.Add()

                ResultsGrid.Rows(i).HeaderCell.Value = i
                ' Every row starts unticked. UpdateMyGraph plots a spring only when column 0 of
                ' its row reads "1".
                ResultsGrid(0, i).Value = 0
                ResultsGrid(1, i).Value = Math.Round(a.Z(i), 2)
                ResultsGrid(2, i).Value = a.SL(i).Name
                ResultsGrid(3, i).Value = Math.Round(a.SL(i).ElasticModulus, CountryLookup.Project3D.GeneralInfo.RoundingDigits)

                'qui calcolo il fattore di sicurezza come l'integrale della linea di risposta...
                Try
                    ' The last element of the spring's P array is shown with one more digit than
                    ' the project rounding. If the array is empty, GetUpperBound gives -1 and the
                    ' indexing throws, and any such failure is shown as "err" instead.
                    ResultsGrid(4, i).Value = Math.Round(a.AxialSpring(i).P(a.AxialSpring(i).P.GetUpperBound(0)), CountryLookup.Project3D.GeneralInfo.RoundingDigits + 1)
                Catch ex As Exception
                    ResultsGrid(4, i).Value = "err"
                End Try

            Next
        End If


    End Sub

    ''' <summary>
    ''' Aggiorna la tabella delle curve p-y su ogni piano dello spring
    ''' </summary>
    ''' <param name="a"></param>
    ''' <remarks></remarks>
    Private Sub UpdateDGV_PY_LAT(ByRef a() As MOD_HelicalPileResults.PYresponse)

        ' The rows are rebuilt from scratch. Row i matches PYCurves2(i), which both
        ' UpdateMyGraph_lat and pastetoClipboard_Lat rely on by index.
        LateralGrid.Rows.Clear()

        If a Is Nothing = False AndAlso a.Count > 0 Then
            For i = 0 To a.Count - 1
                LateralGrid.Rows.Add()
                LateralGrid.Rows(i).HeaderCell.Value = i
                ' Column 0 starts at 0. The lateral chart and the clipboard export take only rows
                ' whose column 0 reads "1".
                LateralGrid.Item(0, i).Value = 0
                LateralGrid.Item(1, i).Value = Math.Round(a(i).POS, 2)
            Next
        End If

    End Sub

    ''' <summary>
    ''' Aggiorna il report dei risultati dello spring corrente
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub UpdateMyTable(ByRef a As SummaryTableBuilder.DesignSection, ByRef b As Integer)

        ' Only ResultsGrid is cleared here. The lateral and plate grids are cleared inside their
        ' own fill methods, which run only when the stage is calculated.
        ResultsGrid.Rows.Clear()
        If (a.Stages(b).IsCalculated = True) Then
            ' All results come from anchor 0 of the section. StressPoints is indexed by stage, so
            ' each stage has its own set of springs.
            UpdateDGV_PY(a.Anchors3(0).MyRes.StressPoints(b), ResultsGrid)
            ' The lateral curves are not indexed by stage, so the same PYCurves2 rows are listed
            ' whatever stage is selected.
            UpdateDGV_PY_LAT(a.Anchors3(0).MyRes.PYCurves2)
            ' The stage index is passed on so that each plate row shows the soil layer and the
            ' curve of that stage.
            UpdateDGV_PLATES(a.Anchors3(0).MyRes, PlatesGrid, b)
        End If

    End Sub

    ''' <summary>
    ''' Riempie il combo delle design sections
    ''' </summary>
    ''' <param name="a"></param>
    ''' <remarks></remarks>
    Private Sub UpdateDS(ByRef a() As SummaryTableBuilder.DesignSection)
        ' Items are added in array order, so the combo's SelectedIndex can be used directly as an
        ' index into Project3D.DesignSections by every handler.
        For i = 0 To a.GetUpperBound(0)
            DesignSectionBox.Items.Add(a(i).Name)
        Next
    End Sub


    ''' <summary>
    ''' Evento: aggiorna grafin e stages al cambiamento della design section
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub CBX_DES_SelectedIndexChanged(a As Object, b As EventArgs) Handles DesignSectionBox.SelectedIndexChanged
        If (DesignSectionBox.SelectedIndex < 0) Then Exit Sub 'altrimenti va in avaria al caricametno del modello
        ' The stage list depends on the section, so it is rebuilt before any stage is selected.
        UpdateSTG(CountryLookup.Project3D.DesignSections(DesignSectionBox.SelectedIndex))
        ' Selecting stage 0 fires the stage handler, which refreshes the tables and the chart.
        ' This needs the section to have at least one stage.
        StageBox.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Evento: aggiorna tabelle e grafico al cambiamento dello stage
    ''' </summary>
    Private Sub CBX_Stage_SelectedIndexChanged(sender As Object, e As EventArgs)
        ' StageBox.Items.Clear in UpdateSTG sets the index to -1 and can fire this handler, and
        ' the guard stops the refresh in that case.
        If DesignSectionBox.SelectedIndex < 0 OrElse StageBox.SelectedIndex < 0 Then Exit Sub
        ' The tables are filled before the chart is drawn because UpdateMyGraph reads the ticks
        ' from ResultsGrid. Refilling the tables resets every tick to 0, so after a stage change
        ' the chart starts out empty.
        UpdateMyTable(CountryLookup.Project3D.DesignSections(DesignSectionBox.SelectedIndex), StageBox.SelectedIndex)
        UpdateMyGraph(CountryLookup.Project3D.DesignSections)
    End Sub

    ''' <summary>
    ''' Aggiorna gli stages
    ''' </summary>
    ''' <param name="a"></param>
    ''' <remarks></remarks>
    Private Sub UpdateSTG(ByRef a As SummaryTableBuilder.DesignSection)
        ' Clearing the items drops the selection to -1. The selection handler guards against that
        ' value.
        StageBox.Items.Clear()
        For i = 0 To (a.Stages().Count - 1)
            StageBox.Items.Add(a.Stages(i).Name)
        Next
    End Sub

    ''' <summary>
    ''' Evento: aggiorna grafico al click sulla tabella piastre
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub DGV_PLATES_CellMouseClick(ByVal a As Object, ByVal b As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles PlatesGrid.CellMouseClick
        ' Any click in the plate grid redraws the plate chart, so a tick changed by that click is
        ' read on the next redraw.
        UpdateMyGraphPlates(CountryLookup.Project3D.DesignSections)
    End Sub

    ''' <summary>
    ''' Evento: aggiorna grafico al click sulla tabella molle
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub DGV_CellMouseClick(ByVal a As Object, ByVal b As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles ResultsGrid.CellMouseClick
        ' The whole spring chart is cleared and rebuilt from the current ticks, not just the
        ' clicked row.
        UpdateMyGraph(CountryLookup.Project3D.DesignSections)
    End Sub

    ''' <summary>
    ''' Evento: aggiorna grafico al click sulla tabella laterale
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub DGV_lat_CellMouseClick(ByVal a As Object, ByVal b As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles LateralGrid.CellMouseClick
        ' The lateral chart is rebuilt from LateralGrid's column 0 on every cell click.
        UpdateMyGraph_lat(CountryLookup.Project3D.DesignSections)
    End Sub

    ''' <summary>
    ''' Aggiorna le curve p-y delle molle sul grafico
    ''' </summary>
    ''' <param name="a"></param>
    ''' <remarks></remarks>
    Private Sub UpdateMyGraph(ByRef a() As SummaryTableBuilder.DesignSection)

        ' Both indices come from the combos and are used unchecked, so both combos need a valid
        ' selection before this runs.
        Dim MyDesign As Integer = DesignSectionBox.SelectedIndex
        Dim MyStage As Integer = StageBox.SelectedIndex

        ' Clearing first means the chart always shows exactly the ticked springs of the current
        ' stage.
        StageChart.clearCurves()

        ' The check is made on the section's IsCalculated flag, while UpdateMyTable checks the
        ' stage's own flag.
        If a(MyDesign).IsCalculated = True Then

            ' Both branches plot the same springs. UpdateMyGraphsPY passes y before P and
            ' UpdateMyGraphsYP passes P before y, which swaps the curve's axes to match the titles
            ' set in CHK_AxialOnX_Click.
            If AxialOnXCheck.Checked = True Then

                'plotto la linea dei p vs y
                For k = 0 To a(MyDesign).Anchors3(0).MyRes.StressPoints(MyStage).Z.Count - 1
                    If ResultsGrid(0, k).Value = "1" Then
                        ' The legend label is the soil layer name followed by the depth rounded to
                        ' 2 decimals, for example "Clay z=3.25".
                        Dim c As String = a(MyDesign).Anchors3(0).MyRes.StressPoints(MyStage).SL(k).Name & " z=" & Math.Round(a(MyDesign).Anchors3(0).MyRes.StressPoints(MyStage).Z(k), 2)
                        UpdateMyGraphsPY(a(MyDesign).Anchors3(0).MyRes.StressPoints(MyStage).AxialSpring(k), c)
                    End If
                Next

                StageChart.GraphControl.GraphPane.YAxis.Scale.MaxAuto = True
                StageChart.GraphControl.GraphPane.XAxis.Scale.MaxAuto = False
                ' With the box ticked, the horizontal range is fixed from 0 to the stage's
                ' Settlement_Ymax while the vertical maximum scales automatically.
                StageChart.GraphControl.GraphPane.XAxis.Scale.Min = 0
                StageChart.GraphControl.GraphPane.XAxis.Scale.Max = a(MyDesign).Stages(MyStage).GeneralInfo.Settlement_Ymax

            Else

                'plotto la linea dei p vs y
                For k = 0 To a(MyDesign).Anchors3(0).MyRes.StressPoints(MyStage).Z.Count - 1
                    If ResultsGrid(0, k).Value = "1" Then
                        Dim c As String = a(MyDesign).Anchors3(0).MyRes.StressPoints(MyStage).SL(k).Name & " z=" & Math.Round(a(MyDesign).Anchors3(0).MyRes.StressPoints(MyStage).Z(k), 2)
                        UpdateMyGraphsYP(a(MyDesign).Anchors3(0).MyRes.StressPoints(MyStage).AxialSpring(k), c)
                    End If
                Next

                StageChart.GraphControl.GraphPane.XAxis.Scale.MaxAuto = True
                StageChart.GraphControl.GraphPane.YAxis.Scale.MaxAuto = False
                ' With the box unticked, the vertical axis is fixed from 0 to Settlement_Ymax,
                ' shown reversed by the constructor setting, and the horizontal maximum scales
                ' automatically.
                StageChart.GraphControl.GraphPane.YAxis.Scale.Min = 0
                StageChart.GraphControl.GraphPane.YAxis.Scale.Max = a(MyDesign).Stages(MyStage).GeneralInfo.Settlement_Ymax
                StageChart.GraphControl.GraphPane.YAxis.Scale.MajorUnit = ZedGraph.DateUnit.Month
                StageChart.GraphControl.GraphPane.YAxis.Scale.MinorUnit = ZedGraph.DateUnit.Year

            End If

        End If

    End Sub

    ''' <summary>
    ''' Aggiorna le curve y-p delle molle su piano laterale
    ''' </summary>
    ''' <param name="a"></param>
    ''' <remarks></remarks>
    Private Sub UpdateMyGraph_lat(ByRef a() As SummaryTableBuilder.DesignSection)

        Dim MyDesign As Integer = DesignSectionBox.SelectedIndex
        Dim MyStage As Integer = StageBox.SelectedIndex

        ' Only the lateral chart is cleared. The curves are redrawn from the ticks in LateralGrid.
        LateralChart.clearCurves()

        If a(MyDesign).IsCalculated = True Then

            'plotto la linea dei p vs y
            For k = 0 To a(MyDesign).Anchors3(0).MyRes.PYCurves2.Count - 1
                If LateralGrid.Item(0, k).Value = "1" Then
                    ' The legend name is taken from the stage's stress point SL(k) at the same
                    ' index k as the lateral curve.
                    Dim c As String = a(MyDesign).Anchors3(0).MyRes.StressPoints(MyStage).SL(k).Name & " - Y=" & Math.Round(a(MyDesign).Anchors3(0).MyRes.PYCurves2(k).POS, 2)
                    UpdateMyGraphsPY_lat(a(MyDesign).Anchors3(0).MyRes.PYCurves2(k), c)
                End If
            Next

            'une volta definita la geometria delle curve, faccio l'update anche dei grafici
            StageChart.GraphControl.GraphPane.YAxis.Scale.MaxAuto = True
            StageChart.GraphControl.GraphPane.XAxis.Scale.MaxAuto = True

        End If

    End Sub

    ''' <summary>
    ''' Aggiorna le curve p-y delle molle
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub UpdateMyGraphsYP(ByRef a As MOD_HelicalPileResults.PYresponse, ByRef b As String)

        ' Empty curves are skipped, so the shared counters advance only for curves that are
        ' actually drawn.
        If a.P.Count > 0 Then

            Dim MyString As String = b
            Dim MyColor As Color

            ' Worked values from a fresh form: the first curve gets the counters 0 and 1, giving
            ' the colour (0, 5, 1) and marker 0. The second curve gets 1 and 2, giving (26, 10, 2)
            ' and marker 1.
            Me.SEL_GRAPH_index += 1
            Me.seed2 += 1
            If Me.seed2 > 54 Then Me.seed2 = 0
            MyColor = Color.FromArgb(Me.SEL_GRAPH_index * 26, Me.seed2 * 5, Me.seed2)
            If Me.SEL_GRAPH_index = 22 Then Me.SEL_GRAPH_index = 0

            ' P is passed before y here, the reverse of UpdateMyGraphsPY, which is how the two
            ' spring-chart orientations differ.
            Dim myCurve1 As New correlationControl.GraphCurve(MyString, MyColor, a.P, a.y)
            myCurve1.ShowMarker = True
            ' The symbol is read after the wrap at 22, so the curve that brings the counter to 22
            ' gets marker 0.
            myCurve1.Symbol = Me.SEL_GRAPH_index

            'Aggiungo al grafico 
            StageChart.addCurve(myCurve1, True)

        End If
    End Sub

    ''' <summary>
    ''' Aggiorna le curve p-y delle molle
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub UpdateMyGraphsPY(ByRef a As MOD_HelicalPileResults.PYresponse, ByRef b As String)

        ' Same guard as in UpdateMyGraphsYP: a curve with no P values adds nothing and uses no
        ' colour step.
        If a.P.Count > 0 Then

            Dim MyString As String = b
            Dim MyColor As Color

            Me.SEL_GRAPH_index += 1
            Me.seed2 += 1
            If Me.seed2 > 54 Then Me.seed2 = 0
            MyColor = Color.FromArgb(Me.SEL_GRAPH_index * 26, Me.seed2 * 5, Me.seed2)
            If Me.SEL_GRAPH_index = 22 Then Me.SEL_GRAPH_index = 0

            ' y is passed before P. UpdateMyGraph uses this builder when the axial-on-X box is
            ' ticked.
            Dim myCurve1 As New correlationControl.GraphCurve(MyString, MyColor, a.y, a.P)
            myCurve1.ShowMarker = True
            myCurve1.Symbol = Me.SEL_GRAPH_index

            'Aggiungo al grafico 
            StageChart.addCurve(myCurve1, True)

        End If
    End Sub

    ''' <summary>
    ''' Aggiorna le curve p-y piano laterale
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub UpdateMyGraphsPY_lat(ByRef a As MOD_HelicalPileResults.PYresponse, ByRef b As String)

        ' This builder is the same as UpdateMyGraphsPY except that it draws on LateralChart. It
        ' shares the same counters, so lateral colours continue from the spring chart's sequence.
        If a.P.Count > 0 Then

            Dim MyString As String = b
            Dim MyColor As Color

            Me.SEL_GRAPH_index += 1
            Me.seed2 += 1
            If Me.seed2 > 54 Then Me.seed2 = 0
            MyColor = Color.FromArgb(Me.SEL_GRAPH_index * 26, Me.seed2 * 5, Me.seed2)
            If Me.SEL_GRAPH_index = 22 Then Me.SEL_GRAPH_index = 0

            Dim myCurve1 As New correlationControl.GraphCurve(MyString, MyColor, a.y, a.P)
            myCurve1.ShowMarker = True
            myCurve1.Symbol = Me.SEL_GRAPH_index

            'Aggiungo al grafico 
            LateralChart.addCurve(myCurve1, True)

        End If
    End Sub

    ''' <summary>
    ''' Swappa gli assi x e y sul grafico delle molle
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub CHK_AxialOnX_Click(a As Object, b As EventArgs) Handles AxialOnXCheck.Click

        ' Ticked puts the safety factors on the vertical axis, not reversed, and the settlements
        ' on the horizontal axis. Unticked restores the constructor layout, with the vertical
        ' settlements axis reversed.
        If AxialOnXCheck.Checked = True Then
            StageChart.GraphControl.GraphPane.YAxis.Scale.IsReverse = False
            StageChart.GraphControl.GraphPane.YAxis.Title.Text = "Spring Safety Factors FS [" & CountryLookup.GeneralInfo().b & "]"
            StageChart.GraphControl.GraphPane.XAxis.Title.Text = "Settlements Z [" & CountryLookup.GeneralInfo().d & "]"
        Else
            StageChart.GraphControl.GraphPane.YAxis.Scale.IsReverse = True
            StageChart.GraphControl.GraphPane.XAxis.Title.Text = "Spring Safety Factors FS [" & CountryLookup.GeneralInfo().b & "]"
            StageChart.GraphControl.GraphPane.YAxis.Title.Text = "Settlements Z [" & CountryLookup.GeneralInfo().d & "]"
        End If

        ' The chart is redrawn so that the curves are rebuilt with the argument order that matches
        ' the new orientation.
        UpdateMyGraph(CountryLookup.Project3D.DesignSections)

    End Sub

    ''' <summary>
    ''' Aggiorna lo swap degli assi x e y delle piastre
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub CHK_AxialOnPLATES_click(a As Object, b As EventArgs) Handles AxialOnPlatesCheck.Click

        ' UpdateMyGraphPlates sets IsReverse again in each of its branches. The value set here
        ' therefore lasts only if the section is not calculated.
        If AxialOnPlatesCheck.Checked = False Then
            PlatesChart.GraphControl.GraphPane.YAxis.Scale.IsReverse = True
            PlatesChart.GraphControl.GraphPane.YAxis.Title.Text = "Plates Safety Factors FS [" & CountryLookup.GeneralInfo().b & "]"
            PlatesChart.GraphControl.GraphPane.XAxis.Title.Text = "Settlements Z [" & CountryLookup.GeneralInfo().d & "]"
        Else
            PlatesChart.GraphControl.GraphPane.YAxis.Scale.IsReverse = False
            PlatesChart.GraphControl.GraphPane.XAxis.Title.Text = "Plates Safety Factors FS [" & CountryLookup.GeneralInfo().b & "]"
            PlatesChart.GraphControl.GraphPane.YAxis.Title.Text = "Settlements Z [" & CountryLookup.GeneralInfo().d & "]"
        End If

        ' The plate chart is redrawn so that the tick state and orientation take effect at once.
        UpdateMyGraphPlates(CountryLookup.Project3D.DesignSections)

    End Sub

    ''' <summary>
    ''' Aggiorna la griglia dati delle piastre (per progressione)
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="MyTable"></param>
    ''' <remarks></remarks>
    Private Sub UpdateDGV_PLATES(ByRef a As MOD_HelicalPileResults.HelicalPileResults, ByRef MyTable As DataGridView, ByRef c As Integer)

        MyTable.Rows.Clear()

        ' The row counter starts at -1 and is incremented before each row, so the tip plate, when
        ' present, is row 0 and the helical plates follow. UpdateMyGraphPlates rebuilds the same
        ' numbering with its own counter z.
        Dim indexer As Integer = -1

        If a.MyTipPlate Is Nothing = False Then
            MyTable.Rows.Add()
            indexer += 1
            ' The tip plate is flagged with True so that its row header reads "sx". Plates in
            ' MyPlates get "dx" followed by their 1-based position.
            UpdatePlateRow(a.MyTipPlate, indexer, c, PlatesGrid, True, 0)
        End If


        ' GetUpperBound is -1 for an empty array, so an empty MyPlates adds no rows.
        If a.MyPlates Is Nothing = False AndAlso a.MyPlates.GetUpperBound(0) > -1 Then

            For k = 0 To a.MyPlates.GetUpperBound(0)

                MyTable.Rows.Add()
                indexer += 1
                UpdatePlateRow(a.MyPlates(k), indexer, c, PlatesGrid, False, k + 1)


            Next

        End If

    End Sub

    ''' <summary>
    ''' Aggiorna le curve p-y delle molle
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub UpdateMyGraphsYP_PLATES(ByRef a As MOD_HelicalPileResults.PYresponse, ByRef b As String)

        ' This builder passes y before P and draws on PlatesChart. UpdateMyGraphPlates uses it for
        ' the helical plates when the axial-on-plates box is unticked.
        If a.P.Count > 0 Then

            Dim MyString As String = b
            Dim MyColor As Color

            Me.SEL_GRAPH_index += 1
            Me.seed2 += 1
            If Me.seed2 > 54 Then Me.seed2 = 0
            MyColor = Color.FromArgb(Me.SEL_GRAPH_index * 26, Me.seed2 * 5, Me.seed2)
            If Me.SEL_GRAPH_index = 22 Then Me.SEL_GRAPH_index = 0

            Dim myCurve1 As New correlationControl.GraphCurve(MyString, MyColor, a.y, a.P)
            myCurve1.ShowMarker = True
            myCurve1.Symbol = Me.SEL_GRAPH_index

            'Aggiungo al grafico 
            PlatesChart.addCurve(myCurve1, True)

        End If
    End Sub

    ''' <summary>
    ''' Compila una riga della tabella delle piastre
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <param name="c"></param>
    ''' <param name="d"></param>
    ''' <param name="e"></param>
    ''' <param name="f"></param>
    ''' <remarks></remarks>
    Private Sub UpdatePlateRow(ByRef a As MOD_Helical.HelicPlateResults, ByRef b As Integer, ByRef c As Integer, ByRef d As DataGridView, ByVal e As Boolean, ByRef f As Integer)

        'qui riempio le cose...
        If e = True Then
            ' The parameter e marks the tip plate, and f is the number used after "dx" for the
            ' other plates.
            d.Rows(b).HeaderCell.Value = "sx"
        Else
            d.Rows(b).HeaderCell.Value = "dx" & f
        End If
        ' Each row starts unticked. UpdateMyGraphPlates plots a plate only when its column 0 reads
        ' "True".
        d(0, b).Value = 0
        d(1, b).Value = Math.Round(a.Z, 2)
        ' c is the stage index, which selects both the plate's soil layer here and its curve
        ' MyPY(c) below.
        d(2, b).Value = a.MySL(c).Name
        d(3, b).Value = Math.Round(a.MySL(c).ElasticModulus, CountryLookup.Project3D.GeneralInfo.RoundingDigits)

        Try
            ' The last P value of the stage's plate curve is shown with one more digit than the
            ' project rounding. An empty or missing curve makes the indexing throw, and the cell
            ' then reads "N.A.".
            d(4, b).Value = Math.Round(a.MyPY(c).P(a.MyPY(c).P.GetUpperBound(0)), CountryLookup.Project3D.GeneralInfo.RoundingDigits + 1)
        Catch ex As Exception
            d(4, b).Value = "N.A."
        End Try

    End Sub

    ''' <summary>
    ''' Aggiorna le curve p-y delle molle
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub UpdateMyGraphsPY_PLATE(ByRef a As MOD_HelicalPileResults.PYresponse, ByRef b As String)

        If a.P.Count > 0 Then

            Dim MyString As String = b
            Dim MyColor As Color

            Me.SEL_GRAPH_index += 1
            Me.seed2 += 1
            If Me.seed2 > 54 Then Me.seed2 = 0
            MyColor = Color.FromArgb(Me.SEL_GRAPH_index * 26, Me.seed2 * 5, Me.seed2)
            If Me.SEL_GRAPH_index = 22 Then Me.SEL_GRAPH_index = 0

            ' P is passed before y. UpdateMyGraphPlates uses this builder for every plate when the
            ' box is ticked and for the tip plate in both orientations.
            Dim myCurve1 As New correlationControl.GraphCurve(MyString, MyColor, a.P, a.y)
            myCurve1.ShowMarker = True
            myCurve1.Symbol = Me.SEL_GRAPH_index

            'Aggiungo al grafico 
            PlatesChart.addCurve(myCurve1, True)

        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the plate chart from the ticked plate rows of the selected section and stage, in
    ''' the orientation set by the axial-on-plates box.
    ''' </summary>
    Private Sub UpdateMyGraphPlates(ByRef a() As SummaryTableBuilder.DesignSection)

        Dim MyDesign As Integer = DesignSectionBox.SelectedIndex
        Dim MyStage As Integer = StageBox.SelectedIndex

        ' Clearing the chart first means that only the currently ticked plates are shown.
        PlatesChart.clearCurves()

        If a(MyDesign).IsCalculated = True Then

            Dim c1 As String


            If AxialOnPlatesCheck.Checked = True Then

                'plotto la linea dei p vs y
                Dim z As Integer = -1
                If a(MyDesign).Anchors3(0).MyRes.MyTipPlate Is Nothing = False Then
                    z += 1
                    If PlatesGrid(0, z).Value = "True" Then
                        c1 = "F.n."
                        ' MyPY is indexed by stage, so the curve shown belongs to the selected
                        ' stage.
                        UpdateMyGraphsPY_PLATE(a(MyDesign).Anchors3(0).MyRes.MyTipPlate.MyPY(MyStage), c1)
                    End If
                End If


                If a(MyDesign).Anchors3(0).MyRes.MyPlates Is Nothing = False Then
                    Dim zz As Integer = a(MyDesign).Anchors3(0).MyRes.MyPlates.GetUpperBound(0)
                    If zz >= 0 Then
                        ' k + 1 numbers the helical plates from 1, matching the "dx" row headers.
                        For k = 0 To zz
                            z += 1
                            If PlatesGrid(0, z).Value = "True" Then
                                c1 = "dx #" & k + 1
                                UpdateMyGraphsPY_PLATE(a(MyDesign).Anchors3(0).MyRes.MyPlates(k).MyPY(MyStage), c1)

                            End If
                        Next
                    End If
                End If

                ' In the ticked layout the vertical axis is fixed from 0 to the stage's
                ' Settlement_Ymax and reversed, while the horizontal maximum scales automatically.
                PlatesChart.GraphControl.GraphPane.YAxis.Scale.MaxAuto = False
                PlatesChart.GraphControl.GraphPane.XAxis.Scale.MaxAuto = True
                PlatesChart.GraphControl.GraphPane.YAxis.Scale.Min = 0
                PlatesChart.GraphControl.GraphPane.YAxis.Scale.Max = a(MyDesign).Stages(MyStage).GeneralInfo.Settlement_Ymax
                PlatesChart.GraphControl.GraphPane.YAxis.Scale.IsReverse = True

            Else

                'PECK - plotto la linea dei P/y vc Z
                Dim z As Integer = -1
                If a(MyDesign).Anchors3(0).MyRes.MyTipPlate Is Nothing = False Then
                    z += 1
                    ' In this branch the tip plate still goes through UpdateMyGraphsPY_PLATE,
                    ' while the helical plates below use UpdateMyGraphsYP_PLATES.
                    If PlatesGrid(0, z).Value = "True" Then
                        c1 = "F.n."
                        UpdateMyGraphsPY_PLATE(a(MyDesign).Anchors3(0).MyRes.MyTipPlate.MyPY(MyStage), c1)
                    End If
                End If


                If a(MyDesign).Anchors3(0).MyRes.MyPlates Is Nothing = False Then
                    Dim zz As Integer = a(MyDesign).Anchors3(0).MyRes.MyPlates.GetUpperBound(0)
                    If zz >= 0 Then
                        For k = 0 To zz
                            z += 1
                            If PlatesGrid(0, z).Value = "True" Then
                                c1 = "dx #" & k + 1
                                UpdateMyGraphsYP_PLATES(a(MyDesign).Anchors3(0).MyRes.MyPlates(k).MyPY(MyStage), c1)

                            End If
                        Next
                    End If
                End If

                ' In the unticked layout the horizontal maximum is the stage's Settlement_Ymax,
                ' the vertical axis starts at 0 and scales automatically, and the vertical axis is
                ' not reversed.
                PlatesChart.GraphControl.GraphPane.XAxis.Scale.MaxAuto = False
                PlatesChart.GraphControl.GraphPane.YAxis.Scale.MaxAuto = True
                PlatesChart.GraphControl.GraphPane.YAxis.Scale.Min = 0
                PlatesChart.GraphControl.GraphPane.XAxis.Scale.Max = a(MyDesign).Stages(MyStage).GeneralInfo.Settlement_Ymax
                PlatesChart.GraphControl.GraphPane.XAxis.Scale.MajorUnit = ZedGraph.DateUnit.Month
                PlatesChart.GraphControl.GraphPane.XAxis.Scale.MinorUnit = ZedGraph.DateUnit.Year
                PlatesChart.GraphControl.GraphPane.YAxis.Scale.IsReverse = False

            End If

            ' An explicit refresh repaints the plate chart once all the curves and scale settings
            ' are in place.
            PlatesChart.Refresh()

        End If

    End Sub

    'Event
    Private Sub CVP_PY_LAT_KeyDown(ByVal a As Object, ByVal b As System.Windows.Forms.KeyEventArgs) Handles LateralChart.KeyDown
        ' Shift and the Control keys all arm the flag, so both Ctrl+C and Shift+C start the
        ' export.
        If b.KeyCode = Keys.ShiftKey Or b.KeyCode = Keys.ControlKey Or b.KeyCode = Keys.ControlKey Or b.KeyCode = Keys.LControlKey Then
            control_pressed = True
        End If
        ' The C key exports only while the flag is set, and the flag is set by an earlier KeyDown
        ' of a modifier key.
        If b.KeyCode = Keys.C And control_pressed = True Then
            pastetoClipboard_Lat(CountryLookup.Project3D.DesignSections)
        End If
    End Sub

    'evento su tasto premuto di CONTROL
    Private Sub CVP_PY_LAT_Keyup(ByVal a As Object, ByVal b As System.Windows.Forms.KeyEventArgs) Handles LateralChart.KeyUp
        ' Releasing a modifier key disarms the flag, so a plain C press afterwards does nothing.
        If b.KeyCode = Keys.ShiftKey Or b.KeyCode = Keys.ControlKey Or b.KeyCode = Keys.ControlKey Or b.KeyCode = Keys.LControlKey Then
            control_pressed = False
        End If
    End Sub

    Private Sub pastetoClipboard_Lat(ByRef a() As SummaryTableBuilder.DesignSection)

        Dim MyDesign As Integer = DesignSectionBox.SelectedIndex
        Dim MyStage As Integer = StageBox.SelectedIndex

        ' The export clears the flag, so the next copy needs the modifier key to be pressed again.
        control_pressed = False
        ' Holds the largest P count among the ticked curves. This sets how many data lines the
        ' text gets.
        Dim maxNr As Integer = 0

        If a(MyDesign).IsCalculated = True Then

            ' There is one list per lateral curve. Lists for unticked rows stay empty and add
            ' nothing to any line.
            Dim b(a(MyDesign).Anchors3(0).MyRes.PYCurves2.Count - 1) As List(Of String)
            'plotto la linea dei p vs y
            For k = 0 To a(MyDesign).Anchors3(0).MyRes.PYCurves2.Count - 1
                b(k) = New List(Of String)
                If LateralGrid.Item(0, k).Value = "1" Then
                    Dim pos As String = " - Y=" & Math.Round(a(MyDesign).Anchors3(0).MyRes.PYCurves2(k).POS, 2)

                    ' The first entry of each ticked list is a header pair tagged with the curve
                    ' position, for example "P - Y=1.5" and "y - Y=1.5".
                    b(k).Add("P" & pos & vbTab & "y" & pos & vbTab)

                    maxNr = Math.Max(maxNr, a(MyDesign).Anchors3(0).MyRes.PYCurves2(k).P.Count)

                    For i = 0 To a(MyDesign).Anchors3(0).MyRes.PYCurves2(k).P.GetUpperBound(0)
                        ' Each following entry holds one point as y, a tab, P and a trailing tab,
                        ' so the curves sit side by side on one line.
                        b(k).Add(a(MyDesign).Anchors3(0).MyRes.PYCurves2(k).y(i) & vbTab & a(MyDesign).Anchors3(0).MyRes.PYCurves2(k).P(i) & vbTab)
                    Next

                End If
            Next

            Dim rc As String = ""
            For i = 0 To maxNr
                For k = 0 To b.Count - 1
                    If i <= b(k).Count - 1 Then rc += b(k)(i)
                Next
                rc += System.Environment.NewLine
            Next
            ' The text always holds at least one line break, so it is never empty when it is set
            ' on the clipboard.
            Clipboard.SetText(rc)

        End If

    End Sub

    ''' <summary>
    ''' Runs the same lateral-curve export as Ctrl+C without depending on the key flag.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles CopyButton.Click
        pastetoClipboard_Lat(CountryLookup.Project3D.DesignSections)
    End Sub

End Class
