''' <summary>
''' Edits the project's geotextile list in a modal dialog through a working copy. The second
''' constructor copies each entry of CountryLookup.Project3D.GeoTextiles into SteelStrapList, fills
''' the list box, shows the dialog and, only if OK set GetValues, rebuilds the project list from the
''' working copy before disposing. SteelStrapList, ICuserF and the list box items share positions,
''' so every add or remove touches all three. Selecting an entry fills the text boxes; each box's
''' Validating handler checks its text and its Validated handler writes the text back to the
''' selected working entry.
''' </summary>
Public Class FRM_Geotextiles
#Region "Define Variables"
#Region "Public"
    ''' <summary>
    ''' Set only by the OK handler and read by the constructor after ShowDialog returns; it stays
    ''' False after Cancel, after declining the recalculation warning, or when the window is closed.
    ''' </summary>
    Public GetValues As Boolean = False
    ''' <summary>
    ''' Working copy edited by the form; position i matches list box item i.
    ''' </summary>
    Dim SteelStrapList As New List(Of ReinforcementLists.GeoTextile)
#End Region
#Region "Private"
    ''' <summary>
    ''' Index into DesignSections of the section whose unit info is shown and whose calculated flags
    ''' OK clears.
    ''' </summary>
    Dim NsectionCur As Integer
    ''' <summary>
    ''' Parallel to SteelStrapList: entries loaded at start hold their position in the project list,
    ''' entries made by New or Import hold -1; delete removes the entry at the same position.
    ''' </summary>
    Dim ICuserF As New List(Of Integer)

#End Region
#End Region

