Partial Public Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Public GetValues As Boolean = NumericConstants.GetInt2(1) <> 0
    Dim _flag4 As Boolean = NumericConstants.GetInt2(0) <> 0

    ''' <summary>
    ''' Builds the form only to export it. AddControlFormToXml records the form under node, and
    ''' RecurseToolMenuItemItemXml walks each top-level item of the seven context menus into the
    ''' element that call returns. The loop variable is typed ToolStripMenuItem, so any other item
    ''' type at the top level of these menus raises InvalidCastException.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' This call is required by the designer.
        InitializeComponent()
        InitFormLocale()

        ' Add any initialization after the InitializeComponent() call.
        Dim myNode = AddControlFormToXml(Me, xDoc, node)


        For Each Item As Windows.Forms.ToolStripMenuItem In CType(ContextMenuABase, ToolStrip).Items
            RecurseToolMenuItemItemXml(Item, xDoc, myNode)
        Next
        For Each Item As Windows.Forms.ToolStripMenuItem In CType(BuildingsMenu, ToolStrip).Items
            RecurseToolMenuItemItemXml(Item, xDoc, myNode)
        Next
        For Each Item As Windows.Forms.ToolStripMenuItem In CType(MainContextMenu, ToolStrip).Items
            RecurseToolMenuItemItemXml(Item, xDoc, myNode)
        Next
        For Each Item As Windows.Forms.ToolStripMenuItem In CType(CatAMenu, ToolStrip).Items
            RecurseToolMenuItemItemXml(Item, xDoc, myNode)
        Next
        For Each Item As Windows.Forms.ToolStripMenuItem In CType(AnchorContextMenu, ToolStrip).Items
            RecurseToolMenuItemItemXml(Item, xDoc, myNode)
        Next
        For Each Item As Windows.Forms.ToolStripMenuItem In CType(ContextMenuVmax, ToolStrip).Items
            RecurseToolMenuItemItemXml(Item, xDoc, myNode)
        Next
        For Each Item As Windows.Forms.ToolStripMenuItem In CType(ContextMenuEqR, ToolStrip).Items
            RecurseToolMenuItemItemXml(Item, xDoc, myNode)
        Next
    End Sub 'New

    ''' <summary>
    ''' Runs the whole modal edit in one call: fills the controls from stage MyN, shows the dialog,
    ''' writes the values back and re-examines links when GetValues is set, then disposes the form.
    ''' The caller never holds a usable instance.
    ''' </summary>
    Public Sub New(ByVal MyN As Integer, ByVal EditRight As Boolean, ByVal EditBoth As Boolean, ByVal nDES As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        _editRight = EditRight
        _editBoth = EditBoth

        ParametersGroup.Visible = NumericConstants.GetInt2(1) <> 0

        Dim myparent As Integer
        Dim des As Integer = nDES
        ' The parent of section nDES is passed to Update_CalcForm, GetCalcData and
        ' ExamineAllLinks, but the stage itself is taken from the section at
        ' UnitConversions.SelectedLoadCase.
        myparent = MOD_DesignSection.GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, des)
        _parentSection = myparent
        ' The branches store GetInt2(0) <> 0 when the section uses springs and GetInt2(1) <> 0
        ' otherwise. RB_WoodManual_CheckedChanged and RB_UserEQ read _useSprings to enable the
        ' alluvial option and the Ru box.
        If MOD_3D_Project.Project3D.DesignSections(nDES).UseSprings Then
            _useSprings = NumericConstants.GetInt2(0) <> 0
        Else
            _useSprings = NumericConstants.GetInt2(1) <> 0
        End If

        'disegna la sezione di calcolo
        Update_CalcForm(MOD_3D_Project.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(MyN), MOD_3D_Project.Project3D.DesignSections(myparent))

        _counter4 = NumericConstants.GetInt2(1)

        If AppState.nType = NumericConstants.GetInt2(0) Then
            Me.Text += m139
        Else
            Me.Text += m138
        End If

        ' Overwrites the value stored above, so _counter4 is -1 while the dialog is open.
        _counter4 = -1

        'inserisco i titoli
        NoteLabel.Text = MOD_3D_Project.Project3D.GeneralInfo.pan & m51
        UnitLabel.Text = MOD_3D_Project.Project3D.GeneralInfo.pan & m115
        UnitLabelOne.Text = MOD_3D_Project.Project3D.GeneralInfo.d
        UnitLabelFive.Text = MOD_3D_Project.Project3D.GeneralInfo.UnitName
        UnitLabelFour.Text = MOD_3D_Project.Project3D.GeneralInfo.UnitName
        ManualLabel.Text = MOD_3D_Project.Project3D.GeneralInfo.pan
        ManualNoteLabel.Text = MOD_3D_Project.Project3D.GeneralInfo.d

        _flag4 = NumericConstants.GetInt2(1) <> 0

        ShowDialog()

        ' Cancel only hides the form, so GetValues then still holds its initial value or the value
        ' of an earlier OK click.
        If GetValues Then
            ' A failed conversion inside GetCalcData is swallowed, leaving the fields written
            ' before it, and ExamineAllLinks still runs.
            Try
                GetCalcData(MyN, EditRight, EditBoth, CountryLookup.Project3D.DesignSections(myparent))
            Catch ex As Exception

            End Try

            MOD_DesignSection.ExamineAllLinks(myparent, MOD_3D_Project.Project3D.DesignSections)
        End If

        MyBase.Dispose()
    End Sub

End Class
