' Shows a modal grid editor for a pressure profile's points and, only when OK is pressed, writes
' the edited rows back into the same profile object. The PressureProfile constructor fills a
' two-column DataTable from the profile, binds it to PressureGrid and blocks on ShowDialog.
' Afterwards it reads the grid back through GetCalcData and then calls
' SummaryTableBuilder.ExamineAllLinks. The OK and Cancel handlers only hide the form, which ends
' ShowDialog, and GetValues tells the constructor which button closed it. A second constructor
' only localizes the controls and records them in an XML document without showing the form.
Imports System.Windows.Forms

Public Class FRM_CustomPressures

    '------------------------------------------------------------------------------------------------------
    '---------------------------------- INPUT GET DATA (PL, SL, SP) ---------------------------------------
    ' 1. Lateral Resist loads
    Dim SLTable As New DataTable
    ''' <summary>
    ''' Set only by the OK handler; the constructor checks it after ShowDialog returns to decide
    ''' whether to copy the grid back into the profile.
    ''' </summary>
    Public GetValues As Boolean = False
    '-------------------------------------------------------------------------------------------------------

    '-------------------------------------------------------------------------------------------------------
    Dim Row_SL As Integer : Dim Col_SL As Integer
    '------------------------------------------------------
    Dim Row_add, Col_add As Integer
    '---------------------------------------------
    Dim LastLinkNum As Integer
    '------------------------------------------------------------------------------------------------------

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        ' Records this form's controls under node in xDoc; this constructor never shows the
        ' dialog.
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub
    Private m_sngResult As Integer
    Friend Sub New(ByRef Data As UnitConversions.PressureProfile)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        Try
            Call InitializeSLDATA(Data)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ". InitializeSLDATA")
        End Try
        ' m_sngResult picks the title: 0 uses iPan, 1 uses iPedestals, and any other value keeps
        ' the designer title.
        If m_sngResult = 0 Then
            Me.Text = iPan
        Else
            If m_sngResult = 1 Then Me.Text = iPedestals
        End If
        ' Blocks until OK or Cancel hides the form.
        Me.ShowDialog()
        If GetValues = True Then
            Try
                Call GetCalcData(Data, Me.PressureGrid)
            Catch ex As Exception
                MsgBox(ex.ToString, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & ". InitializeSLDATA")
            End Try
            ' Runs after OK even if every grid row failed to parse and the profile was left with
            ' no points.
            Call SummaryTableBuilder.ExamineAllLinks(LastLinkNum, CountryLookup.Project3D.DesignSections)
        End If
    End Sub
    '*******************************************************************************
    '******************** METHODS ArrayData ****************************************
    'SUBROUTINE INITIALIZE ARRAY DATA TABLE
    Private Sub InitializeSLDATA(ByRef Data As UnitConversions.PressureProfile)
        ' Change notifications are suspended while columns and rows are added and resumed by
        ' EndLoadData below.
        Me.SLTable.BeginLoadData()
        Dim cnt As Integer
        Dim column, column1 As DataColumn
        column = New DataColumn() : column1 = New DataColumn()
        column.ColumnName = iPan & CountryLookup.Project3D.GeneralInfo.pan & "s"
        column1.ColumnName = iTheHeight & CountryLookup.Project3D.GeneralInfo.UnitName & "s"
        column.DataType = System.Type.GetType("System.Double", True)
        column1.DataType = System.Type.GetType("System.Double", True)
        ' New rows typed into the grid start at 0 in both columns.
        column.DefaultValue = 0 : column1.DefaultValue = 0
        SLTable.Columns.Add(column) : SLTable.Columns.Add(column1)
        Me.PressureGrid.DataSource = Me.SLTable
        ' A failure while filling keeps the rows added so far and is not reported to the user.
        Try
            For cnt = 0 To Data.Points.Count - 1
                ' Column 0 takes Data.Y and column 1 takes Data.P for each index of Data.Points.
                Call AddSLtableRow(Data.Y(cnt), Data.P(cnt))
            Next cnt
        Catch ex As Exception
        End Try
        Me.SLTable.EndLoadData()
        Row_SL = 0 : Col_SL = 0
    End Sub
    Private Sub AddSLtableRow(ByVal yValue As Double, ByVal pValue As Double)
        Dim row As DataRow = Me.SLTable.NewRow
        row(0) = yValue : row(1) = pValue
        ' AcceptChanges after each add leaves every loaded row in the Unchanged state.
        SLTable.Rows.Add(row) : SLTable.AcceptChanges()
    End Sub
    '----------------------------------------------------------------------------------------
    '------------------------------------BTN (OK, CANCEL, ACCEPT)----------------------------
    '----------------------------------------------------------------------------------------
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        GetValues = True : Hide()
    End Sub
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Hide()
    End Sub
    '----------------------------------------------------------------------------------------
    '------------------------------------METHODS (SEARCH)------------------------------------
    '-------------------------------------Date Validations---------------------------
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ' Reports problems by throwing an exception whose message is meant for the user, so a
        ' caller has to catch it.
        If sender.Text.Type = 0 Then
            Throw New System.Exception("Invalid entry. Please enter a value.")
        Else
            Dim blnIsNumeric As Boolean = IsNumeric(CStr(sender.Text))
            If blnIsNumeric = False Then
                Throw New System.Exception("Invalid numeric entry.")
            End If
            If blnIsNumeric = True Then
                ' CLng rounds before the sign test, so "-0.4" becomes 0 and passes, while "-0.6"
                ' becomes -1 and is rejected.
                If CLng(sender.Text) < 0 Then
                    Throw New System.Exception("Negative numbers are not allowed.")
                End If
            End If
        End If
    End Sub
    '-------------------------------------------Catches------------------------------
    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Type = 0 Then
            ' Unlike ValidatePositiveNumber, this case replaces the text with "0" instead of
            ' throwing; only non-numeric text throws.
            sender.Text = "0"
            Exit Sub
        Else
            Dim blnIsNumeric As Boolean = IsNumeric(CStr(sender.Text))
            If blnIsNumeric = False Then
                Throw New System.Exception("Invalid entry.")
            End If
        End If
    End Sub
    '----------------------------------------------------------------------------------------------
    Private Sub GetCalcData(ByRef cData As UnitConversions.PressureProfile, ByRef SLgrid As System.Windows.Forms.DataGridView)
        Dim a_SL As Double
        Dim b_SL As Double
        Dim cnt As Integer
        ' The old point list is replaced before reading, so points from rows that fail below are
        ' lost rather than kept.
        cData.Points = New System.Collections.Generic.List(Of GraphDrawing2.DataPoint)
        For cnt = 0 To SLgrid.Rows.Count - 1
            ' Skips the grid's placeholder row for new entries, which holds no committed data.
            If SLgrid.Rows(cnt).IsNewRow = True Then
                Continue For
            End If
            Try
                ' Column 1 becomes Y and column 0 becomes X; a row where either parse fails, or
                ' whose cell has no value so ToString throws, is dropped without a message.
                If Not Double.TryParse(SLgrid.Item(1, cnt).Value.ToString, b_SL) Then Throw New Exception
                If Not Double.TryParse(SLgrid.Item(0, cnt).Value.ToString, a_SL) Then Throw New Exception
                cData.Points.Add(New GraphDrawing2.DataPoint With {.X = a_SL, .Y = b_SL})
            Catch ex As Exception
            End Try
        Next cnt
    End Sub
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
    Public Sub Form_loading(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        VoiceCommands.EnableTracing = True
    End Sub
    Public Sub Form_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Tracing is on while the form is shown; hiding it through OK or Cancel raises
        ' VisibleChanged and turns it off again.
        If Not Me.Visible Then VoiceCommands.EnableTracing = False
    End Sub
End Class
