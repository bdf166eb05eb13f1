''' <summary>
''' A modal dialog that asks for a new elevation and applies it to the design sections of
''' CountryLookup.Project3D. Either it flattens every point of a stage's LeftSurface to the typed
''' value, or it shifts whole sections, borings and surface lines by the difference from a reference
''' point. The second constructor does all the work in order: it resolves the parent section, stores
''' the mode values, sets the default checks and captions and prefills the value box. It then shows
''' the dialog and, if nsai is True once the dialog is hidden, calls GetLEVELValues and then
''' ExamineAllLinks. GetLEVELValues reads the value box, the ItemList checks and the radio buttons
''' to decide which stages and object kinds change. The Validating handlers keep the text boxes
''' numeric and the stage numbers within bounds.
''' </summary>
Public Class FRM_LEVEL
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Mode code taken from the constructor's nn argument. GetLEVELValues and the constructor
    ''' compare it against NumericConstants values to choose between flattening, shifting and the
    ''' layout variants.
    ''' </summary>
    Private nSoil As Integer = -1
    ''' <summary>
    ''' Taken from the constructor's nW argument. Only the value 0 prefills the dialog and lets
    ''' GetLEVELValues change stages.
    ''' </summary>
    Private nBoring As Integer
    ''' <summary>
    ''' Stage index from the constructor's MyN argument, used as both ends of the stage range when
    ''' RadioCurrent is checked.
    ''' </summary>
    Private idPressioni As Integer
    ''' <summary>
    ''' Checked by the constructor after ShowDialog returns. The OK handler sets it from GetInt(0)
    ''' and Cancel sets it from GetInt(1), and changes are applied only while it is True.
    ''' </summary>
    Private nsai As Boolean = NumericConstants.GetInt(1)
    ''' <summary>
    ''' Index into DesignSections, replaced by the GetMyDSparent result in the constructor before
    ''' any other use.
    ''' </summary>
    Private nSelezione As Integer ' SEZIONE CORRENTE

    ''' <summary>
    ''' Applies the typed elevation to one section. When nSECT is below NumericConstants.GetInt(1),
    ''' it applies it to every section and then also moves borings and surface lines.
    ''' </summary>
    Public Sub GetLEVELValues(ByVal nSECT As Integer)
        Dim n2 As Integer
        Dim i As Integer
        Dim myN As Integer
        Dim myM As Integer
        Dim UNDO_givenY As Double
        Dim elementi As Integer
        Dim applicavariazioneafrom As Integer
        ' The implicit conversion relies on the ValueBox Validating handler having kept the text
        ' numeric.
        Dim tmpEL As Double = ValueBox.Text
        ' The checked state of each ItemList entry, read by the same indexes the constructor uses
        ' for the defaults, tells MOVE_ALL which kinds of object to shift.
        Dim punti As Boolean = Me.ItemList.GetItemChecked(NumericConstants.GetInt(1))
        Dim pali As Boolean = Me.ItemList.GetItemChecked(NumericConstants.GetInt(0))
        Dim tiranti As Boolean = Me.ItemList.GetItemChecked(NumericConstants.GetInt(3))
        Dim muretti As Boolean = Me.ItemList.GetItemChecked(NumericConstants.GetInt(2))
        Dim sondaggi As Boolean = Me.ItemList.GetItemChecked(NumericConstants.GetInt(15))
        Dim strutture As Boolean = Me.ItemList.GetItemChecked(NumericConstants.GetInt(16))
        Dim carico As Boolean = Me.ItemList.GetItemChecked(NumericConstants.GetInt(17))
        Dim intaglio As Boolean = Me.ItemList.GetItemChecked(NumericConstants.GetInt(18))
        ' On the all-sections path, the pile and anchor flags are overridden with GetInt(1)
        ' whatever the user checked.
        If nSECT < NumericConstants.GetInt(1) Then
            pali = NumericConstants.GetInt(1)
            tiranti = NumericConstants.GetInt(1)
        End If
        Dim nStart As Integer = nSECT
        Dim nEnd As Integer = nSECT
        ' All sections are covered, from index GetInt(1) up to the upper bound of dimension
        ' GetInt(1) of DesignSections.
        If nSECT < NumericConstants.GetInt(1) Then
            nStart = NumericConstants.GetInt(1)
            nEnd = CountryLookup.Project3D.DesignSections.GetUpperBound(NumericConstants.GetInt(1))
        End If
        For n2 = nStart To nEnd
            ' The radio buttons fix the stage range for each section. RadioAll runs to the stage
            ' count, RadioRange uses the From and To boxes checked by the Pr1 and Pr2 handlers,
            ' and RadioCurrent uses idPressioni only.
            If Me.RadioAll.Checked Then                                     ' Applica a tutte le selezioni
                applicavariazioneafrom = NumericConstants.GetInt(1)
                elementi = CountryLookup.Project3D.DesignSections(n2).Stages.Count - NumericConstants.GetInt(0)
            End If
            If Me.RadioRange.Checked Then
                applicavariazioneafrom = FromStageBox.Text
                elementi = ToStageBox.Text
            End If
            If Me.RadioCurrent.Checked Then                                 ' Applica solo alla selezione corrente
                applicavariazioneafrom = Me.idPressioni
                elementi = Me.idPressioni
            End If
            ' Stages are changed only when the dialog was opened from the excavation, with nW
            ' equal to 0.
            If Me.nBoring = 0 Then
                ' Flattening: every LeftSurface point from index GetInt(1) up gets the same Y. For
                ' example, points at 10.2, 9.8 and 10.0 with 9.5 typed all become 9.5.
                If Me.nSoil <= NumericConstants.GetInt(1) Then
                    For myN = applicavariazioneafrom To elementi
                        For myM = NumericConstants.GetInt(1) To CountryLookup.Project3D.DesignSections(n2).Stages(myN).LeftSurface.GetUpperBound(NumericConstants.GetInt(1))
                            CountryLookup.Project3D.DesignSections(n2).Stages(myN).LeftSurface(myM).Y = tmpEL
                        Next
                    Next
                End If
                If Me.nSoil = NumericConstants.GetInt(3) Then
                    ' The reference Y is the first point of stage GetInt(1). The shift is the
                    ' typed value minus it, so typing 12.5 over a reference of 10.0 moves
                    ' everything by 2.5.
                    UNDO_givenY = CountryLookup.Project3D.DesignSections(n2).Stages(NumericConstants.GetInt(1)).LeftSurface(NumericConstants.GetInt(1)).Y
                    ' No prompt and no move when the typed value equals the reference.
                    If tmpEL <> UNDO_givenY Then
                        ' The MsgBox result is kept in applicavariazioneafrom, and the shown shift
                        ' is rounded to GetInt(3) decimals.
                        applicavariazioneafrom = MsgBox("E' possibile applicare la modifica a tutto lo scavo." & vbNewLine & "La modifica si può fare anche su ogni singolo cedimento." & vbNewLine & "Si desidera regolare la quota di scavo di " & CStr(Math.Round(tmpEL - UNDO_givenY, NumericConstants.GetInt(3))) & "?" & vbNewLine & "ATTENZIONE: tutte le eventuali perforazioni fuori sezione non verranno modificate.", NumericConstants.GetInt(0), "Applicare Variazioni?")
                        ' Only a result equal to GetInt(0) shifts the section, together with the
                        ' kinds of object selected by the flags read above.
                        If applicavariazioneafrom = NumericConstants.GetInt(0) Then
                            SummaryTableBuilder.MOVE_ALL(NumericConstants.GetDouble(8), tmpEL - UNDO_givenY, CountryLookup.Project3D.DesignSections(n2), punti, pali, tiranti, muretti, sondaggi, strutture, carico, intaglio)
                        End If
                    End If
                End If
            End If
        Next n2
        n2 = n2 - NumericConstants.GetInt(0)
        If nSECT < NumericConstants.GetInt(1) Then ' Altrimenti significa che sto facendo da RIBALTA...
            ' The borings are shifted once, after the loop, by the same difference used for the
            ' sections.
            SummaryTableBuilder.MOVE_BORINGS(CountryLookup.Project3D.Borings, NumericConstants.GetDouble(8), tmpEL - UNDO_givenY)
            ' SurfaceLines may be Nothing, so it is tested before it is counted.
            If Not CountryLookup.Project3D.DesignSections(n2).SurfaceLines Is Nothing Then
                ' Each surface line of section n2, from index GetInt(1) to Count minus GetInt(0),
                ' gets the same shift as the borings.
                For i = NumericConstants.GetInt(1) To CountryLookup.Project3D.DesignSections(n2).SurfaceLines.Count - NumericConstants.GetInt(0)
                    Call CountryLookup.Project3D.DesignSections(n2).SurfaceLines(i).Move(NumericConstants.GetDouble(8), tmpEL - UNDO_givenY)
                Next
            End If
        End If
    End Sub



