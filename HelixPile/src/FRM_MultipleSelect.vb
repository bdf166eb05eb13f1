''' <summary>
''' A modal picker lists the points, line loads, surcharges or helical supports found at a clicked
''' location, and then edits or erases the chosen one. The second constructor does the whole job: it
''' stores the candidate index arrays, checks the radio button for the first kind present, shows
''' itself with ShowDialog, and after the dialog closes calls LaunchEditOptions or MyForm_EraseItems
''' depending on mode and EditVal. Checking a radio button raises its CheckedChanged handler, which
''' calls Update_Multiple_Form to refill ItemList for that kind. The selected row index is then used
''' against the stored arrays and the CountryLookup.DesignSections(nSection) model.
''' </summary>
Public Class FRM_MultipleSelect
    Public PointLeft() As Integer ' Points
    Public PointRight() As Integer
    Public LineLoads() As Integer ' Linear loads
    Public SurchargeLoads() As Integer 'Surface Loads
    Public FootingLoads() As Integer 'Footings
    Public HelicalSupports() As Integer 'Supports
    Public StageNumber As Integer ' Stage
    ''' <summary>
    ''' Index into CountryLookup.DesignSections, copied from nSectionCur1 and used by every model
    ''' lookup and editor form below.
    ''' </summary>
    Dim nSection As Integer
    ''' <summary>
    ''' Set True only by the OK button, so closing through Cancel leaves it False and no edit or
    ''' erase follows ShowDialog.
    ''' </summary>
    Public EditVal As Boolean = False
    '
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        ' This constructor only builds and localizes the controls and hands the form, xDoc and
        ' node to AddControlFormToXml; it never shows the dialog.
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    ' Just selects the desired object and allows the user to edit the properties of the object or causes the erase command of a point, load line, surface load or support
    Public Sub New(ByVal LST_PL() As Integer, ByVal LST_PR() As Integer, ByVal LST_L() As Integer, ByVal LST_S() As Integer,
                   ByVal LST_SP() As Integer, ByVal LST_F() As Integer, ByVal xT1 As Double, ByVal ZT1 As Double, ByVal nSectionCur1 As Integer)
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        ' Add any initialization after the InitializeComponent() call.
        nSection = nSectionCur1
        ' In forces mode the form acts as an eraser, so the title and OK caption change; the same
        ' test picks the erase path after ShowDialog.
        If DrawButton3Pushed Or DeepCommandManager.IsActive(Command_List.Forces) Then
            Text = "Forces (N)"
            OkButton.Text = "Apply"
        End If

        ' Coordinates are shown to three decimals, e.g. 12.34567 appears as "12.346".
        XTextBox.Text = Math.Round(xT1, 3)
        ZTextBox.Text = Math.Round(ZT1, 3)
        ' 
        Try
            ' GetUpperBound throws on a Nothing array, and that exception drives the cascade: if
            ' LST_PL is present only points are loaded. Otherwise LST_PR is tried, and if that
            ' fails too, each remaining kind is tried independently. Setting Checked raises the
            ' matching CheckedChanged handler, which fills ItemList.
            Dim n As Integer = LST_PL.GetUpperBound(0)
            ReDim PointLeft(n - 0)
            PointLeft = LST_PL
            RadioPoints.Checked = True
        Catch ex As Exception
            ' 
            Try
                Dim n As Integer = LST_PR.GetUpperBound(0)
                ReDim PointRight(n - 0)
                PointRight = LST_PR
                RadioPoints.Checked = True
            Catch ex2 As Exception
                '
                Try
                    ' These four blocks do not stop at the first success, so when several kinds
                    ' are present the last one loaded (supports before footings before surcharges
                    ' before line loads) is left checked.
                    Dim n As Integer = LST_L.GetUpperBound(0)
                    ReDim LineLoads(n - 0)
                    LineLoads = LST_L
                    RadioLineLoads.Checked = True
                    RadioLineLoads.Enabled = True
                Catch ex3 As Exception
                End Try
                '
                Try
                    Dim n As Integer = LST_S.GetUpperBound(0)
                    ReDim SurchargeLoads(n - 0)
                    SurchargeLoads = LST_S
                    RadioSurcharges.Checked = True
                    RadioSurcharges.Enabled = True
                Catch ex4 As Exception
                End Try
                '
                Try
                    Dim n As Integer = LST_F.GetUpperBound(0)
                    ReDim FootingLoads(n - 0)
                    FootingLoads = LST_F
                    RadioFootings.Checked = True
                    RadioFootings.Enabled = True
                Catch ex5 As Exception
                End Try
                '
                Try
                    Dim n As Integer = LST_SP.GetUpperBound(0)
                    ReDim HelicalSupports(n - 0)
                    HelicalSupports = LST_SP
                    RadioSupports.Checked = True
                    RadioSupports.Enabled = True
                Catch ex6 As Exception
                End Try
            End Try
        End Try
        '
        ItemList.SelectedIndex = 0
        ' 
        ShowDialog()
        ' 
        If DrawButton3Pushed = False Or DeepCommandManager.IsActive(Command_List.Forces) = False Then
            ' EditVal True means OK was pressed on a non-erasing form, so the selected item opens
            ' in its editor.
            If EditVal = True Then
                LaunchEditOptions()
            End If
        Else
            ' Erasing also needs OK, so a cancelled dialog leaves the model unchanged.
            If DrawButton3Pushed = True And EditVal = True Or DeepCommandManager.IsActive(Command_List.Forces) = True And EditVal = True Then
                MyForm_EraseItems()
            End If
        End If
        Me.Hide()
        ' 
        Try
            ' The form disposes itself inside its own constructor, and failures there are
            ' swallowed, so the caller must not reuse the instance.
            MyBase.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds ItemList for one kind chosen by nI: 0 points, 1 line loads, 2 surcharges, 4
    ''' supports, 3 leaves the list empty. Each row is a prefix plus the stored number, e.g. PL =
    ''' {3, 7} gives "P3" and "P7".
    ''' </summary>
    Public Sub Update_Multiple_Form(ByVal MyN As Integer, ByVal nI As Integer, ByRef PL() As Integer, ByRef PR() As Integer,
                                  ByRef L() As Integer, ByRef S() As Integer, ByRef SP() As Integer, ByRef F() As Integer)
        ItemList.Items.Clear()
        Dim lst() As String
        Select Case nI
            Case 0  ' Points
                Dim n1 As Integer = 0, n2 As Integer = 0, m1 As Integer
                Try
                    n1 = PL.GetUpperBound(0)
                    ' An empty array has upper bound -1 and adds nothing, while a Nothing array
                    ' throws and is caught, so either case leaves the list unfilled for that kind.
                    If n1 < 0 Then
                        Exit Try
                    Else
                        m1 = n1
                        ReDim lst(m1 - 0)
                        For i = 0 To n1
                            ItemList.Items.Add("P" & PL(i))
                        Next i
                    End If
                Catch ex As Exception
                End Try
                '                    
                Try
                    ' Right-side points follow the left-side ones in the same list, so a row index
                    ' past PointLeft's range refers to PointRight.
                    n2 = PR.GetUpperBound(0)
                    If n2 < 0 Then
                        Exit Try
                    Else
                        m1 = n1 + n2
                        ReDim Preserve lst(m1 - 0)
                        For i = 0 To n2
                            ItemList.Items.Add("R" & PR(i))
                        Next i
                    End If
                Catch ex As Exception
                End Try
            Case 1
                Try
                    Dim n1 As Integer = L.GetUpperBound(0)
                    If n1 < 0 Then
                        Exit Try
                    Else
                        Dim m1 As Integer = n1
                        ReDim lst(m1 - 0)
                        For i = 0 To n1
                            ItemList.Items.Add("LL" & L(i))
                        Next
                    End If
                Catch ex As Exception
                End Try
            Case 2
                Try
                    Dim n1 As Integer = S.GetUpperBound(0)
                    If n1 < 0 Then
                        Exit Try
                    Else
                        Dim m1 As Integer = n1
                        ReDim lst(m1 - 0)
                        For i = 0 To n1
                            ItemList.Items.Add("SL-" & S(i))
                        Next
                    End If
                Catch ex As Exception
                End Try
            Case 4
                Try
                    Dim n1 As Integer = SP.GetUpperBound(0)
                    If n1 < 0 Then
                        Exit Try
                    Else
                        Dim m1 As Integer = n1
                        ReDim lst(m1 - 0)
                        For i = 0 To n1
                            ItemList.Items.Add("HL" & SP(i).ToString)
                        Next
                    End If
                Catch ex As Exception
                End Try
            Case 3 : Exit Sub
        End Select
    End Sub

    Public Sub RB_Points_CheckedChanged(sender As Object, e As EventArgs) Handles RadioPoints.CheckedChanged
        ' CheckedChanged also fires on the button being unchecked, so only the newly checked
        ' button refreshes the list.
        If sender.Checked = True Then
            Update_Multiple_Form(StageNumber, 0, PointLeft, PointRight, LineLoads, SurchargeLoads, HelicalSupports, FootingLoads)
        End If
    End Sub

    Private Sub RB_LineLoads_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioLineLoads.CheckedChanged
        If sender.Checked = True Then
            Update_Multiple_Form(StageNumber, 1, PointLeft, PointRight, LineLoads, SurchargeLoads, HelicalSupports, FootingLoads)
        End If
    End Sub

    Private Sub RB_Surcharges_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioSurcharges.CheckedChanged
        If sender.Checked = True Then
            Update_Multiple_Form(StageNumber, 2, PointLeft, PointRight, LineLoads, SurchargeLoads, HelicalSupports, FootingLoads)
        End If
    End Sub

    Private Sub RB_Footings_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioFootings.CheckedChanged
        If sender.Checked = True Then
            Update_Multiple_Form(StageNumber, 3, PointLeft, PointRight, LineLoads, SurchargeLoads, HelicalSupports, FootingLoads)
        End If
    End Sub

    Private Sub RB_Supports_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles RadioSupports.CheckedChanged
        If sender.Checked = True Then
            Update_Multiple_Form(StageNumber, 4, PointLeft, PointRight, LineLoads, SurchargeLoads, HelicalSupports, FootingLoads)
        End If
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelButton.Click
        ' Hiding ends ShowDialog in the constructor, and with EditVal still False nothing else
        ' happens.
        Hide()
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OkButton.Click
        ' EditVal must be set before Hide, because the constructor reads it as soon as ShowDialog
        ' returns.
        EditVal = True
        Hide()
    End Sub

    ''' <summary>
    ''' Opens the editor for the item at ItemList's selected row, trying the kinds in order; each
    ''' editor is created and disposed right after its constructor returns. Any exception, such as
    ''' an index outside the array, is swallowed and the next checked kind is tried.
    ''' </summary>
    Private Sub LaunchEditOptions()
        Dim n As Integer
        Dim i As Integer
        Dim RealPoint As Boolean
        Dim SupportFlag As Boolean = False
        i = ItemList.SelectedIndex
        ' 
        If RadioPoints.Checked Then
            Try
                n = PointLeft.GetUpperBound(0)
                ' RealPoint is False when the stored point number equals 0 or equals n, the upper
                ' bound of PointLeft. E.g. PointLeft = {0, 5} gives n = 1, so picking 0 gives
                ' False and picking 5 gives True.
                If PointLeft(i) = 0 Or PointLeft(i) = n Then
                    RealPoint = False
                Else
                    RealPoint = True
                End If
                If n >= 0 Then
                    ' The point's X and Y come from the current stage's LeftSurface at that point
                    ' number, and the project's Left, Right, Bottom and Top extents are passed to
                    ' the coordinate form.
                    Dim FRM As New FRM_Coordinates(CountryLookup.DesignSections(nSection).Stages(StageNumber).LeftSurface(PointLeft(i)).X, CountryLookup.DesignSections(nSection).Stages(StageNumber).LeftSurface(PointLeft(i)).Y, RealPoint, True,
                            CountryLookup.DesignSections(nSection).ProjectInfo.Left, CountryLookup.DesignSections(nSection).ProjectInfo.Right, CountryLookup.DesignSections(nSection).ProjectInfo.Bottom, CountryLookup.DesignSections(nSection).ProjectInfo.Top, nSection)
                    FRM.Dispose()
                    ' Exit Sub keeps a later radio branch from opening a second editor.
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
        End If
        ' 
        If RadioLineLoads.Checked Then
            Try
                n = LineLoads.GetUpperBound(0)
                If n >= 0 Then
                    Dim FRM As New FRM_EditLineLoad(LineLoads(i), StageNumber, nSection)
                    FRM.Dispose()
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
        End If
        '
        If RadioSurcharges.Checked Then
            Try
                n = SurchargeLoads.GetUpperBound(0)
                If n >= 0 Then
                    Dim FRM As New FRM_EditSurfaceLoad(SurchargeLoads(i), StageNumber, nSection)
                    FRM.Dispose()
                    Exit Sub
                End If
            Catch ex As Exception
            End Try
        End If
        '
        If RadioSupports.Checked Then
            Try
                n = HelicalSupports.GetUpperBound(0)
                If n >= 0 Then
                    ' SupportFlag starts False and is passed into the support form.
                    Dim FrmSupport As New FRM_HelicalPileSupport(HelicalSupports(i), StageNumber, nSection, SupportFlag)
                    FrmSupport.Dispose()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then removes the selected line load, surcharge or support from the
    ''' design section and calls SummaryTableBuilder.ResetCalculated on the stages.
    ''' </summary>
    Public Sub MyForm_EraseItems()
        Dim i As Integer
        Dim msg As String
        i = ItemList.SelectedIndex
        ' 
        msg = "Are you sure you want to erase the selected items?"
        Beep()
        ' Style 4 is the Yes/No button set, so D is vbYes or vbNo.
        Dim D = MsgBox(msg, 4, "DeepLS")
        ' 
        If D = vbYes Then
            Dim mStages As List(Of StageListHelpers.StageSettings)
            ' 
            If RadioLineLoads.Checked Then
                ' RemoveAt uses the list row i directly as the position in the section's LineLoads
                ' collection. The stage argument for ResetCalculated is the stored value
                ' LineLoads(i).
                CountryLookup.DesignSections(nSection).LineLoads.RemoveAt(i)
                mStages = CountryLookup.DesignSections(nSection).Stages()
                SummaryTableBuilder.ResetCalculated(mStages, LineLoads(i), True)
                Exit Sub
            End If
            '
            If RadioSupports.Checked Then
                Dim NewSupport As New MOD_Helical.Helical_Pile
                ' 
                NewSupport.Erase_HelicalSupport(HelicalSupports(i), CountryLookup.DesignSections(nSection).Anchors3, CountryLookup.DesignSections(nSection), True)
                mStages = CountryLookup.DesignSections(nSection).Stages()
                SummaryTableBuilder.ResetCalculated(mStages, CountryLookup.DesignSections(nSection).CurrentStage, True)
                Exit Sub
            End If
            '
            If RadioSurcharges.Checked Then
                ' Surcharges are also removed by list row i.
                CountryLookup.DesignSections(nSection).Surcharges.RemoveAt(i)
                mStages = CountryLookup.DesignSections(nSection).Stages()
                SummaryTableBuilder.ResetCalculated(mStages, CountryLookup.DesignSections(nSection).CurrentStage, True)
                Exit Sub
            End If
        Else
            Exit Sub
        End If
    End Sub

    Private Sub InitFormLocale()
        ' Called by both constructors after InitializeComponent so the controls exist before
        ' FormLocalizer processes them.
        FormLocalizer.InitFormLocale(Me)
    End Sub

End Class
