' A modal dialog that edits a copy of a load-import configuration and hands it back only when OK
' is pressed. The constructor clones the passed LoadImporter and fills the grid with one row per
' stage point load of each connection. It then shows itself and, after OK, copies the edited clone
' back through the ByRef argument. Cell edits are written into the clone during validation and
' mirrored to every row of the same connection, which the tag in column 0 identifies. The Import
' button reruns the import on the clone and rebuilds the grid, and the check box assigns design
' sections to all loads at once.
Imports System.Windows.Forms

Public Class FRM_ExternalLoadImporter
    ''' <summary>
    ''' Set to True only by the OK button; the constructor reads it after ShowDialog returns to
    ''' decide whether to copy the edits back.
    ''' </summary>
    Public GetVals As Boolean
    Private Data As New LoadImportData.LoadImporter


    ''' <summary>
    ''' The whole dialog runs inside this constructor and blocks until the form is hidden; Dataz is
    ''' replaced only when OK was pressed.
    ''' </summary>
    Friend Sub New(ByRef Dataz As LoadImportData.LoadImporter)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        InitDGV(CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)

        ' The form works on a clone, so Cancel leaves the caller's object untouched.
        Me.Data = Dataz.Clone

        ' This must follow InitDGV, because UpdateDGVrow picks section cells from the
        ' SectionColumn items that InitDGV adds.
        UdpateDGV(Me.Data, LoadsGrid)

        ' TYPE is used directly as the combo box index, so it must lie within the combo's item
        ' range.
        TypeComboBox.SelectedIndex = Me.Data.TYPE
        PathTextBox.Text = Me.Data.FilePath
        PassAllCheckBox.Checked = Me.Data.UseBoundingBox
        Me.ShowDialog()


        If GetVals = True Then
            Me.Data.TYPE = TypeComboBox.SelectedIndex

            ' Each connection's edited point becomes the offset of its load before the data is
            ' returned.
            For Each ITm In Me.Data.Items
                ITm.Load.OffsetX = ITm.Point.X
                ITm.Load.OffsetY = ITm.Point.Y
                ITm.Load.OffsetZ = ITm.Point.Z
            Next
            Me.Data.FilePath = PathTextBox.Text
            Me.Data.UseBoundingBox = PassAllCheckBox.Checked
            ' The caller gets a second clone, so its object does not share state with this form.
            Dataz = Me.Data.Clone
        End If

    End Sub

    ''' <summary>
    ''' Appends unit labels to the column headers and builds the section list. The two fixed entries
    ''' make the list index equal DSindex + 2, so -2 maps to "Unassign", -1 to "All", and 0 to the
    ''' first design section.
    ''' </summary>
    Private Sub InitDGV(ByRef CS As ProjectInfoHelper.ProjectInfo2, ByRef fnd As CountryLookup.ProjectModel)

        FxColumn.HeaderText = FxColumn.HeaderText + " [" + CS.Material + "]"
        FyColumn.HeaderText = FyColumn.HeaderText + " [" + CS.Material + "]"
        FzColumn.HeaderText = FzColumn.HeaderText + " [" + CS.Material + "]"

        MxxColumn.HeaderText = MxxColumn.HeaderText + " [" + CS.Packaging + "]"
        MyyColumn.HeaderText = MyyColumn.HeaderText + " [" + CS.Packaging + "]"
        MzzColumn.HeaderText = MzzColumn.HeaderText + " [" + CS.Packaging + "]"

        XColumn.HeaderText = XColumn.HeaderText + " [" + CS.Panel + "]"
        YColumn.HeaderText = YColumn.HeaderText + " [" + CS.Panel + "]"
        ZColumn.HeaderText = ZColumn.HeaderText + " [" + CS.Panel + "]"

        SectionColumn.Items.Add("Unassign")
        SectionColumn.Items.Add("All")

        For Each DS In fnd.DesignSections

            SectionColumn.Items.Add(DS.Name)

        Next

    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        Me.Hide()
    End Sub

    ''' <summary>
    ''' K is a running row index across all connections, and column 0's tag holds the connection
    ''' index. For example, connection 0 with two loads gives rows 0 and 1 tagged 0, and connection
    ''' 1 with one load gives row 2 tagged 1. A connection with no loads gets no rows. The rows are
    ''' added from index 0, so the grid must be empty first.
    ''' </summary>
    Private Sub UdpateDGV(ByRef Items As LoadImportData.LoadImporter, ByRef DGV As Windows.Forms.DataGridView)
        Dim K As Integer = -1

        For I = 0 To Items.Items.Count - 1
            For Each RC In Items.Items(I).Load.VAL
                K = K + 1

                DGV.Rows.Add()

                UpdateDGVrow(DGV, K, RC, Items.Items(I))

                DGV.Item(0, K).Tag = CInt(I)

            Next
        Next


    End Sub

    Private Sub UpdateDGVrow(ByRef DGV As Windows.Forms.DataGridView, ByRef K As Integer, ByRef RC As Loads.StagePointLoad, ByRef Item As LoadImportData.LoadConnection)
        DGV.Item(0, K).Value = Item.JointName
        DGV.Item(1, K).Value = RC.OutputCase
        DGV.Item(2, K).Value = RC.CaseType
        DGV.Item(3, K).Value = RC.StepType

        DGV.Item(4, K).Value = RC.FX
        DGV.Item(5, K).Value = RC.FY
        DGV.Item(6, K).Value = RC.FZ

        DGV.Item(7, K).Value = RC.Mxx
        DGV.Item(8, K).Value = RC.Myy
        DGV.Item(9, K).Value = RC.Mzz

        ' Applies the DSindex + 2 mapping and clamps it to the last entry. For example, DSindex 5
        ' with three sections (five items) shows item 4.
        Dim Index As Integer = Item.DSindex + 2

        Index = Math.Min(Index, SectionColumn.Items.Count - 1)

        DGV.Item(10, K).Value = SectionColumn.Items.Item(Index)
        DGV.Item(11, K).Value = Item.Point.X
        DGV.Item(12, K).Value = Item.Point.Y
        DGV.Item(13, K).Value = Item.Point.Z

        ' DeepFNDTYPE is used directly as an index into the deep type column's items.
        DGV.Item(14, K).Value = DeepTypeColumn.Items(Item.DeepFNDTYPE)
        DGV.Item(15, K).Value = Item.DX
        DGV.Item(16, K).Value = Item.DY
    End Sub

    ''' <summary>
    ''' Writes the edited value into the connection named by the row's tag, then copies it to every
    ''' other row with the same tag, so all loads of one joint show the same value. Any exception,
    ''' such as text that cannot be converted, sets Cancel and keeps the cell in edit mode. Columns
    ''' 0 to 9 are not handled, so edits there never reach the data.
    ''' </summary>
    Private Sub DGV_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles LoadsGrid.CellValidating
        Dim rIndex As Integer = e.RowIndex
        Dim IDN As Integer = CInt(LoadsGrid.Item(0, rIndex).Tag)

        Try
            Select Case e.ColumnIndex

                Case 10
                    Dim MatNum As Integer = SectionColumn.Items.IndexOf(e.FormattedValue)
                    ' This is the reverse of the display mapping: item 1 ("All") gives -1 and item
                    ' 0 ("Unassign") gives -2.
                    Me.Data.Items(IDN).DSindex = MatNum - 2
                    For I = 0 To LoadsGrid.Rows.Count - 1
                        If I <> rIndex Then
                            If LoadsGrid.Item(0, rIndex).Tag = LoadsGrid.Item(0, I).Tag Then
                                LoadsGrid.Item(10, I).Value = e.FormattedValue
                            End If
                        End If
                    Next

                Case 11
                    ' FormattedValue is converted implicitly to the coordinate's type; a failed
                    ' conversion throws into the Catch.
                    Me.Data.Items(IDN).Point.X = e.FormattedValue
                    For I = 0 To LoadsGrid.Rows.Count - 1
                        If I <> rIndex Then
                            If LoadsGrid.Item(0, rIndex).Tag = LoadsGrid.Item(0, I).Tag Then
                                LoadsGrid.Item(11, I).Value = e.FormattedValue
                            End If
                        End If
                    Next
                Case 12
                    Me.Data.Items(IDN).Point.Y = e.FormattedValue
                    For I = 0 To LoadsGrid.Rows.Count - 1
                        If I <> rIndex Then
                            If LoadsGrid.Item(0, rIndex).Tag = LoadsGrid.Item(0, I).Tag Then
                                LoadsGrid.Item(12, I).Value = e.FormattedValue
                            End If
                        End If
                    Next
                Case 13
                    Me.Data.Items(IDN).Point.Z = e.FormattedValue
                    For I = 0 To LoadsGrid.Rows.Count - 1
                        If I <> rIndex Then
                            If LoadsGrid.Item(0, rIndex).Tag = LoadsGrid.Item(0, I).Tag Then
                                LoadsGrid.Item(13, I).Value = e.FormattedValue
                            End If
                        End If
                    Next

                    'DEEPFND

                Case 14

                    Me.Data.Items(IDN).DeepFNDTYPE = DeepTypeColumn.Items.IndexOf(e.FormattedValue)


                    For I = 0 To LoadsGrid.Rows.Count - 1
                        If I <> rIndex Then
                            If LoadsGrid.Item(0, rIndex).Tag = LoadsGrid.Item(0, I).Tag Then
                                LoadsGrid.Item(14, I).Value = e.FormattedValue
                            End If
                        End If
                    Next

                Case 15
                    Me.Data.Items(IDN).DX = e.FormattedValue


                    For I = 0 To LoadsGrid.Rows.Count - 1
                        If I <> rIndex Then
                            If LoadsGrid.Item(0, rIndex).Tag = LoadsGrid.Item(0, I).Tag Then
                                LoadsGrid.Item(15, I).Value = e.FormattedValue
                            End If
                        End If
                    Next

                Case 16
                    Me.Data.Items(IDN).DY = e.FormattedValue


                    For I = 0 To LoadsGrid.Rows.Count - 1
                        If I <> rIndex Then
                            If LoadsGrid.Item(0, rIndex).Tag = LoadsGrid.Item(0, I).Tag Then
                                LoadsGrid.Item(16, I).Value = e.FormattedValue
                            End If
                        End If
                    Next

            End Select

        Catch ex As Exception

            e.Cancel = True
        End Try

    End Sub

    ''' <summary>
    ''' The path and type in the controls are pushed into the clone before importing. The grid is
    ''' cleared because UdpateDGV writes rows from index 0.
    ''' </summary>
    Private Sub BTN_IMPORT_Click(sender As Object, e As EventArgs) Handles ImportButton.Click
        Me.Data.FilePath = PathTextBox.Text
        Me.Data.TYPE = TypeComboBox.SelectedIndex

        LoadImportService.ImportLoads(CountryLookup.Project3D, Me.Data, True, False, False)

        LoadsGrid.Rows.Clear()

        UdpateDGV(Me.Data, LoadsGrid)
    End Sub

    Private Sub BTN_FILE_Click(sender As Object, e As EventArgs) Handles FileButton.Click

        Dim fdlg As New OpenFileDialog()
        fdlg.Filter = "InputFiles (*.TXT)|*.txt|XML Files (*.xml)|*.xml|XMLserialized Files (*.xls)|*.xls|CSV Files (*.csv)|*.csv|SAP2000 Files (*.sdb)|*.sdb|ETABS Files (*.edb)|*.edb|ALL Files (*.*)|*.*"


        ' Import types 1 and 5 narrow the filter to a single extension; every other type keeps the
        ' full list.
        If TypeComboBox.SelectedIndex = 1 Then
            fdlg.Filter = "XMLserialized Files (*.xls)|*.xls"
        End If

        If TypeComboBox.SelectedIndex = 5 Then
            fdlg.Filter = "XLSX Files (*.xlsx)|*.xlsx"
        End If


        fdlg.ShowDialog()


        ' FileName stays empty when the dialog is cancelled, so the current path is kept.
        If fdlg.FileName <> "" Then
            PathTextBox.Text = fdlg.FileName
            Me.Data.FilePath = fdlg.FileName

        End If


    End Sub

    ''' <summary>
    ''' Hides the form without setting GetVals, so the constructor discards the edits.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Runs on Click despite its name. With one design section, the prompt appears only when its
    ''' ModelType is 0, and Yes selects that section. Otherwise, including when the user answers No,
    ''' ALL stays True. With several sections, Yes assigns all of them. No opens a picker whose
    ''' choice is resolved to its parent section, and a negative result exits without any change.
    ''' </summary>
    Private Sub CHK_PassAlltoSingleMat_CheckedChanged(sender As Object, e As EventArgs) Handles PassAllCheckBox.Click
        Dim MAXDS As Integer = CountryLookup.Project3D.DesignSections.GetUpperBound(0)
        Dim ALL As Boolean = True
        Dim SECIND As Integer = 0

        If MAXDS = 0 Then
            If CountryLookup.Project3D.DesignSections(0).ModelType = 0 Then
                If MsgBox("Assign all loads to the design section?", MsgBoxStyle.YesNo, UnitConversions.AppTitle + " - Material") = MsgBoxResult.Yes Then
                    ALL = False
                    SECIND = 0
                End If


            End If

        Else
            If MsgBox("Assign all loads to all design sections? Select No to choose one design section.", MsgBoxStyle.YesNo, UnitConversions.AppTitle + " - Design Sections") = MsgBoxResult.Yes Then
                ALL = True

            Else
                ALL = False

                Dim DSLIST As List(Of String) = CountryLookup.Project3D.ReturnListOfDesignSectionNames
                Dim ff As New FRM_SelectFromList(DSLIST, SECIND, "Select Design Section Name")
                If ff.val < 0 Then Exit Sub


                SECIND = ff.val
                SECIND = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, SECIND)

            End If
        End If


        ' For a single section, column 10 shows item SECIND + 2 and DSindex becomes SECIND. For
        ' "All", it shows item 1 and DSindex becomes -1. Both branches set the deep type to index
        ' 1 in the grid and in the data.
        If ALL = False Then
            For I = 0 To LoadsGrid.Rows.Count - 1

                LoadsGrid.Item(10, I).Value = SectionColumn.Items.Item(SECIND + 2)
                LoadsGrid.Item(14, I).Value = DeepTypeColumn.Items(1)

            Next

            For Each itm In Data.Items
                itm.DSindex = SECIND
                itm.DeepFNDTYPE = 1


            Next


        Else
            For I = 0 To LoadsGrid.Rows.Count - 1

                LoadsGrid.Item(10, I).Value = SectionColumn.Items.Item(1)
                LoadsGrid.Item(14, I).Value = DeepTypeColumn.Items(1)

            Next

            For Each itm In Data.Items
                itm.DSindex = -1
                itm.DeepFNDTYPE = 1


            Next
        End If

    End Sub

End Class