#Region "Validazione dati"

    ''' <summary>
    ''' Verifica che il valore inserito sia un valore >= a 0.
    ''' </summary>
    ''' <param name="a"></param>
    ''' <remarks></remarks>
    Private Sub ValidatePositiveNumber(ByVal a As Object)
        ' A text whose length equals GetInt(1) is rejected with the PleaseInputValue message
        ' before any numeric check.
        If a.text.Length = NumericConstants.GetInt(1) Then Throw New Exception(My.Resources.PleaseInputValue)
        If IsNumeric(CStr(a.Text)) Then
            ' CLng rounds a fractional entry before it is compared with the lower bound.
            If CLng(a.Text) < NumericConstants.GetInt(1) Then Throw New Exception(My.Resources.ValueLessThanZero)
        Else
            Throw New Exception(My.Resources.ValNotNumeric)
        End If
    End Sub

    ''' <summary>
    ''' Unlike ValidatePositiveNumber, a text of length GetInt(1) is replaced with ZeroString
    ''' instead of being rejected, and other non-numeric text throws.
    ''' </summary>
    Private Sub ValidateNumber(ByVal a As Object)
        If a.text.Length = NumericConstants.GetInt(1) Then
            a.text = My.Resources.ZeroString
        ElseIf Not IsNumeric(CStr(a.Text)) Then
            Throw New Exception(My.Resources.ValNotNumeric)
        End If
    End Sub


    Private Sub TXT_EL_Validated(ByVal a As Object, ByVal b As System.EventArgs) Handles ValueBox.Validated
        ' Clears the error icon that the Validating handler set on a failed entry.
        ValidationProvider.SetError(a, "")                                    ' Quando viene validato resetta tutto
    End Sub

    Private Sub TXT_EL_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs) Handles ValueBox.Validating
        Try
            ValidateNumber(a)
        Catch ex As Exception
            ' Setting Cancel keeps focus in the box while the ErrorProvider shows the message,
            ' until Validated clears it.
            b.Cancel = NumericConstants.GetInt(0)
            ValidationProvider.SetError(a, ex.Message)
        End Try
    End Sub
    ' [controllo validazione]

    Private Sub TXT_Pr1_Validated(ByVal a As Object, ByVal b As System.EventArgs)
        ValidationProvider.SetError(a, "")                                    ' Quando viene validato resetta tutto
    End Sub

    ''' <summary>
    ''' Controlla che il numero inserito per la prima pressione sia compreso tra 0 e il numero dell'ultima pressione del piano
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub TXT_Pr1_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs)
        Dim i1 As Integer
        Dim nstages As Integer
        Try
            ValidatePositiveNumber(a)
            i1 = CInt(a.text)
            ' Writing the parsed integer back normalises the text, so "03" becomes "3".
            a.text = i1
            nstages = CInt(Me.ToStageBox.Text)
            ' The upper bound is the larger of the To box and the section's Nstages. With To at 4
            ' and Nstages at 6, any value from GetInt(1) to 6 is accepted.
            nstages = Math.Max(nstages, CountryLookup.Project3D.DesignSections(Me.nSelezione).Nstages)
            Dim nMin1 As Integer = NumericConstants.GetInt(1)
            Dim nMax1 As Integer = nstages
            ' Any exception in the Try block, including a failed CInt of ToStageBox, ends up as an
            ' error on this box.
            If i1 < nMin1 Or i1 > nMax1 Then Throw New Exception(My.Resources.Value_must_be_in_the_range & CStr(nMin1) & My.Resources.And_1 & CStr(nMax1))
        Catch ex As Exception
            b.Cancel = NumericConstants.GetInt(0)
            ValidationProvider.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr2_Validated(ByVal a As Object, ByVal b As System.EventArgs)
        ValidationProvider.SetError(a, "")                                    ' Quando viene validato resetta tutto
    End Sub

    Private Sub TXT_Pr2_Validating(ByVal a As Object, ByVal b As System.ComponentModel.CancelEventArgs)
        Dim i As Integer
        Dim MyL As Integer
        Dim n1 As Integer
        Try
            ValidatePositiveNumber(a)
            i = CInt(a.text)
            a.text = i
            MyL = CountryLookup.Project3D.DesignSections(Me.nSelezione).Nstages
            n1 = CInt(Me.FromStageBox.Text)
            ' The lower bound is the From value but never below GetInt(1), and the upper bound is
            ' Nstages. With From at 2 and Nstages at 6, the range is 2 to 6.
            n1 = Math.Max(NumericConstants.GetInt(1), n1)
            Dim nMin1 As Integer = n1
            Dim nMax1 As Integer = MyL
            If i < nMin1 Or i > nMax1 Then Throw New Exception(My.Resources.Value_must_be_in_the_range & CStr(nMin1) & My.Resources.And_1 & CStr(nMax1))
        Catch ex As Exception
            b.Cancel = NumericConstants.GetInt(0)
            ValidationProvider.SetError(a, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Il tasto 'OK'.
    ''' </summary>
    ''' <param name="a"></param>
    ''' <param name="b"></param>
    ''' <remarks></remarks>
    Private Sub BTNok_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles OkButton.Click
        Dim MyRes As Integer
        ' A confirmation is needed only when the project is already calculated, and its wording
        ' depends on UnitConversions.StageCount.
        If UnitConversions.IsCalculated Then ' Va reso il progetto, a meno di non applicare queste variazioni su un nuovo moinitoraggio
            If UnitConversions.StageCount = NumericConstants.GetInt(0) Then
                MyRes = MsgBox(My.Resources.Applying_variations_to_the_layer & My.Resources.Make_sure_you_have_first_defined_a_new_monitoring, NumericConstants.GetInt(0), UnitConversions.AppTitle & My.Resources.Warning)
            Else
                MyRes = MsgBox(My.Resources.Applying_variations_to_the_layer & My.Resources.Continue_question, NumericConstants.GetInt(0), UnitConversions.AppTitle & My.Resources.Variation_1)
            End If
            ' On confirmation, the section and its current stage have IsCalculated set to
            ' GetInt(1). Any other answer leaves nsai as it was.
            If MyRes = NumericConstants.GetInt(0) Then
                nsai = NumericConstants.GetInt(0)
                CountryLookup.Project3D.DesignSections(Me.nSelezione).IsCalculated = NumericConstants.GetInt(1)
                CountryLookup.Project3D.DesignSections(Me.nSelezione).Stages(CountryLookup.Project3D.DesignSections(Me.nSelezione).CurrentStage).IsCalculated = NumericConstants.GetInt(1)
            End If
        Else
            nsai = NumericConstants.GetInt(0)
        End If
        ' Hide rather than Close lets ShowDialog return inside the constructor with every field
        ' still usable.
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles CancelButton.Click
        ' Cancel sets nsai from GetInt(1), the same value it starts with.
        nsai = NumericConstants.GetInt(1)
        Me.Hide()
    End Sub

#End Region

#Region "Inizializzazione form"

    ''' <summary>
    ''' Used for localisation only: builds the controls and records them into xDoc under node,
    ''' without showing the dialog or touching the project.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        ' Questa istruzione chiama il Documento Designer (non modificare!)
        InitializeComponent()
        InitFormLocale()
        FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' MyN is the stage, nn becomes nSoil, nW becomes nBoring and nSectionCur1 is the starting
    ''' section. The constructor then shows the dialog and applies the result itself.
    ''' </summary>
    Public Sub New(ByVal MyN As Integer, ByVal nn As Integer, ByVal nW As Integer, ByVal nSectionCur1 As Integer)
        ' Questa istruzione chiama il Documento Designer (non modificare!)
        InitializeComponent()
        InitFormLocale()
        Me.nSelezione = nSectionCur1 ' SEZIONE CORRENTE

        ' Every later index into DesignSections, here and in GetLEVELValues, uses the parent
        ' section returned by GetMyDSparent.
        Me.nSelezione = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, Me.nSelezione)

        Me.nSoil = nn
        Me.nBoring = nW

        ' The unit caption depends on the section's UnitSystem.
        If CountryLookup.Project3D.DesignSections(Me.nSelezione).Geometry.UnitSystem = NumericConstants.GetInt(0) Then
            Me.UnitLabel.Text = My.Resources.ZeroString
        Else
            Me.UnitLabel.Text = CountryLookup.GeneralInfo.Panel
        End If
        ' Default checks for the object kinds, at the same indexes GetLEVELValues reads.
        Me.ItemList.SetItemChecked(NumericConstants.GetInt(1), NumericConstants.GetInt(0))
        Me.ItemList.SetItemChecked(NumericConstants.GetInt(0), NumericConstants.GetInt(0))
        Me.ItemList.SetItemChecked(NumericConstants.GetInt(3), NumericConstants.GetInt(1))
        Me.ItemList.SetItemChecked(NumericConstants.GetInt(2), NumericConstants.GetInt(0))
        Me.ItemList.SetItemChecked(NumericConstants.GetInt(15), NumericConstants.GetInt(0))
        Me.ItemList.SetItemChecked(NumericConstants.GetInt(16), NumericConstants.GetInt(0))
        Me.ItemList.SetItemChecked(NumericConstants.GetInt(17), NumericConstants.GetInt(0))
        Me.ItemList.SetItemChecked(NumericConstants.GetInt(18), NumericConstants.GetInt(1))
        ' When StageCount equals GetInt(0), the captions are replaced by the resource names for
        ' the object kinds.
        If UnitConversions.StageCount = NumericConstants.GetInt(0) Then
            Me.ItemList.Items(NumericConstants.GetInt(1)) = My.Resources.Section_points
            Me.ItemList.Items(NumericConstants.GetInt(0)) = My.Resources.Piles
            Me.ItemList.Items(NumericConstants.GetInt(3)) = My.Resources.Anchors
            Me.ItemList.Items(NumericConstants.GetInt(2)) = My.Resources.Walls
            Me.ItemList.Items(NumericConstants.GetInt(15)) = My.Resources.Borings
            Me.ItemList.Items(NumericConstants.GetInt(16)) = My.Resources.Structures
            Me.ItemList.Items(NumericConstants.GetInt(17)) = My.Resources.Load
            Me.ItemList.Items(NumericConstants.GetInt(18)) = My.Resources.Intaglio_n_n_condizionato
        End If
        ' The value box is prefilled and idPressioni is set only for nW equal to 0. Otherwise
        ' ValueBox keeps its designer text.
        If nW = 0 Then                                                        ' Modifica dallo SCAVO
            Dim tmpY As Double
            Select Case Me.nSoil
                Case 0
                    ' Case 0 prefills the highest Y of the stage's LeftSurface. The loop starts at
                    ' index GetInt(0) while the seed comes from index GetInt(1).
                    tmpY = CountryLookup.Project3D.DesignSections(Me.nSelezione).Stages(MyN).LeftSurface(NumericConstants.GetInt(1)).Y
                    For nP As Integer = NumericConstants.GetInt(0) To CountryLookup.Project3D.DesignSections(Me.nSelezione).Stages(MyN).LeftSurface.GetUpperBound(NumericConstants.GetInt(1))
                        tmpY = Math.Max(CountryLookup.Project3D.DesignSections(Me.nSelezione).Stages(MyN).LeftSurface(nP).Y, tmpY)
                    Next
                Case -1
                    ' Case -1 prefills the lowest Y. With points at 10.2, 9.8 and 10.0 it shows
                    ' 9.8, where case 0 would show 10.2.
                    tmpY = CountryLookup.Project3D.DesignSections(Me.nSelezione).Stages(MyN).LeftSurface(NumericConstants.GetInt(1)).Y
                    For nP As Integer = NumericConstants.GetInt(0) To CountryLookup.Project3D.DesignSections(Me.nSelezione).Stages(MyN).LeftSurface.GetUpperBound(NumericConstants.GetInt(1))
                        tmpY = Math.Min(CountryLookup.Project3D.DesignSections(Me.nSelezione).Stages(MyN).LeftSurface(nP).Y, tmpY)
                    Next
                Case 2
                    ' Case 2 only adjusts the radio buttons, so tmpY keeps the Double default when
                    ' it is written to ValueBox.
                    Me.RadioAll.Checked = NumericConstants.GetInt(0)
                    Me.RadioRange.Enabled = NumericConstants.GetInt(1)
                    Me.RadioCurrent.Enabled = NumericConstants.GetInt(1)
            End Select
            Me.ValueBox.Text = tmpY
            ' The header and title depend on nSoil, with separate captions when StageCount equals
            ' GetInt(0).
            Select Case Me.nSoil
                Case 0
                    Me.HeaderLabel.Text = My.Resources.New_EL_masl
                    Me.Text = My.Resources.Variation_1
                    If UnitConversions.StageCount = NumericConstants.GetInt(0) Then
                        Me.HeaderLabel.Text = My.Resources.New_head_elevation
                        Me.Text = My.Resources.Variation_in_a_BL
                    End If
                Case 1
                    Me.HeaderLabel.Text = My.Resources.New_EL_masl
                    Me.Text = My.Resources.Variation_1
                    If UnitConversions.StageCount = NumericConstants.GetInt(0) Then
                        Me.HeaderLabel.Text = My.Resources.New_Elev
                        Me.Text = My.Resources.Variation_in_a_BL
                    End If
                Case -1
                    Me.HeaderLabel.Text = My.Resources.New_EL_masl_for_pressure
                    Me.Text = My.Resources.Variation_1
                    If UnitConversions.StageCount = NumericConstants.GetInt(0) Then
                        Me.HeaderLabel.Text = My.Resources.New_EL_strain
                        Me.Text = My.Resources.Variation_in_a_BL
                    End If
                Case 2
                    If UnitConversions.StageCount = NumericConstants.GetInt(0) Then
                        Me.HeaderLabel.Text = My.Resources.New_Ground_elevation
                        Me.Text = My.Resources.Variazione_in_uno_Scavo
                    Else
                        Me.HeaderLabel.Text = My.Resources.Nuova_quota_a_piano_campagna
                        Me.Text = My.Resources.Variazione_su_unarea
                    End If
                    ' Case 2 enlarges the values group and moves the mode group, buttons and form
                    ' down by 35, then disables and hides ItemList.
                    Me.ValuesGroup.Height += NumericConstants.GetInt(45)
                    Me.ModeGroup.Top += NumericConstants.GetInt(35)
                    Me.CancelButton.Top += NumericConstants.GetInt(35)
                    Me.OkButton.Top += NumericConstants.GetInt(35)
                    Me.Height += NumericConstants.GetInt(35)
                    Me.ItemList.Enabled = NumericConstants.GetInt(0)                 ' si perchè tanto è selezionato di default!
                    Me.ItemList.Visible = NumericConstants.GetInt(0)
            End Select
            ' Stored so that RadioCurrent in GetLEVELValues targets this stage.
            Me.idPressioni = MyN
        End If

        ' Blocks until OK or Cancel hides the form. Everything below runs after the dialog closes.
        ShowDialog()
        If nsai Then ' Significa che ho premuto su "esci con sua nSelezione"
            Dim nSectFinest As Integer = nSelezione
            ' When nSoil equals GetInt(3) and the DesignSections upper bound is above GetInt(1),
            ' the user can choose to apply the change to every section.
            If Me.nSoil = NumericConstants.GetInt(3) Then
                If CountryLookup.Project3D.DesignSections.GetUpperBound(NumericConstants.GetInt(1)) > NumericConstants.GetInt(1) Then
                    ' An answer equal to GetInt(17) sets nSectFinest to -1, which GetLEVELValues
                    ' compares with GetInt(1) to take the all-sections path.
                    If MsgBox("Rilevata presenza di superfici identificate. E' possibile applicare la modifica a tutto lo scavo." & vbNewLine & "La modifica si può fare anche su ogni singolo cedimento." & vbNewLine & "Applica la stessa variazione a tutti gli scavi in Sezione?", NumericConstants.GetInt(15), "Applicare Variazioni?") = NumericConstants.GetInt(17) Then
                        nSectFinest = -1
                    End If
                End If
            End If
            Call GetLEVELValues(nSectFinest)
            ' Runs after the values are written, on the parent section.
            Call SummaryTableBuilder.ExamineAllLinks(Me.nSelezione, CountryLookup.Project3D.DesignSections)
        End If

    End Sub

    Private Sub InitFormLocale()
        ' Shared by both constructors, right after InitializeComponent.
        FormLocalizer.InitFormLocale(Me)
    End Sub

#End Region

End Class
