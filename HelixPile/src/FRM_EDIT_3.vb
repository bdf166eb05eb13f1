' A modal chooser between point, line and surface loads for a design section. The second
' constructor labels the buttons, then blocks in ShowDialog until a button handler stores the
' choice in N and hides the form. Afterwards it either opens the matching load editor or, when
' erasing, returns a code through the ByRef MyNN, and finally disposes the form. The first
' constructor only builds and localizes the form and registers its controls in the given XML.
Partial Class FRM_EDIT_3

    ''' <summary>
    ''' Read only after ShowDialog returns; the point button and closing the window leave this
    ''' initial value.
    ''' </summary>
    Private N As Integer = NumericConstants.GetInt(0)
    Private nSectionCur As Integer

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' Вызов необходим для конструктора форм Windows.
        InitializeComponent()
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New(MyNST As Integer, MySS As String, MyN11 As Integer, MyN22 As Integer, ByRef MyNN As Integer, DoErase As Boolean, nSectionCur1 As Integer)
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nSectionCur1
        Me.TitleLabel.Text = MySS
        Me.LineLoadButton.Text = LNG_LineLoad & MyN11
        Me.SurfaceButton.Text = LNG_SurfaceLoad & MyN22
        ' Hide in any button handler ends this modal call, so N is read only after the user has
        ' chosen.
        Call Me.ShowDialog()

        If Not (DoErase) Then
            Select Case N
                Case NumericConstants.GetInt(2)
                    Try
                        Dim lineLoadForm As New FRM_EditLineLoad(MyN11, CountryLookup.DesignSections(nSectionCur).CurrentStage, nSectionCur)
                    Catch ex As Exception


                    End Try
                Case NumericConstants.GetInt(3)
                    Try
                        Dim surfaceLoadForm As New FRM_EditSurfaceLoad(MyN22, MyNST, nSectionCur)
                    Catch ex As Exception


                    End Try
            End Select
        Else
            ' Stays -1 when N matches neither case below.
            MyNN = -1
            Select Case N
                Case NumericConstants.GetInt(2)
                    Try
                        MyNN = NumericConstants.GetInt(0)
                    Catch ex As Exception


                    End Try
                Case NumericConstants.GetInt(3)
                    Try
                        MyNN = NumericConstants.GetInt(3)
                    Catch ex As Exception


                    End Try
            End Select
        End If
        Try
            Call MyBase.Dispose()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_Point_Click(sender As Object, e As EventArgs) Handles PointButton.Click
        ' Ends the dialog without setting N.
        Me.Hide()
    End Sub

    Private Sub BTN_LineLoad_Click(sender As Object, e As EventArgs) Handles LineLoadButton.Click
        N = NumericConstants.GetInt(2)
        Me.Hide()
    End Sub

    Private Sub BTN_Sur_Click(sender As Object, e As EventArgs) Handles SurfaceButton.Click
        N = NumericConstants.GetInt(3)
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        Call FormLocalizer.InitFormLocale(Me)
    End Sub
End Class
