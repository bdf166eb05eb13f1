''' <summary>
''' Shows two lists of soil layers side by side in a grid, so the user can compare their parameters
''' and copy chosen second-set values into the first list. Each constructor copies the inputs into
''' v1 and v2, fills ComparisonGrid, maximizes the form and opens it modally, so creating the form
''' blocks until it is hidden. Only the apply button sets GetVals; after that the constructor calls
''' GetParametersBack, which reads the edited Layer-2 cells of checked rows into v2 and replaces the
''' matching entries of v1 and of the caller's first list. Grid row n describes list index n+1,
''' because index 0 is never shown.
''' </summary>
Public Class FRM_SoilComparison
    ''' <summary>
    ''' Working copies filled by CopyArray; the grid is built from these, and a1 is only written
    ''' after apply.
    ''' </summary>
    Private v1, v2 As List(Of EarthPressure.SoilLayer2)
    ''' <summary>
    ''' Stays False when the form is closed with cancel, so the caller's list is left unchanged.
    ''' </summary>
    Public GetVals As Boolean

    Friend Sub New(ByRef a1 As List(Of EarthPressure.SoilLayer2), ByRef a2 As List(Of EarthPressure.SoilLayer2))
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        EarthPressure.SoilLayer2.CopyArray(a1, v1, True, True)
        EarthPressure.SoilLayer2.CopyArray(a2, v2, True, True)
        ' Populate the DataGridView with soil comparison data
        PopulateSoilComparisonTable(v1, v2, ComparisonGrid)
        Me.WindowState = FormWindowState.Maximized
        Me.ShowDialog()
        If GetVals Then
            Call GetParametersBack(a1)
        End If
    End Sub


    ''' <summary>
    ''' Stores the list given to the second constructor; that list is also passed on so the grid can
    ''' show a ProjectUsed column.
    ''' </summary>
    Dim o As List(Of SoilParametersGeneration.Soil_GPT_Out)
    Friend Sub New(ByRef a1 As List(Of EarthPressure.SoilLayer2), ByRef a2 As List(Of EarthPressure.SoilLayer2), ByRef a3 As List(Of SoilParametersGeneration.Soil_GPT_Out))
        ' This call is required by the designer.
        InitializeComponent()
        o = a3
        ' Add any initialization after the InitializeComponent() call.
        EarthPressure.SoilLayer2.CopyArray(a1, v1, True, True)
        EarthPressure.SoilLayer2.CopyArray(a2, v2, True, True)
        ' Populate the DataGridView with soil comparison data
        PopulateSoilComparisonTable(v1, v2, ComparisonGrid, a3)
        Me.WindowState = FormWindowState.Maximized
        Me.ShowDialog()
        If GetVals Then
            Call GetParametersBack(a1)
        End If
    End Sub

    Private Sub PopulateSoilComparisonTable(ByVal a As List(Of EarthPressure.SoilLayer2), ByVal b As List(Of EarthPressure.SoilLayer2), ByVal c As DataGridView, Optional ByRef d As List(Of SoilParametersGeneration.Soil_GPT_Out) = Nothing)
        ' Clear existing columns and rows
        c.Columns.Clear()
        c.Rows.Clear()
        ' Define the compared soil parameters
        Dim paramNames As New List(Of String)() From {"E", "c", "Su", "FR", "a", "Bond", "RockQu", "ePeak", "eResidual", "RatioResidualReduce"}
        c.Columns.Add("Index", "Index")
        c.Columns.Add("Type", "Type")
        Dim o As String
        For Each o In paramNames
            c.Columns.Add(o & "_Layer-1", o & " Layer-1")
            c.Columns.Add(o & "_Layer-2", o & " Layer-2")
            c.Columns.Add(o & "_Difference %", "% " & o & " Variation")
        Next
        ' Stays -1 unless d has more than one entry, in which case it holds the ProjectUsed column
        ' index.
        Dim p As Integer = -1
        If Not d Is Nothing Then
            If d.Count > 1 Then
                c.Columns.Add("ProjectUsed", "ProjectUsed")
                p = c.ColumnCount - 1
            End If
        End If

        ' Added last, because the sizing code below treats the final column as the checkbox.
        c.Columns.Add(New DataGridViewCheckBoxColumn() With {.Name = "GetVals", .HeaderText = """"})

        ' Starts at 1, so list index 0 gets no row, and stops at the shorter list: counts of 5 and
        ' 4 give rows for indices 1 to 3.
        For i As Integer = 1 To Math.Min(a.Count, b.Count) - 1
            Dim layer1 = a(i)
            Dim layer2 = b(i)
            Dim rowValues As New List(Of Object)
            rowValues.Add(i)
            rowValues.Add(layer1.GetSoilTypeDescription(layer1.SoilType))

            ' Loop through the soil parameters and add them to the row values
            For Each param As String In paramNames
                If ShouldIncludeParam(layer1, param) Then
                    Dim o1 As Double = GetSoilParam(layer1, param)
                    Dim o2 As Double = GetSoilParam(layer2, param)
                    rowValues.Add(Math.Round(o1, 3))
                    rowValues.Add(Math.Round(o2, 3))
                    ' Percent change relative to the first set: 10 against 12 gives 20.0, and 10
                    ' against 8 gives -20.0.
                    If o1 <> 0 Then
                        rowValues.Add(Math.Round((o2 - o1) / o1 * 100, 1))
                    Else
                        ' When the first value is zero no ratio exists, so 99999 marks any nonzero
                        ' change and 0 marks no change.
                        rowValues.Add(If(o2 = 0, 0, 99999))
                    End If
                Else
                    ' Three placeholders keep every later value under its own column when a
                    ' parameter does not apply.
                    rowValues.Add("n/a")
                    rowValues.Add("n/a")
                    rowValues.Add("n/a")
                End If
            Next

            If p >= 0 Then
                ' Layer i is paired with entry i-1 of d.
                If d(i - 1).ProjectUsed IsNot Nothing Then
                    rowValues.Add(d(i - 1).ProjectUsed)
                Else
                    rowValues.Add("n/a")
                End If
            End If

            rowValues.Add(False)

            ' Add the row to the DataGridView
            c.Rows.Add(rowValues.ToArray)
        Next

        ' Set the width and alignment for some specific columns
        c.Columns(0).Width = 260
        c.Columns(1).Width = 290
        ' The last column is left out here because it is the checkbox, which is sized separately
        ' below.
        For col As Integer = 2 To c.Columns.Count - 2
            c.Columns(col).Width = 54
            c.Columns(col).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next

        ' Checkbox column
        c.Columns(c.Columns.Count - 1).Width = 37
        c.Columns(c.Columns.Count - 1).DefaultCellStyle.Alignment = DataGridViewContentAlignment.TopCenter
        c.ColumnHeadersDefaultCellStyle.WrapMode = DataGridViewTriState.True
        c.ColumnHeadersHeight = 37
    End Sub

    ' Writes the edited second-set values of the checked rows back into the layers
    Private Sub GetUpdatedSoilParameters(ByRef a As List(Of EarthPressure.SoilLayer2), ByRef b As DataGridView)
        Dim Prams As List(Of String) = New List(Of String)() From
            {"E", "c", "Su", "FR", "a", "Bond", "ROCKQU", "ePeak", "eResidual", "RatioResidualReduce"}
        Dim suffix As String = "_Layer-2"

        For Each pram As String In Prams
            Dim j As Integer = -1
            For Each s As DataGridViewColumn In b.Columns
                Dim h As String = s.Name.ToLower
                ' The comparison is lowercase, so "ROCKQU" still finds "RockQu_Layer-2". The first
                ' match wins, so "e" finds "E_Layer-2" only because that column is added before
                ' "ePeak_Layer-2".
                If h.StartsWith(pram.ToLower) Then
                    If h.Contains(suffix.ToLower) Then
                        j = s.Index
                        Exit For
                    End If
                End If
            Next
            If j < 0 Then Continue For

            ' Row i maps to list index i+1, matching the rows that PopulateSoilComparisonTable
            ' builds from index 1.
            For i As Integer = 0 To Math.Min(a.Count, b.Rows.Count - 1)
                Dim f As Boolean = False
                If b(StringResources.Decode("", 61463), i).Value IsNot Nothing Then
                    f = Convert.ToBoolean(b(StringResources.Decode("", 61463), i).Value)
                End If
                If f Then
                    Dim val As Double
                    ' A cell whose text does not parse as a number leaves that parameter
                    ' unchanged.
                    If Double.TryParse(b(j, i).Value.ToString, val) Then
                        SetSoilParam(a(i + 1), pram, val)
                    End If
                End If
            Next
        Next
    End Sub


    ' Whether a parameter is compared for this layer's soil type: the undrained strength only for
    ' the cohesive types (1 and 3) and the rock strength only for rock (4), as
    ' GetSoilTypeDescription names the types; the others for every layer.
    Private Function ShouldIncludeParam(a As EarthPressure.SoilLayer2, param As String) As Boolean
        Select Case param.ToLower
            Case "su" : Return a.SoilType = 1 OrElse a.SoilType = 3
            Case "rockqu" : Return a.SoilType = 4
        End Select
        Return True
    End Function

    Private Function GetSoilParam(a As EarthPressure.SoilLayer2, param As String) As Double
        Select Case param.ToLower
            Case "e" : Return a.ElasticModulus
            Case "c" : Return a.Cohesion
            Case "su" : Return a.UndrainedShearStrength
            Case "fr" : Return a.FrictionAngle
            Case "a" : Return a.ModulusExponent
            Case "bond" : Return a.Bond
            Case "rockqu" : Return a.RockQu
            Case "epeak" : Return a.ePeak
            Case "eresidual" : Return a.eResidual
            Case "ratioresidualreduce" : Return a.RatioResidualReduce
        End Select
        ' An unknown name reads as 0, and SetSoilParam ignores it.
        Return 0
    End Function

    Private Sub SetSoilParam(ByRef a As EarthPressure.SoilLayer2, param As String, value As Double)
        Select Case param.ToLower
            Case "e" : a.ElasticModulus = value
            Case "c" : a.Cohesion = value
            Case "su" : a.UndrainedShearStrength = value
            Case "fr" : a.FrictionAngle = value
            Case "a" : a.ModulusExponent = value
            Case "bond" : a.Bond = value
            Case "rockqu" : a.RockQu = value
            Case "epeak" : a.ePeak = value
            Case "eresidual" : a.eResidual = value
            Case "ratioresidualreduce" : a.RatioResidualReduce = value
        End Select
    End Sub

    ''' <summary>
    ''' Maps a parameter name to a number read from one of the ProjectInfo2 fields or from a decoded
    ''' resource string, converted with CDbl. Unknown names return 0.
    ''' </summary>
    Private Function GetUnits(ByVal a As String, ByRef c As ProjectInfoHelper.ProjectInfo2) As Double
        ' Returns the units value for a soil parameter based on its name
        Select Case a.ToLower
            Case "e" : Return CDbl(c.Grade)
            Case "c" : Return CDbl(c.Thickness)
            Case "su" : Return CDbl(c.Thickness)
            Case "fr" : Return CDbl(StringResources.Decode("", 57843))
            Case "a" : Return CDbl(StringResources.Decode("", 60606))
            Case "bond" : Return CDbl(c.Finishing)
            Case "rockqu" : Return CDbl(c.Grade)
            Case "epeak" : Return CDbl(StringResources.Decode("", 61371))
            Case "eresidual" : Return CDbl(StringResources.Decode("", 61371))
            Case "ratioresidualreduce" : Return CDbl(StringResources.Decode("", 61371))
        End Select
        Return 0
    End Function


    Private Sub btnApplySelected_Click(sender As Object, e As EventArgs) Handles ApplySelectedButton.Click
        GetVals = True
        ' Hiding the form ends ShowDialog, so the constructor resumes and sees GetVals = True.
        Me.Hide()
    End Sub

    Private Sub GetParametersBack(ByRef a1 As List(Of EarthPressure.SoilLayer2))
        ' v2 must take the grid edits before it is cloned below, or the edits would not reach a1.
        Call GetUpdatedSoilParameters(v2, ComparisonGrid)
        For Each r As DataGridViewRow In ComparisonGrid.Rows
            If Convert.ToBoolean(r.Cells(StringResources.Decode("", 57503)).Value) Then
                ' The value read from this cell is used directly as the list index into v1, v2 and
                ' a1.
                Dim o As Integer = Convert.ToInt32(r.Cells(StringResources.Decode("", 61393)).Value)
                v1(o) = v2(o).Clone(True, False)
                ' a1 gets its own Clone call and is not handed v1's entry.
                a1(o) = v1(o).Clone(True, False)
            End If
        Next
        MessageBox.Show(StringResources.Decode("", 61919), StringResources.Decode("", 63124), MessageBoxButtons.OK, MessageBoxIcon.Question)
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Hides without setting GetVals, so the constructor does not write anything back.
        Me.Hide()
    End Sub
    ' Event handler for Select All button
    Private Sub BTN_SelectAll_Click(sender As Object, e As EventArgs) Handles SelectAllButton.Click
        ' Finds the checkbox column by name and sets every row's box, so a later apply writes back
        ' all rows.
        Dim cb As Integer = ComparisonGrid.Columns(StringResources.Decode("", 60268)).Index
        For i As Integer = 0 To ComparisonGrid.Rows.Count - 1
            ComparisonGrid.Item(cb, i).Value = True
        Next
    End Sub

End Class
