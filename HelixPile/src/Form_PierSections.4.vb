' Edits the dimensions and bar counts of a rectangular hollow pier section through text boxes on
' the form. loadRectangularHollowSection fills the boxes and two combo boxes from a section
' object. Each Validated handler checks its box and writes the value back to the section at
' SectionList.SelectedIndex in PierSectionstemp.Sections. It then calls that section's
' FEM_Reserv_Update and redraws through GraphicsUpdate. Loading and write-back use the same
' box-to-member pairs, so a value shown in a box returns to the member it came from, and rejected
' input only raises a message box.
Partial Public Class Form_PierSections
    Inherits System.Windows.Forms.Form

    'Обязательно для конструктора форм Windows Forms

    Sub loadRectangularHollowSection(pier)
        ' Setting Text here does not raise Validated, which fires only when a box loses focus, so
        ' loading never writes back or starts a recalculation. The pier argument is untyped, so
        ' its members are resolved at run time and must exist on whatever object is passed.
        ' WebDepthBox takes by and FlangeWidthBox takes bx, matching the handlers below.
        WebDepthBox.Text = pier.by
        FlangeWidthBox.Text = pier.bx
        ThicknessX.Text = pier.wx
        ThicknessY.Text = pier.wy
        HeightX.Text = pier.hx
        HeightY.Text = pier.hy
        NxoutTextBox.Text = pier.nxout
        NyoutTextBox.Text = pier.nyout
        InNodeX.Text = pier.nxin
        InNodeY.Text = pier.nyin
        DLongValueTextBox.Text = pier.dlong
        DTranTextBox.Text = pier.dtran
        STextBox2.Text = pier.s

        ' These stored values are used directly as list positions, so each must lie within its
        ' combo box's item range: rebars selects the ConcreteComboBox entry and rebara the
        ' ProfileBox entry.
        ConcreteComboBox.SelectedIndex = pier.rebars
        ProfileBox.SelectedIndex = pier.rebara
    End Sub

    ''' <summary>
    ''' Runs after WebDepthBox passes validation and loses focus, so the model changes once per
    ''' edit, not once per keystroke. The section edited is whichever one SectionList has selected
    ''' at that moment.
    ''' </summary>
    Private Sub recHo_bx_TextChanged(sender As Object, e As EventArgs) Handles WebDepthBox.Validated
        ' Empty or non-numeric text, such as "" or "abc", fails here and gets the numeric-value
        ' message. IsNumeric parses with the current culture's number format.
        If IsNumeric(WebDepthBox.Text) = True Then
            ' Comparing the String with the numeric epsilon converts the text to Double. So "-3"
            ' or "0" reaches the positive-value message, while "0.5" passes whenever epsilon is
            ' below 0.5.
            If WebDepthBox.Text > epsilon Then
                ' The write comes before FEM_Reserv_Update so that the update sees the new by
                ' value; GraphicsUpdate then redraws the refreshed section.
                PierSectionstemp.Sections(SectionList.SelectedIndex).by = WebDepthBox.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).FEM_Reserv_Update()
                GraphicsUpdate()
            Else
                ' After either message the box keeps the rejected text while the section keeps its
                ' previous by. The display and the model differ until a valid value is entered or
                ' the section is reloaded.
                MsgBox("Пожалуйста, введите положительное значение в поле 'ширина оголовка секции'!",
                    MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Пожалуйста, введите численное значение в поле 'ширина оголовка секции'!",
                       MsgBoxStyle.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' Same check, write, update and redraw sequence as the WebDepthBox handler, but writing bx;
    ''' the order of steps matters for the same reason.
    ''' </summary>
    Private Sub recHo_by_TextChanged(sender As Object, e As EventArgs) Handles FlangeWidthBox.Validated
        If IsNumeric(FlangeWidthBox.Text) = True Then
            If FlangeWidthBox.Text > epsilon Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).bx = FlangeWidthBox.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).FEM_Reserv_Update()
                GraphicsUpdate()
            Else
                MsgBox("Пожалуйста, введите положительное значение в поле 'длина оголовка секции'!",
                       MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Пожалуйста, введите численное значение в поле 'длина оголовка секции'!",
                       MsgBoxStyle.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' ThicknessX feeds wx, the member that loadRectangularHollowSection shows in this same box.
    ''' </summary>
    Private Sub recHo_tx_TextChanged(sender As Object, e As EventArgs) Handles ThicknessX.Validated
        If IsNumeric(ThicknessX.Text) = True Then
            If ThicknessX.Text > epsilon Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).wx = ThicknessX.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).FEM_Reserv_Update()
                GraphicsUpdate()
            Else
                MsgBox("Пожалуйста, введите положительное значение в поле 'поперечный размер стенки секции'!",
                   MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Пожалуйста, введите численное значение в поле 'поперечный размер стенки секции'!",
                   MsgBoxStyle.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' ThicknessY feeds wy; blank or whitespace-only input is caught by IsNumeric before any
    ''' conversion.
    ''' </summary>
    Private Sub recHo_ty_TextChanged(sender As Object, e As EventArgs) Handles ThicknessY.Validated
        If IsNumeric(ThicknessY.Text) = True Then
            If ThicknessY.Text > epsilon Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).wy = ThicknessY.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).FEM_Reserv_Update()
                GraphicsUpdate()

            Else
                MsgBox("Пожалуйста, введите положительное значение в поле 'продольный размер стенки секции'!",
                   MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Пожалуйста, введите численное значение в поле 'продольный размер стенки секции'!",
                   MsgBoxStyle.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' HeightX feeds hx; the same epsilon lower bound applies, with no upper bound and no check
    ''' against the other dimensions.
    ''' </summary>
    Private Sub recHo_hx_TextChanged(sender As Object, e As EventArgs) Handles HeightX.Validated
        If IsNumeric(HeightX.Text) = True Then
            If HeightX.Text > epsilon Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).hx = HeightX.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).FEM_Reserv_Update()
                GraphicsUpdate()
            Else
                MsgBox("Пожалуйста, введите положительное значение в поле 'среднее расстояние между стенками секции в поперечном направлении'!",
                                      MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Пожалуйста, введите численное значение в поле 'среднее расстояние между стенками секции в поперечном направлении'!",
                       MsgBoxStyle.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' HeightY feeds hy through the same steps, acting on the section selected in SectionList.
    ''' </summary>
    Private Sub recHo_hy_TextChanged(sender As Object, e As EventArgs) Handles HeightY.Validated
        If IsNumeric(HeightY.Text) = True Then
            If HeightY.Text > epsilon Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).hy = HeightY.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).FEM_Reserv_Update()
                GraphicsUpdate()
            Else
                MsgBox("Пожалуйста, введите положительное значение в поле 'среднее расстояние между стенками секции в продольном направлении'!",
                                       MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Пожалуйста, введите численное значение в поле 'среднее расстояние между стенками секции вв продольном направлении'!",
                                    MsgBoxStyle.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' Bar counts go through the same positive-number test as lengths, so the test alone does not
    ''' demand a whole number; how a value such as "2.5" is stored depends on the type of nxout.
    ''' </summary>
    Private Sub recHo_nxout_TextChanged(sender As Object, e As EventArgs) Handles NxoutTextBox.Validated
        If IsNumeric(NxoutTextBox.Text) = True Then
            If NxoutTextBox.Text > epsilon Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).nxout = NxoutTextBox.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).FEM_Reserv_Update()
                GraphicsUpdate()
            Else
                MsgBox("Пожалуйста, введите положительное значение в поле 'количество внешних стержней арматуры'!",
                 MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Пожалуйста, введите численное значение в поле 'количество внешних стержней арматуры'!",
                  MsgBoxStyle.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' InNodeX feeds nxin, the member that loadRectangularHollowSection puts in this box.
    ''' </summary>
    Private Sub recHo_nxin_TextChanged(sender As Object, e As EventArgs) Handles InNodeX.Validated
        If IsNumeric(InNodeX.Text) = True Then
            If InNodeX.Text > epsilon Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).nxin = InNodeX.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).FEM_Reserv_Update()
                GraphicsUpdate()
            Else
                MsgBox("Пожалуйста, введите положительное значение в поле 'количество внутренних стержней арматуры'!",
                   MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Пожалуйста, введите численное значение в поле 'количество внутренних стержней арматуры'!",
                  MsgBoxStyle.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' NyoutTextBox feeds nyout, the member that loadRectangularHollowSection puts in this box.
    ''' </summary>
    Private Sub recHo_nyout_TextChanged(sender As Object, e As EventArgs) Handles NyoutTextBox.Validated
        If IsNumeric(NyoutTextBox.Text) = True Then
            If NyoutTextBox.Text > epsilon Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).nyout = NyoutTextBox.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).FEM_Reserv_Update()
                GraphicsUpdate()

            Else
                MsgBox("Пожалуйста, введите положительное значение в поле 'количество внешних стержней арматуры в продольном направлении секции'!",
                 MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Пожалуйста, введите численное значение в поле 'количество внешних стержней арматуры в продольном направлении секции'!",
                  MsgBoxStyle.Exclamation)
        End If
    End Sub


    ''' <summary>
    ''' InNodeY feeds nyin; like every handler here it writes nothing when either check fails.
    ''' </summary>
    Private Sub recHo_nyin_TextChanged(sender As Object, e As EventArgs) Handles InNodeY.Validated
        If IsNumeric(InNodeY.Text) = True Then
            If InNodeY.Text > epsilon Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).nyin = InNodeY.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).FEM_Reserv_Update()
                GraphicsUpdate()
            Else
                MsgBox("Пожалуйста, введите положительное значение в поле 'количество внутренних стержней арматуры в продольном направлении секции'!",
                  MsgBoxStyle.Exclamation)
            End If
        Else
            MsgBox("Пожалуйста, введите численное значение в поле 'количество внутренних стержней арматуры в продольном направлении секции'!",
                 MsgBoxStyle.Exclamation)
        End If
    End Sub

End Class