#Region "Constructors"
    ''' <summary> Constructor Pane for Various Objects Xml based </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        MyBase.New() ' This call is required by the Windows Form Designer.
        InitializeComponent() ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        ' Nothing is read from the project or shown here; the form only serves as a source of
        ' controls for FormLocalizer together with the given document node.
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary> Constructor Form for Geotextiles</summary>
    Public Sub New(ByRef MyN As Integer, ByRef NsectionCur1 As Integer, nGSindex As Integer)

        ' This call is required by the Windows Form Designer.
        MyBase.New()
        InitializeComponent() ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        'Store to the Global variable of the form. Geometric Properties
        NsectionCur = NsectionCur1
        With CountryLookup.Project3D

            ' With no geotextiles the tabs, list and Delete are disabled; New and Import stay
            ' usable because Enable_form does not touch them.
            If .GeoTextiles.Count = 0 Then
                'DisableForms
                Call Enable_form(False)
            Else
                'EnableForms
                Call Enable_form(True)
                'POPULATE LIST Box
                For i = 0 To .GeoTextiles.Count - 1
                    ' A fresh entry per project geotextile receives Copy from the project entry;
                    ' the form edits these, and the project list is rebuilt from them only after
                    ' OK.
                    SteelStrapList.Add(New ReinforcementLists.GeoTextile(False))
                    ICuserF.Add(i)
                    .GeoTextiles(i).Copy(SteelStrapList(i), False)
                Next
            End If

            ' Unit labels come from the current section's ProjectInfo, so NsectionCur must be a
            ' valid section index before this call.
            UpdateMyUnits(.DesignSections(NsectionCur).ProjectInfo)
            If SteelStrapList.Count <> 0 Then
                'Populate List Box
                Call UpdateSSlist(SteelStrapList)
            End If
        End With

        Try
            ' Setting the index raises SelectedIndexChanged, which fills the text boxes; an index
            ' outside the list throws and is swallowed, leaving nothing selected.
            TiebackList.SelectedIndex = nGSindex
        Catch ex As Exception
            'fallaba cuando las listas estaban vacias
        End Try

        ' Blocks until OK or Cancel hides the form; the constructor owns the whole life of the
        ' dialog, reading and disposing it before returning.
        Me.ShowDialog()

        'GET VALUES 
        If GetValues Then
            ' Only after OK is the project list replaced; after Cancel this step is skipped.
            GetSteelStripValues()
        End If
        Me.Dispose()

    End Sub



#End Region


#Region "FORM FUNCTIONS"


    Private Sub InitFormLocale()
        ' Applies the locale to this form; both constructors call it right after
        ' InitializeComponent.
        Call FormLocalizer.InitFormLocale(Me)
    End Sub


    Private Sub Enable_form(ByRef enabled As Boolean)

        ' The tabs, Delete button and list are switched together; New, Import, OK and Cancel keep
        ' their state.
        MainTabs.Enabled = enabled
        DeleteButton.Enabled = enabled
        TiebackList.Enabled = enabled
    End Sub


    Private Sub UpdateMyUnits(ByVal units As ProjectInfoHelper.ProjectInfo2)


        ' Top and left labels show Panel alone, while the width, area, length and weight labels
        ' show Material and Panel joined by " - ".
        Dim mytext As String = units.Panel
        Dim mytext2 As String = units.Material & " - " & units.Panel


        UnitLabelTop.Text = mytext
        UnitLabelLeft.Text = mytext

        ' UnitSystem 1 gives "kN/m"; every other value gives "lb/ft".
        If CountryLookup.Project3D.GeneralInfo.UnitSystem = 1 Then
            UnitSystemLabel.Text = "kN/m"
        Else
            UnitSystemLabel.Text = "lb/ft"
        End If

        WidthUnitLabel.Text = mytext2
        AreaUnitLabel.Text = mytext2
        LengthUnitLabel.Text = mytext2
        WeightUnitLabel.Text = mytext2

    End Sub

    Private Sub UpdateSSlist(ByVal items As List(Of ReinforcementLists.GeoTextile))
        'Purpose: Rewrite the List of geotextiles

        'Variables
        Dim i As Integer
        ' For an empty list this is -1, so the loop does not run and the list box is left empty.
        Dim myTBindex As Integer = items.Count - 1

        'Update List
        TiebackList.Items.Clear()
        ' Names are added in list order, which keeps list box position i aligned with items(i).
        For i = 0 To myTBindex
            ' Add the current row to the list box.
            TiebackList.Items.Add(items(i).Name)
        Next
    End Sub


    Private Sub UpdateSSform(ByVal item As ReinforcementLists.GeoTextile)
        With Me
            ' Enables the tabs, then copies all ten fields into their boxes, with each value
            ' turned into text on assignment.
            MainTabs.Enabled = True
            NameTextBox.Text = item.Name
            LlTextBox.Text = item.LL
            LwTextBox.Text = item.LW
            UweightTextBox.Text = item.Uweight
            PolymerTextBox.Text = item.Polymer
            StrainTextBox.Text = item.Strain
            CreepTextBox.Text = item.Creep
            LtsTextBox.Text = item.LTS
            TtsTextBox.Text = item.TTS
            JTextBox.Text = item.J
        End With
    End Sub


    Private Sub GetSSform(ByRef item As ReinforcementLists.GeoTextile)
        With Me
            ' Reverse of UpdateSSform: all ten boxes are read back into item, converting the text
            ' to each property's type on assignment.
            item.Name = NameTextBox.Text

            item.LL = LlTextBox.Text
            item.LW = LwTextBox.Text
            item.Uweight = UweightTextBox.Text
            item.Polymer = PolymerTextBox.Text
            item.Strain = StrainTextBox.Text
            item.Creep = CreepTextBox.Text
            item.LTS = LtsTextBox.Text
            item.TTS = TtsTextBox.Text
            item.J = JTextBox.Text


        End With


    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' The warning appears only when IsCalculated is set; StageCount 1 chooses the first
        ' wording, any other count the second.
        If IsCalculated Then
            Dim answer As Integer
            If UnitConversions.StageCount = 1 Then
                answer = MsgBox("Warning, the section has been calculate. If you change the relative terrain geometry the results may be incorrect or missing." & vbCrLf & vbCrLf _
                            & "Would you like to continue", MsgBoxStyle.OkCancel, AppTitle & " - HP")
            Else
                answer = MsgBox("There are results from a previous calculation associated with this model. If you change the input values, please re-run to update the current solution" & vbCrLf & vbCrLf _
                            & "Would you like to continue?", MsgBoxStyle.OkCancel, AppTitle & " - HP")
            End If
            ' Declining leaves GetValues False, but the form is still hidden below, so the
            ' constructor saves nothing.
            If answer = vbOK Then
                GetValues = True
                ' NEW CODE RESET STAGE TO ONE

                With CountryLookup.Project3D
                    .DesignSections(NsectionCur).IsCalculated = False
                    ' Only the section's current stage, reached through CurrentStage, is marked
                    ' uncalculated along with the section.
                    .DesignSections(NsectionCur).Stages(.DesignSections(NsectionCur).CurrentStage).IsCalculated = False
                End With

                ''End RESET
            End If
        Else
            GetValues = True
        End If


        ' Hiding ends ShowDialog, and the constructor then reads GetValues.
        Me.Hide()

    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Hiding with GetValues False makes the constructor skip GetSteelStripValues.
        GetValues = False
        Me.Hide()
    End Sub

    Private Sub GetSteelStripValues()

        Dim i As Integer
        Dim myTBindex As Integer = SteelStrapList.Count - 1
        With CountryLookup.Project3D
            'Update Values
            .GeoTextiles.Clear()
            For i = 0 To myTBindex
                .GeoTextiles.Add(New ReinforcementLists.GeoTextile(False))
                ' Each working entry is copied into a new project entry at the same position.
                SteelStrapList(i).Copy(.GeoTextiles(i), False)
            Next

        End With

    End Sub

#End Region

#Region "Menu Ribbons"

    Private Sub BTNNew_Click(sender As Object, e As EventArgs) Handles NewButton.Click
        Dim myindex As Integer = 0

        Try
            SteelStrapList.Add(New ReinforcementLists.GeoTextile(False))
            ' The name comes from the new position, e.g. with 2 entries the new one is index 2,
            ' named "Geotextile_3".
            myindex = SteelStrapList.Count - 1
            SteelStrapList(myindex).Name = "Geotextile_" & CStr(myindex + 1)
            TiebackList.Items.Add(SteelStrapList(myindex).Name)
            ' Selecting the new entry raises SelectedIndexChanged, which loads it into the text
            ' boxes.
            TiebackList.SelectedIndex = myindex

            'ICuserF IS USED TO KNOW WHAT IS THE VERSION OF THE GEOTEXTILE. 
            ' If it is equal to -1 then the geotextile has been modified.
            ICuserF.Add(-1)

            'EnableForms
            Call Enable_form(True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RBTN_Delete_Click(sender As Object, e As EventArgs) Handles DeleteButton.Click
        Try 'Check if allows to delete
            Dim Answer As Integer
            Dim idx As Integer = TiebackList.SelectedIndex
            ' L is the last index before removal, so L = 0 means only one entry exists.
            Dim L As Integer = SteelStrapList.Count - 1
            If L >= 0 Then
                ' DefaultButton2 makes No the default answer.
                Answer = MsgBox("Warning , the existing data in the current selected Geotextile will be deleted" & vbCrLf & vbCrLf _
                                & "Would you like to continue", CType(MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, MsgBoxStyle), "Steel Strap")

                If Answer = MsgBoxResult.Yes Then

                    ' Removing the only entry leaves nothing to edit, so the editing controls are
                    ' turned off first.
                    If L = 0 Then
                        Call Enable_form(False)
                    End If

                    ' The same idx is removed from all three collections to keep positions
                    ' aligned; with no selection idx is -1, the first RemoveAt throws, the Catch
                    ' swallows it and nothing is removed.
                    SteelStrapList.RemoveAt(idx)
                    ICuserF.RemoveAt(idx)
                    TiebackList.Items.RemoveAt(idx)
                    ' Selection moves to the new last entry, e.g. deleting from 3 entries selects
                    ' index 1; removing the only entry gives -1.
                    TiebackList.SelectedIndex = L - 1

                End If
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub LST_Tiebacks_SelectedIndexChanged_1(sender As Object, e As EventArgs) Handles TiebackList.SelectedIndexChanged
        'Purpose: Update the form once changed the selected geotextile
        Try
            Dim SW_indexInt As Integer
            'Variables
            SW_indexInt = TiebackList.SelectedIndex

            ' Loads the selected working entry into the boxes; any exception here ends the handler
            ' through the empty Catch.
            Call UpdateSSform(SteelStrapList(SW_indexInt))

            If SW_indexInt >= 0 Then
                DetailsGroup.Enabled = True
            Else
                DetailsGroup.Enabled = False
            End If

        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_Import_Click(sender As Object, e As EventArgs) Handles ImportButton.Click
        Dim dlg As New FRM_GeotextileDatabase
        ' The database dialog is created here, and its values are used only when PassValues is
        ' True.
        If dlg.PassValues Then
            Dim msg As String = "This option will update selected Geotextile with the database information."
            msg &= vbCrLf & "Would you like to continue?"
            Dim myindex As Integer

            'show the modified geotextile  
            myindex = SteelStrapList.Count - 1
            ' With an empty list there is nothing to overwrite, so the database values go straight
            ' into a new entry without asking.
            If myindex < 0 Then
                'add new
                SteelStrapList.Add(New ReinforcementLists.GeoTextile(False))
                myindex = SteelStrapList.Count - 1
                dlg.PassToGeotextile(SteelStrapList(myindex))

                'ICuserF IS USED TO KNOW WHAT IS THE VERSION OF THE GEOTEXTILE. 
                ' If it is equal to -1 then the geotextile has been modified.
                ICuserF.Add(-1)

                TiebackList.Items.Add(SteelStrapList(myindex).Name)

                TiebackList.SelectedIndex = myindex
            Else

                ' The entry at position Count - 1, the last one, is the one Yes overwrites.
                If MsgBox(msg, CType(MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, MsgBoxStyle), "Warning - New Geotextile") = MsgBoxResult.Yes Then
                    ' The list box text is refreshed because the database values may change the
                    ' entry's name.
                    dlg.PassToGeotextile(SteelStrapList(myindex))

                    'In case the user modify the name of the geotextile
                    TiebackList.Items(myindex) = SteelStrapList(myindex).Name
                Else
                    'add new
                    SteelStrapList.Add(New ReinforcementLists.GeoTextile(False))
                    ' Answering No keeps the existing entries and appends the database values as a
                    ' new last entry.
                    myindex = SteelStrapList.Count - 1
                    dlg.PassToGeotextile(SteelStrapList(myindex))

                    'ICuserF IS USED TO KNOW WHAT IS THE VERSION OF THE GEOTEXTILE. 
                    ' If it is equal to -1 then the geotextile has been modified.
                    ICuserF.Add(-1)

                    TiebackList.Items.Add(SteelStrapList(myindex).Name)
                End If
                ' Selecting the updated or added entry refreshes the text boxes from it.
                TiebackList.SelectedIndex = myindex


            End If

        End If

    End Sub

#End Region

#Region "VALIDATE INPUT"
    'Validate Positive Number Input
    Private Sub ValidatePositiveNumber(ByVal a As Object)
        ' Empty text, non-numeric text or a value below zero after CLng throws; each Validating
        ' caller catches the exception and shows its message.
        If a.Text.Length = 0 Then
            Throw New Exception("Please enter a valid value")
        Else
            Dim myIntValue = IsNumeric(CStr(a.Text))
            If myIntValue = False Then
                Throw New Exception("Please enter a numeric value")

            ElseIf myIntValue = True Then
                ' CLng rounds first, so "-0.4" becomes 0 and passes while "-0.6" becomes -1 and
                ' fails; text too large for a Long makes CLng throw, which the caller also
                ' reports.
                If CLng(a.Text) < 0 Then
                    Throw New Exception("The value needs to be greater or equal than 1")

                End If
            End If
        End If
    End Sub

    'Validate Number Input
    Private Sub ValidateNumber(ByVal a As Object)
        ' Empty text is replaced by the word "Empty" without raising an error; only non-empty text
        ' that is not numeric throws.
        If a.Text.Length = 0 Then
            a.Text = "Empty"

        Else

            Dim myIntValue = IsNumeric(CStr(a.Text))
            If myIntValue = False Then
                Throw New Exception("Please enter a numeric value")
            End If
        End If
    End Sub

#Region "All textboxes banks"


    Private Sub TXT_j_stiff_Validated(sender As Object, e As EventArgs) Handles JTextBox.Validated

        ' Validated is raised only when Validating was not cancelled; the error marker is cleared
        ' and the text stored on the entry selected in the list.
        ValidationErrors.SetError(sender, "")
        Dim key As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        SteelStrapList(index).J = sender.Text

    End Sub
    Private Sub TXT_j_Validated(sender As Object, e As EventArgs) Handles JTextBox.Validated

        ValidationErrors.SetError(sender, "")
        Dim key As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        SteelStrapList(index).J = sender.Text

    End Sub

    Private Sub TXT_name_Validated(sender As Object, e As EventArgs) Handles NameTextBox.Validated
        'Clear error message
        ValidationErrors.SetError(sender, "")

        'initialize variables

        Dim name As String = sender.Text

        ' The same index places the name in both the list box and the working list, keeping them
        ' aligned.
        Dim index As Integer = TiebackList.SelectedIndex

        Dim anchorlist As String

        Try
            'Block to test

            For i = 0 To TiebackList.Items.Count - 1
                If StrComp(name, anchorlist, CompareMethod.Text) = 0 Then
                    Throw New Exception("The name you have entered already exists")
                End If
            Next i
            'Good block
            'update name in list box
            Me.TiebackList.Items(index) = name

            ' Reselecting keeps the renamed entry selected after its list box text is replaced.
            Me.TiebackList.SelectedIndex = index

            'update name in form
            Me.NameTextBox.Text = name
            'update name in list
            SteelStrapList(index).Name = name

        Catch ex As Exception
            ' A failure shows beside the box; unlike Validating, focus is not held.
            ValidationErrors.SetError(sender, ex.Message)
        End Try

    End Sub

    ''' <summary> A procedure used to validate that the geotextile name input is not
    ''' already used by another geotextile in the list</summary>
    ''' <remarks> This procedure uses the ValidationErrors error provider to display the error message </remarks>
    ''' <param name="sender"> The geotextile name textbox</param>
    ''' <param name="e"> The validating event arguments </param>
    Private Sub TXT_name_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles NameTextBox.Validating

        ' Compares the typed name with every list name except the selected one, ignoring case, so
        ' "geo_1" is refused when another entry is "GEO_1"; renaming an entry to its own name
        ' passes.
        Dim count As Integer = TiebackList.Items.Count

        Dim i As Integer


        Dim name As String


        Dim index As Integer = TiebackList.SelectedIndex
        Try
            name = sender.Text

            Dim anchorlist As String

            For i = 1 To count

                anchorlist = Me.TiebackList.Items(i - 1)

                If StrComp(name.ToUpper, anchorlist.ToUpper, CompareMethod.Text) = 0 And index <> i - 1 Then
                    Throw New Exception("The name you have entered already exists")
                End If

            Next
        Catch ex As Exception
            ' Cancelling keeps focus in the box and suppresses Validated, so a refused name never
            ' reaches the list or the working entry.
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try

    End Sub

    Private Sub TXT_LL_Validated(sender As Object, e As EventArgs) Handles LlTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim key As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        ' Stores the accepted text on the selected working entry; like every other Validated
        ' handler here, it needs a selected entry to index.
        SteelStrapList(index).LL = sender.Text
    End Sub
    Private Sub TXT_LL_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles LlTextBox.Validating
        Try
            ' Cancelling on failure keeps a rejected value out of the working entry, the same
            ' pattern the other numeric boxes follow.
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_LW_Validated(sender As Object, e As EventArgs) Handles LwTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim key As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        SteelStrapList(index).LW = sender.Text
    End Sub
    Private Sub TXT_LW_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles LwTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Uweight_Validated(sender As Object, e As EventArgs) Handles UweightTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim key As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        SteelStrapList(index).Uweight = sender.Text
    End Sub
    Private Sub TXT_Uweight_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles UweightTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Strain_Validated(sender As Object, e As EventArgs) Handles StrainTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim key As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        SteelStrapList(index).Strain = sender.Text
    End Sub
    Private Sub TXT_Strain_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles StrainTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Polymer_Validated(sender As Object, e As EventArgs) Handles PolymerTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim key As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        ' Polymer is free text; storing it inside Try shows any failure, such as no selection, as
        ' an error marker.
        Try
            SteelStrapList(index).Polymer = key
        Catch ex As Exception
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Polymer_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles PolymerTextBox.Validating
        Dim count As Integer = TiebackList.Items.Count
        Dim inputname As String
        Dim index As Integer = TiebackList.SelectedIndex
        ' No format check is made, so any polymer text is accepted.
        Try
            inputname = sender.Text 'Make a string out of the textbox contents
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Creep_Validated(sender As Object, e As EventArgs) Handles CreepTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim key As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        ' Reached only when CreepTextBox passed ValidatePositiveNumber.
        SteelStrapList(index).Creep = sender.Text
    End Sub
    Private Sub TXT_Creep_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles CreepTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_LTS_Validated(sender As Object, e As EventArgs) Handles LtsTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim key As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        SteelStrapList(index).LTS = sender.Text
    End Sub
    Private Sub TXT_LTS_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles LtsTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_TTS_Validated(sender As Object, e As EventArgs) Handles TtsTextBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim key As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        SteelStrapList(index).TTS = sender.Text
    End Sub
    Private Sub TXT_TTS_Validating(sender As Object, e As ComponentModel.CancelEventArgs) Handles TtsTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
#End Region

#End Region

    'Public Event calling in Form_main
    Public Sub Form_loading(sender As Object, e As EventArgs) Handles MyBase.Load
        'Global Variable
        VoiceCommands.EnableTracing = True

    End Sub

    ''' <summary>
    ''' Tracing is switched on at load and off once the form is hidden, which both OK and Cancel do.
    ''' </summary>
    Public Sub Form_VisibleChanged(sender As Object, e As EventArgs) Handles MyBase.VisibleChanged
        'Global Variable
        If Me.Visible = False Then
            VoiceCommands.EnableTracing = False
        End If
    End Sub


End Class
