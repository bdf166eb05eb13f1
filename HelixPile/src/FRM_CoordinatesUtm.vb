''' <summary>
''' Collects a UTM zone, easting, northing and reference elevation, typed into separate boxes or
''' pasted as labelled text into ValuesTextBox. Pasted text is parsed on every change into the
''' public fields, which are then copied back into the boxes. OK re-reads every box, derives epsg
''' and closes only if all parses succeeded. Building the form shows it modally, so callers read the
''' public fields, and selectedOk for whether OK closed it, once New returns.
''' </summary>
Public Class FRM_CoordinatesUtm
    Public UTM_ZONE As Integer
    Public EASTING As Double
    Public NORTHING As Double
    Public epsg As Integer = 0
    ''' <summary>
    ''' Any failed parse in the GetNumeric helpers clears this flag; OK sets it back to True before
    ''' re-reading, so one bad box keeps the dialog open.
    ''' </summary>
    Public IsReady As Boolean = True
    Public selectedOk As Boolean = False
    Public ReferenceElevation As Double = 8.0


    ''' <summary>
    ''' ShowDialog runs inside the constructor, so New does not return until the dialog has closed.
    ''' </summary>
    Public Sub New()

        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
        ShowDialog()
    End Sub

    ''' <summary>
    ''' Because value is ByRef, the passed field is written directly; on a parse failure it keeps
    ''' its previous value and the box is emptied.
    ''' </summary>
    Private Sub GetNumericDouble(ByRef textBox As TextBox, ByRef value As Double)
        If textBox.Text IsNot "" Then
            Try
                value = CDbl(textBox.Text)
            Catch ex As Exception
                MsgBox("The value in this cell is not numeric !")
                textBox.Text = ""
                IsReady = False
            End Try
        Else
            MsgBox("Value must be specified !")
            IsReady = False
        End If
    End Sub
    Private Sub GetNumericinteger(ByRef textBox As TextBox, ByRef value As Integer)
        If textBox.Text IsNot "" Then
            Try
                value = CInt(textBox.Text)
            Catch ex As Exception
                MsgBox("The value in this cell is not numeric !")
                textBox.Text = ""
                IsReady = False
            End Try
        Else
            MsgBox("Value must be specified !")
            IsReady = False
        End If
    End Sub

    Private Sub calculatetextboxfromavalues()
        EastingTextBox.Text = EASTING
        NorthingTextBox.Text = NORTHING
        ZoneTextBox.Text = UTM_ZONE
    End Sub
    Private Sub calculatevaluesforeachtextbox()
        ' A failed conversion jumps to the empty Catch, so later pairs and the box refresh are
        ' skipped while fields already set keep their new values.
        Try
            Dim st = ValuesTextBox.Text
            Dim res As New List(Of String)
            Dim res1 As New List(Of String)
            ' Splits on character code 77, then each piece on spaces, giving one flat token list.
            For Each es In st.Split(Chr(77))
                For Each es1 In es.Split(Chr(32))
                    res.Add(es1)
                Next
            Next

            For Each s As String In res
                ' Removes ": ", tabs and line-break characters so labels compare as bare words.
                s = s.Replace(": ", "").Replace(vbCrLf, "")
                s = s.Replace(vbTab, "")
                s = s.Replace(Chr(10), "")
                s = s.Replace(Chr(13), "")
                s = s.Replace(vbCr, "")
                s = s.Replace(vbLf, "")
                res1.Add(s)
            Next
            If res1.Count > 1 Then
                ' Each token that follows a label is converted into that field; tokens
                ' "UTM_ZONE","31" set UTM_ZONE to 31, and a repeated label overwrites the earlier
                ' value.
                For i = 1 To res1.Count - 1
                    If res1(i - 1) = "EASTING" Then
                        EASTING = res1(i)
                    ElseIf res1(i - 1) = "NORTHING" Then
                        NORTHING = res1(i)
                    ElseIf res1(i - 1) = "UTM_ZONE" Then
                        UTM_ZONE = res1(i)
                    End If
                Next
            End If

            calculatetextboxfromavalues()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TextBox2_TextChanged(sender As Object, e As EventArgs) Handles ValuesTextBox.TextChanged
        calculatevaluesforeachtextbox()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        IsReady = True
        GetNumericDouble(EastingTextBox, EASTING)
        GetNumericDouble(NorthingTextBox, NORTHING)
        GetNumericinteger(ZoneTextBox, UTM_ZONE)
        GetNumericDouble(ElevationTextBox, ReferenceElevation)
        ' getutm runs after the boxes are parsed because it needs the current NORTHING and
        ' UTM_ZONE.
        getutm()
        If IsReady Then

            selectedOk = True
            Me.Close()
        End If
    End Sub
    ''' <summary>
    ''' Zone 31 with northing -5 gives 32600 + 100 + 31 = 32731; with northing 5 it gives 32631.
    ''' </summary>
    Private Sub getutm()
        ''get the EPSG according to assumed zone and positions
        Dim isSouth = 0
        ''get south
        If NORTHING < 0.0 Then
            isSouth = 100
        End If

        epsg = 32600 + isSouth + UTM_ZONE
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles CancelDialogButton.Click
        Me.Close()
    End Sub

    Private Sub BTN_LaunchCadmapper_Click(sender As Object, e As EventArgs) Handles LaunchMapperButton.Click
        Try
            Process.Start("http://mapper.example")
        Catch ex As Exception

        End Try
    End Sub
End Class
