''' <summary>
''' Lets the user edit a shallow foundation: its plan sizes, depth, three more numeric values and a
''' table of soil layers. The constructor either fills the text boxes and layer grid from a
''' late-bound foundation object through loadfoundation, or fills them with fixed defaults.
''' Add/Remove buttons edit the grid, and each text box's Validated handler checks its own value and
''' only shows a message box. The OK handler reads every grid row into a new SoilBoring and replaces
''' the currentFoundation field with a new surfaceFoundation built from the boxes and that boring.
''' </summary>
Public Class Form_ShallowFoundation
    ''' <summary>
    ''' currentFoundation must be set before branching, because loadfoundation reads it through late
    ''' binding.
    ''' </summary>
    Sub New(ByVal foundation As Object)

        ' Этот вызов является обязательным для конструктора.
        InitializeComponent()

        ' Добавьте все инициализации после вызова InitializeComponent().
        currentFoundation = foundation
        ' With no foundation the boxes get defaults as text, e.g. 0.2 * 25.4 shows as 5.08 and
        ' 33.2 * 25.4 as 843.28, plus one default layer row.
        If IsNothing(currentFoundation) Then
            TXT_Bx.Text = 4
            TXT_By.Text = 4
            TXT_ho.Text = 1
            TXT_e.Text = 2540
            TXT_v.Text = 0.2 * 25.4
            TXT_GW.Text = 33.2 * 25.4
            DGV_Layers.Rows.Add(New String() {1561, 719, 12.0, 24.0})
            Exit Sub
        End If
        ' Only a type string equal to "Surface Foundation" loads the object; any other type gets
        ' the same defaults as the Nothing case.
        If currentFoundation.type = "Surface Foundation" Then
            loadfoundation()
        Else
            TXT_Bx.Text = 4
            TXT_By.Text = 4
            TXT_ho.Text = 1
            TXT_e.Text = 2540
            TXT_v.Text = 0.2 * 25.4
            TXT_GW.Text = 33.2 * 25.4
            DGV_Layers.Rows.Add(New String() {1561, 719, 12.0, 24.0})
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' Copies the object's members into the boxes, then appends one grid row per layer as name,
    ''' layer number, length and properties string.
    ''' </summary>
    Public Sub loadfoundation()
        TXT_Bx.Text = currentFoundation.length
        TXT_By.Text = currentFoundation.width
        TXT_ho.Text = currentFoundation.location.z
        TXT_e.Text = currentFoundation.foundationHeight
        TXT_v.Text = currentFoundation.hPile
        TXT_GW.Text = currentFoundation.groundWaterDepth

        ' The loop starts at index 1, so layers(0) never gets a row; with three layers, rows
        ' appear for indices 1 and 2 only.
        For j = 1 To currentFoundation.equivalentSoilBori.layers.Count - 1
            Dim layer As Object = currentFoundation.equivalentSoilBori.layers(j)
            Dim soilName As String = layer.soil.name
            Dim layerNumber As String = layer.layernumber
            Dim thickness As Double = layer.length
            Dim properties As String = layer.soil.NameAndPropertiesString
            DGV_Layers.Rows.Add({soilName, layerNumber, thickness, properties})
        Next

    End Sub
    Private currentFoundation As Object
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button_AddLayer.Click
        ' Appends the same default row that the constructor uses.
        DGV_Layers.Rows.Add(New String() {1561, 719, 12.0, 24.0})


    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button_RemoveLayer.Click

        ' Deletes the row of each selected cell, one RemoveAt per cell.
        For Each i In DGV_Layers.SelectedCells
            If i.Selected Then
                DGV_Layers.Rows.RemoveAt(i.RowIndex)
            End If
        Next

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button_OK.Click
        Dim soilbori As New SoilBoring

        ' Layer numbers come from grid position, so the first row becomes layer 1 whatever its
        ' designation cell says; the fifth addLayer argument is always 0.
        For i = 0 To DGV_Layers.Rows.Count - 1
            Dim soilType As Object = DGV_Layers.Rows(i).Cells(0).Value
            Dim designation As Object = DGV_Layers.Rows(i).Cells(1).Value
            Dim thickness As Object = DGV_Layers.Rows(i).Cells(2).Value
            Dim properties As Object = DGV_Layers.Rows(i).Cells(3).Value
            soilbori.addLayer(soilType, i + 1, designation, thickness, 0, properties)
        Next
        ' The TextBox controls themselves are passed, not their Text values, and the result only
        ' replaces the form's field.
        currentFoundation = New surfaceFoundation(TXT_ho, TXT_Bx, TXT_By, soilbori, TXT_e, TXT_v, TXT_GW)

    End Sub


    ''' <summary>
    ''' The same check repeats for By, ho, e and v: a non-numeric value and a value at or below 0.01
    ''' each give a message, and the text is left as typed.
    ''' </summary>
    Private Sub TXT_Bx_Validated(sender As Object, e As EventArgs) Handles TXT_Bx.Validated
        If IsNumeric(TXT_Bx.Text) Then
            ' The text is converted to a number for the comparison, so "0.01" shows the message
            ' while "0.5" passes.
            If TXT_Bx.Text <= 0.01 Then MsgBox("Параметр 'L' не может быть равен или менее 0. Проверьте правильность введенных данных", vbOKOnly + vbCritical)
        Else : MsgBox("Широта должна быть числом. Проверьте правильность введенных данных", vbOKOnly + vbCritical)
        End If
    End Sub
    Private Sub TXT_By_Validated(sender As Object, e As EventArgs) Handles TXT_By.Validated
        If IsNumeric(TXT_By.Text) Then
            If TXT_By.Text <= 0.01 Then MsgBox("Параметр 'B' не может быть равен или менее 0. Проверьте правильность введенных данных", vbOKOnly + vbCritical)
        Else : MsgBox("Длина должна быть числом. Проверьте правильность введенных данных", vbOKOnly + vbCritical)
        End If
    End Sub
    Private Sub TXT_ho_Validated(sender As Object, e As EventArgs) Handles TXT_ho.Validated
        If IsNumeric(TXT_ho.Text) Then
            If TXT_ho.Text <= 0.01 Then MsgBox("Параметр 'Ho' не может быть равен или менее 0. Проверьте правильность введенных данных", vbOKOnly + vbCritical)
        Else : MsgBox("Параметр 'Ho' должен быть числом. Проверьте правильность введенных данных", vbOKOnly + vbCritical)
        End If
    End Sub
    Private Sub TXT_e_Validated(sender As Object, e As EventArgs) Handles TXT_e.Validated
        If IsNumeric(TXT_e.Text) Then
            If TXT_e.Text <= 0.01 Then MsgBox("Параметр 'e' не может быть равен или менее 0. Проверьте правильность введенных данных", vbOKOnly + vbCritical)
        Else : MsgBox("Параметр 'e' должен быть числом. Проверьте правильность введенных данных", vbOKOnly + vbCritical)
        End If
    End Sub
    Private Sub TXT_v_Validated(sender As Object, e As EventArgs) Handles TXT_v.Validated
        If IsNumeric(TXT_v.Text) Then
            If TXT_v.Text <= 0.01 Then MsgBox("Параметр 'v' не может быть равен или менее 0. Проверьте правильность введенных данных", vbOKOnly + vbCritical)
        Else : MsgBox("Параметр 'v' должен быть числом. Проверьте правильность введенных данных", vbOKOnly + vbCritical)
        End If
    End Sub

End Class
