' Shows a modal dialog that lists candidate soil profiles in a grid, lets the user tick which ones
' to keep, and returns the ticked ones through the shared SoilProfilesReturn list. The constructor
' builds the grid and blocks in ShowDialog until OK or Cancel hides the form. Only after OK does
' it copy the ticked projects out and rescale any profile whose layers fail the CheckSI test. Rows
' are matched back to the input list by position, so grid order must stay equal to list order.
Imports SoilParametersGeneration

Public Class FRM_SoilProfilesCheck


    ''' <summary>
    ''' Shared, so every instance writes the same list; it is cleared on construction and stays
    ''' empty after Cancel.
    ''' </summary>
    Public Shared SoilProfilesReturn As New List(Of SoilParametersGeneration.ProjectInputForGpt)
    Public GetVals As Boolean = False
    Friend Sub New(ByRef ProjectDoc As List(Of SoilParametersGeneration.ProjectInputForGpt))
        SoilProfilesReturn.Clear()
        'This is necessary
        InitializeComponent()
        Call createGrid(ProjectDoc)
        ' ShowDialog does not return until a button handler hides the form, so the lines below
        ' only run after the user has chosen.
        Me.ShowDialog()
        If GetVals = True Then
            getSoilProfiles(ProjectDoc)
            MakeAllSoilsSI()
        End If
    End Sub
    ''' <summary>
    ''' Count of leading rows that start ticked: with 25 projects, R runs 21 down to -3 and rows 0
    ''' to 20 are ticked.
    ''' </summary>
    Private MaxToShow As Object = 21
    Private Sub createGrid(ByRef projects As List(Of SoilParametersGeneration.ProjectInputForGpt))

        SoilGrid.Rows.Clear()
        SoilGrid.Columns.Clear()
        Dim R As Object = MaxToShow

        ' Cell indices used in GenerateSoilRow and the click handler follow this column order; 0
        ' is the checkbox and 5 the button.
        SoilGrid.Columns.Add(CreateColumnCheckBox("Select", 50))
        SoilGrid.Columns.Add(CreateColumnText("Case Name", -1))
        SoilGrid.Columns.Add(CreateColumnText("Distance(km)", 150))
        SoilGrid.Columns.Add(CreateColumnText("City", 44))
        SoilGrid.Columns.Add(CreateColumnText("Description", 44))
        SoilGrid.Columns.Add(CreateColumnButton("Show", 30))

        For Each thisProject As SoilParametersGeneration.ProjectInputForGpt In projects
            SoilGrid.Rows.Add(GenerateSoilRow(thisProject, R > 0))
            R -= 1
        Next

    End Sub
    Private Function GenerateSoilRow(ByVal InputProj As SoilParametersGeneration.ProjectInputForGpt, Optional ByVal FirstColValue As Boolean = True) As DataGridViewRow
        Dim NewSoilPro As New DataGridViewRow

        NewSoilPro.CreateCells(SoilGrid)
        NewSoilPro.Cells(0).Value = FirstColValue
        NewSoilPro.Cells(1).Value = InputProj.Name
        ' A distance above 3180, or one that throws when read, is shown as "-".
        Try
            If InputProj.Distance > 3180 Then
                NewSoilPro.Cells(3).Value = "-"
            Else
                NewSoilPro.Cells(3).Value = InputProj.Distance
            End If
        Catch ex As Exception
            NewSoilPro.Cells(3).Value = "-"
        End Try

        Dim locDescription As String
        locDescription = ""

        ' Non-empty parts are joined with " - ". The Substring then drops the final character, so
        ' "A - B - " becomes "A - B -".
        If InputProj.Country <> "" Then locDescription += InputProj.Country + " - "
        If InputProj.State <> "" Then locDescription += InputProj.State + " - "
        If InputProj.City <> "" Then locDescription += InputProj.City + " - "
        If InputProj.Address <> "" Then locDescription += InputProj.Address
        If locDescription.Length > 0 Then locDescription = locDescription.Substring(0, locDescription.Length - 1)
        NewSoilPro.Cells(2).Value = locDescription

        NewSoilPro.Cells(4).Value = InputProj.Similarity
        NewSoilPro.Cells(5).Value = "Show"
        ' The Tag keeps the project object so the Show button can reach it without a lookup by
        ' index.
        NewSoilPro.Tag = InputProj
        Return NewSoilPro
    End Function

    Private Sub ProjectSoilsGrid_CellContentClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles SoilGrid.CellContentClick
        ' RowIndex is -1 for the header row, and only the button column (5) reacts.
        If e.RowIndex < 0 Then
            Exit Sub
        End If
        If e.ColumnIndex <> 5 Then
            Exit Sub
        End If

        Dim CurrentSoil As SoilParametersGeneration.ProjectInputForGpt = TryCast(SoilGrid.Rows(e.RowIndex).Tag, SoilParametersGeneration.ProjectInputForGpt)

        If CurrentSoil Is Nothing Then
            MessageBox.Show("SoilProfile info is not available.")
            Exit Sub
        End If
        Dim F As New FRM_ShowcaseSoilProfiles(CurrentSoil)
    End Sub


    Private Sub getSoilProfiles(ByRef projects As List(Of SoilParametersGeneration.ProjectInputForGpt))
        SoilProfilesReturn.Clear()
        Dim ProIndex As Integer = 0

        ' ProIndex pairs the nth grid row with projects(n); sorting the grid would break this
        ' pairing.
        For Each CurrRow As DataGridViewRow In SoilGrid.Rows

            If CurrRow.Cells(0).Value = True Then
                SoilProfilesReturn.Add(projects(ProIndex))
            End If
            ProIndex += 1
        Next

    End Sub
    Private Function CreateColumnCheckBox(ByRef HeaderName As String, Optional ByVal w As Integer = -1) As Object
        Dim col As New System.Windows.Forms.DataGridViewCheckBoxColumn
        col.HeaderText = HeaderName
        ' A negative width, as for "Case Name", makes the column fill the remaining space instead
        ' of taking a fixed width.
        If w < 0 Then
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            col.Width = w
        End If

        Return col
    End Function

    Private Function CreateColumnText(ByRef HeaderName As String, Optional ByVal w As Integer = -1) As Object
        Dim col As New System.Windows.Forms.DataGridViewTextBoxColumn
        col.HeaderText = HeaderName
        If w < 0 Then
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            col.Width = w
        End If
        Return col
    End Function
    Private Function CreateColumnButton(ByRef HeaderName As String, Optional ByVal w As Integer = -1) As Object
        Dim col As New System.Windows.Forms.DataGridViewButtonColumn
        col.HeaderText = HeaderName
        If w < 0 Then
            col.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        Else
            col.Width = w
        End If
        Return col
    End Function

    Private Sub BTNOk_Click(sender As System.Object, e As System.EventArgs) Handles OkButton.Click
        ' Setting GetVals before Hide is what lets the constructor go on to collect the selection.
        GetVals = True
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(sender As System.Object, e As System.EventArgs) Handles CancelButton.Click
        ' Leaves GetVals False, so nothing is collected and SoilProfilesReturn stays empty.
        Me.Hide()
    End Sub
    Private Sub BTN_SelectAll_Click(sender As System.Object, e As System.EventArgs) Handles SelectAllButton.Click
        For k As Integer = 0 To SoilGrid.Rows.Count - 1
            SoilGrid.Item(0, k).Value = True
        Next k
    End Sub
    Public Sub MakeAllSoilsSI()

        ' Changes the selected profile objects in place; no copies are made.
        For Each thisSoil As SoilParametersGeneration.ProjectInputForGpt In SoilProfilesReturn
            If CheckSI(thisSoil) = False Then
                ChangeToSI(thisSoil)
            End If
        Next

    End Sub

    Private Function CheckSI(ByRef thisSoil As SoilParametersGeneration.ProjectInputForGpt) As Boolean

        ' Starts True; one layer with GammaTot above 87 marks the whole profile for conversion.
        Dim SiFlag As Boolean = 1
        For Each Strat In thisSoil.Soils
            If Strat.SoilTrain_out.GammaTot > 87 Then SiFlag = 0
        Next

        Return SiFlag
    End Function
    Private Sub ChangeToSI(ByRef thisSoil As SoilParametersGeneration.ProjectInputForGpt)
        Dim UnitsConvertor As UnitConversions.UnitConversion

        UnitsConvertor = UnitConversions.DetermineUnitConvertor(1, 2)

        For Each Strat In thisSoil.Soils

            Strat.SoilTrain_out.E_soil = ReturnModifiedUnit(Strat.SoilTrain_out.E_soil, UnitsConvertor.SectionModulus, UnitsConvertor.o)
            Strat.SoilTrain_out.SU = ReturnModifiedUnit(Strat.SoilTrain_out.SU, UnitsConvertor.CohesionCoefficient, UnitsConvertor.p)
            Strat.SoilTrain_out.GammaTot = ReturnModifiedUnit(Strat.SoilTrain_out.GammaTot, UnitsConvertor.Gravity, UnitsConvertor.k)
            Strat.SoilTrain_out.Cohesion = ReturnModifiedUnit(Strat.SoilTrain_out.Cohesion, UnitsConvertor.CohesionCoefficient, UnitsConvertor.p)
            ' A factor of 1 leaves Phi, MFactor and FittedSoilRatio unscaled and only rounds them,
            ' to 2, 3 and 3 decimals.
            Strat.SoilTrain_out.Phi = ReturnModifiedUnit(Strat.SoilTrain_out.Phi, 1, 2)
            Strat.SoilTrain_out.MFactor = ReturnModifiedUnit(Strat.SoilTrain_out.MFactor, 1, 3)
            Strat.FittedSoilRatio = ReturnModifiedUnit(Strat.FittedSoilRatio, 1, 3)

        Next

    End Sub

    Private Function ReturnModifiedUnit(ByRef Val As Double, ByRef ToSIFactor As Double, ByRef AftDec As Integer) As Double
        Dim NewVal As Double

        Dim TempVal As Double

        ' Val is already a Double, so the string round trip normally succeeds. Math.Round rounds
        ' halves to even: 0.125 with AftDec 2 gives 0.12.
        If Double.TryParse(Val, TempVal) Then
            TempVal *= ToSIFactor
            NewVal = Math.Round(TempVal, AftDec)
        Else
            NewVal = Val
        End If

        Return NewVal
    End Function
End Class
